' ArrayList of clsPhoneNumber entries that skips values that are empty or only whitespace, and
' returns entries by 0-based position.
Option Explicit On

Public Class clsPhoneNumbers
    Inherits ArrayList

    Overloads Sub Add(ByVal pPhoneNumberFieldNumber As Integer, ByVal pPhoneNumberFieldValue As String)
        'only adds field if it has any data
        If pPhoneNumberFieldValue.Trim.Length > 0 Then
            Me.Add(New clsPhoneNumber(pPhoneNumberFieldNumber, pPhoneNumberFieldValue))

        End If
    End Sub

    Public Shadows Function PhoneNumber(ByVal Index As Integer) As clsPhoneNumber
        PhoneNumber = Me(Index)
    End Function


End Class
