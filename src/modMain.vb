''' <summary>
''' Runs the Windows Forms message loop on a new clsAppContacts until it ends.
''' </summary>
Module modMain
    Public Sub Main()
        System.Windows.Forms.Application.Run(New clsAppContacts)
    End Sub
End Module
