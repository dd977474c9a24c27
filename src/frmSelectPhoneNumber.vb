Public Class frmSelectPhoneNumber
    Inherits Form
    Public Event Done()
    Public Event Selected(ByVal PhoneNumber As clsPhoneNumber, ByVal DialType As Pronto.Applications.Connection.AppConnectionDial.enDialTyp)
    Public DialType As Pronto.Applications.Connection.AppConnectionDial.enDialTyp
    Public PhoneNumbers As clsPhoneNumbers
    Public Sub Start()
    End Sub
End Class
