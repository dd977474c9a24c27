''' <summary>
''' Collects the shared names for saving, importing and exporting contacts: default base names for
''' the main, autosave and autosave-backup files, default folder names, and file extensions. The
''' extensions carry their leading dot, so C_FILENAME_DEFAULT &amp; C_FILENAME_TYP_XML forms a
''' complete file name. C_VCARD_SEARCHPATTERN_FILE_EXT is a wildcard for listing vCard files in a
''' folder. The enum, numbered from 0, chooses one vCard file, every vCard file in a folder, or a
''' CSV file. The string constants are text keys naming which contacts and which field set an
''' operation covers.
''' </summary>
Public Class clsContactDefines
    Public Const C_FILENAME_DEFAULT As String = "Pronto_Contacts"
    Public Const C_FILENAME__AUTOSAVE_DEFAULT As String = "Pronto_Contacts_AutoSave"
    Public Const C_FILENAME__AUTOSAVE_BAK_DEFAULT As String = "Pronto_Contacts_AutoSave_Bak"
    Public Const C_FOLDERNAME__AUTOSAVE_DEFAULT As String = "CONTACT"

    Public Const C_FILENAME_TYP_XML As String = ".xml"
    Public Const C_FILENAME_TYP_BIN As String = ".bin"

    Public Const C_FILENAME_TYP_CSV As String = ".csv"
    Public Const C_FILENAME_TYP_VCF As String = ".vcf"
    Public Const C_VCARD_SEARCHPATTERN_FILE_EXT As String = "*.VCF"
    Public Const C_FOLDERNAME_IMPORT_DEFAULT As String = "Contact"
    Public Const C_FOLDERNAME_EXPORT_DEFAULT As String = "Contact"

    Public Enum enImportExportTyp
        ImportExportTyp_VCardFileWithOneOrManyVCards = 0
        ImportExportTyp_AllVCardFilesInFolder
        ImportExportTyp_CSVFile
    End Enum

    Public Const C_CONTACTSELECTIONTYPE_ALL As String = "CONTACTSELECTIONTYPE_ALL"
    Public Const C_CONTACTSELECTIONTYPE_ALLFILTERED As String = "CONTACTSELECTIONTYPE_ALLFILTERED"
    Public Const C_CONTACTSELECTIONTYPE_CURRENT As String = "CONTACTSELECTIONTYPE_CURRENT"

    Public Const C_CONTACTDATAFIELDSTYPE_ALL As String = "C_CONTACTDATAFIELDSTYPE_ALL"

    Public Const C_CONTACTDATAFIELDSTYPE_DISPLAYMASK As String = "C_CONTACTDATAFIELDSTYPE_DISPLAYMASK"

    Public Const C_CONTACTDATAFIELDSTYPE_DETAILMASK As String = "C_CONTACTDATAFIELDSTYPE_DETAILMASK"
    Public Const C_CONTACTDATAFIELDSTYPE_DISPLAYANDDETAILMASK As String = "C_CONTACTDATAFIELDSTYPE_DISPLAYANDDETAILMASK"
End Class
