' Keeps the contact list view in step with stored contacts. The nested presenter builds a
' restriction string from the filter settings, hands it to TheclsContactHelper, then sorts the
' result in one of three ways: the helper's standard sort, its own sort (full or incremental), or
' a birthday-based specific sort. After each rebuild it finds the previously current contact again
' by its item id and shows it with PresentCurrentData. If the restriction matched nothing, it
' instead raises the braille and speech info events with an empty string. The NoneFound flag is
' set while restricting and read later, so DoRestrict must run before the PrepareLines methods.
' Most errors are swallowed, and only some failures beep. A private class holds default interface
' texts.
Partial Public Class clsAppContacts
    Inherits System.Windows.Forms.Form

    Partial Public Class clsContactPresenter

        ''' <summary>
        ''' Raised with an empty string and False by both PrepareLines methods when the last
        ''' restriction matched no contact.
        ''' </summary>
        Public Event PresentBrailleInfo As PresentBrailleInfoEventHandler

        Public Event PresentSpeechInfo As PresentSpeechInfoEventHandler

        ''' <summary>
        ''' Cleared at the start of DoRestrict and passed to the helper's Restrict call. Both
        ''' PrepareLines methods read it and set it back to False after raising the empty info
        ''' events, so each result counts for one rebuild only.
        ''' </summary>
        Private NoneFound As Boolean

        ''' <summary>
        ''' These three events are re-raised by the TheContact_* handlers below with the field
        ''' number passed through unchanged.
        ''' </summary>
        Public Event NewSpeechField As NewSpeechFieldEventHandler
        Public Event NewBrailleField As NewBrailleFieldEventHandler
        Public Event NewDisplayDetailBrailleField As NewDisplayDetailBrailleFieldEventHandler


        ''' <summary>
        ''' Saves the current contact using the standard sort path and tries to keep that same
        ''' contact on screen afterwards.
        ''' </summary>
        Public Sub UpdateContact(ByVal boDeleteWebPageEntry As Boolean, ByVal boDeleteAnniversaryEntry As Boolean, ByVal boDeleteBirthdayEntry As Boolean)
            Dim pimID As InTheHand.WindowsMobile.PocketOutlook.ItemId


            ' Removing special entries is attempted first, and its failures are ignored so the
            ' main Update below still runs.
            Try

                If boDeleteWebPageEntry Or boDeleteAnniversaryEntry Or boDeleteBirthdayEntry Then
                    TheclsContactHelper.ManageUpdateWithDeleteSpecialEntry(boDeleteWebPageEntry, boDeleteAnniversaryEntry, boDeleteBirthdayEntry)
                End If

            Catch ex As Exception
            End Try

            ' If saving fails, the user hears an error beep and the list is left as it was,
            ' without a restrict or sort.
            Try
                TheclsContactHelper.Update()
            Catch ex As Exception
                TheContact_ErrorBeep("Err: " & ex.Message)
                Exit Sub
            End Try
            ' The id is taken after Update, so a newly inserted contact can be found again after
            ' the list has been rebuilt.
            pimID = TheclsContactHelper.TheContact.ItemId
            DoRestrict()
            DoSort()
            ' If the saved contact falls outside the active filter, the filter is cleared and the
            ' lookup is tried once more. If it is still not found, the view falls back to the
            ' first contact.
            If TheclsContactHelper.SyncByID(pimID) Then
                PresentCurrentData()
            Else
                If Me.FilterText.Length > 0 Then
                    Me.FilterText = ""
                    DoRestrict()
                    DoSort()
                    If TheclsContactHelper.SyncByID(pimID) Then
                        PresentCurrentData()
                        Exit Sub
                    End If
                End If
                Navigate("first")
            End If
        End Sub

        ''' <summary>
        ''' Save variant for the helper's own sort. intUpdateOrInsert chooses the re-sort strategy:
        ''' 0 means a full DoSortMySort, 1 means an incremental update of an existing contact, and 2
        ''' means an incremental insert.
        ''' </summary>
        Public Sub UpdateContactMySort(ByVal boDeleteWebPageEntry As Boolean, ByVal boDeleteAnniversaryEntry As Boolean, ByVal boDeleteBirthdayEntry As Boolean)
            Dim intUpdateOrInsert As Integer = 0
            Dim pimID As InTheHand.WindowsMobile.PocketOutlook.ItemId
            Dim IntItemIDAfterUpdate As Integer
            Dim intIndexOfBeforeUpdate As Integer
            Dim intIndexOfAfterUpdate As Integer

            IntItemIDAfterUpdate = 0
            intIndexOfBeforeUpdate = -1
            intIndexOfAfterUpdate = -1




            ' An ItemId value of 0 marks a contact not yet stored, so it is an insert. Otherwise
            ' its position before saving is recorded for the incremental update. Any exception
            ' falls back to a full sort.
            Try
                If TheclsContactHelper.TheContact.ItemId.Value = 0 Then
                    intUpdateOrInsert = 2
                Else
                    intUpdateOrInsert = 1
                    intIndexOfBeforeUpdate = Me.MyContactsIndexOf(TheclsContactHelper.TheContact.ItemId)
                End If
            Catch ex As Exception
                intUpdateOrInsert = 0
            End Try

            Try

                ' Deleting special entries always forces a full re-sort, even if the deletion
                ' succeeds.
                If boDeleteWebPageEntry Or boDeleteAnniversaryEntry Or boDeleteBirthdayEntry Then
                    TheclsContactHelper.ManageUpdateWithDeleteSpecialEntry(boDeleteWebPageEntry, boDeleteAnniversaryEntry, boDeleteBirthdayEntry)
                    intUpdateOrInsert = 0
                End If

            Catch ex As Exception
                intUpdateOrInsert = 0
            End Try


            Try
                TheclsContactHelper.Update()
            Catch ex As Exception
                TheContact_ErrorBeep("Err: " & ex.Message)
                Exit Sub
            End Try
            ' Kept for SyncByID at the end. The integer value below is what the incremental sort
            ' and SetUpdateOrInsertItemID work with, and it is 0 if reading it fails.
            pimID = TheclsContactHelper.TheContact.ItemId

            Try
                IntItemIDAfterUpdate = TheclsContactHelper.TheContact.ItemId.Value
            Catch ex As Exception
                IntItemIDAfterUpdate = 0
            End Try

            ' If restricting changes the number of listed contacts, the incremental path is
            ' dropped. For example, 12 contacts before and 13 after sets intUpdateOrInsert to 0.
            Dim intListContactsCount As Integer
            intListContactsCount = TheclsContactHelper.TheContacts.Count
            DoRestrict()
            If intListContactsCount <> TheclsContactHelper.TheContacts.Count Then
                intUpdateOrInsert = 0
            End If

            ' An incremental update also needs the own-sort data to have exactly one entry per
            ' listed contact.
            If intUpdateOrInsert = 1 Then
                If TheclsContactHelper.objclsContactMySort.CountEntry <> TheclsContactHelper.TheContacts.Count Then
                    intUpdateOrInsert = 0
                End If
            End If

            ' The new position is zero-based and stays -1 if the contact is not in the restricted
            ' list or the lookup throws.
            Try
                intIndexOfAfterUpdate = Me.MyContactsIndexOf(TheclsContactHelper.TheContact.ItemId)
            Catch ex As Exception
            End Try

            ' The item id is recorded only on the incremental path. DoSortMySort and DoSortUpdate
            ' both reset the helper's m_intUpdateOrInsertItemID to 0 first.
            If intUpdateOrInsert <> 0 Then
                SetUpdateOrInsertItemID(IntItemIDAfterUpdate)
            End If

            If intUpdateOrInsert = 0 Then
                DoSortMySort()
            Else
                ' After the incremental sort, a mismatch between own-sort entries and list count
                ' still triggers a full re-sort as a safety net.
                DoSortUpdate(intIndexOfBeforeUpdate, intIndexOfAfterUpdate, TheclsContactHelper.TheContact.ItemId.Value, intUpdateOrInsert)
                If TheclsContactHelper.objclsContactMySort.CountEntry <> TheclsContactHelper.TheContacts.Count Then
                    DoSortMySort()
                End If
            End If


            If TheclsContactHelper.SyncByID(pimID) Then
                PresentCurrentData()
            Else
                ' The fallback clears the filter, restricts again, and always rebuilds the own
                ' sort completely before trying to find the contact once more.
                If Me.FilterText.Length > 0 Then
                    Me.FilterText = ""
                    intListContactsCount = TheclsContactHelper.TheContacts.Count
                    DoRestrict()
                    If intListContactsCount <> TheclsContactHelper.TheContacts.Count Then
                        intUpdateOrInsert = 0
                    End If
                    If intUpdateOrInsert = 1 Then
                        If TheclsContactHelper.objclsContactMySort.CountEntry <> TheclsContactHelper.TheContacts.Count Then
                            intUpdateOrInsert = 0
                        End If
                    End If
                    DoSortMySort()
                    If TheclsContactHelper.SyncByID(pimID) Then
                        PresentCurrentData()
                        Exit Sub
                    End If
                End If
                Navigate("first")
            End If
        End Sub

        ''' <summary>
        ''' Linear scan returning the zero-based position of the contact with this id, or -1. For
        ''' example, an id held by the third contact gives 2. An exception during the scan also
        ''' yields -1, or the position found before the failure.
        ''' </summary>
        Public Function MyContactsIndexOf(ByVal PimItemID As InTheHand.WindowsMobile.PocketOutlook.ItemId) As Integer
            MyContactsIndexOf = -1
            Try
                Dim i As Integer

                For i = 0 To TheclsContactHelper.TheContacts.Count - 1
                    If TheclsContactHelper.TheContacts(i).ItemId.Equals(PimItemID) Then
                        MyContactsIndexOf = i
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            Return MyContactsIndexOf
        End Function

        ''' <summary>
        ''' Passes through to the helper and ignores any failure.
        ''' </summary>
        Public Sub SetCurrentContact()
            Try
                TheclsContactHelper.SetCurrentContact()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns Nothing instead of throwing when the helper fails.
        ''' </summary>
        Public Function GetCurrentContact() As InTheHand.WindowsMobile.PocketOutlook.Contact
            Try
                Return TheclsContactHelper.GetCurrentContact()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Function IsNothing() As Boolean
            IsNothing = TheclsContactHelper.IsNothing
        End Function

        ''' <summary>
        ''' The flag chooses between searching the detail mask as well or only the master mask. Only
        ''' SearchOK refreshes the display; every other result is returned for the caller to handle.
        ''' </summary>
        Public Function SearchFromFirstContact(ByVal S As String, ByVal boSearchInDisplayDetailMaskToo As Boolean) As SearchResult
            If boSearchInDisplayDetailMaskToo Then
                SearchFromFirstContact = TheclsContactHelper.SearchFromFirstContactSearchInDisplayDetailMaskToo(S)
            Else
                SearchFromFirstContact = TheclsContactHelper.SearchFromFirstContactSearchOnlyInDisplayMasterMask(S)
            End If
            If SearchFromFirstContact = SearchResult.SearchOK Then
                PresentCurrentData()
            End If
        End Function

        ''' <summary>
        ''' Same pattern as above, but searching backwards from the last contact.
        ''' </summary>
        Public Function SearchFromLastContact(ByVal S As String, ByVal boSearchInDisplayDetailMaskToo As Boolean) As SearchResult
            If boSearchInDisplayDetailMaskToo Then
                SearchFromLastContact = TheclsContactHelper.SearchFromLastContactSearchInDisplayDetailMaskToo(S)
            Else
                SearchFromLastContact = TheclsContactHelper.SearchFromLastContactSearchOnlyInDisplayMasterMask(S)
            End If
            If SearchFromLastContact = SearchResult.SearchOK Then
                PresentCurrentData()
            End If
        End Function

        ''' <summary>
        ''' Continues forward from the current position, with the same mask choice and display
        ''' refresh rule.
        ''' </summary>
        Public Function SearchNextContact(ByVal S As String, ByVal boSearchInDisplayDetailMaskToo As Boolean) As SearchResult
            If boSearchInDisplayDetailMaskToo Then
                SearchNextContact = TheclsContactHelper.SearchNextContactSearchInDisplayDetailMaskToo(S)
            Else
                SearchNextContact = TheclsContactHelper.SearchNextContactSearchOnlyInDisplayMasterMask(S)
            End If
            If SearchNextContact = SearchResult.SearchOK Then
                PresentCurrentData()
            End If
        End Function

        Public Function SearchPrevContact(ByVal S As String, ByVal boSearchInDisplayDetailMaskToo As Boolean) As SearchResult
            If boSearchInDisplayDetailMaskToo Then
                SearchPrevContact = TheclsContactHelper.SearchPrevContactSearchInDisplayDetailMaskToo(S)
            Else
                ' The master-mask helper for this direction is named without "Search" in the
                ' middle, unlike the other three.
                SearchPrevContact = TheclsContactHelper.SearchPrevContactOnlyInDisplayMasterMask(S)
            End If
            If SearchPrevContact = SearchResult.SearchOK Then
                PresentCurrentData()
            End If
        End Function

        ''' <summary>
        ''' Rebuilds the list and reselects the same contact by id. A SORTFUNCTIONTYP setting of "1"
        ''' selects the own sort, and anything else uses the standard sort. DBIndex is one-based, so
        ''' a contact third in the new order gets DBIndex 3. If the contact is gone, DBIndex is left
        ''' unchanged and nothing is presented.
        ''' </summary>
        Public Sub RefreshContacts()
            Try
                Dim IDCurrentContact As InTheHand.WindowsMobile.PocketOutlook.ItemId
                Dim IDIndex As Integer
                Dim CurrentContact As InTheHand.WindowsMobile.PocketOutlook.Contact
                Dim strSortType As String

                IDCurrentContact = TheclsContactHelper.ItemId
                DoRestrict()
                strSortType = clsXMLContactUser.Get_ContactUserSelected("SORTFUNCTIONTYP")
                Select Case strSortType
                    Case "1"
                        DoSortMySort()
                    Case Else
                        DoSort()
                End Select
                IDIndex = 1
                If IDCurrentContact IsNot Nothing Then
                    For Each CurrentContact In (TheclsContactHelper.TheContacts)
                        If CurrentContact.ItemId.Equals(IDCurrentContact) Then
                            TheclsContactHelper.DBIndex = IDIndex
                            TheclsContactHelper.SetCurrentContact()
                            Exit For
                        End If
                        IDIndex = IDIndex + 1
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Builds the restriction from the templates in FilterTypeText and the values in
        ''' FilterText. Each template may hold one placeholder: "$" and "*" insert the filter value
        ''' as a quoted string, and "+" inserts it with its last character raised by one. Templates
        ''' whose value is empty are dropped, and templates with no placeholder pass through
        ''' unchanged.
        ''' </summary>
        Private Sub DoRestrict()

            Dim ListIndex As Long
            Dim FilterIndex As Long
            Dim S As String

            Dim DollarPosition As Integer
            Dim AsteriskPosition As Integer

            Dim PlusPosition As Integer

            Dim Filters As Collection
            Dim FilterStrings As Collection
            Dim ThisFilter As String = ""
            Dim SRestrict As String = ""

            NoneFound = False
            Filters = modCollectionStuff.FillCollection(Me.FilterTypeText)

            FilterStrings = modCollectionStuff.FillCollection(Me.FilterText)



            ' FilterIndex is never advanced, so each "$" template takes the first filter value.
            FilterIndex = 1


            ' Collection items are one-based. When a template holds more than one placeholder
            ' kind, the check order "$", "*", "+" decides which one is used.
            For ListIndex = 1 To Filters.Count
                S = CType(Filters.Item(ListIndex), String)
                DollarPosition = InStr(S, "$")
                AsteriskPosition = InStr(S, "*")
                PlusPosition = InStr(S, "+")


                ' Only a "$" template loads ThisFilter. "*" and "+" templates reuse the value
                ' loaded by an earlier "$" template, and are dropped if none came before them.
                If (DollarPosition > 0) Then
                    If FilterIndex <= FilterStrings.Count Then
                        ThisFilter = CType(FilterStrings.Item(FilterIndex), String)
                    Else
                        ThisFilter = ""
                    End If


                    If ThisFilter = "" Then
                        S = ""
                    Else
                        ' For example, template [LastName] >= $ with filter value Mei becomes
                        ' [LastName] >=  "Mei" , with the spaces kept around the quoted value.
                        S = Mid(S, 1, DollarPosition - 1) & " " & """" & ThisFilter & """" & " " & Mid(S, DollarPosition + 1)
                    End If
                ElseIf (AsteriskPosition > 0) Then
                    If ThisFilter = "" Then
                        S = ""
                    Else
                        S = Mid(S, 1, AsteriskPosition - 1) & " " & """" & ThisFilter & """" & " " & Mid(S, AsteriskPosition + 1)
                    End If
                ElseIf (PlusPosition > 0) Then
                    If ThisFilter = "" Then
                        S = ""
                    Else
                        ' The last character is replaced by the next character code. For example,
                        ' "Mei" becomes "Mej", the first string after every value that starts with
                        ' "Mei". The empty-value check above keeps Mid from working on an empty
                        ' string.
                        ThisFilter = Mid(ThisFilter, 1, ThisFilter.Length - 1) & Chr(Asc(Mid(ThisFilter, ThisFilter.Length, 1)) + 1)
                        S = Mid(S, 1, PlusPosition - 1) & " " & """" & ThisFilter & """" & " " & Mid(S, PlusPosition + 1)
                    End If
                End If

                ' Each kept template is padded with spaces and appended. If every template was
                ' dropped, the helper receives an empty restriction.
                If S <> "" Then
                    SRestrict = SRestrict & " " & S & " "
                End If

            Next

            TheclsContactHelper.Restrict(SRestrict, NoneFound)

        End Sub

        ''' <summary>
        ''' Returns 0 instead of throwing if the helper cannot count for the current sort type.
        ''' </summary>
        Public Function GetSortedContactsCount() As Integer
            Try
                Return TheclsContactHelper.GetSortedContactsCount(Me.SortTypeText)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Reports 0 when the helper's actual sort index cannot be read.
        ''' </summary>
        Public Function GetSortIndex() As Integer
            Try
                Return TheclsContactHelper.SortIndexActual()
            Catch ex As Exception
                Return 0
            End Try
        End Function
        ''' <summary>
        ''' Does nothing when no sort type is set. A failed sort only beeps, and the specific-sort
        ''' pass still runs on whatever order is present.
        ''' </summary>
        Public Sub DoSort()

            If Me.SortTypeText.Length > 0 Then
                Try
                    TheclsContactHelper.Sort(Me.SortTypeText)
                Catch ex As Exception
                    TheContact_ErrorBeep(ex.Message)
                End Try
                DoSortSpecific()
            End If
        End Sub

        ''' <summary>
        ''' Full rebuild using the helper's own sort. Resetting m_intUpdateOrInsertItemID first
        ''' means no pending incremental item id carries into the full sort.
        ''' </summary>
        Public Sub DoSortMySort()
            TheclsContactHelper.m_intUpdateOrInsertItemID = 0
            If Me.SortTypeText.Length > 0 Then
                Try
                    TheclsContactHelper.MyContactSort(Me.SortTypeText)
                Catch ex As Exception
                    TheContact_ErrorBeep(ex.Message)
                End Try
                DoSortSpecific()
            End If
        End Sub

        ''' <summary>
        ''' The birthday-based specific sort cannot be patched in place, so it always gets a full
        ''' DoSortMySort. Other sort types pass the before and after positions to the helper's
        ''' incremental update.
        ''' </summary>
        Public Sub DoSortUpdate(ByVal intIndexOfBeforeUpdate As Integer, ByVal intIndexOfAfterUpdate As Integer, ByVal intItemIdValue As Integer, ByVal intUpdateOrInsert As Integer)
            TheclsContactHelper.m_intUpdateOrInsertItemID = 0
            If Me.SortTypeText.Length > 0 Then
                If TheclsContactHelper.objclsContactSpecificSort.IsSpecificSort(Me.SortTypeText) Then
                    DoSortMySort()
                Else
                    Try
                        TheclsContactHelper.MyContactSortUpdate(Me.SortTypeText, intIndexOfBeforeUpdate, intIndexOfAfterUpdate, intItemIdValue, intUpdateOrInsert)
                    Catch ex As Exception
                        TheContact_ErrorBeep(ex.Message)
                    End Try
                    DoSortSpecific()
                End If
            End If
        End Sub




        ''' <summary>
        ''' Clearing first means specific-sort data from an earlier sort type never survives a
        ''' switch to a normal sort.
        ''' </summary>
        Private Sub DoSortSpecific()
            'if specificSort=true, following actions have to be done.
            Try
                Dim i As Integer
                'Clear SpecificSort
                TheclsContactHelper.objclsContactSpecificSort.ClearSpecificSort()

                If TheclsContactHelper.objclsContactSpecificSort.IsSpecificSort(Me.SortTypeText) Then
                    'fill datastruct
                    'Create SpecificSort
                    i = 1
                    ' The helper's field m_ContactWorkHelper serves as the loop variable. For
                    ' every contact it stores the one-based position, the item id value, and the
                    ' month-and-day distance of the birthday from today.
                    For Each TheclsContactHelper.m_ContactWorkHelper In TheclsContactHelper.TheContacts
                        TheclsContactHelper.objclsContactSpecificSort.InsertSpecificSortData(i, TheclsContactHelper.m_ContactWorkHelper.ItemId.Value, TheclsContactHelper.objclsContactSpecificSort.GetMonthAndDayDifferenceFromNow(TheclsContactHelper.m_ContactWorkHelper.Birthday))
                        i = i + 1
                    Next
                    ' After the loop the work field holds the last listed contact, which becomes
                    ' TheContact. With an empty list it keeps its earlier value.
                    TheclsContactHelper.TheContact = TheclsContactHelper.m_ContactWorkHelper
                    'SortEnd
                    TheclsContactHelper.objclsContactSpecificSort.FinishSpecificSort()
                    ' The view starts at the contact whose birthday comes next from today, not at
                    ' the first contact.
                    TheclsContactHelper.DBIndex = TheclsContactHelper.objclsContactSpecificSort.GetDBIndexNextBirthdayFromNow()
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Full refresh: restrict, sort by the user's chosen sort function, find the previous
        ''' contact again, and then present it or the empty result.
        ''' </summary>
        Public Sub PrepareLines()
            Dim IDCurrentContact As InTheHand.WindowsMobile.PocketOutlook.ItemId
            Dim OldDBIndex As Integer
            Dim IDIndex As Integer
            Dim CurrentContact As InTheHand.WindowsMobile.PocketOutlook.Contact
            Dim strSortType As String


            Try
                If TheclsContactHelper.IsNothing Then
                    IDCurrentContact = Nothing
                Else
                    IDCurrentContact = TheclsContactHelper.ItemId
                    OldDBIndex = TheclsContactHelper.DBIndex
                End If
                DoRestrict()
                strSortType = clsXMLContactUser.Get_ContactUserSelected("SORTFUNCTIONTYP")
                Select Case strSortType
                    Case "1"
                        DoSortMySort()
                    Case Else
                        DoSort()
                End Select
                ' Resetting to 0 marks "not found yet". Real positions start at 1, so 0 after the
                ' loop means the contact is no longer listed.
                TheclsContactHelper.DBIndex = 0
                IDIndex = 1
                If IDCurrentContact IsNot Nothing Then
                    For Each CurrentContact In (TheclsContactHelper.TheContacts)
                        If CurrentContact.ItemId.Equals(IDCurrentContact) Then
                            TheclsContactHelper.DBIndex = IDIndex
                            TheclsContactHelper.SetCurrentContact()
                            Exit For
                        End If
                        IDIndex = IDIndex + 1
                    Next
                End If

                ' If the contact disappeared, the old position is kept when it is still in range,
                ' or the view goes to the first contact. For example, old index 5 with 7 contacts
                ' left stays 5; with 3 left it goes to FirstContact.
                If TheclsContactHelper.DBIndex = 0 Then
                    If 1 <= OldDBIndex And OldDBIndex <= TheclsContactHelper.TheContacts.Count Then
                        TheclsContactHelper.DBIndex = OldDBIndex
                    Else
                        TheclsContactHelper.FirstContact()
                    End If
                End If
                ' Keeps DBIndex from pointing past the end of the list.
                If TheclsContactHelper.DBIndex > TheclsContactHelper.TheContacts.Count Then
                    TheclsContactHelper.LastContact()
                End If
                ' When nothing matched, the empty info events replace the usual presentation.
                If NoneFound Then
                    NoneFound = False
                    RaiseEvent PresentBrailleInfo("", False)
                    RaiseEvent PresentSpeechInfo("", False)
                Else
                    PresentCurrentData()
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Same relocation as PrepareLines but without restricting or sorting, for a list already
        ''' rebuilt by the caller. It has no Try block, so exceptions reach the caller, and it uses
        ''' the NoneFound value left by the last DoRestrict.
        ''' </summary>
        Public Sub PrepareLinesAfterUpdateOrInsert()


            Dim IDCurrentContact As InTheHand.WindowsMobile.PocketOutlook.ItemId
            Dim OldDBIndex As Integer
            Dim IDIndex As Integer
            Dim CurrentContact As InTheHand.WindowsMobile.PocketOutlook.Contact


            If TheclsContactHelper.IsNothing Then
                IDCurrentContact = Nothing
            Else
                IDCurrentContact = TheclsContactHelper.ItemId
                OldDBIndex = TheclsContactHelper.DBIndex
            End If
            ' As in PrepareLines, 0 means the previous contact has not been found in the current
            ' list.
            TheclsContactHelper.DBIndex = 0
            IDIndex = 1
            If IDCurrentContact IsNot Nothing Then
                For Each CurrentContact In (TheclsContactHelper.TheContacts)
                    If CurrentContact.ItemId.Equals(IDCurrentContact) Then
                        TheclsContactHelper.DBIndex = IDIndex
                        TheclsContactHelper.SetCurrentContact()
                        Exit For
                    End If
                    IDIndex = IDIndex + 1
                Next
            End If

            If TheclsContactHelper.DBIndex = 0 Then
                If 1 <= OldDBIndex And OldDBIndex <= TheclsContactHelper.TheContacts.Count Then
                    TheclsContactHelper.DBIndex = OldDBIndex
                Else
                    TheclsContactHelper.FirstContact()
                End If
            End If
            If TheclsContactHelper.DBIndex > TheclsContactHelper.TheContacts.Count Then
                TheclsContactHelper.LastContact()
            End If
            If NoneFound Then
                NoneFound = False
                RaiseEvent PresentBrailleInfo("", False)
                RaiseEvent PresentSpeechInfo("", False)
            Else
                PresentCurrentData()
            End If
        End Sub

        ''' <summary>
        ''' The message text is not shown anywhere; the user only hears the error beep.
        ''' </summary>
        Private Sub TheContact_ErrorBeep(ByVal S As String)
            Pronto.Audio.beep(Pronto.Audio.enBeep.ErrBeep, False)
        End Sub

        ''' <summary>
        ''' The field number is passed through ByRef, so a handler's change to it reaches whoever
        ''' called this method.
        ''' </summary>
        Private Sub TheContact_NewSpeechField(ByRef FieldNumber As Integer)
            RaiseEvent NewSpeechField(FieldNumber)
        End Sub

        Private Sub TheContact_NewBrailleField(ByRef FieldNumber As Integer)
            RaiseEvent NewBrailleField(FieldNumber)
        End Sub
        Private Sub TheContact_NewDisplayDetailBrailleField(ByRef FieldNumber As Integer)
            RaiseEvent NewDisplayDetailBrailleField(FieldNumber)
        End Sub

        ''' <summary>
        ''' Pass-through to the helper's CSV export. ContactsWritten is passed ByRef so the helper's
        ''' count reaches the caller.
        ''' </summary>
        Public Sub WriteContactDataInCSVFileHelper(ByVal strContactSelectionTypPara As String, ByVal strContactDataFieldsTypPara As String, ByVal strFileNameAndPath As String, ByRef ContactsWritten As Integer)

            TheclsContactHelper.WriteContactDataInCSVFileFkt(strContactSelectionTypPara, strContactDataFieldsTypPara, strFileNameAndPath, ContactsWritten)
        End Sub

        ''' <summary>
        ''' The ByRef parameters in these delegates let a handler return a changed value to the code
        ''' that raised the event.
        ''' </summary>
        Public Delegate Sub GetBRLInfoFormatEventHandler(ByRef I As String)
        Public Delegate Sub GetSPCInfoFormatEventHandler(ByRef I As String)
        Public Delegate Sub NewBrailleFieldEventHandler(ByRef NewVal As Integer)
        Public Delegate Sub NewDisplayDetailBrailleFieldEventHandler(ByRef NewVal As Integer)
        Public Delegate Sub NewSpeechFieldEventHandler(ByRef NewVal As Integer)
        Public Delegate Sub PresentBrailleInfoEventHandler(ByVal S As String, ByVal OK As Boolean)
        Public Delegate Sub PresentSpeechInfoEventHandler(ByVal S As String, ByVal OK As Boolean)
        Public Delegate Sub ResetConnectToPIM_EventsEventHandler()

    End Class
    ''' <summary>
    ''' Default interface texts. Several contain "$" markers, and the two info formats expect five
    ''' String.Format arguments, {0} to {4}.
    ''' </summary>
    Private Class clsContactStrings
        Public txt_ApplicationContacts As String = "contacts"

        Public MsgBoxAskRemoveToEmailWithoutAddressMsg As String = "This contact has no EMail address entry. Do you want to return to the Email without a email address?"
        Public MsgBoxAskDeleteMsg As String = "delete contact ?"
        Public MsgBoxRestoreDefaultSettings As String = "Do you want to restore the default settings?"

        Public txt_Defaults As String = "Defaults"
        Public txt_TelefoneMask As String = "Telefon mask"
        Public txt_EMailMask As String = "EMail maske"
        Public txt_BirthdayMask As String = "Birthday mask"
        Public txt_CompanyMask As String = "Company address"
        Public txt_Free1 As String = "Free 1"
        Public txt_Free2 As String = "Free 2"

        Public txt_LastName As String = "Last name"
        Public txt_FirstName As String = "First name"
        Public txt_HomeCity As String = "Homecity"
        Public txt_Birthday As String = "Birthday"
        Public txt_CompanyName As String = "Company name"
        Public txt_Categories As String = "Categories"

        Public txt_SearchNotFound As String = "$ not found"
        Public txt_NoData As String = "no data"
        Public txt_SearchNotFoundUntilEnd As String = "$ not found searching forward until the last contact, start over at the first contact"
        Public txt_SearchNotFoundUntilTop As String = "$ not found searching backwards until the first contact, start over at the last contact"

        Public txt_BRLInfoFormat As String = "Feldname: {0} Feldinhalt: {1} Feldposition: {2} Datensatz: {3} von: {4} Datensätzen"
        Public txt_SPCInfoFormat As String = "Feldname: {0} Feldinhalt: {1} Feldposition: {2} Datensatz: {3} von: {4} Datensätzen"

        Public txt_SelectedDisplayMasterMask As String = "selected display master mask"
        Public txt_FavoriteMasksLoaded As String = "favorite masks loaded"
        Public txt_FavoriteDisplayMasterMask_NotFound As String = " favorite display master mask not found"
        Public txt_FavoriteDisplayDetailMask_NotFound As String = " favorite display detail mask not found"
        Public txt_FavoriteEditMask_NotFound As String = " favorite display edit mask not found"

        Public MsgBoxCSVFile_Written As String = "The file $ was witten."
        Public MsgBoxCSVFile_CountContacts As String = "It includes $ contacts."
    End Class
End Class
