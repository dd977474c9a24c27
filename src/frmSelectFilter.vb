Public Class frmSelectFilter
    Inherits Form
    Public Event GetFilterValue(ByRef FilterValue As String)
    Public Event Done(ByVal result As DialogResult, ByVal FilterRule As String, ByVal FilterValue As String)
    Public Sub DoShow()
    End Sub
    Public Sub StartSelection()
    End Sub
End Class
