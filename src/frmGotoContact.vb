Public Class frmGotoContact
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal intSortPosition As Integer)
    Public Sub Start_frmGotoContact(ByVal intSortPosition As Integer, ByVal intItemCount As Integer)
    End Sub
End Class
