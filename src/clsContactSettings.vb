''' <summary>
''' The mask profiles and which of them the display master (the braille line), display detail and
''' edit roles use, kept as positions in CONTACTUSER.XML. Parting 1: the detail profile follows the
''' master; parting 2: detail and edit follow it. The favourite settings hold the three positions
''' and the parting. Also the sort choice: a field, or the display master line.
''' </summary>
Public Class clsContactSettings
    ''' <summary>
    ''' The active settings and the favourites share this file but sit in separate sections, and
    ''' Write saves only the SETTINGS_MASKS section.
    ''' </summary>
    Private Const C_FILE As String = "CONTACTUSER.XML"

    ''' <summary>
    ''' A profile pairs a display name with comma-separated field numbers, such as "33,23,4" for the
    ''' birthday mask.
    ''' </summary>
    Public Class clsMaskProfile
        Public strMaskProfileName As String
        Public strMaskProfileFields As String

        Public Sub New(ByVal name As String, ByVal fields As String)
            strMaskProfileName = name
            strMaskProfileFields = fields
        End Sub
    End Class

    ''' <summary>The profiles' names, localized from CONTACT.XML.</summary>
    Public Class clsMaskProfileNames
        Public txt_Defaults As String = "Defaults"
        Public txt_TelefoneMask As String = "Telefon mask"
        Public txt_EMailMask As String = "EMail mask"
        Public txt_BirthdayMask As String = "Birthday mask"
        Public txt_CompanyMask As String = "Company address"
        Public txt_Free1 As String = "Free 1"
        Public txt_Free2 As String = "Free 2"
    End Class

    Public Class clsMaskSettings
        ''' <summary>
        ''' Positions are kept as strings and turned into numbers with CInt by the Fields
        ''' properties, so "0" selects the first profile that Init_ContactMaskProfiles builds, the
        ''' Defaults profile.
        ''' </summary>
        Public DisplayMasterMask_ProfilePosition As String = "0"
        Public DisplayDetailMask_ProfilePosition As String = "0"
        Public EditMask_ProfilePosition As String = "0"
        Public DisplayAndEditMaskParting As Integer = 2
        Public SortFieldSelected As String = "LastName"
        Public SortByDisplayMasterMask As Integer = 1
    End Class

    ''' <summary>
    ''' This list stays empty until Init_ContactMaskProfiles runs, so GetMaskProfile and the three
    ''' Fields properties need that call first.
    ''' </summary>
    Private Shared m_Profiles As New List(Of clsMaskProfile)
    Private Shared m_Active As New clsMaskSettings
    Public Shared FavoriteMaskSettingsData As New clsMaskSettings

    ''' <summary>
    ''' Field names are localized first because the profiles take their names from them. Active and
    ''' favourites are then recreated before each read, so any value the read leaves untouched keeps
    ''' its default rather than a value from an earlier call.
    ''' </summary>
    Public Shared Sub Init_ContactMaskProfiles(ByVal fr As Pronto.FormReader)
        Dim names As New clsMaskProfileNames
        fr.LocalizeStrings(names, "CONTACT.XML", "")
        ' The order here defines the stored positions: Defaults is 0 and Free 2 is 6, so
        ' reordering or inserting a profile changes what saved positions point to.
        m_Profiles = New List(Of clsMaskProfile) From {
            New clsMaskProfile(names.txt_Defaults, "23,33,31,25,29"),
            New clsMaskProfile(names.txt_TelefoneMask, "33,23,31,35,13"),
            New clsMaskProfile(names.txt_EMailMask, "33,23,19,20,21"),
            New clsMaskProfile(names.txt_BirthdayMask, "33,23,4"),
            New clsMaskProfile(names.txt_CompanyMask, "17,11,9,7"),
            New clsMaskProfile(names.txt_Free1, "33,23,17"),
            New clsMaskProfile(names.txt_Free2, "22")}
        m_Active = New clsMaskSettings
        Pronto.FormReader.ReadUserData(m_Active, C_FILE, "SETTINGS_MASKS")
        FavoriteMaskSettingsData = New clsMaskSettings
        Pronto.FormReader.ReadUserData(FavoriteMaskSettingsData, C_FILE, "SETTINGS_FAVORITES")
    End Sub

    ''' <summary>Back to the standard positions, parting and sort, written at once.</summary>
    Public Shared Sub RestoreDefaults()
        ' Only the active settings are reset; the favourites keep what was read.
        m_Active = New clsMaskSettings
        Write()
    End Sub

    ''' <summary>
    ''' The whole active object is written each time, which is why every setter below saves at once.
    ''' </summary>
    Private Shared Sub Write()
        Pronto.FormReader.WriteUserData(m_Active, C_FILE, "SETTINGS_MASKS")
    End Sub

    Public Shared Function GetMaskProfile(ByVal pos As Integer) As clsMaskProfile
        ' There is no range check: a position outside 0 to Count - 1 makes the List indexer throw.
        Return m_Profiles(pos)
    End Function

    Public Shared ReadOnly Property GetMaskProfilesCount() As Integer
        Get
            Return m_Profiles.Count
        End Get
    End Property

    Public Shared ReadOnly Property ActiveSetting_DisplayMasterMaskProfilePosition() As String
        Get
            Return m_Active.DisplayMasterMask_ProfilePosition
        End Get
    End Property

    Public Shared ReadOnly Property ActiveSetting_DisplayDetailMaskProfilePosition() As String
        Get
            Return m_Active.DisplayDetailMask_ProfilePosition
        End Get
    End Property

    Public Shared ReadOnly Property ActiveSetting_EditMaskProfilePosition() As String
        Get
            Return m_Active.EditMask_ProfilePosition
        End Get
    End Property

    Public Shared ReadOnly Property ActiveSetting_DisplayMasterMaskProfileFields() As String
        Get
            ' Position "2" becomes CInt 2, which is the EMail mask, so this returns
            ' "33,23,19,20,21"; a position that is not a number makes CInt throw.
            Return GetMaskProfile(CInt(m_Active.DisplayMasterMask_ProfilePosition)).strMaskProfileFields
        End Get
    End Property

    Public Shared ReadOnly Property ActiveSetting_DisplayDetailMaskProfileFields() As String
        Get
            Return GetMaskProfile(CInt(m_Active.DisplayDetailMask_ProfilePosition)).strMaskProfileFields
        End Get
    End Property

    Public Shared ReadOnly Property ActiveSetting_EditMaskProfileFields() As String
        Get
            Return GetMaskProfile(CInt(m_Active.EditMask_ProfilePosition)).strMaskProfileFields
        End Get
    End Property

    Public Shared Property ActiveSetting_DisplayAndEditMaskParting() As Integer
        Get
            Return m_Active.DisplayAndEditMaskParting
        End Get
        Set(ByVal value As Integer)
            m_Active.DisplayAndEditMaskParting = value
            Write()
        End Set
    End Property

    Public Shared Property ActiveSetting_SortFieldSelected() As String
        Get
            Return m_Active.SortFieldSelected
        End Get
        Set(ByVal value As String)
            m_Active.SortFieldSelected = value
            Write()
        End Set
    End Property

    Public Shared Property ActiveSetting_SortByDisplayMasterMask() As Integer
        Get
            Return m_Active.SortByDisplayMasterMask
        End Get
        Set(ByVal value As Integer)
            m_Active.SortByDisplayMasterMask = value
            Write()
        End Set
    End Property

    ''' <summary>The sort type: the display master line, or the selected field in brackets.</summary>
    Public Shared ReadOnly Property ActiveSetting_SortByFieldOrDisplayMask() As String
        Get
            ' The value 1 selects the constant from clsContactMySort. Any other value, such as 0
            ' with SortFieldSelected "LastName", gives "[LastName]".
            If m_Active.SortByDisplayMasterMask = 1 Then Return clsContactMySort.C_SORTTYPE_PRONTODISPLAY_WITHBRACKETS
            Return "[" & m_Active.SortFieldSelected & "]"
        End Get
    End Property

    Public Shared Sub SetAndWriteActiveSettingsDisplayMasterMaskProfile(ByVal pos As Integer)
        ' The position is stored as text without checking it, so a bad value shows up only when a
        ' Fields property reads it.
        m_Active.DisplayMasterMask_ProfilePosition = pos.ToString
        Write()
    End Sub

    Public Shared Sub SetAndWriteActiveSettingsDisplayDetailMaskProfile(ByVal pos As Integer)
        m_Active.DisplayDetailMask_ProfilePosition = pos.ToString
        Write()
    End Sub

    Public Shared Sub SetAndWriteActiveSettingsEditMaskProfile(ByVal pos As Integer)
        m_Active.EditMask_ProfilePosition = pos.ToString
        Write()
    End Sub
End Class
