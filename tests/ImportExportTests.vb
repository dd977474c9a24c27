Imports System.IO
Imports Pronto.StandardDialogs
Imports InTheHand.WindowsMobile.PocketOutlook
Imports PM = DalveRen.clsDataRecordContactPOOMManager
Imports CD = DalveRen.clsContactDefines

''' <summary>
''' Tests that drive the import and export dialogs directly, record each of their done events in
''' Log, and check the messages, the file tree and the remembered paths in the user settings file.
''' </summary>
Public Class ImportExportTests
    ''' <summary>
    ''' Each done event adds its arguments joined by "|", so a test can compare the full sequence of
    ''' raised events in one assert.
    ''' </summary>
    Private ReadOnly Log As New List(Of String)
    ' Each test's own folder, "~" in paths. Folder vCards are named .VCF: the dialogs' "*.VCF" search is case-sensitive under Mono.
    Private ReadOnly Root As String = Path.Combine(UI.DataFolder, "ie" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        ' "sub" holds a subfolder, "empty" holds nothing, "mixed" holds a vCard next to a text
        ' file, and "full" holds only a vCard, each matching one refusal or question in the tests
        ' below.
        For Each d As String In {"sub/inner", "empty", "mixed", "full"}
            Directory.CreateDirectory(Path.Combine(Root, d))
        Next
        For Each f As String In {"a.txt", "old.vcf", "Cards.VCF", "mixed/A.VCF", "mixed/b.txt", "full/A.VCF"}
            File.WriteAllText(Path.Combine(Root, f), "")
        Next
        ' Removing the settings file means no path is remembered from an earlier test, and a
        ' cancel can be shown to write nothing.
        File.Delete(UserFile)
    End Sub

    Private Function P(spec As String) As String
        ' For example, "~/full" becomes the full folder under Root; a spec without "~" stays
        ' unchanged, as the "x.csv" case needs.
        Return spec.Replace("~", Root)
    End Function

    Private Function Tree() As String
        ' The sorted, comma-joined list of every entry under Root is a snapshot; an equal snapshot
        ' after a No answer shows that nothing was created or deleted.
        Return String.Join(",", Directory.GetFileSystemEntries(Root, "*", SearchOption.AllDirectories).OrderBy(Function(x) x))
    End Function

    Private Shared Function Ctl(Of C As Control)(f As Form, name As String) As C
        ' Nested controls are searched too; a missing name throws, because the first element of an
        ' empty array is read.
        Return DirectCast(f.Controls.Find(name, True)(0), C)
    End Function

    Private Shared Function Typed(f As Form) As String
        Return Ctl(Of Control)(f, "TB_FileOrFolder").Text
    End Function

    Private Shared Sub Press(f As Form, name As String)
        Ctl(Of Button)(f, name).PerformClick()
        ' After the click, a short pump lets posted messages, such as an opening message box, be
        ' handled.
        UI.Pump(50)
    End Sub

    Private Shared ReadOnly UserFile As String = Path.Combine(UI.DataFolder, "CONTACTUSER.XML")

    Private Shared Function Setting(section As String, name As String) As String
        Dim doc As New Xml.XmlDocument
        doc.Load(UserFile)
        ' A missing section or name makes SelectSingleNode return Nothing, so the test fails with
        ' an exception instead of comparing.
        Return doc.SelectSingleNode("DATA/" & section & "/" & name).InnerText
    End Function

    ' The open message box's text, after pressing the given button.
    Private Shared Function Box(Optional result As DialogResult = DialogResult.OK) As String
        ' The label is read before answering, because answering closes the box.
        Dim text As String = UI.OpenForm(Of MsgBox)().Controls.OfType(Of Label).First.Text
        UI.AnswerMsgBox(result)
        Return text.Trim
    End Function

    Private Function Prepare(Of F As Form)(form As F, list As String, typ As Integer, spec As String) As F
        form.Show()
        ' The type is selected before the path is typed, because selecting a type fills the path
        ' box with that type's remembered path; typing first would be overwritten. A Nothing spec
        ' keeps the remembered path.
        Ctl(Of ListBox)(form, list).SelectedIndex = typ
        If spec IsNot Nothing Then Ctl(Of Control)(form, "TB_FileOrFolder").Text = P(spec)
        Return form
    End Function

    Private Function NewImport(typ As Integer, spec As String) As frmImport
        Dim f As New frmImport
        ' The import event carries the result, the path, the type key and the delete flag.
        AddHandler f.Done_ImportDialog, Sub(r, x, t, d) Log.Add(String.Join("|", r, x, t, d))
        Return Prepare(f, "LB_ImportTyp", typ, spec)
    End Function

    Private Function NewExport(typ As Integer, spec As String) As frmExport
        Dim f As New frmExport
        AddHandler f.Done_ExportDialog, Sub(r, x, s, d, t) Log.Add(String.Join("|", r, x, s, d, t))
        ' Saving the contact database reports only the result and the chosen file.
        AddHandler f.Done_ExportDialog_SaveContactDatabaseAs, Sub(r, x) Log.Add(String.Join("|", r, x))
        Return Prepare(f, "LB_ExportTyp", typ, spec)
    End Function

    ' Types the name into the modal save dialog that opens next and presses Save.
    Private Shared Sub SaveAs(name As String)
        ' ShowDialog blocks the caller, so the timer is armed before the save dialog opens and
        ' fires inside its modal loop.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               t.Stop()
                               ' The newest open form is taken to be the save dialog; the second
                               ' ComboBox gets the file name.
                               Dim dlg As Form = System.Windows.Forms.Application.OpenForms.OfType(Of Form).Last
                               Try
                                   dlg.Controls.OfType(Of ComboBox).ElementAt(1).Text = name
                                   dlg.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
                               Catch
                                   ' If the dialog's controls are not as expected, it is cancelled
                                   ' so the test does not hang on a modal window.
                                   dlg.DialogResult = DialogResult.Cancel
                               End Try
                           End Sub
        t.Start()
    End Sub

    <Theory>
    <InlineData(0, "~/full", True, "AllVCardFilesInFolder", "Folder")>
    <InlineData(1, "~/Cards.VCF", False, "VCardFileWithOneOrManyVCards", "File")>
    Public Sub ImportReportsAValidEntryAndTheNextDialogStartsFromIt(typ As Integer, spec As String, delete As Boolean, kind As String, key As String)
        UI.Run(Sub()
                   Dim f = NewImport(typ, spec)
                   Ctl(Of CheckBox)(f, "CB_Delete").Checked = delete
                   Press(f, "BT_OK")
                   ' Exactly one event is raised, carrying the typed path, a type key built from
                   ' the kind and the delete flag.
                   Assert.Equal({String.Join("|", "OK", P(spec), "ImportExportTyp_" & kind, delete)}, Log)
                   ' OK hides the dialog instead of closing it, so Start_frmImport can show the
                   ' same instance again.
                   Assert.False(f.Visible)
                   f.Start_frmImport()
                   Assert.True(f.Visible)
                   f.Close()
                   Assert.Equal(P(spec), Setting("SETTINGS_IMPORT", "txt_LastImportVCard" & key))
                   ' 1 - typ swaps between the folder and file types, whose remembered paths are
                   ' stored under separate keys.
                   Dim again = NewImport(1 - typ, Nothing)
                   Assert.NotEqual(P(spec), Typed(again))
                   Ctl(Of ListBox)(again, "LB_ImportTyp").SelectedIndex = typ
                   Assert.Equal(P(spec), Typed(again))
                   again.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ImportCancelReportsCancelWithoutPath()
        UI.Run(Sub()
                   Dim f = NewImport(0, "~/full")
                   Press(f, "BT_Cancel")
                   ' Cancel reports an empty path, and the delete flag reads True although this
                   ' test never set it.
                   Assert.Equal({"Cancel||ImportExportTyp_AllVCardFilesInFolder|True"}, Log)
                   Assert.False(f.Visible)
                   ' Cancelling writes no settings file.
                   Assert.False(File.Exists(UserFile))
               End Sub)
    End Sub

    <Theory>
    <InlineData(0, 0, CD.C_CONTACTSELECTIONTYPE_ALL, CD.C_CONTACTDATAFIELDSTYPE_ALL)>
    <InlineData(1, 1, CD.C_CONTACTSELECTIONTYPE_ALLFILTERED, CD.C_CONTACTDATAFIELDSTYPE_DISPLAYMASK)>
    <InlineData(2, 2, CD.C_CONTACTSELECTIONTYPE_CURRENT, CD.C_CONTACTDATAFIELDSTYPE_DETAILMASK)>
    <InlineData(1, 3, CD.C_CONTACTSELECTIONTYPE_ALLFILTERED, CD.C_CONTACTDATAFIELDSTYPE_DISPLAYANDDETAILMASK)>
    Public Sub ExportToANewCsvFileReportsTheKeysAndRemembersThePath(sel As Integer, fields As Integer, selKey As String, fieldsKey As String)
        UI.Run(Sub()
                   ' Export type 2 is the CSV file; each selection and data-field index maps to
                   ' the key constant given in the row.
                   Dim f = NewExport(2, "~/out.csv")
                   Ctl(Of ListBox)(f, "LB_ContactSelection").SelectedIndex = sel
                   Ctl(Of ListBox)(f, "LB_ContactDataFields").SelectedIndex = fields
                   Press(f, "BT_OK")
                   Assert.Equal({String.Join("|", "OK", P("~/out.csv"), selKey, fieldsKey, "ImportExportTyp_CSVFile")}, Log)
                   Assert.False(f.Visible)
                   f.Start_frmExport()
                   Assert.True(f.Visible)
                   f.Close()
                   Assert.Equal(P("~/out.csv"), Setting("SETTINGS_EXPORT", "txt_LastExportCSVFile"))
                   ' A new CSV export dialog opens with the path remembered by the previous OK.
                   Assert.Equal(P("~/out.csv"), Typed(NewExport(2, Nothing)))
               End Sub)
    End Sub

    <Theory>
    <InlineData(False, 0, "", "Please specify a name.")>
    <InlineData(False, 1, "~/none.vcf", "The specified file does not exist!")>
    <InlineData(False, 1, "~/a.txt", "The file name has no .vcf extension.")>
    <InlineData(False, 0, "~/none", "The specified folder does not exist!")>
    <InlineData(False, 0, "~/sub", "The folder contains subfolder.")>
    <InlineData(False, 0, "~/empty", "The specified folder is empty.")>
    <InlineData(False, 0, "~/mixed", "The specified folder contains non vcard (.vcf) files.")>
    <InlineData(True, 2, "", "Please specify a name.")>
    <InlineData(True, 2, "~/x.txt", "The specify file name has no .csv extension.")>
    <InlineData(True, 2, "~/.csv", "The specify path has no filename.")>
    <InlineData(True, 2, "x.csv", "No valid path.")>
    <InlineData(True, 1, "~/x.csv", "The specify file name has no .vcf extension.")>
    <InlineData(True, 0, "~/sub", "The specify existing folder contains subfolder.")>
    <InlineData(True, 0, "~/mixed", "The specified folder contains non vcard (.vcf) files.")>
    <InlineData(True, 0, "~/new.vcf", "The folder should not have a .vcf file extension.")>
    Public Sub DialogRefusesAnEntryWithItsMessage(export As Boolean, typ As Integer, spec As String, msg As String)
        UI.Run(Sub()
                   ' A refused entry raises no event, and the dialog stays open with the message
                   ' box on top.
                   Dim f As Form = If(export, CType(NewExport(typ, spec), Form), NewImport(typ, spec))
                   Press(f, "BT_OK")
                   Assert.Equal(msg, Box())
                   Assert.Empty(Log)
                   Assert.True(f.Visible)
                   f.Close()
               End Sub)
    End Sub

    ''' <summary>
    ''' "$" marks where the asked-about path goes; for the CSV type the question names the missing
    ''' folder, and otherwise the typed path.
    ''' </summary>
    Private Const Create As String = "The specify folder $ exist not. Do you want to create the folder?"
    Private Const Overwrite As String = "The specify file $ already exists. Do you want to overwrite it?"
    Private Const Empty As String = "Do you want to delete all files in the specify folder $ and write the vcard files in it?"

    <Theory>
    <InlineData(0, "~/new", Create, True)>
    <InlineData(0, "~/new", Create, False)>
    <InlineData(0, "~/full", Empty, True)>
    <InlineData(0, "~/full", Empty, False)>
    <InlineData(1, "~/old.vcf", Overwrite, True)>
    <InlineData(1, "~/old.vcf", Overwrite, False)>
    <InlineData(2, "~/newdir/x.csv", Create, True)>
    <InlineData(2, "~/newdir/x.csv", Create, False)>
    Public Sub ExportAsksBeforeCreatingOrOverwriting(typ As Integer, spec As String, question As String, yes As Boolean)
        UI.Run(Sub()
                   Dim f = NewExport(typ, spec)
                   Dim before As String = Tree()
                   Press(f, "BT_OK")
                   ' Answering No leaves no trace, while Yes reports OK and prepares the target.
                   Assert.Equal(question.Replace("$", If(typ = 2, Path.GetDirectoryName(P(spec)), P(spec))), Box(If(yes, DialogResult.Yes, DialogResult.No)))
                   If yes Then
                       Assert.StartsWith("OK|" & P(spec) & "|", Assert.Single(Log))
                       Dim folder As String = If(typ = 0, P(spec), Path.GetDirectoryName(P(spec)))
                       Assert.True(Directory.Exists(folder))
                       ' A folder export after Yes leaves the folder empty, whether it was just
                       ' created or had its vCard deleted.
                       If typ = 0 Then Assert.Empty(Directory.GetFileSystemEntries(folder))
                   Else
                       Assert.Empty(Log)
                       Assert.Equal(before, Tree())
                       ' After No the dialog stays open, so the test closes it.
                       f.Close()
                   End If
               End Sub)
    End Sub

    <Theory>
    <InlineData("backup.txt", "backup.vcf", DialogResult.OK)>
    <InlineData("backup.BIN", "backup.BIN", DialogResult.OK)>
    <InlineData("old.txt", "old.vcf", DialogResult.Yes)>
    <InlineData("old.txt", "old.vcf", DialogResult.No)>
    Public Sub SaveAsGivesTheChosenFileWithAStoreExtension(typed As String, saved As String, answer As DialogResult)
        UI.Run(Sub()
                   Dim f = NewExport(0, Nothing)
                   SaveAs(P("~/" & typed))
                   f.Start_frmExport_SaveContactDatabaseAs()
                   If answer <> DialogResult.OK Then Assert.Equal(Overwrite.Replace("$", P("~/" & saved)), Box(answer))
                   ' A No answer reports Cancel with the chosen file; a Yes or no question reports
                   ' OK.
                   Assert.Equal({If(answer = DialogResult.No, "Cancel|", "OK|") & P("~/" & saved)}, Log)
                   ' The chosen file is remembered even when the overwrite is declined.
                   Assert.Equal(P("~/" & saved), Setting("SETTINGS_EXPORT", "txt_LastSaveContactDatabaseAS"))
                   f.Close()
               End Sub)
    End Sub

    Private Shared Function Record(i As Integer) As clsDataRecordContact
        Return PM.m_objclsContactsTemp.m_aryLiContactsAll(i)
    End Function

    Private Shared Function Ink(rtf As String) As Byte()
        ' The RTF text is encoded to code page 1252 bytes, the form in which the body arrives in
        ' BodyInk.
        Return Text.Encoding.GetEncoding(1252).GetBytes(rtf)
    End Function

    <Fact>
    Public Sub ConversionCarriesEveryFieldToTheRecordAndBack()
        ' ItemId is left out of the comparison, as is ItemIDInternString on the record.
        Dim props = GetType(Contact).GetProperties().Where(Function(q) q.Name <> "ItemId").ToList
        Dim texts = props.Where(Function(q) q.PropertyType Is GetType(String)).ToList
        Dim fields = GetType(clsDataRecordContact).GetFields().Where(Function(x) x.Name <> "ItemIDInternString").ToList
        Dim full As New Contact With {.Anniversary = New Date(2001, 2, 3), .Birthday = New Date(1999, 12, 31), .WebPage = New Uri("http://www.example.org/"),
                                      .BodyInk = Ink("{\rtf1 \'c4\'d6\'dc \'e4\'f6\'fc\'df \u8364?\u20013?}")}
        ' Every string property is set to its own name plus " é", so a misplaced value shows which
        ' field it came from, and a non-ASCII character is carried along.
        texts.ForEach(Sub(q) q.SetValue(full, q.Name & " é"))
        PM.ContactTempDeleteAll()
        PM.ContactsTemp_AddCurrentPoomItem(full)
        ' Record 0 comes from the full contact and record 1 from an empty one.
        PM.ContactsTemp_AddCurrentPoomItem(New Contact)
        Dim r = Record(0)
        ' Dates are stored as yyyyMMdd, so 3 Feb 2001 becomes "20010203", and the RTF body is
        ' stored as plain text.
        Assert.Equal({"20010203", "19991231", "ÄÖÜ äöüß €中", "http://www.example.org/"}, {r.AnniversaryInternString, r.BirthdayInternString, r.Body, r.WebPage})
        ' Each string property lands in the record field of the same name, except FileAs, which is
        ' stored in FileAsIntern.
        texts.ForEach(Sub(q) Assert.Equal(q.Name & " é", r.GetType.GetField(If(q.Name = "FileAs", "FileAsIntern", q.Name)).GetValue(r)))
        ' An empty contact gives an empty string, not Nothing, in every record field.
        fields.ForEach(Sub(x) Assert.Equal("", x.GetValue(Record(1))))
        For i As Integer = 0 To 1
            Dim back As New Contact
            ' Converting a record back must reproduce every property except BodyInk, which the
            ' record keeps only as text.
            PM.FillCurrentPoomItemsWithDataRecordContact(i, back)
            For Each q In props.Where(Function(x) x.Name <> "BodyInk")
                Assert.Equal(q.GetValue(If(i = 0, full, New Contact)), q.GetValue(back))
            Next
            PM.ContactsTemp_AddCurrentPoomItem(back)
            ' Adding the rebuilt contact again creates records 2 and 3, which must equal records 0
            ' and 1, so the round trip is stable.
            fields.ForEach(Sub(x) Assert.Equal(x.GetValue(Record(i)), x.GetValue(Record(i + 2))))
        Next
    End Sub

    <Fact>
    Public Sub DatesAreRecordedGregorianInAnyCulture()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' The Thai culture uses the Buddhist calendar by default, so a culture-dependent format
        ' would put a different year in the stored string.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("th-TH")
        Try
            PM.ContactTempDeleteAll()
            PM.ContactsTemp_AddCurrentPoomItem(New Contact With {.Birthday = New Date(1990, 5, 17)})
            Assert.Equal("19900517", Record(0).BirthdayInternString)
        Finally
            ' The culture is restored in Finally, so later tests on this thread are not affected.
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub BodyFromTheDeviceKeepsOnlyItsText()
        PM.ContactTempDeleteAll()
        PM.ContactsTemp_AddCurrentPoomItem(New Contact With {.BodyInk = Ink("{\rtf1 {\fonttbl {\f0 Arial;}}\f0 a\'20b\par c \ul d\ulnone \uc1 e}")})
        ' The font table and the underline switches are dropped, \par becomes a carriage return,
        ' and the escaped space stays as a space.
        Assert.Equal("a b" & vbCr & "c de", Record(0).Body)
    End Sub
End Class
