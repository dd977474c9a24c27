Public Class frmSelectEmailAddress
    Inherits Form
    Public Event Done(ByVal boOk As Boolean)
    Public Event Selected(ByVal EmailAddress As clsEmailAddress, ByVal ContactDataTyp As Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp, ByVal strShow As String)
    Public ContactDataTyp As Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp
    Public EmailAddresses As clsEmailAddresses
    Public strShow As String = ""
    Public Sub Init()
    End Sub
End Class
