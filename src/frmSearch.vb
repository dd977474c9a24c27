''' <summary>
''' Asks for the search text, the direction and whether the display detail mask is searched too.
''' The main form reads the public fields back after Done(True).
''' </summary>
Public Class frmSearch
    Inherits Form
    Public Event Done(ByVal OK As Boolean)
    Public SearchDir As SearchDirection
    Public SearchStr As String = ""
    Public intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask As Integer

    Private FormReader As Pronto.FormReader
    Private objSearch_Strings As New Search_Strings

    Private Class Search_Strings
        Public txt_SearchForward As String = "forward"
        Public txt_SearchBackwards As String = "backwards"
    End Class

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
            .LocalizeStrings(objSearch_Strings, "CONTACT.XML", "")
        End With
        ' the list order follows SearchDirection
        LB_SearchDir.Items.Add(objSearch_Strings.txt_SearchForward)
        LB_SearchDir.Items.Add(objSearch_Strings.txt_SearchBackwards)
    End Sub

    Public Sub StartSelection()
        TB_SearchStr.Text = SearchStr
        LB_SearchDir.SelectedIndex = SearchDir
        CB_DetailMaskToo.Checked = (intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask = 1)
        ActiveControl = TB_SearchStr
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        SearchStr = TB_SearchStr.Text
        SearchDir = CType(LB_SearchDir.SelectedIndex, SearchDirection)
        intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask = If(CB_DetailMaskToo.Checked, 1, 0)
        Hide()
        RaiseEvent Done(True)
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        Hide()
        RaiseEvent Done(False)
    End Sub

    ''' <summary>The window's X acts as Cancel and only hides.</summary>
    Private Sub frmSearch_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
        BT_Cancel_Click(sender, e)
    End Sub
End Class
