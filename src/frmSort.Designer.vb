<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSort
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
        Me.L_SortField = New System.Windows.Forms.Label
        Me.LB_SortField = New System.Windows.Forms.ListBox
        Me.CB_Resort = New System.Windows.Forms.CheckBox
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_SortField
        '
        Me.L_SortField.Location = New System.Drawing.Point(3, 10)
        Me.L_SortField.Name = "L_SortField"
        Me.L_SortField.Size = New System.Drawing.Size(267, 18)
        Me.L_SortField.Text = "sort by"
        '
        'LB_SortField
        '
        Me.LB_SortField.Location = New System.Drawing.Point(3, 30)
        Me.LB_SortField.Name = "LB_SortField"
        Me.LB_SortField.Size = New System.Drawing.Size(267, 100)
        Me.LB_SortField.TabIndex = 0
        '
        'CB_Resort
        '
        Me.CB_Resort.Location = New System.Drawing.Point(3, 135)
        Me.CB_Resort.Name = "CB_Resort"
        Me.CB_Resort.Size = New System.Drawing.Size(267, 20)
        Me.CB_Resort.TabIndex = 1
        Me.CB_Resort.Text = "sort again"
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 165)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 23)
        Me.BT_OK.TabIndex = 2
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 165)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 23)
        Me.BT_Cancel.TabIndex = 3
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmSort
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.CB_Resort)
        Me.Controls.Add(Me.LB_SortField)
        Me.Controls.Add(Me.L_SortField)
        Me.Name = "frmSort"
        Me.Text = "sort"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_SortField As System.Windows.Forms.Label
    Friend WithEvents LB_SortField As System.Windows.Forms.ListBox
    Friend WithEvents CB_Resort As System.Windows.Forms.CheckBox
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
