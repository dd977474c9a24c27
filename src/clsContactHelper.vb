Imports InTheHand.WindowsMobile.PocketOutlook

''' <summary>
''' The presenter's access to the contact store: the filtered contacts (TheContacts), the current
''' one (TheContact at the 1-based DBIndex), the sort order over them, field values, moves,
''' searches and the CSV file.
''' </summary>
Public Class clsContactHelper
    Private m_DBIndex As Integer
    Public TheContact As Contact
    Public TheContacts As ContactCollection
    Public m_ContactWorkHelper As Contact
    Public m_intUpdateOrInsertItemID As Integer
    Public objclsContactMySort As New clsContactMySort
    Public objclsContactSpecificSort As New clsContactSpecificSort
    ''' <summary>The masks (comma lists of field numbers) of the braille line and of the details.</summary>
    Public DisplayMasterFields As String = ""
    Public DisplayDetailFields As String = ""

    ''' <summary>A restriction no contact meets, for a filter that the store rejects.</summary>
    Private Const C_RESTRICT_NONE As String = "[FileAs] = ""1"" AND [FileAs] = ""2"""

    Public Event ErrorBeep(ByVal S As String)
    Public Event NewSpeechField(ByRef FieldNumber As Integer)
    Public Event NewBrailleField(ByRef FieldNumber As Integer)
    Public Event NewDisplayDetailBrailleField(ByRef FieldNumber As Integer)

    ''' <summary>
    ''' Setting the index also takes the contact there (Nothing outside 1..Count), so TheContact
    ''' always follows a new position.
    ''' </summary>
    Public Property DBIndex() As Integer
        Get
            Return m_DBIndex
        End Get
        Set(ByVal value As Integer)
            m_DBIndex = value
            SetCurrentContact()
        End Set
    End Property

    Public ReadOnly Property IsNothing() As Boolean
        Get
            Return TheContact Is Nothing
        End Get
    End Property
    ''' <summary>Nothing when there is no current contact.</summary>
    Public ReadOnly Property ItemId() As ItemId
        Get
            If TheContact Is Nothing Then Return Nothing
            Return TheContact.ItemId
        End Get
    End Property
    Public Function GetCurrentContact() As Contact
        Return TheContact
    End Function
    Public Sub SetCurrentContact()
        If 1 <= m_DBIndex And m_DBIndex <= TheContacts.Count Then
            TheContact = TheContacts(m_DBIndex - 1)
        Else
            TheContact = Nothing
        End If
    End Sub

    Public Sub Restrict(ByVal Filter As String, ByRef NoneFound As Boolean)
        Try
            TheContacts = clsContactGlobal.OL_App.Contacts.Items.Restrict(Filter.Trim)
        Catch ex As Exception
            TheContacts = clsContactGlobal.OL_App.Contacts.Items.Restrict(C_RESTRICT_NONE)
        End Try
        NoneFound = (TheContacts.Count = 0)
    End Sub

    Public Sub Update()
        TheContact.Update()
    End Sub

    Public Sub ManageUpdateWithDeleteSpecialEntry(ByVal boDeleteWebPageEntry As Boolean, ByVal boDeleteAnniversaryEntry As Boolean, ByVal boDeleteBirthdayEntry As Boolean)
        If boDeleteWebPageEntry Then TheContact.WebPage = Nothing
        If boDeleteAnniversaryEntry Then TheContact.Anniversary = PoomMinDate
        If boDeleteBirthdayEntry Then TheContact.Birthday = PoomMinDate
    End Sub

    Public Function SyncByID(ByVal ID As ItemId) As Boolean
        For i As Integer = 1 To TheContacts.Count
            If TheContacts(i - 1).ItemId.Equals(ID) Then
                DBIndex = i
                Return True
            End If
        Next
        Return False
    End Function

#Region "Fields"

    ''' <summary>The field numbers of a mask.</summary>
    Public Function MaskFields(ByVal Mask As String) As List(Of Integer)
        MaskFields = New List(Of Integer)
        For Each S As String In modCollectionStuff.FillCollection(Mask)
            MaskFields.Add(CInt(S))
        Next
    End Function

    ''' <summary>
    ''' A field's value as text by its code: dates as the device shows them ("" for no date), the
    ''' body as plain text, the web page as its address.
    ''' </summary>
    Public Function GetField(ByVal C As Contact, ByVal Code As String) As String
        If C Is Nothing Then Return ""
        Select Case Code
            Case "Anniversary", "Birthday"
                Dim D As Date = CDate(CallByName(C, Code, CallType.Get))
                If D = PoomMinDate Then Return ""
                Return Pronto.DateTime.Date2Str(D)
            Case "Body"
                Return body.decode_rtf(body.get_str(C.BodyInk))
            Case "WebPage"
                If C.WebPage Is Nothing Then Return ""
                Return C.WebPage.OriginalString
            Case Else
                Return CStr(CallByName(C, Code, CallType.Get))
        End Select
    End Function

    ''' <summary>
    ''' The reverse of GetField. A date text that cannot be read (also "") leaves the date as it was;
    ''' a web address without a scheme gets "http://".
    ''' </summary>
    Public Sub PutField(ByVal C As Contact, ByVal Code As String, ByVal Val As String)
        Try
            Select Case Code
                Case "Anniversary", "Birthday"
                    CallByName(C, Code, CallType.Let, Pronto.DateTime.Str2Date(Val))
                Case "Body"
                    C.BodyInk = body.GetInk(Val)
                Case "WebPage"
                    If Val = "" Then
                        C.WebPage = Nothing
                    Else
                        If Not Val.Contains("://") Then Val = "http://" & Val
                        C.WebPage = New Uri(Val)
                    End If
                Case Else
                    CallByName(C, Code, CallType.Let, Val)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' One field as braille or speech shows it. Mode is a BRFieldModes/SPFieldModes value: 1 "name:
    ''' value", 2 "value name", else the value alone. An empty field gives its name alone, or "" with
    ''' no names (mode 0) or when OmitEmpty.
    ''' </summary>
    Public Function FieldLine(ByVal C As Contact, ByVal n As Integer, ByVal Mode As Integer, ByVal OmitEmpty As Boolean) As String
        Dim V As String = GetField(C, FieldCode(n))
        If V = "" Then
            If Mode = 0 Or OmitEmpty Then Return ""
            Return Get_LocalisedFieldNameLong(n)
        End If
        Select Case Mode
            Case 1 : Return Get_LocalisedFieldNameLong(n) & ": " & V
            Case 2 : Return V & " " & Get_LocalisedFieldNameLong(n)
            Case Else : Return V
        End Select
    End Function

    ''' <summary>
    ''' The fields of a mask joined by blanks; empty fields are left out, except in
    ''' BRFM_FieldnamesForEmptyField, where they show their name. Mode 0 gives the display line.
    ''' </summary>
    Public Function MaskLine(ByVal C As Contact, ByVal Mask As String, ByVal Mode As Integer) As String
        Dim Parts As New List(Of String)
        Dim S As String
        For Each n As Integer In MaskFields(Mask)
            S = FieldLine(C, n, Mode, Mode <> BRFieldModes.BRFM_FieldnamesForEmptyField)
            If S <> "" Then Parts.Add(S)
        Next
        Return String.Join(" ", Parts.ToArray)
    End Function

    ''' <summary>The detail mask's fields for speech; each field is announced as it is taken.</summary>
    Public Function DetailLine(ByVal C As Contact, ByVal Mode As Integer) As String
        For Each n As Integer In MaskFields(DisplayDetailFields)
            RaiseEvent NewDisplayDetailBrailleField(n)
        Next
        Return MaskLine(C, DisplayDetailFields, Mode)
    End Function

    ''' <summary>
    ''' Moves the field position on the braille line (0 the whole line, k the k-th field of the
    ''' display master mask) and returns it; a move that cannot move beeps and keeps Pos.
    ''' </summary>
    Public Function MoveField(ByVal Pos As Integer, ByVal Where As String) As Integer
        Dim Fields As List(Of Integer) = MaskFields(DisplayMasterFields)
        Dim N As Integer = Fields.Count
        Dim NewPos As Integer = Pos
        Dim FieldNumber As Integer
        Select Case Where
            Case "firstfield" : NewPos = 1
            Case "5fieldsleft" : If Pos > 1 Then NewPos = Math.Max(1, Pos - 5)
            Case "fieldleft" : NewPos = Pos - 1
            Case "fieldright" : NewPos = Pos + 1
            Case "5fieldsright" : NewPos = Math.Min(N, Pos + 5)
            Case "lastfield" : NewPos = N
        End Select
        If NewPos = Pos Or NewPos < 0 Or NewPos > N Then
            RaiseEvent ErrorBeep(Where)
            Return Pos
        End If
        FieldNumber = Fields(Math.Max(NewPos, 1) - 1)
        RaiseEvent NewBrailleField(FieldNumber)
        RaiseEvent NewSpeechField(FieldNumber)
        Return NewPos
    End Function

#End Region

#Region "Sort order"

    Private Function IsMySort() As Boolean
        Return clsXMLContactUser.Get_ContactUserSelected("SORTFUNCTIONTYP") = "1"
    End Function

    ''' <summary>The DBIndex at a 1-based sort position.</summary>
    Public Function GetDBIndex(ByVal SortPos As Integer) As Integer
        If objclsContactSpecificSort.CountEntry > 0 Then Return objclsContactSpecificSort.GetDBIndex(SortPos)
        If IsMySort() Then Return objclsContactMySort.GetDBIndex(SortPos)
        Return SortPos
    End Function

    ''' <summary>The sort position of DBIndex (0 when it has none).</summary>
    Public Function SortIndexActual() As Integer
        If objclsContactSpecificSort.CountEntry > 0 Then Return objclsContactSpecificSort.GetSortIndex(m_DBIndex)
        If IsMySort() Then Return objclsContactMySort.GetSortIndex(m_DBIndex)
        Return m_DBIndex
    End Function

    Public Function GetSortedContactsCount(ByVal SortType As String) As Integer
        Return TheContacts.Count
    End Function

    Private Function ContactAt(ByVal SortPos As Integer) As Contact
        Return TheContacts(GetDBIndex(SortPos) - 1)
    End Function

    Public Sub FirstContact()
        DBIndex = GetDBIndex(1)
    End Sub
    Public Sub LastContact()
        DBIndex = GetDBIndex(TheContacts.Count)
    End Sub

    ''' <summary>Goes to a sort position; one outside 1..Count beeps and stays.</summary>
    Public Function GotoSortPosition(ByVal SortPos As Integer) As Boolean
        If SortPos < 1 Or SortPos > TheContacts.Count Then
            RaiseEvent ErrorBeep(SortPos.ToString)
            Return False
        End If
        DBIndex = GetDBIndex(SortPos)
        Return True
    End Function

    ''' <summary>Moves Delta sort positions, clamped to the first and last; a move from an end beeps.</summary>
    Public Function MoveContact(ByVal Delta As Integer) As Boolean
        Dim Pos As Integer = SortIndexActual()
        If (Delta < 0 And Pos <= 1) Or (Delta > 0 And Pos >= TheContacts.Count) Then
            RaiseEvent ErrorBeep(Delta.ToString)
            Return False
        End If
        Return GotoSortPosition(Math.Max(1, Math.Min(TheContacts.Count, Pos + Delta)))
    End Function

    ''' <summary>Goes to the first contact in sort order whose display line starts with S; none beeps.</summary>
    Public Function GotoStartsWith(ByVal S As String) As Boolean
        For Pos As Integer = 1 To TheContacts.Count
            If MaskLine(ContactAt(Pos), DisplayMasterFields, 0).StartsWith(S, StringComparison.CurrentCultureIgnoreCase) Then
                Return GotoSortPosition(Pos)
            End If
        Next
        RaiseEvent ErrorBeep(S)
        Return False
    End Function

    ''' <summary>The store sorts TheContacts itself.</summary>
    Public Sub Sort(ByVal SortType As String)
        TheContacts.Sort(SortType, False)
    End Sub

    ''' <summary>
    ''' The sort key: the display line for the display sort, the date for a date field, else the
    ''' field's text.
    ''' </summary>
    Private Function SortKey(ByVal C As Contact, ByVal SortType As String) As Object
        Dim Code As String = SortType.Trim("["c, "]"c)
        Select Case Code
            Case clsContactMySort.C_SORTTYPE_PRONTODISPLAY : Return MaskLine(C, DisplayMasterFields, 0)
            Case "Anniversary", "Birthday" : Return CDate(CallByName(C, Code, CallType.Get))
            Case Else : Return GetField(C, Code)
        End Select
    End Function

    ''' <summary>The program's own sort of TheContacts (clsContactMySort).</summary>
    Public Sub MyContactSort(ByVal SortType As String)
        Dim Key As Object
        Dim n As Integer = TheContacts.Count
        objclsContactMySort.StartMySort(n)
        For i As Integer = 1 To n
            Key = SortKey(TheContacts(i - 1), SortType)
            If TypeOf Key Is Date Then
                objclsContactMySort.InsertMySortDataDate(i, TheContacts(i - 1).ItemId.Value, CDate(Key))
            Else
                objclsContactMySort.InsertMySortData(i, TheContacts(i - 1).ItemId.Value, CStr(Key))
            End If
        Next
        objclsContactMySort.FinishMySort(SortType)
    End Sub

    ''' <summary>Puts the current contact's key into the own sort after an update (1) or insert (2).</summary>
    Public Sub MyContactSortUpdate(ByVal SortType As String, ByVal intIndexOfBeforeUpdate As Integer, ByVal intIndexOfAfterUpdate As Integer, ByVal intItemIdValue As Integer, ByVal intUpdateOrInsert As Integer)
        Dim Key As Object = SortKey(TheContact, SortType)
        If TypeOf Key Is Date Then
            objclsContactMySort.UpdateOrInsertMySortData(intIndexOfBeforeUpdate, intIndexOfAfterUpdate, intUpdateOrInsert, intItemIdValue, CDate(Key))
        Else
            objclsContactMySort.UpdateOrInsertMySortData(intIndexOfBeforeUpdate, intIndexOfAfterUpdate, intUpdateOrInsert, intItemIdValue, CStr(Key))
        End If
    End Sub

#End Region

#Region "Search"

    ''' <summary>
    ''' Looks from sort position Pos in steps of StepDir for a contact with S in a field of the
    ''' master mask (and of the detail mask when DetailToo), and makes it current.
    ''' </summary>
    Private Function Search(ByVal S As String, ByVal DetailToo As Boolean, ByVal Pos As Integer, ByVal StepDir As Integer, ByVal NotFound As SearchResult) As SearchResult
        Dim Fields As List(Of Integer) = MaskFields(DisplayMasterFields)
        If TheContacts.Count = 0 Then Return SearchResult.SearchNoData
        If DetailToo Then Fields.AddRange(MaskFields(DisplayDetailFields))
        Do While 1 <= Pos And Pos <= TheContacts.Count
            For Each n As Integer In Fields
                If GetField(ContactAt(Pos), FieldCode(n)).IndexOf(S, StringComparison.CurrentCultureIgnoreCase) >= 0 Then
                    DBIndex = GetDBIndex(Pos)
                    Return SearchResult.SearchOK
                End If
            Next
            Pos += StepDir
        Loop
        Return NotFound
    End Function

    Public Function SearchFromFirstContactSearchInDisplayDetailMaskToo(ByVal S As String) As SearchResult
        Return Search(S, True, 1, 1, SearchResult.SearchNotFound)
    End Function
    Public Function SearchFromFirstContactSearchOnlyInDisplayMasterMask(ByVal S As String) As SearchResult
        Return Search(S, False, 1, 1, SearchResult.SearchNotFound)
    End Function
    Public Function SearchFromLastContactSearchInDisplayDetailMaskToo(ByVal S As String) As SearchResult
        Return Search(S, True, TheContacts.Count, -1, SearchResult.SearchNotFound)
    End Function
    Public Function SearchFromLastContactSearchOnlyInDisplayMasterMask(ByVal S As String) As SearchResult
        Return Search(S, False, TheContacts.Count, -1, SearchResult.SearchNotFound)
    End Function
    Public Function SearchNextContactSearchInDisplayDetailMaskToo(ByVal S As String) As SearchResult
        Return Search(S, True, SortIndexActual() + 1, 1, SearchResult.SearchAtBottom)
    End Function
    Public Function SearchNextContactSearchOnlyInDisplayMasterMask(ByVal S As String) As SearchResult
        Return Search(S, False, SortIndexActual() + 1, 1, SearchResult.SearchAtBottom)
    End Function
    Public Function SearchPrevContactSearchInDisplayDetailMaskToo(ByVal S As String) As SearchResult
        Return Search(S, True, SortIndexActual() - 1, -1, SearchResult.SearchAtTop)
    End Function
    Public Function SearchPrevContactOnlyInDisplayMasterMask(ByVal S As String) As SearchResult
        Return Search(S, False, SortIndexActual() - 1, -1, SearchResult.SearchAtTop)
    End Function

#End Region

#Region "CSV file"

    Private Function CSVValue(ByVal S As String) As String
        If S.IndexOfAny(New Char() {","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return S
        Return """" & S.Replace("""", """""") & """"
    End Function

    ''' <summary>
    ''' Writes the chosen contacts (all, the filtered ones in sort order, or the current one) with
    ''' the chosen fields as a CSV file: a line of field names, then one line per contact.
    ''' </summary>
    Public Sub WriteContactDataInCSVFileFkt(ByVal strContactSelectionTypPara As String, ByVal strContactDataFieldsTypPara As String, ByVal strFileNameAndPath As String, ByRef ContactsWritten As Integer)
        Dim Fields As New List(Of Integer)
        Dim Contacts As New List(Of Contact)
        Dim Line As New List(Of String)

        Select Case strContactDataFieldsTypPara
            Case clsContactDefines.C_CONTACTDATAFIELDSTYPE_DISPLAYMASK
                Fields = MaskFields(DisplayMasterFields)
            Case clsContactDefines.C_CONTACTDATAFIELDSTYPE_DETAILMASK
                Fields = MaskFields(DisplayDetailFields)
            Case clsContactDefines.C_CONTACTDATAFIELDSTYPE_DISPLAYANDDETAILMASK
                Fields = MaskFields(DisplayMasterFields)
                For Each n As Integer In MaskFields(DisplayDetailFields)
                    If Not Fields.Contains(n) Then Fields.Add(n)
                Next
            Case Else
                For n As Integer = 1 To FieldCount
                    Fields.Add(n)
                Next
        End Select

        Select Case strContactSelectionTypPara
            Case clsContactDefines.C_CONTACTSELECTIONTYPE_ALL
                For Each C As Contact In clsContactGlobal.OL_App.Contacts.Items
                    Contacts.Add(C)
                Next
            Case clsContactDefines.C_CONTACTSELECTIONTYPE_CURRENT
                If TheContact IsNot Nothing Then Contacts.Add(TheContact)
            Case Else
                For Pos As Integer = 1 To TheContacts.Count
                    Contacts.Add(ContactAt(Pos))
                Next
        End Select

        Using W As New IO.StreamWriter(strFileNameAndPath)
            For Each n As Integer In Fields
                Line.Add(CSVValue(Get_LocalisedFieldNameLong(n)))
            Next
            W.WriteLine(String.Join(",", Line.ToArray))
            For Each C As Contact In Contacts
                Line.Clear()
                For Each n As Integer In Fields
                    Line.Add(CSVValue(GetField(C, FieldCode(n))))
                Next
                W.WriteLine(String.Join(",", Line.ToArray))
            Next
        End Using
        ContactsWritten = Contacts.Count
    End Sub

#End Region

End Class
