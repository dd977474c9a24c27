' ArrayList of clsEmailAddress entries that skips values that are empty or only whitespace, and
' returns entries by 0-based position.
Option Explicit On 

Public Class clsEmailAddresses
    Inherits ArrayList

    Overloads Sub Add(ByVal pEmailAddressFieldNumber As Integer, ByVal pEmailAddressFieldValue As String)
        'only adds field if it has any data
        If pEmailAddressFieldValue.Trim.Length > 0 Then
            Me.Add(New clsEmailAddress(pEmailAddressFieldNumber, pEmailAddressFieldValue))
        End If
    End Sub

    Public Shadows Function EmailAddress(ByVal Index As Integer) As clsEmailAddress
        EmailAddress = Me(Index)
    End Function

End Class
