''' <summary>
''' The user's settings, kept in CONTACTUSER.XML: the general ones (EDITTYP, LISTTYP, FILTERTYP,
''' BRFIELDMODE, SPFIELDMODE) and the selected functions (SORTFUNCTIONTYP "1" is the program's own
''' sort).
''' </summary>
Public Class clsXMLContactUser
    Private Const C_FILE As String = "CONTACTUSER.XML"
    Private Const C_SECTION_GENERAL As String = "SETTINGS_GENERAL"
    Private Const C_SECTION_SELECTED As String = "SETTINGS_SELECTED"

    Public Class clsSettingContactUserGeneral
        ''' <summary>
        ''' EDITTYP and LISTTYP default to the same field list as the Defaults mask profile in
        ''' clsContactSettings.
        ''' </summary>
        Public EDITTYP As String = "23,33,31,25,29"
        Public LISTTYP As String = "23,33,31,25,29"
        Public FILTERTYP As String = "[LastName] >= $, and [LastName] < +"
        Public BRFIELDMODE As String = "0"
        Public SPFIELDMODE As String = "0"
    End Class

    Public Class clsSettingContactUserSelected
        Public SORTFUNCTIONTYP As String = "1"
    End Class

    Public Shared SettingContactUserGeneral As New clsSettingContactUserGeneral
    Private Shared m_Selected As New clsSettingContactUserSelected

    Public Shared Sub Init()
        ' Only the general section is read here; Read_ContactUserSelected is a separate call, and
        ' until it runs Get_ContactUserSelected returns the default "1".
        SettingContactUserGeneral = New clsSettingContactUserGeneral
        Pronto.FormReader.ReadUserData(SettingContactUserGeneral, C_FILE, C_SECTION_GENERAL)
    End Sub

    Public Shared Sub Read_ContactUserSelected()
        m_Selected = New clsSettingContactUserSelected
        Pronto.FormReader.ReadUserData(m_Selected, C_FILE, C_SECTION_SELECTED)
    End Sub

    Public Shared Function Get_ContactUserSelected(ByVal key As String) As String
        ' The key must be an exact field name: for an unknown key GetField returns Nothing, and
        ' calling GetValue on it throws.
        Return CStr(GetType(clsSettingContactUserSelected).GetField(key).GetValue(m_Selected))
    End Function

    Public Shared Function Get_ContactUserGeneral(ByVal key As String) As String
        Return CStr(GetType(clsSettingContactUserGeneral).GetField(key).GetValue(SettingContactUserGeneral))
    End Function

    Public Shared Sub Set_ContactUserGeneral(ByVal key As String, ByVal value As String)
        ' This changes memory only; Write_ContactUserGeneral must follow for the change to last.
        GetType(clsSettingContactUserGeneral).GetField(key).SetValue(SettingContactUserGeneral, value)
    End Sub

    Public Shared Sub Write_ContactUserGeneral(ByVal settings As clsSettingContactUserGeneral)
        ' It writes whichever object is passed, not necessarily SettingContactUserGeneral.
        Pronto.FormReader.WriteUserData(settings, C_FILE, C_SECTION_GENERAL)
    End Sub

    ''' <summary>Back to the standard settings, written at once.</summary>
    Public Shared Sub RestoreDefaults()
        SettingContactUserGeneral = New clsSettingContactUserGeneral
        Write_ContactUserGeneral(SettingContactUserGeneral)
    End Sub
End Class
