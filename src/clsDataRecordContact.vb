' Defines a contact record serialized with protocol buffers, plus shared helpers that reset,
' complete and convert it. Every field is a string, including the item ID, the dates and the
' timestamp, and the helpers convert these to and from typed values. The item ID is held as
' integer text with "-1" as the reset value, anniversary and birthday as yyyyMMdd, and the
' revision timestamp as UTC text ending in Z. ResetDataRecordContact turns any record into a blank
' one with a fresh GUID and the current time. ResetNewFieldsDataRecordContact only fills members
' 49 to 59 that are still Nothing.
Imports P = Pronto
Imports ProtoBuf

''' <summary>
''' Protocol buffers writes the ProtoMember tags 1 to 59 to the stream and matches stored data to
''' fields by these numbers, not by name. Renumbering or reusing a tag would make existing data load
''' into the wrong field. Serializable also allows standard .NET binary serialization of the same
''' public fields.
''' </summary>
<ProtoContract(), Serializable()> _
Public Class clsDataRecordContact

    <ProtoMember(1)> _
    Public ItemIDInternString As String
    <ProtoMember(2)> _
    Public AnniversaryInternString As String
    <ProtoMember(3)> _
    Public AssistantName As String
    <ProtoMember(4)> _
    Public AssistantTelephoneNumber As String
    <ProtoMember(5)> _
    Public BirthdayInternString As String
    <ProtoMember(6)> _
    Public Body As String
    <ProtoMember(7)> _
    Public Business2TelephoneNumber As String
    <ProtoMember(8)> _
    Public BusinessAddressCity As String
    <ProtoMember(9)> _
    Public BusinessAddressCountry As String
    <ProtoMember(10)> _
    Public BusinessAddressPostalCode As String
    <ProtoMember(11)> _
    Public BusinessAddressState As String
    <ProtoMember(12)> _
    Public BusinessAddressStreet As String
    <ProtoMember(13)> _
    Public BusinessFaxNumber As String
    <ProtoMember(14)> _
    Public BusinessTelephoneNumber As String
    <ProtoMember(15)> _
    Public CarTelephoneNumber As String
    <ProtoMember(16)> _
    Public Categories As String
    <ProtoMember(17)> _
    Public Children As String
    <ProtoMember(18)> _
    Public CompanyName As String
    <ProtoMember(19)> _
    Public Department As String
    <ProtoMember(20)> _
    Public Email1Address As String
    <ProtoMember(21)> _
    Public Email2Address As String
    <ProtoMember(22)> _
    Public Email3Address As String
    <ProtoMember(23)> _
    Public FileAsIntern As String
    <ProtoMember(24)> _
    Public FirstName As String
    <ProtoMember(25)> _
    Public Home2TelephoneNumber As String
    <ProtoMember(26)> _
    Public HomeAddressCity As String
    <ProtoMember(27)> _
    Public HomeAddressCountry As String
    <ProtoMember(28)> _
    Public HomeAddressPostalCode As String
    <ProtoMember(29)> _
    Public HomeAddressState As String
    <ProtoMember(30)> _
    Public HomeAddressStreet As String
    <ProtoMember(31)> _
    Public HomeFaxNumber As String
    <ProtoMember(32)> _
    Public HomeTelephoneNumber As String
    <ProtoMember(33)> _
    Public JobTitle As String
    <ProtoMember(34)> _
    Public LastName As String
    <ProtoMember(35)> _
    Public MiddleName As String
    <ProtoMember(36)> _
    Public MobileTelephoneNumber As String
    <ProtoMember(37)> _
    Public OfficeLocation As String
    <ProtoMember(38)> _
    Public OtherAddressCity As String
    <ProtoMember(39)> _
    Public OtherAddressCountry As String
    <ProtoMember(40)> _
    Public OtherAddressPostalCode As String
    <ProtoMember(41)> _
    Public OtherAddressState As String
    <ProtoMember(42)> _
    Public OtherAddressStreet As String
    <ProtoMember(43)> _
    Public PagerNumber As String
    <ProtoMember(44)> _
    Public RadioTelephoneNumber As String
    <ProtoMember(45)> _
    Public Spouse As String
    <ProtoMember(46)> _
    Public Suffix As String
    <ProtoMember(47)> _
    Public Title As String
    <ProtoMember(48)> _
    Public WebPage As String
    <ProtoMember(49)> _
    Public UIDInternString As String
    <ProtoMember(50)> _
    Public UpdateTimestampInternString As String

    ''' <summary>
    ''' Nine spare string slots with tags 51 to 59; like the UID and timestamp above,
    ''' ResetNewFieldsDataRecordContact gives them defaults when they are Nothing.
    ''' </summary>
    <ProtoMember(51)> _
    Public XFreeInternString1 As String
    <ProtoMember(52)> _
    Public XFreeInternString2 As String
    <ProtoMember(53)> _
    Public XFreeInternString3 As String
    <ProtoMember(54)> _
    Public XFreeInternString4 As String
    <ProtoMember(55)> _
    Public XFreeInternString5 As String
    <ProtoMember(56)> _
    Public XFreeInternString6 As String
    <ProtoMember(57)> _
    Public XFreeInternString7 As String
    <ProtoMember(58)> _
    Public XFreeInternString8 As String
    <ProtoMember(59)> _
    Public XFreeInternString9 As String


End Class

Public Class clsDataRecordContactHelper

    ''' <summary>
    ''' Blanks every field in place so no member is left Nothing. ItemIDInternString becomes "-1",
    ''' the same value ItemIDGet returns when conversion fails, and all other text becomes empty.
    ''' The UID and timestamp are regenerated rather than blanked, so each call gives the record a
    ''' new identity and a revision time of now.
    ''' </summary>
    Public Shared Sub ResetDataRecordContact(ByRef objclsDataRecordContact As clsDataRecordContact)
        With objclsDataRecordContact
            .ItemIDInternString = "-1"
            .AnniversaryInternString = ""
            .AssistantName = ""
            .AssistantTelephoneNumber = ""
            .BirthdayInternString = ""
            .Body = ""
            .Business2TelephoneNumber = ""
            .BusinessAddressCity = ""
            .BusinessAddressCountry = ""
            .BusinessAddressPostalCode = ""
            .BusinessAddressState = ""
            .BusinessAddressStreet = ""
            .BusinessFaxNumber = ""
            .BusinessTelephoneNumber = ""
            .CarTelephoneNumber = ""
            .Categories = ""
            .Children = ""
            .CompanyName = ""
            .Department = ""
            .Email1Address = ""
            .Email2Address = ""
            .Email3Address = ""
            .FileAsIntern = ""
            .FirstName = ""
            .Home2TelephoneNumber = ""
            .HomeAddressCity = ""
            .HomeAddressCountry = ""
            .HomeAddressPostalCode = ""
            .HomeAddressState = ""
            .HomeAddressStreet = ""
            .HomeFaxNumber = ""
            .HomeTelephoneNumber = ""
            .JobTitle = ""
            .LastName = ""
            .MiddleName = ""
            .MobileTelephoneNumber = ""
            .OfficeLocation = ""
            .OtherAddressCity = ""
            .OtherAddressCountry = ""
            .OtherAddressPostalCode = ""
            .OtherAddressState = ""
            .OtherAddressStreet = ""
            .PagerNumber = ""
            .RadioTelephoneNumber = ""
            .Spouse = ""
            .Suffix = ""
            .Title = ""
            .WebPage = ""
            .UIDInternString = CreateGUID()
            .UpdateTimestampInternString = CreateRevisionTimestampNow()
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
    End Sub

    ''' <summary>
    ''' Touches only members 49 to 59 and only where they are Nothing, which is how a record looks
    ''' after reading data written without those tags. Values already present, empty strings
    ''' included, are kept, and fields 1 to 48 are never changed here.
    ''' </summary>
    Public Shared Sub ResetNewFieldsDataRecordContact(ByRef objclsDataRecordContact As clsDataRecordContact)
        With objclsDataRecordContact
            If .UIDInternString Is Nothing Then .UIDInternString = CreateGUID()
            If .UpdateTimestampInternString Is Nothing Then .UpdateTimestampInternString = CreateRevisionTimestampNow()
            If .XFreeInternString1 Is Nothing Then .XFreeInternString1 = ""
            If .XFreeInternString2 Is Nothing Then .XFreeInternString2 = ""
            If .XFreeInternString3 Is Nothing Then .XFreeInternString3 = ""
            If .XFreeInternString4 Is Nothing Then .XFreeInternString4 = ""
            If .XFreeInternString5 Is Nothing Then .XFreeInternString5 = ""
            If .XFreeInternString6 Is Nothing Then .XFreeInternString6 = ""
            If .XFreeInternString7 Is Nothing Then .XFreeInternString7 = ""
            If .XFreeInternString8 Is Nothing Then .XFreeInternString8 = ""
            If .XFreeInternString9 Is Nothing Then .XFreeInternString9 = ""

        End With
    End Sub

    ''' <summary>
    ''' Converts the local clock to UTC and appends a literal Z, giving 16 characters in the form
    ''' yyyyMMddTHHmmssZ, with T separating date and 24-hour time. If the conversion throws, the
    ''' fallback keeps local time and ends with the zone offset (zzz, e.g. +01:00) instead of Z.
    ''' </summary>
    Public Shared Function CreateRevisionTimestampNow() As String
        Try
            Dim tz As TimeZone = System.TimeZone.CurrentTimeZone
            Dim d As DateTime = tz.ToUniversalTime(DateTime.Now)
            Return d.ToString("yyyyMMddTHHmmss") & "Z"
        Catch ex As Exception
            Return DateTime.Now.ToString("yyyyMMddTHHmmsszzz")
        End Try
    End Function

    ''' <summary>
    ''' Same conversion as CreateRevisionTimestampNow but for a given time, which ToUniversalTime
    ''' treats as local unless its Kind is already Utc.
    ''' </summary>
    Public Shared Function GetRevisionTimestamp(ByVal dDatePara As DateTime) As String
        Try
            Dim tz As TimeZone = System.TimeZone.CurrentTimeZone
            Dim d As DateTime = tz.ToUniversalTime(dDatePara)
            Return d.ToString("yyyyMMddTHHmmss") & "Z"
        Catch ex As Exception
            Return dDatePara.ToString("yyyyMMddTHHmmsszzz")
        End Try
    End Function
    ''' <summary>
    ''' Tries the culture-dependent DateTime.Parse first, then the exact compact form, where \T and
    ''' \Z are literal characters. Passing Nothing as the provider means the current culture, and
    ''' AssumeUniversal reads the digits as UTC, which comes back converted to local time. Text
    ''' matching neither, including Nothing, yields DateTime.MinValue rather than an exception.
    ''' </summary>
    Public Shared Function ParseRevisionTimestamp(ByVal value As String) As DateTime
        Try
            Return DateTime.Parse(value)
        Catch
        End Try
        Try
            Dim format As String = "yyyyMMdd\THHmmss\Z"
            Return DateTime.ParseExact(value, format, Nothing, System.Globalization.DateTimeStyles.AssumeUniversal)
        Catch
        End Try
        Return System.DateTime.MinValue
    End Function

    ''' <summary>
    ''' Returns a new random GUID in the default 36-character form, 32 hex digits with four hyphens,
    ''' or an empty string if generation throws; the empty Guid created first is overwritten by
    ''' NewGuid.
    ''' </summary>
    Public Shared Function CreateGUID() As String
        Dim newGuid As Guid = New Guid
        Try
            newGuid = System.Guid.NewGuid()
            Return newGuid.ToString
        Catch ex As Exception

        End Try
        Return ""
    End Function



    ''' <summary>
    ''' Converts the stored text with CInt; text that can't convert, such as "abc", throws inside
    ''' the Try and yields -1, the value ResetDataRecordContact stores.
    ''' </summary>
    Public Shared Function ItemIDGet(ByVal objclsDataRecordContact As clsDataRecordContact) As Integer
        Try
            Return CInt(objclsDataRecordContact.ItemIDInternString)
        Catch ex As Exception

        End Try
        Return -1
    End Function

    ''' <summary>
    ''' Stores the ID as decimal text, e.g. 42 becomes "42", which ItemIDGet reads back unchanged;
    ''' if the record is Nothing, the exception is swallowed and nothing is set.
    ''' </summary>
    Public Shared Sub ItemIDSet(ByRef objclsDataRecordContact As clsDataRecordContact, ByVal ItemID As Integer)
        Try
            objclsDataRecordContact.ItemIDInternString = ItemID.ToString
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Empty text returns an empty string at once. Otherwise the text must be exactly eight digits
    ''' yyyyMMdd, parsed with the invariant culture so the machine's settings don't matter, and the
    ''' date is passed to P.DateTime.Date2Str. Text that is Nothing, or that has separators or a
    ''' wrong length, throws and is also returned as an empty string.
    ''' </summary>
    Public Shared Function AnniversaryGetDisplay(ByVal objclsDataRecordContact As clsDataRecordContact) As String
        Try
            If objclsDataRecordContact.AnniversaryInternString.Length = 0 Then Return ""
            Dim DateFinal As DateTime = DateTime.ParseExact(objclsDataRecordContact.AnniversaryInternString, "yyyyMMdd", Globalization.DateTimeFormatInfo.InvariantInfo)
            Return P.DateTime.Date2Str(DateFinal)
        Catch ex As Exception

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Converts the input with P.DateTime.Str2Date and stores it as eight digits yyyyMMdd, the form
    ''' AnniversaryGetDisplay parses. When a step throws, the exception is swallowed and the field
    ''' keeps what it held before that step.
    ''' </summary>
    Public Shared Sub AnniversarySetInput(ByRef objclsDataRecordContact As clsDataRecordContact, ByVal strDate As String)
        Try
            If strDate.Length = 0 Then objclsDataRecordContact.AnniversaryInternString = ""
            objclsDataRecordContact.AnniversaryInternString = P.DateTime.Str2Date(strDate).ToString("yyyyMMdd")

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Same rules as AnniversaryGetDisplay, applied to BirthdayInternString: empty, missing or
    ''' malformed text all come back as an empty string rather than an error.
    ''' </summary>
    Public Shared Function BirthdayGetDisplay(ByVal objclsDataRecordContact As clsDataRecordContact) As String
        Try
            If objclsDataRecordContact.BirthdayInternString.Length = 0 Then Return ""
            Dim DateFinal As DateTime = DateTime.ParseExact(objclsDataRecordContact.BirthdayInternString, "yyyyMMdd", Globalization.DateTimeFormatInfo.InvariantInfo)
            Return P.DateTime.Date2Str(DateFinal)
        Catch ex As Exception

        End Try
        Return ""
    End Function
    ''' <summary>
    ''' Mirrors AnniversarySetInput for BirthdayInternString, keeping the eight-digit yyyyMMdd form
    ''' that BirthdayGetDisplay reads back.
    ''' </summary>
    Public Shared Sub BirthdaySetInput(ByRef objclsDataRecordContact As clsDataRecordContact, ByVal strDate As String)
        Try
            If strDate.Length = 0 Then objclsDataRecordContact.BirthdayInternString = ""
            objclsDataRecordContact.BirthdayInternString = P.DateTime.Str2Date(strDate).ToString("yyyyMMdd")

        Catch ex As Exception

        End Try
    End Sub


End Class
