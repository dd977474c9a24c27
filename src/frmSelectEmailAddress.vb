''' <summary>
''' Picks one of the contact's e-mail addresses for the mail program. The result goes to the caller
''' through Selected, then Done.
''' </summary>
Public Class frmSelectEmailAddress
    Private WithEvents FormReader As Pronto.FormReader

    Public Event Done(ByVal boOk As Boolean)
    Public Event Selected(ByVal EmailAddress As clsEmailAddress, ByVal ContactDataTyp As Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp, ByVal strShow As String)
    Public ContactDataTyp As Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp
    Public EmailAddresses As clsEmailAddresses
    Public strShow As String = ""

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
        End With
    End Sub

    ''' <summary>The caller opens this only for two or more addresses.</summary>
    Public Sub Init()
        LB_EmailAddresses.Items.Clear()
        For Each objEmailAddress As clsEmailAddress In EmailAddresses
            LB_EmailAddresses.Items.Add(objEmailAddress.FieldName & " " & objEmailAddress.FieldValue)
        Next
        LB_EmailAddresses.SelectedIndex = 0
        ActiveControl = LB_EmailAddresses
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        RaiseEvent Selected(EmailAddresses.EmailAddress(LB_EmailAddresses.SelectedIndex), ContactDataTyp, strShow)
        RaiseEvent Done(True)
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done(False)
    End Sub

    ' The window's X acts as Cancel and only hides the form.
    Private Sub frmSelectEmailAddress_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Visible Then
            e.Cancel = True
            BT_Cancel_Click(Me, EventArgs.Empty)
            Hide()
        End If
    End Sub
End Class
