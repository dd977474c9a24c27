''' <summary>
''' Edits the fields of TheDisplay of the current contact, one label and text box per field. The
''' main form shows it and waits for Done; the form only hides, so one instance serves every edit.
''' </summary>
Public Class frmEditContact
    Inherits Form
    Public Event PreDoneNew()
    Public Event Done()
    Public Event SetCurrentContact()
    Public Event PutContactField(ByVal FieldCode As String, ByVal FieldVal As String)
    Public Event GetContactField(ByVal FieldCode As String, ByRef FieldVal As String)
    Public Event AddNewContact()
    Public Event DeleteContact()
    Public Event DeleteContactDirect()
    Public Event UpdateContact(ByVal boDeleteWebPageEntry As Boolean, ByVal boDeleteAnniversaryEntry As Boolean, ByVal boDeleteBirthdayEntry As Boolean)
    Public AppClosing As Boolean
    Public Mode As String = ""
    Public TheDisplay As String = ""
    Public StartingFieldCodeNumber As Integer

    Private FormReader As Pronto.FormReader
    Private m_Boxes As New List(Of Pronto.Controls.TextBox)  ' field number in Tag
    Private m_OldValues As New List(Of String)              ' the values as shown

    Public Sub New()
        InitializeComponent()
        FormReader = New Pronto.FormReader(Me, False)
        With FormReader
            .LocalizeControls("CONTACT.XML", Nothing)
            .SetDefaultButton(BT_OK)
            .SetCancelButton(BT_Cancel)
        End With
    End Sub

    Public Sub Init_frmEditContact()
        Dim n As Integer
        Dim Value As String
        Dim Box As Pronto.Controls.TextBox
        Dim Fields As Collection = modCollectionStuff.FillCollection(TheDisplay)

        Do While P_Fields.Controls.Count > 0
            P_Fields.Controls(0).Dispose()
        Loop
        m_Boxes.Clear()
        m_OldValues.Clear()
        For i As Integer = 1 To Fields.Count
            n = CInt(Fields(i))
            Value = ""
            RaiseEvent GetContactField(FieldCode(n), Value)
            P_Fields.Controls.Add(New Label With {.Name = "L_Field" & n, .Text = Get_LocalisedFieldNameLong(n), _
                .Location = New System.Drawing.Point(3, 25 * (i - 1) + 3), .Size = New System.Drawing.Size(117, 18)})
            Box = New Pronto.Controls.TextBox With {.Name = "TB_Field" & n, .Text = Value, .Tag = n, .TabIndex = i, _
                .Location = New System.Drawing.Point(123, 25 * (i - 1)), .Size = New System.Drawing.Size(170, 23)}
            P_Fields.Controls.Add(Box)
            m_Boxes.Add(Box)
            m_OldValues.Add(Value)
            If i = 1 Or n = StartingFieldCodeNumber Then ActiveControl = Box
        Next
    End Sub

    ''' <summary>True when the user emptied field n, which had a value.</summary>
    Private Function Emptied(ByVal n As Integer) As Boolean
        For i As Integer = 0 To m_Boxes.Count - 1
            If CInt(m_Boxes(i).Tag) = n And m_Boxes(i).Text = "" And m_OldValues(i) <> "" Then Return True
        Next
        Return False
    End Function

    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        ' every box empty, at least one of them emptied by the user: the contact goes
        Dim AllEmptied As Boolean = False
        For i As Integer = 0 To m_Boxes.Count - 1
            If m_Boxes(i).Text <> "" Then AllEmptied = False : Exit For
            If m_OldValues(i) <> "" Then AllEmptied = True
        Next
        If Mode = "EDT" And AllEmptied Then
            RaiseEvent DeleteContactDirect()
        Else
            For Each Box As Pronto.Controls.TextBox In m_Boxes
                RaiseEvent PutContactField(FieldCode(CInt(Box.Tag)), Box.Text)
            Next
            RaiseEvent UpdateContact(Emptied(47), Emptied(1), Emptied(4))
            If Mode = "NEW" Then RaiseEvent PreDoneNew()
        End If
        Hide()
        RaiseEvent Done()
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        ' puts the shown contact back, which matters for an unsaved new one
        RaiseEvent SetCurrentContact()
        Hide()
        RaiseEvent Done()
    End Sub

    Private Sub BT_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Delete.Click
        If Mode = "NEW" Then
            BT_Cancel_Click(sender, e)
        Else
            Hide()
            RaiseEvent DeleteContact()    ' the main form asks
            RaiseEvent Done()
        End If
    End Sub

    ''' <summary>The window's X acts as Cancel and only hides, except when the app closes.</summary>
    Private Sub frmEditContact_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If AppClosing Then Exit Sub
        e.Cancel = True
        BT_Cancel_Click(sender, e)
    End Sub
End Class
