''' <summary>
''' Asks for the sort position of the contact to go to. The main form hides it after Done.
''' </summary>
Public Class frmGotoContact
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal intSortPosition As Integer)

    Private FormReader As Pronto.FormReader
    Private objGotoContact_Strings As New GotoContact_Strings

    Private Class GotoContact_Strings
        Public txt_Of As String = "of"
    End Class

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
            .LocalizeStrings(objGotoContact_Strings, "CONTACT.XML", "")
        End With
    End Sub

    Public Sub Start_frmGotoContact(ByVal intSortPosition As Integer, ByVal intItemCount As Integer)
        TB_Position.Text = intSortPosition.ToString
        L_Count.Text = objGotoContact_Strings.txt_Of & " " & intItemCount
        ActiveControl = TB_Position
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        RaiseEvent Done(DialogResult.OK, CInt(Val(TB_Position.Text)))
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done(DialogResult.Cancel, 0)
    End Sub

    ''' <summary>The window's X acts as Cancel; the main form hides the form.</summary>
    Private Sub frmGotoContact_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
        BT_Cancel_Click(sender, e)
    End Sub
End Class
