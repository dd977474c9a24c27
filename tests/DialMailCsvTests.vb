Imports System.IO
Imports InTheHand.WindowsMobile.PocketOutlook
Imports Pronto.Applications.Connection

''' <summary>[dial-mail-csv]: dialing, dial tones and SMS; answering the mail program; writing a CSV file.</summary>
Public Class DialMailCsvTests
    ''' <summary>
    ''' Every answer to the mail program begins with this text, so asserting that it is absent from
    ''' the output shows that no answer of any kind was sent.
    ''' </summary>
    Private Const Sent As String = "mail contactdatatyp"
    ''' <summary>
    ''' Each test class instance makes its own directory under the data folder, named with a GUID in
    ''' "N" format (32 hex digits, no hyphens). xUnit creates a new instance for each test, so CSV
    ''' files from different tests cannot collide.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(UI.DataFolder, "dmc" & Guid.NewGuid.ToString("N"))).FullName

    ''' <summary>
    ''' Searches the whole control tree of the form (searchAllChildren True) and casts the first
    ''' match to C. A name that does not exist makes the (0) index throw, and a control of another
    ''' type makes DirectCast throw, so a renamed or retyped control fails the test at once.
    ''' </summary>
    Private Shared Function Ctl(Of C As Control)(f As Form, name As String) As C
        Return DirectCast(f.Controls.Find(name, True)(0), C)
    End Function

    ''' <summary>
    ''' PerformClick raises the button's Click handlers synchronously. Pump(50) is called
    ''' afterwards, before the caller asserts.
    ''' </summary>
    Private Shared Sub Press(f As Form, name As String)
        Ctl(Of Button)(f, name).PerformClick()
        Pump(50)
    End Sub

    ''' <summary>
    ''' String.Join on Object items uses each item's ToString. For example, two entries become "Home
    ''' phone 111|Mobile phone 0170", and an empty list gives "".
    ''' </summary>
    Private Shared Function Items(f As Form, name As String) As String
        Return String.Join("|", Ctl(Of ListBox)(f, name).Items.Cast(Of Object))
    End Function

    ''' <summary>The mail program asks the address book for an address of the given kind.</summary>
    Private Shared Function Request(para As String, Optional typ As AppConnectionContactData.enContactDataTyp = AppConnectionContactData.enContactDataTyp.contactdatatypMail) As Integer
        ' Assigning to the function name makes RequestContactData's result the return value. The
        ' tests read 1 as an accepted request and 0 as a request that was not answered.
        Request = AppConnectionContactData.RequestContactData(para, "", typ)
        ' Pump() runs after the request, so the menu state that the tests check next already
        ' reflects the request.
        Pump()
    End Function

    ''' <summary>
    ''' The two mail menu entries must always be enabled or disabled together; the Assert fails the
    ''' test if they differ. Their shared state is returned as "mail mode is on".
    ''' </summary>
    Private Shared Function MailMenus(app As Form) As Boolean
        Dim transfer As Boolean = MenuItemOf(app, "transfer email address").Enabled
        Assert.Equal(transfer, MenuItemOf(app, "return to email without address").Enabled)
        Return transfer
    End Function

    ''' <summary>
    ''' Empty defaults let a test build a contact with no addresses, one address, or gaps. For
    ''' example, Mail("x", "", "y") leaves E-mail 2 empty.
    ''' </summary>
    Private Shared Function Mail(Optional a1 As String = "", Optional a2 As String = "", Optional a3 As String = "") As Contact
        Return New Contact With {.FirstName = "Anna", .LastName = "Berg", .Email1Address = a1, .Email2Address = a2, .Email3Address = a3}
    End Function

    ''' <summary>Opens the CSV dialog, picks the list entries and the file, presses OK; returns what was printed.</summary>
    Private Function WriteCsv(app As Form, sel As Integer, fields As Integer, file As String) As String
        ' The menu click must come before OpenForm so that the dialog exists. The three choices
        ' are set directly on the controls, and OK is pressed inside Output so the returned text
        ' includes the message box that reports the file.
        Click(app, "&write csv file with contact data")
        Dim f As frmWriteContactDataInCSVFile = OpenForm(Of frmWriteContactDataInCSVFile)()
        Ctl(Of ListBox)(f, "LB_ContactSelection").SelectedIndex = sel
        Ctl(Of ListBox)(f, "LB_ContactDataFields").SelectedIndex = fields
        Ctl(Of Control)(f, "TB_FileName").Text = file
        Return Output(Sub() Press(f, "BT_OK"))
    End Function

    ''' <summary>
    ''' All three menus open the same number dialog. dialType is the word that appears in the dial
    ''' output; for example, "&amp;send SMS" produces "dial SMS: 111".
    ''' </summary>
    <Theory>
    <InlineData("dial &phonenumber", "PhoneCall")>
    <InlineData("genera&te dial tones", "DialTones")>
    <InlineData("&send SMS", "SMS")>
    Public Sub DialMenusOfferTheNumbersAndOkDialsThePickedOne(menu As String, dialType As String)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, menu)
                   Dim f As frmSelectPhoneNumber = OpenForm(Of frmSelectPhoneNumber)()
                   Assert.True(f.Visible)
                   ' Each entry is a field label followed by its number. Only filled numbers are
                   ' listed, and the first contact here has only a home phone.
                   Assert.Equal("Home phone 111", Items(f, "LB_PhoneNumbers"))
                   ' OK is pressed without setting a selection and still dials 111, so the dialog
                   ' starts with its first entry selected.
                   Dim said As String = Output(Sub() Press(f, "BT_OK"))
                   Assert.Contains("dial " & dialType & ": 111", said)
                   Assert.False(f.Visible)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SeveralNumbersOfTheCurrentContactAreListedWithTheirFieldNames()
        UI.Run(Sub()
                   ResetStore(NewContact("Anna", "Berg", "111"), New Contact With {.FirstName = "Carl", .LastName = "Dorn", .MobileTelephoneNumber = "0170", .BusinessTelephoneNumber = "040", .HomeTelephoneNumber = "222"})
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "dial &phonenumber")
                   ' The first dialog is cancelled so that a fresh one opens for the second
                   ' contact.
                   Press(OpenForm(Of frmSelectPhoneNumber)(), "BT_Cancel")
                   Click(app, "&next contact")
                   Click(app, "dial &phonenumber")
                   Dim f As frmSelectPhoneNumber = OpenForm(Of frmSelectPhoneNumber)()
                   ' The entries are listed as Business, Home, Mobile, which is not the order in
                   ' which the properties were set above. Index 2 is therefore the mobile number.
                   Assert.Equal("Business phone 040|Home phone 222|Mobile phone 0170", Items(f, "LB_PhoneNumbers"))
                   Ctl(Of ListBox)(f, "LB_PhoneNumbers").SelectedIndex = 2
                   Dim said As String = Output(Sub() Press(f, "BT_OK"))
                   Assert.Contains("dial PhoneCall: 0170", said)
                   ' Only the selected entry is dialled, not the first one in the list.
                   Assert.DoesNotContain("dial PhoneCall: 040", said)
                   app.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData("111", "BT_Cancel")>
    <InlineData("", "BT_OK")>
    Public Sub CancelOrAContactWithoutNumberDialsNothing(phone As String, button As String)
        ' The two cases are a contact with a number where the user cancels, and a contact with an
        ' empty number where the user presses OK. Neither case dials anything, and the dialog is
        ' hidden in both.
        UI.Run(Sub()
                   ResetStore(NewContact("Anna", "Berg", phone))
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "dial &phonenumber")
                   Dim f As frmSelectPhoneNumber = OpenForm(Of frmSelectPhoneNumber)()
                   Assert.DoesNotContain("dial ", Output(Sub() Press(f, button)))
                   Assert.False(f.Visible)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub TheMailProgramGetsTheOnlyAddressAndMailModeEnds()
        UI.Run(Sub()
                   ResetStore(New Contact With {.FirstName = "Anna", .LastName = "Berg", .CompanyName = "Acme", .Email1Address = "anna@example.org"})
                   Dim app As clsAppContacts = StartApp()
                   ' Before any request arrives, both mail menus are disabled.
                   Assert.False(MailMenus(app))
                   Assert.Equal(1, Request(""))
                   Assert.True(MailMenus(app))
                   ' With only one address there is no pick dialog. The answer carries the
                   ' address, then first name, last name and company separated by semicolons in
                   ' parentheses.
                   Dim said As String = Output(Sub() Click(app, "transfer email address"))
                   Assert.Contains("mail contactdatatypMailTo: anna@example.org (Anna;Berg;Acme)", said)
                   ' One answer ends mail mode: the menus turn off, and a second click sends
                   ' nothing.
                   Assert.False(MailMenus(app))
                   Assert.DoesNotContain(Sent, Output(Sub() Click(app, "transfer email address")))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub OtherContactDataRequestsAreNotAnswered()
        UI.Run(Sub()
                   ResetStore(Mail("anna@example.org"))
                   Dim app As clsAppContacts = StartApp()
                   ' A request of kind contactdatatypMailTo returns 0 and leaves the menus off.
                   ' Only the default request kind, contactdatatypMail, starts mail mode.
                   Assert.Equal(0, Request("", AppConnectionContactData.enContactDataTyp.contactdatatypMailTo))
                   Assert.False(MailMenus(app))
                   app.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData("CC", "transfer email address", "mail contactdatatypMailCC: anna@example.org (Anna;Berg;)")>
    <InlineData("BCC", "transfer email address", "mail contactdatatypMailBCC: anna@example.org (Anna;Berg;)")>
    <InlineData("CC", "return to email without address", "mail contactdatatypMailCC:  ()")>
    <InlineData("BCC", "return to email without address", "mail contactdatatypMailBCC:  ()")>
    <InlineData("cc", "transfer email address", "mail contactdatatypMailTo: anna@example.org (Anna;Berg;)")>
    <InlineData("To", "return to email without address", "mail contactdatatypMailTo:  ()")>
    Public Sub TheRequestsParameterChoosesCcBccOrTo(para As String, menu As String, expected As String)
        ' The parameter match is case-sensitive: "CC" and "BCC" select those kinds, while "cc" and
        ' "To" both fall back to MailTo. The menu without an address answers with an empty address
        ' and empty parentheses.
        UI.Run(Sub()
                   ResetStore(Mail("anna@example.org"))
                   Dim app As clsAppContacts = StartApp()
                   Request(para)
                   Assert.Contains(expected, Output(Sub() Click(app, menu)))
                   ' Either menu entry ends mail mode once it has answered.
                   Assert.False(MailMenus(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SeveralAddressesArePickedAndACancelledPickKeepsMailMode()
        UI.Run(Sub()
                   ResetStore(Mail("a1@example.org", "", "a3@example.org"))
                   Dim app As clsAppContacts = StartApp()
                   Request("CC")
                   ' With two filled addresses, the transfer opens a picker instead of sending.
                   Assert.DoesNotContain(Sent, Output(Sub() Click(app, "transfer email address")))
                   Dim f As frmSelectEmailAddress = OpenForm(Of frmSelectEmailAddress)()
                   Assert.True(f.Visible)
                   ' The empty second address is left out, but the labels keep their slot numbers
                   ' 1 and 3.
                   Assert.Equal("E-mail 1 a1@example.org|E-mail 3 a3@example.org", Items(f, "LB_EmailAddresses"))
                   ' Cancel sends nothing and keeps mail mode on, so the same request can still be
                   ' answered afterwards.
                   Assert.DoesNotContain(Sent, Output(Sub() Press(f, "BT_Cancel")))
                   Assert.False(f.Visible)
                   Assert.True(MailMenus(app))
                   Click(app, "transfer email address")
                   ' The same picker instance f is shown again. Index 1 is the second listed
                   ' entry, which is E-mail 3.
                   Ctl(Of ListBox)(f, "LB_EmailAddresses").SelectedIndex = 1
                   Assert.Contains("mail contactdatatypMailCC: a3@example.org (Anna;Berg;)", Output(Sub() Press(f, "BT_OK")))
                   Assert.False(MailMenus(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub OnAnEmailFieldThatFieldsAddressIsSentWithoutPicking()
        UI.Run(Sub()
                   ResetStore(Mail("a1@example.org", "a2@example.org"))
                   Dim app As clsAppContacts = StartApp()
                   ' The two mask changes come before the request. The three moves right then land
                   ' on the E-mail 2 field, as the Display assert confirms.
                   Click(app, "&next display master mask")
                   Click(app, "&next display master mask")
                   Request("")
                   Click(app, "f&irst field of contact")
                   For i As Integer = 1 To 3
                       Click(app, "one field &right")
                   Next
                   Assert.Equal("a2@example.org", Display(app))
                   ' When the current field holds an address, that address is sent directly, even
                   ' though the contact has two addresses.
                   Assert.Contains("mail contactdatatypMailTo: a2@example.org (Anna;Berg;)", Output(Sub() Click(app, "transfer email address")))
                   ' The check runs over all open forms because no picker may have been created at
                   ' all.
                   Assert.False(System.Windows.Forms.Application.OpenForms.OfType(Of frmSelectEmailAddress)().Any(Function(x) x.Visible))
                   app.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData(DialogResult.Yes, "mail contactdatatypMailBCC:  ()", False)>
    <InlineData(DialogResult.No, "", True)>
    Public Sub AContactWithoutAddressAsksWhetherToReturnWithoutOne(answer As DialogResult, expected As String, mailMode As Boolean)
        UI.Run(Sub()
                   ResetStore(Mail())
                   Dim app As clsAppContacts = StartApp()
                   Request("BCC")
                   ' For a contact with no address, the transfer asks a question instead of
                   ' sending anything.
                   Assert.Contains("msgbox: This contact has no EMail address entry. Do you want to return to the Email without a email address?", Output(Sub() Click(app, "transfer email address")))
                   Dim said As String = Output(Sub() AnswerMsgBox(answer))
                   ' An empty expected value means that nothing may be sent. Yes answers BCC with
                   ' an empty address and ends mail mode; No keeps mail mode on.
                   If expected = "" Then Assert.DoesNotContain(Sent, said) Else Assert.Contains(expected, said)
                   Assert.Equal(mailMode, MailMenus(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub WritingTheCsvFileTellsTheFileAndTheCount()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&write csv file with contact data")
                   Dim f As frmWriteContactDataInCSVFile = OpenForm(Of frmWriteContactDataInCSVFile)()
                   Assert.True(f.Visible)
                   ' On first opening, both lists start at entry 0 and the file name is
                   ' Pronto_Contacts.csv. Cancel closes the dialog without writing.
                   Assert.Equal(0, Ctl(Of ListBox)(f, "LB_ContactSelection").SelectedIndex)
                   Assert.Equal(0, Ctl(Of ListBox)(f, "LB_ContactDataFields").SelectedIndex)
                   Assert.Equal("Pronto_Contacts.csv", Ctl(Of Control)(f, "TB_FileName").Text)
                   Press(f, "BT_Cancel")
                   Dim file As String = Path.Combine(Folder, "all.csv")
                   ' Selection 0 with field set 1 writes all three contacts with the five display
                   ' columns.
                   Dim said As String = WriteCsv(app, 0, 1, file)
                   Assert.Contains("msgbox: The file " & file & " was witten. It includes 3 contacts.", said)
                   AnswerMsgBox(DialogResult.OK)
                   ' The header comes first, and the data rows are not sorted by either name.
                   Assert.Equal({"First name,Last name,Home phone,Home city,Home street", "Eva,Fink,333,Essen,Eichenweg", "Anna,Berg,111,Berlin,Ahornweg", "Carl,Dorn,222,Celle,Birkenweg"}, IO.File.ReadAllLines(file))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub TheChoiceIsRememberedAndCancelWritesNothing()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Dim file As String = Path.Combine(Folder, "current.csv")
                   ' The file is written once with selection 2 and field set 3 and then deleted,
                   ' so if it exists at the end, a later write happened.
                   WriteCsv(app, 2, 3, file)
                   AnswerMsgBox(DialogResult.OK)
                   IO.File.Delete(file)
                   ' The dialog is opened twice to show that the remembered choice survives a
                   ' cancelled dialog as well. Cancel must produce no message box.
                   For i As Integer = 1 To 2
                       Click(app, "&write csv file with contact data")
                       Dim f As frmWriteContactDataInCSVFile = OpenForm(Of frmWriteContactDataInCSVFile)()
                       Assert.Equal(2, Ctl(Of ListBox)(f, "LB_ContactSelection").SelectedIndex)
                       Assert.Equal(3, Ctl(Of ListBox)(f, "LB_ContactDataFields").SelectedIndex)
                       Assert.Equal(file, Ctl(Of Control)(f, "TB_FileName").Text)
                       Assert.DoesNotContain("msgbox:", Output(Sub() Press(f, "BT_Cancel")))
                   Next
                   Assert.False(IO.File.Exists(file))
                   app.Close()
               End Sub)
    End Sub

    ' The filter "company starts with A" keeps Carl and Eva, Carl is the current contact; the detail mask is the EMail profile.
    <Theory>
    <InlineData(0, 1, 3, "First name,Last name,Home phone,Home city,Home street|Eva,Fink,333,Essen,Eichenweg|Anna,Berg,111,Berlin,Ahornweg|Carl,Dorn,222,Celle,Birkenweg")>
    <InlineData(1, 2, 2, "Last name,First name,E-mail 1,E-mail 2,E-mail 3|Dorn,Carl,carl@example.org,,|Fink,Eva,,,")>
    <InlineData(2, 3, 1, "First name,Last name,Home phone,Home city,Home street,E-mail 1,E-mail 2,E-mail 3|Carl,Dorn,222,Celle,Birkenweg,carl@example.org,,")>
    <InlineData(2, 0, 1, "Anniversary,Assistant name,Assistant phone,Birthday,Body,|,,,,,,,,,,,,,,,,Acme,,carl@example.org,,,,Carl,,Celle,,,,Birkenweg,,222,,Dorn,,,,,,,,,,,,,,")>
    Public Sub ContactSelectionAndFieldChoiceShapeTheFile(sel As Integer, fields As Integer, count As Integer, expected As String)
        ' Selection 0 writes all three contacts, 1 the two filtered ones ordered by last name, and
        ' 2 only the current contact. Field set 1 is the display mask; 2 is the detail mask (last
        ' name, first name, three addresses); 3 is both without repeated columns; 0 is every
        ' field.
        UI.Run(Sub()
                   Dim eva As Contact = NewContact("Eva", "Fink", "333", "Essen", "Eichenweg")
                   Dim carl As Contact = NewContact("Carl", "Dorn", "222", "Celle", "Birkenweg")
                   eva.CompanyName = "Acme"
                   carl.CompanyName = "Acme"
                   carl.Email1Address = "carl@example.org"
                   ResetStore(eva, NewContact("Anna", "Berg", "111", "Berlin", "Ahornweg"), carl)
                   ' The detail-mask profile is written before StartApp so that the application
                   ' reads it on start.
                   clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(2)
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&filter")
                   Dim filter As frmSelectFilter = OpenForm(Of frmSelectFilter)()
                   ' Rule index 3 with the value "A" sets up the company filter described in the
                   ' comment above.
                   Ctl(Of ListBox)(filter, "LB_FilterRule").SelectedIndex = 3
                   Ctl(Of Control)(filter, "TB_FilterValue").Text = "A"
                   Press(filter, "BT_OK")
                   Click(app, "&first contact")
                   Assert.Equal("Carl Dorn 222 Celle Birkenweg", Display(app))
                   Dim file As String = Path.Combine(Folder, "x.csv")
                   Assert.Contains("It includes " & count & " contacts.", WriteCsv(app, sel, fields, file))
                   AnswerMsgBox(DialogResult.OK)
                   Dim lines As String() = IO.File.ReadAllLines(file)
                   ' The file holds one header line plus one line for each written contact.
                   Assert.Equal(count + 1, lines.Length)
                   If fields = 0 Then
                       ' all 47 fields: the header's start and the whole row
                       Assert.Equal(46, lines(0).Count(Function(ch) ch = ","c))
                       ' Cuts the real header to the length of the expected header start, which is
                       ' everything up to and including "Body,". Only that start is compared,
                       ' while the data row is compared whole.
                       lines(0) = lines(0).Substring(0, expected.IndexOf("|"))
                   End If
                   Assert.Equal(expected, String.Join("|", lines))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ValuesWithACommaOrAQuoteAreQuoted()
        UI.Run(Sub()
                   ' The street holds both a comma and quotes. The second contact's first name
                   ' holds quotes, and that contact has no phone, city or street.
                   ResetStore(NewContact("Anna", "Berg", "111", "Berlin", "Weg 1, Hof ""A"""), NewContact("Carl ""C""", "Dorn"))
                   Dim app As clsAppContacts = StartApp()
                   Dim file As String = Path.Combine(Folder, "q.csv")
                   WriteCsv(app, 1, 1, file)
                   AnswerMsgBox(DialogResult.OK)
                   ' A value containing a comma or a quote is wrapped in quotes, and each inner
                   ' quote is doubled, so a first name of Carl "C" is written as "Carl ""C""".
                   ' Empty trailing values leave ",,,".
                   Assert.Equal({"First name,Last name,Home phone,Home city,Home street", "Anna,Berg,111,Berlin,""Weg 1, Hof """"A""""""", """Carl """"C"""""",Dorn,,,"}, IO.File.ReadAllLines(file))
                   app.Close()
               End Sub)
    End Sub
End Class
