<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectFieldNames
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
        Me.L_FieldNames = New System.Windows.Forms.Label
        Me.LB_FieldNames = New System.Windows.Forms.ListBox
        Me.L_FieldName = New System.Windows.Forms.Label
        Me.TB_FieldName = New Pronto.Controls.TextBox
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_FieldNames
        '
        Me.L_FieldNames.Location = New System.Drawing.Point(3, 30)
        Me.L_FieldNames.Name = "L_FieldNames"
        Me.L_FieldNames.Size = New System.Drawing.Size(115, 18)
        Me.L_FieldNames.Text = "field"
        '
        'LB_FieldNames
        '
        Me.LB_FieldNames.Location = New System.Drawing.Point(120, 30)
        Me.LB_FieldNames.Name = "LB_FieldNames"
        Me.LB_FieldNames.Size = New System.Drawing.Size(150, 18)
        Me.LB_FieldNames.TabIndex = 0
        '
        'L_FieldName
        '
        Me.L_FieldName.Location = New System.Drawing.Point(3, 50)
        Me.L_FieldName.Name = "L_FieldName"
        Me.L_FieldName.Size = New System.Drawing.Size(250, 18)
        Me.L_FieldName.Text = "field name"
        '
        'TB_FieldName
        '
        Me.TB_FieldName.Location = New System.Drawing.Point(3, 70)
        Me.TB_FieldName.Name = "TB_FieldName"
        Me.TB_FieldName.Size = New System.Drawing.Size(267, 23)
        Me.TB_FieldName.TabIndex = 1
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 140)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 23)
        Me.BT_OK.TabIndex = 2
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 140)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 23)
        Me.BT_Cancel.TabIndex = 3
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmSelectFieldNames
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.TB_FieldName)
        Me.Controls.Add(Me.L_FieldName)
        Me.Controls.Add(Me.LB_FieldNames)
        Me.Controls.Add(Me.L_FieldNames)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmSelectFieldNames"
        Me.Text = "Field names"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_FieldNames As System.Windows.Forms.Label
    Friend WithEvents LB_FieldNames As System.Windows.Forms.ListBox
    Friend WithEvents L_FieldName As System.Windows.Forms.Label
    Friend WithEvents TB_FieldName As Pronto.Controls.TextBox
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
