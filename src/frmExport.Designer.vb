Option Strict Off
Option Explicit On 
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExport
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.L_ContactSelection = New System.Windows.Forms.Label
        Me.LB_ContactSelection = New System.Windows.Forms.ListBox
        Me.L_ContactDataFields = New System.Windows.Forms.Label
        Me.LB_ContactDataFields = New System.Windows.Forms.ListBox
        Me.L_FileOrFolder = New System.Windows.Forms.Label
        Me.TB_FileOrFolder = New Pronto.Controls.TextBox
        Me.L_ExportTyp = New System.Windows.Forms.Label
        Me.LB_ExportTyp = New System.Windows.Forms.ListBox
        Me.BT_Browse = New System.Windows.Forms.Button
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'L_ContactSelection
        '
        Me.L_ContactSelection.Location = New System.Drawing.Point(3, 50)
        Me.L_ContactSelection.Name = "L_ContactSelection"
        Me.L_ContactSelection.Size = New System.Drawing.Size(120, 18)
        Me.L_ContactSelection.Text = "contact selection"
        '
        'LB_ContactSelection
        '
        Me.LB_ContactSelection.Location = New System.Drawing.Point(130, 50)
        Me.LB_ContactSelection.Name = "LB_ContactSelection"
        Me.LB_ContactSelection.Size = New System.Drawing.Size(150, 18)
        Me.LB_ContactSelection.TabIndex = 1
        '
        'L_ContactDataFields
        '
        Me.L_ContactDataFields.Location = New System.Drawing.Point(3, 70)
        Me.L_ContactDataFields.Name = "L_ContactDataFields"
        Me.L_ContactDataFields.Size = New System.Drawing.Size(120, 18)
        Me.L_ContactDataFields.Text = "contact data fields"
        '
        'LB_ContactDataFields
        '
        Me.LB_ContactDataFields.Location = New System.Drawing.Point(130, 70)
        Me.LB_ContactDataFields.Name = "LB_ContactDataFields"
        Me.LB_ContactDataFields.Size = New System.Drawing.Size(150, 18)
        Me.LB_ContactDataFields.TabIndex = 3
        '
        'L_FileOrFolder
        '
        Me.L_FileOrFolder.Location = New System.Drawing.Point(3, 90)
        Me.L_FileOrFolder.Name = "L_FileOrFolder"
        Me.L_FileOrFolder.Size = New System.Drawing.Size(200, 18)
        Me.L_FileOrFolder.Text = "export to"
        '
        'TB_FileOrFolder
        '
        Me.TB_FileOrFolder.Location = New System.Drawing.Point(3, 110)
        Me.TB_FileOrFolder.Name = "TB_FileOrFolder"
        Me.TB_FileOrFolder.Size = New System.Drawing.Size(277, 23)
        Me.TB_FileOrFolder.TabIndex = 5
        '
        'L_ExportTyp
        '
        Me.L_ExportTyp.Location = New System.Drawing.Point(3, 30)
        Me.L_ExportTyp.Name = "L_ExportTyp"
        Me.L_ExportTyp.Size = New System.Drawing.Size(120, 18)
        Me.L_ExportTyp.Text = "Export Typ"
        '
        'LB_ExportTyp
        '
        Me.LB_ExportTyp.Location = New System.Drawing.Point(130, 30)
        Me.LB_ExportTyp.Name = "LB_ExportTyp"
        Me.LB_ExportTyp.Size = New System.Drawing.Size(150, 18)
        Me.LB_ExportTyp.TabIndex = 7
        '
        'BT_Browse
        '
        Me.BT_Browse.Location = New System.Drawing.Point(30, 135)
        Me.BT_Browse.Name = "BT_Browse"
        Me.BT_Browse.Size = New System.Drawing.Size(100, 18)
        Me.BT_Browse.TabIndex = 8
        Me.BT_Browse.Text = "browse ..."
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(20, 155)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(100, 18)
        Me.BT_OK.TabIndex = 9
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(140, 155)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(100, 18)
        Me.BT_Cancel.TabIndex = 10
        Me.BT_Cancel.Text = "&Cancel"
        '
        'frmExport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.BT_Browse)
        Me.Controls.Add(Me.LB_ExportTyp)
        Me.Controls.Add(Me.L_ExportTyp)
        Me.Controls.Add(Me.TB_FileOrFolder)
        Me.Controls.Add(Me.L_FileOrFolder)
        Me.Controls.Add(Me.LB_ContactDataFields)
        Me.Controls.Add(Me.L_ContactDataFields)
        Me.Controls.Add(Me.LB_ContactSelection)
        Me.Controls.Add(Me.L_ContactSelection)
        Me.Menu = Me.mainMenu1
        Me.Name = "frmExport"
        Me.Text = "frmExport"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents L_ContactSelection As System.Windows.Forms.Label
    Friend WithEvents LB_ContactSelection As System.Windows.Forms.ListBox
    Friend WithEvents L_ContactDataFields As System.Windows.Forms.Label
    Friend WithEvents LB_ContactDataFields As System.Windows.Forms.ListBox
    Friend WithEvents L_FileOrFolder As System.Windows.Forms.Label
    Friend WithEvents TB_FileOrFolder As Pronto.Controls.TextBox
    Friend WithEvents L_ExportTyp As System.Windows.Forms.Label
    Friend WithEvents LB_ExportTyp As System.Windows.Forms.ListBox
    Friend WithEvents BT_Browse As System.Windows.Forms.Button
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button
#End Region
End Class
