' Stand-in for the notetaker's system framework (namespace Pronto): the application manager that
' puts a program into the device's Applications menu.
Namespace Pronto
    Public Class AppManager
        Public Enum MenuSection
            Applications
        End Enum

        ''' <summary>The device's Applications menu; every program's AddMenuItem lands here.</summary>
        Public Shared ReadOnly ApplicationsMenu As New MenuItem("Applications")

        Public Event On_MenuItemClick(ByVal mi As MenuItem)

        Public Sub New(ByVal form As Form)
        End Sub

        Public Sub AddMenuItem(ByVal text As String, ByVal section As MenuSection, ByVal order As Integer)
            Dim mi As New MenuItem(text)
            mi.MergeOrder = order
            AddHandler mi.Click, Sub(sender As Object, e As EventArgs) RaiseEvent On_MenuItemClick(mi)
            ApplicationsMenu.MenuItems.Add(mi)
        End Sub
    End Class
End Namespace
