Public Class frmSelectMask
    Inherits Form
    Public Event frmSelectMask_Done(ByVal result As DialogResult, ByVal strDisplayMaskFields As String, ByVal strEditMaskFields As String, ByVal boReSort As Boolean)
    Public Sub Init()
    End Sub
End Class
