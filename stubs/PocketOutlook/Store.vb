' Stand-in for the device's contact store (namespace InTheHand.WindowsMobile.PocketOutlook): the
' session, the contacts folder and its item collection, with the store's restriction language
' ([Property] op "text", op one of = <> < <= > >=, text compared without regard to case, terms
' joined by AND / OR) and sorting by a property.
Imports System.Reflection
Imports System.Xml

Namespace InTheHand.WindowsMobile.PocketOutlook
    Public Class Application
        Public ReadOnly Property Contacts As New ContactFolder
    End Class

    Public Class ContactFolder
        Public ReadOnly Property Items As New ContactCollection(Nothing)

        Public Sub New()
            Items.Load()
        End Sub
    End Class

    Public Class ContactCollection
        Implements IEnumerable

        Private Const C_FILE As String = "CONTACTS.XML"
        Private ReadOnly m_List As New List(Of Contact)
        Private ReadOnly m_IsStore As Boolean

        Public Event ItemAdded As PimItemEventHandler
        Public Event ItemChanged As PimItemEventHandler
        Public Event ItemDeleted As PimItemEventHandler

        Friend Sub New(ByVal items As IEnumerable(Of Contact))
            m_IsStore = items Is Nothing
            If items IsNot Nothing Then m_List.AddRange(items)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Contact
            Get
                Return m_List(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function

        ''' <summary>A new contact of the store; it is stored by its Update.</summary>
        Public Function AddNew() As Contact
            Return New Contact With {.Store = Me}
        End Function

        Public Function Restrict(ByVal query As String) As ContactCollection
            Dim tokens As New List(Of String)
            For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(query, "\[[^\]]*\]|""[^""]*""|<>|<=|>=|[=<>]|\w+|\S")
                tokens.Add(m.Value)
            Next
            Return New ContactCollection(m_List.Where(Function(c) Matches(c, tokens)).ToList())
        End Function

        ''' <summary>Orders by a property ("LastName" or "[LastName]"), keeping equal ones in their order.</summary>
        Public Sub Sort(ByVal propertyName As String, ByVal descending As Boolean)
            Dim prop As PropertyInfo = FindProperty(propertyName.Trim("["c, "]"c))
            Dim sorted As List(Of Contact) = If(descending, m_List.OrderByDescending(Function(c) prop.GetValue(c)), m_List.OrderBy(Function(c) prop.GetValue(c))).ToList()
            m_List.Clear()
            m_List.AddRange(sorted)
        End Sub

        Private Shared Function FindProperty(ByVal name As String) As PropertyInfo
            Dim prop As PropertyInfo = GetType(Contact).GetProperty(name)
            If prop Is Nothing Then Throw New ArgumentException("unknown property " & name)
            Return prop
        End Function

        ''' <summary>Terms are evaluated left to right, AND binding closer than OR.</summary>
        Private Shared Function Matches(ByVal c As Contact, ByVal tokens As List(Of String)) As Boolean
            If tokens.Count = 0 Then Return True
            Dim anyGroup As Boolean = False
            Dim group As Boolean = True
            Dim i As Integer = 0
            Do
                If i + 2 >= tokens.Count OrElse Not tokens(i).StartsWith("[") OrElse Not tokens(i + 2).StartsWith("""") Then Throw New ArgumentException("invalid restriction")
                Dim value As Object = FindProperty(tokens(i).Trim("["c, "]"c)).GetValue(c)
                ' This stub compares every property as text without regard to case, dates included
                ' in their string form, where the device store compares a date property as a date.
                Dim cmp As Integer = String.Compare(If(value, "").ToString, tokens(i + 2).Trim(""""c), StringComparison.CurrentCultureIgnoreCase)
                Dim term As Boolean
                Select Case tokens(i + 1)
                    Case "=" : term = cmp = 0
                    Case "<>" : term = cmp <> 0
                    Case "<" : term = cmp < 0
                    Case "<=" : term = cmp <= 0
                    Case ">" : term = cmp > 0
                    Case ">=" : term = cmp >= 0
                    Case Else : Throw New ArgumentException("invalid operator " & tokens(i + 1))
                End Select
                group = group And term
                i += 3
                If i >= tokens.Count Then Exit Do
                Select Case tokens(i).ToUpperInvariant
                    Case "AND"
                    Case "OR"
                        anyGroup = anyGroup Or group
                        group = True
                    Case Else : Throw New ArgumentException("invalid restriction")
                End Select
                i += 1
            Loop
            Return anyGroup Or group
        End Function

        Friend Sub Save(ByVal c As Contact)
            If c.ItemId.Value = 0 Then
                c.ItemId = New ItemId(If(m_List.Count = 0, 0, m_List.Max(Function(x) x.ItemId.Value)) + 1)
                m_List.Add(c)
                Persist()
                Later(Sub() RaiseEvent ItemAdded(Me, New PimItemEventArgs(c.ItemId)))
            Else
                Persist()
                Later(Sub() RaiseEvent ItemChanged(Me, New PimItemEventArgs(c.ItemId)))
            End If
        End Sub

        ''' <summary>As on the device, the store tells of a change once the caller's work is done.</summary>
        Private Shared Sub Later(ByVal notify As Action)
            Dim context As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            If context Is Nothing Then notify() Else context.Post(Sub(state) notify(), Nothing)
        End Sub

        Friend Sub Remove(ByVal c As Contact)
            If Not m_List.Remove(c) Then Exit Sub
            Persist()
            Later(Sub() RaiseEvent ItemDeleted(Me, New PimItemEventArgs(c.ItemId)))
        End Sub

        Private Sub Persist()
            Dim doc As New XmlDocument
            Dim root As XmlElement = doc.AppendChild(doc.CreateElement("CONTACTS"))
            For Each c As Contact In m_List
                Dim el As XmlElement = root.AppendChild(doc.CreateElement("contact"))
                el.SetAttribute("id", c.ItemId.Value.ToString)
                For Each prop As PropertyInfo In GetType(Contact).GetProperties()
                    Dim value As Object = prop.GetValue(c)
                    Dim text As String
                    If TypeOf value Is Date Then
                        text = CDate(value).Ticks.ToString
                    ElseIf TypeOf value Is Byte() Then
                        text = Convert.ToBase64String(CType(value, Byte()))
                    ElseIf TypeOf value Is String OrElse TypeOf value Is Uri Then
                        text = value.ToString
                    Else
                        Continue For
                    End If
                    el.AppendChild(doc.CreateElement(prop.Name)).InnerText = text
                Next
            Next
            doc.Save(DataFile(C_FILE))
        End Sub

        Friend Sub Load()
            If Not IO.File.Exists(DataFile(C_FILE)) Then Exit Sub
            Dim doc As New XmlDocument
            doc.Load(DataFile(C_FILE))
            For Each el As XmlElement In doc.DocumentElement.ChildNodes.OfType(Of XmlElement)()
                Dim c As New Contact With {.Store = Me, .ItemId = New ItemId(CInt(el.GetAttribute("id")))}
                For Each entry As XmlElement In el.ChildNodes.OfType(Of XmlElement)()
                    Dim prop As PropertyInfo = FindProperty(entry.Name)
                    If prop.PropertyType Is GetType(Date) Then
                        prop.SetValue(c, New Date(CLng(entry.InnerText)))
                    ElseIf prop.PropertyType Is GetType(Byte()) Then
                        prop.SetValue(c, Convert.FromBase64String(entry.InnerText))
                    ElseIf prop.PropertyType Is GetType(Uri) Then
                        prop.SetValue(c, New Uri(entry.InnerText))
                    Else
                        prop.SetValue(c, entry.InnerText)
                    End If
                Next
                m_List.Add(c)
            Next
        End Sub
    End Class
End Namespace
