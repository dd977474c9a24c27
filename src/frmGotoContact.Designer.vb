<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGotoContact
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.L_Position = New System.Windows.Forms.Label
        Me.TB_Position = New Pronto.Controls.TextBox
        Me.L_Count = New System.Windows.Forms.Label
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_Position
        '
        Me.L_Position.Location = New System.Drawing.Point(3, 10)
        Me.L_Position.Name = "L_Position"
        Me.L_Position.Size = New System.Drawing.Size(267, 18)
        Me.L_Position.Text = "go to contact number"
        '
        'TB_Position
        '
        Me.TB_Position.Location = New System.Drawing.Point(3, 30)
        Me.TB_Position.Name = "TB_Position"
        Me.TB_Position.Size = New System.Drawing.Size(100, 23)
        Me.TB_Position.TabIndex = 0
        '
        'L_Count
        '
        Me.L_Count.Location = New System.Drawing.Point(110, 33)
        Me.L_Count.Name = "L_Count"
        Me.L_Count.Size = New System.Drawing.Size(160, 18)
        Me.L_Count.Text = "of"
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 60)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 23)
        Me.BT_OK.TabIndex = 1
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 60)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 23)
        Me.BT_Cancel.TabIndex = 2
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmGotoContact
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.L_Count)
        Me.Controls.Add(Me.TB_Position)
        Me.Controls.Add(Me.L_Position)
        Me.Name = "frmGotoContact"
        Me.Text = "go to contact"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_Position As System.Windows.Forms.Label
    Friend WithEvents TB_Position As Pronto.Controls.TextBox
    Friend WithEvents L_Count As System.Windows.Forms.Label
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
