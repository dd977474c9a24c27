Module modCollectionStuff
    ''' <summary>The items of a comma list, 1-based; empty items are left out.</summary>
    Public Function FillCollection(ByVal S As String) As Collection
        Return StringToWordCollection(S, ",")
    End Function
End Module
