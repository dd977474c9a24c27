Public Class frmWriteContactDataInCSVFile
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal strContactSelectionTyp As String, ByVal strContactDataFieldsTyp As String, ByVal strFileNameAndPath As String)
    Public Sub Start_frmWriteContactDataInCSVFile(ByVal selTyp As String, ByVal fieldsTyp As String, ByVal path As String)
    End Sub
End Class
