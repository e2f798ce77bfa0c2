''' <summary>
''' Declares ConfigEmailAlerts with an empty body, adding no members here.
''' </summary>
Public Class ConfigEmailAlerts

End Class
