' Stand-in helper shared by both hosts (Pronto framework and the device's contact store): the data
' folder that the device keeps its settings and contacts in. The environment variable
' DALVEREN_DATA points at it; without it, a folder "data" beside the program is used.
Friend Module HostData
    Public Function DataFile(ByVal fileName As String) As String
        Dim folder As String = Environment.GetEnvironmentVariable("DALVEREN_DATA")
        If String.IsNullOrEmpty(folder) Then folder = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")
        IO.Directory.CreateDirectory(folder)
        Return IO.Path.Combine(folder, fileName)
    End Function

    ''' <summary>What the device would speak, show in braille, beep or dial goes to standard output.</summary>
    Public Sub Report(ByVal line As String)
        Console.WriteLine(line)
        Console.Out.Flush()
    End Sub
End Module
