''' <summary>
''' Picks one of the contact's phone numbers to dial. The result goes to the caller through
''' Selected, then Done.
''' </summary>
Public Class frmSelectPhoneNumber
    Private WithEvents FormReader As Pronto.FormReader

    Public Event Done()
    Public Event Selected(ByVal PhoneNumber As clsPhoneNumber, ByVal DialType As Pronto.Applications.Connection.AppConnectionDial.enDialTyp)
    Public DialType As Pronto.Applications.Connection.AppConnectionDial.enDialTyp
    Public PhoneNumbers As clsPhoneNumbers

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
        End With
    End Sub

    Public Sub Start()
        LB_PhoneNumbers.Items.Clear()
        For Each objPhoneNumber As clsPhoneNumber In PhoneNumbers
            LB_PhoneNumbers.Items.Add(objPhoneNumber.FieldName & " " & objPhoneNumber.Number)
        Next
        ' A contact may have no phone number; OK then hands on Nothing.
        If LB_PhoneNumbers.Items.Count > 0 Then LB_PhoneNumbers.SelectedIndex = 0
        ActiveControl = LB_PhoneNumbers
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        Dim objPhoneNumber As clsPhoneNumber = Nothing
        If LB_PhoneNumbers.SelectedIndex >= 0 Then objPhoneNumber = PhoneNumbers.PhoneNumber(LB_PhoneNumbers.SelectedIndex)
        RaiseEvent Selected(objPhoneNumber, DialType)
        RaiseEvent Done()
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done()
    End Sub

    ' The window's X acts as Cancel and only hides the form.
    Private Sub frmSelectPhoneNumber_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing AndAlso Visible Then
            e.Cancel = True
            BT_Cancel_Click(Me, EventArgs.Empty)
            Hide()
        End If
    End Sub
End Class
