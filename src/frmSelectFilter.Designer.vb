<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectFilter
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
        Me.L_FilterRule = New System.Windows.Forms.Label
        Me.LB_FilterRule = New System.Windows.Forms.ListBox
        Me.L_FilterValue = New System.Windows.Forms.Label
        Me.TB_FilterValue = New Pronto.Controls.TextBox
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_FilterRule
        '
        Me.L_FilterRule.Location = New System.Drawing.Point(3, 10)
        Me.L_FilterRule.Name = "L_FilterRule"
        Me.L_FilterRule.Size = New System.Drawing.Size(267, 18)
        Me.L_FilterRule.Text = "filter"
        '
        'LB_FilterRule
        '
        Me.LB_FilterRule.Location = New System.Drawing.Point(3, 30)
        Me.LB_FilterRule.Name = "LB_FilterRule"
        Me.LB_FilterRule.Size = New System.Drawing.Size(267, 75)
        Me.LB_FilterRule.TabIndex = 0
        '
        'L_FilterValue
        '
        Me.L_FilterValue.Location = New System.Drawing.Point(3, 110)
        Me.L_FilterValue.Name = "L_FilterValue"
        Me.L_FilterValue.Size = New System.Drawing.Size(267, 18)
        Me.L_FilterValue.Text = "value"
        '
        'TB_FilterValue
        '
        Me.TB_FilterValue.Location = New System.Drawing.Point(3, 130)
        Me.TB_FilterValue.Name = "TB_FilterValue"
        Me.TB_FilterValue.Size = New System.Drawing.Size(267, 23)
        Me.TB_FilterValue.TabIndex = 1
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 160)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 23)
        Me.BT_OK.TabIndex = 2
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 160)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 23)
        Me.BT_Cancel.TabIndex = 3
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmSelectFilter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.TB_FilterValue)
        Me.Controls.Add(Me.L_FilterValue)
        Me.Controls.Add(Me.LB_FilterRule)
        Me.Controls.Add(Me.L_FilterRule)
        Me.Name = "frmSelectFilter"
        Me.Text = "filter"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_FilterRule As System.Windows.Forms.Label
    Friend WithEvents LB_FilterRule As System.Windows.Forms.ListBox
    Friend WithEvents L_FilterValue As System.Windows.Forms.Label
    Friend WithEvents TB_FilterValue As Pronto.Controls.TextBox
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
