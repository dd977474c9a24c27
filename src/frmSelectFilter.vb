''' <summary>
''' Chooses a filter rule and its value. A rule is a comma list of templates of the store's
''' restriction language; the presenter's DoRestrict puts the value where a template has "$" or
''' "*", and the value with its last character raised by one where it has "+". The main form hides
''' it after Done.
''' </summary>
Public Class frmSelectFilter
    Inherits Form
    Public Event GetFilterValue(ByRef FilterValue As String)
    Public Event Done(ByVal result As DialogResult, ByVal FilterRule As String, ByVal FilterValue As String)

    Private FormReader As Pronto.FormReader
    Private objSelectFilter_Strings As New SelectFilter_Strings
    ' the rules of the list entries, in list order
    Private ReadOnly m_FilterRules() As String = {"[LastName] >= $, and [LastName] < +", "[FirstName] >= $, and [FirstName] < +", _
        "[HomeAddressCity] = $", "[CompanyName] >= $, and [CompanyName] < +", "[Categories] = $"}

    Private Class SelectFilter_Strings
        Public txt_LastNameStartsWith As String = "last name starts with"
        Public txt_FirstNameStartsWith As String = "first name starts with"
        Public txt_HomeCityIs As String = "home city is"
        Public txt_CompanyStartsWith As String = "company starts with"
        Public txt_CategoryIs As String = "category is"
    End Class

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
            .LocalizeStrings(objSelectFilter_Strings, "CONTACT.XML", "")
        End With
        With objSelectFilter_Strings
            LB_FilterRule.Items.AddRange(New Object() {.txt_LastNameStartsWith, .txt_FirstNameStartsWith, .txt_HomeCityIs, .txt_CompanyStartsWith, .txt_CategoryIs})
        End With
        LB_FilterRule.SelectedIndex = 0
    End Sub

    Public Sub DoShow()
        Show()
    End Sub

    Public Sub StartSelection()
        Dim Value As String = ""
        RaiseEvent GetFilterValue(Value)
        TB_FilterValue.Text = Value
        ActiveControl = LB_FilterRule
    End Sub

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        RaiseEvent Done(DialogResult.OK, m_FilterRules(LB_FilterRule.SelectedIndex), TB_FilterValue.Text)
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        RaiseEvent Done(DialogResult.Cancel, "", "")
    End Sub

    ''' <summary>
    ''' The window's X acts as Cancel; the main form hides the form. Hidden, it closes: the main
    ''' form closes it when the app closes.
    ''' </summary>
    Private Sub frmSelectFilter_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Not Visible Then Exit Sub
        e.Cancel = True
        BT_Cancel_Click(sender, e)
    End Sub
End Class
