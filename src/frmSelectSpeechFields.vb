''' <summary>
''' Declares a form class that adds no members of its own to Form.
''' </summary>
Public Class frmSelectSpeechFields
    Inherits Form
End Class
