''' <summary>[masks]: mask profile selection, field names and the layout types.</summary>
Public Class MaskTests
    ''' <summary>
    ''' The line shown for Anna Berg right after ThreeContacts with the default settings: braille
    ''' field mode 0 gives the values alone, in the field order of Standard (first name, last name,
    ''' phone, city, street). Tests compare against it to prove that nothing changed.
    ''' </summary>
    Private Const Anna As String = "Anna Berg 111 Berlin Ahornweg"
    ''' <summary>
    ''' The default field list that LISTTYP and EDITTYP hold after ResetStore, and that the type
    ''' dialog opens on.
    ''' </summary>
    Private Const Standard As String = "23,33,31,25,29"

    ''' <summary>
    ''' The same settings file that ResetStore deletes. Tests delete it or read its raw text to see
    ''' what the program wrote.
    ''' </summary>
    Private Shared ReadOnly Property UserFile() As String
        Get
            Return IO.Path.Combine(DataFolder, "CONTACTUSER.XML")
        End Get
    End Property

    ''' <summary>The open dialog of the given type that is shown now.</summary>
    Private Shared Function Shown(Of T As Form)() As T
        ' OpenForms can still hold a hidden dialog of the same type, because the mask dialog is
        ' shown again as the same instance. So only visible forms count, and the last one wins.
        ' Last throws when none is visible, which fails the test.
        Return System.Windows.Forms.Application.OpenForms.OfType(Of T)().Last(Function(f) f.Visible)
    End Function

    Private Shared Sub Pick(ByVal form As Form, ByVal list As String, ByVal index As Integer)
        ' Setting SelectedIndex raises the list box's change events as a user's pick would. The
        ' index is zero-based, and no pumping follows, so the next Press lets the handlers' posted
        ' work run.
        CType(ControlOf(form, list), ListBox).SelectedIndex = index
    End Sub

    Private Shared Sub Press(ByVal form As Form, ByVal button As String)
        ' PerformClick runs the click handler at once. The Pump that follows lets the closing of
        ' the dialog and the display refresh happen before any assertion.
        CType(ControlOf(form, button), Button).PerformClick()
        Pump()
    End Sub

    ''' <summary>The general settings as CONTACTUSER.XML holds them.</summary>
    Private Shared Function Stored() As clsXMLContactUser.clsSettingContactUserGeneral
        ' The function's own name serves as the result variable. A fresh object filled from
        ' SETTINGS_GENERAL on disk shows what was written, not what is held in memory.
        Stored = New clsXMLContactUser.clsSettingContactUserGeneral
        Pronto.FormReader.ReadUserData(Stored, "CONTACTUSER.XML", "SETTINGS_GENERAL")
    End Function

    Private Shared Sub SetFieldModes(ByVal braille As Integer, ByVal speech As Integer)
        ' Both modes are set in memory and then written to the file. Call this after ResetStore,
        ' which deletes the file, and before StartApp, so that the program starts with these
        ' modes.
        clsXMLContactUser.Set_ContactUserGeneral("BRFIELDMODE", braille.ToString)
        clsXMLContactUser.Set_ContactUserGeneral("SPFIELDMODE", speech.ToString)
        clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
    End Sub

    ''' <summary>
    ''' Resort True makes the first contact the first by last name (Adler Bert). False keeps the
    ''' store order, in which Zorn Anna was added first.
    ''' </summary>
    <Theory>
    <InlineData(True, "Adler Bert")>
    <InlineData(False, "Zorn Anna")>
    Public Sub MaskProfileSelectionShowsTheMasterProfileAndSortsWhenAsked(ByVal resort As Boolean, ByVal expectedFirst As String)
        ' The whole body runs on the STA window thread, and the test waits for it. A failed Assert
        ' inside is rethrown, wrapped, on the test thread.
        UI.Run(Sub()
                   ResetStore(NewContact("Anna", "Zorn"), NewContact("Bert", "Adler"))
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&mask profile selection")
                   Dim dlg As frmSelectMask = Shown(Of frmSelectMask)()
                   Pick(dlg, "LB_DisplayMasterMask", 1)
                   CType(ControlOf(dlg, "CB_ReSort"), CheckBox).Checked = resort
                   Press(dlg, "BT_OK")
                   Assert.False(dlg.Visible)
                   ' Whether or not a resort happens, the current contact stays Zorn Anna right
                   ' after OK. Profile 1 shows it as last name, then first name.
                   Assert.Equal("Zorn Anna", Display(app))
                   ' Profile 1 brings its own list type. The position of the chosen profile is
                   ' kept as the text "1" in SETTINGS_MASKS.
                   Assert.Equal("33,23,31,35,13", Stored().LISTTYP)
                   Dim masks As New clsContactSettings.clsMaskSettings
                   Pronto.FormReader.ReadUserData(masks, "CONTACTUSER.XML", "SETTINGS_MASKS")
                   Assert.Equal("1", masks.DisplayMasterMask_ProfilePosition)
                   Click(app, "&first contact")
                   ' Only this jump shows whether the list was resorted.
                   Assert.Equal(expectedFirst, Display(app))
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>The user picks master 3 (birthday), detail 4, edit 6 ("22"); the parting moves detail and edit.</summary>
    <Theory>
    <InlineData(0, "4", "6", "22")>
    <InlineData(1, "3", "6", "22")>
    <InlineData(2, "3", "3", "33,23,4")>
    Public Sub PartingMovesTheDetailAndEditProfilesWithTheMaster(ByVal parting As Integer, ByVal expectedDetail As String, ByVal expectedEdit As String, ByVal expectedEditFields As String)
        ' Parting 0 keeps the detail and edit picks (4 and 6). Parting 1 moves only the detail
        ' profile to the master's 3. Parting 2 also moves the edit profile to 3, and so EDITTYP
        ' becomes 33,23,4.
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&mask profile selection")
                   Dim dlg As frmSelectMask = Shown(Of frmSelectMask)()
                   Pick(dlg, "LB_DisplayMasterMask", 3)
                   Pick(dlg, "LB_DisplayDetailMask", 4)
                   Pick(dlg, "LB_EditMask", 6)
                   Pick(dlg, "LB_Parting", parting)
                   Press(dlg, "BT_OK")
                   Assert.Equal("3", clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
                   Assert.Equal(expectedDetail, clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition)
                   Assert.Equal(expectedEdit, clsContactSettings.ActiveSetting_EditMaskProfilePosition)
                   ' The parting is compared as an Integer, while the profile positions are
                   ' compared as strings.
                   Assert.Equal(parting, clsContactSettings.ActiveSetting_DisplayAndEditMaskParting)
                   Assert.Equal(expectedEditFields, Stored().EDITTYP)
                   ' With master profile 3, the current contact Anna Berg shows last name, then
                   ' first name.
                   Assert.Equal("Berg Anna", Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub ChoosingTheSameProfilesAgainDoesNotWriteTheMaskSettings()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&mask profile selection")
                   ' The file is deleted after the dialog opened, so anything in it afterwards was
                   ' written by the OK. ReadAllText throws if no file is written, so the program
                   ' must still write one, just without SETTINGS_MASKS.
                   IO.File.Delete(UserFile)
                   Press(Shown(Of frmSelectMask)(), "BT_OK")
                   Assert.Equal(Anna, Display(app))
                   Assert.DoesNotContain("SETTINGS_MASKS", IO.File.ReadAllText(UserFile))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub FieldNamesRenameTheCurrentFieldAndKeepTheNameForTheNextStart()
        UI.Run(Sub()
                   ThreeContacts()
                   ' Braille mode 1 shows each field as "Name: value", so the new name becomes
                   ' visible on the line. Speech stays on mode 0.
                   SetFieldModes(1, 0)
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "f&irst field of contact")
                   ' From the first field one step right is the last name field, and the dialog
                   ' opens on that field's name.
                   Click(app, "one field &right")
                   Click(app, "field names")
                   Dim dlg As frmSelectFieldNames = Shown(Of frmSelectFieldNames)()
                   Assert.Equal("Last name", ControlOf(dlg, "TB_FieldName").Text)
                   ControlOf(dlg, "TB_FieldName").Text = "Surname"
                   Press(dlg, "BT_OK")
                   Assert.False(dlg.Visible)
                   Assert.Equal("Surname: Berg", Display(app))
                   app.Close()
                   ' The file is read after the window is closed, so by then the new name must be
                   ' under the LastName element.
                   Assert.Contains("<LastName>Surname</LastName>", IO.File.ReadAllText(UserFile))
                   ' A new start on the same data folder must read the saved name back.
                   app = StartApp()
                   Click(app, "f&irst field of contact")
                   Click(app, "one field &right")
                   Assert.Equal("Surname: Berg", Display(app))
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>Home city (field 25) is renamed "Ort" from the dialog opened on the whole line.</summary>
    <Theory>
    <InlineData(1, 2, "Celle", "Last name: Berg Ort: Celle", "Berg Last name Celle Ort")>
    <InlineData(2, 1, "Celle", "Berg Last name Celle Ort", "Last name: Berg Ort: Celle")>
    <InlineData(3, 1, "", "First name Berg Home phone Ort Home street", "Last name: Berg")>
    Public Sub ARenamedFieldShowsItsNewNameInEachFieldNameMode(ByVal brailleMode As Integer, ByVal speechMode As Integer, ByVal city As String, ByVal expectedBraille As String, ByVal expectedSpeech As String)
        UI.Run(Sub()
                   ' A contact with only a last name, plus a city in two of the cases, shows how
                   ' each mode treats empty fields.
                   ResetStore(NewContact("", "Berg", "", city))
                   SetFieldModes(brailleMode, speechMode)
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "field names")
                   Dim dlg As frmSelectFieldNames = Shown(Of frmSelectFieldNames)()
                   ' Opened from the whole line, with no field chosen, the dialog starts on the
                   ' first name.
                   Assert.Equal("First name", ControlOf(dlg, "TB_FieldName").Text)
                   Pick(dlg, "LB_FieldNames", 24)
                   ControlOf(dlg, "TB_FieldName").Text = "Ort"
                   Press(dlg, "BT_OK")
                   ' Worked cases: mode 1 gives "Name: value" and leaves out empty fields. Mode 2
                   ' gives each value followed by its name. Mode 3 gives the value where there is
                   ' one and otherwise the name, so with no city "Ort" takes its place.
                   Assert.Equal(expectedBraille, Display(app))
                   Assert.Equal(expectedSpeech, Speech(app))
                   app.Close()
               End Sub)
    End Sub

    <Theory>
    <InlineData("DoListType", "33,23", Standard, "1", "Last name: Berg First name: Anna")>
    <InlineData("DoEditType", Standard, "33,23", "0", Anna)>
    <InlineData("DoMaskType", "33,23", "33,23", "1", "Last name: Berg First name: Anna")>
    Public Sub LayoutTypesChangeTheLineAndTheStoredSettings(ByVal method As String, ByVal expectedList As String, ByVal expectedEdit As String, ByVal expectedMode As String, ByVal expectedLine As String)
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' CallByName calls the public layout method named by the case. Unlike Click, it
                   ' does not pump, so Pump runs here to let the dialog appear.
                   CallByName(app, method, CallType.Method)
                   Pump()
                   Dim dlg As frmSelectType = Shown(Of frmSelectType)()
                   Assert.Equal(Standard, ControlOf(dlg, "TB_Type").Text)
                   ControlOf(dlg, "TB_Type").Text = "33,23"
                   Pick(dlg, "LB_BrailleFieldMode", 1)
                   Press(dlg, "BT_OK")
                   Assert.False(dlg.Visible)
                   ' DoListType and DoMaskType take both the list "33,23" and braille mode 1,
                   ' giving "Last name: Berg First name: Anna". DoEditType changes only EDITTYP,
                   ' and the braille mode stays "0".
                   Assert.Equal(expectedLine, Display(app))
                   Assert.Equal(expectedList, Stored().LISTTYP)
                   Assert.Equal(expectedEdit, Stored().EDITTYP)
                   Assert.Equal(expectedMode, Stored().BRFIELDMODE)
                   app.Close()
               End Sub)
    End Sub

    ''' <summary>The mask type dialog, made before the list type changed the mode, opens on the mode in use.</summary>
    <Fact>
    Public Sub ATypeDialogOpensOnTheBrailleFieldModeInUse()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   ' This builds the mask type dialog before any mode change and cancels it, so
                   ' the later reopening must pick up the new mode.
                   app.DoMaskType()
                   Press(Shown(Of frmSelectType)(), "BT_Cancel")
                   app.DoListType()
                   Pick(Shown(Of frmSelectType)(), "LB_BrailleFieldMode", 2)
                   Press(Shown(Of frmSelectType)(), "BT_OK")
                   app.DoMaskType()
                   Dim dlg As frmSelectType = Shown(Of frmSelectType)()
                   Assert.Equal(2, CType(ControlOf(dlg, "LB_BrailleFieldMode"), ListBox).SelectedIndex)
                   Press(dlg, "BT_OK")
                   Assert.Equal("2", Stored().BRFIELDMODE)
                   ' Mode 2 in the standard field order shows each value followed by its field
                   ' name.
                   Assert.Equal("Anna First name Berg Last name 111 Home phone Berlin Home city Ahornweg Home street", Display(app))
                   app.Close()
               End Sub)
    End Sub

    <Fact>
    Public Sub CancelAndTheWindowsCloseLeaveEverythingAsItWas()
        UI.Run(Sub()
                   ThreeContacts()
                   Dim app As clsAppContacts = StartApp()
                   Click(app, "&mask profile selection")
                   Dim mask As frmSelectMask = Shown(Of frmSelectMask)()
                   Pick(mask, "LB_DisplayMasterMask", 3)
                   Pick(mask, "LB_Parting", 0)
                   CType(ControlOf(mask, "CB_ReSort"), CheckBox).Checked = True
                   ' The window is closed with Close instead of Cancel, and the active profile (0)
                   ' and the default parting (2) must stay as they were.
                   mask.Close()
                   Pump()
                   Assert.False(mask.Visible)
                   Assert.Equal("0", clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
                   Assert.Equal(2, clsContactSettings.ActiveSetting_DisplayAndEditMaskParting)
                   Click(app, "field names")
                   Dim names As frmSelectFieldNames = Shown(Of frmSelectFieldNames)()
                   ControlOf(names, "TB_FieldName").Text = "Vorname"
                   Press(names, "BT_Cancel")
                   Assert.False(names.Visible)
                   ' Field 23 is the first name, which the cancelled rename would have changed.
                   Assert.Equal("First name", clsXMLContactLang.FieldName(23))
                   app.DoListType()
                   Dim types As frmSelectType = Shown(Of frmSelectType)()
                   ControlOf(types, "TB_Type").Text = "33"
                   Pick(types, "LB_BrailleFieldMode", 1)
                   Press(types, "BT_Cancel")
                   Assert.False(types.Visible)
                   ' A cancel must leave both the list type and the braille mode on disk
                   ' unchanged.
                   Assert.Equal(Standard, Stored().LISTTYP)
                   Assert.Equal("0", Stored().BRFIELDMODE)
                   Assert.Equal(Anna, Display(app))
                   ' the closed mask dialog opens again, on the profiles in use
                   Click(app, "&mask profile selection")
                   ' The program shows the same dialog instance again instead of creating a new
                   ' one, and its selection is back on the active profile, not the abandoned pick
                   ' of 3.
                   Assert.Same(mask, Shown(Of frmSelectMask)())
                   Assert.Equal(0, CType(ControlOf(mask, "LB_DisplayMasterMask"), ListBox).SelectedIndex)
                   Press(mask, "BT_Cancel")
                   app.Close()
               End Sub)
    End Sub
End Class
