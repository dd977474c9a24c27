<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImport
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
        Me.CB_Delete = New System.Windows.Forms.CheckBox
        Me.L_ImportTyp = New System.Windows.Forms.Label
        Me.LB_ImportTyp = New System.Windows.Forms.ListBox
        Me.L_FileOrFolder = New System.Windows.Forms.Label
        Me.TB_FileOrFolder = New Pronto.Controls.TextBox
        Me.BT_Browse = New System.Windows.Forms.Button
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CB_Delete
        '
        Me.CB_Delete.Location = New System.Drawing.Point(3, 30)
        Me.CB_Delete.Name = "CB_Delete"
        Me.CB_Delete.Size = New System.Drawing.Size(267, 20)
        Me.CB_Delete.TabIndex = 0
        Me.CB_Delete.Text = "delete actual contacts before importing"
        '
        'L_ImportTyp
        '
        Me.L_ImportTyp.Location = New System.Drawing.Point(3, 55)
        Me.L_ImportTyp.Name = "L_ImportTyp"
        Me.L_ImportTyp.Size = New System.Drawing.Size(100, 18)
        Me.L_ImportTyp.Text = "Import typ"
        '
        'LB_ImportTyp
        '
        Me.LB_ImportTyp.Location = New System.Drawing.Point(120, 55)
        Me.LB_ImportTyp.Name = "LB_ImportTyp"
        Me.LB_ImportTyp.Size = New System.Drawing.Size(150, 18)
        Me.LB_ImportTyp.TabIndex = 2
        '
        'L_FileOrFolder
        '
        Me.L_FileOrFolder.Location = New System.Drawing.Point(3, 75)
        Me.L_FileOrFolder.Name = "L_FileOrFolder"
        Me.L_FileOrFolder.Size = New System.Drawing.Size(250, 18)
        Me.L_FileOrFolder.Text = "import from"
        '
        'TB_FileOrFolder
        '
        Me.TB_FileOrFolder.Location = New System.Drawing.Point(3, 95)
        Me.TB_FileOrFolder.Name = "TB_FileOrFolder"
        Me.TB_FileOrFolder.Size = New System.Drawing.Size(267, 23)
        Me.TB_FileOrFolder.TabIndex = 4
        '
        'BT_Browse
        '
        Me.BT_Browse.Location = New System.Drawing.Point(20, 120)
        Me.BT_Browse.Name = "BT_Browse"
        Me.BT_Browse.Size = New System.Drawing.Size(100, 18)
        Me.BT_Browse.TabIndex = 5
        Me.BT_Browse.Text = "browse ..."
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 140)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 18)
        Me.BT_OK.TabIndex = 6
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 140)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 18)
        Me.BT_Cancel.TabIndex = 7
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmImport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.BT_Browse)
        Me.Controls.Add(Me.TB_FileOrFolder)
        Me.Controls.Add(Me.L_FileOrFolder)
        Me.Controls.Add(Me.LB_ImportTyp)
        Me.Controls.Add(Me.L_ImportTyp)
        Me.Controls.Add(Me.CB_Delete)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmImport"
        Me.Text = "frmImport"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CB_Delete As System.Windows.Forms.CheckBox
    Friend WithEvents L_ImportTyp As System.Windows.Forms.Label
    Friend WithEvents LB_ImportTyp As System.Windows.Forms.ListBox
    Friend WithEvents L_FileOrFolder As System.Windows.Forms.Label
    Friend WithEvents TB_FileOrFolder As Pronto.Controls.TextBox
    Friend WithEvents BT_Browse As System.Windows.Forms.Button
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
