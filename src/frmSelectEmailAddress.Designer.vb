<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectEmailAddress
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.L_EmailAddresses = New System.Windows.Forms.Label
        Me.LB_EmailAddresses = New System.Windows.Forms.ListBox
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_EmailAddresses
        '
        Me.L_EmailAddresses.Location = New System.Drawing.Point(3, 30)
        Me.L_EmailAddresses.Name = "L_EmailAddresses"
        Me.L_EmailAddresses.Size = New System.Drawing.Size(115, 18)
        Me.L_EmailAddresses.Text = "e-mail address"
        '
        'LB_EmailAddresses
        '
        Me.LB_EmailAddresses.Location = New System.Drawing.Point(120, 30)
        Me.LB_EmailAddresses.Name = "LB_EmailAddresses"
        Me.LB_EmailAddresses.Size = New System.Drawing.Size(150, 18)
        Me.LB_EmailAddresses.TabIndex = 0
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 140)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 23)
        Me.BT_OK.TabIndex = 1
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 140)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 23)
        Me.BT_Cancel.TabIndex = 2
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmSelectEmailAddress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.LB_EmailAddresses)
        Me.Controls.Add(Me.L_EmailAddresses)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmSelectEmailAddress"
        Me.Text = "E-mail address"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_EmailAddresses As System.Windows.Forms.Label
    Friend WithEvents LB_EmailAddresses As System.Windows.Forms.ListBox
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
