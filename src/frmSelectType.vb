''' <summary>
''' Field list dialog for the mask ("MASKTYP": display and edit), the display ("LISTTYP") or the
''' edit ("EDITTYP") fields, with the braille field mode. The result goes to the caller through
''' NewTypeStr and BrailleFieldMode, then Done.
''' </summary>
Public Class frmSelectType
    Private WithEvents FormReader As Pronto.FormReader
    Private objSelectType_Strings As SelectType_Strings
    Private m_Typ As String

    ' One text per BRFieldModes value, in its order.
    Private Class SelectType_Strings
        Public txt_BRFM_NoBrailleFieldName As String = "no field names"
        Public txt_BRFM_FieldnamesBeforeField As String = "field names before field"
        Public txt_BRFM_FieldnamesAfterField As String = "field names after field"
        Public txt_BRFM_FieldnamesForEmptyField As String = "field names for empty fields"
    End Class

    Public Event Done()
    Public Event NewTypeStr(ByVal S As String)
    Public BrailleFieldMode As BRFieldModes

    Public Sub New(ByVal typ As String, ByVal mode As BRFieldModes)
        InitializeComponent()
        BrailleFieldMode = mode
        m_Typ = typ
        FormReader = New Pronto.FormReader(Me, False)
        objSelectType_Strings = New SelectType_Strings
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
            .LocalizeStrings(objSelectType_Strings, "CONTACT.XML", "")
        End With
        With objSelectType_Strings
            LB_BrailleFieldMode.Items.AddRange(New String() {.txt_BRFM_NoBrailleFieldName, .txt_BRFM_FieldnamesBeforeField, .txt_BRFM_FieldnamesAfterField, .txt_BRFM_FieldnamesForEmptyField})
        End With
    End Sub

    Public Sub StartSelection()
        ' The mask type starts from the display fields.
        TB_Type.Text = clsXMLContactUser.Get_ContactUserGeneral(If(m_Typ = "EDITTYP", "EDITTYP", "LISTTYP"))
        ' The mode in use, which another type dialog or a restore may have changed since.
        LB_BrailleFieldMode.SelectedIndex = CInt(clsXMLContactUser.Get_ContactUserGeneral("BRFIELDMODE"))
        ActiveControl = TB_Type
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        BrailleFieldMode = LB_BrailleFieldMode.SelectedIndex
        RaiseEvent NewTypeStr(TB_Type.Text)
        RaiseEvent Done()
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done()
    End Sub

    ' The window's X acts as Cancel and only hides the form.
    Private Sub frmSelectType_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Visible Then
            e.Cancel = True
            BT_Cancel_Click(Me, EventArgs.Empty)
            Hide()
        End If
    End Sub
End Class
