<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectMask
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
        Me.L_DisplayMasterMask = New System.Windows.Forms.Label
        Me.LB_DisplayMasterMask = New System.Windows.Forms.ListBox
        Me.L_DisplayDetailMask = New System.Windows.Forms.Label
        Me.LB_DisplayDetailMask = New System.Windows.Forms.ListBox
        Me.L_EditMask = New System.Windows.Forms.Label
        Me.LB_EditMask = New System.Windows.Forms.ListBox
        Me.L_Parting = New System.Windows.Forms.Label
        Me.LB_Parting = New System.Windows.Forms.ListBox
        Me.CB_ReSort = New System.Windows.Forms.CheckBox
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_DisplayMasterMask
        '
        Me.L_DisplayMasterMask.Location = New System.Drawing.Point(3, 30)
        Me.L_DisplayMasterMask.Name = "L_DisplayMasterMask"
        Me.L_DisplayMasterMask.Size = New System.Drawing.Size(115, 18)
        Me.L_DisplayMasterMask.Text = "display mask"
        '
        'LB_DisplayMasterMask
        '
        Me.LB_DisplayMasterMask.Location = New System.Drawing.Point(120, 30)
        Me.LB_DisplayMasterMask.Name = "LB_DisplayMasterMask"
        Me.LB_DisplayMasterMask.Size = New System.Drawing.Size(150, 18)
        Me.LB_DisplayMasterMask.TabIndex = 0
        '
        'L_DisplayDetailMask
        '
        Me.L_DisplayDetailMask.Location = New System.Drawing.Point(3, 50)
        Me.L_DisplayDetailMask.Name = "L_DisplayDetailMask"
        Me.L_DisplayDetailMask.Size = New System.Drawing.Size(115, 18)
        Me.L_DisplayDetailMask.Text = "detail mask"
        '
        'LB_DisplayDetailMask
        '
        Me.LB_DisplayDetailMask.Location = New System.Drawing.Point(120, 50)
        Me.LB_DisplayDetailMask.Name = "LB_DisplayDetailMask"
        Me.LB_DisplayDetailMask.Size = New System.Drawing.Size(150, 18)
        Me.LB_DisplayDetailMask.TabIndex = 1
        '
        'L_EditMask
        '
        Me.L_EditMask.Location = New System.Drawing.Point(3, 70)
        Me.L_EditMask.Name = "L_EditMask"
        Me.L_EditMask.Size = New System.Drawing.Size(115, 18)
        Me.L_EditMask.Text = "edit mask"
        '
        'LB_EditMask
        '
        Me.LB_EditMask.Location = New System.Drawing.Point(120, 70)
        Me.LB_EditMask.Name = "LB_EditMask"
        Me.LB_EditMask.Size = New System.Drawing.Size(150, 18)
        Me.LB_EditMask.TabIndex = 2
        '
        'L_Parting
        '
        Me.L_Parting.Location = New System.Drawing.Point(3, 90)
        Me.L_Parting.Name = "L_Parting"
        Me.L_Parting.Size = New System.Drawing.Size(115, 18)
        Me.L_Parting.Text = "parting"
        '
        'LB_Parting
        '
        Me.LB_Parting.Location = New System.Drawing.Point(120, 90)
        Me.LB_Parting.Name = "LB_Parting"
        Me.LB_Parting.Size = New System.Drawing.Size(150, 18)
        Me.LB_Parting.TabIndex = 3
        '
        'CB_ReSort
        '
        Me.CB_ReSort.Location = New System.Drawing.Point(3, 110)
        Me.CB_ReSort.Name = "CB_ReSort"
        Me.CB_ReSort.Size = New System.Drawing.Size(267, 20)
        Me.CB_ReSort.TabIndex = 4
        Me.CB_ReSort.Text = "sort again"
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 140)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 23)
        Me.BT_OK.TabIndex = 5
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 140)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 23)
        Me.BT_Cancel.TabIndex = 6
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmSelectMask
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.CB_ReSort)
        Me.Controls.Add(Me.LB_Parting)
        Me.Controls.Add(Me.L_Parting)
        Me.Controls.Add(Me.LB_EditMask)
        Me.Controls.Add(Me.L_EditMask)
        Me.Controls.Add(Me.LB_DisplayDetailMask)
        Me.Controls.Add(Me.L_DisplayDetailMask)
        Me.Controls.Add(Me.LB_DisplayMasterMask)
        Me.Controls.Add(Me.L_DisplayMasterMask)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmSelectMask"
        Me.Text = "Mask profiles"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_DisplayMasterMask As System.Windows.Forms.Label
    Friend WithEvents LB_DisplayMasterMask As System.Windows.Forms.ListBox
    Friend WithEvents L_DisplayDetailMask As System.Windows.Forms.Label
    Friend WithEvents LB_DisplayDetailMask As System.Windows.Forms.ListBox
    Friend WithEvents L_EditMask As System.Windows.Forms.Label
    Friend WithEvents LB_EditMask As System.Windows.Forms.ListBox
    Friend WithEvents L_Parting As System.Windows.Forms.Label
    Friend WithEvents LB_Parting As System.Windows.Forms.ListBox
    Friend WithEvents CB_ReSort As System.Windows.Forms.CheckBox
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
