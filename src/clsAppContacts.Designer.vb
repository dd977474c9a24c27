Imports InTheHand.WindowsMobile.PocketOutlook
Imports System.IO

Partial Public Class clsAppContacts
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form Designer generierter Code "

    ''' <summary>
    ''' Erforderliche Methode für die Designerunterstützung. Der Inhalt der
    ''' Methode darf nicht mit dem Code-Editor geändert werden.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtFilterType = New Pronto.Controls.TextBox
        Me.txtDisplay = New Pronto.Controls.TextBox
        Me.txtListType = New Pronto.Controls.TextBox
        Me.txtSortType = New Pronto.Controls.TextBox
        Me.txtEditType = New Pronto.Controls.TextBox
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuFile = New System.Windows.Forms.MenuItem
        Me.MenuNewContact = New System.Windows.Forms.MenuItem
        Me.MenuEditRecord = New System.Windows.Forms.MenuItem
        Me.MenuRefresh = New System.Windows.Forms.MenuItem
        Me.MenuEdit = New System.Windows.Forms.MenuItem
        Me.MenuDeleteRecord = New System.Windows.Forms.MenuItem
        Me.MenuSearch = New System.Windows.Forms.MenuItem
        Me.MenuContinueSearch = New System.Windows.Forms.MenuItem
        Me.MenuNav = New System.Windows.Forms.MenuItem
        Me.MenuNBFirstRec = New System.Windows.Forms.MenuItem
        Me.MenuNBPrev10Rec = New System.Windows.Forms.MenuItem
        Me.MenuNBPrevRec = New System.Windows.Forms.MenuItem
        Me.MenuNBNextRec = New System.Windows.Forms.MenuItem
        Me.MenuNBNext10Rec = New System.Windows.Forms.MenuItem
        Me.MenuNBLastRec = New System.Windows.Forms.MenuItem
        Me.MenuNBFirstField = New System.Windows.Forms.MenuItem
        Me.MenuNB5FieldsLeft = New System.Windows.Forms.MenuItem
        Me.MenuNBOneFieldLeft = New System.Windows.Forms.MenuItem
        Me.MenuNBOneFieldRight = New System.Windows.Forms.MenuItem
        Me.MenuNB5FieldsRight = New System.Windows.Forms.MenuItem
        Me.MenuNBLastField = New System.Windows.Forms.MenuItem
        Me.MenuGotoContactOnSortPosition = New System.Windows.Forms.MenuItem
        Me.MenuSearchSortStringStartsWith = New System.Windows.Forms.MenuItem
        Me.MenuView = New System.Windows.Forms.MenuItem
        Me.MenuSelectMaskProfile = New System.Windows.Forms.MenuItem
        Me.MenuDisplayMasterMaskNext = New System.Windows.Forms.MenuItem
        Me.MenuDisplayMasterMaskPrevious = New System.Windows.Forms.MenuItem
        Me.MenuFavoriteSettings_Load = New System.Windows.Forms.MenuItem
        Me.MenuSelectSortOrder = New System.Windows.Forms.MenuItem
        Me.MenuSelectFilter = New System.Windows.Forms.MenuItem
        Me.MenuSelectNoFilter = New System.Windows.Forms.MenuItem
        Me.MenuFieldNames = New System.Windows.Forms.MenuItem
        Me.MenuRestore = New System.Windows.Forms.MenuItem
        Me.MenuExtras = New System.Windows.Forms.MenuItem
        Me.MenuDetails = New System.Windows.Forms.MenuItem
        Me.MenuSpeakDisplayDetailMaskFields = New System.Windows.Forms.MenuItem
        Me.MenuDialNumber = New System.Windows.Forms.MenuItem
        Me.MenuGenerateTones = New System.Windows.Forms.MenuItem
        Me.MenuSendSMS = New System.Windows.Forms.MenuItem
        Me.MenuEmail = New System.Windows.Forms.MenuItem
        Me.MenuTransferEmailAddress = New System.Windows.Forms.MenuItem
        Me.MenuReturnToEmailWithoutAddress = New System.Windows.Forms.MenuItem
        Me.MenuWriteContactDataInFile = New System.Windows.Forms.MenuItem
        Me.LabelDisplay = New System.Windows.Forms.Label
        Me.LabelEdits = New System.Windows.Forms.Label
        Me.LabelSortkeys = New System.Windows.Forms.Label
        Me.LabelSearchkeys = New System.Windows.Forms.Label
        Me.txtSearch = New Pronto.Controls.TextBox
        Me.LabelSearch = New System.Windows.Forms.Label
        Me.txtFilter = New Pronto.Controls.TextBox
        Me.txtSpeech = New Pronto.Controls.TextBox
        Me.txtSpeechType = New Pronto.Controls.TextBox
        Me.edtBrlField = New Pronto.Controls.TextBox
        Me.CommandTimer = New System.Windows.Forms.Timer
        Me.SuspendLayout()
        '
        'txtFilterType
        '
        Me.txtFilterType.Enabled = False
        Me.txtFilterType.Location = New System.Drawing.Point(152, 80)
        Me.txtFilterType.Name = "txtFilterType"
        Me.txtFilterType.Size = New System.Drawing.Size(144, 23)
        Me.txtFilterType.TabIndex = 12
        Me.txtFilterType.Text = "[LastName] &>= $, and [LastName] < +"
        '
        'txtDisplay
        '
        Me.txtDisplay.Location = New System.Drawing.Point(0, 140)
        Me.txtDisplay.Name = "txtDisplay"
        Me.txtDisplay.ReadOnly = True
        Me.txtDisplay.Size = New System.Drawing.Size(296, 23)
        Me.txtDisplay.TabIndex = 13
        Me.txtDisplay.Text = "txtDisplay"
        '
        'txtListType
        '
        Me.txtListType.Enabled = False
        Me.txtListType.Location = New System.Drawing.Point(0, 40)
        Me.txtListType.Name = "txtListType"
        Me.txtListType.Size = New System.Drawing.Size(80, 23)
        Me.txtListType.TabIndex = 4
        Me.txtListType.Text = "23,33,31,25,29"
        '
        'txtSortType
        '
        Me.txtSortType.Enabled = False
        Me.txtSortType.Location = New System.Drawing.Point(0, 80)
        Me.txtSortType.Name = "txtSortType"
        Me.txtSortType.Size = New System.Drawing.Size(144, 23)
        Me.txtSortType.TabIndex = 14
        Me.txtSortType.Text = "[PRONTODISPLAY]"
        '
        'txtEditType
        '
        Me.txtEditType.Enabled = False
        Me.txtEditType.Location = New System.Drawing.Point(152, 40)
        Me.txtEditType.Name = "txtEditType"
        Me.txtEditType.Size = New System.Drawing.Size(144, 23)
        Me.txtEditType.TabIndex = 3
        Me.txtEditType.Text = "23,33,31,25,29"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MenuItem1)
        '
        'MenuItem1
        '
        Me.MenuItem1.MenuItems.Add(Me.MenuFile)
        Me.MenuItem1.MenuItems.Add(Me.MenuEdit)
        Me.MenuItem1.MenuItems.Add(Me.MenuNav)
        Me.MenuItem1.MenuItems.Add(Me.MenuView)
        Me.MenuItem1.MenuItems.Add(Me.MenuExtras)
        Me.MenuItem1.Text = "Menu"
        '
        'MenuFile
        '
        Me.MenuFile.MenuItems.Add(Me.MenuNewContact)
        Me.MenuFile.MenuItems.Add(Me.MenuEditRecord)
        Me.MenuFile.MenuItems.Add(Me.MenuRefresh)
        Me.MenuFile.Text = "&file f+B9B8 "
        '
        'MenuNewContact
        '
        Me.MenuNewContact.Text = "&new contact... n+B9B8"
        '
        'MenuEditRecord
        '
        Me.MenuEditRecord.Text = "&open contact... B9{sc}B9,W5,Q'return'"
        '
        'MenuRefresh
        '
        Me.MenuRefresh.Text = "a&ctualize k+B9B8"
        '
        'MenuEdit
        '
        Me.MenuEdit.MenuItems.Add(Me.MenuDeleteRecord)
        Me.MenuEdit.MenuItems.Add(Me.MenuSearch)
        Me.MenuEdit.MenuItems.Add(Me.MenuContinueSearch)
        Me.MenuEdit.Text = "&edit e+B9B8"
        '
        'MenuDeleteRecord
        '
        Me.MenuDeleteRecord.Text = "&delete contact ...B7B9{sc}B97,Q'delete'"
        '
        'MenuSearch
        '
        Me.MenuSearch.Text = "&find... ?+B9B8"
        '
        'MenuContinueSearch
        '
        Me.MenuContinueSearch.Text = "f&ind next 3+B9B8"
        '
        'MenuNav
        '
        Me.MenuNav.MenuItems.Add(Me.MenuNBFirstRec)
        Me.MenuNav.MenuItems.Add(Me.MenuNBPrev10Rec)
        Me.MenuNav.MenuItems.Add(Me.MenuNBPrevRec)
        Me.MenuNav.MenuItems.Add(Me.MenuNBNextRec)
        Me.MenuNav.MenuItems.Add(Me.MenuNBNext10Rec)
        Me.MenuNav.MenuItems.Add(Me.MenuNBLastRec)
        Me.MenuNav.MenuItems.Add(Me.MenuNBFirstField)
        Me.MenuNav.MenuItems.Add(Me.MenuNB5FieldsLeft)
        Me.MenuNav.MenuItems.Add(Me.MenuNBOneFieldLeft)
        Me.MenuNav.MenuItems.Add(Me.MenuNBOneFieldRight)
        Me.MenuNav.MenuItems.Add(Me.MenuNB5FieldsRight)
        Me.MenuNav.MenuItems.Add(Me.MenuNBLastField)
        Me.MenuNav.MenuItems.Add(Me.MenuGotoContactOnSortPosition)
        Me.MenuNav.MenuItems.Add(Me.MenuSearchSortStringStartsWith)
        Me.MenuNav.Text = "&navigate i+B9B8"
        '
        'MenuNBFirstRec
        '
        Me.MenuNBFirstRec.Text = "&first contact B1B2B3{sc}B123,B9123,Q'home'c"
        '
        'MenuNBPrev10Rec
        '
        Me.MenuNBPrev10Rec.Text = "10 contacts back"
        '
        'MenuNBPrevRec
        '
        Me.MenuNBPrevRec.Text = "&previous contact B3 or N-up{sc}B3,B93,W1,Q'up'"
        '
        'MenuNBNextRec
        '
        Me.MenuNBNextRec.Text = "&next contact B6 or N-down{sc}B6,B96,W3,Q'down'"
        '
        'MenuNBNext10Rec
        '
        Me.MenuNBNext10Rec.Text = "10 contacts forward"
        '
        'MenuNBLastRec
        '
        Me.MenuNBLastRec.Text = "las&t contact B4B5B6{sc}B456,B9456,Q'end'c"
        '
        'MenuNBFirstField
        '
        Me.MenuNBFirstField.Text = "f&irst field of contact B1B2{sc}B12,B912,Q'home'"
        '
        'MenuNB5FieldsLeft
        '
        Me.MenuNB5FieldsLeft.Text = "&5 fields left B2{sc}B2,B92,Q'left'c"
        '
        'MenuNBOneFieldLeft
        '
        Me.MenuNBOneFieldLeft.Text = "one field &left B1 or N-left{sc}B1,B91,W2,Q'left'"
        '
        'MenuNBOneFieldRight
        '
        Me.MenuNBOneFieldRight.Text = "one field &right B4 or N-right{sc}B4,B94,W4,Q'right'"
        '
        'MenuNB5FieldsRight
        '
        Me.MenuNB5FieldsRight.Text = "5 fields ri&ght B5{sc}B5,B95,Q'right'c"
        '
        'MenuNBLastField
        '
        Me.MenuNBLastField.Text = "la&st field of contact B4B5{sc}B45,B945,Q'end' "
        '
        'MenuGotoContactOnSortPosition
        '
        Me.MenuGotoContactOnSortPosition.Text = "goto contact on sort position..."
        '
        'MenuSearchSortStringStartsWith
        '
        Me.MenuSearchSortStringStartsWith.Text = "goto display master mask string starts with"
        '
        'MenuView
        '
        Me.MenuView.MenuItems.Add(Me.MenuSelectMaskProfile)
        Me.MenuView.MenuItems.Add(Me.MenuDisplayMasterMaskNext)
        Me.MenuView.MenuItems.Add(Me.MenuDisplayMasterMaskPrevious)
        Me.MenuView.MenuItems.Add(Me.MenuFavoriteSettings_Load)
        Me.MenuView.MenuItems.Add(Me.MenuSelectSortOrder)
        Me.MenuView.MenuItems.Add(Me.MenuSelectFilter)
        Me.MenuView.MenuItems.Add(Me.MenuSelectNoFilter)
        Me.MenuView.MenuItems.Add(Me.MenuFieldNames)
        Me.MenuView.MenuItems.Add(Me.MenuRestore)
        Me.MenuView.Text = "&view v+B9B8"
        '
        'MenuSelectMaskProfile
        '
        Me.MenuSelectMaskProfile.Text = "&mask profile selection... w+B9B8"
        '
        'MenuDisplayMasterMaskNext
        '
        Me.MenuDisplayMasterMaskNext.Text = "&next display master mask m+B9{sc}B9134,Q'm'cs"
        '
        'MenuDisplayMasterMaskPrevious
        '
        Me.MenuDisplayMasterMaskPrevious.Text = "&previous display master mask m+B9B8{sc}B98134,Q'm'c"
        '
        'MenuFavoriteSettings_Load
        '
        Me.MenuFavoriteSettings_Load.Text = "use fa&vorite masks v+B9B8{sc}B981236,Q'v'c"
        '
        'MenuSelectSortOrder
        '
        Me.MenuSelectSortOrder.Text = "s&ort order... o+B9B8"
        '
        'MenuSelectFilter
        '
        Me.MenuSelectFilter.Text = "&filter... t+B9B8"
        '
        'MenuSelectNoFilter
        '
        Me.MenuSelectNoFilter.Text = "no filter"
        '
        'MenuFieldNames
        '
        Me.MenuFieldNames.Text = "field names... "
        '
        'MenuRestore
        '
        Me.MenuRestore.Text = "restore &standard settings... g+B9B8"
        '
        'MenuExtras
        '
        Me.MenuExtras.MenuItems.Add(Me.MenuDetails)
        Me.MenuExtras.MenuItems.Add(Me.MenuSpeakDisplayDetailMaskFields)
        Me.MenuExtras.MenuItems.Add(Me.MenuDialNumber)
        Me.MenuExtras.MenuItems.Add(Me.MenuGenerateTones)
        Me.MenuExtras.MenuItems.Add(Me.MenuSendSMS)
        Me.MenuExtras.MenuItems.Add(Me.MenuEmail)
        Me.MenuExtras.MenuItems.Add(Me.MenuWriteContactDataInFile)
        Me.MenuExtras.Text = "&tools r+B9B8"
        '
        'MenuDetails
        '
        Me.MenuDetails.Text = "&details ++B9B8"
        '
        'MenuSpeakDisplayDetailMaskFields
        '
        Me.MenuSpeakDisplayDetailMaskFields.Text = "speak display detail mask fields"
        '
        'MenuDialNumber
        '
        Me.MenuDialNumber.Text = "dial &phonenumber (+B9B8"
        '
        'MenuGenerateTones
        '
        Me.MenuGenerateTones.Text = "genera&te dial tones )+B9B8"
        '
        'MenuSendSMS
        '
        Me.MenuSendSMS.Text = "&send SMS =+B9B8"
        '
        'MenuEmail
        '
        Me.MenuEmail.MenuItems.Add(Me.MenuTransferEmailAddress)
        Me.MenuEmail.MenuItems.Add(Me.MenuReturnToEmailWithoutAddress)
        Me.MenuEmail.Text = "email"
        '
        'MenuTransferEmailAddress
        '
        Me.MenuTransferEmailAddress.Enabled = False
        Me.MenuTransferEmailAddress.Text = "transfer email address"
        '
        'MenuReturnToEmailWithoutAddress
        '
        Me.MenuReturnToEmailWithoutAddress.Enabled = False
        Me.MenuReturnToEmailWithoutAddress.Text = "return to email without address"
        '
        'MenuWriteContactDataInFile
        '
        Me.MenuWriteContactDataInFile.Text = "&write csv file with contact data ..."
        '
        'LabelDisplay
        '
        Me.LabelDisplay.Location = New System.Drawing.Point(0, 24)
        Me.LabelDisplay.Name = "LabelDisplay"
        Me.LabelDisplay.Size = New System.Drawing.Size(144, 16)
        Me.LabelDisplay.Text = "Display"
        '
        'LabelEdits
        '
        Me.LabelEdits.Location = New System.Drawing.Point(152, 24)
        Me.LabelEdits.Name = "LabelEdits"
        Me.LabelEdits.Size = New System.Drawing.Size(136, 24)
        Me.LabelEdits.Text = "Edits"
        '
        'LabelSortkeys
        '
        Me.LabelSortkeys.Location = New System.Drawing.Point(0, 64)
        Me.LabelSortkeys.Name = "LabelSortkeys"
        Me.LabelSortkeys.Size = New System.Drawing.Size(144, 16)
        Me.LabelSortkeys.Text = "Sort keys"
        '
        'LabelSearchkeys
        '
        Me.LabelSearchkeys.Location = New System.Drawing.Point(152, 64)
        Me.LabelSearchkeys.Name = "LabelSearchkeys"
        Me.LabelSearchkeys.Size = New System.Drawing.Size(136, 16)
        Me.LabelSearchkeys.Text = "Search keys"
        '
        'txtSearch
        '
        Me.txtSearch.Enabled = False
        Me.txtSearch.Location = New System.Drawing.Point(0, 120)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(144, 23)
        Me.txtSearch.TabIndex = 7
        Me.txtSearch.Text = "txtSearch"
        '
        'LabelSearch
        '
        Me.LabelSearch.Location = New System.Drawing.Point(0, 104)
        Me.LabelSearch.Name = "LabelSearch"
        Me.LabelSearch.Size = New System.Drawing.Size(144, 16)
        Me.LabelSearch.Text = "Search:"
        '
        'txtFilter
        '
        Me.txtFilter.Enabled = False
        Me.txtFilter.Location = New System.Drawing.Point(152, 120)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(144, 23)
        Me.txtFilter.TabIndex = 5
        Me.txtFilter.Text = "txtFilter"
        '
        'txtSpeech
        '
        Me.txtSpeech.Enabled = False
        Me.txtSpeech.Location = New System.Drawing.Point(0, 160)
        Me.txtSpeech.Name = "txtSpeech"
        Me.txtSpeech.ReadOnly = True
        Me.txtSpeech.Size = New System.Drawing.Size(296, 23)
        Me.txtSpeech.TabIndex = 2
        Me.txtSpeech.Text = "txtSpeech"
        '
        'txtSpeechType
        '
        Me.txtSpeechType.Enabled = False
        Me.txtSpeechType.Location = New System.Drawing.Point(80, 40)
        Me.txtSpeechType.Name = "txtSpeechType"
        Me.txtSpeechType.Size = New System.Drawing.Size(64, 23)
        Me.txtSpeechType.TabIndex = 1
        Me.txtSpeechType.Text = "not in use"
        '
        'edtBrlField
        '
        Me.edtBrlField.Enabled = False
        Me.edtBrlField.Location = New System.Drawing.Point(232, 100)
        Me.edtBrlField.Name = "edtBrlField"
        Me.edtBrlField.Size = New System.Drawing.Size(64, 23)
        Me.edtBrlField.TabIndex = 0
        Me.edtBrlField.Text = "not in use"
        '
        'clsAppContacts
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.ClientSize = New System.Drawing.Size(638, 455)
        Me.Controls.Add(Me.edtBrlField)
        Me.Controls.Add(Me.txtSpeechType)
        Me.Controls.Add(Me.txtSpeech)
        Me.Controls.Add(Me.txtEditType)
        Me.Controls.Add(Me.txtListType)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.LabelSearch)
        Me.Controls.Add(Me.txtSearch)
        Me.Controls.Add(Me.LabelSearchkeys)
        Me.Controls.Add(Me.LabelSortkeys)
        Me.Controls.Add(Me.LabelEdits)
        Me.Controls.Add(Me.LabelDisplay)
        Me.Controls.Add(Me.txtFilterType)
        Me.Controls.Add(Me.txtDisplay)
        Me.Controls.Add(Me.txtSortType)
        Me.Menu = Me.MainMenu1
        Me.Name = "clsAppContacts"
        Me.Text = "Kontakte"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private Sub MyNew()

        ' Any exception stops setup at the failing step, and the steps after it, such as the PIM
        ' event hookup, are then not run; its message is shown.
        Try

            AddHandler Me.Deactivate, AddressOf OnMyDeactivate

            ' Nur mit gesetztem Menu Item wird die Applikation in Liste anerkannt!
            AppManager = New Pronto.AppManager(Me)
            ' The braille shortcut is appended after localization, so it is the same in both
            ' languages.
            AppManager.AddMenuItem(LocalizableMenuText("Address book", "Adressbuch") + " d+B9B7B8", Pronto.AppManager.MenuSection.Applications, 1000)

            SpeakList = New ArrayList
            CommandList = New ArrayList

            ' Strings must exist before LocalizeStrings fills it from CONTACT.XML below.
            Strings = New clsContactStrings

            FormReader = New Pronto.FormReader(Me, False)
            With FormReader
                .LocalizeControls("CONTACT.XML", Nothing)
                .LocalizeStrings(Strings, "CONTACT.XML", "")
            End With
            MyCaption = Me.Text

            ' Idee: der Speechtyp 1 (weil in der locale.XML als Presenter 1 auf den Wert 1
            ' gesetzt) erlaubt das vorlesen der Daten nach Mimik Eingabe mit DTMF
            ' liegt aber hier im Presenter und nicht Textbox
            Try
                ' The AutoSpeech text is kept in this form and cleared on txtDisplay. If this
                ' fails, only that field stays unset and setup continues.
                m_strLocalizeAutomaticSpeechTxtDisplay = FormReader.LocalisationData(txtDisplay).AutoSpeech
                FormReader.LocalisationData(txtDisplay).AutoSpeech = ""
            Catch ex As Exception
            End Try


            ' Select Maskfile
            objfrmSelectMaskProfile = New frmSelectMask()

            ' Fieldnames Select Dialog
            objfrmSelectFieldNames = New frmSelectFieldNames

            ' Goto Contact on Sort Position Dialog
            objfrmGotoContact = New frmGotoContact

            ' Sort in Frame
            objfrmSort = New frmSort

            ' Goto On one start of sort string 
            objfrmSearchStartsWith = New frmSearchStartsWith

            ' Menü Write CSV File with contact data
            objfrmWriteContactDataInCSVFile = New frmWriteContactDataInCSVFile

            ' Keine Kontakte gefunden Flag
            NoneFound = False

            ' Die alten Daten holen
            InitSettings()

            ContactPresenter = New clsContactPresenter

            '   Die Eingabefelder
            txtSearch.Text = ""
            txtFilter_Text = ""

            LoadUserSettings()

            ' Presenter settings must be applied before PrepareLines builds the lines. PIM events
            ' are connected only after the lines exist.
            SetPresenterSettings()
            ContactPresenter.PrepareLines()
            ConnectToPIM_Events()

            Try
                'Contact Data für andere Apps vorbereiten/registrieren
                m_Del_ContactData = AddressOf On_ContactData
                Pronto.Applications.Connection.AppConnectionContactData.RegisterContactData(m_Del_ContactData)
            Catch ex As Exception
            End Try

        Catch exBack As Exception
            Pronto.StandardDialogs.MsgBox.Show(exBack.Message, Pronto.StandardDialogs.MsgBox.enButtons.OK, Pronto.StandardDialogs.MsgBox.enDefaultBt.Ok, AddressOf MsgBoxOK_done)
        End Try
    End Sub

End Class
