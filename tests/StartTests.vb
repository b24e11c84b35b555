''' <summary>
''' Checks frmMain at start: its title, model list, device list, and the control-object box, which
''' follows the InprocServer32 key under ControlKey. Also checks a start without the service key,
''' and a real run of the built program under mono, ended by clicking Exit through xdotool.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartListsModelsDevicesAndTheControlObjectState()
        ResetRegistry({"POS1", "POS2"})
        Using main As frmMain = StartMain()
            Assert.Matches("^OPOS POSMSR Register-Qu V\d+\.\d+R\d+$", main.Text)
            Assert.Equal({"MJR243", "MSR250-RS232", "MSR250-HID", "MSRHK", "MSRHK-HID"}, main.lstModelName.Items.Cast(Of String)())
            Assert.Equal(0, main.lstModelName.SelectedIndex)
            ' Names are lowercased and sorted, so neither case nor listing order is asserted.
            Assert.Equal({"pos1", "pos2"}, main.lstDeviceName.Items.Cast(Of String)().Select(Function(n) n.ToLower()).OrderBy(Function(n) n))
            Assert.Equal(0, main.lstDeviceName.SelectedIndex)
            Assert.False(main.chkRegControlObject.Checked)
        End Using

        Registry.ClassesRoot.CreateSubKey(ControlKey & "\InprocServer32").Close()
        Using main As frmMain = StartMain()
            Assert.True(main.chkRegControlObject.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub StartWithoutTheServiceKeySaysSoAndOffersNothingToUnregister()
        ResetRegistry({})
        ' With no devices, the service key is empty and can be deleted, which leads to the message
        ' below.
        Registry.LocalMachine.DeleteSubKey(ServiceKey)
        Using main As New frmMain
            Assert.Equal({"register key is null"}, Answering(AddressOf main.Show))
            Assert.False(main.btnUnreg.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheBuiltProgramStartsAndExitEndsIt()
        ResetRegistry({})
        ' The child process inherits MONO_REGISTRY_PATH as set by ResetRegistry, so it reads the
        ' test registry.
        Using program As Process = Process.Start(New ProcessStartInfo("mono", GetType(frmMain).Assembly.Location) With {.UseShellExecute = False})
            Dim window As String = XDoTool("search --sync --name ""^OPOS POSMSR Register-Qu V""")
            ' Click the middle of Exit, where the designer puts it, scaled to the window's size.
            Dim geometry As String() = XDoTool("getwindowgeometry --shell " & window).Split(ChrW(10))
            ' Substring(6) and Substring(7) skip "WIDTH=" and "HEIGHT=".
            Dim width As Integer = CInt(geometry.First(Function(l) l.StartsWith("WIDTH=")).Substring(6))
            Dim height As Integer = CInt(geometry.First(Function(l) l.StartsWith("HEIGHT=")).Substring(7))
            ' The window may show before it takes clicks: click again until the program ends.
            For attempt As Integer = 1 To 10
                ' Clicks at fractions 192/372 and 191/214 of the window size. For example, a 372
                ' by 214 window is clicked at 192, 191.
                XDoTool("mousemove --window " & window & " " & (width * 192 \ 372) & " " & (height * 191 \ 214) & " click 1")
                If program.WaitForExit(1000) Then Exit For
            Next
            ' The state is read before Kill, so a program that never ends fails the test.
            Dim ended As Boolean = program.HasExited
            If Not ended Then program.Kill()
            Assert.True(ended)
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    Private Function XDoTool(ByVal arguments As String) As String
        ' Returns xdotool's trimmed standard output, failing if the tool runs longer than 30
        ' seconds.
        Using tool As Process = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output As String = tool.StandardOutput.ReadToEnd()
            Assert.True(tool.WaitForExit(30000))
            Return output.Trim()
        End Using
    End Function
End Class
