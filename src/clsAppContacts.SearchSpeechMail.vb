' Implements the contacts form's settings, search, dialog, screen-reader and e-mail handoff
' behaviour around a shared string command queue. AddCommand appends named commands to
' CommandList, and CommandTimer_Tick takes them off the front in order and passes each to
' DoCommand. Selection dialogs are created on first use and then reused. Their Done, NewTypeStr
' and Selected events come back here, where the choice is written to clsXMLContactUser and the
' view is refreshed through SetPresenterSettings and Show_Act_Contact. Spoken text is gathered in
' SpeakList by Speak and assembled into one utterance in FormReader_ON_SpeechOut, which then
' clears the list.
Imports System.Threading
Imports InTheHand.WindowsMobile.PocketOutlook

Partial Public Class clsAppContacts
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes the stored favourite mask positions the active edit, detail and master profiles. Each
    ''' position is compared with GetMaskProfilesCount, and a position at or past the end falls back
    ''' to profile 0 and adds a not-found note to the message. For example, with 3 profiles a
    ''' favourite edit position of 3 gives 3 &gt;= 3, so profile 0 is used.
    ''' </summary>
    Private Sub DoFavoriteSettingsLoad()
        ' The busy beep is stopped after the Try block, so it also stops when an exception is
        ' caught and swallowed.
        Call Pronto.Audio.BusyBeep_Start(ThreadPriority.Highest, "Progress.wav", False)
        Try
            Dim MsgStr As String = Strings.txt_FavoriteMasksLoaded

            If CInt(clsContactSettings.FavoriteMaskSettingsData.EditMask_ProfilePosition) >= clsContactSettings.GetMaskProfilesCount Then
                clsContactSettings.SetAndWriteActiveSettingsEditMaskProfile(0)
                MsgStr &= " " & Strings.txt_FavoriteEditMask_NotFound
            Else
                clsContactSettings.SetAndWriteActiveSettingsEditMaskProfile(CInt(clsContactSettings.FavoriteMaskSettingsData.EditMask_ProfilePosition))
            End If

            If CInt(clsContactSettings.FavoriteMaskSettingsData.DisplayDetailMask_ProfilePosition) >= clsContactSettings.GetMaskProfilesCount Then
                clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(0)
                MsgStr &= " " & Strings.txt_FavoriteDisplayDetailMask_NotFound
            Else
                clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(CInt(clsContactSettings.FavoriteMaskSettingsData.DisplayDetailMask_ProfilePosition))
            End If

            If CInt(clsContactSettings.FavoriteMaskSettingsData.DisplayMasterMask_ProfilePosition) >= clsContactSettings.GetMaskProfilesCount Then
                clsContactSettings.SetAndWriteActiveSettingsDisplayMasterMaskProfile(0)
                MsgStr &= " " & Strings.txt_FavoriteDisplayMasterMask_NotFound
            Else
                clsContactSettings.SetAndWriteActiveSettingsDisplayMasterMaskProfile(CInt(clsContactSettings.FavoriteMaskSettingsData.DisplayMasterMask_ProfilePosition))
            End If

            ' The display/edit parting is copied as is, with no range check.
            clsContactSettings.ActiveSetting_DisplayAndEditMaskParting = clsContactSettings.FavoriteMaskSettingsData.DisplayAndEditMaskParting

            ' The message goes through two paths: Speak queues it for the SpeechOut event, and
            ' FormReader.SpeechOut outputs it directly.
            If MsgStr.Length > 0 Then
                Call Speak(MsgStr)
                FormReader.SpeechOut(MsgStr, True, Nothing, False)
            End If
            txtEditType.Text = clsContactSettings.ActiveSetting_EditMaskProfileFields
            txtListType.Text = clsContactSettings.ActiveSetting_DisplayMasterMaskProfileFields

            ' Both keys are set first and then written with a single Write_ContactUserGeneral
            ' call.
            clsXMLContactUser.Set_ContactUserGeneral("EDITTYP", clsContactSettings.ActiveSetting_EditMaskProfileFields)
            clsXMLContactUser.Set_ContactUserGeneral("LISTTYP", clsContactSettings.ActiveSetting_DisplayMasterMaskProfileFields)
            clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)

            ' Presenter settings are applied before the lines are rebuilt. UpdateList_Sort resets
            ' the display position to 0, and Show_Act_Contact then presents and focuses the first
            ' line.
            Call SetPresenterSettings()
            Call UpdateList_Sort()
            Call Show_Act_Contact()
        Catch ex As Exception
        End Try
        Call Pronto.Audio.BusyBeep_Stop(False)
    End Sub

    ''' <summary>
    ''' The dialog is built only once, so the "MASKTYP" key and the BrailleFieldMode passed here
    ''' take effect only on the first call; later calls reuse the existing form.
    ''' </summary>
    Public Sub DoMaskType()
        If objformMaskType Is Nothing Then
            objformMaskType = New frmSelectType("MASKTYP", BrailleFieldMode)
        End If

        ' ActivatedFromExtern is cleared before each child dialog is shown, the same as in every
        ' other Do…Dialog method in this file.
        ActivatedFromExtern = False
        objformMaskType.StartSelection()
        objformMaskType.Show()
        objformMaskType.BringToFront()
    End Sub

    ''' <summary>
    ''' Runs when the mask dialog finishes. It brings this form back, reapplies presenter settings,
    ''' redisplays the current contact and then hides the dialog.
    ''' </summary>
    Private Sub MaskType_Done() Handles objformMaskType.Done
        Call BringToFront()
        Call SetPresenterSettings()
        Call Show_Act_Contact()
        objformMaskType.Hide()
    End Sub
    ''' <summary>
    ''' A mask type sets both the edit and the list type. The mask string goes into both text boxes
    ''' and both persisted keys, and is pushed to an open edit-contact form.
    ''' </summary>
    Private Sub MaskType_NewTypeStr(ByVal S As String) Handles objformMaskType.NewTypeStr
        txtEditType.Text = S
        txtListType.Text = S
        Call SetPresenterSettings()
        If objformEditContact IsNot Nothing Then
            objformEditContact.TheDisplay = S
        End If
        clsXMLContactUser.Set_ContactUserGeneral("EDITTYP", S)
        clsXMLContactUser.Set_ContactUserGeneral("LISTTYP", S)

        ' The braille field mode may have been changed in the dialog, so it is read back and
        ' stored as its integer value in text form.
        BrailleFieldMode = objformMaskType.BrailleFieldMode
        clsXMLContactUser.Set_ContactUserGeneral("BRFIELDMODE", CInt(BrailleFieldMode).ToString)

        clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
    End Sub

    Public Sub DoListType()
        If objformListType Is Nothing Then
            objformListType = New frmSelectType("LISTTYP", BrailleFieldMode)
        End If

        ActivatedFromExtern = False
        objformListType.StartSelection()
        objformListType.Show()
        objformListType.BringToFront()
    End Sub

    ''' <summary>
    ''' Changes only the list type; EDITTYP and the edit form are left as they are.
    ''' </summary>
    Private Sub ListType_NewTypeStr(ByVal S As String) Handles objformListType.NewTypeStr
        txtListType.Text = S
        Call SetPresenterSettings()

        clsXMLContactUser.Set_ContactUserGeneral("LISTTYP", S)

        BrailleFieldMode = objformListType.BrailleFieldMode
        clsXMLContactUser.Set_ContactUserGeneral("BRFIELDMODE", CInt(BrailleFieldMode).ToString)
        clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
    End Sub

    Private Sub ListType_Done() Handles objformListType.Done
        Call BringToFront()
        Call SetPresenterSettings()
        Call Show_Act_Contact()
        objformListType.Hide()
    End Sub

    Public Sub DoEditType()
        If objformEditType Is Nothing Then
            objformEditType = New frmSelectType("EDITTYP", BrailleFieldMode)
        End If

        ActivatedFromExtern = False
        objformEditType.StartSelection()
        objformEditType.Show()
    End Sub
    ''' <summary>
    ''' This Done handler does not call SetPresenterSettings, unlike the mask and list handlers.
    ''' </summary>
    Private Sub EditType_Done() Handles objformEditType.Done
        Call BringToFront()
        Call Show_Act_Contact()
        objformEditType.Hide()
    End Sub
    ''' <summary>
    ''' Changes only the edit type. It updates an open edit-contact form and persists EDITTYP; the
    ''' list settings are not touched.
    ''' </summary>
    Private Sub EditType_NewTypeStr(ByVal S As String) Handles objformEditType.NewTypeStr
        txtEditType.Text = S
        If objformEditContact IsNot Nothing Then
            objformEditContact.TheDisplay = S
        End If
        clsXMLContactUser.Set_ContactUserGeneral("EDITTYP", S)
        clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
    End Sub

    ''' <summary>
    ''' Fills the search dialog with the last direction, search text and detail-mask flag, so a new
    ''' search starts from the previous values.
    ''' </summary>
    Private Sub DoSearchDialog()
        If objformSearch Is Nothing Then
            objformSearch = New frmSearch
        End If
        objformSearch.SearchDir = m_SearchDirection
        objformSearch.SearchStr = txtSearch.Text
        objformSearch.intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask = m_intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask
        objformSearch.StartSelection()
        ActivatedFromExtern = False
        objformSearch.Show()
        objformSearch.BringToFront()
    End Sub

    ''' <summary>
    ''' The dialog's values are copied back only on OK. Both directions queue the same continue
    ''' command; any other direction value queues nothing.
    ''' </summary>
    Private Sub Search_Done(ByVal OK As Boolean) Handles objformSearch.Done
        objformSearch.Hide()
        Call BringToFront()
        If OK Then
            txtSearch.Text = objformSearch.SearchStr
            m_SearchDirection = objformSearch.SearchDir
            m_intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask = objformSearch.intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask
            Select Case m_SearchDirection
                Case SearchDirection.SearchForward
                    AddCommand("MenuContinueSearch")
                Case SearchDirection.SearchBackwards
                    AddCommand("MenuContinueSearch")
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Handles the message box from DoShowSearchResult. Yes after a wrap-around prompt restarts the
    ''' search from the first contact (forward) or the last contact (backwards). OK and No just
    ''' redisplay the current contact.
    ''' </summary>
    Private Sub SearchBoxResult(ByVal result As DialogResult)
        Select Case result
            Case DialogResult.Yes
                Select Case m_SearchDirection
                    Case SearchDirection.SearchForward
                        AddCommand("SearchFromFirst")
                    Case SearchDirection.SearchBackwards
                        AddCommand("SearchFromLast")
                End Select
            Case DialogResult.OK
                Call Show_Act_Contact()
            Case DialogResult.No
                Call Show_Act_Contact()
        End Select
        Call BringToFront()
    End Sub

    ''' <summary>
    ''' Replaces every "$" placeholder in M with S in place. If Replace throws, the exception is
    ''' swallowed and M is left unchanged.
    ''' </summary>
    Private Sub ReplaceDollar(ByRef M As String, ByVal S As String)
        Try
            M = M.Replace("$", S)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picks the message and buttons from SResult. Not-found and no-data show an OK box. Reaching
    ''' the bottom or top shows a Yes/No box with No as the default, and a Yes answer re-searches
    ''' from the other end through SearchBoxResult.
    ''' </summary>
    Private Sub DoShowSearchResult()
        Dim M As String = ""
        Dim B As Pronto.StandardDialogs.MsgBox.enDefaultBt
        Dim BT As Pronto.StandardDialogs.MsgBox.enButtons
        Select Case SResult
            Case SearchResult.SearchNotFound
                M = Strings.txt_SearchNotFound
                BT = Pronto.StandardDialogs.MsgBox.enButtons.Ok
                B = Pronto.StandardDialogs.MsgBox.enDefaultBt.Ok
            Case SearchResult.SearchNoData
                M = Strings.txt_NoData
                BT = Pronto.StandardDialogs.MsgBox.enButtons.Ok
                B = Pronto.StandardDialogs.MsgBox.enDefaultBt.Ok
            Case SearchResult.SearchAtBottom
                M = Strings.txt_SearchNotFoundUntilEnd
                BT = Pronto.StandardDialogs.MsgBox.enButtons.JaNein
                B = Pronto.StandardDialogs.MsgBox.enDefaultBt.Nein
            Case SearchResult.SearchAtTop
                M = Strings.txt_SearchNotFoundUntilTop
                BT = Pronto.StandardDialogs.MsgBox.enButtons.JaNein
                B = Pronto.StandardDialogs.MsgBox.enDefaultBt.Nein
        End Select
        ' A trailing space is appended to the search text. For a search for "abc", a "$" in the
        ' message becomes "abc ".
        ReplaceDollar(M, txtSearch.Text & " ")
        ActivatedFromExtern = False
        ' The message box is not modal here; the answer arrives later through the SearchBoxResult
        ' callback.
        Pronto.StandardDialogs.MsgBox.Show(M, BT, B, AddressOf SearchBoxResult)
    End Sub
    ''' <summary>
    ''' The four search methods share one pattern. The outcome is stored in SResult, a hit is shown
    ''' at once, and any other outcome is queued as "ShowSearchResult" so the message box opens from
    ''' the command timer.
    ''' </summary>
    Private Sub DoSearchFromFirst()
        SResult = ContactPresenter.SearchFromFirstContact(txtSearch.Text, IsSearchingInDisplayDetailMaskActive)
        Select Case SResult
            Case SearchResult.SearchOK
                Call Show_Act_Contact()
            Case Else
                AddCommand("ShowSearchResult")
        End Select
    End Sub

    Private Sub DoSearchFromLast()
        SResult = ContactPresenter.SearchFromLastContact(txtSearch.Text, IsSearchingInDisplayDetailMaskActive)
        Select Case SResult
            Case SearchResult.SearchOK
                Call Show_Act_Contact()
            Case Else
                AddCommand("ShowSearchResult")
        End Select
    End Sub
    Private Sub DoSearchNext()
        SResult = ContactPresenter.SearchNextContact(txtSearch.Text, IsSearchingInDisplayDetailMaskActive)
        Select Case SResult
            Case SearchResult.SearchOK
                Call Show_Act_Contact()
            Case Else
                AddCommand("ShowSearchResult")
        End Select
    End Sub

    Private Sub DoSearchPrev()
        SResult = ContactPresenter.SearchPrevContact(txtSearch.Text, IsSearchingInDisplayDetailMaskActive)
        Select Case SResult
            Case SearchResult.SearchOK
                Call Show_Act_Contact()
            Case Else
                AddCommand("ShowSearchResult")
        End Select
    End Sub

    ''' <summary>
    ''' Returns True only when the user enabled detail-mask searching and the active master and
    ''' detail mask positions differ. Any exception gives False.
    ''' </summary>
    Private Function IsSearchingInDisplayDetailMaskActive() As Boolean
        Try
            If Me.m_intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask <> 0 AndAlso clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition <> clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same sound and thread priority as the busy beep in DoFavoriteSettingsLoad.
    ''' </summary>
    Private Sub Searching_BusyBeepStop()
        Pronto.Audio.BusyBeep_Stop(False)
    End Sub

    Private Sub Searching_BusyBeepStart()
        Pronto.Audio.BusyBeep_Start(ThreadPriority.Highest, "Progress.wav", False)
    End Sub

    ''' <summary>
    ''' Hands the numbers and dial type to the reused selection form. Start is called before Show so
    ''' the form is filled before it appears.
    ''' </summary>
    Private Sub DoSelectPhoneNumberDialog(ByVal PhoneNumbers As clsPhoneNumbers, ByVal DialType As Pronto.Applications.Connection.AppConnectionDial.enDialTyp)
        If objformSelectPhoneNumber Is Nothing Then
            objformSelectPhoneNumber = New frmSelectPhoneNumber
        End If
        ActivatedFromExtern = False
        objformSelectPhoneNumber.DialType = DialType
        objformSelectPhoneNumber.PhoneNumbers = PhoneNumbers
        objformSelectPhoneNumber.Start()
        objformSelectPhoneNumber.Show()
        objformSelectPhoneNumber.BringToFront()
    End Sub

    Private Sub SelectPhoneNumber_Done() Handles objformSelectPhoneNumber.Done
        objformSelectPhoneNumber.Hide()
        Call BringToFront()
    End Sub

    ''' <summary>
    ''' Dials only when a number was selected. The result code R is not examined.
    ''' </summary>
    Private Sub SelectPhoneNumber_Selected(ByVal PhoneNumber As clsPhoneNumber, ByVal DialType As Pronto.Applications.Connection.AppConnectionDial.enDialTyp) Handles objformSelectPhoneNumber.Selected
        Dim R As Integer
        If PhoneNumber IsNot Nothing Then
            Pronto.Applications.Connection.AppConnectionDial.Dial(PhoneNumber.Number, "", DialType, R)
        End If
    End Sub

    ''' <summary>
    ''' "B90" is mapped to "B9" before matching. D1 and D3 queue previous and next moves without
    ''' speech and mark the key consumed; all other keys are left unconsumed for FormReader.
    ''' </summary>
    Private Sub FormReader_ON_DeviceKey(ByVal c As Pronto.FormReader.clsControl, ByVal ie As Pronto.Keyboard.clsDeviceKeys, ByRef Consumed As Boolean) Handles FormReader.ON_DeviceKey
        Dim DeviceKey As String = ie.DeviceKeyString.Replace("B90", "B9")
        Select Case DeviceKey
            Case "D1"
                AddCommand("PrevNoSpeech")
                Consumed = True
            Case "D3"
                AddCommand("NextNoSpeech")
                Consumed = True
        End Select
    End Sub

    ''' <summary>
    ''' Controls are matched by their "Left:Top" position string, so any control at txtDisplay's
    ''' coordinates also gets empty braille and speech descriptions.
    ''' </summary>
    Private Sub FormReader_ON_NeedDescription(ByVal C As Pronto.FormReader.clsControl) Handles FormReader.ON_NeedDescription
        Dim ControlPosition As String = C.C.Left.ToString & ":" & C.C.Top.ToString
        Select Case ControlPosition
            Case Me.txtDisplay.Left.ToString & ":" & Me.txtDisplay.Top.ToString
                C.BRLDescription = ""
                C.SPCDescription = ""
        End Select
    End Sub

    ''' <summary>
    ''' Builds the text FormReader speaks. Messages on the focused element get the application name
    ''' as a prefix. The "AppContactsSpeechOut" label keeps the content and clears the label. For
    ''' any other label the content is rebuilt from SpeakList.
    ''' </summary>
    Private Sub FormReader_ON_SpeechOut(ByVal C As Pronto.FormReader.clsControl, ByRef content As String, ByRef label As String, ByRef ContentSpeechControl As Pronto.ParserControl) Handles FormReader.ON_SpeechOut
        If FormReader.IsFocusedElementMessage Then
            content = Strings.txt_ApplicationContacts & " " & content
        Else
            Dim SpeakAutomaticSpeechTxtDisplay As Boolean = False
            Select Case label
                Case "AppContactsSpeechOut"
                    label = ""
                Case Else
                    content = ""
                    label = ""
                    ' Each entry is followed by a space, and "ShownData" is replaced by
                    ' txtSpeech's text only once. For example, {"x","ShownData","ShownData"} gives
                    ' "x " & txtSpeech & "  ", because the second ShownData adds only its space.
                    For Each SentenceItem As String In SpeakList
                        Select Case SentenceItem
                            Case "ShownData"
                                If SpeakAutomaticSpeechTxtDisplay = False Then
                                    content &= txtSpeech.Text
                                    SpeakAutomaticSpeechTxtDisplay = True
                                End If
                            Case Else
                                content &= SentenceItem
                        End Select
                        content &= " "
                    Next
                    ' The localise request is queued at most once for each time the flag is set,
                    ' because the flag is cleared here.
                    If SpeakAutomaticSpeechTxtDisplay AndAlso Me.m_boSpeakLocalizeAutomaticSpeechTxtDisplay Then
                        m_boSpeakLocalizeAutomaticSpeechTxtDisplay = False
                        AddCommand("SpeakLocalizeAutomaticSpeechTxtDisplay")
                    End If
                    ' The list is cleared after it is assembled, so each queued sentence is spoken
                    ' only once.
                    Me.SpeakList.Clear()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' For txtDisplay the A output is emptied and S is left unchanged.
    ''' </summary>
    Private Sub FormReader_ON_BrailleOut(ByVal C As Pronto.FormReader.clsControl, ByRef S As String, ByRef A As String) Handles FormReader.ON_BrailleOut
        If C.C Is Me.txtDisplay Then
            A = ""
        End If
    End Sub

    ''' <summary>
    ''' Only a menu closed manually triggers a redisplay of the current contact.
    ''' </summary>
    Private Sub FormReader_ON_MenuClosedEventHandler(ByVal manually As Boolean) Handles FormReader.ON_MenuClosed
        If manually Then
            Call Show_Act_Contact()
        End If
    End Sub 'FormReader_ON_MenuClosedEventHandler


    ''' <summary>
    ''' The form and then txtDisplay receive focus, and "ShownData" is queued so the speech handler
    ''' reads txtSpeech's text.
    ''' </summary>
    Private Sub GenerateFocus()
        Me.Focus()
        txtDisplay.Focus()
        Call Speak("ShownData")
    End Sub

    Private Sub Show_Act_Contact()
        Call ContactPresenter.PresentCurrentData()
        Call GenerateFocus()
    End Sub

    ''' <summary>
    ''' Resets the position to the top before rebuilding the lines. UpdateList_ShowAct rebuilds the
    ''' lines without changing the position.
    ''' </summary>
    Private Sub UpdateList_Sort()
        ContactPresenter.CurrentDisplayPosition = 0
        ContactPresenter.PrepareLines()
    End Sub
    Private Sub UpdateList_ShowAct()
        ContactPresenter.PrepareLines()
        GenerateFocus()
    End Sub

    Private Sub UpdateList_ShowActAfterUpdateOrInsert()
        ContactPresenter.PrepareLinesAfterUpdateOrInsert()
        GenerateFocus()
    End Sub

    ''' <summary>
    ''' If FormReader is Nothing, the text is dropped rather than queued.
    ''' </summary>
    Private Sub Speak(ByVal txt As String)
        If FormReader Is Nothing = False Then
            SpeakList.Add(txt)
            FormReader.GotInfo()
        End If
    End Sub

    ''' <summary>
    ''' Only mail contact requests are accepted. It enters e-mail mode, stores the parameter ("CC",
    ''' "BCC" or other) and shows the form. intProcessState reports 1 when handled, 0 when the type
    ''' is not handled and 3 when an exception occurs. strShow is not used.
    ''' </summary>
    Private Sub On_ContactData(ByVal strContactDataPara As String, ByVal strShow As String, ByVal ConnectionDataTyp As Integer, ByRef intProcessState As Integer)
        Try
            Select Case ConnectionDataTyp
                Case Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp.contactdatatypMail
                    EMailContactDataModus = True
                    m_EMailContactDataTyp = strContactDataPara
                    Me.ShowMe()
                    intProcessState = 1 'Sind da!
                Case Else
                    intProcessState = 0 'Nicht zuständig.
            End Select
        Catch ex As Exception
            intProcessState = 3 'Fehlercode
        End Try
    End Sub 'On_ContactData

    ''' <summary>
    ''' Ends e-mail mode by sending an empty address back with the stored recipient type. It does
    ''' nothing unless e-mail mode is active.
    ''' </summary>
    Private Sub DoReturnToEmailWithoutAddress()
        Try
            Dim R As Integer = 0
            Dim strEMailAddress As String = ""
            Dim strShow As String = ""
            Dim enContactData As Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp
            If EMailContactDataModus = False Then
                Exit Sub
            End If
            EMailContactDataModus = False
            ' "CC" and "BCC" map to their own types, and any other value is sent as a To
            ' recipient.
            Select Case m_EMailContactDataTyp
                Case "CC"
                    enContactData = Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp.contactdatatypMailCC
                Case "BCC"
                    enContactData = Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp.contactdatatypMailBCC
                Case Else
                    enContactData = Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp.contactdatatypMailTo
            End Select
            Pronto.Applications.Connection.AppConnectionContactData.ContactData(strEMailAddress, strShow, enContactData, R)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Ends e-mail mode and sends an address from the current contact. The mode is switched back on
    ''' where the user still has to act: after the no-address prompt or after an exception.
    ''' </summary>
    Private Sub DoTransferEmailAddress()
        Dim R As Integer = 0
        Dim strEMailKontaktDaten As String = ""
        Dim enContactData As Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp
        Dim EmailAddresses As clsEmailAddresses
        Try
            If EMailContactDataModus = False Then
                Exit Sub
            End If
            EMailContactDataModus = False

            Select Case m_EMailContactDataTyp
                Case "CC"
                    enContactData = Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp.contactdatatypMailCC
                Case "BCC"
                    enContactData = Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp.contactdatatypMailBCC
                Case Else
                    enContactData = Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp.contactdatatypMailTo
            End Select

            Dim C As Contact = ContactPresenter.GetCurrentContact()
            Try
                If C IsNot Nothing Then
                    ' The display data is "first;last;company", or ";;" when no contact is
                    ' current.
                    strEMailKontaktDaten = C.FirstName & ";" & C.LastName & ";" & C.CompanyName
                Else
                    strEMailKontaktDaten = ";;"
                End If
            Catch ex As Exception
            End Try

            ' When the display is not at position 0 and the current field is a non-blank e-mail
            ' field, that field is sent directly and the address lookup below is skipped.
            If ContactPresenter.CurrentDisplayPosition <> 0 Then
                If ContactPresenter.CurrentFieldIsEmailAddress Then
                    Dim M As String = ContactPresenter.CurrentFieldText
                    If M.Trim.Length > 0 Then
                        Pronto.Applications.Connection.AppConnectionContactData.ContactData(M, strEMailKontaktDaten, enContactData, R)
                        Exit Sub
                    End If
                End If
            End If


            ' With no addresses the user is asked whether to return without one, with one address
            ' it is sent, and with several a selection dialog opens.
            EmailAddresses = ContactPresenter.EmailAddresses(0)
            If EmailAddresses.Count = 0 Then
                EMailContactDataModus = True
                Pronto.StandardDialogs.MsgBox.Show(Me.Strings.MsgBoxAskRemoveToEmailWithoutAddressMsg, Pronto.StandardDialogs.MsgBox.enButtons.JaNein, Pronto.StandardDialogs.MsgBox.enDefaultBt.Nein, AddressOf OnAskRemoveToEmailWithoutAddress_done)
            ElseIf EmailAddresses.Count = 1 Then
                Pronto.Applications.Connection.AppConnectionContactData.ContactData(EmailAddresses.EmailAddress(0).FieldValue, strEMailKontaktDaten, enContactData, R)
            Else
                Me.DoSelectEmailAddressDialog(EmailAddresses, enContactData, strEMailKontaktDaten)
            End If
        Catch ex As Exception
            EMailContactDataModus = True
        End Try
    End Sub

    ''' <summary>
    ''' Yes sends the empty address. No leaves e-mail mode active, because it was set again before
    ''' the prompt.
    ''' </summary>
    Private Sub OnAskRemoveToEmailWithoutAddress_done(ByVal result As DialogResult)
        Select Case result
            Case DialogResult.Yes
                DoReturnToEmailWithoutAddress()
        End Select
    End Sub

    ''' <summary>
    ''' The three e-mail menu items are enabled and disabled together with the mode flag.
    ''' </summary>
    Private Property EMailContactDataModus() As Boolean
        Get
            Return m_EMailContactDataModus
        End Get
        Set(ByVal Active As Boolean)
            m_EMailContactDataModus = Active
            If m_EMailContactDataModus Then
                MenuEmail.Enabled = True
                MenuTransferEmailAddress.Enabled = True
                MenuReturnToEmailWithoutAddress.Enabled = True
            Else
                MenuTransferEmailAddress.Enabled = False
                MenuReturnToEmailWithoutAddress.Enabled = False
                MenuEmail.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Spaces are trimmed from both ends, and the raw value is stored if trimming throws. The
    ''' no-filter menu item is enabled only when the stored filter is not empty.
    ''' </summary>
    Private Property txtFilter_Text() As String
        Get
            Return txtFilter.Text
        End Get
        Set(ByVal L As String)
            Try
                L = L.TrimStart(" "c)
                txtFilter.Text = L.TrimEnd(" "c)
            Catch ex As Exception
                txtFilter.Text = L
            End Try
            If txtFilter.Text.Length = 0 Then
                MenuSelectNoFilter.Enabled = False
            Else
                MenuSelectNoFilter.Enabled = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' strShow is passed through the dialog and comes back unchanged in the Selected event.
    ''' </summary>
    Private Sub DoSelectEmailAddressDialog(ByVal EmailAddresses As clsEmailAddresses, ByVal ContactData As Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp, ByVal strShow As String)
        If Me.objformSelectEmailAddress Is Nothing Then
            Me.objformSelectEmailAddress = New frmSelectEmailAddress
        End If
        Me.ActivatedFromExtern = False
        Me.objformSelectEmailAddress.ContactDataTyp = ContactData
        Me.objformSelectEmailAddress.EmailAddresses = EmailAddresses
        Me.objformSelectEmailAddress.strShow = strShow
        Me.objformSelectEmailAddress.Init()
        Me.objformSelectEmailAddress.Show()
        Me.objformSelectEmailAddress.BringToFront()
    End Sub

    ''' <summary>
    ''' A cancelled selection switches e-mail mode back on so the transfer can be tried again.
    ''' </summary>
    Private Sub SelectEmailAddress_Done(ByVal boOk As Boolean) Handles objformSelectEmailAddress.Done
        If boOk = False Then
            EMailContactDataModus = True
        End If
        Me.objformSelectEmailAddress.Hide()
        Me.BringToFront()
    End Sub

    Private Sub SelectEmailAddress_Selected(ByVal EmailAddress As clsEmailAddress, ByVal ContactDataTyp As Pronto.Applications.Connection.AppConnectionContactData.enContactDataTyp, ByVal strShow As String) Handles objformSelectEmailAddress.Selected
        Dim Result As Integer
        If EmailAddress IsNot Nothing Then
            Pronto.Applications.Connection.AppConnectionContactData.ContactData(EmailAddress.FieldValue, strShow, ContactDataTyp, Result)
        End If
    End Sub


    ''' <summary>
    ''' Bursts of change events are merged: nothing is queued when the command at the head of the
    ''' queue is already "ItemChanged". With sort type "1", a change to the item recorded for
    ''' update/insert clears that ID to 0 and queues the after-update/insert variant instead.
    ''' </summary>
    Private Sub Pim_ItemChanged(ByVal sender As Object, ByVal e As InTheHand.WindowsMobile.PocketOutlook.PimItemEventArgs)
        Dim SortFunctionTyp As String = clsXMLContactUser.Get_ContactUserSelected("SORTFUNCTIONTYP")
        Select Case SortFunctionTyp
            Case "1"
                If CommandList.Count > 0 Then
                    Dim N As String = CStr(CommandList.Item(0))
                    If N.CompareTo("ItemChanged") = 0 Then
                        Exit Sub
                    End If
                End If
                If e.ItemId.Value = ContactPresenter.GetUpdateOrInsertItemID Then
                    ContactPresenter.SetUpdateOrInsertItemID(0)
                    AddCommand("ItemChangedAfterUpdateOrInsert")
                Else
                    AddCommand("ItemChanged")
                End If
            Case Else
                If CommandList.Count > 0 Then
                    Dim N As String = CStr(CommandList.Item(0))
                    If N.CompareTo("ItemChanged") = 0 Then
                        Exit Sub
                    End If
                End If
                AddCommand("ItemChanged")
        End Select

    End Sub

    ''' <summary>
    ''' The head command is removed, and the timer is disabled when the queue becomes empty before
    ''' DoCommand runs. Any command queued during DoCommand re-enables the timer through AddCommand.
    ''' </summary>
    Private Sub CommandTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles CommandTimer.Tick
        Dim Cmd As String = CStr(CommandList.Item(0))
        CommandList.RemoveAt(0)
        If CommandList.Count = 0 Then
            CommandTimer.Enabled = False
        End If
        Call DoCommand(Cmd)
    End Sub

    ''' <summary>
    ''' The timer is started only while IsActive is True; otherwise the command waits in CommandList
    ''' until the timer is enabled.
    ''' </summary>
    Private Sub AddCommand(ByVal Cmd As String)
        CommandList.Add(Cmd)
        If IsActive Then
            CommandTimer.Enabled = True
        End If
    End Sub


#Region " Windows Form Designer generated code "

#End Region


End Class
