' Implements a contact export dialog. The user picks an export type (a folder with one vCard file
' per contact, a single vCard file, or a CSV file), a contact selection and, for CSV only, a set
' of data fields. The dialog checks the target path and reports the choice through the
' Done_ExportDialog event; it writes no contacts itself. OK runs CheckEntrys, and when a question
' must be answered first (overwrite a file, create a folder, empty a folder), the export resumes
' from that message box callback, with the folder in question held in m_FolderToCreate. A second
' mode, started by Start_frmExport_SaveContactDatabaseAs, only opens the save-as dialog and
' answers through Done_ExportDialog_SaveContactDatabaseAs, while m_IsSaveContactDatabaseAs tells
' the shared SaveAsDlg_done handler which mode is active.
Imports Pronto.StandardDialogs

Public Class frmExport

    ''' <summary>
    ''' Signature of the main result event: the button result, the chosen file or folder path, the
    ''' contact selection token, the data fields token and the export type. On Cancel both tokens
    ''' are empty strings.
    ''' </summary>
    Public Delegate Sub Done_ExportDialogEventHandler(ByVal result As System.Windows.Forms.DialogResult, ByVal strFileNameAndPath As String, _
                            ByVal strContactSelectionTypPara As String, ByVal strContactDataFieldsTypPara As String, _
                            ByVal enExportTyp As clsContactDefines.enImportExportTyp)
    ''' <summary>
    ''' Signature of the save-as result event, which carries only the button result and the chosen
    ''' database file path.
    ''' </summary>
    Public Delegate Sub Done_ExportDialog_SaveContactDatabaseAsEventHandler(ByVal result As System.Windows.Forms.DialogResult, ByVal strFileNameAndPath As String)

    ''' <summary>
    ''' Helper that localizes the controls, sets the default and cancel buttons and fills
    ''' Export_Strings from the language file during MyNew.
    ''' </summary>
    Private WithEvents FormReader As Pronto.FormReader
    ''' <summary>
    ''' Folder picker used only for the folder-per-contact export type; its done event fills the
    ''' path text box.
    ''' </summary>
    Private WithEvents objfrmSelectFolder As SelectFolderDlg
    ''' <summary>
    ''' Save-as dialog shared by both modes: it browses for a single vCard or CSV file in export
    ''' mode and picks the database file in save-as mode. The one done handler tells them apart by
    ''' m_IsSaveContactDatabaseAs.
    ''' </summary>
    Private WithEvents objfrmSaveAsDlg As SaveAsDlg

    ''' <summary>
    ''' Message and list texts; these are replaced by localized strings once MyNew has run.
    ''' </summary>
    Private objExport_Strings As Export_Strings
    ''' <summary>
    ''' Last used paths per export type, loaded from the user settings file and saved back after
    ''' each export or save-as choice.
    ''' </summary>
    Private objclsExport_Settings As Export_Settings

    ''' <summary>
    ''' Folder named in a pending create or overwrite question. CheckEntrys sets it just before
    ''' asking, and QuestionCreateFolder_done or QuestionOverwriteFolder_done acts on it when the
    ''' answer arrives, because the callback gets only the button result.
    ''' </summary>
    Private m_FolderToCreate As String
    ''' <summary>
    ''' True only while a save-as for the contact database is in progress. It makes SaveAsDlg_done
    ''' raise Done_ExportDialog_SaveContactDatabaseAs instead of filling the path text box.
    ''' </summary>
    Private m_IsSaveContactDatabaseAs As Boolean

    ''' <summary>
    ''' Section name under which Export_Settings is read from and written to the user settings file.
    ''' </summary>
    Private Const C_XMLCONTACTUSER_SECTION_EXPORT As String = "SETTINGS_EXPORT"
    ''' <summary>
    ''' File and folder used when the stored save-as path yields no file name or no folder part.
    ''' </summary>
    Private Const C_FILENAME_DEFAULT As String = "ProntoContacts.vcf"
    Private Const C_FOLDERNAME_DEFAULT As String = "Storage Card\Contact"

    ''' <summary>
    ''' Raised on OK (after checks and any confirmations) and on Cancel; the handler runs before the
    ''' form is hidden in Do_ExportDialog.
    ''' </summary>
    Public Event Done_ExportDialog As Done_ExportDialogEventHandler
    Public Event Done_ExportDialog_SaveContactDatabaseAs As Done_ExportDialog_SaveContactDatabaseAsEventHandler

    ''' <summary>
    ''' Default English texts. LocalizeStrings replaces these public fields by name from the
    ''' language file. A "$" in a message is a placeholder that ReplaceDollar fills with the path,
    ''' folder or extension concerned.
    ''' </summary>
    Private Class Export_Strings

        ''' <summary>
        ''' The order of the three export texts fixes the list indices that GetExportTyp maps: 0
        ''' folder, 1 single vCard file, 2 CSV.
        ''' </summary>
        Public txt_ExportTyp_EveryContactAsVCardFileInFolder As String = "Export for every contact vcard file in folder"
        Public txt_ExportTyp_ProntoContactsInOneVCardFile As String = "Export contacts in one vCard file"
        Public txt_ExportTyp_CSVFile As String = "Export contacts in one csv file"

        ''' <summary>
        ''' Added to the list in the order all, all filtered, current, which is the index order that
        ''' Do_ExportDialog translates into selection tokens; the field order here does not matter.
        ''' </summary>
        Public txt_ContactSelection_AllFiltered As String = "all filtered"
        Public txt_ContactSelection_All As String = "all"
        Public txt_ContactSelection_Current As String = "current"

        ''' <summary>
        ''' List indices 0 to 3 in this order map to the four data field tokens in Do_ExportDialog.
        ''' </summary>
        Public txt_ContactDataFields_All As String = "all"
        Public txt_ContactDataFields_DisplayMask As String = " display mask"
        Public txt_ContactDataFields_DetailMask As String = " detail mask"
        Public txt_ContactDataFields_DisplayAndDetailMask As String = "display and detail mask"

        Public Msg_FileOrFolderNameMissing As String = "Please specify a name."
        Public Msg_NoVCFFileExtension As String = "The specify file name has no .vcf extension."
        Public Msg_NoCSVFileExtension As String = "The specify file name has no .csv extension."
        Public Msg_OverwriteExistingFile As String = "The specify file $ already exists. Do you want to overwrite it?"
        Public Msg_NoValidPath As String = "No valid path."
        Public Msg_PathHasNoFileName As String = "The specify path has no filename."
        Public Msg_PathHasInvalidChars As String = "The specify path has invalid chars."

        Public Msg_CreateFolder As String = "The specify folder $ exist not. Do you want to create the folder?"
        Public Msg_CreateFolderFailed As String = "Creating the specify folder $ failed"
        Public Msg_OverwriteFolder As String = "Do you want to delete all files in the specify folder $ and write the vcard files in it?"
        Public Msg_OverwriteFolderFailed As String = "Recreating the specify folder $ as a empty folder failed."
        Public Msg_FolderWithFileExtension As String = "The folder should not have a $ file extension."

        Public Msg_StorageMediumNotAvailable As String = "Storage medium $ not available."
        Public Msg_DirectoryWithSubdirectory As String = "The specify existing folder contains subfolder. "
        Public Msg_DirectoryWithNonVCFFiles As String = "The specified folder contains non vcard (.vcf) files. "


    End Class

    ''' <summary>
    ''' The designer controls must exist before MyNew, because MyNew fills the lists and localizes
    ''' them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.InitializeComponent()
        MyNew()
    End Sub

    ''' <summary>
    ''' Builds the helpers, localizes the form, fills the three lists with index 0 selected and
    ''' loads the stored paths. Any failure is shown in a message box, and the form is left as far
    ''' as it got.
    ''' </summary>
    Private Sub MyNew()

        Try
            FormReader = New Pronto.FormReader(Me, False)

            objExport_Strings = New Export_Strings

            objfrmSelectFolder = New SelectFolderDlg
            objfrmSaveAsDlg = New SaveAsDlg

            With FormReader
                .LocalizeControls("CONTACT.XML", Nothing)
                .SetDefaultButton(BT_OK)
                .SetCancelButton(BT_Cancel)
                ' Localized strings are loaded before the lists are filled, so the list items
                ' already show the translated texts.
                .LocalizeStrings(objExport_Strings, "CONTACT.XML", "")
            End With

            ' Settings are created before the lists get a selection, so the export type change
            ' handler can read a default path if it runs while the lists are being filled.
            objclsExport_Settings = New Export_Settings
            m_FolderToCreate = ""
            m_IsSaveContactDatabaseAs = False

            '''''''''''''''''''''''''''
            ' Fill LB_ExportTyp
            '''''''''''''''''''''''''''
            LB_ExportTyp.Items.Add(objExport_Strings.txt_ExportTyp_EveryContactAsVCardFileInFolder)
            LB_ExportTyp.Items.Add(objExport_Strings.txt_ExportTyp_ProntoContactsInOneVCardFile)
            LB_ExportTyp.Items.Add(objExport_Strings.txt_ExportTyp_CSVFile)
            ' Index 0 is the folder-per-contact export, so the dialog opens in folder mode.
            LB_ExportTyp.SelectedIndex = 0

            '''''''''''''''''''''''''''
            ' Fill LB_ContactSelection
            '''''''''''''''''''''''''''
            LB_ContactSelection.Items.Add(objExport_Strings.txt_ContactSelection_All)
            LB_ContactSelection.Items.Add(objExport_Strings.txt_ContactSelection_AllFiltered)
            LB_ContactSelection.Items.Add(objExport_Strings.txt_ContactSelection_Current)
            LB_ContactSelection.SelectedIndex = 0

            '''''''''''''''''''''''''''
            ' Fill LB_ContactDataFields
            '''''''''''''''''''''''''''
            LB_ContactDataFields.Items.Add(objExport_Strings.txt_ContactDataFields_All)
            LB_ContactDataFields.Items.Add(objExport_Strings.txt_ContactDataFields_DisplayMask)
            LB_ContactDataFields.Items.Add(objExport_Strings.txt_ContactDataFields_DetailMask)
            LB_ContactDataFields.Items.Add(objExport_Strings.txt_ContactDataFields_DisplayAndDetailMask)
            LB_ContactDataFields.SelectedIndex = 0

            ' The data fields list is only for CSV export, and the initial type is the folder
            ' export, so it starts hidden.
            DisplayContactDataFields(False)

            Read_Export_Settings()
            ' Set after the settings are read, so the box shows the stored last folder rather than
            ' the class default for the initial folder mode.
            TB_FileOrFolder.Text = objclsExport_Settings.txt_LastExportVCardFolder
        Catch ex As Exception
            MsgBox.Show(ex.Message, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the dialog in export mode. Clearing the save-as flag makes a later save-as dialog
    ''' result fill the path box instead of raising the database event.
    ''' </summary>
    Public Sub Start_frmExport()
        Try
            m_IsSaveContactDatabaseAs = False

            Me.Show()
            Me.BringToFront()
            Me.LB_ExportTyp.Focus()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens only the save-as dialog, preset from the last stored database path. The result arrives
    ''' in SaveAsDlg_done, which raises Done_ExportDialog_SaveContactDatabaseAs. If anything here
    ''' throws, it falls back to showing the normal export form.
    ''' </summary>
    Public Sub Start_frmExport_SaveContactDatabaseAs()
        Dim strFolder As String
        Dim strFileName As String
        Dim boPathHasInvalidChars As Boolean

        Try
            m_IsSaveContactDatabaseAs = True

            ' The invalid characters flag is cleared before each path helper call and read only
            ' through that call. Here the flag is ignored, and only an empty result triggers the
            ' default.
            boPathHasInvalidChars = False
            strFolder = clsContactUtility.GetFolderNameFromPath(objclsExport_Settings.txt_LastSaveContactDatabaseAS, boPathHasInvalidChars)
            ' For example, a stored path with no folder part gives an empty string, and the dialog
            ' opens in C_FOLDERNAME_DEFAULT instead.
            If strFolder.Length = 0 Then
                strFolder = C_FOLDERNAME_DEFAULT
            End If

            boPathHasInvalidChars = False
            strFileName = clsContactUtility.GetFileNameFromPath(objclsExport_Settings.txt_LastSaveContactDatabaseAS, boPathHasInvalidChars)
            If strFileName.Length = 0 Then
                strFileName = C_FILENAME_DEFAULT
            End If

            objfrmSaveAsDlg.Directory = strFolder
            ' Unlike the browse calls, this passes the proposed file name so the dialog opens with
            ' it filled in.
            objfrmSaveAsDlg.Show(strFileName)

        Catch ex As Exception
            ' The mode flag is reset before falling back, so a later SaveAsDlg result is treated
            ' as a normal browse.
            m_IsSaveContactDatabaseAs = False

            Me.Show()
            Me.BringToFront()
            Me.LB_ExportTyp.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' Shows or hides the data fields list and its label together; hidden controls are also
    ''' disabled.
    ''' </summary>
    Private Sub DisplayContactDataFields(ByVal boDisplay As Boolean)
        Try
            If boDisplay = True Then
                Me.LB_ContactDataFields.Enabled = True
                Me.LB_ContactDataFields.Visible = True
                Me.L_ContactDataFields.Enabled = True
                Me.L_ContactDataFields.Visible = True
            Else
                Me.LB_ContactDataFields.Enabled = False
                Me.LB_ContactDataFields.Visible = False
                Me.L_ContactDataFields.Enabled = False
                Me.L_ContactDataFields.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Maps the export type list index to the enum: 0 is the folder of vCard files, 1 is a single
    ''' vCard file, and any other index (2) is CSV. A missing selection (index -1) is first reset to
    ''' 0, which also changes the visible selection.
    ''' </summary>
    Private Function GetExportTyp() As clsContactDefines.enImportExportTyp
        If Me.LB_ExportTyp.SelectedIndex < 0 Then
            Me.LB_ExportTyp.SelectedIndex = 0
        End If
        If Me.LB_ExportTyp.SelectedIndex = 0 Then Return clsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder
        If Me.LB_ExportTyp.SelectedIndex = 1 Then Return clsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards
        Return clsContactDefines.enImportExportTyp.ImportExportTyp_CSVFile
    End Function

    ''' <summary>
    ''' CheckEntrys returns True only when nothing has to be confirmed. Otherwise the export is
    ''' started later from a message box callback or not at all.
    ''' </summary>
    Private Sub BT_OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_OK.Click
        If CheckEntrys() Then
            Do_ExportDialog()
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when the export can start at once. Every path that shows a question
    ''' returns False, and the export then starts from that question's callback instead of from
    ''' BT_OK_Click. An empty or unmatched path also ends here as False, as does an exception once its
    ''' message is shown.
    ''' </summary>
    Private Function CheckEntrys() As Boolean
        ' In the file branches, strFolderToCheck first holds the file name without extension and
        ' is then reused for the folder part.
        Dim strFileOrPath As String
        Dim strMsg As String
        Dim strFolderToCheck As String
        Dim strFileExt As String
        Dim boPathHasInvalidChars As Boolean

        Try
            strFileOrPath = Me.TB_FileOrFolder.Text

            ' An empty path is rejected before the type is checked, so each of the three branches
            ' may assume text is present.
            If strFileOrPath.Length = 0 Then
                strMsg = objExport_Strings.Msg_FileOrFolderNameMissing
                MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                Return False
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''
            ' csv file
            ''''''''''''''''''''''''''''''''''''''''''''''''''
            If GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_CSVFile Then

                ' strFileOrPath contains a valid csv filename
                ' The check is case-insensitive because the path was lowered. For example, "A.CSV"
                ' passes.
                If strFileOrPath.ToLower.EndsWith(".csv") = False Then
                    strMsg = objExport_Strings.Msg_NoCSVFileExtension
                    ' The extension message has no "$", so in practice the path is not shown; the
                    ' call keeps all messages uniform.
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                End If

                ' strFileOrPath contains a valid filename
                boPathHasInvalidChars = False
                ' The file name part must be non-empty and free of invalid characters. For
                ' example, a path whose name part is empty reports Msg_PathHasNoFileName.
                strFolderToCheck = clsContactUtility.GetFileNameWithoutExtensionFromPath(strFileOrPath, boPathHasInvalidChars)
                If boPathHasInvalidChars = True Then
                    strMsg = objExport_Strings.Msg_PathHasInvalidChars
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                ElseIf strFolderToCheck.Length = 0 Then
                    strMsg = objExport_Strings.Msg_PathHasNoFileName
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                End If


                ' Check if overwrite
                If clsContactUtility.ExistFile(strFileOrPath) Then
                    ' do you want to overwrite?
                    strMsg = objExport_Strings.Msg_OverwriteExistingFile
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    ' Default button 1 is Yes. QuestionCheckEntry_done exports on Yes and returns
                    ' focus to the path box otherwise.
                    MsgBox.Show(strMsg, MsgBox.enButtons.YesNo, MsgBox.enDefaultBt.Bt1, AddressOf QuestionCheckEntry_done)
                    Return False
                End If


                ' strFileOrPath contains a valid path
                boPathHasInvalidChars = False
                ' The folder part must be readable and non-empty. A bare file name with no folder
                ' gives an empty string and Msg_NoValidPath.
                strFolderToCheck = clsContactUtility.GetFolderNameFromPath(strFileOrPath, boPathHasInvalidChars)
                If boPathHasInvalidChars = True Then
                    strMsg = objExport_Strings.Msg_PathHasInvalidChars
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                ElseIf strFolderToCheck.Length = 0 Then
                    strMsg = objExport_Strings.Msg_NoValidPath
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                End If

                ' strFolderToCheck exist?
                If clsContactUtility.ExistFolder(strFolderToCheck) = False Then
                    m_FolderToCreate = strFolderToCheck
                    ' folder does not exist. create it?
                    strMsg = objExport_Strings.Msg_CreateFolder
                    clsContactUtility.ReplaceDollar(strMsg, strFolderToCheck)
                    MsgBox.Show(strMsg, MsgBox.enButtons.YesNo, MsgBox.enDefaultBt.Bt1, AddressOf QuestionCreateFolder_done)
                    Return False
                End If
                ' The file is new and its folder exists, so the export can start at once.
                Return True

                ''''''''''''''''''''''''''''''''''''''''''''''''''
                ' vcard.vcf file
                ''''''''''''''''''''''''''''''''''''''''''''''''''
            ElseIf GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards Then

                ' strFileOrPath contains a valid vcf filename
                If strFileOrPath.ToLower.EndsWith(".vcf") = False Then
                    strMsg = objExport_Strings.Msg_NoVCFFileExtension
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                End If

                ' strFileOrPath contains a valid filename
                boPathHasInvalidChars = False
                strFolderToCheck = clsContactUtility.GetFileNameWithoutExtensionFromPath(strFileOrPath, boPathHasInvalidChars)
                If boPathHasInvalidChars = True Then
                    strMsg = objExport_Strings.Msg_PathHasInvalidChars
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                ElseIf strFolderToCheck.Length = 0 Then
                    strMsg = objExport_Strings.Msg_PathHasNoFileName
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                End If


                ' Check if overwrite
                If clsContactUtility.ExistFile(strFileOrPath) Then
                    ' do you want to overwrite?
                    strMsg = objExport_Strings.Msg_OverwriteExistingFile
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.YesNo, MsgBox.enDefaultBt.Bt1, AddressOf QuestionCheckEntry_done)
                    Return False
                End If


                ' strFileOrPath contains a valid path
                boPathHasInvalidChars = False
                strFolderToCheck = clsContactUtility.GetFolderNameFromPath(strFileOrPath, boPathHasInvalidChars)
                If boPathHasInvalidChars = True Then
                    strMsg = objExport_Strings.Msg_PathHasInvalidChars
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                ElseIf strFolderToCheck.Length = 0 Then
                    strMsg = objExport_Strings.Msg_NoValidPath
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                End If

                ' strFolderToCheck exist?
                If clsContactUtility.ExistFolder(strFolderToCheck) = False Then
                    m_FolderToCreate = strFolderToCheck
                    ' folder does not exist. create it?
                    strMsg = objExport_Strings.Msg_CreateFolder
                    clsContactUtility.ReplaceDollar(strMsg, strFolderToCheck)
                    MsgBox.Show(strMsg, MsgBox.enButtons.YesNo, MsgBox.enDefaultBt.Bt1, AddressOf QuestionCreateFolder_done)
                    Return False
                End If
                ' Reached only for a new file in an existing folder.
                Return True


                ''''''''''''''''''''''''''''''''''''''
                ' folder with vCard files
                ''''''''''''''''''''''''''''''''''''''
            ElseIf GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder Then
                ' delete (maybe) all and export to existing folder?
                If clsContactUtility.ExistFolder(strFileOrPath) Then
                    ' In folder mode the path box holds the target folder itself, not a file.
                    Dim strFolders() As String
                    Dim strVCFFiles() As String
                    Dim strAllFiles() As String

                    ' Any subfolder blocks the export outright, and no question is asked. An
                    ' existing folder must hold only files before it may be emptied.
                    strFolders = System.IO.Directory.GetDirectories(strFileOrPath)
                    If strFolders.Length > 0 Then
                        strMsg = objExport_Strings.Msg_DirectoryWithSubdirectory
                        clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                        MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                        Return False
                    End If

                    ' Non-vCard files are detected by count alone. For example, 3 files of which 2
                    ' match "*.VCF" gives 3 > 2, and the folder is refused.
                    strVCFFiles = System.IO.Directory.GetFiles(strFileOrPath, "*.VCF")
                    strAllFiles = System.IO.Directory.GetFiles(strFileOrPath)
                    If strAllFiles.Length > strVCFFiles.Length Then
                        strMsg = objExport_Strings.Msg_DirectoryWithNonVCFFiles
                        clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                        MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                        Return False
                    End If
                    ' The folder passed every check, so the user is asked whether to empty it.
                    ' QuestionOverwriteFolder_done deletes and recreates it on Yes.
                    m_FolderToCreate = strFileOrPath
                    strMsg = objExport_Strings.Msg_OverwriteFolder
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.YesNo, MsgBox.enDefaultBt.Bt1, AddressOf QuestionOverwriteFolder_done)
                    Return False
                End If

                ' strFolder has no file extension
                strFileExt = clsContactUtility.GetFileExtensionFromPath(strFileOrPath)
                If strFileExt.Length > 0 Then
                    strMsg = objExport_Strings.Msg_FolderWithFileExtension
                    clsContactUtility.ReplaceDollar(strMsg, strFileExt)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                End If

                ' strFolderToCheck contains a valid path
                boPathHasInvalidChars = False
                ' The folder part is computed only to test for invalid characters. An empty folder
                ' part is not refused here, unlike in the file branches.
                strFolderToCheck = clsContactUtility.GetFolderNameFromPath(strFileOrPath, boPathHasInvalidChars)
                If boPathHasInvalidChars Then
                    strMsg = objExport_Strings.Msg_PathHasInvalidChars
                    clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                    Return False
                End If


                ' folder does not exist. create it?
                m_FolderToCreate = strFileOrPath
                strMsg = objExport_Strings.Msg_CreateFolder
                clsContactUtility.ReplaceDollar(strMsg, strFileOrPath)
                MsgBox.Show(strMsg, MsgBox.enButtons.YesNo, MsgBox.enDefaultBt.Bt1, AddressOf QuestionCreateFolder_done)
                Return False
            End If

        Catch ex As Exception
            MsgBox.Show(ex.Message, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
        End Try
        ' Reached after an exception, whose message is already shown; GetExportTyp always returns
        ' one of the three handled types.
        Return False
    End Function

    ''' <summary>
    ''' Turns the list selections into text tokens, stores the path as the last one for the current
    ''' type, raises Done_ExportDialog with OK and hides the form. An exception anywhere stops this
    ''' silently, without raising the event.
    ''' </summary>
    Private Sub Do_ExportDialog()

        Dim intItemIndex As Integer
        Dim strContactSelectionTyp As String
        Dim strContactDataFieldsTyp As String
        Dim strFileOrFolder As String
        Try
            ' Index 0 is all, 1 is all filtered, and 2 or higher is current, matching the order in
            ' which MyNew added the items. A missing selection is reset to 0 both here and in the
            ' list.
            intItemIndex = Me.LB_ContactSelection.SelectedIndex
            If intItemIndex < 0 Then
                intItemIndex = 0
                Me.LB_ContactSelection.SelectedIndex = 0
            End If
            If intItemIndex = 0 Then
                strContactSelectionTyp = "CONTACTSELECTIONTYPE_ALL"
            ElseIf intItemIndex = 1 Then
                strContactSelectionTyp = "CONTACTSELECTIONTYPE_ALLFILTERED"
            Else
                strContactSelectionTyp = "CONTACTSELECTIONTYPE_CURRENT"
            End If

            intItemIndex = Me.LB_ContactDataFields.SelectedIndex
            If intItemIndex < 0 Then
                intItemIndex = 0
                Me.LB_ContactDataFields.SelectedIndex = 0
            End If

            ' The preset keeps the "all" token for an index outside 0 to 3, which Select Case
            ' would otherwise leave unassigned.
            strContactDataFieldsTyp = "C_CONTACTDATAFIELDSTYPE_ALL"
            Select Case intItemIndex
                Case 0 : strContactDataFieldsTyp = "C_CONTACTDATAFIELDSTYPE_ALL"
                Case 1 : strContactDataFieldsTyp = "C_CONTACTDATAFIELDSTYPE_DISPLAYMASK"
                Case 2 : strContactDataFieldsTyp = "C_CONTACTDATAFIELDSTYPE_DETAILMASK"
                Case 3 : strContactDataFieldsTyp = "C_CONTACTDATAFIELDSTYPE_DISPLAYANDDETAILMASK"
            End Select


            strFileOrFolder = Me.TB_FileOrFolder.Text
            ' Settings are written before the event is raised, so the path is remembered even if
            ' the handler fails.
            Write_Export_Settings(GetExportTyp(), strFileOrFolder)
            RaiseEvent Done_ExportDialog(System.Windows.Forms.DialogResult.OK, strFileOrFolder, strContactSelectionTyp, strContactDataFieldsTyp, GetExportTyp)

            ' Hiding happens only after the event handler has returned, because RaiseEvent runs
            ' the handlers synchronously.
            Me.Hide()

        Catch ex As Exception

        End Try
    End Sub

    Private Sub BT_Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Cancel.Click
        ' Cancel passes the current path and export type, but empty selection and data field
        ' tokens.
        RaiseEvent Done_ExportDialog(System.Windows.Forms.DialogResult.Cancel, Me.TB_FileOrFolder.Text, "", "", GetExportTyp)
    End Sub

    ''' <summary>
    ''' Opens the browser that fits the export type: a folder picker for the folder export and the
    ''' save-as dialog with a file filter for the two file types. Each result arrives later in its
    ''' done handler.
    ''' </summary>
    Private Sub BT_Browse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BT_Browse.Click

        If GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder Then
            Me.OnBrowseFolder()
        ElseIf GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards Then
            Me.OnBrowseFile()
        ElseIf GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_CSVFile Then
            Me.OnBrowseCSVFile()
        End If
    End Sub

    ''' <summary>
    ''' Starts the save-as dialog in the deepest existing folder of the current path text, filtered
    ''' to CSV files. The chosen name arrives in SaveAsDlg_done, which copies it into the path box.
    ''' </summary>
    Private Sub OnBrowseCSVFile()
        Try
            Dim strFolderName As String
            Dim dirFolder As System.IO.DirectoryInfo
            Dim intPos As Integer


            ' Walks up the path until a folder exists. For "\Storage Card\Contact\a.csv", if
            ' "a.csv" is not a folder, the text after the last separator is cut to give "\Storage
            ' Card\Contact", which is tested next.
            strFolderName = Me.TB_FileOrFolder.Text
            While True
                Try
                    dirFolder = New System.IO.DirectoryInfo(strFolderName)
                    If dirFolder.Exists = True Then Exit While
                Catch ex As Exception

                End Try
                intPos = strFolderName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
                ' With no separator left to cut, the root "\" is used and the loop ends, so it
                ' always stops.
                If intPos >= 0 Then
                    strFolderName = strFolderName.Substring(0, intPos)
                Else
                    strFolderName = "\"
                    Exit While
                End If
            End While

            objfrmSaveAsDlg.Directory = strFolderName

            objfrmSaveAsDlg.FileFilter.FileSearchPattern = "*.csv"


            objfrmSaveAsDlg.Show()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same folder search as OnBrowseCSVFile, but the dialog lists vCard files.
    ''' </summary>
    Private Sub OnBrowseFile()
        Try
            Dim strFolderName As String
            Dim dirFolder As System.IO.DirectoryInfo
            Dim intPos As Integer


            strFolderName = Me.TB_FileOrFolder.Text
            While True
                Try
                    dirFolder = New System.IO.DirectoryInfo(strFolderName)
                    If dirFolder.Exists = True Then Exit While
                Catch ex As Exception

                End Try
                intPos = strFolderName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
                If intPos >= 0 Then
                    strFolderName = strFolderName.Substring(0, intPos)
                Else
                    strFolderName = "\"
                    Exit While
                End If
            End While

            objfrmSaveAsDlg.Directory = strFolderName

            objfrmSaveAsDlg.FileFilter.FileSearchPattern = "*.vcf"


            objfrmSaveAsDlg.Show()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same folder search as the file browsers, but the result starts the folder picker, whose done
    ''' event fills the path box.
    ''' </summary>
    Private Sub OnBrowseFolder()
        Try
            Dim strFolderName As String
            Dim dirFolder As System.IO.DirectoryInfo
            Dim intPos As Integer


            strFolderName = Me.TB_FileOrFolder.Text
            While True
                Try
                    dirFolder = New System.IO.DirectoryInfo(strFolderName)
                    If dirFolder.Exists = True Then Exit While
                Catch ex As Exception

                End Try
                intPos = strFolderName.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
                If intPos >= 0 Then
                    strFolderName = strFolderName.Substring(0, intPos)
                Else
                    strFolderName = "\"
                    Exit While
                End If
            End While

            objfrmSelectFolder.Show(strFolderName)

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every type change, including the initial selection in MyNew. It shows the data
    ''' fields list only for CSV and replaces the path box text with the last stored path for the
    ''' new type, discarding any unsaved typed path.
    ''' </summary>
    Private Sub LB_ExportTyp_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LB_ExportTyp.SelectedIndexChanged
        Try
            If GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_CSVFile Then
                DisplayContactDataFields(True)
            Else
                DisplayContactDataFields(False)
            End If

            If GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_CSVFile Then
                Me.TB_FileOrFolder.Text = objclsExport_Settings.txt_LastExportCSVFile
            End If
            If GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards Then
                Me.TB_FileOrFolder.Text = objclsExport_Settings.txt_LastExportVCardFile
            End If
            If GetExportTyp() = clsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder Then
                Me.TB_FileOrFolder.Text = objclsExport_Settings.txt_LastExportVCardFolder
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Callback for every informational message: the answer is ignored, and focus goes back to the
    ''' path box so it can be corrected.
    ''' </summary>
    Private Sub InfoCheckEntryError_done(ByVal result As System.Windows.Forms.DialogResult)
        Me.TB_FileOrFolder.Focus()
    End Sub

    ''' <summary>
    ''' Callback for the overwrite question. OK and Yes both start the export; any other answer (No)
    ''' keeps the dialog open.
    ''' </summary>
    Private Sub QuestionCheckEntry_done(ByVal result As System.Windows.Forms.DialogResult)
        If result = Windows.Forms.DialogResult.OK Then
            Do_ExportDialog()
        ElseIf result = Windows.Forms.DialogResult.Yes Then
            Do_ExportDialog()
        Else
            Me.TB_FileOrFolder.Focus()
        End If
    End Sub

    ''' <summary>
    ''' On Yes, creates the pending folder and checks that it really exists before exporting, so a
    ''' failed creation shows Msg_CreateFolderFailed instead of exporting into a missing folder.
    ''' </summary>
    Private Sub QuestionCreateFolder_done(ByVal result As System.Windows.Forms.DialogResult)
        Dim strMsg As String
        If result = Windows.Forms.DialogResult.Yes Then
            clsContactUtility.CreateDirectory(m_FolderToCreate)
            If clsContactUtility.ExistFolder(m_FolderToCreate) Then
                Do_ExportDialog()
            Else
                strMsg = Me.objExport_Strings.Msg_CreateFolderFailed
                clsContactUtility.ReplaceDollar(strMsg, m_FolderToCreate)

                MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
            End If
        Else
            Me.TB_FileOrFolder.Focus()
        End If
    End Sub

    ''' <summary>
    ''' On Yes, deletes and recreates the pending folder. It exports only if the folder exists again
    ''' and is empty, and both failure cases show the same message.
    ''' </summary>
    Private Sub QuestionOverwriteFolder_done(ByVal result As System.Windows.Forms.DialogResult)
        Dim strMsg As String
        If result = Windows.Forms.DialogResult.Yes Then
            clsContactUtility.DeleteAndCreateDirectory(m_FolderToCreate)
            If clsContactUtility.ExistFolder(m_FolderToCreate) Then
                If clsContactUtility.DirectoryIsEmpty(m_FolderToCreate) Then
                    Do_ExportDialog()
                Else
                    strMsg = objExport_Strings.Msg_OverwriteFolderFailed
                    clsContactUtility.ReplaceDollar(strMsg, m_FolderToCreate)
                    MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
                End If
            Else
                strMsg = objExport_Strings.Msg_OverwriteFolderFailed
                clsContactUtility.ReplaceDollar(strMsg, m_FolderToCreate)
                MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_done)
            End If
        Else
            Me.TB_FileOrFolder.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Ends a save-as after an error message with Cancel. The path reported is the stored setting,
    ''' which SaveAsDlg_done has already set to the rejected name.
    ''' </summary>
    Private Sub InfoCheckEntryError_SaveContactDatabaseAs_done(ByVal result As System.Windows.Forms.DialogResult)
        RaiseEvent Done_ExportDialog_SaveContactDatabaseAs(System.Windows.Forms.DialogResult.Cancel, Me.objclsExport_Settings.txt_LastSaveContactDatabaseAS)
    End Sub

    ''' <summary>
    ''' Answer to the overwrite question in save-as mode: Yes reports OK with the stored path, which
    ''' holds the chosen name because it was saved before the question.
    ''' </summary>
    Private Sub QuestionCheckEntry_SaveContactDatabaseAs_done(ByVal result As System.Windows.Forms.DialogResult)
        If result = Windows.Forms.DialogResult.Yes Then
            RaiseEvent Done_ExportDialog_SaveContactDatabaseAs(System.Windows.Forms.DialogResult.OK, Me.objclsExport_Settings.txt_LastSaveContactDatabaseAS)
        Else
            RaiseEvent Done_ExportDialog_SaveContactDatabaseAs(System.Windows.Forms.DialogResult.Cancel, Me.objclsExport_Settings.txt_LastSaveContactDatabaseAS)
        End If
    End Sub

    ''' <summary>
    ''' The picked folder replaces the path only on OK. Focus returns to the path box in every case.
    ''' </summary>
    Private Sub frmSelectFolder_done(ByVal result As System.Windows.Forms.DialogResult, ByVal fullname As String) Handles objfrmSelectFolder.done
        If result = Windows.Forms.DialogResult.OK Then
            Me.TB_FileOrFolder.Text = fullname
        End If
        Me.TB_FileOrFolder.Focus()
    End Sub

    ''' <summary>
    ''' In save-as mode, this validates the chosen database file and always ends by raising
    ''' Done_ExportDialog_SaveContactDatabaseAs, either here or from a message callback. In export
    ''' mode, an OK result only copies the chosen path into the path box.
    ''' </summary>
    Private Sub SaveAsDlg_done(ByVal result As Pronto.StandardDialogs.SaveAsDlg.enButton, ByVal fullname As String) Handles objfrmSaveAsDlg.done
        Dim strMsg As String
        Dim strFilenameWithoutExtension As String
        Dim boPathHasInvalidChars As Boolean
        Dim strFileExt As String

        Try
            If m_IsSaveContactDatabaseAs = True Then
                Try
                    If result = SaveAsDlg.enButton.OK Then
                        ' strFileOrPath contains a valid vcf filename
                        strFileExt = System.IO.Path.GetExtension(fullname).ToLower
                        If (strFileExt <> ".vcf") And _
                            (strFileExt <> ".xml") And _
                            (strFileExt <> ".bin") Then
                            fullname = System.IO.Path.ChangeExtension(fullname, ".vcf")
                        End If

                        ' The name is stored and written before it is validated, so even a name
                        ' refused below becomes the remembered save-as path.
                        objclsExport_Settings.txt_LastSaveContactDatabaseAS = fullname
                        Write_Export_Settings()

                        ' strFileOrPath contains a valid filename
                        boPathHasInvalidChars = False
                        strFilenameWithoutExtension = clsContactUtility.GetFileNameWithoutExtensionFromPath(fullname, boPathHasInvalidChars)
                        If (boPathHasInvalidChars = True) Then
                            strMsg = objExport_Strings.Msg_PathHasInvalidChars
                            clsContactUtility.ReplaceDollar(strMsg, fullname)
                            MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_SaveContactDatabaseAs_done)
                            Return
                        ElseIf strFilenameWithoutExtension.Length = 0 Then
                            strMsg = objExport_Strings.Msg_FileOrFolderNameMissing
                            clsContactUtility.ReplaceDollar(strMsg, fullname)
                            MsgBox.Show(strMsg, MsgBox.enButtons.OK, MsgBox.enDefaultBt.Bt2, AddressOf InfoCheckEntryError_SaveContactDatabaseAs_done)
                            Return
                        End If

                        ' does file exist?
                        If System.IO.File.Exists(fullname) Then
                            strMsg = objExport_Strings.Msg_OverwriteExistingFile
                            clsContactUtility.ReplaceDollar(strMsg, fullname)
                            MsgBox.Show(strMsg, MsgBox.enButtons.YesNo, MsgBox.enDefaultBt.Bt1, AddressOf QuestionCheckEntry_SaveContactDatabaseAs_done)
                            Return
                        Else
                            ' create folder (if folder exist not)
                            If System.IO.Directory.Exists(fullname) = False Then
                                ' Creates the parent folder of the chosen file, so the caller
                                ' receives a path whose folder exists.
                                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(fullname))
                            End If
                            RaiseEvent Done_ExportDialog_SaveContactDatabaseAs(System.Windows.Forms.DialogResult.OK, fullname)
                        End If

                        Return
                    End If
                Catch ex As Exception

                End Try
                ' Reached when the dialog ended with a button other than OK, or when the inner
                ' block threw; the caller gets Cancel with the name the dialog returned.
                RaiseEvent Done_ExportDialog_SaveContactDatabaseAs(System.Windows.Forms.DialogResult.Cancel, fullname)
                Return
            End If

            ' Export mode: the chosen file becomes the path, but it is checked only later, when OK
            ' runs CheckEntrys.
            If result = SaveAsDlg.enButton.OK Then
                Me.TB_FileOrFolder.Text = fullname
            End If
        Catch ex As Exception

        End Try
        Me.TB_FileOrFolder.Focus()
    End Sub

    ''' <summary>
    ''' Fills the public fields of Export_Settings from the user settings section. A failed read is
    ''' ignored and leaves the class defaults in place.
    ''' </summary>
    Private Sub Read_Export_Settings()
        Try
            Pronto.FormReader.ReadUserData(objclsExport_Settings, "CONTACTUSER.XML", C_XMLCONTACTUSER_SECTION_EXPORT)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Updates only the last path field for the given export type, then writes all settings, so the
    ''' stored paths of the other types are kept.
    ''' </summary>
    Private Sub Write_Export_Settings(ByVal enExportTyp As clsContactDefines.enImportExportTyp, ByVal strFileOrFolder As String)
        Try
            If enExportTyp = clsContactDefines.enImportExportTyp.ImportExportTyp_AllVCardFilesInFolder Then
                objclsExport_Settings.txt_LastExportVCardFolder = strFileOrFolder
            End If
            If enExportTyp = clsContactDefines.enImportExportTyp.ImportExportTyp_VCardFileWithOneOrManyVCards Then
                objclsExport_Settings.txt_LastExportVCardFile = strFileOrFolder
            End If
            If enExportTyp = clsContactDefines.enImportExportTyp.ImportExportTyp_CSVFile Then
                objclsExport_Settings.txt_LastExportCSVFile = strFileOrFolder
            End If
            Write_Export_Settings()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes every field of Export_Settings to the user settings section; write errors are
    ''' ignored.
    ''' </summary>
    Private Sub Write_Export_Settings()
        Try
            Pronto.FormReader.WriteUserData(objclsExport_Settings, "CONTACTUSER.XML", C_XMLCONTACTUSER_SECTION_EXPORT)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Public fields are read and written by name through ReadUserData and WriteUserData. The
    ''' initial values are used until a settings file provides others.
    ''' </summary>
    Private Class Export_Settings

        Public txt_LastExportCSVFile As String = "\Storage Card\Contact\ProntoCSVContacts.csv"
        Public txt_LastExportVCardFile As String = "\Storage Card\Contact\ProntoContacts.vcf"
        Public txt_LastExportVCardFolder As String = "\Storage Card\Contact"
        Public txt_LastSaveContactDatabaseAS As String = "\Storage Card\Contact\ProntoContacts.vcf"

    End Class


End Class
