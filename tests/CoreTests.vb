Imports InTheHand.WindowsMobile.PocketOutlook

''' <summary>[core]: the contact on the braille line, browsing, refresh, master masks, restore.</summary>
Public Class CoreTests
    ''' <summary>
    ''' Each constant is the whole braille line under the default display master mask: first name,
    ''' last name, home phone, home city and home street, joined by single spaces. Browsing expects
    ''' them in this order, with Anna first and Eva last.
    ''' </summary>
    Private Const Anna As String = "Anna Berg 111 Berlin Ahornweg"
    Private Const Carl As String = "Carl Dorn 222 Celle Birkenweg"
    Private Const Eva As String = "Eva Fink 333 Essen Eichenweg"

    <Fact>
    Public Sub OpeningFromTheApplicationsMenuShowsTheFirstContactAndSpeaksTheCaption()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As New clsAppContacts
                   Dim said As String = Output(Sub()
                                                   ' ApplicationsMenu is shared across tests and keeps
                                                   ' every registered entry, so Last is taken to reach
                                                   ' the entry of the instance built just above.
                                                   Pronto.AppManager.ApplicationsMenu.MenuItems.Cast(Of MenuItem).Last.PerformClick()
                                                   Pump()
                                               End Sub)
                   Assert.True(app.Visible)
                   Assert.Equal(Anna, Display(app))
                   ' The caption and the contact line must come in one speech output, because the
                   ' "speech: " prefix appears only before the caption.
                   Assert.Contains("speech: Kontakte " & Anna, said)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub BrowsingContactsMovesInDisplayOrderAndBeepsAtTheEnds()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&next contact")
                   Assert.Equal(Carl, Display(app))
                   ' Speech gives what the app would speak for the current line, and here that
                   ' matches the braille line.
                   Assert.Equal(Carl, Speech(app))
                   Click(app, "las&t contact")
                   Assert.Equal(Eva, Display(app))
                   ' At the last contact a further step beeps ErrBeep and the line stays on Eva.
                   ' The same holds at the first contact further down.
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "&next contact")))
                   Assert.Equal(Eva, Display(app))
                   Click(app, "&previous contact")
                   Assert.Equal(Carl, Display(app))
                   Click(app, "&first contact")
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "&previous contact")))
                   Assert.Equal(Anna, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub TenContactMovesStopAtTheEnds()
        UI.Run(Sub()
                   ' Twelve contacts, P01 to P12, are created; the two-digit format keeps text
                   ' order equal to numeric order. Ten forward from P01 reaches P11, and the next
                   ' ten stop at P12 instead of beeping; only a move from the last contact beeps.
                   ' Backward, P12 minus ten is P02, and the next ten stop at P01.
                   ResetStore(Enumerable.Range(1, 12).Select(Function(i) NewContact("P" & i.ToString("00"), "X")).ToArray())
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "10 contacts forward")
                   Assert.Equal("P11 X", Display(app))
                   Click(app, "10 contacts forward")
                   Assert.Equal("P12 X", Display(app))
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "10 contacts forward")))
                   Click(app, "10 contacts back")
                   Assert.Equal("P02 X", Display(app))
                   Click(app, "10 contacts back")
                   Assert.Equal("P01 X", Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub DeviceKeysD1AndD3StepWithoutSpeech()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' The stub maps F1 to F4 onto device keys D1 to D4, so F3 minus F1 plus one
                   ' gives D3. D3 steps forward and D1 steps back. Neither key speaks the new
                   ' line, though the braille line changes.
                   Dim said As String = Output(Sub() PressKey(app, Keys.F3))
                   Assert.Equal(Carl, Display(app))
                   Assert.DoesNotContain("speech: " & Carl, said)
                   PressKey(app, Keys.F1)
                   Assert.Equal(Anna, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub BrowsingFieldsWalksTheMasterMaskAndBeepsAtTheEnds()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' Field position 0 is the whole line, and fields 1 to 5 follow the default
                   ' mask, so the first field is Anna and the last is Ahornweg.
                   Click(app, "f&irst field of contact")
                   Assert.Equal("Anna", Display(app))
                   Click(app, "one field &right")
                   Assert.Equal("Berg", Display(app))
                   Click(app, "la&st field of contact")
                   Assert.Equal("Ahornweg", Display(app))
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "one field &right")))
                   ' Five left from Ahornweg, the fifth field, stops on the first field rather
                   ' than going to the whole line. Only a single step left from the first field
                   ' gives the whole line back, and from there a further step left beeps.
                   Click(app, "&5 fields left")
                   Assert.Equal("Anna", Display(app))
                   Click(app, "one field &left")
                   Assert.Equal(Anna, Display(app))
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "one field &left")))
                   ' From the whole line, five fields right lands exactly on the fifth field.
                   Click(app, "5 fields ri&ght")
                   Assert.Equal("Ahornweg", Display(app))
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>
    ''' The contact has no home city, so each mode shows how an empty field is treated. Without
    ''' names it is dropped. With names before or after the field, it is dropped together with its
    ''' name. In the empty-field mode, only its name appears in its place.
    ''' </summary>
    <Theory>
    <InlineData(BRFieldModes.BRFM_NoBrailleFieldName, "Anna Berg 111 Ahornweg")>
    <InlineData(BRFieldModes.BRFM_FieldnamesBeforeField, "First name: Anna Last name: Berg Home phone: 111 Home street: Ahornweg")>
    <InlineData(BRFieldModes.BRFM_FieldnamesAfterField, "Anna First name Berg Last name 111 Home phone Ahornweg Home street")>
    <InlineData(BRFieldModes.BRFM_FieldnamesForEmptyField, "Anna Berg 111 Home city Ahornweg")>
    Public Sub BrailleFieldModesPlaceTheFieldNames(ByVal mode As BRFieldModes, ByVal expected As String)
        UI.Run(Sub()
                   ResetStore(NewContact("Anna", "Berg", "111", "", "Ahornweg"))
                   ' The mode is stored and written to the user settings before StartApp, so the
                   ' new window starts with it.
                   clsXMLContactUser.Set_ContactUserGeneral("BRFIELDMODE", CInt(mode).ToString)
                   clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
                   Dim app As clsAppContacts = StartApp()
                   Assert.Equal(expected, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub AnEmptyStoreShowsNothingAndMovesOnlyBeep()
        UI.Run(Sub()
                   ResetStore()
                   Dim app As clsAppContacts = StartApp()
                   ' With no contacts the line is empty, a contact move only beeps, and a field
                   ' move leaves the line empty.
                   Assert.Equal("", Display(app))
                   Assert.Contains("beep: ErrBeep", Output(Sub() Click(app, "&next contact")))
                   Click(app, "f&irst field of contact")
                   Assert.Equal("", Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub RefreshAndStoreChangesReachTheLine()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' another program writes to the store: Refresh reads it anew
                   Dim other As New InTheHand.WindowsMobile.PocketOutlook.Application
                   Dim added As Contact = other.Contacts.Items.AddNew()
                   added.FirstName = "Zoe"
                   added.Update()
                   Click(app, "las&t contact")
                   Assert.Equal(Eva, Display(app))
                   Click(app, "a&ctualize")
                   Click(app, "las&t contact")
                   Assert.Equal("Zoe", Display(app))
                   ' a change in the store is queued and shown
                   Dim zoe As Contact = clsContactGlobal.OL_App.Contacts.Items.Cast(Of Contact).Single(Function(c) c.FirstName = "Zoe")
                   zoe.LastName = "Zorn"
                   zoe.Update()
                   Pump(800)
                   Assert.Equal("Zoe Zorn", Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub CommandsQueuedWhileInactiveRunOnActivation()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' Activating another form makes the app inactive. The store change made
                   ' meanwhile must not reach the line until the app is activated again and the
                   ' loop is pumped.
                   Dim other As New Form
                   other.Show()
                   other.Activate()
                   Pump()
                   Dim stored As Contact = clsContactGlobal.OL_App.Contacts.Items.Cast(Of Contact).Single(Function(c) c.FirstName = "Anna")
                   stored.HomeTelephoneNumber = "999"
                   stored.Update()
                   Pump(800)
                   Assert.Equal(CoreTests.Anna, Display(app))
                   app.Activate()
                   Pump(800)
                   Assert.Equal("Anna Berg 999 Berlin Ahornweg", Display(app))
                   other.Close()
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub TheLineHintIsSpokenOnceAfterEachReturnToTheWindow()
        UI.Run(Sub()
                   ThreeContacts()
                   ' The language file gives txtDisplay an AutoSpeech hint, which the stub's
                   ' LocalizeControls stores in that control's localisation data. The file only
                   ' has to exist while the app starts, and it is deleted in Finally so that no
                   ' later test reads it.
                   IO.File.WriteAllText(IO.Path.Combine(DataFolder, "CONTACT.XML"), "<DATA><clsAppContacts><txtDisplay AutoSpeech=""cursor keys move"" /></clsAppContacts></DATA>")
                   ' Declared outside Try, so the window can still be used after Finally.
                   Dim app As clsAppContacts
                   Try
                       app = StartApp()
                   Finally
                       IO.File.Delete(IO.Path.Combine(DataFolder, "CONTACT.XML"))
                   End Try
                   Dim other As New Form
                   other.Show()
                   other.Activate()
                   Pump()
                   Dim said As String = Output(Sub()
                                                   app.Activate()
                                                   Pump(800)
                                                   Click(app, "&next contact")
                                                   Pump(800)
                                               End Sub)
                   ' Splitting on the phrase yields one more piece than there are occurrences.
                   ' Exactly one occurrence means the hint is spoken on the return to the window
                   ' and not again on the following contact move.
                   Assert.Equal(1, said.Split({"speech: cursor keys move"}, StringSplitOptions.None).Length - 1)
                   other.Close()
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>
    ''' Parting decides which masks follow a master-mask step. With 2, the detail and edit masks
    ''' both move to profile 3. With 1, only the detail mask moves, and the edit mask stays at 0.
    ''' </summary>
    <Theory>
    <InlineData(2, "3")>
    <InlineData(1, "0")>
    Public Sub MasterMaskStepsFollowTheParting(ByVal parting As Integer, ByVal expectedEditPosition As String)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   clsContactSettings.ActiveSetting_DisplayAndEditMaskParting = parting
                   ' Appending vbLf after "Err" matches the plain Err beep and not ErrBeep, and
                   ' the Replace lets the check work with either line ending. At profile 0, a
                   ' previous step beeps.
                   Assert.Contains("beep: Err" & vbLf, Output(Sub() Click(app, "&previous display master mask")).Replace(vbCrLf, vbLf))
                   Click(app, "&next display master mask")
                   Click(app, "&next display master mask")
                   Click(app, "&next display master mask")
                   ' the birthday mask: last name, first name, birthday
                   Assert.Equal("3", clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
                   Assert.Equal("3", clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition)
                   Assert.Equal(expectedEditPosition, clsContactSettings.ActiveSetting_EditMaskProfilePosition)
                   Assert.Equal("Berg Anna", Display(app))
                   Click(app, "&previous display master mask")
                   Assert.Equal("2", clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub MasterMaskNextBeepsAtTheLastProfile()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' Starting at profile 0, count minus one steps reach the last profile index.
                   ' One more step beeps Err and leaves the position at count minus one.
                   For i As Integer = 1 To clsContactSettings.GetMaskProfilesCount - 1
                       Click(app, "&next display master mask")
                   Next
                   Assert.Contains("beep: Err" & vbLf, Output(Sub() Click(app, "&next display master mask")).Replace(vbCrLf, vbLf))
                   Assert.Equal((clsContactSettings.GetMaskProfilesCount - 1).ToString, clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FavouriteMasksLoadAndFallBackToProfileZero()
        UI.Run(Sub()
                   ThreeContacts()
                   ' The stub's WriteUserData stores the object's public fields as elements of
                   ' section SETTINGS_FAVORITES in CONTACTUSER.XML, which the favourites command
                   ' reads. Detail profile 99 does not exist, so only that mask is reported
                   ' missing and falls back to profile 0. Master 2 and edit 1 are taken as
                   ' written.
                   Pronto.FormReader.WriteUserData(New clsContactSettings.clsMaskSettings With {.DisplayMasterMask_ProfilePosition = "2", .DisplayDetailMask_ProfilePosition = "99", .EditMask_ProfilePosition = "1", .DisplayAndEditMaskParting = 0}, "CONTACTUSER.XML", "SETTINGS_FAVORITES")
                   Dim app As clsAppContacts = StartApp()
                   Dim said As String = Output(Sub() Click(app, "use fa&vorite masks"))
                   Assert.Contains("favorite display detail mask not found", said)
                   Assert.DoesNotContain("favorite display master mask not found", said)
                   Assert.Equal("2", clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
                   Assert.Equal("0", clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition)
                   Assert.Equal("1", clsContactSettings.ActiveSetting_EditMaskProfilePosition)
                   Assert.Equal("Berg Anna", Display(app))
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>
    ''' Three next steps put the master mask at profile 3. Answering Yes to the restore question
    ''' returns it to 0 and the full line, while No keeps profile 3 and its last-name-first line.
    ''' </summary>
    <Theory>
    <InlineData(DialogResult.Yes, "0", Anna)>
    <InlineData(DialogResult.No, "3", "Berg Anna")>
    Public Sub RestoreAsksAndYesPutsTheStandardSettingsBack(ByVal answer As DialogResult, ByVal expectedPosition As String, ByVal expectedLine As String)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   For i As Integer = 1 To 3
                       Click(app, "&next display master mask")
                   Next
                   ' The stub message box is modeless, so the question only appears in the output
                   ' here, and AnswerMsgBox gives the reply afterwards.
                   Assert.Contains("msgbox: Do you want to restore the default settings?", Output(Sub() Click(app, "restore &standard settings")))
                   AnswerMsgBox(answer)
                   Assert.Equal(expectedPosition, clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
                   Assert.Equal(expectedLine, Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub SpeakDisplayDetailMaskFieldsSpeaksTheDetailProfile()
        UI.Run(Sub()
                   ResetStore(New Contact With {.FirstName = "Anna", .LastName = "Berg", .Email1Address = "anna@example.org"})
                   ' The detail profile is chosen and written before StartApp. The command speaks
                   ' the contact under detail profile 2, which here is last name, first name and
                   ' mail address, not the master mask's line.
                   clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(2)
                   Dim app As clsAppContacts = StartApp()
                   Dim said As String = Output(Sub() Click(app, "speak display detail mask fields"))
                   Assert.Contains("speech: Berg Anna anna@example.org", said)
                   app.Close()
               End Sub)
    End Sub
End Class
