Public Class frmSearch
    Inherits Form
    Public Event Done(ByVal OK As Boolean)
    Public SearchDir As SearchDirection
    Public SearchStr As String = ""
    Public intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask As Integer
    Public Sub StartSelection()
    End Sub
End Class
