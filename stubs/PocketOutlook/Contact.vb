' Stand-in for the device's contact store (namespace InTheHand.WindowsMobile.PocketOutlook): a
' small working store kept in CONTACTS.XML in the data folder, so contacts stay from one start to
' the next as on the device.
Namespace InTheHand.WindowsMobile.PocketOutlook
    Public Class ItemId
        Public ReadOnly Property Value As Integer

        Public Sub New(ByVal id As Integer)
            Value = id
        End Sub

        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Return TypeOf obj Is ItemId AndAlso DirectCast(obj, ItemId).Value = Value
        End Function

        Public Overrides Function GetHashCode() As Integer
            Return Value
        End Function
    End Class

    Public Class PimItemEventArgs
        Inherits EventArgs
        Public ReadOnly Property ItemId As ItemId

        Public Sub New(ByVal id As ItemId)
            ItemId = id
        End Sub
    End Class

    Public Delegate Sub PimItemEventHandler(ByVal sender As Object, ByVal e As PimItemEventArgs)

    ''' <summary>One contact. An unset date reads as Date's default value, the store's "no date".</summary>
    Public Class Contact
        Friend Store As ContactCollection
        Public Property ItemId As New ItemId(0)
        Public Property Anniversary As Date
        Public Property Birthday As Date
        Public Property BodyInk As Byte() = New Byte() {}
        Public Property WebPage As Uri
        Public Property AssistantName As String = ""
        Public Property AssistantTelephoneNumber As String = ""
        Public Property Business2TelephoneNumber As String = ""
        Public Property BusinessAddressCity As String = ""
        Public Property BusinessAddressCountry As String = ""
        Public Property BusinessAddressPostalCode As String = ""
        Public Property BusinessAddressState As String = ""
        Public Property BusinessAddressStreet As String = ""
        Public Property BusinessFaxNumber As String = ""
        Public Property BusinessTelephoneNumber As String = ""
        Public Property CarTelephoneNumber As String = ""
        Public Property Categories As String = ""
        Public Property Children As String = ""
        Public Property CompanyName As String = ""
        Public Property Department As String = ""
        Public Property Email1Address As String = ""
        Public Property Email2Address As String = ""
        Public Property Email3Address As String = ""
        Public Property FileAs As String = ""
        Public Property FirstName As String = ""
        Public Property Home2TelephoneNumber As String = ""
        Public Property HomeAddressCity As String = ""
        Public Property HomeAddressCountry As String = ""
        Public Property HomeAddressPostalCode As String = ""
        Public Property HomeAddressState As String = ""
        Public Property HomeAddressStreet As String = ""
        Public Property HomeFaxNumber As String = ""
        Public Property HomeTelephoneNumber As String = ""
        Public Property JobTitle As String = ""
        Public Property LastName As String = ""
        Public Property MiddleName As String = ""
        Public Property MobileTelephoneNumber As String = ""
        Public Property OfficeLocation As String = ""
        Public Property OtherAddressCity As String = ""
        Public Property OtherAddressCountry As String = ""
        Public Property OtherAddressPostalCode As String = ""
        Public Property OtherAddressState As String = ""
        Public Property OtherAddressStreet As String = ""
        Public Property PagerNumber As String = ""
        Public Property RadioTelephoneNumber As String = ""
        Public Property Spouse As String = ""
        Public Property Suffix As String = ""
        Public Property Title As String = ""

        ''' <summary>Stores the contact; a new one gets its id first.</summary>
        Public Sub Update()
            Store.Save(Me)
        End Sub

        Public Sub Delete()
            Store.Remove(Me)
        End Sub
    End Class
End Namespace
