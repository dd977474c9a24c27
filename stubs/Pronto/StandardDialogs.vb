' Stand-in for the notetaker's system framework (namespace Pronto): the standard dialogs. The
' message box is a real window that answers through its callback; the file and folder dialogs
' wrap those of Windows Forms.
Namespace Pronto.StandardDialogs
    Public Delegate Sub MsgBoxCallback(ByVal result As DialogResult)

    Public Class MsgBox
        Inherits Form

        Public Enum enButtons
            OK
            YesNo
            JaNein
        End Enum

        Public Enum enDefaultBt
            Button1
            Bt1
            DefaultBt1
            Ok
            Bt2
            Nein
        End Enum

        Private ReadOnly m_Callback As MsgBoxCallback

        Private Sub New(ByVal msg As String, ByVal buttons As enButtons, ByVal defaultButton As enDefaultBt, ByVal callback As MsgBoxCallback)
            m_Callback = callback
            Text = "MsgBox"
            Dim lbl As New Label With {.Text = msg, .Dock = DockStyle.Top, .Height = 60}
            Controls.Add(lbl)
            Dim results() As DialogResult = If(buttons = enButtons.OK, {DialogResult.OK}, {DialogResult.Yes, DialogResult.No})
            Dim x As Integer = 10
            For Each r As DialogResult In results
                Dim bt As New Button With {.Text = r.ToString, .Name = "BT_" & r.ToString, .Left = x, .Top = 70}
                Dim pressed As DialogResult = r
                AddHandler bt.Click, Sub() Answer(pressed)
                Controls.Add(bt)
                x += 90
            Next
            Dim second As Boolean = results.Length > 1 AndAlso (defaultButton = enDefaultBt.Bt2 OrElse defaultButton = enDefaultBt.Nein)
            ActiveControl = Controls("BT_" & results(If(second, 1, 0)).ToString)
        End Sub

        ''' <summary>Presses one of the box's buttons: the box closes and the caller hears the result.</summary>
        Public Sub Answer(ByVal result As DialogResult)
            Close()
            If m_Callback IsNot Nothing Then m_Callback.Invoke(result)
        End Sub

        Public Overloads Shared Sub Show(ByVal msg As String, ByVal buttons As enButtons, ByVal defaultButton As enDefaultBt, ByVal callback As MsgBoxCallback)
            Report("msgbox: " & msg)
            Dim box As New MsgBox(msg, buttons, defaultButton, callback)
            box.Show()
        End Sub
    End Class

    Public Class clsFileFilter
        Public FileSearchPattern As String = "*.*"
    End Class

    Public Class SelectFolderDlg
        Public Event done(ByVal result As DialogResult, ByVal fullname As String)

        Public Sub Show(ByVal startFolder As String)
            Using dlg As New FolderBrowserDialog With {.SelectedPath = startFolder}
                Dim r As DialogResult = dlg.ShowDialog()
                RaiseEvent done(r, dlg.SelectedPath)
            End Using
        End Sub
    End Class

    Public Class SaveAsDlg
        Public Enum enButton
            OK
            Cancel
        End Enum

        Public Directory As String = ""
        Public FileFilter As New clsFileFilter
        Public Event done(ByVal result As enButton, ByVal fullname As String)

        Public Sub Show()
            Show("")
        End Sub

        Public Sub Show(ByVal fileName As String)
            Using dlg As New SaveFileDialog With {.InitialDirectory = Directory, .FileName = fileName, .Filter = FileFilter.FileSearchPattern & "|" & FileFilter.FileSearchPattern}
                Dim ok As Boolean = dlg.ShowDialog() = DialogResult.OK
                RaiseEvent done(If(ok, enButton.OK, enButton.Cancel), dlg.FileName)
            End Using
        End Sub
    End Class

    Public Class OpenFileDlg
        Public Enum enButton
            enButtonOK
            enButtonCancel
        End Enum

        Public Directory As String = ""
        Public FileFilter As New clsFileFilter
        Public Event done(ByVal result As enButton, ByVal fullname As String)

        Public Sub Show()
            Using dlg As New OpenFileDialog With {.InitialDirectory = Directory, .Filter = FileFilter.FileSearchPattern & "|" & FileFilter.FileSearchPattern}
                Dim ok As Boolean = dlg.ShowDialog() = DialogResult.OK
                RaiseEvent done(If(ok, enButton.enButtonOK, enButton.enButtonCancel), dlg.FileName)
            End Using
        End Sub
    End Class
End Namespace
