<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmWriteContactDataInCSVFile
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
        Me.L_ContactSelection = New System.Windows.Forms.Label
        Me.LB_ContactSelection = New System.Windows.Forms.ListBox
        Me.L_ContactDataFields = New System.Windows.Forms.Label
        Me.LB_ContactDataFields = New System.Windows.Forms.ListBox
        Me.L_FileName = New System.Windows.Forms.Label
        Me.TB_FileName = New Pronto.Controls.TextBox
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_ContactSelection
        '
        Me.L_ContactSelection.Location = New System.Drawing.Point(3, 30)
        Me.L_ContactSelection.Name = "L_ContactSelection"
        Me.L_ContactSelection.Size = New System.Drawing.Size(115, 18)
        Me.L_ContactSelection.Text = "contact selection"
        '
        'LB_ContactSelection
        '
        Me.LB_ContactSelection.Location = New System.Drawing.Point(120, 30)
        Me.LB_ContactSelection.Name = "LB_ContactSelection"
        Me.LB_ContactSelection.Size = New System.Drawing.Size(150, 18)
        Me.LB_ContactSelection.TabIndex = 0
        '
        'L_ContactDataFields
        '
        Me.L_ContactDataFields.Location = New System.Drawing.Point(3, 50)
        Me.L_ContactDataFields.Name = "L_ContactDataFields"
        Me.L_ContactDataFields.Size = New System.Drawing.Size(115, 18)
        Me.L_ContactDataFields.Text = "contact fields"
        '
        'LB_ContactDataFields
        '
        Me.LB_ContactDataFields.Location = New System.Drawing.Point(120, 50)
        Me.LB_ContactDataFields.Name = "LB_ContactDataFields"
        Me.LB_ContactDataFields.Size = New System.Drawing.Size(150, 18)
        Me.LB_ContactDataFields.TabIndex = 1
        '
        'L_FileName
        '
        Me.L_FileName.Location = New System.Drawing.Point(3, 70)
        Me.L_FileName.Name = "L_FileName"
        Me.L_FileName.Size = New System.Drawing.Size(250, 18)
        Me.L_FileName.Text = "file name"
        '
        'TB_FileName
        '
        Me.TB_FileName.Location = New System.Drawing.Point(3, 90)
        Me.TB_FileName.Name = "TB_FileName"
        Me.TB_FileName.Size = New System.Drawing.Size(267, 23)
        Me.TB_FileName.TabIndex = 2
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 140)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 23)
        Me.BT_OK.TabIndex = 3
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(150, 140)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 23)
        Me.BT_Cancel.TabIndex = 4
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmWriteContactDataInCSVFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.TB_FileName)
        Me.Controls.Add(Me.L_FileName)
        Me.Controls.Add(Me.LB_ContactDataFields)
        Me.Controls.Add(Me.L_ContactDataFields)
        Me.Controls.Add(Me.LB_ContactSelection)
        Me.Controls.Add(Me.L_ContactSelection)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmWriteContactDataInCSVFile"
        Me.Text = "Write CSV file"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents L_ContactSelection As System.Windows.Forms.Label
    Friend WithEvents LB_ContactSelection As System.Windows.Forms.ListBox
    Friend WithEvents L_ContactDataFields As System.Windows.Forms.Label
    Friend WithEvents LB_ContactDataFields As System.Windows.Forms.ListBox
    Friend WithEvents L_FileName As System.Windows.Forms.Label
    Friend WithEvents TB_FileName As Pronto.Controls.TextBox
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button

End Class
