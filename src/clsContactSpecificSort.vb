' Keeps a list of entries sorted by a string key, so a view can map its 1-based display positions
' to indices in a separate DB collection and back. Callers clear it, insert one entry per record,
' and then call FinishSpecificSort, which sorts the list and computes CountRelevant. Keys such as
' the three-digit day distance from GetMonthAndDayDifferenceFromNow are what the "999" marker
' check in GetDBIndexLastBirthdayFromNowWithoutPoomMinDate expects. While the list is empty, the
' index lookups return their input unchanged, so the view falls back to DB order.
Option Explicit On 

Imports System.Text

Public Class clsContactSpecificSort
    Inherits ArrayList

    ''' <summary>
    ''' Display positions are 1-based while the ArrayList is 0-based, and this offset converts
    ''' between them.
    ''' </summary>
    Private Const cINDEXOFFSET As Integer = 1
    ''' <summary>
    ''' Sort key used for PoomMinDate. As a three-digit string it sorts after every day-distance
    ''' key, so those entries end up last.
    ''' </summary>
    Private Const cPOOMMINDATEMARK As Integer = 999

    ''' <summary>
    ''' When True, every entry counts as relevant, including PoomMinDate entries.
    ''' </summary>
    Private m_boShowPoomMinDateBirthday As Boolean = False
    ''' <summary>
    ''' Number of leading sorted entries whose key is not the marker. FinishSpecificSort sets it and
    ''' ClearSpecificSort resets it.
    ''' </summary>
    Private m_intCountRelevant As Integer = 0

    ''' <summary>
    ''' Pairs a DB collection index and an item ID with its sort key. ArrayList.Sort orders entries
    ''' through CompareTo by the key string alone.
    ''' </summary>
    Private Class clsSortData
        Implements IComparable

        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            If TypeOf obj Is clsSortData Then
                Dim objOther As clsSortData = CType(obj, clsSortData)
                ' Keys of equal length made of digits compare the same as their numbers would, for
                ' example "005" before "120".
                Return m_strSortValue.CompareTo(objOther.m_strSortValue)
            Else
                Throw New ArgumentException("object is not a clsSortData")
            End If
        End Function

        Public Property SortValue() As String
            Get
                Return m_strSortValue
            End Get
            Set(ByVal value As String)
                m_strSortValue = value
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

        Private m_intDBCollectionIndex As Integer
        Private m_intItemID As Integer
        Private m_strSortValue As String

        Public Sub New(ByVal intDBCollectionIndex As Integer, ByVal intItemID As Integer, ByVal strSortValue As String)
            m_intDBCollectionIndex = intDBCollectionIndex
            m_intItemID = intItemID
            m_strSortValue = strSortValue
        End Sub

    End Class

    Public ReadOnly Property CountRelevant() As Integer
        Get
            CountRelevant = m_intCountRelevant
        End Get
    End Property

    ' Returns the actual count of entries in this sorted collection
    Public Function CountEntry() As Integer
        CountEntry = MyBase.Count
    End Function

    ' returns the DB collection index for a view index of the sorted collection
    Public Function GetDBIndex(ByVal intShowIndexPara As Integer) As Integer
        Try
            ' An empty list means no specific sort is active, so the view index is used directly
            ' as the DB index.
            If MyBase.Count = 0 Then
                Return intShowIndexPara
            End If
            ' View index 1 reads element 0.
            Return CType(MyBase.Item(intShowIndexPara - cINDEXOFFSET), clsSortData).DBCollectionIndex
        Catch exp As Exception
            Return intShowIndexPara
        End Try
    End Function

    ' returns the Sort collection index for a given (and searched) DB collection index 
    ' returns 0 if search fails 
    Public Function GetSortIndex(ByVal intDBIndexPara As Integer) As Integer
        Dim intI As Integer
        Try
            If MyBase.Count = 0 Then
                Return intDBIndexPara
            End If
            ' Linear search, so with duplicate DB indices the first sorted position wins.
            For intI = 0 To MyBase.Count - 1
                If CType(MyBase.Item(intI), clsSortData).DBCollectionIndex = intDBIndexPara Then
                    Return intI + cINDEXOFFSET
                End If
            Next
            ' 0 is never a valid 1-based position, so it signals that the search failed.
            Return 0
        Catch exp As Exception
            Return intDBIndexPara
        End Try
    End Function

    ' returns weather a sort type is supported (by this class) or not
    Public Function IsSpecificSort(ByVal strSortTyp As String) As Boolean
        Try
            Select Case strSortTyp
                Case "[Birthday]"
                    Return True
                Case Else
                    Return False
            End Select
        Catch exp As Exception
            Return False
        End Try
    End Function

    Public Sub ClearSpecificSort()
        Clear()
        m_intCountRelevant = 0
    End Sub

    Public Sub FinishSpecificSort()
        ' Sorting must come first, because the relevant count scans back from the end of the
        ' sorted list.
        Call Sort()
        m_intCountRelevant = GetDBIndexLastBirthdayFromNowWithoutPoomMinDate()
    End Sub

    Public Function InsertSpecificSortData(ByVal intDBCollectionIndex As Integer, ByVal intItemID As Integer, ByVal strSortValue As String) As Boolean
        ' Always returns True.
        Add(New clsSortData(intDBCollectionIndex, intItemID, strSortValue))
        Return True
    End Function

    Public Function GetSortCount(ByVal intDBCount As Integer) As Integer
        ' With no sorted entries, the view shows every DB record.
        If MyBase.Count = 0 Then
            Return intDBCount
        Else
            Return MyBase.Count
        End If
    End Function

    Public Function GetDBIndexNextBirthdayFromNow() As Integer
        Try
            If MyBase.Count = 0 Then
                Return 0
            End If
            ' After sorting, element 0 holds the smallest key, and a key of "000" means today.
            Return CType(MyBase.Item(0), clsSortData).DBCollectionIndex
        Catch exp As Exception
            Return 0
        End Try
    End Function

    Public Function GetDBIndexLastBirthdayFromNowWithoutPoomMinDate() As Integer
        Dim intI As Integer
        Dim strPoomMinDate As String
        Try
            If MyBase.Count = 0 Then
                Return 0
            End If
            If m_boShowPoomMinDateBirthday = True Then
                ' Counts every entry, including marker entries.
                Return MyBase.Count
            End If
            strPoomMinDate = cPOOMMINDATEMARK.ToString
            ' Scans backward to the last entry without the marker and returns its 1-based
            ' position; for example, keys 005, 120, 999, 999 stop at intI 1 and return 2, and a
            ' list of only markers returns 0.
            For intI = MyBase.Count - 1 To 0 Step -1
                If String.Compare(CType(MyBase.Item(intI), clsSortData).SortValue, strPoomMinDate) <> 0 Then
                    Return intI + cINDEXOFFSET
                End If
            Next
            Return 0
        Catch exp As Exception
            Return 0
        End Try
    End Function

    ' Transforms the time between the current day of the year and a given one
    ' into a 3-digit string
    Public Function GetMonthAndDayDifferenceFromNow(ByVal MonthAndDay As Date) As String
        Dim intMonthAndDayDiff As Integer
        Try
            ' PoomMinDate always last
            If MonthAndDay.Equals(PoomMinDate) = True Then
                Return cPOOMMINDATEMARK.ToString
            End If
            Dim dateToday As Date
            dateToday = Date.Today
            ' Moves today into the year of MonthAndDay so that the subtraction yields only the day
            ' distance; for example, today 10 March and 15 March 1985 give 1985-03-10, so the
            ' distance is 5.
            dateToday = dateToday.AddYears(MonthAndDay.Year - dateToday.Year)
            intMonthAndDayDiff = MonthAndDay.Subtract(dateToday).Days
            If intMonthAndDayDiff < 0 Then
                ' Days already past wrap by adding 400; for example, -5 becomes 395.
                intMonthAndDayDiff += 400
            End If
            ' Values of 100 or more already have three digits.
            If intMonthAndDayDiff >= 100 Then
                Return intMonthAndDayDiff.ToString
            End If
            ' we need to add a leading 0
            ' or two leading 0 -- the result will be 000 to 099
            Dim strMonthAndDayDiff As New StringBuilder
            If intMonthAndDayDiff < 10 Then
                strMonthAndDayDiff.Append("00")
            Else
                strMonthAndDayDiff.Append("0")
            End If
            strMonthAndDayDiff.Append(intMonthAndDayDiff.ToString)
            Return strMonthAndDayDiff.ToString
        Catch exp As Exception
            ' On failure the result is "0", which is shorter than the three-digit keys.
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Returns the date as MMDD, for example "0703" for 3 July, and "0000" on failure.
    ''' </summary>
    Public Function GetMonthAndDay(ByVal MonthAndDay As Date) As String
        Dim strMonthAndDay As StringBuilder
        Try
            strMonthAndDay = New StringBuilder
            If MonthAndDay.Month < 10 Then
                strMonthAndDay.Append("0")
            End If
            strMonthAndDay.Append(MonthAndDay.Month.ToString)
            If MonthAndDay.Day < 10 Then
                strMonthAndDay.Append("0")
            End If
            strMonthAndDay.Append(MonthAndDay.Day.ToString)
            Return strMonthAndDay.ToString
        Catch exp As Exception
            Return "0000"
        End Try
    End Function

    ''' <summary>
    ''' Builds the same MMDD format for Date.Today.
    ''' </summary>
    Private Function GetCurrentMonthAndDay() As String
        Dim strToday As String
        Dim dateToday As Date
        strToday = ""
        dateToday = Date.Today
        If dateToday.Month < 10 Then
            strToday = "0"
        End If
        strToday = strToday & dateToday.Month.ToString
        If dateToday.Day < 10 Then
            strToday = strToday & "0"
        End If
        strToday = strToday & dateToday.Day.ToString
        Return strToday
    End Function


#Region "Typed Item Access"

    ''' <summary>
    ''' Typed overload called by InsertSpecificSortData.
    ''' </summary>
    Private Overloads Sub Add(ByVal objclsSortData As clsSortData)
        MyBase.Add(objclsSortData)
    End Sub

    ''' <summary>
    ''' Casts the stored element back to clsSortData; an element of another type throws
    ''' InvalidCastException.
    ''' </summary>
    Private Shadows Function Item(ByVal index As Integer) As clsSortData
        Return CType(MyBase.Item(index), clsSortData)
    End Function

#End Region

End Class
