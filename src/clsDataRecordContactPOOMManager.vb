' Moves contact data both ways between Pocket Outlook Contact objects and clsDataRecordContact
' records held in one shared, XML-serializable list. ContactsTemp_AddCurrentPoomItem appends a new
' record built from a Contact, and FillCurrentPoomItemsWithDataRecordContact writes the record at
' a given list index back onto a Contact. Dates are stored as invariant yyyyMMdd strings, with an
' empty string for an unset date. The note body passes through the body helpers. The web page is
' kept as a plain string and turned into an http address before it becomes a Uri again. The shared
' list lasts across calls until ContactTempDeleteAll clears it, so the index used when filling is
' a position in whatever the list holds at that moment.
Imports System

Imports InTheHand.WindowsMobile.PocketOutlook
Imports System.Globalization

Public Class clsDataRecordContactPOOMManager

    ''' <summary>
    ''' Both directions use this pattern with the invariant culture, so a stored date is always
    ''' eight digits (four for the year, two for the month, two for the day) whatever the device's
    ''' regional settings, and ParseExact accepts only that shape.
    ''' </summary>
    Public Const C_DATE_FORMAT_YYYYMMDD As String = "yyyyMMdd"

    ''' <summary>
    ''' Serializes with Pronto_Contacts as the root element and each list entry written as a contact
    ''' element.
    ''' </summary>
    <System.Serializable(), _
     System.Xml.Serialization.XmlRootAttribute("Pronto_Contacts"), _
     System.Xml.Serialization.XmlInclude(GetType(clsDataRecordContact))> _
    Public Class clsContactsAll
        ''' <summary>
        ''' XmlSerializer needs a public parameterless constructor to create the object when
        ''' deserialising.
        ''' </summary>
        Public Sub New()
        End Sub

        <System.Xml.Serialization.XmlElement(GetType(clsDataRecordContact), ElementName:="contact")> _
        Public m_aryLiContactsAll As New System.Collections.Generic.List(Of clsDataRecordContact)
    End Class

    ''' <summary>
    ''' Shared by every method in this class: records added by ContactTempAddNew stay here until
    ''' ContactTempDeleteAll, and the fill method reads from it by index.
    ''' </summary>
    Public Shared m_objclsContactsTemp As New clsContactsAll 'this object stores the cotact data until we deserialise and use it 

#Region "ContactsTemp array and properties"
    ''' <summary>
    ''' Creates a reset record and gives it an ID equal to the list count before adding, which is
    ''' its zero-based position. It then appends the record and returns the same instance so the
    ''' caller can fill it in place.
    ''' </summary>
    Public Shared Function ContactTempAddNew() As clsDataRecordContact
        Dim nContact As clsDataRecordContact

        nContact = New clsDataRecordContact
        clsDataRecordContactHelper.ResetDataRecordContact(nContact)
        clsDataRecordContactHelper.ItemIDSet(nContact, ContactsTemp_Count)
        m_objclsContactsTemp.m_aryLiContactsAll.Add(nContact)

        ContactTempAddNew = nContact
    End Function
    ''' <summary>
    ''' Any exception from Clear is swallowed, so callers get no signal if clearing fails.
    ''' </summary>
    Public Shared Sub ContactTempDeleteAll()
        Try
            m_objclsContactsTemp.m_aryLiContactsAll.Clear()
        Catch ex As System.Exception
        End Try
    End Sub
    Public Shared ReadOnly Property ContactsTemp_Count() As Integer
        Get
            ContactsTemp_Count = m_objclsContactsTemp.m_aryLiContactsAll.Count
        End Get
    End Property
    ''' <summary>
    ''' A Nothing contact is ignored and adds no record. Otherwise the record is appended first and
    ''' then populated, so it is already in the list while its fields are set.
    ''' </summary>
    Public Shared Sub ContactsTemp_AddCurrentPoomItem(ByVal ContactTemp As Contact)
        If ReferenceEquals(ContactTemp, Nothing) Then Exit Sub

        Dim emptyDate As New Date

        Dim objItemTemp As clsDataRecordContact = ContactTempAddNew()
        With objItemTemp

            ' New Date is the default value (midnight on the first day of year one); a Contact
            ' holding it is stored as an empty string, which the fill method reads as leaving the
            ' date unset.
            If ContactTemp.Anniversary = emptyDate Then

                .AnniversaryInternString = ""

            Else

                .AnniversaryInternString = ContactTemp.Anniversary.ToString(C_DATE_FORMAT_YYYYMMDD, CultureInfo.InvariantCulture)

            End If

            .AssistantName = ContactTemp.AssistantName
            .AssistantTelephoneNumber = ContactTemp.AssistantTelephoneNumber

            If ContactTemp.Birthday = emptyDate Then

                .BirthdayInternString = ""

            Else

                .BirthdayInternString = ContactTemp.Birthday.ToString(C_DATE_FORMAT_YYYYMMDD, CultureInfo.InvariantCulture)

            End If

            ' The raw BodyInk bytes go through DalveRen.body.get_str and then body.decode_rtf, so
            ' the record holds a string; Str2Body is the step used in the other direction.
            .Body = body.decode_rtf(DalveRen.body.get_str(ContactTemp.BodyInk))
            .Business2TelephoneNumber = ContactTemp.Business2TelephoneNumber
            .BusinessAddressCity = ContactTemp.BusinessAddressCity
            .BusinessAddressCountry = ContactTemp.BusinessAddressCountry
            .BusinessAddressPostalCode = ContactTemp.BusinessAddressPostalCode
            .BusinessAddressState = ContactTemp.BusinessAddressState
            .BusinessAddressStreet = ContactTemp.BusinessAddressStreet
            .BusinessFaxNumber = ContactTemp.BusinessFaxNumber
            .BusinessTelephoneNumber = ContactTemp.BusinessTelephoneNumber
            .CarTelephoneNumber = ContactTemp.CarTelephoneNumber
            .Categories = ContactTemp.Categories
            .Children = ContactTemp.Children
            .CompanyName = ContactTemp.CompanyName
            .Department = ContactTemp.Department
            .Email1Address = ContactTemp.Email1Address
            .Email2Address = ContactTemp.Email2Address
            .Email3Address = ContactTemp.Email3Address
            .FileAsIntern = ContactTemp.FileAs
            .FirstName = ContactTemp.FirstName
            .Home2TelephoneNumber = ContactTemp.Home2TelephoneNumber
            .HomeAddressCity = ContactTemp.HomeAddressCity
            .HomeAddressCountry = ContactTemp.HomeAddressCountry
            .HomeAddressPostalCode = ContactTemp.HomeAddressPostalCode
            .HomeAddressState = ContactTemp.HomeAddressState
            .HomeAddressStreet = ContactTemp.HomeAddressStreet
            .HomeFaxNumber = ContactTemp.HomeFaxNumber
            .HomeTelephoneNumber = ContactTemp.HomeTelephoneNumber
            .JobTitle = ContactTemp.JobTitle
            .LastName = ContactTemp.LastName
            .MiddleName = ContactTemp.MiddleName
            .MobileTelephoneNumber = ContactTemp.MobileTelephoneNumber
            .OfficeLocation = ContactTemp.OfficeLocation
            .OtherAddressCity = ContactTemp.OtherAddressCity
            .OtherAddressCountry = ContactTemp.OtherAddressCountry
            .OtherAddressPostalCode = ContactTemp.OtherAddressPostalCode
            .OtherAddressState = ContactTemp.OtherAddressState
            .OtherAddressStreet = ContactTemp.OtherAddressStreet
            .PagerNumber = ContactTemp.PagerNumber
            .RadioTelephoneNumber = ContactTemp.RadioTelephoneNumber
            .Spouse = ContactTemp.Spouse
            .Suffix = ContactTemp.Suffix
            .Title = ContactTemp.Title

            ' A missing page becomes an empty string rather than Nothing, and a present Uri is
            ' stored through ToString.
            If ContactTemp.WebPage Is Nothing Then
                .WebPage = ""
            Else
                .WebPage = ContactTemp.WebPage.ToString
            End If


            ' These record fields have no Contact source here and are set to empty strings.
            .UIDInternString = ""
            .UpdateTimestampInternString = ""
            .XFreeInternString1 = ""
            .XFreeInternString2 = ""
            .XFreeInternString3 = ""
            .XFreeInternString4 = ""
            .XFreeInternString5 = ""
            .XFreeInternString6 = ""
            .XFreeInternString7 = ""
            .XFreeInternString8 = ""
            .XFreeInternString9 = ""
        End With
        ' Overwrites the ID set in ContactTempAddNew, which used the count before adding; this
        ' call uses the count after. On an empty list the ID is first 0 and then 1, so the record
        ' ends up with its one-based position.
        clsDataRecordContactHelper.ItemIDSet(objItemTemp, ContactsTemp_Count)
    End Sub
    ''' <summary>
    ''' Does nothing when the index is at or past the end of the list; a negative index makes the
    ''' list indexer throw, which the outer Try swallows. Any failure stops the copy part way,
    ''' leaves the fields already written on the Contact, and reports nothing to the caller.
    ''' ContactTemp is ByRef, but only its properties are changed.
    ''' </summary>
    Public Shared Sub FillCurrentPoomItemsWithDataRecordContact(ByVal intaryLiContactsAllIndex As Integer, ByRef ContactTemp As Contact)
        Try

            Dim emptyDate As New Date

            If intaryLiContactsAllIndex >= ContactsTemp_Count Then Exit Sub

            Dim objItemTemp As clsDataRecordContact = m_objclsContactsTemp.m_aryLiContactsAll(intaryLiContactsAllIndex)
            With objItemTemp

                ' An empty string means no date was stored, so the Contact's existing Anniversary
                ' is left as it is rather than cleared.
                If .AnniversaryInternString = "" Then

                Else

                    ' A malformed string throws into the outer catch, and none of the later
                    ' fields get set.
                    ContactTemp.Anniversary = Date.ParseExact(.AnniversaryInternString, _
                                                               C_DATE_FORMAT_YYYYMMDD, _
                                                               System.Globalization.CultureInfo.InvariantCulture)

                End If
                ContactTemp.AssistantName = .AssistantName
                ContactTemp.AssistantTelephoneNumber = .AssistantTelephoneNumber

                If .BirthdayInternString = "" Then

                Else

                    ' If this parse throws, the anniversary and assistant fields have already been
                    ' written to the Contact and stay changed.
                    ContactTemp.Birthday = Date.ParseExact(.BirthdayInternString, _
                                                           C_DATE_FORMAT_YYYYMMDD, _
                                                           System.Globalization.CultureInfo.InvariantCulture)

                End If

                ' Turns the stored text back into the byte form that BodyInk holds.
                ContactTemp.BodyInk = Str2Body(.Body)

                ContactTemp.Business2TelephoneNumber = .Business2TelephoneNumber
                ContactTemp.BusinessAddressCity = .BusinessAddressCity
                ContactTemp.BusinessAddressCountry = .BusinessAddressCountry
                ContactTemp.BusinessAddressPostalCode = .BusinessAddressPostalCode
                ContactTemp.BusinessAddressState = .BusinessAddressState
                ContactTemp.BusinessAddressStreet = .BusinessAddressStreet
                ContactTemp.BusinessFaxNumber = .BusinessFaxNumber
                ContactTemp.BusinessTelephoneNumber = .BusinessTelephoneNumber
                ContactTemp.CarTelephoneNumber = .CarTelephoneNumber
                ContactTemp.Categories = .Categories
                ContactTemp.Children = .Children
                ContactTemp.CompanyName = .CompanyName
                ContactTemp.Department = .Department
                ContactTemp.Email1Address = .Email1Address
                ContactTemp.Email2Address = .Email2Address
                ContactTemp.Email3Address = .Email3Address
                ContactTemp.FileAs = .FileAsIntern
                ContactTemp.FirstName = .FirstName
                ContactTemp.Home2TelephoneNumber = .Home2TelephoneNumber
                ContactTemp.HomeAddressCity = .HomeAddressCity
                ContactTemp.HomeAddressCountry = .HomeAddressCountry
                ContactTemp.HomeAddressPostalCode = .HomeAddressPostalCode
                ContactTemp.HomeAddressState = .HomeAddressState
                ContactTemp.HomeAddressStreet = .HomeAddressStreet
                ContactTemp.HomeFaxNumber = .HomeFaxNumber
                ContactTemp.HomeTelephoneNumber = .HomeTelephoneNumber
                ContactTemp.JobTitle = .JobTitle
                ContactTemp.LastName = .LastName
                ContactTemp.MiddleName = .MiddleName
                ContactTemp.MobileTelephoneNumber = .MobileTelephoneNumber
                ContactTemp.OfficeLocation = .OfficeLocation
                ContactTemp.OtherAddressCity = .OtherAddressCity
                ContactTemp.OtherAddressCountry = .OtherAddressCountry
                ContactTemp.OtherAddressPostalCode = .OtherAddressPostalCode
                ContactTemp.OtherAddressState = .OtherAddressState
                ContactTemp.OtherAddressStreet = .OtherAddressStreet
                ContactTemp.PagerNumber = .PagerNumber
                ContactTemp.RadioTelephoneNumber = .RadioTelephoneNumber
                ContactTemp.Spouse = .Spouse
                ContactTemp.Suffix = .Suffix
                ContactTemp.Title = .Title

                ' A bad or empty web page loses only this one field: the inner Try stops the
                ' exception from reaching the outer catch, and the Contact's WebPage stays as it
                ' was. An empty string passes CheckWebPageString unchanged and then fails in the
                ' Uri constructor.
                Try
                    ContactTemp.WebPage = New Uri(CheckWebPageString(.WebPage))
                Catch ex As System.Exception

                End Try

            End With
        Catch ex As System.Exception
        End Try

    End Sub

    ''' <summary>
    ''' Delegates to body.GetInk, the counterpart of the decode step used when reading a Contact's
    ''' body.
    ''' </summary>
    Public Shared Function Str2Body(ByVal txt As String) As Byte()

        Str2Body = body.GetInk(txt)

    End Function

    ''' <summary>
    ''' Adds a missing http scheme so the result can be passed to the Uri constructor. A Nothing
    ''' input makes Length throw, and the catch returns the input, so the caller gets Nothing back.
    ''' </summary>
    Private Shared Function CheckWebPageString(ByVal strWebPage As String) As String

        Dim strFinal As String

        Try

            If strWebPage.Length = 0 Then
                CheckWebPageString = strWebPage
                Exit Function
            End If


            strFinal = strWebPage.ToLower()

            If strFinal.StartsWith("http") Then
            Else

                'if the webpage string starts with : then :<file> is passed

                If strWebPage.StartsWith(":") Then

                    strFinal = "http" & strWebPage

                Else

                    'if the webpage string starts with // then //<file> is passed

                    If strWebPage.StartsWith("//") Then
                        'file only but starts with a //
                        strFinal = "http:" & strWebPage
                    Else
                        'just the file passed without a slash
                        strFinal = "http://" & strWebPage
                    End If

                End If
            End If

            ' Every prefixed result keeps the caller's original casing, because the prefixes are
            ' added to strWebPage and not to the lowercased copy.
            Return strFinal


        Catch ex As System.Exception

            Return strWebPage

        End Try
    End Function
#End Region 'ContactsTemp array and properties

End Class
