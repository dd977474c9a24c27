Imports InTheHand.WindowsMobile.PocketOutlook

''' <summary>[edit]: new, open, details and delete through the edit window (frmEditContact).</summary>
Public Class EditTests
    ''' <summary>
    ''' These are the full display lines the tests expect for the three standard contacts: the five
    ''' display fields joined by spaces.
    ''' </summary>
    Private Const Anna As String = "Anna Berg 111 Berlin Ahornweg"
    Private Const Carl As String = "Carl Dorn 222 Celle Birkenweg"
    Private Const Eva As String = "Eva Fink 333 Essen Eichenweg"

    ''' <summary>
    ''' Every call goes through OpenForm again. The notes test relies on this, calling it repeatedly
    ''' instead of keeping a reference.
    ''' </summary>
    Private Shared Function EditForm() As frmEditContact
        Return OpenForm(Of frmEditContact)()
    End Function

    ''' <summary>The field numbers of the window's text boxes, in order.</summary>
    Private Shared Function Fields(ByVal form As Form) As String
        ' Takes only controls placed directly in P_Fields whose names start with "TB_Field".
        ' Substring(8) removes that eight-letter prefix, leaving the field number. The order
        ' follows the panel's Controls collection, for example "23,33,31,25,29".
        Return String.Join(",", ControlOf(form, "P_Fields").Controls.Cast(Of Control).Where(Function(c) c.Name.StartsWith("TB_Field")).Select(Function(c) c.Name.Substring(8)))
    End Function

    Private Shared Sub Type(ByVal form As Form, ByVal n As Integer, ByVal text As String)
        ' Sets the text directly; no key events are raised.
        ControlOf(form, "TB_Field" & n).Text = text
    End Sub

    Private Shared Sub Press(ByVal form As Form, ByVal button As String)
        ' DirectCast throws if the named control is not a Button.
        DirectCast(ControlOf(form, button), Button).PerformClick()
        Pump(500)
    End Sub

    ''' <summary>The store file read anew.</summary>
    Private Shared Function Stored() As List(Of Contact)
        ' Each call creates its own Application, so the list reflects whatever the application
        ' under test has written to the store by then.
        Return New InTheHand.WindowsMobile.PocketOutlook.Application().Contacts.Items.Cast(Of Contact).ToList()
    End Function

    Private Shared Function StoredNames() As String
        ' Names are joined as "first last" and sorted, so the result does not depend on store
        ' order. A contact without a last name leaves a trailing space, as in "Zoe ".
        Return String.Join(",", Stored().Select(Function(c) c.FirstName & " " & c.LastName).OrderBy(Function(s) s))
    End Function

    ''' <summary>The sort function ("1" own, "0" the store's) and the sort by the display line or a field.</summary>
    Private Shared Sub SetSort(ByVal sortFunction As String, ByVal sortField As String)
        ' The sort function goes to the SETTINGS_SELECTED section of CONTACTUSER.XML. The mask
        ' section is written only when a field is given, with SortByDisplayMasterMask set to 0
        ' alongside it. Tests call this before StartApp.
        Pronto.FormReader.WriteUserData(New clsXMLContactUser.clsSettingContactUserSelected With {.SORTFUNCTIONTYP = sortFunction}, "CONTACTUSER.XML", "SETTINGS_SELECTED")
        If sortField <> "" Then Pronto.FormReader.WriteUserData(New clsContactSettings.clsMaskSettings With {.SortByDisplayMasterMask = 0, .SortFieldSelected = sortField}, "CONTACTUSER.XML", "SETTINGS_MASKS")
    End Sub

    <Fact>
    Public Sub NewContactIsStoredAndShownInItsSortedPlace()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&new contact")
                   Dim form As frmEditContact = EditForm()
                   Assert.True(form.Visible)
                   Assert.Equal("NEW", form.Mode)
                   ' The default mask edits first name (23), last name (33) and home phone (31)
                   ' first, as the typed values and the store check below confirm.
                   Assert.Equal("23,33,31,25,29", Fields(form))
                   Assert.Equal("", ControlOf(form, "TB_Field23").Text)
                   Type(form, 23, "Bert")
                   Type(form, 33, "Cole")
                   Type(form, 31, "444")
                   Press(form, "BT_OK")
                   Assert.False(form.Visible)
                   ' The new contact becomes current, and its empty fields add no trailing words.
                   ' The moves that follow show it sorted between the first and second of the
                   ' original contacts.
                   Assert.Equal("Bert Cole 444", Display(app))
                   Click(app, "&next contact")
                   Assert.Equal(Carl, Display(app))
                   Click(app, "&previous contact")
                   Click(app, "&previous contact")
                   Assert.Equal(Anna, Display(app))
                   Assert.Equal("Anna Berg,Bert Cole,Carl Dorn,Eva Fink", StoredNames())
                   Assert.Equal("444", Stored().Single(Function(c) c.FirstName = "Bert").HomeTelephoneNumber)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub OpenContactStartsAtTheBrailleFieldAndStoresTheChange()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&next contact")
                   ' The first field plus two moves right puts the field cursor on the home phone.
                   ' The edit window then starts with focus on TB_Field31.
                   Click(app, "f&irst field of contact")
                   Click(app, "one field &right")
                   Click(app, "one field &right")
                   Click(app, "&open contact")
                   Dim form As frmEditContact = EditForm()
                   Assert.True(form.Visible)
                   Assert.Equal("EDT", form.Mode)
                   Assert.Equal("23,33,31,25,29", Fields(form))
                   Assert.Equal("TB_Field31", form.ActiveControl.Name)
                   Assert.Equal("222", ControlOf(form, "TB_Field31").Text)
                   Type(form, 31, "999")
                   Press(form, "BT_OK")
                   ' After OK, only the current field's value is shown. Going to the first field
                   ' and then one further left brings back the whole line.
                   Assert.Equal("999", Display(app))
                   Click(app, "f&irst field of contact")
                   Click(app, "one field &left")
                   Assert.Equal("Carl Dorn 999 Celle Birkenweg", Display(app))
                   Assert.Equal("999", Stored().Single(Function(c) c.FirstName = "Carl").HomeTelephoneNumber)
                   ' Editing a contact must not add a contact to the store.
                   Assert.Equal(3, Stored().Count)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DetailsEditTheDisplayDetailMaskFields()
        UI.Run(Sub()
                   ThreeContacts()
                   ' Profile 2 is written before start. Details then uses the detail mask, which
                   ' begins with last name and includes field 19, where Email1Address is stored.
                   clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(2)
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&details")
                   Dim form As frmEditContact = EditForm()
                   Assert.Equal("EDT", form.Mode)
                   Assert.Equal("33,23,19,20,21", Fields(form))
                   Assert.Equal("Berg", ControlOf(form, "TB_Field33").Text)
                   Type(form, 19, "anna@example.org")
                   Press(form, "BT_OK")
                   ' The display line is unchanged because the address is not part of the display
                   ' mask.
                   Assert.Equal(Anna, Display(app))
                   Assert.Equal("anna@example.org", Stored().Single(Function(c) c.FirstName = "Anna").Email1Address)
                   app.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes, Carl, "Carl Dorn,Eva Fink")>
    <InlineData(DialogResult.No, Anna, "Anna Berg,Carl Dorn,Eva Fink")>
    Public Sub DeleteContactAsksAndYesDeletes(ByVal answer As DialogResult, ByVal expectedLine As String, ByVal expectedStore As String)
        ' Yes deletes the first contact and shows the next one; No keeps all three contacts.
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Assert.Contains("msgbox: delete contact ?", Output(Sub() Click(app, "&delete contact")))
                   AnswerMsgBox(answer)
                   Assert.Equal(expectedLine, Display(app))
                   Assert.Equal(expectedStore, StoredNames())
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>The window's Delete asks first; OK with every field emptied deletes without asking.</summary>
    <Theory>
    <InlineData("BT_Delete", True)>
    <InlineData("BT_OK", False)>
    Public Sub EditWindowDeletes(ByVal button As String, ByVal asks As Boolean)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&next contact")
                   Click(app, "&open contact")
                   Dim form As frmEditContact = EditForm()
                   ' Emptying every field of the open mask (the same numbers Fields reports) makes
                   ' OK delete without asking. Delete always asks, and Yes is then answered.
                   If Not asks Then
                       For Each n As Integer In {23, 33, 31, 25, 29}
                           Type(form, n, "")
                       Next
                   End If
                   Dim said As String = Output(Sub() Press(form, button))
                   Assert.Equal(asks, said.Contains("msgbox: delete contact ?"))
                   If asks Then AnswerMsgBox(DialogResult.Yes)
                   ' After the second contact is deleted, the display moves on to the one that
                   ' followed it.
                   Assert.Equal(Eva, Display(app))
                   Assert.Equal("Anna Berg,Eva Fink", StoredNames())
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>Cancel, and Delete on a new contact, store nothing and show the contact from before.</summary>
    <Theory>
    <InlineData("BT_Cancel")>
    <InlineData("BT_Delete")>
    Public Sub NewContactLeftWithoutOkStoresNothing(ByVal button As String)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&next contact")
                   Click(app, "&new contact")
                   Dim form As frmEditContact = EditForm()
                   Type(form, 23, "Bert")
                   ' For a contact that was never stored, neither Cancel nor Delete asks a
                   ' question. The display returns to the contact that was current before "new"
                   ' was chosen.
                   Dim said As String = Output(Sub() Press(form, button))
                   Assert.DoesNotContain("msgbox:", said)
                   Assert.False(form.Visible)
                   Assert.Equal(Carl, Display(app))
                   Assert.Equal("Anna Berg,Carl Dorn,Eva Fink", StoredNames())
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>Emptying a date or the web page clears it in the store, with either sort function.</summary>
    <Theory>
    <InlineData(4, "1")>
    <InlineData(1, "0")>
    <InlineData(47, "1")>
    Public Sub EmptyingADateOrTheWebPageClearsIt(ByVal n As Integer, ByVal sortFunction As String)
        UI.Run(Sub()
                   ' The same date is used for the birthday and the anniversary, so either one can
                   ' be the field under test.
                   Dim day As New Date(1980, 5, 17)
                   ResetStore(New Contact With {.FirstName = "Anna", .LastName = "Berg", .Birthday = day, .Anniversary = day, .WebPage = New Uri("http://example.org/")})
                   SetSort(sortFunction, "LastName")
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&open contact")
                   Dim form As frmEditContact = EditForm()
                   ' Restricts the window to first name plus field n and re-initialises it. The
                   ' asserts below show that field 1 is the anniversary, 4 the birthday and 47 the
                   ' web page.
                   form.TheDisplay = "23," & n
                   form.Init_frmEditContact()
                   Assert.Equal(If(n = 47, "http://example.org/", Pronto.DateTime.Date2Str(day)), ControlOf(form, "TB_Field" & n).Text)
                   Type(form, n, "")
                   Press(form, "BT_OK")
                   Dim c As Contact = Stored().Single()
                   ' Only the emptied field is cleared: a date becomes Nothing (the default Date)
                   ' and the Uri becomes a null reference. For example, n=4 clears Birthday while
                   ' Anniversary keeps its date.
                   Assert.Equal(n = 1, c.Anniversary = Nothing)
                   Assert.Equal(n = 4, c.Birthday = Nothing)
                   Assert.Equal(n = 47, c.WebPage Is Nothing)
                   Assert.Equal("Anna Berg", Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub NotesKeepBackslashesAndBraces()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' Each call opens the current contact, limits the window to first name and
                   ' notes (field 5), and returns the re-initialised form.
                   Dim notes As Func(Of frmEditContact) = Function()
                                                              Click(app, "&open contact")
                                                              EditForm().TheDisplay = "23,5"
                                                              EditForm().Init_frmEditContact()
                                                              Return EditForm()
                                                          End Function
                   Type(notes(), 5, "C:\notes {draft}")
                   Press(EditForm(), "BT_OK")
                   ' Backslashes and braces typed into the notes come back unchanged after saving
                   ' and reopening. The second window is then cancelled so nothing more is stored.
                   Assert.Equal("C:\notes {draft}", ControlOf(notes(), "TB_Field5").Text)
                   Press(EditForm(), "BT_Cancel")
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub AnEditTheStoreRefusesIsReported()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Dim file As String = IO.Path.Combine(DataFolder, "CONTACTS.XML")
                   IO.File.Delete(file)
                   ' A directory with the store file's name makes writing fail. Finally removes it
                   ' even when an assert throws.
                   IO.Directory.CreateDirectory(file)
                   Try
                       Click(app, "&open contact")
                       Type(EditForm(), 31, "999")
                       ' The refused write is reported as an error beep.
                       Assert.Contains("beep: ErrBeep", Output(Sub() Press(EditForm(), "BT_OK")))
                   Finally
                       IO.Directory.Delete(file)
                   End Try
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>An edit that moves the contact in the sort shows it at its new place.</summary>
    <Theory>
    <InlineData("1", "")>
    <InlineData("1", "LastName")>
    <InlineData("0", "LastName")>
    Public Sub EditThatMovesTheContactShowsItAtItsNewPlace(ByVal sortFunction As String, ByVal sortField As String)
        ' With each of the three sort settings, the renamed first contact moves to the end: "next"
        ' beeps at the end, "previous" shows the third contact, and "first" shows the second
        ' contact.
        UI.Run(Sub()
                   ThreeContacts()
                   SetSort(sortFunction, sortField)
                   Dim app As clsAppContacts = StartApp()
                   Assert.Equal(Anna, Display(app))
                   Click(app, "&open contact")
                   Dim form As frmEditContact = EditForm()
                   Type(form, 23, "Gina")
                   Type(form, 33, "Gram")
                   Press(form, "BT_OK")
                   Assert.Equal("Gina Gram 111 Berlin Ahornweg", Display(app))
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "&next contact")))
                   Click(app, "&previous contact")
                   Assert.Equal(Eva, Display(app))
                   Click(app, "&first contact")
                   Assert.Equal(Carl, Display(app))
                   Assert.Equal("Carl Dorn,Eva Fink,Gina Gram", StoredNames())
                   app.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData("1")>
    <InlineData("0")>
    Public Sub DeletingTheLastContactShowsTheNewLast(ByVal sortFunction As String)
        ' With either sort function, deleting the last contact shows the new last contact, and
        ' "next" then beeps because nothing follows it.
        UI.Run(Sub()
                   ThreeContacts()
                   SetSort(sortFunction, "LastName")
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "las&t contact")
                   Assert.Equal(Eva, Display(app))
                   Click(app, "&delete contact")
                   AnswerMsgBox(DialogResult.Yes)
                   Assert.Equal(Carl, Display(app))
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "&next contact")))
                   Assert.Equal("Anna Berg,Carl Dorn", StoredNames())
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>Deleting the only contact leaves an empty list; opening a contact then makes a new one.</summary>
    <Fact>
    Public Sub DeletingTheOnlyContactEmptiesTheList()
        UI.Run(Sub()
                   ResetStore(NewContact("Anna", "Berg", "111"))
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&delete contact")
                   AnswerMsgBox(DialogResult.Yes)
                   ' An empty list gives an empty display. Opening a contact then shows a blank
                   ' window, and OK stores a new contact.
                   Assert.Equal("", Display(app))
                   Assert.Empty(Stored())
                   Click(app, "&open contact")
                   Dim form As frmEditContact = EditForm()
                   Assert.True(form.Visible)
                   Assert.Equal("", ControlOf(form, "TB_Field23").Text)
                   Type(form, 23, "Zoe")
                   Press(form, "BT_OK")
                   Assert.Equal("Zoe", Display(app))
                   ' The stored contact has no last name, which leaves the trailing space.
                   Assert.Equal("Zoe ", StoredNames())
                   app.Close()
               End Sub)
    End Sub
End Class
