''' <summary>
''' Chooses the sort: by the display master mask or by one field, and whether to sort again now.
''' The main form hides it after Done.
''' </summary>
Public Class frmSort
    Inherits Form
    Public Event Done(ByVal result As DialogResult, ByVal strStartSelectionPara As String, ByVal intSortByDisplayMasterMask As Integer, ByVal boResort As Boolean)

    Private FormReader As Pronto.FormReader
    Private objSort_Strings As New Sort_Strings
    Private m_strSortField As String = ""
    Private m_intSortByDisplayMasterMask As Integer
    ' the field codes of the list entries after the display master mask (entry 0)
    Private ReadOnly m_FieldCodes() As String = {"LastName", "FirstName", "HomeAddressCity", "Birthday", "CompanyName", "Categories"}

    Private Class Sort_Strings
        Public txt_DisplayMasterMask As String = "display master mask"
        Public txt_LastName As String = "last name"
        Public txt_FirstName As String = "first name"
        Public txt_HomeCity As String = "home city"
        Public txt_Birthday As String = "birthday"
        Public txt_CompanyName As String = "company name"
        Public txt_Categories As String = "categories"
    End Class

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
            .LocalizeStrings(objSort_Strings, "CONTACT.XML", "")
        End With
        With objSort_Strings
            LB_SortField.Items.AddRange(New Object() {.txt_DisplayMasterMask, .txt_LastName, .txt_FirstName, .txt_HomeCity, .txt_Birthday, .txt_CompanyName, .txt_Categories})
        End With
    End Sub

    Public Sub Start_frmSort(ByVal strSortField As String, ByVal intSortByDisplayMasterMask As Integer)
        m_strSortField = strSortField
        m_intSortByDisplayMasterMask = intSortByDisplayMasterMask
        ' a field not in the list selects the display master mask
        LB_SortField.SelectedIndex = If(intSortByDisplayMasterMask = 1, 0, Array.IndexOf(m_FieldCodes, strSortField) + 1)
        CB_Resort.Checked = True
        ActiveControl = LB_SortField
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        Dim i As Integer = LB_SortField.SelectedIndex
        ' the display master mask keeps the field chosen before
        RaiseEvent Done(DialogResult.OK, If(i = 0, m_strSortField, m_FieldCodes(i - 1)), If(i = 0, 1, 0), CB_Resort.Checked)
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done(DialogResult.Cancel, m_strSortField, m_intSortByDisplayMasterMask, False)
    End Sub

    ''' <summary>The window's X acts as Cancel; the main form hides the form.</summary>
    Private Sub frmSort_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
        BT_Cancel_Click(sender, e)
    End Sub
End Class
