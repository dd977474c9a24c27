''' <summary>
''' Declares enumerations for search outcomes and direction, contact field data types, and speech
''' and braille field-name placement; members take implicit values from 0 upward.
''' </summary>
Public Enum SearchResult
    SearchOK
    SearchNotFound
    SearchNoData
    SearchAtBottom
    SearchAtTop
End Enum
Public Enum SearchDirection
    SearchForward
    SearchBackwards
End Enum
Public Enum ContactFieldDataTyp
    DataTyp_String
    DataTyp_int
    DataTyp_Date
End Enum
Public Enum SPFieldModes
    SPFM_NoSpeechFieldName
    SPFM_FieldnamesBeforeField
    SPFM_FieldnamesAfterField
End Enum
Public Enum BRFieldModes
    BRFM_NoBrailleFieldName
    BRFM_FieldnamesBeforeField
    BRFM_FieldnamesAfterField
    ''' <summary>
    ''' This fourth member has no speech counterpart in SPFieldModes.
    ''' </summary>
    BRFM_FieldnamesForEmptyField
End Enum
