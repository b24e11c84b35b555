' Stand-in for Windows' regsvr32.exe, which registers a COM control. There is no COM here, so this
' does only the registry work of registering the control that the named file holds: the file is the
' OPOSMSR.ocx stand-in, whose line starting with "{" is the control's CLSID.
'   Regsvr32.exe "<folder>\OPOSMSR.ocx" /s      writes HKCR\CLSID\{clsid}\InprocServer32 = full path
'   Regsvr32.exe "<folder>\OPOSMSR.ocx" /u /s   removes HKCR\CLSID\{clsid}
' A file that does not exist registers nothing and ends with exit code 3, as regsvr32 does when it
' cannot load the file.

Module Regsvr32

    Function Main(ByVal args As String()) As Integer
        Dim unregister As Boolean = False
        Dim fileName As String = Nothing

        For Each arg As String In args
            Select Case arg.ToLowerInvariant()
                Case "/u"
                    unregister = True
                Case "/s"
                Case Else
                    fileName = arg.Replace("\"c, IO.Path.DirectorySeparatorChar)
            End Select
        Next
        If fileName Is Nothing OrElse Not IO.File.Exists(fileName) Then
            Return 3
        End If

        Dim clsid As String = IO.File.ReadAllLines(fileName).First(Function(line) line.StartsWith("{"))
        If unregister Then
            Registry.ClassesRoot.DeleteSubKeyTree("CLSID\" & clsid, False)
        Else
            Using key As RegistryKey = Registry.ClassesRoot.CreateSubKey("CLSID\" & clsid & "\InprocServer32")
                key.SetValue("", IO.Path.GetFullPath(fileName))
            End Using
        End If
        Return 0
    End Function
End Module
