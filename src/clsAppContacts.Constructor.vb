Option Explicit On 

Imports Microsoft.VisualBasic.Compatibility
Imports Pronto.Applications.Connection
Imports System.xml
Partial Public Class clsAppContacts
    Inherits System.Windows.Forms.Form


#Region "Events"

    ''' <summary>
    ''' Opening the form from the application menu always starts in normal mode. The e-mail address
    ''' mode flag is cleared before ShowMe, so a mode left set by an earlier call does not carry
    ''' over into this display.
    ''' </summary>
    Private Sub AppManager_On_MenuItemClick(ByVal mi As System.Windows.Forms.MenuItem) Handles AppManager.On_MenuItemClick
        ' Any exception from clearing the flag or from ShowMe is shown in a message.
        Try
            EMailContactDataModus = False

            ShowMe()
        Catch ex As Exception
            Pronto.StandardDialogs.MsgBox.Show(ex.Message, Pronto.StandardDialogs.MsgBox.enButtons.OK, Pronto.StandardDialogs.MsgBox.enDefaultBt.Ok, AddressOf MsgBoxOK_done)
        End Try
    End Sub
#End Region

#Region " Windows Form Designer generated code "
    ''' <summary>
    ''' InitializeComponent has to run before MyNew. Any setup in MyNew that touches the designer
    ''' controls would otherwise find them still Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'Diese Anweisung ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        'MyNew wurde erstellt um die Initialisierung nach InitializeComponent() vorzunehmen.
        MyNew()
    End Sub

    'Das Formular überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub


#End Region
End Class
