Imports InTheHand.WindowsMobile.PocketOutlook

''' <summary>[find]: find, find next, go to a sort position or a start text, sort order, filter.</summary>
Public Class FindTests
    Private Const Anna As String = "Anna Berg 111 Berlin Ahornweg"
    Private Const Carl As String = "Carl Dorn 222 Celle Birkenweg"
    Private Const Eva As String = "Eva Fink 333 Essen Eichenweg"

    ''' <summary>Opens the find dialog, fills it and presses OK; the queued search runs from the timer.</summary>
    Private Shared Sub Find(ByVal app As clsAppContacts, ByVal text As String, Optional ByVal backwards As Boolean = False, Optional ByVal detailToo As Boolean = False)
        Click(app, "&find")
        Dim dlg As frmSearch = OpenForm(Of frmSearch)()
        ControlOf(dlg, "TB_SearchStr").Text = text
        ' Index 1 of the direction list is backwards and index 0 is forward, as the tests that
        ' pass backwards:=True expect.
        CType(ControlOf(dlg, "LB_SearchDir"), ListBox).SelectedIndex = If(backwards, 1, 0)
        ' When checked, the search also covers the detail mask;
        ' FindSearchesTheDetailMaskOnlyWhenAsked shows that an e-mail address outside the display
        ' line is found only then.
        CType(ControlOf(dlg, "CB_DetailMaskToo"), CheckBox).Checked = detailToo
        CType(ControlOf(dlg, "BT_OK"), Button).PerformClick()
        ' the main form is activated again, then runs the search and its report one per tick
        Pump(1000)
    End Sub

    ''' <summary>Opens a dialog by its menu, sets one text box (and a list choice) and presses OK.</summary>
    Private Shared Sub FillAndOk(Of T As Form)(ByVal app As clsAppContacts, ByVal menu As String, ByVal box As String, ByVal text As String, Optional ByVal list As String = Nothing, Optional ByVal index As Integer = 0)
        Click(app, menu)
        Dim dlg As T = OpenForm(Of T)()
        ' The sort dialog passes Nothing here, so no text box is touched and only the list choice
        ' is set.
        If box IsNot Nothing Then ControlOf(dlg, box).Text = text
        ' The list choice is set before OK, so the dialog reads the chosen rule or field when it
        ' commits.
        If list IsNot Nothing Then CType(ControlOf(dlg, list), ListBox).SelectedIndex = index
        CType(ControlOf(dlg, "BT_OK"), Button).PerformClick()
        Pump()
    End Sub

    <Fact>
    Public Sub FindGoesToTheNextContactWithTheText()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' Starting at Anna, the lowercase "celle" still lands on Carl, whose city is
                   ' written with a capital letter, so the search ignores case.
                   Find(app, "celle")
                   Assert.Equal(Carl, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FindNextSearchesOnWithTheSameTextAndDirection()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "las&t contact")
                   ' Eva itself contains "weg", yet the result is Carl, so the search begins at
                   ' the contact before the current one rather than at it.
                   Find(app, "weg", backwards:=True)
                   Assert.Equal(Carl, Display(app))
                   ' With no dialog, find next reuses "weg" and the backwards direction, moving
                   ' from Carl to Anna.
                   Click(app, "f&ind next")
                   Assert.Equal(Anna, Display(app))
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>
    ''' The expected question has two spaces after the search text. A Yes answer restarts at the
    ''' opposite end and lands on the first match from there, for example Anna when going forward. A
    ''' No answer leaves the display on the end contact where the search began.
    ''' </summary>
    <Theory>
    <InlineData(False, DialogResult.Yes, "weg  not found searching forward until the last contact, start over at the first contact", Anna)>
    <InlineData(False, DialogResult.No, "weg  not found searching forward until the last contact, start over at the first contact", Eva)>
    <InlineData(True, DialogResult.Yes, "weg  not found searching backwards until the first contact, start over at the last contact", Eva)>
    <InlineData(True, DialogResult.No, "weg  not found searching backwards until the first contact, start over at the last contact", Anna)>
    Public Sub SearchAtTheEndAsksToStartOverAtTheOtherEnd(ByVal backwards As Boolean, ByVal answer As DialogResult, ByVal question As String, ByVal expected As String)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' from the end the search runs towards, nothing is left to search
                   Click(app, If(backwards, "&first contact", "las&t contact"))
                   Assert.Contains("msgbox: " & question, Output(Sub() Find(app, "weg", backwards)))
                   AnswerMsgBox(answer)
                   ' The restarted search runs on later ticks, so the loop is pumped before the
                   ' display is read.
                   Pump(700)
                   Assert.Equal(expected, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ATextFoundNowhereIsReportedAfterStartingOver()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' From Anna, "xyz" reaches the last contact with no match and asks to start
                   ' over; a Yes answer searches the rest, and only then is a final message shown.
                   Find(app, "xyz")
                   Dim said As String = Output(Sub()
                                                   AnswerMsgBox(DialogResult.Yes)
                                                   Pump(1000)
                                               End Sub)
                   Assert.Contains("msgbox: xyz  not found", said)
                   ' The final message offers no further restart, so it never says "searching" and
                   ' cannot loop forever.
                   Assert.DoesNotContain("searching", said)
                   AnswerMsgBox(DialogResult.OK)
                   ' After the failed search, the display stays on the contact it started from.
                   Assert.Equal(Anna, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData(True, Carl)>
    <InlineData(False, Anna)>
    Public Sub FindSearchesTheDetailMaskOnlyWhenAsked(ByVal detailToo As Boolean, ByVal expected As String)
        UI.Run(Sub()
                   ThreeContacts()
                   ' Only Carl gets an e-mail address, so "example" can be found in him alone, and
                   ' only through the detail mask.
                   Dim carlStored As Contact = clsContactGlobal.OL_App.Contacts.Items.Cast(Of Contact).Single(Function(c) c.FirstName = "Carl")
                   carlStored.Email1Address = "carl@example.org"
                   carlStored.Update()
                   ' the EMail profile: last name, first name, e-mail 1 to 3
                   clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(2)
                   Dim app As clsAppContacts = StartApp()
                   Dim said As String = Output(Sub() Find(app, "example", detailToo:=detailToo))
                   Assert.Equal(expected, Display(app))
                   ' Without the detail mask, the not-found question appears and is answered No on
                   ' the next line, so the display stays on Anna.
                   Assert.Equal(Not detailToo, said.Contains("msgbox: example  not found searching forward"))
                   If Not detailToo Then AnswerMsgBox(DialogResult.No)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FindInAnEmptyStoreSaysNoData()
        UI.Run(Sub()
                   ResetStore()
                   Dim app As clsAppContacts = StartApp()
                   ' With no contacts, the search stops at a "no data" message and the display
                   ' line stays empty.
                   Assert.Contains("msgbox: no data", Output(Sub() Find(app, "a")))
                   AnswerMsgBox(DialogResult.OK)
                   Assert.Equal("", Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub GotoSortPositionOpensWithPositionAndCountAndGoesThere()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&next contact")
                   Click(app, "goto contact on sort position")
                   Dim dlg As frmGotoContact = OpenForm(Of frmGotoContact)()
                   ' After one next from Anna, the dialog shows the one-based position 2 of the 3
                   ' contacts.
                   Assert.Equal("2", ControlOf(dlg, "TB_Position").Text)
                   Assert.Equal("of 3", ControlOf(dlg, "L_Count").Text)
                   ' Position 3 selects the last contact in sort order, which is Eva.
                   ControlOf(dlg, "TB_Position").Text = "3"
                   CType(ControlOf(dlg, "BT_OK"), Button).PerformClick()
                   Pump()
                   Assert.Equal(Eva, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub GotoSortPositionPastTheEndBeepsAndStays()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&next contact")
                   ' Position 4 is past the count of 3, so the dialog beeps and the display stays
                   ' on Carl.
                   Assert.Contains("beep: ErrBeep", Output(Sub() FillAndOk(Of frmGotoContact)(app, "goto contact on sort position", "TB_Position", "4")))
                   Assert.Equal(Carl, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData("eva f", Eva, False)>
    <InlineData("Zed", Carl, True)>
    Public Sub GotoStartsWithFindsTheFirstMatchingLineOrBeepsAndStays(ByVal text As String, ByVal expected As String, ByVal beeps As Boolean)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&next contact")
                   Dim said As String = Output(Sub() FillAndOk(Of frmSearchStartsWith)(app, "goto display master mask string starts with", "TB_StartsWith", text))
                   Assert.Equal(expected, Display(app))
                   Assert.Equal(beeps, said.Contains("beep: ErrBeep"))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SortOrderByLastNameReordersTheList()
        UI.Run(Sub()
                   ResetStore(NewContact("Anna", "Zorn"), NewContact("Bert", "Adler"), NewContact("Carl", "Mohn"))
                   Dim app As clsAppContacts = StartApp()
                   ' Sort field index 1 is stored as the setting "LastName". Adler, Mohn and Zorn
                   ' then come first to last, although the first names run Anna, Bert and Carl.
                   FillAndOk(Of frmSort)(app, "s&ort order", Nothing, Nothing, "LB_SortField", 1)
                   Assert.Equal("LastName", clsContactSettings.ActiveSetting_SortFieldSelected)
                   Click(app, "&first contact")
                   Assert.Equal("Bert Adler", Display(app))
                   Click(app, "&next contact")
                   Assert.Equal("Carl Mohn", Display(app))
                   Click(app, "&next contact")
                   Assert.Equal("Anna Zorn", Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub BirthdaySortStartsWithTheNextBirthdayFromTodayAndPutsNoBirthdayLast()
        UI.Run(Sub()
                   ' Each born contact is 30 years old, with its birthday the given number of days
                   ' from today, so only the month and day matter for the birthday sort.
                   Dim born As Func(Of String, Integer, Contact) = Function(first, days) New Contact With {.FirstName = first, .LastName = "X", .Birthday = Date.Today.AddDays(days).AddYears(-30)}
                   ResetStore(NewContact("Nobirth", "X"), born("Later", 10), born("Passed", -5), born("Soon", 2))
                   Dim app As clsAppContacts = StartApp()
                   ' Sort field index 4 is the birthday order under test.
                   FillAndOk(Of frmSort)(app, "s&ort order", Nothing, Nothing, "LB_SortField", 4)
                   Dim order As New List(Of String)
                   Click(app, "&first contact")
                   For i As Integer = 1 To 4
                       order.Add(Display(app))
                       Click(app, "&next contact")
                   Next
                   ' Soon (in 2 days) and Later (in 10) come first; Passed (5 days ago) next falls
                   ' almost a year ahead, so it comes third; Nobirth comes last.
                   Assert.Equal(New String() {"Soon X", "Later X", "Passed X", "Nobirth X"}, order.ToArray())
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>The store cannot sort by the display line: the sort beeps and keeps its setting.</summary>
    <Fact>
    Public Sub ASortThatFailsIsReportedAndKeptAsSet()
        UI.Run(Sub()
                   ThreeContacts()
                   ' The stored sort type "0" is written before startup, so the app applies the
                   ' display-line sort while it opens, and that is when the beep is caught.
                   Pronto.FormReader.WriteUserData(New clsXMLContactUser.clsSettingContactUserSelected With {.SORTFUNCTIONTYP = "0"}, "CONTACTUSER.XML", "SETTINGS_SELECTED")
                   Dim app As clsAppContacts = Nothing
                   Assert.Contains("beep: ErrBeep", Output(Sub() app = StartApp()))
                   ' The presenter is a non-public instance field, so reflection reads it to check
                   ' that the failed sort still reports its own type text.
                   Dim presenter As Object = GetType(clsAppContacts).GetField("_ContactPresenter", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(app)
                   Assert.Equal("[SORTTYPE_PRONTODISPLAY]", CType(presenter, clsAppContacts.clsContactPresenter).SortTypeText)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FilterKeepsTheMatchingContactsAndNoFilterRestoresAll()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' No filter is active at start, so the menu entry to remove one is disabled.
                   Assert.False(MenuItemOf(app, "no filter").Enabled)
                   ' last name starts with "D": Dorn only, not Fink after it
                   FillAndOk(Of frmSelectFilter)(app, "&filter", "TB_FilterValue", "D", "LB_FilterRule", 0)
                   Assert.Equal(Carl, Display(app))
                   Assert.True(MenuItemOf(app, "no filter").Enabled)
                   ' With Dorn as the only match, both last and first contact land on Carl, so
                   ' navigation stays inside the filtered list.
                   Click(app, "las&t contact")
                   Assert.Equal(Carl, Display(app))
                   Click(app, "&first contact")
                   Assert.Equal(Carl, Display(app))
                   ' Removing the filter brings back all three contacts and disables the entry
                   ' again.
                   Click(app, "no filter")
                   Assert.False(MenuItemOf(app, "no filter").Enabled)
                   Click(app, "las&t contact")
                   Assert.Equal(Eva, Display(app))
                   Click(app, "&first contact")
                   Assert.Equal(Anna, Display(app))
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>
    ''' Rule 2 with "Essen" keeps only Eva, matched by her city. Rule 0 with "Q" matches no last
    ''' name and leaves an empty display line.
    ''' </summary>
    <Theory>
    <InlineData(2, "Essen", Eva)>
    <InlineData(0, "Q", "")>
    Public Sub FilterShowsOnlyMatchesOrAnEmptyLine(ByVal rule As Integer, ByVal value As String, ByVal expected As String)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   FillAndOk(Of frmSelectFilter)(app, "&filter", "TB_FilterValue", value, "LB_FilterRule", rule)
                   Assert.Equal(expected, Display(app))
                   ' With one match or none there is no next contact, so the move beeps and the
                   ' display stays the same.
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "&next contact")))
                   Assert.Equal(expected, Display(app))
                   Click(app, "no filter")
                   Click(app, "las&t contact")
                   Assert.Equal(Eva, Display(app))
                   app.Close()
               End Sub)
    End Sub
End Class
