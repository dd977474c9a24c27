Public Class frmSearchStartsWith
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal strStartsWith As String)
    Public Sub Start_frmSelectFieldNames()
    End Sub
End Class
