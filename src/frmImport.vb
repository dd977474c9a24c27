' Shows a dialog where the user picks either all vCard files in a folder or one vCard file, enters
' or browses to a path, and confirms. MyNew builds the helpers, localizes controls and strings,
' fills the type list with two entries and loads the last-used paths. OK runs Check_Entrys, and
' only when it passes does Do_Import save the path, raise Done_ImportDialog with path, type and
' delete flag, and hide the form. Cancel raises the same event with an empty path. The list's
' selected index, read through GetImportExportTyp, decides the mode for validation, browsing and
' saving settings.
Option Strict On
Option Explicit On

Imports System.IO
Imports Pronto
Imports Pronto.StandardDialogs

Imports ProntoVCard

Public Class frmImport

#Region "Private Parts"
    ' ------------------------------------------------------------------------------------
    '   private
    ' ------------------------------------------------------------------------------------
    Private WithEvents FormReader As FormReader

    ''' <summary>
    ''' Starts with the English defaults below; LocalizeStrings in MyNew may replace them from
    ''' CONTACT.XML, and that must happen before the list entries are added.
    ''' </summary>
    Private objImport_Strings As Import_Strings             ' access to strings (XML)
    ''' <summary>
    ''' Holds the last-used file and folder paths, filled by Read_Import_Settings and saved back by
    ''' Write_Import_Settings after a successful check.
    ''' </summary>
    Private objclsImport_Settings As Import_Settings        ' access to user settings
    ''' <summary>
    ''' WithEvents lets the dialog's done event reach frmSelectFolder_done, which copies the chosen
    ''' folder into the text box.
    ''' </summary>
    Private WithEvents objfrmSelectFolder As StandardDialogs.SelectFolderDlg
    ''' <summary>
    ''' WithEvents lets the dialog's done event reach frmOpenFile_done, which copies the chosen file
    ''' into the text box.
    ''' </summary>
    Private WithEvents objfrmOpenFileDlg As StandardDialogs.OpenFileDlg

    ' --------------------------------------------------------------------------------  
    '   Import strings from *.xml file
    ' -------------------------------------------------------------------------------- 
    Private Class Import_Strings
        ''' <summary>
        ''' These two texts are added to the list in this order, so index 0 means folder mode and
        ''' index 1 means file mode in GetImportExportTyp.
        ''' </summary>
        Public txt_ImportTyp_AllVCardFilesInFolder As String = "Import all vcard files .vcf in folder"
        Public txt_ImportTyp_VCardFile As String = "Import one .vcf file with one or many vcards"

        Public Msg_FileOrFolderNameMissing As String = "Please specify a name."
        Public Msg_FileExistNot As String = "The specified file does not exist!"
        Public Msg_NoVCFFileExtension As String = "The file name has no .vcf extension."
        Public Msg_StorageMediumNotAvailable As String = "Storage medium $ not available."
        Public Msg_DirectoryWithNonVCFFiles As String = "The specified folder contains non vcard (.vcf) files. "
        Public Msg_DirectoryEmpty As String = "The specified folder is empty."
        Public Msg_DirectoryWithSubdirectory As String = "The folder contains subfolder. "
        Public Msg_DirectoryExistNot As String = "The specified folder does not exist!"
    End Class

    ' --------------------------------------------------------------------------------  
    '   Import settings in user xml file
    ' -------------------------------------------------------------------------------- 
    Private Class Import_Settings
        ''' <summary>
        ''' Defaults used when the user file has no saved value; the folder path is what the text
        ''' box shows at start, since folder mode is selected first.
        ''' </summary>
        Public txt_LastImportVCardFile As String = "\Storage Card\Contact\ProntoContacts.vcf"
        Public txt_LastImportVCardFolder As String = "\Storage Card\Contact"
    End Class

    ''' <summary>
    ''' Section name used for both reading and writing the import settings in CONTACTUSER.XML.
    ''' </summary>
    Private Const C_XMLCONTACTUSER_SECTION_IMPORT As String = "SETTINGS_IMPORT"
#End Region

#Region "Public Parts"
    ' ------------------------------------------------------------------------------------
    '   public
    ' ------------------------------------------------------------------------------------
    Public Event Done_ImportDialog(ByVal result As DialogResult, ByVal strFileNameAndPath As String, ByVal enImportTyp As ClsContactDefines.enImportExportTyp, ByVal boDelete As Boolean)
#End Region

#Region "Initializations "

    ' --------------------------------------------------------------------------------  
    '   class initialization
    ' -------------------------------------------------------------------------------- 
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' A failure partway in MyNew leaves the later steps undone; its message is shown.
        MyNew()

    End Sub

    ' --------------------------------------------------------------------------------  
    '   class initialization
    ' -------------------------------------------------------------------------------- 
    Private Sub MyNew()
        Try
            ' ----------------------------------
            '   init
            ' ----------------------------------
            FormReader = New FormReader(Me, False)
            ' Both helper objects must exist before FormReader fills them below.
            objImport_Strings = New Import_Strings
            objclsImport_Settings = New Import_Settings
            objfrmSelectFolder = New StandardDialogs.SelectFolderDlg
            objfrmOpenFileDlg = New StandardDialogs.OpenFileDlg
            ' ----------------------------------
            '   get localized strings 
            '   from CONTACT.XML
            ' ----------------------------------
            With FormReader
                .LocalizeControls("CONTACT.XML", Nothing)
                ' BT_OK and BT_Cancel are handed to FormReader as the default and cancel buttons.
                .SetDefaultButton(BT_OK)
                .SetCancelButton(BT_Cancel)

                ' Runs before the list is filled, so the entries show the localized texts rather
                ' than the English defaults.
                .LocalizeStrings(objImport_Strings, "CONTACT.XML", "")
            End With

            LB_ImportTyp.Items.Add(objImport_Strings.txt_ImportTyp_AllVCardFilesInFolder)
            LB_ImportTyp.Items.Add(objImport_Strings.txt_ImportTyp_VCardFile)
            ' Selecting index 0 can raise SelectedIndexChanged, whose handler sets the text box
            ' from settings that are not yet read, so the text is set again below once they are
            ' loaded.
            LB_ImportTyp.SelectedIndex = 0

            ' ----------------------------------
            '   read settings
            ' ----------------------------------
            Read_Import_Settings()
            ' Matches the folder mode chosen above with the saved folder path.
            TB_FileOrFolder.Text = objclsImport_Settings.txt_LastImportVCardFolder
            ' The delete option starts checked on every new form and is not stored in the
            ' settings.
            CB_Delete.Checked = True

        Catch ex As Exception
            ' The error text is shown with InfoCheckEntryError_done as the callback, which returns
            ' focus to the path box.
            MsgBox.Show(ex.Message, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
        End Try
    End Sub

    ' --------------------------------------------------------------------------------  
    '   start this form
    ' -------------------------------------------------------------------------------- 
    Public Sub Start_frmImport()
        ' Any error while showing the form is ignored.
        Try
            Show()
            BringToFront()
            ' Focus goes to the delete option, not to the path box.
            CB_Delete.Focus()

        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region "Screen section 1"
    ' --------------------------------------------------------------------------------  
    '   get the actual import export typ 
    ' -------------------------------------------------------------------------------- 
    Private Function GetImportExportTyp() As ClsContactDefines.enImportExportTyp

        ' With no selection, index 0 is forced, so folder mode is the fallback; this assignment
        ' can itself raise SelectedIndexChanged and reload the path box.
        If LB_ImportTyp.SelectedIndex < 0 Then
            LB_ImportTyp.SelectedIndex = 0
        End If

        ' Every index other than 0 counts as file mode, so the function only ever returns these
        ' two values.
        If LB_ImportTyp.SelectedIndex = 0 Then
            Return ClsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder
        Else
            Return ClsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards
        End If

    End Function

    ' --------------------------------------------------------------------------------  
    '   button ok click - check entry validity
    ' -------------------------------------------------------------------------------- 
    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click

        ' Check_Entrys shows its own message on failure; False leaves the form open for another
        ' try.
        If Check_Entrys() = True Then
            Do_Import()
        End If
    End Sub

    ' --------------------------------------------------------------------------------  
    '   do import 
    ' -------------------------------------------------------------------------------- 
    Private Sub Do_Import()
        ' -------- import settings --------
        Write_Import_Settings(GetImportExportTyp, TB_FileOrFolder.Text)
        ' -------- import now --------
        RaiseEvent Done_ImportDialog(System.Windows.Forms.DialogResult.OK, TB_FileOrFolder.Text, GetImportExportTyp, CB_Delete.Checked)
        ' Hidden rather than closed, so this same instance can be shown again through
        ' Start_frmImport with the paths it has.
        Me.Hide()
    End Sub

    ' --------------------------------------------------------------------------------  
    ' check entry of entrys
    ' -------------------------------------------------------------------------------- 
    Private Function Check_Entrys() As Boolean
        ' Returns True only for an existing .vcf file in file mode, or an existing folder that
        ' holds files and only .vcf files in folder mode. Each failed rule shows one message and
        ' stops there. An exception returns False; one while listing the folder shows its message.
        Dim _StrFileOrFolderName As String
        Dim _StrMsg As String

        Try
            ' Only an empty string is caught next; a name of spaces only, such as "   " with
            ' length 3, passes on to the existence checks.
            _StrFileOrFolderName = TB_FileOrFolder.Text

            ' ------------ check import folder name --------------
            If _StrFileOrFolderName.Length = 0 Then
                _StrMsg = objImport_Strings.Msg_FileOrFolderNameMissing
                MsgBox.Show(_StrMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
                Return False
            End If

            ' -------  check file/folder exist -------
            If GetImportExportTyp() = ClsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards Then
                'check vcard file
                If clsContactUtility.ExistFile(_StrFileOrFolderName) = False Then
                    ' In file mode every branch returns inside this block, so the folder checks
                    ' below run only in folder mode.
                    _StrMsg = objImport_Strings.Msg_FileExistNot
                    clsContactUtility.ReplaceDollar(_StrMsg, _StrFileOrFolderName)
                    MsgBox.Show(_StrMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
                    Return False
                Else
                    'check .vcf ending
                    ' The name is lowered first, so ".VCF" passes too. Existence is checked before
                    ' the extension, so a missing file reports "does not exist" first.
                    If _StrFileOrFolderName.ToLower.EndsWith(".vcf") = False Then
                        _StrMsg = objImport_Strings.Msg_NoVCFFileExtension
                        clsContactUtility.ReplaceDollar(_StrMsg, _StrFileOrFolderName)
                        MsgBox.Show(_StrMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
                        Return False
                    End If
                    'vcard file exist
                    Return True
                End If
            End If

            ' -------  check folder exist, only *.vcf files and not empty -------
            If GetImportExportTyp() = ClsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder Then
                ' An error while listing the folder shows its message and returns False.
                Try
                    'folder
                    If clsContactUtility.ExistFolder(_StrFileOrFolderName) = False Then
                        ' A missing folder stops here before any listing is tried.
                        _StrMsg = objImport_Strings.Msg_DirectoryExistNot
                        clsContactUtility.ReplaceDollar(_StrMsg, _StrFileOrFolderName)
                        MsgBox.Show(_StrMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
                        Return False
                    End If

                    'folder contains no subfolder
                    Dim _SubDirs() As String = IO.Directory.GetDirectories(_StrFileOrFolderName)  'get directories
                    ' Any subfolder rejects the folder, even when all files in it are .vcf files.
                    If _SubDirs.Length > 0 Then
                        _StrMsg = objImport_Strings.Msg_DirectoryWithSubdirectory
                        clsContactUtility.ReplaceDollar(_StrMsg, _StrFileOrFolderName)
                        MsgBox.Show(_StrMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
                        Return False
                    End If

                    ' folder not empty
                    Dim _VCFFiles() As String = IO.Directory.GetFiles(_StrFileOrFolderName, "*.VCF") ' get vcf files
                    ' The subfolder check comes first, so a folder that holds only subfolders
                    ' reports subfolders rather than empty.
                    Dim _AllFiles() As String = IO.Directory.GetFiles(_StrFileOrFolderName)  'get files
                    If _AllFiles.Length = 0 Then
                        _StrMsg = objImport_Strings.Msg_DirectoryEmpty
                        clsContactUtility.ReplaceDollar(_StrMsg, _StrFileOrFolderName)
                        MsgBox.Show(_StrMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
                        Return False
                    End If

                    ' folder contains only *.vcf files
                    If _AllFiles.Length > _VCFFiles.Length Then
                        ' Counts are compared instead of names: a folder with 3 files of which 2
                        ' match "*.VCF" gives 3 > 2 and is rejected.
                        _StrMsg = objImport_Strings.Msg_DirectoryWithNonVCFFiles
                        clsContactUtility.ReplaceDollar(_StrMsg, _StrFileOrFolderName)
                        MsgBox.Show(_StrMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
                        Return False
                    End If

                    ' Folder exists, has no subfolders, has at least one file and every file
                    ' matched the .vcf pattern.
                    Return True

                Catch ExpIOE As Exception
                    ' Listing errors, for example from access rights, are shown to the user
                    ' instead of being lost.
                    MsgBox.Show(ExpIOE.Message, MsgBox.enButtons.OK, MsgBox.enDefaultBt.DefaultBt1, AddressOf InfoCheckEntryError_done)
                    Return False
                End Try
            End If

        Catch ex As Exception

        End Try

        ' Reached only after the outer handler has caught an exception without showing anything,
        ' since both modes return inside their own blocks.
        Return False
    End Function

    ' --------------------------------------------------------------------------------  
    '   button cancel click
    ' -------------------------------------------------------------------------------- 
    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        ' Cancel sends an empty path and writes no settings; the current type and delete flag are
        ' still passed.
        RaiseEvent Done_ImportDialog(System.Windows.Forms.DialogResult.Cancel, "", GetImportExportTyp, CB_Delete.Checked)
        Me.Hide()
    End Sub

    ' --------------------------------------------------------------------------------  
    '   button browse click
    ' -------------------------------------------------------------------------------- 
    Private Sub BT_Browse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Browse.Click
        ' The mode decides the dialog: a folder picker for folder mode, a file picker for file
        ' mode.
        If GetImportExportTyp() = ClsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder Then
            OnBrowseFolder()
        Else
            'ImportExportTyp_VCardFileWithOneOrManyVCards
            OnBrowseFile()
        End If
    End Sub

    ' --------------------------------------------------------------------------------  
    '   browse File
    ' -------------------------------------------------------------------------------- 
    Private Sub OnBrowseFile()

        Dim _DirInfo As DirectoryInfo
        Dim _StrCurDirName As String
        Dim _DexLastDir As Integer
        Try

            ' In file mode the text is usually a file path, so the first pass fails and the last
            ' segment is cut: "\Storage Card\Contact\ProntoContacts.vcf" becomes "\Storage
            ' Card\Contact", which ends the loop if it exists.
            _StrCurDirName = TB_FileOrFolder.Text

            ' --------------- get actual directory or root directory in case of any errors -------
            While True
                ' An invalid path makes the DirectoryInfo constructor throw; the error is ignored
                ' so the loop can keep trimming.
                Try
                    _DirInfo = New DirectoryInfo(_StrCurDirName)
                    If _DirInfo.Exists = True Then
                        Exit While
                    End If
                Catch ex As Exception

                End Try

                ' try get the last directory
                _DexLastDir = _StrCurDirName.LastIndexOf(Path.DirectorySeparatorChar)
                ' Each pass shortens the string or exits, so the loop ends. Example: "\Storage
                ' Card" trims to "", which throws, then "" has no separator and falls back to "\".
                If _DexLastDir >= 0 Then
                    ' remove last directory
                    _StrCurDirName = _StrCurDirName.Substring(0, _DexLastDir)
                Else
                    ' set actual directory to root
                    _StrCurDirName = "\"
                    Exit While
                End If
            End While

            ' The dialog opens in the nearest existing directory and lists only .vcf files.
            objfrmOpenFileDlg.Directory = _StrCurDirName
            objfrmOpenFileDlg.FileFilter.FileSearchPattern = "*.vcf"

            ' The chosen file comes back later through frmOpenFile_done, not from this call.
            objfrmOpenFileDlg.Show()

        Catch ex As Exception

        End Try

    End Sub

    ' --------------------------------------------------------------------------------  
    '   browse folder, and set TB_FileOrFolder to selected folder name
    ' -------------------------------------------------------------------------------- 
    Private Sub OnBrowseFolder()

        Dim _DirInfo As DirectoryInfo
        Dim _StrCurDirName As String
        Dim _DexLastDir As Integer
        Try

            ' Same search as in OnBrowseFile: cut trailing segments until an existing directory
            ' remains, or fall back to "\".
            _StrCurDirName = TB_FileOrFolder.Text

            ' --------------- get actual directory or root directory in case of any errors -------
            While True
                Try
                    _DirInfo = New DirectoryInfo(_StrCurDirName)
                    If _DirInfo.Exists = True Then
                        Exit While
                    End If
                Catch ex As Exception

                End Try

                ' try get the last directory
                _DexLastDir = _StrCurDirName.LastIndexOf(Path.DirectorySeparatorChar)
                If _DexLastDir >= 0 Then
                    ' remove last directory
                    _StrCurDirName = _StrCurDirName.Substring(0, _DexLastDir)
                Else
                    ' set actual directory to root
                    _StrCurDirName = "\"
                    Exit While
                End If
            End While

            ' The chosen folder comes back through frmSelectFolder_done.
            objfrmSelectFolder.Show(_StrCurDirName)

        Catch ex As Exception

        End Try

    End Sub


    ' --------------------------------------------------------------------------------  
    '   import typ changed
    ' -------------------------------------------------------------------------------- 
    Private Sub LB_ImportTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LB_ImportTyp.SelectedIndexChanged
        ' Switching mode replaces whatever is typed with the saved path for the new mode; those
        ' saved paths change only when an import passes the checks.
        Try
            If GetImportExportTyp() = ClsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder Then
                TB_FileOrFolder.Text = objclsImport_Settings.txt_LastImportVCardFolder
            End If

            If GetImportExportTyp() = ClsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards Then
                TB_FileOrFolder.Text = objclsImport_Settings.txt_LastImportVCardFile
            End If
        Catch ExpErr As Exception

        End Try
    End Sub

#End Region

#Region "MsgBox-Dialog"

    ' --------------------------------------------------------------------------------  
    '   Info Dialog - will be call if an invalid entry was found
    ' -------------------------------------------------------------------------------- 
    Private Sub InfoCheckEntryError_done(ByVal result As System.Windows.Forms.DialogResult)
        ' Callback for every error message; it refocuses the path box whatever the result is.
        TB_FileOrFolder.Focus()
    End Sub

    ' --------------------------------------------------------------------------------  
    '   Question Dialog - answer OK or Yes starts the import
    ' -------------------------------------------------------------------------------- 
    Private Sub QuestionCheckEntry_done(ByVal result As System.Windows.Forms.DialogResult)
        ' OK and Yes both start the import; any other answer keeps the form open with focus on the
        ' path box.
        If result = DialogResult.OK Then
            Do_Import()
        ElseIf result = DialogResult.Yes Then
            Do_Import()
        Else        'cancel
            TB_FileOrFolder.Focus()
        End If
    End Sub
    ' --------------------------------------------------------------------------------  
    '   frmSelectFolder.done event handler
    '   returns folder name with complete path
    ' -------------------------------------------------------------------------------- 
    Private Sub frmSelectFolder_done(ByVal result As System.Windows.Forms.DialogResult, ByVal fullname As String) Handles objfrmSelectFolder.done
        ' Any result other than OK leaves the text unchanged, but focus still returns to the path
        ' box.
        If result = System.Windows.Forms.DialogResult.OK Then
            TB_FileOrFolder.Text = fullname
        End If
        TB_FileOrFolder.Focus()
    End Sub

    ' --------------------------------------------------------------------------------  
    '   done - OpenFileDlg
    '   returns filename with complete path
    ' -------------------------------------------------------------------------------- 
    Private Sub frmOpenFile_done(ByVal result As StandardDialogs.OpenFileDlg.enButton, ByVal fullname As String) Handles objfrmOpenFileDlg.done
        Try
            ' Only the OK button replaces the path; other buttons keep the current text.
            If result = StandardDialogs.OpenFileDlg.enButton.enButtonOK Then
                TB_FileOrFolder.Text = fullname
            End If
        Catch ex As Exception

        End Try
        TB_FileOrFolder.Focus()
    End Sub
#End Region

#Region "Settings"

    ' --------------------------------------------------------------------------------  
    '   read user settings for import from xml-file 
    ' -------------------------------------------------------------------------------- 
    Private Sub Read_Import_Settings()

        Try
            ' Read errors are ignored, so the defaults in Import_Settings stay in effect.
            FormReader.ReadUserData(objclsImport_Settings, "CONTACTUSER.XML", _
                            C_XMLCONTACTUSER_SECTION_IMPORT)

        Catch ex As Exception

        End Try

    End Sub

    ' --------------------------------------------------------------------------------  
    '   write user settings for import in xml-file
    ' -------------------------------------------------------------------------------- 
    Private Sub Write_Import_Settings(ByVal enImportTyp As ClsContactDefines.enImportExportTyp, _
                                      ByVal strFileOrFolder As String)
        Try
            ' Only the path for the current mode is replaced; the other saved path is kept and
            ' both are written together.
            If enImportTyp = ClsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder Then
                objclsImport_Settings.txt_LastImportVCardFolder = strFileOrFolder
            End If

            If enImportTyp = ClsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards Then
                objclsImport_Settings.txt_LastImportVCardFile = strFileOrFolder
            End If

            ' Write errors are ignored, and Do_Import still raises the event afterwards, so the
            ' import goes ahead even if saving fails.
            FormReader.WriteUserData(objclsImport_Settings, "CONTACTUSER.XML", _
                                     C_XMLCONTACTUSER_SECTION_IMPORT)
        Catch ex As Exception

        End Try
    End Sub


#End Region


End Class
