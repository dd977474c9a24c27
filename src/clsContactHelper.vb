Imports InTheHand.WindowsMobile.PocketOutlook

''' <summary>
''' SKELETON: the presenter's access to the contact store.
''' </summary>
Public Class clsContactHelper
    Public DBIndex As Integer
    Public TheContact As Contact
    Public TheContacts As ContactCollection
    Public m_ContactWorkHelper As Contact
    Public m_intUpdateOrInsertItemID As Integer
    Public objclsContactMySort As New clsContactMySort
    Public objclsContactSpecificSort As New clsContactSpecificSort

    Public Event ErrorBeep(ByVal S As String)
    Public Event NewSpeechField(ByRef FieldNumber As Integer)
    Public Event NewBrailleField(ByRef FieldNumber As Integer)
    Public Event NewDisplayDetailBrailleField(ByRef FieldNumber As Integer)

    Public ReadOnly Property IsNothing() As Boolean
        Get
            Return TheContact Is Nothing
        End Get
    End Property
    Public ReadOnly Property ItemId() As ItemId
        Get
            Return TheContact.ItemId
        End Get
    End Property
    Public Sub FirstContact()
    End Sub
    Public Sub LastContact()
    End Sub
    Public Function GetCurrentContact() As Contact
        Return TheContact
    End Function
    Public Function GetSortedContactsCount(ByVal SortType As String) As Integer
        Return 0
    End Function
    Public Sub ManageUpateWithDeleteSpecialEntry(ByVal boDeleteWebPageEntry As Boolean, ByVal boDeleteAnniversaryEntry As Boolean, ByVal boDeleteBirthdayEntry As Boolean)
    End Sub
    Public Sub MyContactSort(ByVal SortType As String)
    End Sub
    Public Sub MyContactSortUpdate(ByVal SortType As String, ByVal intIndexOfBeforeUpdate As Integer, ByVal intIndexOfAfterUpdate As Integer, ByVal intItemIdValue As Integer, ByVal intUpdateOrInsert As Integer)
    End Sub
    Public Sub Restrict(ByVal Filter As String, ByRef NoneFound As Boolean)
    End Sub
    Public Function SearchFromFirstContactSearchInDisplayDetailMaskToo(ByVal S As String) As SearchResult
    End Function
    Public Function SearchFromFirstContactSearchOnlyInDisplayMasterMask(ByVal S As String) As SearchResult
    End Function
    Public Function SearchFromLastContactSearchInDisplayDetailMaskToo(ByVal S As String) As SearchResult
    End Function
    Public Function SearchFromLastContactSearchOnlyInDisplayMasterMask(ByVal S As String) As SearchResult
    End Function
    Public Function SearchNextContactSearchInDisplayDetailMaskToo(ByVal S As String) As SearchResult
    End Function
    Public Function SearchNextContactSearchOnlyInDisplayMasterMask(ByVal S As String) As SearchResult
    End Function
    Public Function SearchPrevContactSearchInDisplayDetailMaskToo(ByVal S As String) As SearchResult
    End Function
    Public Function SearchPrevContactOnlyInDisplayMasterMask(ByVal S As String) As SearchResult
    End Function
    Public Sub SetCurrentContact()
    End Sub
    Public Sub Sort(ByVal SortType As String)
    End Sub
    Public Function SortIndexActual() As Integer
    End Function
    Public Function SyncByID(ByVal ID As ItemId) As Boolean
    End Function
    Public Sub Update()
    End Sub
    Public Sub WriteContactDataInCSVFileFkt(ByVal strContactSelectionTypPara As String, ByVal strContactDataFieldsTypPara As String, ByVal strFileNameAndPath As String, ByRef ContactsWritten As Integer)
    End Sub
End Class
