Public Class frmEditContact
    Inherits Form
    Public Event PreDoneNew()
    Public Event Done()
    Public Event SetCurrentContact()
    Public Event PutContactField(ByVal FieldCode As String, ByVal FieldVal As String)
    Public Event GetContactField(ByVal FieldCode As String, ByRef FieldVal As String)
    Public Event AddNewContact()
    Public Event DeleteContact()
    Public Event DeleteContactDirect()
    Public Event UpdateContact(ByVal boDeleteWebPageEntry As Boolean, ByVal boDeleteAnniversaryEntry As Boolean, ByVal boDeleteBirthdayEntry As Boolean)
    Public AppClosing As Boolean
    Public Mode As String = ""
    Public TheDisplay As String = ""
    Public StartingFieldCodeNumber As Integer
    Public Sub Init_frmEditContact()
    End Sub
End Class
