' Stand-in for the notetaker's system framework (namespace Pronto): audio, dates, the text box,
' device keys and the speech parser type. It prints what the device would sound or show.
Namespace Pronto
    Public Class Audio
        Public Enum enBeep
            Err
            ErrBeep
        End Enum

        Public Shared Sub BusyBeep_Start(ByVal priority As System.Threading.ThreadPriority, ByVal wavFile As String, ByVal loopIt As Boolean)
            Report("beep: busy start " & wavFile)
        End Sub

        Public Shared Sub BusyBeep_Stop(ByVal wait As Boolean)
            Report("beep: busy stop")
        End Sub

        Public Shared Sub beep(ByVal kind As enBeep, ByVal wait As Boolean)
            Report("beep: " & kind.ToString)
        End Sub
    End Class

    ''' <summary>Dates as the device shows and reads them: the current culture's short date.</summary>
    Public Class DateTime
        Public Shared Function Date2Str(ByVal d As Date) As String
            Return d.ToString("d", Globalization.CultureInfo.CurrentCulture)
        End Function

        Public Shared Function Str2Date(ByVal s As String) As Date
            Return Date.Parse(s, Globalization.CultureInfo.CurrentCulture)
        End Function
    End Class

    Public Class ParserControl
    End Class

    Namespace Controls
        Public Class TextBox
            Inherits System.Windows.Forms.TextBox
        End Class
    End Namespace

    Namespace Keyboard
        Public Class clsDeviceKeys
            Public DeviceKeyString As String = ""

            Public Sub New(ByVal keyString As String)
                DeviceKeyString = keyString
            End Sub
        End Class
    End Namespace
End Namespace
