<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditContact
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
        Me.P_Fields = New System.Windows.Forms.Panel
        Me.BT_OK = New System.Windows.Forms.Button
        Me.BT_Cancel = New System.Windows.Forms.Button
        Me.BT_Delete = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'P_Fields
        '
        Me.P_Fields.AutoScroll = True
        Me.P_Fields.Location = New System.Drawing.Point(0, 0)
        Me.P_Fields.Name = "P_Fields"
        Me.P_Fields.Size = New System.Drawing.Size(300, 230)
        Me.P_Fields.TabIndex = 0
        '
        'BT_OK
        '
        Me.BT_OK.Location = New System.Drawing.Point(3, 235)
        Me.BT_OK.Name = "BT_OK"
        Me.BT_OK.Size = New System.Drawing.Size(90, 23)
        Me.BT_OK.TabIndex = 1
        Me.BT_OK.Text = "&OK"
        '
        'BT_Cancel
        '
        Me.BT_Cancel.Location = New System.Drawing.Point(103, 235)
        Me.BT_Cancel.Name = "BT_Cancel"
        Me.BT_Cancel.Size = New System.Drawing.Size(90, 23)
        Me.BT_Cancel.TabIndex = 2
        Me.BT_Cancel.Text = "&Cancel"
        '
        'BT_Delete
        '
        Me.BT_Delete.Location = New System.Drawing.Point(203, 235)
        Me.BT_Delete.Name = "BT_Delete"
        Me.BT_Delete.Size = New System.Drawing.Size(90, 23)
        Me.BT_Delete.TabIndex = 3
        Me.BT_Delete.Text = "&Delete"
        '
        'frmEditContact
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.BT_Delete)
        Me.Controls.Add(Me.BT_Cancel)
        Me.Controls.Add(Me.BT_OK)
        Me.Controls.Add(Me.P_Fields)
        Me.Name = "frmEditContact"
        Me.Text = "edit contact"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents P_Fields As System.Windows.Forms.Panel
    Friend WithEvents BT_OK As System.Windows.Forms.Button
    Friend WithEvents BT_Cancel As System.Windows.Forms.Button
    Friend WithEvents BT_Delete As System.Windows.Forms.Button

End Class
