Public Class frmSort
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal strStartSelectionPara As String, ByVal intSortByDisplayMasterMask As Integer, ByVal boResort As Boolean)
    Public Sub Start_frmSelectFieldNames(ByVal strSortField As String, ByVal intSortByDisplayMasterMask As Integer)
    End Sub
End Class
