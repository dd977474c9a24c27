' Holds one e-mail address together with its field number. FieldName passes that number to
' Get_LocalisedFieldNameLong, and FieldValue returns the stored text unchanged.
Option Explicit On 

Public Class clsEmailAddress

    Private EmailAddressFieldNumber As Integer
    Private EmailAddressFieldValue As String

    Public Sub New(ByVal pEmailAddressFieldNumber As Integer, ByVal pEmailAddressFieldValue As String)
        EmailAddressFieldNumber = pEmailAddressFieldNumber
        EmailAddressFieldValue = pEmailAddressFieldValue
    End Sub

    Public Function FieldName() As String
        FieldName = Get_LocalisedFieldNameLong(EmailAddressFieldNumber)
    End Function

    Public Function FieldValue() As String
        FieldValue = EmailAddressFieldValue
    End Function
End Class
