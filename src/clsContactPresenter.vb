Partial Public Class clsAppContacts
    ''' <summary>
    ''' Shows one contact at a time: the display master mask's fields on the braille line
    ''' (PresentBrailleInfo) and in speech (PresentSpeechInfo), the whole line at position 0 or one
    ''' field at position k. The store is reached through TheclsContactHelper.
    ''' </summary>
    Partial Public Class clsContactPresenter
        Public Event ResetConnectToPIM_Events As ResetConnectToPIM_EventsEventHandler

        Public TheclsContactHelper As New clsContactHelper
        Public FilterText As String = ""
        Public FilterTypeText As String = ""
        Public SortTypeText As String = ""
        Public CurrentDisplayPosition As Integer
        Public BrailleFieldMode As BRFieldModes
        Public SpeechFieldMode As SPFieldModes

        Public Sub New()
            AddHandler TheclsContactHelper.ErrorBeep, AddressOf TheContact_ErrorBeep
            AddHandler TheclsContactHelper.NewSpeechField, AddressOf TheContact_NewSpeechField
            AddHandler TheclsContactHelper.NewBrailleField, AddressOf TheContact_NewBrailleField
            AddHandler TheclsContactHelper.NewDisplayDetailBrailleField, AddressOf TheContact_NewDisplayDetailBrailleField
        End Sub

        ''' <summary>The masks live in the helper, which searches, sorts and writes by them.</summary>
        Public Property DisplayMasterFields() As String
            Get
                Return TheclsContactHelper.DisplayMasterFields
            End Get
            Set(ByVal value As String)
                TheclsContactHelper.DisplayMasterFields = value
            End Set
        End Property
        Public Property DisplayDetailFields() As String
            Get
                Return TheclsContactHelper.DisplayDetailFields
            End Get
            Set(ByVal value As String)
                TheclsContactHelper.DisplayDetailFields = value
            End Set
        End Property

        ''' <summary>The master mask's fields; a position beyond them goes back to the whole line.</summary>
        Private Function MasterFields() As List(Of Integer)
            MasterFields = TheclsContactHelper.MaskFields(DisplayMasterFields)
            If CurrentDisplayPosition > MasterFields.Count Then CurrentDisplayPosition = 0
        End Function

        Public Sub PresentCurrentData()
            Dim Fields As List(Of Integer) = MasterFields()
            With TheclsContactHelper
                If .IsNothing Then
                    RaiseEvent PresentBrailleInfo("", False)
                    RaiseEvent PresentSpeechInfo("", False)
                ElseIf CurrentDisplayPosition = 0 Then
                    RaiseEvent PresentBrailleInfo(.MaskLine(.TheContact, DisplayMasterFields, BrailleFieldMode), True)
                    RaiseEvent PresentSpeechInfo(.MaskLine(.TheContact, DisplayMasterFields, SpeechFieldMode), True)
                Else
                    RaiseEvent PresentBrailleInfo(.FieldLine(.TheContact, Fields(CurrentDisplayPosition - 1), BrailleFieldMode, False), True)
                    RaiseEvent PresentSpeechInfo(.FieldLine(.TheContact, Fields(CurrentDisplayPosition - 1), SpeechFieldMode, False), True)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Contact moves go in sort order and start again at the whole line; field moves go over the
        ''' display master mask's fields. A move that cannot move beeps and stays.
        ''' </summary>
        Public Sub Navigate(ByVal Where As String)
            Dim Moved As Boolean = True
            With TheclsContactHelper
                Select Case Where
                    Case "first" : .FirstContact()
                    Case "prev10" : Moved = .MoveContact(-10)
                    Case "prev" : Moved = .MoveContact(-1)
                    Case "next" : Moved = .MoveContact(1)
                    Case "next10" : Moved = .MoveContact(10)
                    Case "last" : .LastContact()
                    Case Else
                        MasterFields()
                        CurrentDisplayPosition = .MoveField(CurrentDisplayPosition, Where)
                        Moved = False
                End Select
            End With
            If Moved Then CurrentDisplayPosition = 0
            PresentCurrentData()
        End Sub

        Public Sub NavigateToContact(ByVal intSortPosition As Integer)
            If TheclsContactHelper.GotoSortPosition(intSortPosition) Then CurrentDisplayPosition = 0
            PresentCurrentData()
        End Sub

        Public Sub NavigateToContactStartsWith(ByVal S As String)
            If TheclsContactHelper.GotoStartsWith(S) Then CurrentDisplayPosition = 0
            PresentCurrentData()
        End Sub

        ''' <summary>The field number at the position; at 0 the first field of the master mask.</summary>
        Public Function CurrentFieldCodeNumber() As Integer
            Dim Fields As List(Of Integer) = MasterFields()
            If Fields.Count = 0 Then Return 0
            Return Fields(Math.Max(CurrentDisplayPosition, 1) - 1)
        End Function

        Public Function CurrentFieldIsEmailAddress() As Boolean
            Select Case CurrentFieldCodeNumber()
                Case 19, 20, 21 : Return True
            End Select
            Return False
        End Function

        Public Function CurrentFieldText() As String
            Return TheclsContactHelper.GetField(TheclsContactHelper.TheContact, FieldCode(CurrentFieldCodeNumber()))
        End Function

        Public Function EmailAddresses(ByVal i As Integer) As clsEmailAddresses
            EmailAddresses = New clsEmailAddresses
            For Each n As Integer In New Integer() {19, 20, 21}
                EmailAddresses.Add(n, TheclsContactHelper.GetField(TheclsContactHelper.TheContact, FieldCode(n)))
            Next
        End Function

        Public Function PhoneNumbers() As clsPhoneNumbers
            PhoneNumbers = New clsPhoneNumbers
            For Each n As Integer In New Integer() {3, 6, 12, 13, 14, 24, 30, 31, 35, 42, 43}
                PhoneNumbers.Add(n, TheclsContactHelper.GetField(TheclsContactHelper.TheContact, FieldCode(n)))
            Next
        End Function

        ''' <summary>The display detail mask's fields of the current contact, as speech gives them.</summary>
        Public Function DetailFieldsSpeechText() As String
            Return TheclsContactHelper.DetailLine(TheclsContactHelper.TheContact, SpeechFieldMode)
        End Function

        ''' <summary>A new contact of the store, stored by the next Update.</summary>
        Public Sub AddNewContact()
            TheclsContactHelper.TheContact = clsContactGlobal.OL_App.Contacts.Items.AddNew()
        End Sub

        Public Sub GetContactField(ByVal FieldCode As String, ByRef FieldVal As String)
            FieldVal = TheclsContactHelper.GetField(TheclsContactHelper.TheContact, FieldCode)
        End Sub

        Public Sub PutContactField(ByVal FieldCode As String, ByVal FieldVal As String)
            TheclsContactHelper.PutField(TheclsContactHelper.TheContact, FieldCode, FieldVal)
        End Sub

        Public Sub DeleteContact()
            DeleteCurrentContact(False)
        End Sub

        Public Sub DeleteContactMySort()
            DeleteCurrentContact(True)
        End Sub

        ''' <summary>
        ''' Deletes the current contact, builds the list again and stays at its sort position, or the
        ''' new last one.
        ''' </summary>
        Private Sub DeleteCurrentContact(ByVal boMySort As Boolean)
            Dim intSortPosition As Integer
            With TheclsContactHelper
                If .IsNothing Then Exit Sub
                intSortPosition = .SortIndexActual()
                .TheContact.Delete()
                DoRestrict()
                If boMySort Then DoSortMySort() Else DoSort()
                If .TheContacts.Count = 0 Then
                    .DBIndex = 0
                Else
                    .GotoSortPosition(Math.Max(1, Math.Min(intSortPosition, .TheContacts.Count)))
                End If
            End With
        End Sub

        ''' <summary>The store appends a new contact, so it is the store's last one.</summary>
        Public Sub SortIndexToLastContact()
            With clsContactGlobal.OL_App.Contacts.Items
                If .Count > 0 Then TheclsContactHelper.SyncByID(.Item(.Count - 1).ItemId)
            End With
        End Sub

        Public Function GetUpdateOrInsertItemID() As Integer
            Return TheclsContactHelper.m_intUpdateOrInsertItemID
        End Function
        Public Sub SetUpdateOrInsertItemID(ByVal id As Integer)
            TheclsContactHelper.m_intUpdateOrInsertItemID = id
        End Sub

        ''' <summary>
        ''' Opens the store again (it reloads its file), lets the form join the new session's events
        ''' and builds the list again; the contact objects of the old session are replaced by those
        ''' at the same index.
        ''' </summary>
        Public Sub ResetPIM()
            clsContactGlobal.OL_App = New InTheHand.WindowsMobile.PocketOutlook.Application
            RaiseEvent ResetConnectToPIM_Events()
            RefreshContacts()
            With TheclsContactHelper
                .DBIndex = Math.Max(1, Math.Min(.DBIndex, .TheContacts.Count))
            End With
        End Sub
    End Class
End Class
