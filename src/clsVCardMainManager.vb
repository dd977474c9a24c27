' Moves contacts between vCard (.vcf) files and clsDataRecordContact records. Loading starts in
' LoadOneVCardOrMultiVCardFile or LoadAllFileInFolderVCard, which empty the temporary contact
' store through clsDataRecordContactPOOMManager. LoadVCardOrMultiVCardFile then parses every card
' with vCardStandardReader, creates one temporary contact per card and fills it through
' VCardToDataRecordContact, which finishes by deriving the FileAs text in
' ManageUpdateSpecialEntryFileAs. Saving walks m_aryLiContactsAll, turns each record into a fresh
' vCard with DataRecordContactToVCard and serializes it with a vCardStandardWriter, either into
' one file or one file per contact through WriteVCard. Dates travel as yyyyMMdd strings and
' categories as one semicolon-joined string, and the two conversion methods are written as mirror
' images so a contact survives a save and reload.
Imports System.IO
Imports InTheHand.PocketOutlook
Imports VcardLibrary

''' <summary>
''' Holds only shared members, so it is used without an instance. Its only shared state is the
''' constants and the split-character array below.
''' </summary>
Public Class clsVCardMainManager
    ''' <summary>
    ''' The same semicolon is hard-coded when VCardToDataRecordContact joins categories, and it is
    ''' the only entry of m_arrayCategoriesSplitChars used when DataRecordContactToVCard splits
    ''' them. All three must agree or categories no longer round-trip.
    ''' </summary>
    Public Const C_CATEGORIES_SEPARATOR As String = ";"
    ''' <summary>
    ''' Shared and mutable. It is passed straight to String.Split in DataRecordContactToVCard, so
    ''' changing its contents changes how every later export splits the category string.
    ''' </summary>
    Public Shared m_arrayCategoriesSplitChars() As Char = New Char() {";"c}

    Public Const C_VCARD_FILE_EXT As String = ".VCF"
    ''' <summary>
    ''' Filter handed to Directory.GetFiles by LoadAllFileInFolderVCard to pick the files to import
    ''' from a folder.
    ''' </summary>
    Public Const C_VCARD_SEARCHPATTERN_FILE_EXT As String = "*.VCF"
    ''' <summary>
    ''' Middle part of every file name made by WriteVCardFilesInFolder. The name is built as folder,
    ''' then a running number, then this text, then the caller's extension.
    ''' </summary>
    Public Const C_VCARD_FILE_NAME_DEFAULT As String = "_ProntoContact"
    ''' <summary>
    ''' Round-trip format for AnniversaryInternString and BirthdayInternString. For example, 5 March
    ''' 1980 is stored as "19800305" and is parsed back with the same pattern under the invariant
    ''' culture.
    ''' </summary>
    Public Const C_DATE_FORMAT_YYYYMMDD As String = "yyyyMMdd"

    ''' <summary>
    ''' Builds a vCard straight from a file path through the library constructor. On any exception
    ''' objVCardPara is not assigned, so the caller keeps whatever reference it passed in and gets
    ''' no error signal.
    ''' </summary>
    Shared Sub LoadOneFileVCard(ByVal filepathandname As String, ByRef objVCardPara As VcardLibrary.vCard)
        Try
            objVCardPara = New VcardLibrary.vCard(filepathandname)
        Catch exep As Exception

        End Try
    End Sub

    ''' <summary>
    ''' This takes the path of one .vcf file, which may hold one or many
    ''' cards. Each card adds a new temporary contact; existing temporary contacts are not cleared
    ''' here, that is left to the callers.
    ''' </summary>
    Shared Sub LoadVCardOrMultiVCardFile(ByVal strFilePath As String)
        ' Any failure here, such as a missing file or a parse error in the reader, ends the method
        ' quietly. Temporary contacts added for cards before the failure stay in the store.
        Try
            'List to hold all vCards that are read in from disk
            Dim livCards As New List(Of vCard)

            ' create the reader as stream
            Dim reader As vCardReader = New vCardStandardReader()
            'Open a StreamReader to the .vcf file.
            Dim tr As TextReader = New StreamReader(strFilePath)
            'Read the .vcf file.
            reader.ReadInto(livCards, tr)


            ' iterate all the cards read
            Dim livCardsRuns As vCard
            ' Reused for each card. It refers to the temporary record most recently created by
            ' ContactTempAddNew.
            Dim objRecordContactRuns As clsDataRecordContact
            For Each livCardsRuns In livCards
                ' Both event-log types are declared inside the loop, so each card starts again
                ' from INFORMATIONAL before being passed ByRef-style into ContactTempAddNew.
                Dim oDataRecordTempType As eventlogTypeEnum = eventlogTypeEnum.INFORMATIONAL
                Dim oContactAllType As eventlogTypeEnum = eventlogTypeEnum.INFORMATIONAL
                ' Every leading optional argument is left out. The call both adds a new temporary
                ' contact to the store and returns it for filling.
                objRecordContactRuns = clsDataRecordContactPOOMManager.ContactTempAddNew(, , , , , oDataRecordTempType, oContactAllType)
                ' Runs on the still-empty record, before VCardToDataRecordContact copies the
                ' card's fields into it.
                clsDataRecordContactPOOMManager.FactorySetContactCompleteAndResetLoading(objRecordContactRuns)
                VCardToDataRecordContact(livCardsRuns, objRecordContactRuns)
            Next


            'Close the StreamReader.
            tr.Close()
            'Dispose of the StreamReader.
            Try
                ' Close has already run. The nested Try keeps an error from Dispose from aborting
                ' the method after all cards were processed.
                tr.Dispose()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
    End Sub

    'single file is just called for one file; clear all existing temporary contacts before loading additional file contacts
    Shared Sub LoadOneVCardOrMultiVCardFile(ByVal strFilePath As String)
        ' If ContactTempDeleteAll throws, the file is not read at all and the method returns
        ' quietly.
        Try
            'clear temporary contacts before loading the next file to read the file contents
            clsDataRecordContactPOOMManager.ContactTempDeleteAll()
            ' The store now holds only the cards of this one file, because
            ' LoadVCardOrMultiVCardFile itself never clears anything.
            LoadVCardOrMultiVCardFile(strFilePath)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Imports every matching file in one folder into a single freshly cleared temporary store.
    ''' </summary>
    Shared Sub LoadAllFileInFolderVCard(ByVal strFolderpath As String)
        Try
            Dim filePaths As String()
            ' A missing folder returns before the store is cleared, so the temporary contacts from
            ' any earlier load remain untouched.
            If System.IO.Directory.Exists(strFolderpath) = False Then
                Return
            End If

            ' Searches only the top level of the folder. The order of the returned paths is not
            ' guaranteed, so the order of imported contacts can vary.
            filePaths = Directory.GetFiles(strFolderpath, C_VCARD_SEARCHPATTERN_FILE_EXT)

            'clear temporary contacts before loading the next file to read the file contents
            clsDataRecordContactPOOMManager.ContactTempDeleteAll()

            ' Each file adds its cards on top of those from earlier files. A file that fails stops
            ' only itself, because LoadVCardOrMultiVCardFile absorbs its own exceptions.
            Dim strFilePathRuns As String
            For Each strFilePathRuns In filePaths
                LoadVCardOrMultiVCardFile(strFilePathRuns)
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when opening, flushing or closing the stream throws. A serialization
    ''' error inside the inner Try is swallowed, so the result stays True even though the file may
    ''' then be empty or partial.
    ''' </summary>
    Shared Function WriteVCard(ByVal filepathandname As String, ByVal objVCardPara As vCard) As Boolean
        WriteVCard = True
        Try
            ' StreamWriter with only a path replaces any existing file of that name rather than
            ' appending to it.
            Dim w As StreamWriter = New StreamWriter(filepathandname)
            Try
                Dim writer As vCardStandardWriter = New vCardStandardWriter()
                ' to tweek some of the options when you serialize the vCard - default looks good though
                writer.EmbedInternetImages = False
                writer.EmbedLocalImages = True
                writer.Options = vCardStandardWriterOptions.IgnoreCommas

                ' serialize each card into the writer stream
                writer.Write(objVCardPara, w)

            Catch ex As Exception

            End Try

            ' Flush and Close run even after a caught serialization error, so whatever was written
            ' reaches the file.
            w.Flush()
            w.Close()
            Try
                w.Dispose()
            Catch ex As Exception

            End Try
        Catch exep As Exception
            WriteVCard = False
        End Try
    End Function

    ''' <summary>
    ''' Writes every contact of m_aryLiContactsAll into one file, in list order, converting each
    ''' through DataRecordContactToVCard. An exception anywhere returns False.
    ''' </summary>
    Shared Function WriteAllVCardsInOneFile(ByVal objclsContactsTemp As clsDataRecordContactPOOMManager.clsContactsAll, ByVal filepathandname As String, ByVal strContactSelectionTyp As String, ByRef intContactsWrittenCount As Integer) As Boolean
        WriteAllVCardsInOneFile = True
        Try
            Dim writer As vCardStandardWriter = New vCardStandardWriter()
            Dim w As StreamWriter = New StreamWriter(filepathandname)
            ' The running count stays separate from the ByRef result, so the caller sees either 0
            ' or the full total, never a partial count.
            Dim intContactsRunCount As Integer = 0
            intContactsWrittenCount = 0
            ' to tweek some of the options when you serialize the vCard - default looks good though
            writer.EmbedInternetImages = False
            writer.EmbedLocalImages = True
            writer.Options = vCardStandardWriterOptions.IgnoreCommas

            Dim objResultvCard As vCard
            ' A fresh vCard per record is needed because DataRecordContactToVCard adds to the
            ' card's collections. Reusing one card would pile earlier contacts' addresses and
            ' phones into later ones.
            For Each objResultRecordContactRunns As clsDataRecordContact In objclsContactsTemp.m_aryLiContactsAll
                objResultvCard = New vCard()
                DataRecordContactToVCard(objResultRecordContactRunns, objResultvCard)
                intContactsRunCount = intContactsRunCount + 1
                ' serialize each card into the writer stream
                writer.Write(objResultvCard, w)
            Next
            ' Reached only if every card serialized. If the loop throws, intContactsWrittenCount
            ' stays 0 and the function returns False, although earlier cards may already be in the
            ' stream.
            intContactsWrittenCount = intContactsRunCount

            w.Flush()
            w.Close()
            Try
                w.Dispose()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            WriteAllVCardsInOneFile = False
        End Try
    End Function

    ''' <summary>
    ''' Writes one file per contact into a folder. strFileExtTyp is appended directly after
    ''' C_VCARD_FILE_NAME_DEFAULT with no separator, so it must carry its own dot, as
    ''' C_VCARD_FILE_EXT does.
    ''' </summary>
    Shared Function WriteVCardFilesInFolder(ByVal objclsContactsTemp As clsDataRecordContactPOOMManager.clsContactsAll, ByVal filepath As String, ByVal strFileExtTyp As String, ByVal strContactSelectionTyp As String, ByRef intContactsWrittenCount As Integer) As Boolean
        WriteVCardFilesInFolder = True
        Try
            intContactsWrittenCount = 0
            Dim intContactsRunCount As Integer = 0
            Dim strFileNumber As String = ""
            Dim strFilePathAndName As String = ""

            ' Makes the folder path end in a backslash before names are appended. For example,
            ' "\Temp" becomes "\Temp\".
            If filepath.EndsWith("\") = False Then
                filepath = filepath & "\"
            End If

            ' The contact count is replaced by its number of digits, which becomes the width for
            ' the running file number. For example, 9 contacts give width 1, 10 give 2, and 250
            ' give 3.
            Dim intContactNumberLoopLength As Integer = objclsContactsTemp.m_aryLiContactsAll.Count
            intContactNumberLoopLength = intContactNumberLoopLength.ToString.Length


            Dim objResultvCard As vCard
            For Each objResultRecordContactRunns As clsDataRecordContact In objclsContactsTemp.m_aryLiContactsAll
                objResultvCard = New vCard()
                DataRecordContactToVCard(objResultRecordContactRunns, objResultvCard)

                ' The number starts at 1 and follows list order. For the 7th of 250 contacts, the
                ' name is the folder, then the number string from
                ' GetNumberAsStringWithLeadingZeros(7, 3), then "_ProntoContact", then the
                ' extension.
                intContactsRunCount = intContactsRunCount + 1
                strFileNumber = clsContactUtility.GetNumberAsStringWithLeadingZeros(intContactsRunCount, intContactNumberLoopLength)
                strFilePathAndName = filepath & strFileNumber & C_VCARD_FILE_NAME_DEFAULT & strFileExtTyp
                ' serialize each card into one file in the writer stream
                If WriteVCard(strFilePathAndName, objResultvCard) = False Then
                    WriteVCardFilesInFolder = False
                End If
            Next
            ' Counts every contact attempted, including those whose WriteVCard returned False, so
            ' it can be higher than the number of files actually written.
            intContactsWrittenCount = intContactsRunCount

        Catch ex As Exception
            WriteVCardFilesInFolder = False
        End Try
    End Function

    ''' <summary>
    ''' Writes a list of ready-made vCards into one file. Every element must be a vCard. Otherwise
    ''' the For Each conversion throws, the handler swallows it, and the file keeps only the cards
    ''' before that element.
    ''' </summary>
    Shared Sub WriteAllVCards(ByVal filepathandname As String, ByVal aryLivCards As ArrayList)
        Try
            Dim writer As vCardStandardWriter = New vCardStandardWriter()
            Dim w As StreamWriter = New StreamWriter(filepathandname)

            ' to tweek some of the options when you serialize the vCard - default looks good though
            writer.EmbedInternetImages = False
            writer.EmbedLocalImages = True
            writer.Options = vCardStandardWriterOptions.IgnoreCommas

            Dim objResultvCard As vCard
            For Each objResultvCard In aryLivCards
                ' serialize each card into the writer stream
                writer.Write(objResultvCard, w)
            Next

            w.Flush()
            w.Close()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Copies a parsed card onto a record, overwriting scalar fields. The phone-slot checks call
    ''' .Length on the record's phone strings, so those fields must already be non-Nothing strings.
    ''' Otherwise the outer handler ends the whole copy, and FileAs is not derived.
    ''' </summary>
    Shared Sub VCardToDataRecordContact(ByVal objVCardPara As VcardLibrary.vCard, ByRef objDataRecordContactPara As clsDataRecordContact)
        Try
            With objDataRecordContactPara
                ' Only a present date is copied. Converting it to yyyyMMdd is what lets
                ' DataRecordContactToVCard parse it back with ParseExact.
                If objVCardPara.Anniversary.HasValue = True Then
                    If objVCardPara.Anniversary.HasValue Then
                        .AnniversaryInternString = objVCardPara.Anniversary.Value.ToString(C_DATE_FORMAT_YYYYMMDD)
                    End If
                End If

                .AssistantName = objVCardPara.AssistantName

                If objVCardPara.BirthDate.HasValue = True Then
                    If objVCardPara.BirthDate.HasValue Then
                        .BirthdayInternString = objVCardPara.BirthDate.Value.ToString(C_DATE_FORMAT_YYYYMMDD)
                    End If
                End If

                ' Only the first note becomes Body, and any further notes are dropped. The nested
                ' Try keeps a failure here from skipping the fields that follow.
                Try
                    If objVCardPara.Notes Is Nothing = False Then
                        If objVCardPara.Notes.Count > 0 Then
                            .Body = objVCardPara.Notes(0).Text
                        End If
                    End If
                Catch exep_Notes As Exception
                End Try


                ' Uses the first address flagged as work and ignores later work addresses.
                ' ExtendedAddress goes into OfficeLocation, which the writer sends back to the
                ' same place.
                If objVCardPara.DeliveryAddresses Is Nothing = False Then
                    Dim objDeliveryAddressLoop As vCardDeliveryAddress
                    For Each objDeliveryAddressLoop In objVCardPara.DeliveryAddresses
                        If objDeliveryAddressLoop.IsWork = True Then
                            .OfficeLocation = objDeliveryAddressLoop.ExtendedAddress
                            .BusinessAddressCity = objDeliveryAddressLoop.City
                            .BusinessAddressCountry = objDeliveryAddressLoop.Country
                            .BusinessAddressPostalCode = objDeliveryAddressLoop.PostalCode
                            .BusinessAddressState = objDeliveryAddressLoop.Region
                            .BusinessAddressStreet = objDeliveryAddressLoop.Street
                            Exit For
                        End If
                    Next
                End If


                ' Appends each category plus ";" to whatever .Categories already holds, then cuts
                ' the last character. For example, "Work" and "Golf" give "Work;Golf;", which is
                ' trimmed to "Work;Golf".
                If objVCardPara.Categories Is Nothing = False Then
                    Dim objCategoriesLoop As String
                    For Each objCategoriesLoop In objVCardPara.Categories
                        .Categories = .Categories & objCategoriesLoop & ";"
                    Next
                    ' The trim is guarded by Count so an empty category list does not call Remove
                    ' on a string with nothing appended.
                    If objVCardPara.Categories.Count > 0 Then
                        .Categories = .Categories.Remove(.Categories.Length - 1, 1)
                    End If

                End If

                .Children = objVCardPara.Child
                .CompanyName = objVCardPara.Organization
                .Department = objVCardPara.Department

                ' Email addresses are assigned by position. The first three fill Email1 to Email3,
                ' and any further addresses are ignored even though intCount keeps rising.
                If objVCardPara.EmailAddresses Is Nothing = False Then
                    Dim objEmailAddressLoop As vCardEmailAddress
                    Dim intCount As Integer = 1
                    For Each objEmailAddressLoop In objVCardPara.EmailAddresses
                        If intCount = 1 Then
                            .Email1Address = objEmailAddressLoop.Address
                        End If
                        If intCount = 2 Then
                            .Email2Address = objEmailAddressLoop.Address
                        End If
                        If intCount = 3 Then
                            .Email3Address = objEmailAddressLoop.Address
                        End If
                        intCount = intCount + 1
                    Next
                End If


                .FirstName = objVCardPara.GivenName

                ' A separate pass, so one address flagged both work and home fills both the
                ' business and the home fields.
                If objVCardPara.DeliveryAddresses Is Nothing = False Then
                    Dim objDeliveryAddressLoop As vCardDeliveryAddress
                    For Each objDeliveryAddressLoop In objVCardPara.DeliveryAddresses
                        If objDeliveryAddressLoop.IsHome = True Then
                            .HomeAddressCity = objDeliveryAddressLoop.City
                            .HomeAddressCountry = objDeliveryAddressLoop.Country
                            .HomeAddressPostalCode = objDeliveryAddressLoop.PostalCode
                            .HomeAddressState = objDeliveryAddressLoop.Region
                            .HomeAddressStreet = objDeliveryAddressLoop.Street
                            Exit For
                        End If
                    Next
                End If


                ' The vCard Title becomes JobTitle, while the name prefix such as "Dr." goes to
                ' the record's Title field further down. The writer reverses both mappings.
                .JobTitle = objVCardPara.Title
                .LastName = objVCardPara.FamilyName
                .MiddleName = objVCardPara.AdditionalNames

                ' Postal addresses fill the record's Other address, matching the Postal type the
                ' writer gives the Other address.
                If objVCardPara.DeliveryAddresses Is Nothing = False Then
                    Dim objDeliveryAddressLoop As vCardDeliveryAddress
                    For Each objDeliveryAddressLoop In objVCardPara.DeliveryAddresses
                        If objDeliveryAddressLoop.IsPostal = True Then
                            .OtherAddressCity = objDeliveryAddressLoop.City
                            .OtherAddressCountry = objDeliveryAddressLoop.Country
                            .OtherAddressPostalCode = objDeliveryAddressLoop.PostalCode
                            .OtherAddressState = objDeliveryAddressLoop.Region
                            .OtherAddressStreet = objDeliveryAddressLoop.Street
                            Exit For
                        End If
                    Next
                End If

                .Spouse = objVCardPara.SpouseName
                .Suffix = objVCardPara.NameSuffix
                .Title = objVCardPara.NamePrefix

                ' Copied without checks, so a card without an id overwrites any existing
                ' UIDInternString with the card's value.
                .UIDInternString = objVCardPara.UniqueId
                If objVCardPara.RevisionDate.HasValue = True Then
                    If objVCardPara.RevisionDate.HasValue Then
                        ' The revision date is turned into the record's string form by
                        ' GetRevisionTimestamp. DataRecordContactToVCard reads it back through
                        ' ParseRevisionTimestamp.
                        .UpdateTimestampInternString = clsDataRecordContactHelper.GetRevisionTimestamp(objVCardPara.RevisionDate.Value)
                    End If
                End If


                ' Only a non-empty list is searched, through GetFirstChoice with the Default type.
                ' The writer always exports the page as a Work website.
                If objVCardPara.Websites Is Nothing = False Then
                    If objVCardPara.Websites.Count > 0 Then
                        .WebPage = objVCardPara.Websites.GetFirstChoice(vCardWebsiteTypes.Default).Url
                    End If
                End If


                ' Each phone fills the first free slot it qualifies for, and a slot counts as free
                ' while its string is empty. A number that matches no free slot is dropped.
                If objVCardPara.Phones Is Nothing = False Then
                    Dim objPhoneLoop As vCardPhone
                    For Each objPhoneLoop In objVCardPara.Phones

                        ' The type must equal WorkVoice exactly. The first such number fills
                        ' BusinessTelephoneNumber and the second fills Business2TelephoneNumber. A
                        ' third is not stopped here and goes on into the checks below.
                        If objPhoneLoop.PhoneType = vCardPhoneTypes.WorkVoice Then
                            If .BusinessTelephoneNumber.Length = 0 Then
                                .BusinessTelephoneNumber = objPhoneLoop.FullNumber
                                Continue For
                            End If
                            If .Business2TelephoneNumber.Length = 0 Then
                                .Business2TelephoneNumber = objPhoneLoop.FullNumber
                                Continue For
                            End If
                        End If

                        ' The fax and car checks form one ElseIf chain. A work fax arriving when
                        ' BusinessFaxNumber is already set is not caught here and continues into
                        ' the Else branch.
                        If objPhoneLoop.PhoneType = vCardPhoneTypes.WorkFax _
                            AndAlso .BusinessFaxNumber.Length = 0 Then
                            .BusinessFaxNumber = objPhoneLoop.FullNumber

                        ElseIf objPhoneLoop.IsCar = True AndAlso .CarTelephoneNumber.Length = 0 Then
                            .CarTelephoneNumber = objPhoneLoop.FullNumber

                        Else
                            ' A home number marked as voice only ever fills HomeTelephoneNumber.
                            ' Once that slot is taken, a second home voice number does not drop
                            ' into Home2TelephoneNumber; it falls through to the fax, cellular and
                            ' pager checks below. Only a home number without the voice and the fax
                            ' flag is placed in Home2TelephoneNumber.
                            If objPhoneLoop.IsHome = True Then
                                If objPhoneLoop.IsVoice = True Then
                                    If .HomeTelephoneNumber.Length = 0 Then
                                        .HomeTelephoneNumber = objPhoneLoop.FullNumber
                                        Continue For
                                    End If
                                ElseIf objPhoneLoop.IsFax = False AndAlso .Home2TelephoneNumber.Length = 0 Then
                                    .Home2TelephoneNumber = objPhoneLoop.FullNumber
                                    Continue For
                                End If
                            End If

                            ' Any phone reaching this point with the fax flag can fill
                            ' HomeFaxNumber, not only one flagged as home. The cellular and pager
                            ' checks then apply only if that first check failed.
                            If objPhoneLoop.IsFax = True AndAlso .HomeFaxNumber.Length = 0 Then
                                .HomeFaxNumber = objPhoneLoop.FullNumber

                            ElseIf objPhoneLoop.IsCellular = True AndAlso .MobileTelephoneNumber.Length = 0 Then
                                .MobileTelephoneNumber = objPhoneLoop.FullNumber

                            ElseIf objPhoneLoop.IsPager = True AndAlso .PagerNumber.Length = 0 Then
                                .PagerNumber = objPhoneLoop.FullNumber

                            End If
                        End If

                    Next
                End If


                ' The library keeps assistant and radio numbers in the separate PhonesMS list. The
                ' two Ifs are independent, so one entry carrying both flags can fill both slots.
                If objVCardPara.PhonesMS Is Nothing = False Then
                    Dim objPhoneMSLoop As vCardPhoneMS
                    For Each objPhoneMSLoop In objVCardPara.PhonesMS

                        If objPhoneMSLoop.IsAssistant = True AndAlso .AssistantTelephoneNumber.Length = 0 Then
                            .AssistantTelephoneNumber = objPhoneMSLoop.FullNumber
                        End If

                        If objPhoneMSLoop.IsRadio = True AndAlso .RadioTelephoneNumber.Length = 0 Then
                            .RadioTelephoneNumber = objPhoneMSLoop.FullNumber
                        End If


                    Next
                End If
            End With
            ' Runs after every field is copied, so FileAs is built from the final name and company
            ' values.
            ManageUpdateSpecialEntryFileAs(objDataRecordContactPara)
        Catch exep As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Builds the display-order name. LastName and FirstName give "Smith, John", and LastName alone
    ''' gives "Smith". Without a last name CompanyName is used even when FirstName is set. An
    ''' exception, such as from a Nothing name string, leaves FileAsIntern unchanged.
    ''' </summary>
    Shared Sub ManageUpdateSpecialEntryFileAs(ByRef objDataRecordContactPara As clsDataRecordContact)
        Try
            Dim strFileAs As String = ""
            If objDataRecordContactPara.LastName.Length > 0 Then
                If objDataRecordContactPara.FirstName.Length > 0 Then
                    strFileAs = objDataRecordContactPara.LastName & ", " & objDataRecordContactPara.FirstName
                Else
                    strFileAs = objDataRecordContactPara.LastName
                End If
            Else
                strFileAs = objDataRecordContactPara.CompanyName
            End If
            objDataRecordContactPara.FileAsIntern = strFileAs
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Fills a vCard from a record, copying only non-empty fields so empty ones leave the card's
    ''' defaults. Each field has its own Try, so one bad value skips only that field. Collections
    ''' are added to, never cleared, which is why callers pass a new vCard each time.
    ''' </summary>
    Shared Sub DataRecordContactToVCard(ByVal objDataRecordContactPara As clsDataRecordContact, ByRef objVCardPara As VcardLibrary.vCard)
        Try
            With objDataRecordContactPara
                Try
                    If .AnniversaryInternString.Length > 0 Then
                        ' ParseExact with the invariant culture turns "19800305" into 5 March
                        ' 1980. A string in any other shape throws, is caught, and leaves
                        ' Anniversary unset.
                        objVCardPara.Anniversary = DateTime.ParseExact(.AnniversaryInternString, C_DATE_FORMAT_YYYYMMDD, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                Catch exep_AnniversaryInternString As Exception
                End Try

                Try
                    If .AssistantName.Length > 0 Then
                        objVCardPara.AssistantName = .AssistantName
                    End If
                Catch exep_AssistantName As Exception
                End Try

                Try
                    If .BirthdayInternString.Length > 0 Then
                        objVCardPara.BirthDate = DateTime.ParseExact(.BirthdayInternString, C_DATE_FORMAT_YYYYMMDD, System.Globalization.CultureInfo.InvariantCulture)
                    End If
                Catch exep_BirthdayInternString As Exception
                End Try

                Try
                    If .Body.Length > 0 Then
                        ' The whole Body becomes one note, the same note the reader later takes as
                        ' the first.
                        Dim vNote As vCardNote = New vCardNote(.Body)
                        objVCardPara.Notes.Add(vNote)
                    End If
                Catch exep_Body As Exception
                End Try


                Try
                    ' The work address is added only if at least one part is non-empty. For
                    ' example, a record with only BusinessAddressCity set gives intPropCount 1, so
                    ' the address is added with just the city.
                    Dim DeliveryAddressObjTmp As vCardDeliveryAddress = New vCardDeliveryAddress()
                    Dim intPropCount As Integer = 0
                    DeliveryAddressObjTmp.AddressType = vCardDeliveryAddressTypes.Work
                    If .OfficeLocation.Length > 0 Then
                        DeliveryAddressObjTmp.ExtendedAddress = .OfficeLocation
                        intPropCount = intPropCount + 1
                    End If
                    If .BusinessAddressCity.Length > 0 Then
                        DeliveryAddressObjTmp.City = .BusinessAddressCity
                        intPropCount = intPropCount + 1
                    End If
                    If .BusinessAddressCountry.Length > 0 Then
                        DeliveryAddressObjTmp.Country = .BusinessAddressCountry
                        intPropCount = intPropCount + 1
                    End If
                    If .BusinessAddressPostalCode.Length > 0 Then
                        DeliveryAddressObjTmp.PostalCode = .BusinessAddressPostalCode
                        intPropCount = intPropCount + 1
                    End If
                    If .BusinessAddressState.Length > 0 Then
                        DeliveryAddressObjTmp.Region = .BusinessAddressState
                        intPropCount = intPropCount + 1
                    End If
                    If .BusinessAddressStreet.Length > 0 Then
                        DeliveryAddressObjTmp.Street = .BusinessAddressStreet
                        intPropCount = intPropCount + 1
                    End If
                    If intPropCount > 0 Then
                        objVCardPara.DeliveryAddresses.Add(DeliveryAddressObjTmp)
                    End If
                Catch exep_AddressBusiness As Exception
                End Try

                Try
                    ' String.Split keeps empty pieces. "Work;Golf" gives two categories, while
                    ' "Work;;Golf" or a trailing ";" also adds an empty category to the card.
                    If .Categories.Length > 0 Then
                        Dim arrCategories() As String
                        arrCategories = .Categories.Split(m_arrayCategoriesSplitChars)
                        Dim strRunns As String
                        For Each strRunns In arrCategories
                            objVCardPara.Categories.Add(strRunns)
                        Next
                    End If
                Catch exep_Categories As Exception
                End Try

                Try
                    If .Children.Length > 0 Then
                        objVCardPara.Child = .Children
                    End If
                Catch exep_Children As Exception
                End Try


                Try
                    If .CompanyName.Length > 0 Then
                        objVCardPara.Organization = .CompanyName
                    End If
                Catch exep_CompanyName As Exception
                End Try


                Try
                    If .Department.Length > 0 Then
                        objVCardPara.Department = .Department
                    End If
                Catch exep_Department As Exception
                End Try


                Try
                    ' intEmailCount counts only non-empty addresses, so the first filled slot is
                    ' marked preferred even if it is Email2. For example, with Email1 empty and
                    ' Email2 and Email3 set, Email2 gets count 1 and is preferred, and Email3 gets
                    ' count 2 and is not.
                    Dim intEmailCount As Integer = 0
                    If .Email1Address.Length > 0 Then
                        Dim EmailAddressObjTmp1 As vCardEmailAddress = New vCardEmailAddress()
                        intEmailCount = intEmailCount + 1
                        EmailAddressObjTmp1.Address = .Email1Address
                        EmailAddressObjTmp1.EmailType = vCardEmailAddressType.Internet
                        If intEmailCount = 1 Then
                            EmailAddressObjTmp1.IsPreferred = True
                        Else
                            EmailAddressObjTmp1.IsPreferred = False
                        End If
                        objVCardPara.EmailAddresses.Add(EmailAddressObjTmp1)
                    End If
                    If .Email2Address.Length > 0 Then
                        Dim EmailAddressObjTmp2 As vCardEmailAddress = New vCardEmailAddress()
                        intEmailCount = intEmailCount + 1
                        EmailAddressObjTmp2.Address = .Email2Address
                        EmailAddressObjTmp2.EmailType = vCardEmailAddressType.Internet
                        If intEmailCount = 1 Then
                            EmailAddressObjTmp2.IsPreferred = True
                        Else
                            EmailAddressObjTmp2.IsPreferred = False
                        End If
                        objVCardPara.EmailAddresses.Add(EmailAddressObjTmp2)
                    End If
                    If .Email3Address.Length > 0 Then
                        Dim EmailAddressObjTmp3 As vCardEmailAddress = New vCardEmailAddress()
                        intEmailCount = intEmailCount + 1
                        EmailAddressObjTmp3.Address = .Email3Address
                        EmailAddressObjTmp3.EmailType = vCardEmailAddressType.Internet
                        If intEmailCount = 1 Then
                            EmailAddressObjTmp3.IsPreferred = True
                        Else
                            EmailAddressObjTmp3.IsPreferred = False
                        End If
                        objVCardPara.EmailAddresses.Add(EmailAddressObjTmp3)
                    End If
                Catch exep_Email As Exception
                End Try


                Try
                    If .FirstName.Length > 0 Then
                        objVCardPara.GivenName = .FirstName
                    End If
                Catch exep_FirstName As Exception
                End Try


                Try
                    Dim DeliveryAddressObjTmp As vCardDeliveryAddress = New vCardDeliveryAddress()
                    Dim intPropCount As Integer = 0
                    ' Typed Home so the reader's IsHome pass puts these parts back into the home
                    ' fields.
                    DeliveryAddressObjTmp.AddressType = vCardDeliveryAddressTypes.Home
                    If .HomeAddressCity.Length > 0 Then
                        DeliveryAddressObjTmp.City = .HomeAddressCity
                        intPropCount = intPropCount + 1
                    End If
                    If .HomeAddressCountry.Length > 0 Then
                        DeliveryAddressObjTmp.Country = .HomeAddressCountry
                        intPropCount = intPropCount + 1
                    End If
                    If .HomeAddressPostalCode.Length > 0 Then
                        DeliveryAddressObjTmp.PostalCode = .HomeAddressPostalCode
                        intPropCount = intPropCount + 1
                    End If
                    If .HomeAddressState.Length > 0 Then
                        DeliveryAddressObjTmp.Region = .HomeAddressState
                        intPropCount = intPropCount + 1
                    End If
                    If .HomeAddressStreet.Length > 0 Then
                        DeliveryAddressObjTmp.Street = .HomeAddressStreet
                        intPropCount = intPropCount + 1
                    End If
                    If intPropCount > 0 Then
                        objVCardPara.DeliveryAddresses.Add(DeliveryAddressObjTmp)
                    End If
                Catch exep_AddressHome As Exception
                End Try


                Try
                    If .JobTitle.Length > 0 Then
                        objVCardPara.Title = .JobTitle
                    End If
                Catch exep_JobTitle As Exception
                End Try

                Try
                    If .LastName.Length > 0 Then
                        objVCardPara.FamilyName = .LastName
                    End If
                Catch exep_LastName As Exception
                End Try

                Try
                    If .MiddleName.Length > 0 Then
                        objVCardPara.AdditionalNames = .MiddleName
                    End If
                Catch exep_MiddleName As Exception
                End Try

                Try
                    Dim DeliveryAddressObjTmp As vCardDeliveryAddress = New vCardDeliveryAddress()
                    Dim intPropCount As Integer = 0
                    ' The Other address is written as Postal, which the reader's IsPostal pass
                    ' maps back to the Other fields.
                    DeliveryAddressObjTmp.AddressType = vCardDeliveryAddressTypes.Postal
                    If .OtherAddressCity.Length > 0 Then
                        DeliveryAddressObjTmp.City = .OtherAddressCity
                        intPropCount = intPropCount + 1
                    End If
                    If .OtherAddressCountry.Length > 0 Then
                        DeliveryAddressObjTmp.Country = .OtherAddressCountry
                        intPropCount = intPropCount + 1
                    End If
                    If .OtherAddressPostalCode.Length > 0 Then
                        DeliveryAddressObjTmp.PostalCode = .OtherAddressPostalCode
                        intPropCount = intPropCount + 1
                    End If
                    If .OtherAddressState.Length > 0 Then
                        DeliveryAddressObjTmp.Region = .OtherAddressState
                        intPropCount = intPropCount + 1
                    End If
                    If .OtherAddressStreet.Length > 0 Then
                        DeliveryAddressObjTmp.Street = .OtherAddressStreet
                        intPropCount = intPropCount + 1
                    End If
                    If intPropCount > 0 Then
                        objVCardPara.DeliveryAddresses.Add(DeliveryAddressObjTmp)
                    End If
                Catch exep_AddressOther As Exception
                End Try


                Try
                    If .Spouse.Length > 0 Then
                        objVCardPara.SpouseName = .Spouse
                    End If
                Catch exep_Spouse As Exception
                End Try

                Try
                    If .Suffix.Length > 0 Then
                        objVCardPara.NameSuffix = .Suffix
                    End If
                Catch exep_Suffix As Exception
                End Try

                ' The record's Title holds the name prefix, which is the reverse of the reader's
                ' NamePrefix-to-Title mapping. The job title went out earlier through JobTitle.
                Try
                    If .Title.Length > 0 Then
                        objVCardPara.NamePrefix = .Title
                    End If
                Catch exep_Title As Exception
                End Try

                Try
                    If .UIDInternString.Length > 0 Then
                        objVCardPara.UniqueId = .UIDInternString
                    End If
                Catch exep_UIDInternString As Exception
                End Try

                Try
                    If .UpdateTimestampInternString.Length > 0 Then
                        ' If ParseRevisionTimestamp throws on an unreadable string, the card
                        ' simply has no revision date.
                        objVCardPara.RevisionDate = clsDataRecordContactHelper.ParseRevisionTimestamp(.UpdateTimestampInternString)
                    End If
                Catch exep_UpdateTimestampInternString As Exception
                End Try

                Try
                    If .WebPage.Length > 0 Then
                        Dim WebsiteObj As vCardWebsite = New vCardWebsite()
                        WebsiteObj.Url = .WebPage
                        ' Always typed Work, whatever kind of page the record held.
                        WebsiteObj.WebsiteType = vCardWebsiteTypes.Work
                        objVCardPara.Websites.Add(WebsiteObj)
                    End If
                Catch exep_WebLink As Exception
                End Try

                ' Business numbers are added in slot order as WorkVoice. Because the reader gives
                ' the first WorkVoice number to BusinessTelephoneNumber, the two business numbers
                ' keep their places on reload.
                Try
                    If .BusinessTelephoneNumber.Length > 0 Then
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.BusinessTelephoneNumber, vCardPhoneTypes.WorkVoice)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .Business2TelephoneNumber.Length > 0 Then
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.Business2TelephoneNumber, vCardPhoneTypes.WorkVoice)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .BusinessFaxNumber.Length > 0 Then
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.BusinessFaxNumber, vCardPhoneTypes.WorkFax)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .CarTelephoneNumber.Length > 0 Then
                        ' Car is combined with Voice in the type flags. The reader picks car
                        ' numbers by the car flag alone.
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.CarTelephoneNumber, vCardPhoneTypes.Car Or vCardPhoneTypes.Voice)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .HomeTelephoneNumber.Length > 0 Then
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.HomeTelephoneNumber, vCardPhoneTypes.HomeVoice)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .Home2TelephoneNumber.Length > 0 Then
                        ' Home2 is written with the Home flag only, without Voice or Fax. That is
                        ' exactly the case the reader sends to Home2TelephoneNumber, so it does
                        ' not collide with the main home number.
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.Home2TelephoneNumber, vCardPhoneTypes.Home)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .HomeFaxNumber.Length > 0 Then
                        ' Home combined with Fax. The reader's fax check in the Else branch places
                        ' it back into HomeFaxNumber.
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.HomeFaxNumber, vCardPhoneTypes.Home Or vCardPhoneTypes.Fax)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .MobileTelephoneNumber.Length > 0 Then
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.MobileTelephoneNumber, vCardPhoneTypes.CellularVoice)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .PagerNumber.Length > 0 Then
                        Dim objPhoneTmp As vCardPhone = New vCardPhone(.PagerNumber, vCardPhoneTypes.Pager Or vCardPhoneTypes.Voice)
                        objVCardPara.Phones.Add(objPhoneTmp)
                    End If
                Catch ex As Exception
                End Try


                ' Assistant and radio numbers go into PhonesMS rather than Phones, matching the
                ' list the reader scans for them.
                Try
                    If .AssistantTelephoneNumber.Length > 0 Then
                        Dim objPhoneMSTmp As vCardPhoneMS = New vCardPhoneMS(.AssistantTelephoneNumber, vCardPhoneMSTypes.Assistant)
                        objVCardPara.PhonesMS.Add(objPhoneMSTmp)
                    End If
                Catch ex As Exception
                End Try

                Try
                    If .RadioTelephoneNumber.Length > 0 Then
                        Dim objPhoneMSTmp As vCardPhoneMS = New vCardPhoneMS(.RadioTelephoneNumber, vCardPhoneMSTypes.Radio)
                        objVCardPara.PhonesMS.Add(objPhoneMSTmp)
                    End If
                Catch ex As Exception
                End Try
            End With
        Catch ex As Exception

        End Try
    End Sub
End Class
