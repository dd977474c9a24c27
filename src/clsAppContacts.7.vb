Partial Public Class clsAppContacts
    Inherits System.Windows.Forms.Form

    Public Sub ShowMe()
    End Sub
    Private Sub LoadUserSettings()
    End Sub
    Private Sub SetPresenterSettings()
    End Sub
    Private Sub DoCommand(ByVal Cmd As String)
    End Sub
End Class
