Public Class clsContactGlobal
    ''' <summary>The session of the device's contact store.</summary>
    Public Shared OL_App As New InTheHand.WindowsMobile.PocketOutlook.Application
End Class
