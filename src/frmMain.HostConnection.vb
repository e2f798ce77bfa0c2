Option Strict Off
Option Explicit On

Imports System.Net
Imports System.Threading
Imports System.IO
Imports Microsoft.VisualBasic

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The client side of the host's listener on port 1743. The request body carries the
	''' credentials that ServerSocket_Receive checks, empty when Nothing, and the response stream is
	''' read by WebRequestCallback.
	''' </summary>
	Private Sub ConnectToHost(ByVal UserName As String, ByVal Password As String)
		Dim Body() As Byte
		Dim RequestStream As Stream
		
		Try
			lblStatusInfo.Text = "Connecting to " & gRemoteHost
			lblStatusInfo.ForeColor = Color.LimeGreen
			
			HostRequest = CType(WebRequest.Create("http://" & gRemoteHost & ":1743/"), HttpWebRequest)
			If gProxyAddress <> "" Then
				HostRequest.Proxy = New WebProxy(gProxyAddress, gProxyPort)
				HostRequest.Proxy.Credentials = New NetworkCredential(gProxyUsername, gProxyPassword)
			Else
				HostRequest.Proxy = Nothing
			End If
			HostRequest.Method = "POST"
			Body = System.Text.Encoding.ASCII.GetBytes("CREDENTIALS:Username=" & UserName & "&Password=" & Password)
			HostRequest.ContentLength = Body.Length
			RequestStream = HostRequest.GetRequestStream
			RequestStream.Write(Body, 0, Body.Length)
			RequestStream.Close()
			
			HostRequest.BeginGetResponse(New AsyncCallback(AddressOf WebRequestCallback), HostRequest)
		Catch ex As Exception
			' A red status lets a click on it try again.
			lblStatusInfo.Text = "Connection error"
			lblStatusInfo.ForeColor = Color.Red
			imgRunning.Visible = False
		End Try
	End Sub
	
	''' <summary>
	''' Completion callback for the asynchronous GetResponse. It reads the response stream one
	''' character at a time until shutdown, treating each burst of received text as one message.
	''' </summary>
	Private Sub WebRequestCallback(ByVal IAR As System.IAsyncResult)
		
		Dim Request As System.Net.HttpWebRequest
		Dim Response As System.Net.WebResponse
		Dim ReadStream As System.IO.Stream = Nothing
		Dim Buffer As StreamReader = Nothing
		Dim BufferVal As Integer
		Dim ClientMessage As String = "", ClientUserName As String = "", PasswordAttempt As String = ""
		Dim NewThread As Thread
		
		Try
			
			'Store the actual webRequest object in a local variable
			Request = CType(IAR.AsyncState, System.Net.HttpWebRequest)
			
			'With the Async data object, End the GetResponse request and store object reference in a local variable
			Response = Request.EndGetResponse(IAR)
			
			' This call will keep track of network traffic on a single socket indefinitely
			Request.Timeout = -1
			
			'Store the Response object output stream in a local variable
			ReadStream = Response.GetResponseStream
			
			' Only a cancelled login, which leaves Buffer Nothing, is swallowed here and falls
			' through to the final cleanup at the end of the method. Any other error in the read
			' loop, such as a stream the host closed or a read that timed out, goes on to the
			' handlers below, which reconnect or ask.
			Try 'SAFE BUFFER READ TRAP
				
				'If we can read from this output stream, then begin this mess here
				If ReadStream.CanRead Then
					
					'Store a new buffer object to read chars from
					Buffer = New StreamReader(ReadStream)
					
					While True 'We will keep on performing this loop until some type of break code occurs below
						
						' A message ends when Peek finds no characters already received. Two
						' messages that arrive together are read as one string and will match none
						' of the status values below.
						BufferVal = Buffer.Peek
						'If the fucking buffer isn't empty, then read in as far as we can, shove each char into the input parameter variable
						If BufferVal <> -1 Then
							
							BufferVal = Buffer.Read
							ClientMessage = ClientMessage & Chr(BufferVal)
							
						Else 'Buffer is now empty! That means we have a complete message
							
							If ClientMessage <> "" Then
								
								' Status matches are exact and case-sensitive; anything else that
								' is not empty is passed to ProcessClientData as a caller number.
								If ClientMessage = "PING" Then
									ShowImgPing()
									' Hiding runs on its own thread so the read loop is not held
									' while the ping indicator shows.
									NewThread = New Thread(AddressOf HideImgPing)
									NewThread.Start()
								ElseIf ClientMessage = "STATUS_CREDENTIALS_REQUIRED" Then
									
									' The connection is torn down before the modal dialog so it
									' does not stay open while the user types. Each step has its
									' own Try so a failure or an already-null object does not skip
									' the rest.
									Try : Buffer.Close() : Catch : End Try
									Try : Buffer.Dispose() : Catch : End Try
									Try : Buffer = Nothing : Catch : End Try
									Try : ReadStream.Close() : Catch : End Try
									Try : ReadStream.Dispose() : Catch : End Try
									Try : ReadStream = Nothing : Catch : End Try
									Try : Request.Proxy = Nothing : Catch : End Try
									' Closing the connection group and setting the lease timeout
									' to zero keep the pooled connection from being reused by the
									' retry.
									Try : Request.ServicePoint.CloseConnectionGroup(Request.ServicePoint.ConnectionName) : Catch : End Try
									Try : Request.ServicePoint.ConnectionLeaseTimeout = 0 : Catch : End Try
									Try : Request.Abort() : Catch : End Try
									Try : Request = Nothing : Catch : End Try
									Try : HostRequest = Nothing : Catch : End Try
									Try : Response.Close() : Catch : End Try
									Try : Response = Nothing : Catch : End Try
									frmGetCredentials.ShowDialog()
									If frmGetCredentials.Canceled = False Then
										
										'Read the user credentials in and destroy the temporary credential form
										ClientUserName = frmGetCredentials.UserName
										PasswordAttempt = frmGetCredentials.Password
										' Attempted credentials become the last valid ones only
										' when STATUS_CONNECTED arrives.
										LastAttemptedClientUserName = ClientUserName
										LastAttemptedClientPassword = PasswordAttempt
										frmGetCredentials = Nothing
										frmGetCredentials.Dispose()
										
										'Start a new thread for connecting to the host using our new credential data
										NewThread = New Thread(AddressOf ThreadedConnectToHostWithArgs)
										' A thread start takes a single argument, so the user name
										' and password are passed as one string separated by
										' Chr(0).
										NewThread.Start(ClientUserName & Chr(0) & PasswordAttempt)
										
										'Exit the current thread
										Exit Sub 'This thread must die so the other can start
										
									Else 'User cancelled
										' Buffer is already Nothing here, so the Read below
										' throws. The inner Catch then ends the loop and nothing
										' reconnects.
										lblStatusInfo.Text = "Not Monitoring Calls"
										lblStatusInfo.ForeColor = Color.Red
										imgRunning.Visible = False
									End If
									
								ElseIf ClientMessage = "STATUS_CONNECTED" Then 'Connection is now verified and accepted!
									lblStatusInfo.Text = "Monitoring remote calls"
									lblStatusInfo.ForeColor = Color.LimeGreen
									LastValidClientUserName = LastAttemptedClientUserName
									LastValidClientPassword = LastAttemptedClientPassword
								ElseIf ClientMessage = "STATUS_EXIT" Then 'Server received our shutdown/disconnect signal. Wait, then connect again.
									' Blocks this read thread for about 5.5 seconds before
									' reconnecting with the last attempted credentials. The loop
									' keeps reading this stream afterwards.
									System.Threading.Thread.Sleep(5500)
									WebClientFirstTimeConnect = True
									NewThread = New Thread(AddressOf ThreadedConnectToHostWithArgs)
									NewThread.Start(LastAttemptedClientUserName & Chr(0) & LastAttemptedClientPassword)
									NewThread = Nothing
									imgRunning.Visible = False
									lblStatusInfo.ForeColor = Color.LimeGreen
								ElseIf ClientMessage = "STATUS_RING" Then
									lblStatusInfo.Text = "Incoming call!"
									lblStatusInfo.ForeColor = Color.LimeGreen
									PlayRingTone()
								Else 'Assume anything else we get here is a NEW NUMBER!
									ProcessClientData(ClientMessage)
								End If
								
							End If
							
							ClientMessage = "" 'Kinda pointless, but hells it's safe
							' Read blocks until the next character arrives, so the loop waits here
							' instead of spinning. That character starts the next message.
							BufferVal = Buffer.Read
							ClientMessage = ClientMessage & Chr(BufferVal)
							
						End If
				
						' Checked only after a character is read, so shutdown takes effect once
						' more data arrives.
						If AppIsShuttingDown = True Then Exit While
		
					End While
					
					' Reached only when AppIsShuttingDown ends the loop. The method still
					' reconnects afterwards with the last accepted credentials.
					Try : Buffer.Close() : Catch : End Try
					Try : Buffer.Dispose() : Catch : End Try
					Try : Buffer = Nothing : Catch : End Try
					Try : ReadStream.Close() : Catch : End Try
					Try : ReadStream.Dispose() : Catch : End Try
					Try : ReadStream = Nothing : Catch : End Try
					Try : Request.ServicePoint.CloseConnectionGroup(Request.ServicePoint.ConnectionName) : Catch : End Try
					Try : Request.ServicePoint.ConnectionLeaseTimeout = 0 : Catch : End Try
					Try : Request.Abort() : Catch : End Try
					Try : Request = Nothing : Catch : End Try
					Try : HostRequest = Nothing : Catch : End Try
					Try : Response.Close() : Catch : End Try
					Try : Response = Nothing : Catch : End Try
					
					'Socket has been closed! Try again!
					ConnectToHost(LastValidClientUserName, LastValidClientPassword)
					
				End If
				
			Catch When Buffer Is Nothing 'THE USER CANCELLED THE LOGIN
				
			End Try 'SAFE BUFFER READ TRAP
			
		Catch ioex As IO.IOException
			
			' The match is on the English message text. Under another UI language it falls to Case
			' Else, which reconnects without asking.
			Select Case ioex.Message.ToUpper()
				
				Case "UNABLE TO READ DATA FROM THE TRANSPORT CONNECTION: AN EXISTING CONNECTION WAS FORCIBLY CLOSED BY THE REMOTE HOST."
					
					lblStatusInfo.Text = "Connection error"
					lblStatusInfo.ForeColor = Color.Red
					imgRunning.Visible = False
					
					Try : Buffer.Close() : Catch : End Try
					Try : Buffer.Dispose() : Catch : End Try
					Try : Buffer = Nothing : Catch : End Try
					Try : ReadStream.Close() : Catch : End Try
					Try : ReadStream.Dispose() : Catch : End Try
					Try : ReadStream = Nothing : Catch : End Try
					Try : Request.ServicePoint.CloseConnectionGroup(Request.ServicePoint.ConnectionName) : Catch : End Try
					Try : Request.ServicePoint.ConnectionLeaseTimeout = 0 : Catch : End Try
					Try : Request.Abort() : Catch : End Try
					Try : Request = Nothing : Catch : End Try
					Try : HostRequest = Nothing : Catch : End Try
					Try : Response.Close() : Catch : End Try
					Try : Response = Nothing : Catch : End Try
					
					' The modal box blocks this thread until the user answers. No falls through to
					' the final cleanup and does not reconnect.
					If MsgBox("The following network error occured:" & vbNewLine & vbNewLine & "You were disconnected from the remote host due to a network error." & vbNewLine & vbNewLine & "Would you like to retry the connection?", MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
						ConnectToHost(LastValidClientUserName, LastValidClientPassword)
						Exit Sub
					End If
					
				Case Else
					
					Try : Buffer.Close() : Catch : End Try
					Try : Buffer.Dispose() : Catch : End Try
					Try : Buffer = Nothing : Catch : End Try
					Try : ReadStream.Close() : Catch : End Try
					Try : ReadStream.Dispose() : Catch : End Try
					Try : ReadStream = Nothing : Catch : End Try
					Try : Request.ServicePoint.CloseConnectionGroup(Request.ServicePoint.ConnectionName) : Catch : End Try
					Try : Request.ServicePoint.ConnectionLeaseTimeout = 0 : Catch : End Try
					Try : Request.Abort() : Catch : End Try
					Try : Request = Nothing : Catch : End Try
					Try : HostRequest = Nothing : Catch : End Try
					Try : Response.Close() : Catch : End Try
					Try : Response = Nothing : Catch : End Try
					
					ConnectToHost(LastValidClientUserName, LastValidClientPassword)
					Exit Sub
					
			End Select
			
		Catch ex As Exception
			
			Select Case ex.Message.ToUpper()
				
				Case "THE OPERATION HAS TIMED OUT.", "PROCEDURE CALL OR ARGUMENT IS NOT VALID."
					
					Try : Buffer.Close() : Catch : End Try
					Try : Buffer.Dispose() : Catch : End Try
					Try : Buffer = Nothing : Catch : End Try
					Try : ReadStream.Close() : Catch : End Try
					Try : ReadStream.Dispose() : Catch : End Try
					Try : ReadStream = Nothing : Catch : End Try
					Try : Request.ServicePoint.CloseConnectionGroup(Request.ServicePoint.ConnectionName) : Catch : End Try
					Try : Request.ServicePoint.ConnectionLeaseTimeout = 0 : Catch : End Try
					Try : Request.Abort() : Catch : End Try
					Try : Request = Nothing : Catch : End Try
					Try : HostRequest = Nothing : Catch : End Try
					Try : Response.Close() : Catch : End Try
					Try : Response = Nothing : Catch : End Try
					
					ConnectToHost(LastValidClientUserName, LastValidClientPassword)
					Exit Sub
					
				' An aborted request is ignored here and only gets the final cleanup below. Under
				' Mono an abort during a read is worded the second way.
				Case "THE REQUEST WAS ABORTED: THE REQUEST WAS CANCELED.", "THE REQUEST WAS CANCELED"
					
				Case Else
					
					lblStatusInfo.Text = "Connection error"
					lblStatusInfo.ForeColor = Color.Red
					imgRunning.Visible = False
					
					If MsgBox("The following network error occured:" & vbNewLine & vbNewLine & ex.Message & vbNewLine & vbNewLine & "Would you like to retry the connection?", MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
						
						Try : Buffer.Close() : Catch : End Try
						Try : Buffer.Dispose() : Catch : End Try
						Try : Buffer = Nothing : Catch : End Try
						Try : ReadStream.Close() : Catch : End Try
						Try : ReadStream.Dispose() : Catch : End Try
						Try : ReadStream = Nothing : Catch : End Try
						Try : Request.ServicePoint.CloseConnectionGroup(Request.ServicePoint.ConnectionName) : Catch : End Try
						Try : Request.ServicePoint.ConnectionLeaseTimeout = 0 : Catch : End Try
						Try : Request.Abort() : Catch : End Try
						Try : Request = Nothing : Catch : End Try
						Try : HostRequest = Nothing : Catch : End Try
						Try : Response.Close() : Catch : End Try
						Try : Response = Nothing : Catch : End Try
						
						ConnectToHost(LastValidClientUserName, LastValidClientPassword)
						Exit Sub
						
					Else
						
						lblStatusInfo.Text = "Not Monitoring Calls - Error"
						lblStatusInfo.ForeColor = Color.Red
						imgRunning.Visible = False
						
					End If
				
			End Select
		End Try
		
		' Final cleanup for the paths that do not exit early: a cancelled login, a No answer and an
		' aborted request.
		Try : Buffer.Close() : Catch : End Try
		Try : Buffer.Dispose() : Catch : End Try
		Try : Buffer = Nothing : Catch : End Try
		Try : ReadStream.Close() : Catch : End Try
		Try : ReadStream.Dispose() : Catch : End Try
		Try : ReadStream = Nothing : Catch : End Try
		Try : Request.ServicePoint.CloseConnectionGroup(Request.ServicePoint.ConnectionName) : Catch : End Try
		Try : Request.ServicePoint.ConnectionLeaseTimeout = 0 : Catch : End Try
		Try : Request.Abort() : Catch : End Try
		Try : Request = Nothing : Catch : End Try
		Try : HostRequest = Nothing : Catch : End Try
		Try : Response.Close() : Catch : End Try
		Try : Response = Nothing : Catch : End Try

	End Sub
	
End Class
