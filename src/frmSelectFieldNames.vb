''' <summary>
''' Field names dialog: the user picks a field and gives it a new name, kept from one start to the
''' next. The result goes to the caller through Done.
''' </summary>
Public Class frmSelectFieldNames
    Private WithEvents FormReader As Pronto.FormReader

    Public Event Done(ByVal result As DialogResult, ByVal NewFieldName As String, ByVal FieldNumber As Integer)

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
        End With
    End Sub

    ''' <summary>Lists fields 1 to FieldCount (list index n - 1) and selects the one with the given code, else the first.</summary>
    Public Sub Start_frmSelectFieldNames(ByVal FieldCode As String)
        LB_FieldNames.Items.Clear()
        For n As Integer = 1 To FieldCount
            LB_FieldNames.Items.Add(Get_LocalisedFieldNameLong(n))
            If modGlobals.FieldCode(n) = FieldCode Then LB_FieldNames.SelectedIndex = n - 1
        Next
        If LB_FieldNames.SelectedIndex < 0 Then LB_FieldNames.SelectedIndex = 0
        ActiveControl = LB_FieldNames
    End Sub

    Private Sub LB_FieldNames_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LB_FieldNames.SelectedIndexChanged
        TB_FieldName.Text = LB_FieldNames.Text
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        Dim n As Integer = LB_FieldNames.SelectedIndex + 1
        clsXMLContactLang.SetFieldName(n, TB_FieldName.Text)
        RaiseEvent Done(System.Windows.Forms.DialogResult.OK, TB_FieldName.Text, n)
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done(System.Windows.Forms.DialogResult.Cancel, "", 0)
    End Sub

    ' The window's X acts as Cancel and only hides the form.
    Private Sub frmSelectFieldNames_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Visible Then
            e.Cancel = True
            BT_Cancel_Click(Me, EventArgs.Empty)
            Hide()
        End If
    End Sub
End Class
