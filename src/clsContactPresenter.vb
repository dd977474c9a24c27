Imports InTheHand.WindowsMobile.PocketOutlook

Partial Public Class clsAppContacts
    ''' <summary>
    ''' SKELETON
    ''' </summary>
    Partial Public Class clsContactPresenter
        Public Event ResetConnectToPIM_Events As ResetConnectToPIM_EventsEventHandler

        Public TheclsContactHelper As New clsContactHelper
        Public FilterText As String = ""
        Public FilterTypeText As String = ""
        Public SortTypeText As String = ""
        Public CurrentDisplayPosition As Integer
        Public DisplayMasterFields As String = ""
        Public DisplayDetailFields As String = ""
        Public BrailleFieldMode As BRFieldModes
        Public SpeechFieldMode As SPFieldModes

        Public Sub PresentCurrentData()
        End Sub
        Public Sub Navigate(ByVal Where As String)
        End Sub
        Public Sub NavigateToContact(ByVal intSortPosition As Integer)
        End Sub
        Public Sub NavigateToContactStartsWith(ByVal S As String)
        End Sub
        Public Sub AddNewContact()
        End Sub
        Public Function CurrentFieldCodeNumber() As Integer
        End Function
        Public Function CurrentFieldIsEmailAddress() As Boolean
        End Function
        Public Function CurrentFieldText() As String
            Return ""
        End Function
        Public Sub DeleteContact()
        End Sub
        Public Sub DeleteContactMySort()
        End Sub
        Public Function EmailAddresses(ByVal i As Integer) As clsEmailAddresses
            Return New clsEmailAddresses
        End Function
        Public Function PhoneNumbers() As clsPhoneNumbers
            Return New clsPhoneNumbers
        End Function
        Public Sub GetContactField(ByVal FieldCode As String, ByRef FieldVal As String)
        End Sub
        Public Sub PutContactField(ByVal FieldCode As String, ByVal FieldVal As String)
        End Sub
        Public Function GetUpdateOrInsertItemID() As Integer
            Return TheclsContactHelper.m_intUpdateOrInsertItemID
        End Function
        Public Sub SetUpdateOrInsertItemID(ByVal id As Integer)
            TheclsContactHelper.m_intUpdateOrInsertItemID = id
        End Sub
        Public Sub SortIndexToLastContact()
        End Sub
        Public Sub ResetPIM()
        End Sub
        Public Function DetailFieldsSpeechText() As String
            Return ""
        End Function
    End Class
End Class
