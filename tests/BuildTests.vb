''' <summary>
''' Smoke tests for start-up. The first test checks that the main window opens visible, has its
''' menus and adds an entry to the shared Applications menu. The second writes a language file that
''' cannot be parsed and checks that the main window and both the import and export dialogs each
''' raise a message box.
''' </summary>
Public Class BuildTests
    <Fact>
    Public Sub StartBuildsTheMainWindowWithItsMenus()
        UI.Run(Sub()
                   ResetStore()
                   Dim app As clsAppContacts = StartApp()
                   Assert.True(app.Visible)
                   Assert.Equal(5, app.Menu.MenuItems(0).MenuItems.Count)
                   Assert.NotNull(MenuItemOf(app, "&next contact"))
                   ' ApplicationsMenu is shared and keeps the entries of earlier instances, so the
                   ' test looks for any entry that begins with the name instead of counting
                   ' entries.
                   Assert.Contains(Pronto.AppManager.ApplicationsMenu.MenuItems.Cast(Of MenuItem), Function(mi) mi.Text.StartsWith("Address book"))
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>The main window and the import and export dialogs tell of an unreadable language file.</summary>
    <Fact>
    Public Sub AnUnreadableLanguageFileIsReported()
        UI.Run(Sub()
                   ResetStore()
                   Dim file As String = IO.Path.Combine(DataFolder, "CONTACT.XML")
                   ' The XML is left unclosed, so XmlDocument.Load in the stub's FindSection
                   ' throws whenever a form localises from this file.
                   IO.File.WriteAllText(file, "<DATA><clsAppContacts>")
                   Try
                       For Each make As Func(Of Form) In New Func(Of Form)() {Function() New clsAppContacts, Function() New frmImport, Function() New frmExport}
                           Dim form As Form = Nothing
                           ' The form is built inside Output, so the stub's "msgbox: " report is
                           ' captured while the form is being constructed.
                           Assert.Contains("msgbox: ", Output(Sub() form = make()))
                           AnswerMsgBox(DialogResult.OK)
                           form.Close()
                       Next
                   Finally
                       IO.File.Delete(file)
                   End Try
               End Sub)
    End Sub
End Class
