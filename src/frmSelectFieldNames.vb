Public Class frmSelectFieldNames
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal FS As String, ByVal FI As Integer)
    Public Sub Start_frmSelectFieldNames(ByVal FieldCode As String)
    End Sub
End Class
