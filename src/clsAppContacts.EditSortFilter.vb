' Runs the contact form's settings setup, its contact-store event wiring, its activation and
' closing, and the user commands for delete, new, edit, sort, filter, search, go-to-position,
' field names and mask profiles. Most commands follow one pattern: a Do method fills and shows a
' child form, and that form's Done handler hides it, stores the result in clsContactSettings or
' clsXMLContactUser, calls SetPresenterSettings, then refreshes through UpdateList_Sort,
' UpdateList_ShowAct or Show_Act_Contact. Several commands clear ActivatedFromExtern before
' opening a child, so the form's next activation does not queue its caption for speech. Long
' operations are bracketed by Audio.BusyBeep_Start and BusyBeep_Stop.
Option Strict Off
Option Explicit On

Imports System
Imports InTheHand
Imports InTheHand.WindowsMobile.PocketOutlook
Imports InTheHand.WindowsMobile.PocketOutlook.Controls
Imports Pronto
Imports Pronto.events

Partial Public Class clsAppContacts
    Inherits Form


#Region "Globals for Contacts"


#End Region


#Region "Initialization for Contacts"

    ''' <summary>
    ''' Loads mask profiles, then language data (Init before Localize_ContactLang), then field
    ''' definitions, and reads the user's selected settings last; FormReader goes to the helpers
    ''' that take it.
    ''' </summary>
    Private Sub InitSettings()

        clsContactSettings.Init_ContactMaskProfiles(FormReader)

        clsXMLContactLang.Init()
        clsXMLContactLang.Localize_ContactLang(FormReader)

        clsXMLContactDef.Init(FormReader)

        clsXMLContactUser.Init()
        clsXMLContactUser.Read_ContactUserSelected()

    End Sub

#End Region
#Region "Load Initialization"

    ''' <summary>
    ''' Routes the changed, added and deleted events of the contacts collection to the one handler
    ''' Pim_ItemChanged, so every kind of store change takes the same path.
    ''' </summary>
    Private Sub ConnectToPIM_Events()
        AddHandler clsContactGlobal.OL_App.Contacts.Items.ItemChanged, AddressOf Pim_ItemChanged
        AddHandler clsContactGlobal.OL_App.Contacts.Items.ItemAdded, AddressOf Pim_ItemChanged
        AddHandler clsContactGlobal.OL_App.Contacts.Items.ItemDeleted, AddressOf Pim_ItemChanged
    End Sub

    ''' <summary>
    ''' RemoveHandler has no effect for a delegate that is not attached, so removing before adding
    ''' leaves exactly one subscription per event, whether or not ConnectToPIM_Events already ran.
    ''' </summary>
    Private Sub ContactPresenter_ResetConnectToPIM_Events() Handles ContactPresenter.ResetConnectToPIM_Events
        ''do this to avoid possibly double connect after reset pim
        RemoveHandler clsContactGlobal.OL_App.Contacts.Items.ItemChanged, AddressOf Pim_ItemChanged
        RemoveHandler clsContactGlobal.OL_App.Contacts.Items.ItemAdded, AddressOf Pim_ItemChanged
        RemoveHandler clsContactGlobal.OL_App.Contacts.Items.ItemDeleted, AddressOf Pim_ItemChanged

        AddHandler clsContactGlobal.OL_App.Contacts.Items.ItemChanged, AddressOf Pim_ItemChanged
        AddHandler clsContactGlobal.OL_App.Contacts.Items.ItemAdded, AddressOf Pim_ItemChanged
        AddHandler clsContactGlobal.OL_App.Contacts.Items.ItemDeleted, AddressOf Pim_ItemChanged
    End Sub

#End Region
#Region "AppContacts Events Activated, Closing"

    ''' <summary>
    ''' A Static local in an instance method keeps its value between calls for this form instance,
    ''' so Navigate("first") runs only on the first activation.
    ''' </summary>
    Private Sub AppContacts_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        ''static boolean
        Static boolFirstTime As Boolean = True
        ''static boolean
        ''each app needs its own verion
        If boolFirstTime = True Then
            boolFirstTime = False
            ContactPresenter.Navigate("first")
        End If

        ' When ActivatedFromExtern is False, this activation is a return from a dialog or child
        ' form opened by one of the Do methods: the caption is not queued for speech and the flag
        ' is reset for the next activation.
        If ActivatedFromExtern = True Then
            SpeakList.Add(MyCaption)
        Else
            ActivatedFromExtern = True
        End If
        Show_Act_Contact()

        IsActive = True

        ' Commands queued while the form was inactive, such as those from
        ' EditContact_DeleteContact, wait here; the timer is enabled only when some are pending,
        ' and OnMyDeactivate disables it again.
        If CommandList.Count > 0 Then
            ''call after activated
            CommandTimer.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Counterpart of Activated: clears IsActive and stops CommandTimer, so queued commands stay
    ''' pending until the form is active again. It also sets the flag
    ''' m_boSpeakLocalizeAutomaticSpeechTxtDisplay.
    ''' </summary>
    Private Sub OnMyDeactivate(ByVal sender As Object, ByVal e As System.EventArgs)

        IsActive = False

        m_boSpeakLocalizeAutomaticSpeechTxtDisplay = True
        CommandTimer.Enabled = False

    End Sub


    ''' <summary>
    ''' Closes every child form through the SetAppClosing overloads, chosen by each field's declared
    ''' type; the Nothing checks in the overloads skip children that were never created.
    ''' </summary>
    Private Sub AppContacts_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        SetAppClosing(objformListType)
        SetAppClosing(objformEditType)
        SetAppClosing(objformSortType)
        SetAppClosing(objformFilterType)
        SetAppClosing(objformEditContact)

    End Sub

    Private Sub SetAppClosing(ByVal ChildForm As frmSelectType)
        If ChildForm Is Nothing Then
            Exit Sub
        End If
        ChildForm.Close()
    End Sub

    ''' <summary>
    ''' AppClosing is set before Close, so the flag is already True while the edit form's own
    ''' closing code runs.
    ''' </summary>
    Private Sub SetAppClosing(ByVal ChildForm As frmEditContact)
        If ChildForm Is Nothing Then
            Exit Sub
        End If
        ChildForm.AppClosing = True
        ChildForm.Close()
    End Sub

    Private Sub SetAppClosing(ByVal ChildForm As frmSelectFilter)
        If ChildForm Is Nothing Then
            Exit Sub
        End If
        ChildForm.Close()
    End Sub

#End Region

#Region "DeleteContact"

    ''' <summary>
    ''' Callback from the confirmation box opened in DoDelContact; only Yes deletes. The main form
    ''' is brought to the front on every result.
    ''' </summary>
    Private Sub frmAskDelete_done(ByVal result As System.Windows.Forms.DialogResult)

        Select Case result
            Case Windows.Forms.DialogResult.Yes
                MakeDelContact()
            Case Windows.Forms.DialogResult.No
        End Select
        Me.BringToFront()

    End Sub

    ''' <summary>
    ''' SORTFUNCTIONTYP "1" selects the presenter's MySort delete; any other value, including an
    ''' empty one, uses the standard delete. BusyBeep_Stop sits outside both Try blocks, so the beep
    ''' stops even if the delete or the redisplay throws.
    ''' </summary>
    Private Sub MakeDelContact()
        Dim strMySort As String
        Audio.BusyBeep_Start(Threading.ThreadPriority.Highest, "Progress.wav", False)
        Try
            strMySort = clsXMLContactUser.Get_ContactUserSelected("SORTFUNCTIONTYP")
            Select Case strMySort
                Case "1"
                    ContactPresenter.DeleteContactMySort()
                Case Else
                    ContactPresenter.DeleteContact()
            End Select

            ' Wrapped on its own so a failure while redisplaying after the delete is ignored
            ' separately from a failure of the delete.
            Try
                Show_Act_Contact()
            Catch ex As Exception
            End Try
        Catch ex As Exception

        End Try
        Audio.BusyBeep_Stop(False)

    End Sub

    ''' <summary>
    ''' Opens the confirmation without waiting; frmAskDelete_done receives the answer. Button1 is
    ''' the default button.
    ''' </summary>
    Private Sub DoDelContact()

        ActivatedFromExtern = False
        Pronto.StandardDialogs.MsgBox.Show(Strings.MsgBoxAskDeleteMsg, Pronto.StandardDialogs.MsgBox.enButtons.YesNo, Pronto.StandardDialogs.MsgBox.enDefaultBt.Button1, AddressOf frmAskDelete_done)


    End Sub

#End Region

#Region "New, Edit"


    ''' <summary>
    ''' The edit form is created once and reused. If the presenter has no current contact, one is
    ''' added; if there is still none, nothing is shown. Mode, TheDisplay and
    ''' StartingFieldCodeNumber are all assigned before Init_frmEditContact, and Show comes last, so
    ''' editing opens at the presenter's current field.
    ''' </summary>
    Private Sub DoEdit()

        If objformEditContact Is Nothing Then
            objformEditContact = New frmEditContact
        End If
        If ContactPresenter.IsNothing Then
            ContactPresenter.AddNewContact()
        End If
        If ContactPresenter.IsNothing = False Then
            objformEditContact.Mode = "EDT"
            objformEditContact.TheDisplay = clsContactSettings.ActiveSetting_EditMaskProfileFields

            objformEditContact.StartingFieldCodeNumber = ContactPresenter.CurrentFieldCodeNumber()
            objformEditContact.Init_frmEditContact()
            ActivatedFromExtern = False

            objformEditContact.Show()

        End If

    End Sub
    ''' <summary>
    ''' Same steps as DoEdit, except that the edit form gets the display detail mask profile fields
    ''' in place of the edit mask fields.
    ''' </summary>
    Private Sub DoEditDisp()
        ''always edit display detail mask profile

        If objformEditContact Is Nothing Then
            objformEditContact = New frmEditContact
        End If
        If ContactPresenter.IsNothing Then
            ContactPresenter.AddNewContact()
        End If
        If ContactPresenter.IsNothing = False Then
            objformEditContact.Mode = "EDT"
            objformEditContact.TheDisplay = clsContactSettings.ActiveSetting_DisplayDetailMaskProfileFields

            objformEditContact.StartingFieldCodeNumber = ContactPresenter.CurrentFieldCodeNumber()
            objformEditContact.Init_frmEditContact()
            ActivatedFromExtern = False

            objformEditContact.Show()

        End If

    End Sub
    ''' <summary>
    ''' Unlike DoEdit, always adds a new contact first and opens the form in mode "NEW" with the
    ''' edit mask profile fields; StartingFieldCodeNumber is not assigned here.
    ''' </summary>
    Private Sub DoNew()

        If objformEditContact Is Nothing Then
            objformEditContact = New frmEditContact
        End If

        ContactPresenter.AddNewContact()

        objformEditContact.Mode = "NEW"
        objformEditContact.TheDisplay = clsContactSettings.ActiveSetting_EditMaskProfileFields
        objformEditContact.Init_frmEditContact()
        objformEditContact.Show()

    End Sub

    ''' <summary>
    ''' Raised by the edit form before it finishes a new contact; moves the sort index to the last
    ''' contact.
    ''' </summary>
    Private Sub EditContact_PreDoneNew() Handles objformEditContact.PreDoneNew
        ContactPresenter.SortIndexToLastContact()
    End Sub
    Private Sub EditContact_Done() Handles objformEditContact.Done
        Me.BringToFront()
        Show_Act_Contact()
    End Sub
    ''' <summary>
    ''' The next handlers let the edit form read and write the contact only through the presenter.
    ''' GetContactField fills FieldVal through ByRef, so the value flows back into the edit form.
    ''' </summary>
    Private Sub EditContact_SetCurrentContact() Handles objformEditContact.SetCurrentContact
        ContactPresenter.SetCurrentContact()
    End Sub
    Private Sub EditContact_PutContactField(ByVal FieldCode As String, ByVal FieldVal As String) Handles objformEditContact.PutContactField
        ContactPresenter.PutContactField(FieldCode, FieldVal)
    End Sub
    Private Sub EditContact_GetContactField(ByVal FieldCode As String, ByRef FieldVal As String) Handles objformEditContact.GetContactField
        ContactPresenter.GetContactField(FieldCode, FieldVal)
    End Sub
    Private Sub EditContact_AddNewContact() Handles objformEditContact.AddNewContact
        ContactPresenter.AddNewContact()
    End Sub
    ''' <summary>
    ''' The delete is queued by name with AddCommand and not run here; it executes from the command
    ''' queue once this form is active and CommandTimer is enabled in AppContacts_Activated.
    ''' </summary>
    Private Sub EditContact_DeleteContact() Handles objformEditContact.DeleteContact
        ActivatedFromExtern = False
        AddCommand("DelContact")
    End Sub

    ''' <summary>
    ''' Queued the same way as DelContact, under the name "DeleteContactDirect".
    ''' </summary>
    Private Sub EditContact_DeleteContactDirect() Handles objformEditContact.DeleteContactDirect
        ''Delete Contact without doing anything else
        ActivatedFromExtern = False
        AddCommand("DeleteContactDirect")
    End Sub
    ''' <summary>
    ''' Uses the same SORTFUNCTIONTYP choice as MakeDelContact: "1" selects the MySort update,
    ''' anything else the standard one. The three delete flags pass through unchanged.
    ''' </summary>
    Private Sub EditContact_UpdateContact(ByVal boDeleteWebPageEntry As Boolean, ByVal boDeleteAnniversaryEntry As Boolean, ByVal boDeleteBirthdayEntry As Boolean) Handles objformEditContact.UpdateContact
        Dim strMySort As String = clsXMLContactUser.Get_ContactUserSelected("SORTFUNCTIONTYP")
        Select Case strMySort
            Case "1"
                ContactPresenter.UpdateContactMySort(boDeleteWebPageEntry, boDeleteAnniversaryEntry, boDeleteBirthdayEntry)
            Case Else
                ContactPresenter.UpdateContact(boDeleteWebPageEntry, boDeleteAnniversaryEntry, boDeleteBirthdayEntry)
        End Select
    End Sub

#End Region

#Region "Sort"

    ''' <summary>
    ''' Opens the sort form with the current sort field and the sort-by-display-master-mask setting
    ''' as its starting values.
    ''' </summary>
    Private Sub DoMaskSort()

        objfrmSort.Start_frmSort(clsContactSettings.ActiveSetting_SortFieldSelected, clsContactSettings.ActiveSetting_SortByDisplayMasterMask)
        objfrmSort.Show()
        objfrmSort.BringToFront()

    End Sub
    ''' <summary>
    ''' On OK the new sort settings are stored before SetPresenterSettings, and that runs before
    ''' UpdateList_Sort, so a re-sort uses the new values. The list is re-sorted only when boResort
    ''' is True, but the current contact is redisplayed in every OK case. Any other result only
    ''' hides the sort form.
    ''' </summary>
    Private Sub MaskSort_Done(ByVal result As System.Windows.Forms.DialogResult, ByVal strStartSelectionPara As String, ByVal intSortByDisplayMasterMask As Integer, ByVal boResort As Boolean) Handles objfrmSort.Done
        Try
            If result = Windows.Forms.DialogResult.OK Then

                Audio.BusyBeep_Start(Threading.ThreadPriority.Highest, "Progress.wav", False)
                Try

                    clsContactSettings.ActiveSetting_SortByDisplayMasterMask = intSortByDisplayMasterMask
                    clsContactSettings.ActiveSetting_SortFieldSelected = strStartSelectionPara
                    txtSortType.Text = clsContactSettings.ActiveSetting_SortByFieldOrDisplayMask
                    objfrmSort.Hide()
                    Me.BringToFront()

                    SetPresenterSettings()
                    If boResort Then
                        UpdateList_Sort()
                    End If
                    Show_Act_Contact()
                Catch ex As Exception

                End Try
                Audio.BusyBeep_Stop(False)
            Else
                objfrmSort.Hide()
                Me.BringToFront()
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Filter"


    ''' <summary>
    ''' Removes the filter value but keeps the rule. Example: with txtFilter_Text = "" the method
    ''' returns at once, with no busy beep and no settings write; otherwise the text is cleared, the
    ''' rule from txtFilterType is written as FILTERTYP, and the list is refreshed.
    ''' </summary>
    Private Sub DoNoFilter()

        Dim strFilterType As String
        Try
            If txtFilter_Text.Length = 0 Then
                Exit Sub
            End If
            strFilterType = txtFilterType.Text
            txtFilter_Text = ""

            Audio.BusyBeep_Start(Threading.ThreadPriority.Highest, "Progress.wav", False)
            Try

                clsXMLContactUser.Set_ContactUserGeneral("FILTERTYP", strFilterType)
                clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
                SetPresenterSettings()
                UpdateList_ShowAct()
            Catch ex As Exception

            End Try
            Audio.BusyBeep_Stop(False)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Creates the filter form on first use; ActivatedFromExtern is cleared so returning from it
    ''' does not queue the caption.
    ''' </summary>
    Private Sub DoSelectFilter()
        If objformFilterType Is Nothing Then
            objformFilterType = New frmSelectFilter
        End If

        ActivatedFromExtern = False

        objformFilterType.DoShow()
        objformFilterType.StartSelection()
        objformFilterType.BringToFront()
    End Sub

    ''' <summary>
    ''' The filter form pulls the current filter value through this ByRef parameter.
    ''' </summary>
    Private Sub FilterType_GetFilterValue(ByRef FilterValue As String) Handles objformFilterType.GetFilterValue
        FilterValue = txtFilter_Text
    End Sub
    ''' <summary>
    ''' Focus returns to txtDisplay before the filter form is hidden. On OK the rule goes to
    ''' txtFilterType and the value to txtFilter_Text, but only the rule is persisted as FILTERTYP;
    ''' the presenter settings are then reapplied and the list refreshed.
    ''' </summary>
    Private Sub FilterType_Done(ByVal result As System.Windows.Forms.DialogResult, ByVal FilterRule As String, ByVal FilterValue As String) Handles objformFilterType.Done
        Me.BringToFront()
        Me.Focus()
        txtDisplay.Focus()
        objformFilterType.Hide()

        If result = Windows.Forms.DialogResult.OK Then
            Audio.BusyBeep_Start(Threading.ThreadPriority.Highest, "Progress.wav", False)
            Try
                ''set filter type in visual base
                txtFilterType.Text = FilterRule
                txtFilter_Text = FilterValue
                clsXMLContactUser.Set_ContactUserGeneral("FILTERTYP", FilterRule)
                clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
                SetPresenterSettings()
                UpdateList_ShowAct()
            Catch ex As Exception

            End Try
            Audio.BusyBeep_Stop(False)
        Else

        End If

    End Sub


#End Region

#Region "Search Contact starting with Char"

    ''' <summary>
    ''' Opens the starts-with search form.
    ''' </summary>
    Private Sub DoSearchStartsWith()
        objfrmSearchStartsWith.Start_frmSearchStartsWith()
        objfrmSearchStartsWith.Show()
        objfrmSearchStartsWith.BringToFront()
    End Sub

    ''' <summary>
    ''' On OK the presenter moves to a contact that starts with the entered text; the main form
    ''' comes to the front on every result.
    ''' </summary>
    Private Sub SearchStartsWith_Done(ByVal result As System.Windows.Forms.DialogResult, ByVal strStartsWith As String) Handles objfrmSearchStartsWith.Done
        objfrmSearchStartsWith.Hide()

        If result = Windows.Forms.DialogResult.OK Then
            ContactPresenter.NavigateToContactStartsWith(strStartsWith)
        Else

        End If
        Me.BringToFront()

    End Sub

#End Region

#Region " Goto Contact on sort position"

    ''' <summary>
    ''' Opens the go-to form only when the list has contacts and the current sort index is at least
    ''' 1. Example: an empty list gives count 0 and returns, and so does a position of 0. The form
    ''' receives the current position and the count.
    ''' </summary>
    Public Sub DoGotoContactOnSortPosition()

        Try

            Dim intSortPosition As Integer
            Dim intItemCount As Integer
            intSortPosition = ContactPresenter.GetSortIndex()
            intItemCount = ContactPresenter.GetSortedContactsCount()
            If intItemCount <= 0 Then
                Exit Sub
            End If
            If intSortPosition < 1 Then
                Exit Sub
            End If

            objfrmGotoContact.Start_frmGotoContact(intSortPosition, intItemCount)
            objfrmGotoContact.Show()
            objfrmGotoContact.BringToFront()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The go-to form is hidden first; on OK the presenter navigates to the chosen sort position.
    ''' The main form is brought to the front on every path, including an exception.
    ''' </summary>
    Private Sub GotoContactOnSortPosition_Done(ByVal result As System.Windows.Forms.DialogResult, ByVal intSortPosition As Integer) Handles objfrmGotoContact.Done
        Try
            objfrmGotoContact.Hide()
            If result = Windows.Forms.DialogResult.OK Then
                ContactPresenter.NavigateToContact(intSortPosition)
                Me.BringToFront()
            Else

                Me.BringToFront()
            End If
        Catch ex As Exception
            Me.BringToFront()

        End Try
    End Sub

#End Region

#Region "FieldNames Management"

    ''' <summary>
    ''' The current field number is mapped to a field code for the field-names form; if that lookup
    ''' throws, an empty code is passed instead.
    ''' </summary>
    Public Sub DoFieldNamesManagement()

        Try

            ActivatedFromExtern = False
            Dim FieldCode As String = ""
            Try
                FieldCode = modGlobals.FieldCode(ContactPresenter.CurrentFieldCodeNumber)
            Catch ex As Exception
                FieldCode = ""
            End Try

            objfrmSelectFieldNames.Start_frmSelectFieldNames(FieldCode)
            objfrmSelectFieldNames.Show()
            objfrmSelectFieldNames.BringToFront()

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' On OK the presenter settings are reapplied so changed field names reach the display. Hide
    ''' sits after the Try, so the field-names form is hidden on every path.
    ''' </summary>
    Private Sub FieldNamesManagement_Done(ByVal result As System.Windows.Forms.DialogResult, ByVal NewFieldName As String, ByVal FieldNumber As Integer) Handles objfrmSelectFieldNames.Done

        Try

            If result = Windows.Forms.DialogResult.OK Then
                Me.BringToFront()
                SetPresenterSettings()
                Show_Act_Contact()

            Else
                Me.BringToFront()
            End If
        Catch ex As Exception
            Me.BringToFront()

        End Try
        objfrmSelectFieldNames.Hide()

    End Sub

#End Region


#Region "Select Mask Profile"

    ''' <summary>
    ''' Init runs before Show so the mask-profile form is filled before it appears.
    ''' </summary>
    Public Sub DoSelectMaskProfile()

        Try
            ActivatedFromExtern = False
            objfrmSelectMaskProfile.Init()
            objfrmSelectMaskProfile.Show()
            objfrmSelectMaskProfile.BringToFront()

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' On OK both mask field lists go to the text boxes and to EDITTYP and LISTTYP, persisted by
    ''' one write. SetPresenterSettings runs before the optional re-sort, and the busy beep covers
    ''' only the re-sort. The form is hidden after the Try on every path.
    ''' </summary>
    Private Sub SelectMask_Done(ByVal result As System.Windows.Forms.DialogResult, ByVal strDisplayMaskFields As String, ByVal strEditMaskFields As String, ByVal boReSort As Boolean) Handles objfrmSelectMaskProfile.Done
        Try
            If result = Windows.Forms.DialogResult.OK Then
                txtEditType.Text = strEditMaskFields
                txtListType.Text = strDisplayMaskFields
                clsXMLContactUser.Set_ContactUserGeneral("EDITTYP", strEditMaskFields)
                clsXMLContactUser.Set_ContactUserGeneral("LISTTYP", strDisplayMaskFields)
                clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)

                Me.BringToFront()
                SetPresenterSettings()
                If boReSort Then
                    Audio.BusyBeep_Start(Threading.ThreadPriority.Highest, "Progress.wav", False)
                    Try
                        UpdateList_Sort()
                    Catch ex As Exception

                    End Try
                    Audio.BusyBeep_Stop(False)
                End If

                Show_Act_Contact()
            Else
                Me.BringToFront()
            End If
        Catch ex As Exception
            Me.BringToFront()

        End Try
        objfrmSelectMaskProfile.Hide()

    End Sub
#End Region

#Region "Mask Profile Parting Previous, Next"

    ''' <summary>
    ''' The master mask position is kept as a string and converted with CInt. Example: position "0"
    ''' gives -1, which sounds the error beep and exits without writing anything. BusyBeep_Stop is
    ''' called before Exit Sub because the exit skips the stop at the end.
    ''' </summary>
    Private Sub DoDisplayMasterMaskPrevious()

        Audio.BusyBeep_Start(Threading.ThreadPriority.Highest, "Progress.wav", False)
        Try
            Dim intPos As Integer
            Dim strInfo As String
            intPos = CInt(clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
            intPos -= 1
            If intPos < 0 Then
                Audio.BusyBeep_Stop(False)
                Audio.beep(Audio.enBeep.Err, False)
                Exit Sub
            End If
            Try
                ' Written only when the position changes; each write has its own Try, so one
                ' failing write does not stop the others.
                If clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition <> intPos.ToString Then
                    clsContactSettings.SetAndWriteActiveSettingsDisplayMasterMaskProfile(intPos)
                End If
            Catch ex As Exception

            End Try

            ''and set maskprofiles to master. Parting 1 is necessary
            If clsContactSettings.ActiveSetting_DisplayAndEditMaskParting = 1 Then
                Try
                    If clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition <> intPos.ToString Then
                        clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(intPos)
                    End If
                Catch ex As Exception

                End Try
            End If
            ''and set maskprofiles to master. Parting 2 is necessary
            If clsContactSettings.ActiveSetting_DisplayAndEditMaskParting = 2 Then
                Try
                    If clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition <> intPos.ToString Then
                        clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(intPos)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If clsContactSettings.ActiveSetting_EditMaskProfilePosition <> intPos.ToString Then
                        clsContactSettings.SetAndWriteActiveSettingsEditMaskProfile(intPos)
                    End If
                Catch ex As Exception

                End Try
            End If

            ' The new profile's name is announced both through Speak and through
            ' FormReader.SpeechOut.
            strInfo = Strings.txt_SelectedDisplayMasterMask & " " & clsContactSettings.GetMaskProfile(intPos).strMaskProfileName

            If strInfo.Length > 0 Then
                Speak(strInfo)
                FormReader.SpeechOut(strInfo, True, Nothing, False)
            End If
            ' EDITTYP and LISTTYP are refreshed from the active settings, LISTTYP from the master
            ' mask fields. Unlike SelectMask_Done, this path always re-sorts after
            ' SetPresenterSettings.
            txtEditType.Text = clsContactSettings.ActiveSetting_EditMaskProfileFields
            txtListType.Text = clsContactSettings.ActiveSetting_DisplayMasterMaskProfileFields
            clsXMLContactUser.Set_ContactUserGeneral("EDITTYP", clsContactSettings.ActiveSetting_EditMaskProfileFields)
            clsXMLContactUser.Set_ContactUserGeneral("LISTTYP", clsContactSettings.ActiveSetting_DisplayMasterMaskProfileFields)
            clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
            SetPresenterSettings()
            UpdateList_Sort()

            Show_Act_Contact()
        Catch ex As Exception

        End Try
        Audio.BusyBeep_Stop(False)

    End Sub

    ''' <summary>
    ''' Mirror of DoDisplayMasterMaskPrevious, bounded above by the number of profiles. Example:
    ''' with 3 profiles and position "2", the next position is 3, which is not below 3, so the error
    ''' beep sounds and the method exits.
    ''' </summary>
    Private Sub DoDisplayMasterMaskNext()

        Audio.BusyBeep_Start(Threading.ThreadPriority.Highest, "Progress.wav", False)
        Try

            Dim intPos As Integer
            Dim strInfo As String
            intPos = CInt(clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
            intPos += 1
            If intPos >= clsContactSettings.GetMaskProfilesCount Then
                Audio.BusyBeep_Stop(False)
                Audio.beep(Audio.enBeep.Err, False)
                Exit Sub
            End If

            Try
                If clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition <> intPos.ToString Then
                    clsContactSettings.SetAndWriteActiveSettingsDisplayMasterMaskProfile(intPos)
                End If
            Catch ex As Exception

            End Try

            ''and set maskprofiles to master. Parting 1 is necessary
            If clsContactSettings.ActiveSetting_DisplayAndEditMaskParting = 1 Then
                Try
                    If clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition <> intPos.ToString Then
                        clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(intPos)
                    End If
                Catch ex As Exception

                End Try
            End If
            ''and set maskprofiles to master. Parting 2 is necessary
            If clsContactSettings.ActiveSetting_DisplayAndEditMaskParting = 2 Then
                Try
                    If clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition <> intPos.ToString Then
                        clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(intPos)
                    End If
                Catch ex As Exception

                End Try

                Try
                    If clsContactSettings.ActiveSetting_EditMaskProfilePosition <> intPos.ToString Then
                        clsContactSettings.SetAndWriteActiveSettingsEditMaskProfile(intPos)
                    End If
                Catch ex As Exception

                End Try
            End If

            strInfo = Strings.txt_SelectedDisplayMasterMask & " " & clsContactSettings.GetMaskProfile(intPos).strMaskProfileName
            If strInfo.Length > 0 Then
                Speak(strInfo)
                FormReader.SpeechOut(strInfo, True, Nothing, False)
            End If

            txtEditType.Text = clsContactSettings.ActiveSetting_EditMaskProfileFields
            txtListType.Text = clsContactSettings.ActiveSetting_DisplayMasterMaskProfileFields
            clsXMLContactUser.Set_ContactUserGeneral("EDITTYP", clsContactSettings.ActiveSetting_EditMaskProfileFields)
            clsXMLContactUser.Set_ContactUserGeneral("LISTTYP", clsContactSettings.ActiveSetting_DisplayMasterMaskProfileFields)
            clsXMLContactUser.Write_ContactUserGeneral(clsXMLContactUser.SettingContactUserGeneral)
            SetPresenterSettings()
            UpdateList_Sort()
            Show_Act_Contact()
        Catch ex As Exception

        End Try
        Audio.BusyBeep_Stop(False)

    End Sub

#End Region

End Class
