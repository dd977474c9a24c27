<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSearch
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
        Me.L_SearchStr = New System.Windows.Forms.Label
        Me.TB_SearchStr = New Pronto.Controls.TextBox
        Me.L_SearchDir = New System.Windows.Forms.Label
        Me.LB_SearchDir = New System.Windows.Forms.ListBox
        Me.CB_DetailMaskToo = New System.Windows.Forms.CheckBox
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_SearchStr
        '
        Me.L_SearchStr.Location = New System.Drawing.Point(3, 10)
        Me.L_SearchStr.Name = "L_SearchStr"
        Me.L_SearchStr.Size = New System.Drawing.Size(267, 18)
        Me.L_SearchStr.Text = "search for"
        '
        'TB_SearchStr
        '
        Me.TB_SearchStr.Location = New System.Drawing.Point(3, 30)
        Me.TB_SearchStr.Name = "TB_SearchStr"
        Me.TB_SearchStr.Size = New System.Drawing.Size(267, 23)
        Me.TB_SearchStr.TabIndex = 0
        '
        'L_SearchDir
        '
        Me.L_SearchDir.Location = New System.Drawing.Point(3, 60)
        Me.L_SearchDir.Name = "L_SearchDir"
        Me.L_SearchDir.Size = New System.Drawing.Size(100, 18)
        Me.L_SearchDir.Text = "direction"
        '
        'LB_SearchDir
        '
        Me.LB_SearchDir.Location = New System.Drawing.Point(120, 60)
        Me.LB_SearchDir.Name = "LB_SearchDir"
        Me.LB_SearchDir.Size = New System.Drawing.Size(150, 36)
        Me.LB_SearchDir.TabIndex = 1
        '
        'CB_DetailMaskToo
        '
        Me.CB_DetailMaskToo.Location = New System.Drawing.Point(3, 100)
        Me.CB_DetailMaskToo.Name = "CB_DetailMaskToo"
        Me.CB_DetailMaskToo.Size = New System.Drawing.Size(267, 20)
        Me.CB_DetailMaskToo.TabIndex = 2
        Me.CB_DetailMaskToo.Text = "search in the display detail mask too"
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 130)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 23)
        Me.BT_OK.TabIndex = 3
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 130)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 23)
        Me.BT_Cancel.TabIndex = 4
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.CB_DetailMaskToo)
        Me.Controls.Add(Me.LB_SearchDir)
        Me.Controls.Add(Me.L_SearchDir)
        Me.Controls.Add(Me.TB_SearchStr)
        Me.Controls.Add(Me.L_SearchStr)
        Me.Name = "frmSearch"
        Me.Text = "search"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_SearchStr As System.Windows.Forms.Label
    Friend WithEvents TB_SearchStr As Pronto.Controls.TextBox
    Friend WithEvents L_SearchDir As System.Windows.Forms.Label
    Friend WithEvents LB_SearchDir As System.Windows.Forms.ListBox
    Friend WithEvents CB_DetailMaskToo As System.Windows.Forms.CheckBox
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
