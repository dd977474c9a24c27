' Holds one phone number together with its field number. FieldName passes that number to
' Get_LocalisedFieldNameLong, and Number returns the stored text unchanged.
Option Explicit On 

Public Class clsPhoneNumber

    Private PhoneNumberFieldNumber As Integer
    Private PhoneNumberFieldValue As String

    Public Sub New(ByVal pPhoneNumberFieldNumber As Integer, ByVal pPhoneNumberFieldValue As String)
        PhoneNumberFieldNumber = pPhoneNumberFieldNumber
        PhoneNumberFieldValue = pPhoneNumberFieldValue
    End Sub

    Public Function FieldName() As String
        FieldName = Get_LocalisedFieldNameLong(PhoneNumberFieldNumber)
    End Function

    Public Function Number() As String
        Number = PhoneNumberFieldValue
    End Function

End Class
