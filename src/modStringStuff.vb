Module modStringStuff
    Public Function ReplaceBy(ByVal Target As String, ByVal Search As String, ByVal Replace As String) As String
        Dim I As Integer
        'replaces first occurence of "Search" in Target with "Replace" - must be only occurence !
        I = InStr(Target, Search)
        If I > 0 Then
            Target = Mid(Target, 1, I - 1) & Replace & Mid(Target, I + Len(Search))
        End If
        ReplaceBy = Target
    End Function
    ''' <summary>
    ''' S is shortened in place. Leading delimiters are skipped. With no delimiter the whole rest is
    ''' returned and S ends empty.
    ''' </summary>
    Public Function FirstToken(ByRef S As String, ByVal D As String) As String
        '  Returns first Token out of S (Tokens delimited by a *one* char delim D )
        ' cuts token and delim out of S
        Dim Ch As String
        Dim Token As String
        Token = ""
        Do While S.Length > 0
            Ch = Mid(S, 1, 1)
            S = Mid(S, 2)
            If D = Ch Then
                If Token.Length > 0 Then
                    Exit Do
                End If
            Else
                Token = Token & Ch
            End If
        Loop
        FirstToken = Token
    End Function
    Public Function FirstWord(ByVal S As String) As String
        Dim I As Integer
        Dim C As String
        On Error GoTo catsch
        For I = 1 To Len(S)
            C = Mid(S, I, 1)
            ' Stops at a blank or Chr(183). With neither, all of S is returned.
            If C = " " Or C = Chr(183) Then
                S = Mid(S, 1, I - 1)
                Exit For
            End If
        Next
        FirstWord = S
        Exit Function
catsch:
        FirstWord = S
        Exit Function
    End Function
    Public Sub ChgBlanks(ByRef S As String)
        Dim I As Integer
        Dim C As String
        For I = 1 To Len(S)
            C = Mid(S, I, 1)
            If C >= "a" AndAlso C <= "z" Then
                'nothing
            ElseIf C >= "A" AndAlso C <= "Z" Then
                'nothing
            Else : Mid(S, I, 1) = "x"
            End If
        Next
    End Sub
    Public Function StrAndBlank(ByVal S As String) As String
        S = Trim(S)
        ' An all-blank S returns "" with no trailing blank.
        If Len(S) > 0 Then S = S & " "
        StrAndBlank = S
    End Function
    ''' <summary>
    ''' Never shortens S; pads only when S is shorter than L.
    ''' </summary>
    Public Function RAdj(ByVal S As String, ByVal L As Integer) As String
        'RAdj= S with mebedded blanks that will align S on the right margin with margin length L
        If Len(S) < L Then
            RAdj = Space(L - Len(S)) & S
        Else : RAdj = S
        End If
    End Function
    ''' <summary>
    ''' Never shortens S; pads only when S is shorter than L.
    ''' </summary>
    Public Function LAdj(ByVal S As String, ByVal L As Integer) As String
        'LAdj= S with mebedded blanks that will align S on the left margin with margin length L
        If Len(S) < L Then
            LAdj = S & Space(L - Len(S))
        Else : LAdj = S
        End If
    End Function
    Public Function RAdjCut(ByVal S As String, ByVal L As Integer) As String
        'RAdj= S with mebedded blanks that will align S on the right margin with margin length L. If too long, cut.
        If Len(S) < L Then
            RAdjCut = Space(L - Len(S)) & S
        Else : RAdjCut = Mid(S, S.Length - L + 1, L)
        End If
    End Function
    Public Function LAdjCut(ByVal S As String, ByVal L As Integer) As String
        'LAdj= S with mebedded blanks that will align S on the left margin with margin length L
        If Len(S) < L Then
            LAdjCut = S & Space(L - Len(S))
        Else : LAdjCut = Mid(S, 1, L)
        End If
    End Function
    Public Function CAdjCut(ByVal S As String, ByVal L As Integer) As String
        'CAdj= S with mebedded blanks that will center S on the margin with length L
        Dim T As String

        If Len(S) < L Then
            ' Left pad is half the gap and right pad one more, then cut to L. Example: S="ab", L=6
            ' gives 2+2+3=7 chars, trimmed to "  ab  ". With L=7, "  ab   ", so the odd blank goes
            ' right.
            T = Space((L - Len(S)) \ 2) & S & Space((L - Len(S)) \ 2 + 1)
            T = Mid(T, 1, L)
        Else : T = Mid(S, 1, L)
        End If
        CAdjCut = T
    End Function
    Public Function LeftAndRight(ByVal S As String, ByRef L As String, ByRef R As String) As Boolean

        ' S is Left=Right     L:=lefpart. R:=rightpart
        Dim X As Integer
        ' Splits at the first "=" only, so later "=" stay in R.
        X = InStr(1, S, "=")
        If X > 0 Then
            L = Mid(S, 1, X - 1)
            R = Mid(S, X + 1)
            LeftAndRight = True
        Else
            L = "" : R = ""
            LeftAndRight = False
        End If
    End Function
    Public Function LeftSide(ByVal S As String) As String
        ' S is Left=Right    :Return left
        Dim X As Integer
        X = InStr(1, S, "=")
        If X > 0 Then
            LeftSide = Mid(S, 1, X - 1)
        Else
            ' Without "=" the whole string counts as the left side.
            LeftSide = S
        End If
    End Function
    Public Function RightSide(ByVal S As String) As String

        '  S is Left=Right   returns right
        Dim X As Integer
        X = InStr(1, S, "=")
        If X > 0 Then
            ' Returns at most 999 characters after the "=".
            RightSide = Mid(S, X + 1, 999)
        Else
            RightSide = ""
        End If
    End Function
    Public Function LeftSideOf(ByVal S As String, ByVal [Of] As String) As String

        ' S Is Leftofof  Return left string   null if of=""
        Dim X As Integer
        X = InStr(1, S, [Of])
        If X > 0 Then
            LeftSideOf = Mid(S, 1, X - 1)
        Else
            LeftSideOf = ""
        End If
    End Function
    Public Function RightSideOf(ByVal S As String, ByVal [Of] As String) As String

        ' S Is Leftofof  Return righst string null if of=""
        Dim X As Integer
        X = InStr(1, S, [Of])
        If X > 0 Then
            RightSideOf = Mid(S, X + Len([Of]), 999)
        Else
            RightSideOf = ""
        End If
    End Function
    Public Function GetToken(ByVal S As String, ByVal d As String, ByVal N As Integer) As String
        '  Returns  token (delim by chars in d0 number N  out of S
        ' GetToken( SomePath, ".\",2)
        Dim Ch As String
        Dim T As String
        Dim I As Integer

        GetToken = ""
        T = ""
        ' Every character of d is a delimiter. Adjacent delimiters count as an empty token. N
        ' counts from 1, e.g. "a.b\c" with ".\" and N=2 gives "b". N below 1 or past the last
        ' token gives "".
        For I = 1 To Len(S)
            Ch = Mid(S, I, 1)
            If InStr(d, Ch) > 0 Then
                N = N - 1
                If N = 0 Then
                    GetToken = T
                    Exit Function
                End If
                T = ""
            Else
                T = T & Ch
            End If
        Next
        ' The token after the last delimiter is only counted here.
        N = N - 1
        If N = 0 Then GetToken = T
    End Function
    Public Function StringToWordCollection(ByVal S As String, ByVal d As String) As Collection
        Dim I As Integer
        Dim Ch As String
        Dim W As String
        Dim C As New Collection

        On Error Resume Next
        W = ""
        For I = 1 To Len(S)
            Ch = Mid(S, I, 1)
            ' Runs of delimiters never add empty words. An empty S gives an empty collection.
            If (InStr(d, Ch) > 0) Then
                If Len(W) > 0 Then
                    C.Add(W)
                    W = ""
                End If
            Else : W = W & Ch
            End If
        Next
        If Len(W) > 0 Then C.Add(W)
        StringToWordCollection = C
    End Function
    Public Function WordCollectionToString(ByVal C As Collection) As String
        Dim I As Integer
        Dim S As String

        On Error Resume Next
        S = ""
        ' Collection items are 1-based. Words are joined by single blanks.
        For I = 1 To C.Count
            If I = 1 Then
                S = C.Item(I)
            Else : S = S & " " & C.Item(I)
            End If
        Next
        WordCollectionToString = S
    End Function
    Public Function strUnQuoteString(ByVal strQuotedString As String) As String
        strQuotedString = strQuotedString.Trim
        ' Quotes are removed only when both the first and the last character of the trimmed text
        ' are quotes, and they are not one and the same character.
        If strQuotedString.Length > 1 AndAlso Mid(strQuotedString, 1, 1) = Chr(34) AndAlso _
            Mid(strQuotedString, strQuotedString.Length, 1) = Chr(34) Then
            strQuotedString = Mid(strQuotedString, 2, Len(strQuotedString) - 2)
        End If
        strUnQuoteString = strQuotedString
    End Function

    Public Function FillLeft(ByVal S As String, ByVal F As String, ByVal L As Integer) As String

        ' S is filled left with character f to Lngth L
        Do While Len(S) < L
            S = F & S
        Loop
        FillLeft = S
    End Function
    Public Function LeftEqual(ByVal A As String, ByVal B As String) As Boolean
        'true if minimum length string is identical
        Dim La As Integer
        Dim Lb As Integer

        La = Len(A)
        Lb = Len(B)
        If La < Lb Then
            ' Only the length of the shorter string is compared, so "Mei" and "Meier" are equal
            ' and an empty string matches anything.
            LeftEqual = A = Mid(B, 1, La)
        Else : LeftEqual = Mid(A, 1, Lb) = B
        End If
    End Function
    Public Function StrRight(ByVal S As String, ByVal C As Integer) As String
        StrRight = Mid(S, Math.Max(1, S.Length - C + 1), C)
    End Function
    Public Function StrLeft(ByVal S As String, ByVal C As Integer) As String
        StrLeft = Mid(S, 1, C)
    End Function
End Module
