Imports Pronto.Applications.Connection

Partial Public Class clsAppContacts
    Inherits System.Windows.Forms.Form

#Region "Show, settings, commands"

    ''' <summary>
    ''' Opened from outside (the Applications menu or the mail program): the activation announces
    ''' the caption.
    ''' </summary>
    Public Sub ShowMe()
        ' ActivatedFromExtern is set before Activate, so the Activated handler adds MyCaption to
        ' SpeakList, redraws the current contact and starts CommandTimer if commands are waiting.
        ActivatedFromExtern = True
        Me.Show()
        Me.BringToFront()
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Called from Restore_done after both settings stores are reset and before
    ''' SetPresenterSettings, so the presenter receives the restored values rather than the old
    ''' ones.
    ''' </summary>
    Private Sub LoadUserSettings()
        txtListType.Text = clsXMLContactUser.Get_ContactUserGeneral("LISTTYP")
        txtEditType.Text = clsXMLContactUser.Get_ContactUserGeneral("EDITTYP")
        txtFilterType.Text = clsXMLContactUser.Get_ContactUserGeneral("FILTERTYP")
        ' The sort text comes from clsContactSettings, while the list, edit and filter texts come
        ' from the general user settings.
        txtSortType.Text = clsContactSettings.ActiveSetting_SortByFieldOrDisplayMask
        ' Both field modes are stored as text: CInt turns the stored text into a number (for
        ' example "2" becomes 2), and CType then casts it to the enum, so the stored value has to
        ' be numeric.
        BrailleFieldMode = CType(CInt(clsXMLContactUser.Get_ContactUserGeneral("BRFIELDMODE")), BRFieldModes)
        SpeechFieldMode = CType(CInt(clsXMLContactUser.Get_ContactUserGeneral("SPFIELDMODE")), SPFieldModes)
    End Sub

    ''' <summary>
    ''' Copies the form's current list, filter, sort and field-mode values into the presenter. Every
    ''' path here that changes those values calls this before UpdateList_Sort, UpdateList_ShowAct or
    ''' Show_Act_Contact, so the list is rebuilt from the new values.
    ''' </summary>
    Private Sub SetPresenterSettings()
        With ContactPresenter
            ' The master fields are taken from the text box, but the detail fields are read
            ' straight from clsContactSettings.
            .DisplayMasterFields = txtListType.Text
            .DisplayDetailFields = clsContactSettings.ActiveSetting_DisplayDetailMaskProfileFields
            .BrailleFieldMode = BrailleFieldMode
            .SpeechFieldMode = SpeechFieldMode
            ' The filter text comes from the txtFilter_Text field, not from a control, so
            ' DoNoFilter and FilterType_Done must set it before this runs.
            .FilterText = txtFilter_Text
            .FilterTypeText = txtFilterType.Text
            .SortTypeText = txtSortType.Text
        End With
    End Sub

    ''' <summary>
    ''' Runs a command queued with AddCommand, once the form is active.
    ''' </summary>
    Private Sub DoCommand(ByVal Cmd As String)
        ' A command name that matches no Case is ignored.
        Select Case Cmd
            ' The queued delete still asks for confirmation, while DeleteContactDirect goes
            ' straight to MakeDelContact with no question.
            Case "DelContact"
                DoDelContact()
            Case "DeleteContactDirect"
                MakeDelContact()
            Case "MenuContinueSearch"
                DoContinueSearch()
            Case "SearchFromFirst"
                DoSearchFromFirst()
            Case "SearchFromLast"
                DoSearchFromLast()
            Case "ShowSearchResult"
                DoShowSearchResult()
            ' These call Navigate directly and skip the GenerateFocus step that DoNavigate adds.
            Case "PrevNoSpeech"
                ContactPresenter.Navigate("prev")
            Case "NextNoSpeech"
                ContactPresenter.Navigate("next")
            Case "SpeakLocalizeAutomaticSpeechTxtDisplay"
                ' An empty stored text speaks nothing.
                If m_strLocalizeAutomaticSpeechTxtDisplay <> "" Then
                    FormReader.SpeechOut(m_strLocalizeAutomaticSpeechTxtDisplay, False, Nothing, False)
                End If
            ' Both item-change commands rebuild the list, but through different update routines.
            Case "ItemChangedAfterUpdateOrInsert"
                UpdateList_ShowActAfterUpdateOrInsert()
            Case "ItemChanged"
                UpdateList_ShowAct()
        End Select
    End Sub

    Private Sub DoContinueSearch()
        ' Repeats the last search in its stored direction: only SearchBackwards searches
        ' backwards, and any other value searches forwards.
        If m_SearchDirection = SearchDirection.SearchBackwards Then
            DoSearchPrev()
        Else
            DoSearchNext()
        End If
    End Sub

    ''' <summary>
    ''' Moves through the contacts or the fields of the braille line, then speaks what is shown.
    ''' </summary>
    Private Sub DoNavigate(ByVal Where As String)
        ' Navigate moves the position first, so GenerateFocus works on the new contact or field.
        ContactPresenter.Navigate(Where)
        GenerateFocus()
    End Sub

    ''' <summary>
    ''' The presenter raises this to hand over the braille line text, which is shown in txtDisplay.
    ''' </summary>
    Private Sub ContactPresenter_PresentBrailleInfo(ByVal S As String, ByVal OK As Boolean) Handles ContactPresenter.PresentBrailleInfo
        txtDisplay.Text = S
    End Sub

    ''' <summary>
    ''' The speech text goes to its own box, apart from the braille text.
    ''' </summary>
    Private Sub ContactPresenter_PresentSpeechInfo(ByVal S As String, ByVal OK As Boolean) Handles ContactPresenter.PresentSpeechInfo
        txtSpeech.Text = S
    End Sub

    ''' <summary>
    ''' The braille field box names the field that speech is on.
    ''' </summary>
    Private Sub ContactPresenter_NewSpeechField(ByRef NewVal As Integer) Handles ContactPresenter.NewSpeechField
        ' NewVal is only read here, to look up the long localized field name.
        edtBrlField.Text = Get_LocalisedFieldNameLong(NewVal)
    End Sub

#End Region

#Region "Restore, CSV file"

    Private Sub DoRestore()
        ' Cleared so that returning from the message box does not announce the caption again.
        ActivatedFromExtern = False
        ' The second button is preselected, and the answer arrives in Restore_done.
        Pronto.StandardDialogs.MsgBox.Show(Strings.MsgBoxRestoreDefaultSettings, Pronto.StandardDialogs.MsgBox.enButtons.YesNo, Pronto.StandardDialogs.MsgBox.enDefaultBt.Bt2, AddressOf Restore_done)
    End Sub

    Private Sub Restore_done(ByVal result As DialogResult)
        ' On Yes, the defaults are restored in both stores, reloaded into the controls, passed to
        ' the presenter and re-sorted, in that order. Any other answer only brings the form back
        ' to the front.
        If result = DialogResult.Yes Then
            clsXMLContactUser.RestoreDefaults()
            clsContactSettings.RestoreDefaults()
            LoadUserSettings()
            SetPresenterSettings()
            UpdateList_Sort()
            Show_Act_Contact()
        End If
        Me.BringToFront()
    End Sub

    Private Sub DoWriteContactDataInCSVFile()
        ActivatedFromExtern = False
        ' The three remembered choices from the last confirmed export are passed in, so the dialog
        ' opens with them.
        objfrmWriteContactDataInCSVFile.Start_frmWriteContactDataInCSVFile(m_WriteContactDataInCSVFile_ContactSelectionTyp, m_WriteContactDataInCSVFile_ContactDataFieldsTyp, m_WriteContactDataInCSVFile_FileNameAndPath)
        objfrmWriteContactDataInCSVFile.Show()
        objfrmWriteContactDataInCSVFile.BringToFront()
    End Sub

    ''' <summary>
    ''' The choice is remembered for the next time; the message tells the file and the count.
    ''' </summary>
    Private Sub WriteContactDataInCSVFile_Done(ByVal result As DialogResult, ByVal strContactSelectionTyp As String, ByVal strContactDataFieldsTyp As String, ByVal strFileNameAndPath As String) Handles objfrmWriteContactDataInCSVFile.Done
        objfrmWriteContactDataInCSVFile.Hide()
        Me.BringToFront()
        ' On Cancel, the remembered choices stay as they were and nothing is written.
        If result <> DialogResult.OK Then Exit Sub
        m_WriteContactDataInCSVFile_ContactSelectionTyp = strContactSelectionTyp
        m_WriteContactDataInCSVFile_ContactDataFieldsTyp = strContactDataFieldsTyp
        m_WriteContactDataInCSVFile_FileNameAndPath = strFileNameAndPath
        Pronto.Audio.BusyBeep_Start(Threading.ThreadPriority.Highest, "Progress.wav", False)
        Try
            ' Starts at 0. The count shown in the message is whatever it holds after the helper
            ' call.
            Dim intWritten As Integer = 0
            ContactPresenter.WriteContactDataInCSVFileHelper(strContactSelectionTyp, strContactDataFieldsTyp, strFileNameAndPath, intWritten)
            Dim M As String = Strings.MsgBoxCSVFile_Written
            Dim C As String = Strings.MsgBoxCSVFile_CountContacts
            ' Puts the file path into the written text and the count into the count text, for
            ' example 12 contacts gives "12"; the two are then joined with a space.
            ReplaceDollar(M, strFileNameAndPath)
            ReplaceDollar(C, intWritten.ToString)
            ' Cleared so that closing the result message does not announce the caption.
            ActivatedFromExtern = False
            Pronto.StandardDialogs.MsgBox.Show(M & " " & C, Pronto.StandardDialogs.MsgBox.enButtons.OK, Pronto.StandardDialogs.MsgBox.enDefaultBt.Ok, AddressOf MsgBoxOK_done)
        Catch ex As Exception
        End Try
        ' Runs after the Try, so the busy beep stops even when the export or the message throws
        ' and no message is shown.
        Pronto.Audio.BusyBeep_Stop(False)
    End Sub

    ''' <summary>
    ''' Shared callback for plain OK messages, including the error message from the menu-click
    ''' handler; it only returns the form to the front.
    ''' </summary>
    Private Sub MsgBoxOK_done(ByVal result As DialogResult)
        Me.BringToFront()
    End Sub

#End Region

#Region "Menus"

    Private Sub MenuNewContact_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNewContact.Click
        DoNew()
    End Sub
    Private Sub MenuEditRecord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuEditRecord.Click
        DoEdit()
    End Sub
    Private Sub MenuRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuRefresh.Click
        ' The device store is reset before the redraw, so the current contact is read from the
        ' reset store.
        ContactPresenter.ResetPIM()
        Show_Act_Contact()
    End Sub
    Private Sub MenuDeleteRecord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDeleteRecord.Click
        ' Unlike a delete raised by the edit form, which is queued as a command, the menu asks
        ' straight away.
        DoDelContact()
    End Sub
    Private Sub MenuSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSearch.Click
        DoSearchDialog()
    End Sub
    Private Sub MenuContinueSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuContinueSearch.Click
        ' Called directly rather than queued, so it runs even while the MenuContinueSearch command
        ' is unused.
        DoContinueSearch()
    End Sub
    Private Sub MenuNBFirstRec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBFirstRec.Click
        ' The record moves are first, prev10, prev, next, next10 and last; the field moves below
        ' use their own words for the same presenter call.
        DoNavigate("first")
    End Sub
    Private Sub MenuNBPrev10Rec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBPrev10Rec.Click
        DoNavigate("prev10")
    End Sub
    Private Sub MenuNBPrevRec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBPrevRec.Click
        DoNavigate("prev")
    End Sub
    Private Sub MenuNBNextRec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBNextRec.Click
        DoNavigate("next")
    End Sub
    Private Sub MenuNBNext10Rec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBNext10Rec.Click
        DoNavigate("next10")
    End Sub
    Private Sub MenuNBLastRec_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBLastRec.Click
        DoNavigate("last")
    End Sub
    Private Sub MenuNBFirstField_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBFirstField.Click
        ' These move between the fields of the braille line, not between contacts.
        DoNavigate("firstfield")
    End Sub
    Private Sub MenuNB5FieldsLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNB5FieldsLeft.Click
        DoNavigate("5fieldsleft")
    End Sub
    Private Sub MenuNBOneFieldLeft_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBOneFieldLeft.Click
        DoNavigate("fieldleft")
    End Sub
    Private Sub MenuNBOneFieldRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBOneFieldRight.Click
        DoNavigate("fieldright")
    End Sub
    Private Sub MenuNB5FieldsRight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNB5FieldsRight.Click
        DoNavigate("5fieldsright")
    End Sub
    Private Sub MenuNBLastField_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuNBLastField.Click
        DoNavigate("lastfield")
    End Sub
    Private Sub MenuGotoContactOnSortPosition_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGotoContactOnSortPosition.Click
        DoGotoContactOnSortPosition()
    End Sub
    Private Sub MenuSearchSortStringStartsWith_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSearchSortStringStartsWith.Click
        DoSearchStartsWith()
    End Sub
    Private Sub MenuSelectMaskProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSelectMaskProfile.Click
        DoSelectMaskProfile()
    End Sub
    Private Sub MenuDisplayMasterMaskNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDisplayMasterMaskNext.Click
        ' Next and previous step the master mask by one position and are rejected with an error
        ' beep at either end.
        DoDisplayMasterMaskNext()
    End Sub
    Private Sub MenuDisplayMasterMaskPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDisplayMasterMaskPrevious.Click
        DoDisplayMasterMaskPrevious()
    End Sub
    Private Sub MenuFavoriteSettings_Load_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFavoriteSettings_Load.Click
        DoFavoriteSettingsLoad()
    End Sub
    Private Sub MenuSelectSortOrder_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSelectSortOrder.Click
        DoMaskSort()
    End Sub
    Private Sub MenuSelectFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSelectFilter.Click
        DoSelectFilter()
    End Sub
    Private Sub MenuSelectNoFilter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSelectNoFilter.Click
        DoNoFilter()
    End Sub
    Private Sub MenuFieldNames_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuFieldNames.Click
        DoFieldNamesManagement()
    End Sub
    Private Sub MenuRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuRestore.Click
        DoRestore()
    End Sub
    Private Sub MenuDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDetails.Click
        ' Details always opens the editor with the display detail mask profile, not the edit
        ' profile.
        DoEditDisp()
    End Sub
    Private Sub MenuSpeakDisplayDetailMaskFields_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSpeakDisplayDetailMaskFields.Click
        ' Speaks the detail fields text directly, with no dialog.
        Speak(ContactPresenter.DetailFieldsSpeechText())
    End Sub
    Private Sub MenuDialNumber_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuDialNumber.Click
        ' These three items open the same number dialog with the current contact's phone numbers
        ' and differ only in the dial type.
        DoSelectPhoneNumberDialog(ContactPresenter.PhoneNumbers(), AppConnectionDial.enDialTyp.PhoneCall)
    End Sub
    Private Sub MenuGenerateTones_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuGenerateTones.Click
        DoSelectPhoneNumberDialog(ContactPresenter.PhoneNumbers(), AppConnectionDial.enDialTyp.DialTones)
    End Sub
    Private Sub MenuSendSMS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuSendSMS.Click
        DoSelectPhoneNumberDialog(ContactPresenter.PhoneNumbers(), AppConnectionDial.enDialTyp.SMS)
    End Sub
    Private Sub MenuTransferEmailAddress_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuTransferEmailAddress.Click
        ' Used when the form is open in e-mail address mode.
        DoTransferEmailAddress()
    End Sub
    Private Sub MenuReturnToEmailWithoutAddress_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuReturnToEmailWithoutAddress.Click
        DoReturnToEmailWithoutAddress()
    End Sub
    Private Sub MenuWriteContactDataInFile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuWriteContactDataInFile.Click
        ' Opens the export dialog, whose result is handled in WriteContactDataInCSVFile_Done.
        DoWriteContactDataInCSVFile()
    End Sub

#End Region

End Class
