Module body

    Public Function GetInk(ByVal txt As String) As Byte()
        ' Backslashes are doubled before any \' escape is added, otherwise the backslashes of
        ' those escapes would be doubled too.
        txt = txt.Replace("\", "\\").Replace("{", "\{").Replace("}", "\}")
        txt = txt.Replace("ä", "\'e4")
        txt = txt.Replace("ö", "\'f6")
        txt = txt.Replace("ü", "\'fc")
        txt = txt.Replace("Ä", "\'c4")
        txt = txt.Replace("Ö", "\'d6")
        txt = txt.Replace("Ü", "\'dc")
        txt = txt.Replace("ß", "\'df")

        Dim l_Ink() As Byte
        Dim loc_txt As String = ""
        For Each c As Char In txt
            If AscW(c) > 255 Then
                loc_txt &= "\u" & AscW(c).ToString & "?"
            Else
                loc_txt &= c
            End If
        Next
        Dim loc_rtf As String = "{\rtf1 " & loc_txt & "}"

        Dim codepage As System.Text.Encoding
        codepage = System.Text.Encoding.GetEncoding(1252)
        l_Ink = codepage.GetBytes(loc_rtf)
        ' With one byte per character the byte count equals loc_rtf.Length, so the extra slot
        ' holds a zero terminator.
        ReDim Preserve l_Ink(loc_rtf.Length)
        l_Ink(loc_rtf.Length) = 0
        Return l_Ink
    End Function

    Public Function get_str(ByVal b() As Byte) As String
        Dim codepage As System.Text.Encoding
        codepage = System.Text.Encoding.GetEncoding(1252)

        Return codepage.GetString(b, 0, b.GetLength(0))
    End Function

    Public Function decode_rtf(ByVal rtf_str As String) As String
        Dim c As Char
        Dim loc_str As String = ""
        ' nLevel is the brace depth. nParsState is 1 while a control word is being collected in
        ' cTag, and 0 otherwise.
        Dim nLevel As Integer = 0
        Dim nParsState As Integer = 0
        Dim cTag As String = ""

        ' Escaped spaces are replaced first.
        rtf_str = rtf_str.Replace("\'20", " ")
        ' For example, "{\rtf1 Hi}" enters depth 1, collects "rtf1" and swallows the space that
        ' ends it, keeps "Hi", and leaves depth 1 at "}", giving "Hi".
        For Each c In rtf_str
            ' "\\", "\{" and "\}" stand for the character itself.
            If nParsState = 1 AndAlso cTag = "" AndAlso "\{}".Contains(c) Then
                If nLevel = 1 Then loc_str &= c
                nParsState = 0
                Continue For
            End If
            Select Case c
                Case "{"c : 'start group
                    If nParsState > 0 Then
                        DoTag(cTag, nLevel, loc_str)
                    End If
                    nLevel += 1
                    nParsState = 0
                Case "}"c : 'end group
                    If nParsState > 0 Then
                        DoTag(cTag, nLevel, loc_str)
                    End If
                    nLevel -= 1
                    nParsState = 0
                Case "\"c : 'Beginn tag
                    If nParsState > 0 Then
                        DoTag(cTag, nLevel, loc_str)
                    End If
                    nParsState = 1
                    cTag = ""
                Case " "c : 'space
                    If nParsState > 0 Then
                        DoTag(cTag, nLevel, loc_str)
                        nParsState = 0
                    ElseIf nLevel = 1 Then
                        loc_str &= " "
                    End If
                Case Microsoft.VisualBasic.ControlChars.Cr _
                    , Microsoft.VisualBasic.ControlChars.Lf
                    If nParsState > 0 Then
                        DoTag(cTag, nLevel, loc_str)
                    End If
                    nParsState = 0
                Case Else
                    If nParsState = 0 And nLevel = 1 Then
                        loc_str &= c
                    End If
                    If nParsState = 1 Then
                        cTag &= c
                        If cTag.Length = 3 AndAlso cTag.StartsWith("'") Then
                            DoTag(cTag, nLevel, loc_str)
                            nParsState = 0
                        ElseIf cTag.Length >= 3 AndAlso IsUnicodeTag(cTag) AndAlso Not Char.IsNumber(cTag(cTag.Length - 1)) Then
                            DoTag(cTag, nLevel, loc_str)
                            nParsState = 0
                        End If
                    End If
            End Select
        Next
        Return loc_str.Trim
    End Function

    Private Sub DoTag(ByVal Tag As String, ByVal level As Integer, ByRef str As String)
        ' Tags in nested groups add nothing, just like text there.
        If level <> 1 Then
            Exit Sub
        End If
        If IsUnicodeTag(Tag) Then
            Try
                ' Drops the "u" and the trailing substitute, so "u8364?" yields 8364. If the
                ' conversion fails, the substitute character is appended instead.
                str &= ChrW(Convert.ToInt32(Tag.Substring(1, Tag.Length - 2)))
            Catch ex As Exception
                str &= Tag.Substring(Tag.Length - 1, 1)
            End Try
        Else
            Select Case Tag
                Case "par"
                    str &= vbCr
                Case "'e4"
                    str &= "ä"
                Case "'f6"
                    str &= "ö"
                Case "'fc"
                    str &= "ü"
                Case "'c4"
                    str &= "Ä"
                Case "'d6"
                    str &= "Ö"
                Case "'dc"
                    str &= "Ü"
                Case "'df"
                    str &= "ß"
                Case Else
                    ' any other hex escape is a code page 1252 character
                    Dim code As Integer
                    ' At most two hex digits reach this line, and they fit in a byte for CByte. A
                    ' tag that is not hex adds nothing.
                    If Tag.StartsWith("'") AndAlso Integer.TryParse(Tag.Substring(1), Globalization.NumberStyles.HexNumber, Nothing, code) Then
                        str &= System.Text.Encoding.GetEncoding(1252).GetString(New Byte() {CByte(code)})
                    End If
            End Select
        End If
    End Sub

    ' "u" and a number, as in "u8364?"; not a control word such as "ul" or "uc1".
    Private Function IsUnicodeTag(ByVal Tag As String) As Boolean
        Return Tag.Length > 1 AndAlso Tag.StartsWith("u") AndAlso (Char.IsNumber(Tag(1)) OrElse Tag(1) = "-"c)
    End Function

End Module
