Public Class frmSelectType
    Inherits Form
    Public Event Done()
    Public Event NewTypeStr(ByVal S As String)
    Public BrailleFieldMode As BRFieldModes
    Public Sub New(ByVal typ As String, ByVal mode As BRFieldModes)
        BrailleFieldMode = mode
    End Sub
    Public Sub StartSelection()
    End Sub
End Class
