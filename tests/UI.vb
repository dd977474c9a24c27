Imports System.Threading
Imports InTheHand.WindowsMobile.PocketOutlook

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the tests' window work on one STA thread, as the program runs on its own, with a data folder
''' of its own for the stand-ins' files.
''' </summary>
Public Module UI
    Private ReadOnly Work As New System.Collections.Concurrent.BlockingCollection(Of Action)
    Private ReadOnly Thread As Thread = StartThread()
    Public ReadOnly DataFolder As String = SetDataFolder()

    Private Function SetDataFolder() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "dalveren-tests-" & Process.GetCurrentProcess().Id)
        Environment.SetEnvironmentVariable("DALVEREN_DATA", folder)
        Return folder
    End Function

    Private Function StartThread() As Thread
        Dim t As New Thread(Sub()
                                For Each a As Action In Work.GetConsumingEnumerable()
                                    a()
                                Next
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        Return t
    End Function

    ''' <summary>Runs the action on the window thread and waits; its exception fails the test.</summary>
    Public Sub Run(ByVal action As Action)
        Dim failure As Exception = Nothing
        Using finished As New ManualResetEventSlim
            Work.Add(Sub()
                         Try
                             action()
                         Catch ex As Exception
                             failure = ex
                         End Try
                         finished.Set()
                     End Sub)
            finished.Wait()
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    ''' <summary>Lets the window's messages and timers run for a while.</summary>
    Public Sub Pump(Optional ByVal ms As Integer = 300)
        Dim until As Date = Date.Now.AddMilliseconds(ms)
        Do
            System.Windows.Forms.Application.DoEvents()
            Thread.Sleep(10)
        Loop While Date.Now < until
    End Sub

    ''' <summary>The standard user settings and an empty store, then the given contacts stored in order.</summary>
    Public Sub ResetStore(ParamArray contacts As Contact())
        IO.File.Delete(IO.Path.Combine(DataFolder, "CONTACTUSER.XML"))
        clsXMLContactUser.RestoreDefaults()
        clsContactSettings.RestoreDefaults()
        clsXMLContactLang.Init()
        Dim items As ContactCollection = clsContactGlobal.OL_App.Contacts.Items
        For Each c As Contact In items.Cast(Of Contact).ToList()
            c.Delete()
        Next
        For Each c As Contact In contacts
            Dim stored As Contact = items.AddNew()
            For Each p As Reflection.PropertyInfo In GetType(Contact).GetProperties()
                If p.Name <> "ItemId" Then p.SetValue(stored, p.GetValue(c))
            Next
            stored.Update()
        Next
    End Sub

    ''' <summary>Starts the program's main window as Sub Main does, shown and active.</summary>
    Public Function StartApp() As clsAppContacts
        Dim app As New clsAppContacts
        app.Show()
        app.Activate()
        Pump()
        Return app
    End Function

    ''' <summary>The menu item whose text starts with the given text, anywhere in the form's menu.</summary>
    Public Function MenuItemOf(ByVal form As Form, ByVal text As String) As MenuItem
        Dim found As MenuItem = FindItem(form.Menu.MenuItems, text)
        If found Is Nothing Then Throw New ArgumentException("no menu item " & text)
        Return found
    End Function

    Private Function FindItem(ByVal items As Menu.MenuItemCollection, ByVal text As String) As MenuItem
        For Each mi As MenuItem In items
            If mi.Text.StartsWith(text) Then Return mi
            Dim inner As MenuItem = FindItem(mi.MenuItems, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Sub Click(ByVal form As Form, ByVal text As String)
        MenuItemOf(form, text).PerformClick()
        Pump()
    End Sub

    ''' <summary>A key pressed on the form (F1 to F4 are the device keys D1 to D4).</summary>
    Public Sub PressKey(ByVal form As Form, ByVal key As Keys)
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {New KeyEventArgs(key)})
        Pump()
    End Sub

    Public Function ControlOf(ByVal form As Form, ByVal name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    Public Function Display(ByVal form As Form) As String
        Return ControlOf(form, "txtDisplay").Text
    End Function

    Public Function Speech(ByVal form As Form) As String
        Return ControlOf(form, "txtSpeech").Text
    End Function

    ''' <summary>The open window of the given type, e.g. a dialog that the program showed.</summary>
    Public Function OpenForm(Of T As Form)() As T
        Return System.Windows.Forms.Application.OpenForms.OfType(Of T)().LastOrDefault()
    End Function

    ''' <summary>Presses a button of the open message box.</summary>
    Public Sub AnswerMsgBox(ByVal result As DialogResult)
        OpenForm(Of Pronto.StandardDialogs.MsgBox)().Answer(result)
        Pump()
    End Sub

    ''' <summary>What the stand-ins print (speech, braille, beeps, dialing, mail) while the action runs.</summary>
    Public Function Output(ByVal action As Action) As String
        Dim saved As IO.TextWriter = Console.Out
        Dim captured As New IO.StringWriter
        Console.SetOut(captured)
        Try
            action()
        Finally
            Console.SetOut(saved)
        End Try
        Return captured.ToString
    End Function

    Public Function NewContact(ByVal first As String, ByVal last As String, Optional ByVal phone As String = "", Optional ByVal city As String = "", Optional ByVal street As String = "") As Contact
        Return New Contact With {.FirstName = first, .LastName = last, .HomeTelephoneNumber = phone, .HomeAddressCity = city, .HomeAddressStreet = street}
    End Function

    ''' <summary>Three contacts, stored out of their display order.</summary>
    Public Sub ThreeContacts()
        ResetStore(NewContact("Eva", "Fink", "333", "Essen", "Eichenweg"), NewContact("Anna", "Berg", "111", "Berlin", "Ahornweg"), NewContact("Carl", "Dorn", "222", "Celle", "Birkenweg"))
    End Sub
End Module
