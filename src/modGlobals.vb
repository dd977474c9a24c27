''' <summary>
''' The field table: field n (1 to FieldCount) is the n-th contact field of clsDataRecordContact,
''' the item id left out. A mask is a comma list of field numbers.
''' </summary>
Module modGlobals
    ''' <summary>The store's "no date" value.</summary>
    Public PoomMinDate As Date

    Public Const FieldCount As Integer = 47

    ''' <summary>The field's code, the name of its property in the contact store; "" outside 1..FieldCount.</summary>
    Public Function FieldCode(ByVal n As Integer) As String
        Return clsXMLContactDef.FieldCode(n)
    End Function

    Public Function Get_LocalisedFieldNameLong(ByVal n As Integer) As String
        Return clsXMLContactLang.FieldName(n)
    End Function

    Public Function LocalizableMenuText(ByVal en As String, ByVal de As String) As String
        If Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "de" Then Return de
        Return en
    End Function
End Module
