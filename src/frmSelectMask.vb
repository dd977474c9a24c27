''' <summary>
''' Mask profile dialog: which profile the display master, display detail and edit roles use, and
''' the parting between them. The result goes to the caller through Done.
''' </summary>
Public Class frmSelectMask
    Private WithEvents FormReader As Pronto.FormReader
    ''' <summary>
    ''' Holds the parting texts; New localizes them through LocalizeStrings before adding them to
    ''' LB_Parting, so the list shows the localized texts rather than these defaults.
    ''' </summary>
    Private objSelectMask_Strings As SelectMask_Strings

    Private Class SelectMask_Strings
        Public txt_Parting_None As String = "none"
        Public txt_Parting_Detail As String = "detail mask follows display mask"
        Public txt_Parting_DetailAndEdit As String = "detail and edit mask follow display mask"
    End Class

    ''' <summary>
    ''' On OK it carries the field lists of the display master and edit profiles from
    ''' clsContactSettings and the re-sort box; the detail fields are not passed. On Cancel it
    ''' carries two empty strings and False.
    ''' </summary>
    Public Event Done(ByVal result As DialogResult, ByVal strDisplayMaskFields As String, ByVal strEditMaskFields As String, ByVal boReSort As Boolean)

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        objSelectMask_Strings = New SelectMask_Strings
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
            .LocalizeStrings(objSelectMask_Strings, "CONTACT.XML", "")
        End With
        ' The index is the parting: 0 none, 1 detail follows master, 2 detail and edit follow it.
        LB_Parting.Items.Add(objSelectMask_Strings.txt_Parting_None)
        LB_Parting.Items.Add(objSelectMask_Strings.txt_Parting_Detail)
        LB_Parting.Items.Add(objSelectMask_Strings.txt_Parting_DetailAndEdit)
    End Sub

    ''' <summary>
    ''' Must run before each showing: it refills the three profile lists and selects the stored
    ''' positions and parting, so the lists match the active settings at that moment.
    ''' </summary>
    Public Sub Init()
        FillProfiles(LB_DisplayMasterMask, clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition)
        FillProfiles(LB_DisplayDetailMask, clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition)
        FillProfiles(LB_EditMask, clsContactSettings.ActiveSetting_EditMaskProfilePosition)
        LB_Parting.SelectedIndex = clsContactSettings.ActiveSetting_DisplayAndEditMaskParting
        ActiveControl = LB_DisplayMasterMask
    End Sub

    ''' <summary>
    ''' strPos is a profile position kept as text; it must parse as an integer below
    ''' GetMaskProfilesCount, or CInt or the SelectedIndex setter throws.
    ''' </summary>
    Private Sub FillProfiles(ByVal lb As ListBox, ByVal strPos As String)
        lb.Items.Clear()
        For i As Integer = 0 To clsContactSettings.GetMaskProfilesCount - 1
            lb.Items.Add(clsContactSettings.GetMaskProfile(i).strMaskProfileName)
        Next
        lb.SelectedIndex = CInt(strPos)
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        Dim intMaster As Integer = LB_DisplayMasterMask.SelectedIndex
        ' The parting copies the master choice into the following lists before the compares below;
        ' with parting 2 and master index 3, for example, detail and edit both become 3 whatever
        ' the user picked there.
        If LB_Parting.SelectedIndex >= 1 Then LB_DisplayDetailMask.SelectedIndex = intMaster
        If LB_Parting.SelectedIndex = 2 Then LB_EditMask.SelectedIndex = intMaster
        ' Only a role whose profile changed is written.
        If clsContactSettings.ActiveSetting_DisplayMasterMaskProfilePosition <> intMaster.ToString Then
            clsContactSettings.SetAndWriteActiveSettingsDisplayMasterMaskProfile(intMaster)
        End If
        If clsContactSettings.ActiveSetting_DisplayDetailMaskProfilePosition <> LB_DisplayDetailMask.SelectedIndex.ToString Then
            clsContactSettings.SetAndWriteActiveSettingsDisplayDetailMaskProfile(LB_DisplayDetailMask.SelectedIndex)
        End If
        If clsContactSettings.ActiveSetting_EditMaskProfilePosition <> LB_EditMask.SelectedIndex.ToString Then
            clsContactSettings.SetAndWriteActiveSettingsEditMaskProfile(LB_EditMask.SelectedIndex)
        End If
        If clsContactSettings.ActiveSetting_DisplayAndEditMaskParting <> LB_Parting.SelectedIndex Then
            clsContactSettings.ActiveSetting_DisplayAndEditMaskParting = LB_Parting.SelectedIndex
        End If
        ' The fields are read only after the writes above, so they come from clsContactSettings as
        ' it stands after them.
        RaiseEvent Done(System.Windows.Forms.DialogResult.OK, clsContactSettings.ActiveSetting_DisplayMasterMaskProfileFields, clsContactSettings.ActiveSetting_EditMaskProfileFields, CB_ReSort.Checked)
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done(System.Windows.Forms.DialogResult.Cancel, "", "", False)
    End Sub

    ' The window's X acts as Cancel and only hides the form.
    Private Sub frmSelectMask_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' A close by code or at shutdown, or of a hidden form, passes; Done's handler runs before
        ' Hide, while the form is still visible.
        If e.CloseReason = CloseReason.UserClosing AndAlso Visible Then
            e.Cancel = True
            BT_Cancel_Click(Me, EventArgs.Empty)
            Hide()
        End If
    End Sub
End Class
