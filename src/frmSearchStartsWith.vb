''' <summary>
''' Asks for the start of the sort text of the contact to go to. The main form hides it after Done.
''' </summary>
Public Class frmSearchStartsWith
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal strStartsWith As String)

    Private FormReader As Pronto.FormReader

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
        End With
    End Sub

    Public Sub Start_frmSearchStartsWith()
        TB_StartsWith.Text = ""
        ActiveControl = TB_StartsWith
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        RaiseEvent Done(DialogResult.OK, TB_StartsWith.Text)
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done(DialogResult.Cancel, "")
    End Sub

    ''' <summary>The window's X acts as Cancel; the main form hides the form.</summary>
    Private Sub frmSearchStartsWith_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
        BT_Cancel_Click(sender, e)
    End Sub
End Class
