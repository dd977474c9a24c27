''' <summary>
''' The names that braille and speech give the fields: English defaults, localized from CONTACT.XML,
''' and the user's own names from CONTACTUSER.XML on top.
''' </summary>
Public Class clsXMLContactLang
    ''' <summary>
    ''' One section name serves both lookups: the localized names in CONTACT.XML and the user's own
    ''' names in CONTACTUSER.XML.
    ''' </summary>
    Private Const C_SECTION As String = "FIELDNAMES"

    ''' <summary>One field per field code.</summary>
    Public Class clsFieldNames
        ''' <summary>
        ''' Each field's name must match a field code exactly, because FieldName and SetFieldName
        ''' find it by reflection using FieldCode(n); renaming a field makes those lookups find
        ''' nothing.
        ''' </summary>
        Public Anniversary As String = "Anniversary"
        Public AssistantName As String = "Assistant name"
        Public AssistantTelephoneNumber As String = "Assistant phone"
        Public Birthday As String = "Birthday"
        Public Body As String = "Body"
        Public Business2TelephoneNumber As String = "Business phone 2"
        Public BusinessAddressCity As String = "Business city"
        Public BusinessAddressCountry As String = "Business country"
        Public BusinessAddressPostalCode As String = "Business postal code"
        Public BusinessAddressState As String = "Business state"
        Public BusinessAddressStreet As String = "Business street"
        Public BusinessFaxNumber As String = "Business fax"
        Public BusinessTelephoneNumber As String = "Business phone"
        Public CarTelephoneNumber As String = "Car phone"
        Public Categories As String = "Categories"
        Public Children As String = "Children"
        Public CompanyName As String = "Company name"
        Public Department As String = "Department"
        Public Email1Address As String = "E-mail 1"
        Public Email2Address As String = "E-mail 2"
        Public Email3Address As String = "E-mail 3"
        Public FileAs As String = "File as"
        Public FirstName As String = "First name"
        Public Home2TelephoneNumber As String = "Home phone 2"
        Public HomeAddressCity As String = "Home city"
        Public HomeAddressCountry As String = "Home country"
        Public HomeAddressPostalCode As String = "Home postal code"
        Public HomeAddressState As String = "Home state"
        Public HomeAddressStreet As String = "Home street"
        Public HomeFaxNumber As String = "Home fax"
        Public HomeTelephoneNumber As String = "Home phone"
        Public JobTitle As String = "Job title"
        Public LastName As String = "Last name"
        Public MiddleName As String = "Middle name"
        Public MobileTelephoneNumber As String = "Mobile phone"
        Public OfficeLocation As String = "Office location"
        Public OtherAddressCity As String = "Other city"
        Public OtherAddressCountry As String = "Other country"
        Public OtherAddressPostalCode As String = "Other postal code"
        Public OtherAddressState As String = "Other state"
        Public OtherAddressStreet As String = "Other street"
        Public PagerNumber As String = "Pager"
        Public RadioTelephoneNumber As String = "Radio phone"
        Public Spouse As String = "Spouse"
        Public Suffix As String = "Suffix"
        Public Title As String = "Title"
        Public WebPage As String = "Web page"
    End Class

    Private Shared m_FieldNames As New clsFieldNames

    Public Shared Sub Init()
        ' Resetting to the English defaults drops localized and user names, so
        ' Localize_ContactLang must follow to bring them back.
        m_FieldNames = New clsFieldNames
    End Sub

    Public Shared Sub Localize_ContactLang(ByVal fr As Pronto.FormReader)
        ' Order matters: the user's names are read after localization, so where both set a field,
        ' the user's name wins.
        fr.LocalizeStrings(m_FieldNames, "CONTACT.XML", C_SECTION)
        Pronto.FormReader.ReadUserData(m_FieldNames, "CONTACTUSER.XML", C_SECTION)
    End Sub

    Public Shared Function FieldName(ByVal n As Integer) As String
        ' FieldCode returns "" for n outside 1 to FieldCount, and GetField finds no field by that
        ' name, so the result is "". For a code such as "LastName", the result is "Last name" or
        ' whatever replaced it.
        Dim f As Reflection.FieldInfo = GetType(clsFieldNames).GetField(FieldCode(n))
        If f Is Nothing Then Return ""
        Return CStr(f.GetValue(m_FieldNames))
    End Function

    ''' <summary>The user's name for a field, kept from one start to the next.</summary>
    Public Shared Sub SetFieldName(ByVal n As Integer, ByVal name As String)
        Dim f As Reflection.FieldInfo = GetType(clsFieldNames).GetField(FieldCode(n))
        ' An unknown field number changes nothing and writes nothing.
        If f Is Nothing Then Exit Sub
        f.SetValue(m_FieldNames, name)
        ' The whole object is written, so the localized names of every other field are stored in
        ' CONTACTUSER.XML along with the one changed.
        Pronto.FormReader.WriteUserData(m_FieldNames, "CONTACTUSER.XML", C_SECTION)
    End Sub
End Class
