Imports PimApplication = InTheHand.WindowsMobile.PocketOutlook.Application
Imports System.windows.forms
Imports Pronto
Imports InTheHand.WindowsMobile.PocketOutlook
Partial Public Class clsAppContacts
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' As a WithEvents field, this drives any Handles clauses bound to it. Assigning a new instance
    ''' moves those handlers to the new object, and assigning Nothing detaches them.
    ''' </summary>
    Private WithEvents FormReader As Pronto.FormReader
    ''' <summary>
    ''' AppManager is also WithEvents, so a handler bound to it with Handles runs only for events
    ''' from the object this field holds at the time. While the field is Nothing, none of those
    ''' handlers run.
    ''' </summary>
    Private WithEvents AppManager As Pronto.AppManager
    'Optionsdialoge
    Private WithEvents objfrmSelectMaskProfile As frmSelectMask
    ''' <summary>
    ''' Each options dialog has its own WithEvents field, so its events go only to the handlers
    ''' bound to that field. An instance kept anywhere else raises events that no handler here
    ''' receives.
    ''' </summary>
    Private WithEvents objfrmSelectFieldNames As frmSelectFieldNames

    ''' <summary>
    ''' Like every dialog field here, objfrmSort starts as Nothing, so it must be assigned before
    ''' any member is called on it, or a NullReferenceException follows.
    ''' </summary>
    Private WithEvents objfrmSort As frmSort
    Private WithEvents objformMaskType As frmSelectType
    ''' <summary>
    ''' Four fields share the type frmSelectType so that each instance can have its own Handles
    ''' clauses and its events stay apart from the others'.
    ''' </summary>
    Private WithEvents objformListType As frmSelectType
    Private WithEvents objformEditType As frmSelectType
    Private WithEvents objformSortType As frmSelectType
    Private WithEvents objformSpeechType As frmSelectSpeechFields
    ''' <summary>
    ''' The speech and filter selectors each have their own dialog type, unlike the frmSelectType
    ''' fields above, so their events can differ from those dialogs'.
    ''' </summary>
    Private WithEvents objformFilterType As frmSelectFilter
    '
    Private WithEvents objformEditContact As frmEditContact
    Private WithEvents objformSearch As frmSearch
    Private WithEvents objformSelectPhoneNumber As frmSelectPhoneNumber
    Private WithEvents objformSelectEmailAddress As frmSelectEmailAddress
    Private WithEvents objfrmGotoContact As frmGotoContact
    ''' <summary>
    ''' A dialog stored here keeps sending events to this form until the field is set to Nothing or
    ''' to another instance, even after the dialog is closed.
    ''' </summary>
    Private WithEvents objfrmSearchStartsWith As frmSearchStartsWith
    '
    Private WithEvents objfrmWriteContactDataInCSVFile As frmWriteContactDataInCSVFile

    ''' <summary>
    ''' This field is Public, so code outside this form can read or replace it at any time.
    ''' </summary>
    Public m_Del_ContactData As Pronto.Applications.Connection.Del_ContactData

    ''' <summary>
    ''' A Boolean field starts False, so this mode is off until something sets it.
    ''' </summary>
    Private m_EMailContactDataModus As Boolean
    ''' <summary>
    ''' This field starts as Nothing, not as an empty string. Visual Basic's = treats Nothing and ""
    ''' as equal, but calling a String method on Nothing throws.
    ''' </summary>
    Private m_EMailContactDataTyp As String
    '******************************************************************************
    Private WithEvents ContactPresenter As clsContactPresenter
    ''' <summary>
    ''' Inside this class the name Strings finds this field first, so the
    ''' Microsoft.VisualBasic.Strings module has to be written with its namespace here.
    ''' </summary>
    Private Strings As clsContactStrings
    ''' <summary>
    ''' ArrayList holds plain Object items, so every read needs a cast back to the stored type, and
    ''' a wrong item type only shows up at run time.
    ''' </summary>
    Private SpeakList As ArrayList
    ''' <summary>
    ''' CommandList has the same cast rule as SpeakList, and both stay Nothing until a list is
    ''' created and assigned.
    ''' </summary>
    Private CommandList As ArrayList
    ''' <summary>
    ''' An Integer field starts at 0.
    ''' </summary>
    Private SpeechOutDifferent As Integer
    ''' <summary>
    ''' An enum field starts at the value whose underlying number is 0, whether or not the enum
    ''' names a member with that value.
    ''' </summary>
    Private SpeechFieldMode As SPFieldModes
    ''' <summary>
    ''' This field follows the same zero-start rule as SpeechFieldMode.
    ''' </summary>
    Private BrailleFieldMode As BRFieldModes
    Private MyCaption As String
    Private SpeakStr As String
    ''' <summary>
    ''' NoneFound starts False.
    ''' </summary>
    Private NoneFound As Boolean 'Nicht gefunden Meldung
    '
    Private m_SearchDirection As SearchDirection
    '
    Private m_intSearchInDisplayDetailMaskTooIfDifferentFromDisplayMasterMask As Integer
    '
    Private m_WriteContactDataInCSVFile_ContactSelectionTyp As String
    ''' <summary>
    ''' The three CSV-export settings start as Nothing, so code reading them has to allow for
    ''' Nothing until they are assigned.
    ''' </summary>
    Private m_WriteContactDataInCSVFile_ContactDataFieldsTyp As String
    Private m_WriteContactDataInCSVFile_FileNameAndPath As String
    '
    Private ShowInfo As Boolean
    Private IsActive As Boolean 'Form active
    ''' <summary>
    ''' ActivatedFromExtern is kept apart from IsActive, and both start False.
    ''' </summary>
    Private ActivatedFromExtern As Boolean 'Form aktiviert mit SwitchToApplication

    ''' <summary>
    ''' What SResult holds before assignment depends on whether SearchResult is a structure or a
    ''' class: a structure starts with all its fields at their defaults, and a class reference
    ''' starts as Nothing.
    ''' </summary>
    Private SResult As SearchResult

    '
    Private m_strLocalizeAutomaticSpeechTxtDisplay As String
    '

    Private WithEvents MenuSelectMaskProfile As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Menu items are declared WithEvents so that Click handlers can be bound to them with Handles
    ''' clauses.
    ''' </summary>
    Private WithEvents MenuEmail As System.Windows.Forms.MenuItem
    Private WithEvents MenuTransferEmailAddress As System.Windows.Forms.MenuItem
    Private WithEvents MenuReturnToEmailWithoutAddress As System.Windows.Forms.MenuItem
    Private WithEvents MenuFieldNames As System.Windows.Forms.MenuItem
    Private WithEvents MenuSpeakDisplayDetailMaskFields As System.Windows.Forms.MenuItem
    Private WithEvents MenuGotoContactOnSortPosition As System.Windows.Forms.MenuItem
    Private WithEvents MenuDisplayMasterMaskPrevious As System.Windows.Forms.MenuItem
    Private WithEvents MenuDisplayMasterMaskNext As System.Windows.Forms.MenuItem
    Private WithEvents MenuSearchSortStringStartsWith As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBPrev10Rec As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBNext10Rec As System.Windows.Forms.MenuItem
    Private WithEvents MenuSelectNoFilter As System.Windows.Forms.MenuItem
    Private WithEvents MenuRestore As System.Windows.Forms.MenuItem
    Private WithEvents MenuFavoriteSettings_Load As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MenuItem raises Click only while it is part of a menu that the form shows.
    ''' </summary>
    Private WithEvents MenuWriteContactDataInFile As System.Windows.Forms.MenuItem
    '
    Private m_boSpeakLocalizeAutomaticSpeechTxtDisplay As Boolean
    '
    Private WithEvents txtFilterType As Pronto.Controls.TextBox
    ''' <summary>
    ''' These text boxes are WithEvents too, so any of their events handled in this class reach the
    ''' handlers through these fields.
    ''' </summary>
    Private WithEvents txtDisplay As Pronto.Controls.TextBox
    Private WithEvents txtListType As Pronto.Controls.TextBox
    Private WithEvents txtSortType As Pronto.Controls.TextBox
    Private WithEvents txtEditType As Pronto.Controls.TextBox
    ''' <summary>
    ''' A MainMenu appears on the form only after it is assigned to the form's Menu property.
    ''' </summary>
    Private WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Private WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Private WithEvents txtSearch As Pronto.Controls.TextBox
    Private WithEvents txtFilter As Pronto.Controls.TextBox
    Private WithEvents MenuFile As System.Windows.Forms.MenuItem
    Private WithEvents MenuEdit As System.Windows.Forms.MenuItem
    Private WithEvents MenuNav As System.Windows.Forms.MenuItem
    Private WithEvents MenuView As System.Windows.Forms.MenuItem
    Private WithEvents MenuExtras As System.Windows.Forms.MenuItem
    Private WithEvents MenuNewContact As System.Windows.Forms.MenuItem
    Private WithEvents MenuRefresh As System.Windows.Forms.MenuItem
    Private WithEvents MenuEditRecord As System.Windows.Forms.MenuItem
    Private WithEvents MenuDeleteRecord As System.Windows.Forms.MenuItem
    Private WithEvents MenuSearch As System.Windows.Forms.MenuItem
    Private WithEvents MenuContinueSearch As System.Windows.Forms.MenuItem
    Private WithEvents MenuDetails As System.Windows.Forms.MenuItem
    Private WithEvents MenuSelectSortOrder As System.Windows.Forms.MenuItem
    Private WithEvents MenuSelectFilter As System.Windows.Forms.MenuItem
    Private WithEvents MenuDialNumber As System.Windows.Forms.MenuItem
    Private WithEvents MenuGenerateTones As System.Windows.Forms.MenuItem
    Private WithEvents MenuSendSMS As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBFirstField As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBOneFieldLeft As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBOneFieldRight As System.Windows.Forms.MenuItem
    Private WithEvents MenuNB5FieldsRight As System.Windows.Forms.MenuItem
    Private WithEvents MenuNB5FieldsLeft As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBLastField As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBPrevRec As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBNextRec As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' txtSpeech follows the same WithEvents rule as the other text boxes.
    ''' </summary>
    Private WithEvents txtSpeech As Pronto.Controls.TextBox
    Private WithEvents MenuNBFirstRec As System.Windows.Forms.MenuItem
    Private WithEvents MenuNBLastRec As System.Windows.Forms.MenuItem
    Private WithEvents txtSpeechType As Pronto.Controls.TextBox
    ''' <summary>
    ''' edtBrlField has a different name prefix but the same type as the txt fields, so it raises
    ''' the same kinds of events.
    ''' </summary>
    Private WithEvents edtBrlField As Pronto.Controls.TextBox
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handler can touch the controls
    ''' directly but blocks input for as long as it runs.
    ''' </summary>
    Private WithEvents CommandTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' These labels are WithEvents as well, so a handler bound to any of them runs only while the
    ''' field holds that instance.
    ''' </summary>
    Private WithEvents LabelDisplay As System.Windows.Forms.Label
    Private WithEvents LabelEdits As System.Windows.Forms.Label
    Private WithEvents LabelSortkeys As System.Windows.Forms.Label
    Private WithEvents LabelSearchkeys As System.Windows.Forms.Label
    ''' <summary>
    ''' LabelSearch is the last control field, and like the others it is Nothing until it is created
    ''' and assigned.
    ''' </summary>
    Private WithEvents LabelSearch As System.Windows.Forms.Label
End Class
