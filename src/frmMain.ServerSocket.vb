Imports System.Net.Sockets
Imports System.Text

Partial Public Class frmMain

#Region " ServerSocket "

#Region " ServerSocket Receive "

    ''' <summary>
    ''' Runs each viewer connection as an asynchronous receive loop and tears the connection down
    ''' when it ends. ServerSocket_Receive adds every packet to the StateObject's StringBuilder. It
    ''' takes the body after the first blank line as one request and checks CREDENTIALS against
    ''' gRemoteUserName and gRemotePassword when either is set. It then rearms BeginReceive with the
    ''' same StateObject. A zero-byte read or any exception passes the same IAsyncResult to
    ''' ServerSocket_Close, which closes the socket, rebuilds arryClientSockets without it and calls
    ''' CleanUpClientSocketObjects.
    ''' </summary>
    Private Sub ServerSocket_Receive(ByVal IAR As IAsyncResult)

        Dim arryLoginInfo() As String
        Dim stsClient As StateObject
        Dim bytRead As Integer
        Dim clientSocket As Socket = Nothing
        Dim strData As String
        Dim clientState As StateObject

        Try

            clientState = CType(IAR.AsyncState, StateObject)

            clientSocket = clientState.workSocket

            ' EndReceive returns how many bytes reached the buffer, and zero means the client
            ' closed its side, which the Else below handles.
            bytRead = clientSocket.EndReceive(IAR)

            If bytRead > 0 Then

                ' Only the first bytRead bytes are new, so decoding the whole buffer would bring
                ' back leftover bytes from an earlier, longer packet.
                clientState.sb.Append(Encoding.ASCII.GetString(clientState.buffer, 0, bytRead))

                strData = clientState.sb.ToString()

                ' Dropping a trailing blank line means a request of headers only, such as "POST /
                ' HTTP/1.1" CRLF "Content-Length: 0" CRLF CRLF, has no separator left. It is not
                ' handled here and stays in the builder for the next packet.
                If strData.EndsWith(vbCrLf & vbCrLf) = True Then
                    strData = strData.Substring(0, strData.Length - 4)
                End If

                If InStr(strData, vbCrLf & vbCrLf) > 0 Then

                    ' IndexOf finds the first blank line, so a request of "POST / HTTP/1.1" CRLF
                    ' "Content-Length: 43" CRLF CRLF "CREDENTIALS:Username=viewer&Password=secret"
                    ' leaves just the 43-character CREDENTIALS text.
                    strData = strData.Substring(strData.IndexOf(vbCrLf & vbCrLf) + 4)
                    ' The request is handled once; later packets start a new one.
                    clientState.sb.Length = 0

                    ' When both globals are empty, no check is made and the body is dropped, but
                    ' the connection still gets the next BeginReceive.
                    If gRemoteUserName <> "" Or gRemotePassword <> "" Then

                        'Usernames and/or Passwords required

                        stsClient = clientState
                        ' The loop reuses stsClient as its variable, so after Exit For it holds
                        ' the arryClientSockets entry whose socket is this one, and
                        ' IsAuthenticated is read from that entry.
                        For Each stsClient In arryClientSockets
                            If stsClient.workSocket Is clientSocket Then
                                Exit For
                            End If
                        Next

                        If stsClient.IsAuthenticated = False Then
                            If strData.StartsWith("CREDENTIALS:") Then
                                strData = strData.Replace("CREDENTIALS:", "")
                                strData = strData.Replace("Username=", "")
                                strData = strData.Replace("&Password=", Chr(0))
                                ' The prefix and key names are removed and the separator becomes
                                ' Chr(0), so "Username=viewer&Password=secret" splits into
                                ' "viewer" and "secret".
                                arryLoginInfo = strData.Split(Chr(0))
                                If arryLoginInfo Is Nothing Then
                                    ReDim arryLoginInfo(1)
                                End If
                                ' Without "&Password=" the split gives one element, so a second
                                ' slot is added as Nothing, which VB string comparison treats as
                                ' equal to an empty password.
                                If arryLoginInfo.Length < 2 Then
                                    ReDim Preserve arryLoginInfo(1)
                                End If
                                ' A match marks the connection's entry, so later requests on it
                                ' skip this whole check.
                                If arryLoginInfo(0) = gRemoteUserName And arryLoginInfo(1) = gRemotePassword Then
                                    stsClient.IsAuthenticated = True
                                    SendDataToClient(clientSocket, "STATUS_CONNECTED")
                                Else
                                    SendDataToClient(clientSocket, "STATUS_CREDENTIALS_REQUIRED")
                                    ' The status is sent before the socket is shut down, so it is
                                    ' the last text the client reads before the stream ends.
                                    clientSocket.Shutdown(SocketShutdown.Both)
                                    clientSocket.Disconnect(False)
                                    clientSocket.Close()
                                    ' Setting clientSocket to Nothing is what keeps the
                                    ' BeginReceive below from rearming a closed socket.
                                    clientSocket = Nothing
                                    CleanUpClientSocketObjects()
                                End If
                            Else
                                SendDataToClient(clientSocket, "STATUS_CREDENTIALS_REQUIRED")
                                clientSocket.Shutdown(SocketShutdown.Both)
                                clientSocket.Disconnect(False)
                                clientSocket.Close()
                                clientSocket = Nothing
                                CleanUpClientSocketObjects()
                            End If
                        End If

                    End If

                End If

                ''Loop for next packet of data, unless the client was cut off above

                If Not clientSocket Is Nothing Then
                    ' Rearming with the same StateObject keeps any partial text in the builder, so
                    ' a request split over packets is joined on the next callback.
                    clientSocket.BeginReceive(clientState.buffer, 0, clientState.buffer.Length, _
                                    SocketFlags.None, AddressOf ServerSocket_Receive, _
                                    clientState)
                End If

            Else
                '' End of Session
                ServerSocket_Close(IAR)
            End If

        Catch exError As Exception
            ' A connection the client reset ends the session as a closed one does.
            ServerSocket_Close(IAR)
        End Try
    End Sub

#End Region

#Region " ServerSocket Close "

    Private Sub ServerSocket_Close(ByVal IAR As IAsyncResult)
        Dim clientState As StateObject = Nothing
        Dim clientSocket As Socket = Nothing
        Dim i As Integer = 0
        Dim arryClients() As StateObject = Nothing

        Try

            clientState = CType(IAR.AsyncState, StateObject)

            clientSocket = clientState.workSocket

            Try
                ' Each teardown step has its own Try, so a failure in one step does not skip the
                ' next step or the array rebuild.
                clientSocket.Disconnect(False)
            Catch exError As Exception
            End Try

            Try
                clientSocket.Shutdown(Net.Sockets.SocketShutdown.Both)
            Catch exError As Exception
            End Try

            Try
                clientSocket.Close()
            Catch exError As Exception
            End Try

            If Not arryClientSockets Is Nothing Then

                For i = 0 To arryClientSockets.Length - 1
                    ' An entry is kept if it is Nothing or holds another socket, so only the entry
                    ' for this socket is left out.
                    If arryClientSockets(i) Is Nothing OrElse Not arryClientSockets(i).workSocket Is clientSocket Then

                        ' Rebuild Array Minus the selected client's details
                        If Not arryClients Is Nothing Then
                            If arryClients.Length > 0 Then
                                ' ReDim Preserve to the old Length adds one slot. With three
                                ' entries and the middle one closing, arryClients ends as the
                                ' first and third entries, Length 2.
                                ReDim Preserve arryClients(arryClients.Length)
                            Else
                                ReDim arryClients(0)
                            End If
                        Else
                            ReDim arryClients(0)
                        End If

                        ' Add client's details to array
                        arryClients(UBound(arryClients)) = arryClientSockets(i)

                    End If
                Next

                ' Clear out original array and redim it, assigning it the new array
                arryClientSockets = Nothing
                ' If no entry survives, arryClients is still Nothing, so arryClientSockets becomes
                ' Nothing too.
                arryClientSockets = arryClients ' Now clear out temporary holding area
                arryClients = Nothing

            End If

            Try
                clientSocket = Nothing
            Catch exError As Exception
            End Try

            Try
                clientState = Nothing
            Catch exError As Exception
            End Try

            CleanUpClientSocketObjects()

        Catch exError As Exception
        End Try

    End Sub

#End Region

#End Region

End Class
