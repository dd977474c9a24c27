Public Class BuildTests
    <Fact>
    Public Sub StartBuildsTheMainWindowWithItsMenus()
        UI.Run(Sub()
                   ResetStore()
                   Dim app As clsAppContacts = StartApp()
                   Assert.True(app.Visible)
                   Assert.Equal(5, app.Menu.MenuItems(0).MenuItems.Count)
                   Assert.NotNull(MenuItemOf(app, "&next contact"))
                   Assert.Contains(Pronto.AppManager.ApplicationsMenu.MenuItems.Cast(Of MenuItem), Function(mi) mi.Text.StartsWith("Address book"))
                   app.Close()
               End Sub)
    End Sub
End Class
