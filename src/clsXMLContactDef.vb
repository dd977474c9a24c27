''' <summary>
''' The contact definition: field n (1 to FieldCount) is the n-th contact field of
''' clsDataRecordContact, the item id left out (ProtoMember n + 1); its code is the name of its
''' property in the contact store.
''' </summary>
Public Class clsXMLContactDef
    Private Shared m_FieldCodes(FieldCount) As String

    Public Shared Sub Init(ByVal fr As Pronto.FormReader)
        For Each f As Reflection.FieldInfo In GetType(clsDataRecordContact).GetFields()
            Dim tag As ProtoBuf.ProtoMemberAttribute = CType(Attribute.GetCustomAttribute(f, GetType(ProtoBuf.ProtoMemberAttribute)), ProtoBuf.ProtoMemberAttribute)
            If tag IsNot Nothing AndAlso tag.Tag >= 2 AndAlso tag.Tag <= FieldCount + 1 Then
                m_FieldCodes(tag.Tag - 1) = f.Name.Replace("InternString", "").Replace("Intern", "")
            End If
        Next
    End Sub

    Public Shared Function FieldCode(ByVal n As Integer) As String
        If n < 1 OrElse n > FieldCount Then Return ""
        Return m_FieldCodes(n)
    End Function
End Class
