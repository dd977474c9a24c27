''' <summary>
''' Keeps a sorted view of a contact list as an ArrayList of clsSortData entries, each pairing a
''' sort value with a 1-based DB index and an item ID. A full build calls StartMySort to size the
''' list, then InsertMySortData once per contact to fill the slot at its DB index, then FinishMySort
''' to sort by value. After that, GetDBIndex and GetSortIndex translate between 1-based display rows
''' and DB indices. UpdateOrInsertMySortData keeps both the order and the DB indices consistent
''' after a single edit or insert without sorting again. In "FileAs" mode nothing is sorted and both
''' lookups return their argument unchanged.
''' </summary>
Public Class clsContactMySort
    Inherits System.Collections.ArrayList
    'Member
    Public Const C_SORTTYPE_PRONTODISPLAY As String = "SORTTYPE_PRONTODISPLAY"
    Public Const C_SORTTYPE_PRONTODISPLAY_WITHBRACKETS As String = "[SORTTYPE_PRONTODISPLAY]"

    ''' <summary>
    ''' Display rows and DB indices are 1-based while ArrayList positions are 0-based, and this
    ''' offset converts between them: row 1 is list position 0.
    ''' </summary>
    Private Const cINDEXOFFSET As Integer = 1

    ''' <summary>
    ''' One sort entry. CompareTo lets ArrayList.Sort and the insertion searches below order entries
    ''' by the value field that the entry's current type names.
    ''' </summary>
    Private Class clsSortData
        Implements IComparable

        Private m_intDBCollectionIndex As Integer
        Private m_intItemID As Integer
        ''' <summary>
        ''' Names the live value field. Each valued constructor and setter switches it, so only the
        ''' most recently stored kind of value is compared, while the other two fields keep whatever
        ''' they held.
        ''' </summary>
        Private m_enSortValueTyp As ContactFieldDataTyp
        Private m_strSortValue As String
        Private m_intSortValue As Integer
        Private m_dateSortValue As Date

        ''' <summary>
        ''' Leaves every field at its default. StartMySort creates blank entries this way for
        ''' InsertMySortData to fill.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Each valued constructor stores one kind of value and sets the comparison kind to match.
        ''' Entries built this way come from UpdateOrInsertMySortData.
        ''' </summary>
        Public Sub New(ByVal intDBCollectionIndex As Integer, ByVal intItemID As Integer, ByVal strSortValue As String)
            m_intDBCollectionIndex = intDBCollectionIndex
            m_intItemID = intItemID
            m_strSortValue = strSortValue
            m_enSortValueTyp = ContactFieldDataTyp.DataTyp_String
        End Sub

        Public Sub New(ByVal intDBCollectionIndex As Integer, ByVal intItemID As Integer, ByVal intSortValue As Integer)
            m_intDBCollectionIndex = intDBCollectionIndex
            m_intItemID = intItemID
            m_intSortValue = intSortValue
            m_enSortValueTyp = ContactFieldDataTyp.DataTyp_int
        End Sub

        Public Sub New(ByVal intDBCollectionIndex As Integer, ByVal intItemID As Integer, ByVal dateSortValue As Date)
            m_intDBCollectionIndex = intDBCollectionIndex
            m_intItemID = intItemID
            m_dateSortValue = dateSortValue
            m_enSortValueTyp = ContactFieldDataTyp.DataTyp_Date
        End Sub

        ''' <summary>
        ''' The receiver's type picks the field, so an entry of another kind is compared by its
        ''' field of the receiver's kind, whatever that field holds. A type outside the three cases
        ''' reaches the same exception as an argument that is not a clsSortData.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

            If TypeOf obj Is clsSortData Then
                Dim objCheckObject As clsSortData
                objCheckObject = DirectCast(obj, clsSortData)
                Select Case m_enSortValueTyp
                    Case ContactFieldDataTyp.DataTyp_String
                        Return Me.m_strSortValue.CompareTo(objCheckObject.m_strSortValue)
                    Case ContactFieldDataTyp.DataTyp_int
                        Return Me.m_intSortValue.CompareTo(objCheckObject.m_intSortValue)
                    Case ContactFieldDataTyp.DataTyp_Date
                        Return Me.m_dateSortValue.CompareTo(objCheckObject.m_dateSortValue)
                End Select
            End If
            Throw New ArgumentException("object is not a clsSortData")
        End Function

        Public ReadOnly Property SortValueSTRING() As String
            Get
                Return m_strSortValue
            End Get
        End Property
        Public Sub SetSortValueString(ByRef strValue As String)
            m_strSortValue = strValue
            m_enSortValueTyp = ContactFieldDataTyp.DataTyp_String
        End Sub

        Public Property SortValueINTEGER() As Integer
            Get
                Return m_intSortValue
            End Get
            Set(ByVal value As Integer)
                m_intSortValue = value
                m_enSortValueTyp = ContactFieldDataTyp.DataTyp_int
            End Set
        End Property

        Public Property SortValueDate() As Date
            Get
                Return m_dateSortValue
            End Get
            Set(ByVal value As Date)
                m_dateSortValue = value
                m_enSortValueTyp = ContactFieldDataTyp.DataTyp_Date
            End Set
        End Property

        Public Property DBCollectionIndex() As Integer
            Get
                Return m_intDBCollectionIndex
            End Get
            Set(ByVal value As Integer)
                m_intDBCollectionIndex = value
            End Set
        End Property

        Public Property ItemID() As Integer
            Get
                Return m_intItemID
            End Get
            Set(ByVal value As Integer)
                m_intItemID = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Set by FinishMySort. While it is True the list is left unsorted and both lookups pass their
    ''' argument through. UpdateOrInsertMySortData does not read it.
    ''' </summary>
    Private boModusFileAs As Boolean = False
    'Methoden
    Public Sub New()
    End Sub

    Public Function CountEntry() As Integer
        Return MyBase.Count
    End Function

    ''' <summary>
    ''' Maps a 1-based display row to the DB index stored at that row. For example, if list position
    ''' 0 holds DB index 7, row 1 gives 7. In FileAs mode, with an empty list, or on any exception
    ''' such as a row out of range, the row number itself comes back.
    ''' </summary>
    Public Function GetDBIndex(ByVal intShowIndexPara As Integer) As Integer
        'Return die tatsächliche Zeile
        Try
            If boModusFileAs Then
                Return intShowIndexPara
            End If
            If MyBase.Count = 0 Then
                Return intShowIndexPara
            End If
            ' After FinishMySort, row 1 reads the entry that sorts first by CompareTo.
            Return DirectCast(MyBase.Item(intShowIndexPara - cINDEXOFFSET), clsSortData).DBCollectionIndex
        Catch ex As Exception
            Return intShowIndexPara
        End Try
    End Function

    ''' <summary>
    ''' The reverse of GetDBIndex, done by linear search: it returns the 1-based row of the first
    ''' entry holding the DB index. FileAs mode, an empty list or an exception return the argument
    ''' unchanged.
    ''' </summary>
    Public Function GetSortIndex(ByVal intDBIndexPara As Integer) As Integer
        Try
            If boModusFileAs Then
                Return intDBIndexPara
            End If
            If MyBase.Count = 0 Then
                Return intDBIndexPara
            End If
            For i As Integer = 0 To MyBase.Count - 1
                If DirectCast(MyBase.Item(i), clsSortData).DBCollectionIndex = intDBIndexPara Then
                    Return (i + cINDEXOFFSET)
                End If
            Next
            ' Reached only when the search finds no match. 0 is never a valid 1-based row, so a
            ' caller can tell this case apart.
            Return 0
        Catch ex As Exception
            Return intDBIndexPara
        End Try
    End Function

    Public Sub ClearMySort()
        MyBase.Clear()
    End Sub

    ''' <summary>
    ''' Resizes the list to the contact count while keeping existing entries and their values. For
    ''' example, 1 entry with a count of 3 appends two blank entries. A count of zero empties the
    ''' list, and then neither branch runs.
    ''' </summary>
    Public Sub StartMySort(ByVal intContactsCount As Integer)
        If intContactsCount = 0 Then
            Me.ClearMySort()
        End If

        If intContactsCount > Me.CountEntry Then
            For i As Integer = 1 To intContactsCount - Me.CountEntry
                MyBase.Add(New clsSortData)
            Next
        ElseIf intContactsCount < Me.CountEntry Then
            ' Removes from position intContactsCount to the end, so 5 entries with a count of 3
            ' lose positions 3 and 4.
            MyBase.RemoveRange(intContactsCount, Me.CountEntry - intContactsCount)
        End If
    End Sub

    ''' <summary>
    ''' Meant to follow all InsertMySortData calls. Any text other than "FileAs" sorts the whole
    ''' list, and the mode stays set until the next call.
    ''' </summary>
    Public Sub FinishMySort(ByVal strSortTypeText As String)
        If strSortTypeText = "FileAs" Then
            boModusFileAs = True
        Else
            boModusFileAs = False
            ' ArrayList.Sort is not stable, so entries with equal values may end up in any order
            ' among themselves.
            MyBase.Sort()
        End If
    End Sub

    ''' <summary>
    ''' Fills the entry at list position intDBCollectionIndex - 1. That position matches the DB
    ''' index only while the list is still in the order StartMySort built, that is, before
    ''' FinishMySort sorts it. The entry must already exist, and an index out of range raises an
    ''' exception to the caller.
    ''' </summary>
    Public Sub InsertMySortData(ByVal intDBCollectionIndex As Integer, ByVal intItemID As Integer, ByRef strSortValue As String)
        DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).DBCollectionIndex = intDBCollectionIndex
        DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).ItemID = intItemID
        DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).SetSortValueString(strSortValue)
    End Sub

    ''' <summary>
    ''' Uses the same slot rule as the string overload and stores the value through the Integer
    ''' setter.
    ''' </summary>
    Public Sub InsertMySortData(ByVal intDBCollectionIndex As Integer, ByVal intItemID As Integer, ByVal intSortValue As Integer)
        DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).DBCollectionIndex = intDBCollectionIndex
        DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).ItemID = intItemID
        DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).SortValueINTEGER = intSortValue
    End Sub

    ''' <summary>
    ''' Unlike the two overloads above, an index out of range is caught here and nothing is stored.
    ''' </summary>
    Public Sub InsertMySortDataDate(ByVal intDBCollectionIndex As Integer, ByVal intItemID As Integer, ByVal dateSortValue As Date)
        Try
            DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).DBCollectionIndex = intDBCollectionIndex
            DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).ItemID = intItemID
            DirectCast(MyBase.Item(intDBCollectionIndex - cINDEXOFFSET), clsSortData).SortValueDate = dateSortValue
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adjusts the sorted list after one contact changed (intUpdateOrInsert = 1) or was inserted
    ''' (any other value). Both positions arrive 0-based and are shifted to 1-based DB indices
    ''' first. Any exception ends the call silently.
    ''' </summary>
    Public Sub UpdateOrInsertMySortData(ByVal intIndexOfBeforeUpdate As Integer, ByVal intIndexOfAfterUpdate As Integer, ByVal intUpdateOrInsert As Integer, ByVal intItemID As Integer, ByVal strSortValue As String)
        Dim intIndexNew As Integer
        Dim intIndex As Integer
        Dim intItemIndex As Integer

        Dim objItemNew As clsSortData

        Try
            intItemIndex = -1
            intIndexOfBeforeUpdate += cINDEXOFFSET
            intIndexOfAfterUpdate += cINDEXOFFSET

            If intUpdateOrInsert = 1 Then
                'Änderung
                For intIndex = 0 To MyBase.Count - 1
                    ' The entry to update is found by item ID, not by position, and the first
                    ' match wins.
                    If DirectCast(MyBase.Item(intIndex), clsSortData).ItemID = intItemID Then
                        intItemIndex = intIndex
                        Exit For
                    End If
                Next

                ' No entry carries this item ID, so the list is left as it is.
                If intItemIndex < 0 Then Return

                ' The DB position is unchanged, so only a changed sort value can move the entry
                ' within the sorted list.
                If intIndexOfBeforeUpdate = intIndexOfAfterUpdate Then
                    'unveränderte Position
                    If String.Compare(DirectCast(MyBase.Item(intItemIndex), clsSortData).SortValueSTRING, strSortValue) = 0 Then
                        'Position und Sortwert unverändert
                        'OK nichts zu tun
                        Exit Sub
                    End If

                    'Sortwert geändert
                    MyBase.RemoveAt(intItemIndex)

                    ' The search stops at the first entry that compares greater, so the
                    ' re-inserted entry goes after all entries with an equal value. CompareTo runs
                    ' on the existing entry, so that entry's value kind picks the field compared.
                    objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, strSortValue)
                    intIndexNew = -1
                    For intIndex = 0 To MyBase.Count - 1
                        If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                            intIndexNew = intIndex
                            Exit For
                        End If
                    Next
                    ' No entry sorts after the new value, for example when it is the largest, so
                    ' it is appended.
                    If intIndexNew < 0 Then
                        MyBase.Add(objItemNew)
                    Else
                        MyBase.Insert(intIndexNew, objItemNew)
                    End If
                Else
                    'Änderung der Position
                    If String.Compare(DirectCast(MyBase.Item(intItemIndex), clsSortData).SortValueSTRING, strSortValue) = 0 Then
                        'Position geändert, Sortwert nicht

                        For intIndex = 0 To MyBase.Count - 1

                            ' Moving from DB index b to a later index a closes the gap: entries in
                            ' (b, a] move up by one, so b=3 and a=6 turn 4, 5, 6 into 3, 4, 5.
                            ' Moving earlier, entries in [a, b) move down by one. The moved entry
                            ' holds b, which neither range includes.
                            If intIndexOfBeforeUpdate < intIndexOfAfterUpdate Then
                                If intIndexOfBeforeUpdate < DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate >= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex - 1
                                End If
                            Else
                                If intIndexOfBeforeUpdate > DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate <= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                                End If
                            End If
                        Next
                        ' The moved entry keeps its list position, because its value is unchanged,
                        ' and takes the new DB index.
                        DirectCast(MyBase.Item(intItemIndex), clsSortData).DBCollectionIndex = intIndexOfAfterUpdate
                    Else
                        'Position und Sortwert geändert
                        MyBase.RemoveAt(intItemIndex)
                        objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, strSortValue)
                        intIndexNew = -1

                        ' The old entry is already removed, so this single pass renumbers the
                        ' remaining entries as in the branch above and also finds the insertion
                        ' point. The new entry already carries the target DB index and is never
                        ' renumbered.
                        For intIndex = 0 To MyBase.Count - 1

                            If intIndexNew < 0 Then
                                If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                                    intIndexNew = intIndex
                                End If
                            End If

                            If intIndexOfBeforeUpdate < intIndexOfAfterUpdate Then
                                If intIndexOfBeforeUpdate < DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate >= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex - 1
                                End If
                            Else
                                If intIndexOfBeforeUpdate > DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate <= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                                End If
                            End If

                        Next
                        ' If the removal emptied the list, the loop does not run and the entry is
                        ' simply added.
                        If intIndexNew < 0 Then
                            MyBase.Add(objItemNew)
                        Else
                            MyBase.Insert(intIndexNew, objItemNew)
                        End If
                    End If
                End If

            Else
                'Neue Daten einfügen
                objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, strSortValue)
                intIndexNew = -1
                For intIndex = 0 To MyBase.Count - 1
                    ' To make room, every entry at or after the new DB index moves back by one.
                    ' For example, inserting at 0-based position 2 (DB index 3) turns 3, 4 into 4,
                    ' 5. The same pass finds the first entry that sorts after the new one.
                    If TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex >= intIndexOfAfterUpdate Then
                        TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                    End If

                    If intIndexNew < 0 Then
                        If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                            intIndexNew = intIndex
                        End If
                    End If

                Next
                If intIndexNew < 0 Then
                    MyBase.Add(objItemNew)
                Else
                    MyBase.Insert(intIndexNew, objItemNew)
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The integer twin of the string overload above. An unchanged value is detected by equal
    ''' integers instead of String.Compare returning 0.
    ''' </summary>
    Public Sub UpdateOrInsertMySortData(ByVal intIndexOfBeforeUpdate As Integer, ByVal intIndexOfAfterUpdate As Integer, ByVal intUpdateOrInsert As Integer, ByVal intItemID As Integer, ByVal intSortValue As Integer)
        Dim intIndexNew As Integer
        Dim intIndex As Integer
        Dim intItemIndex As Integer

        Dim objItemNew As clsSortData

        Try
            intItemIndex = -1
            intIndexOfBeforeUpdate += cINDEXOFFSET
            intIndexOfAfterUpdate += cINDEXOFFSET

            If intUpdateOrInsert = 1 Then
                'Änderung
                For intIndex = 0 To MyBase.Count - 1
                    If DirectCast(MyBase.Item(intIndex), clsSortData).ItemID = intItemID Then
                        intItemIndex = intIndex
                        Exit For
                    End If
                Next

                If intItemIndex < 0 Then Return

                If intIndexOfBeforeUpdate = intIndexOfAfterUpdate Then
                    'unveränderte Position
                    If DirectCast(MyBase.Item(intItemIndex), clsSortData).SortValueINTEGER = intSortValue Then
                        'Position und Sortwert unverändert
                        'OK nichts zu tun
                        Exit Sub
                    End If

                    'Sortwert geändert
                    MyBase.RemoveAt(intItemIndex)

                    ' The rebuilt entry keeps the DB index and item ID and carries the new integer
                    ' value.
                    objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, intSortValue)
                    intIndexNew = -1
                    For intIndex = 0 To MyBase.Count - 1
                        If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                            intIndexNew = intIndex
                            Exit For
                        End If
                    Next
                    If intIndexNew < 0 Then
                        MyBase.Add(objItemNew)
                    Else
                        MyBase.Insert(intIndexNew, objItemNew)
                    End If
                Else
                    'Änderung der Position
                    If DirectCast(MyBase.Item(intItemIndex), clsSortData).SortValueINTEGER = intSortValue Then
                        'Position geändert, Sortwert nicht

                        For intIndex = 0 To MyBase.Count - 1

                            If intIndexOfBeforeUpdate < intIndexOfAfterUpdate Then
                                If intIndexOfBeforeUpdate < DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate >= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex - 1
                                End If
                            Else
                                If intIndexOfBeforeUpdate > DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate <= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                                End If
                            End If

                        Next
                        DirectCast(MyBase.Item(intItemIndex), clsSortData).DBCollectionIndex = intIndexOfAfterUpdate

                    Else
                        'Position und Sortwert geändert
                        MyBase.RemoveAt(intItemIndex)
                        objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, intSortValue)
                        intIndexNew = -1

                        For intIndex = 0 To MyBase.Count - 1

                            If intIndexNew < 0 Then
                                If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                                    intIndexNew = intIndex
                                End If
                            End If

                            If intIndexOfBeforeUpdate < intIndexOfAfterUpdate Then
                                If intIndexOfBeforeUpdate < DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate >= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex - 1
                                End If
                            Else
                                If intIndexOfBeforeUpdate > DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate <= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                                End If
                            End If

                        Next
                        If intIndexNew < 0 Then
                            MyBase.Add(objItemNew)
                        Else
                            MyBase.Insert(intIndexNew, objItemNew)
                        End If
                    End If
                End If

            Else
                'Neue Daten einfügen
                objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, intSortValue)
                intIndexNew = -1
                For intIndex = 0 To MyBase.Count - 1
                    ' Insert does no lookup by item ID, and the entry is added alongside any
                    ' existing ones.
                    If TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex >= intIndexOfAfterUpdate Then
                        TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                    End If

                    If intIndexNew < 0 Then
                        If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                            intIndexNew = intIndex
                        End If
                    End If

                Next
                ' An empty list gets the entry as its only element, with DB index
                ' intIndexOfAfterUpdate already shifted to 1-based.
                If intIndexNew < 0 Then
                    MyBase.Add(objItemNew)
                Else
                    MyBase.Insert(intIndexNew, objItemNew)
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The Date twin of the string overload. Date equality decides whether the value changed, and
    ''' entries compare through Date.CompareTo.
    ''' </summary>
    Public Sub UpdateOrInsertMySortData(ByVal intIndexOfBeforeUpdate As Integer, ByVal intIndexOfAfterUpdate As Integer, ByVal intUpdateOrInsert As Integer, ByVal intItemID As Integer, ByVal dateSortValue As Date)
        Dim intIndexNew As Integer
        Dim intIndex As Integer
        Dim intItemIndex As Integer

        Dim objItemNew As clsSortData

        Try
            intItemIndex = -1
            intIndexOfBeforeUpdate += cINDEXOFFSET
            intIndexOfAfterUpdate += cINDEXOFFSET

            If intUpdateOrInsert = 1 Then
                'Änderung
                For intIndex = 0 To MyBase.Count - 1
                    If DirectCast(MyBase.Item(intIndex), clsSortData).ItemID = intItemID Then
                        intItemIndex = intIndex
                        Exit For
                    End If
                Next

                If intItemIndex < 0 Then Return

                If intIndexOfBeforeUpdate = intIndexOfAfterUpdate Then
                    'unveränderte Position
                    If DirectCast(MyBase.Item(intItemIndex), clsSortData).SortValueDate = dateSortValue Then
                        'Position und Sortwert unverändert
                        'OK nichts zu tun
                        Exit Sub
                    End If

                    'Sortwert geändert
                    MyBase.RemoveAt(intItemIndex)

                    objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, dateSortValue)
                    intIndexNew = -1
                    For intIndex = 0 To MyBase.Count - 1
                        If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                            intIndexNew = intIndex
                            Exit For
                        End If
                    Next
                    If intIndexNew < 0 Then
                        MyBase.Add(objItemNew)
                    Else
                        MyBase.Insert(intIndexNew, objItemNew)
                    End If
                Else
                    'Änderung der Position
                    If DirectCast(MyBase.Item(intItemIndex), clsSortData).SortValueDate = dateSortValue Then
                        'Position geändert, Sortwert nicht

                        For intIndex = 0 To MyBase.Count - 1

                            If intIndexOfBeforeUpdate < intIndexOfAfterUpdate Then
                                If intIndexOfBeforeUpdate < DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate >= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex - 1
                                End If
                            Else
                                ' Moving earlier, for example from 0-based 4 to 1 (DB 5 to 2):
                                ' entries with DB index 2, 3, 4 become 3, 4, 5, and the moved
                                ' entry then takes 2.
                                If intIndexOfBeforeUpdate > DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate <= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                                End If
                            End If

                        Next
                        DirectCast(MyBase.Item(intItemIndex), clsSortData).DBCollectionIndex = intIndexOfAfterUpdate

                    Else
                        'Position und Sortwert geändert
                        MyBase.RemoveAt(intItemIndex)
                        objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, dateSortValue)
                        intIndexNew = -1

                        For intIndex = 0 To MyBase.Count - 1

                            If intIndexNew < 0 Then
                                If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                                    intIndexNew = intIndex
                                End If
                            End If

                            If intIndexOfBeforeUpdate < intIndexOfAfterUpdate Then
                                If intIndexOfBeforeUpdate < DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate >= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex - 1
                                End If
                            Else
                                If intIndexOfBeforeUpdate > DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex AndAlso intIndexOfAfterUpdate <= DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex Then
                                    DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = DirectCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                                End If
                            End If

                        Next
                        If intIndexNew < 0 Then
                            MyBase.Add(objItemNew)
                        Else
                            MyBase.Insert(intIndexNew, objItemNew)
                        End If
                    End If
                End If

            Else
                'Neue Daten einfügen
                objItemNew = New clsSortData(intIndexOfAfterUpdate, intItemID, dateSortValue)
                intIndexNew = -1
                For intIndex = 0 To MyBase.Count - 1
                    ' Renumbering and the insertion search share one pass. The renumbering does
                    ' not affect the comparisons, which read only the sort values.
                    If TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex >= intIndexOfAfterUpdate Then
                        TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex = TryCast(MyBase.Item(intIndex), clsSortData).DBCollectionIndex + 1
                    End If

                    If intIndexNew < 0 Then
                        If TryCast(MyBase.Item(intIndex), clsSortData).CompareTo(objItemNew) > 0 Then
                            intIndexNew = intIndex
                        End If
                    End If

                Next
                If intIndexNew < 0 Then
                    MyBase.Add(objItemNew)
                Else
                    MyBase.Insert(intIndexNew, objItemNew)
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

    'Private Methoden
    Private Sub Add(ByVal objclsSortData As clsSortData)
        MyBase.Add(objclsSortData)
    End Sub

    ''' <summary>
    ''' Gives typed access to the entry at a 0-based position. DirectCast throws if the element is
    ''' not a clsSortData.
    ''' </summary>
    Private Function Item(ByVal index As Integer) As clsSortData
        Return DirectCast(MyBase.Item(index), clsSortData)
    End Function

End Class
