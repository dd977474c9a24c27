Public Class frmWriteContactDataInCSVFile
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal strContactSelectionTyp As String, ByVal strContactDataFieldsTyp As String, ByVal strFileNameAndPath As String)
End Class
