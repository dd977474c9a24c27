''' <summary>
''' Asks which contacts and fields to write to which CSV file. The result goes to the caller
''' through Done, with the clsContactDefines keys; the caller hides the form.
''' </summary>
Public Class frmWriteContactDataInCSVFile
    Private WithEvents FormReader As Pronto.FormReader
    ''' <summary>
    ''' The list texts; New localizes them before filling both lists from them.
    ''' </summary>
    Private objWriteCSV_Strings As WriteCSV_Strings

    ' The keys in list order.
    Private ReadOnly m_SelectionKeys() As String = {clsContactDefines.C_CONTACTSELECTIONTYPE_ALL, clsContactDefines.C_CONTACTSELECTIONTYPE_ALLFILTERED, clsContactDefines.C_CONTACTSELECTIONTYPE_CURRENT}
    ''' <summary>
    ''' Both key arrays must match the list entries filled in New in number and order, because the
    ''' OK handler indexes them with SelectedIndex; a list entry with no key at its position throws
    ''' there.
    ''' </summary>
    Private ReadOnly m_FieldsKeys() As String = {clsContactDefines.C_CONTACTDATAFIELDSTYPE_ALL, clsContactDefines.C_CONTACTDATAFIELDSTYPE_DISPLAYMASK, clsContactDefines.C_CONTACTDATAFIELDSTYPE_DETAILMASK, clsContactDefines.C_CONTACTDATAFIELDSTYPE_DISPLAYANDDETAILMASK}

    Private Class WriteCSV_Strings
        Public txt_ContactSelection_All As String = "all"
        Public txt_ContactSelection_AllFiltered As String = "all filtered"
        Public txt_ContactSelection_Current As String = "current"

        Public txt_ContactDataFields_All As String = "all"
        Public txt_ContactDataFields_DisplayMask As String = "display mask"
        Public txt_ContactDataFields_DetailMask As String = "detail mask"
        Public txt_ContactDataFields_DisplayAndDetailMask As String = "display and detail mask"
    End Class

    ''' <summary>
    ''' On OK the two keys and the file path as typed; on Cancel three empty strings.
    ''' </summary>
    Public Event Done(ByVal result As DialogResult, ByVal strContactSelectionTyp As String, ByVal strContactDataFieldsTyp As String, ByVal strFileNameAndPath As String)

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        objWriteCSV_Strings = New WriteCSV_Strings
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
            .LocalizeStrings(objWriteCSV_Strings, "CONTACT.XML", "")
        End With
        With objWriteCSV_Strings
            LB_ContactSelection.Items.AddRange(New String() {.txt_ContactSelection_All, .txt_ContactSelection_AllFiltered, .txt_ContactSelection_Current})
            LB_ContactDataFields.Items.AddRange(New String() {.txt_ContactDataFields_All, .txt_ContactDataFields_DisplayMask, .txt_ContactDataFields_DetailMask, .txt_ContactDataFields_DisplayAndDetailMask})
        End With
    End Sub

    ''' <summary>Presets the lists at the given keys (the first when empty or unknown) and the path (the default name when empty).</summary>
    Public Sub Start_frmWriteContactDataInCSVFile(ByVal selTyp As String, ByVal fieldsTyp As String, ByVal path As String)
        ' IndexOf gives -1 for a key not in the array, an empty one included, and Math.Max lifts
        ' it to 0: selTyp "" selects entry 0, the key C_CONTACTSELECTIONTYPE_ALL.
        LB_ContactSelection.SelectedIndex = Math.Max(0, Array.IndexOf(m_SelectionKeys, selTyp))
        LB_ContactDataFields.SelectedIndex = Math.Max(0, Array.IndexOf(m_FieldsKeys, fieldsTyp))
        ' The default is C_FILENAME_DEFAULT followed by C_FILENAME_TYP_CSV; a path the user types
        ' is not checked before Done.
        If path = "" Then path = clsContactDefines.C_FILENAME_DEFAULT & clsContactDefines.C_FILENAME_TYP_CSV
        TB_FileName.Text = path
        ActiveControl = LB_ContactSelection
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        ' Start_frmWriteContactDataInCSVFile must run before OK can be pressed: before it no entry
        ' is selected, and index -1 would throw here.
        RaiseEvent Done(System.Windows.Forms.DialogResult.OK, m_SelectionKeys(LB_ContactSelection.SelectedIndex), m_FieldsKeys(LB_ContactDataFields.SelectedIndex), TB_FileName.Text)
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done(System.Windows.Forms.DialogResult.Cancel, "", "", "")
    End Sub

    ' The window's X acts as Cancel and only hides the form.
    Private Sub frmWriteContactDataInCSVFile_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user close of the visible form becomes Cancel; a close by code or of the hidden
        ' form goes through normally. Done's handler runs before Hide, while the form is still
        ' visible.
        If e.CloseReason = CloseReason.UserClosing AndAlso Visible Then
            e.Cancel = True
            BT_Cancel_Click(Me, EventArgs.Empty)
            Hide()
        End If
    End Sub
End Class
