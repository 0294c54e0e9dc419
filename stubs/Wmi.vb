' Stand-in for WMI (winmgmts), which Mono lacks: GetObject("winmgmts:...").ExecQuery(...) lists
' the serial ports of this machine, found as the entries named COM<number> in the current
' directory (links to serial devices or pseudo-terminals), each named "Serial Port(COMn)": with no
' space before "(COM", the port list's item ends in no space either, which Mono's settings
' would trim from the saved port. On Windows it hands on to VB's own GetObject.
Public Module Wmi
    Public Function GetObject(ByVal PathName As String) As Object
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Return Interaction.GetObject(PathName)
        End If
        Return New WmiService()
    End Function

    Public Class WmiService
        ''' <summary>
        ''' Answers every query with the serial ports, each named as Windows names them, less a space.
        ''' </summary>
        Public Function ExecQuery(ByVal Query As String) As List(Of WmiPort)
            Dim ports As New List(Of WmiPort)

            For Each path In System.IO.Directory.GetFileSystemEntries(".", "COM*")
                Dim name As String = System.IO.Path.GetFileName(path)
                If System.Text.RegularExpressions.Regex.IsMatch(name, "^COM[0-9]+$") Then
                    ports.Add(New WmiPort With {.Name = "Serial Port(" & name & ")"})
                End If
            Next
            ports.Sort(Function(a, b) Val(Mid(a.Name, 16)).CompareTo(Val(Mid(b.Name, 16))))
            Return ports
        End Function
    End Class

    Public Class WmiPort
        Public Property Name As String
    End Class
End Module
