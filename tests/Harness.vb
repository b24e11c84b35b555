' A registry of the tests' own, and a timer that answers the modal windows that a click opens.

Friend Module Harness
    Friend Const ServiceKey As String = "SOFTWARE\OLEforRetail\ServiceOPOS\MSR"
    Friend Const ControlKey As String = "CLSID\{CCB90122-B81E-11D2-AB74-0040054C3719}"

    ' Mono keeps the registry as folders under MONO_REGISTRY_PATH, read at its first use: the first
    ' reset points it at a new temporary folder, never at a user's registry. The Regsvr32 stand-in
    ' is built beside the tests, and PATH leads Shell to it.
    Friend RegistryPath As String

    ''' <summary>
    ''' Empties the registry, then makes the MSR service key with the given devices and
    ''' HARDWARE\DEVICEMAP\SERIALCOMM with the given ports.
    ''' </summary>
    Friend Sub ResetRegistry(ByVal devices As String(), ByVal ParamArray ports As String())
        If RegistryPath Is Nothing Then
            RegistryPath = IO.Path.Combine(IO.Path.GetTempPath(), "opos-msr-tests-" & Guid.NewGuid().ToString("N"))
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", RegistryPath)
            Environment.SetEnvironmentVariable("PATH", AppDomain.CurrentDomain.BaseDirectory & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE", False)
        Registry.LocalMachine.DeleteSubKeyTree("HARDWARE", False)
        Registry.ClassesRoot.DeleteSubKeyTree(ControlKey, False)
        For Each device As String In devices
            Registry.LocalMachine.CreateSubKey(ServiceKey & "\" & device).Close()
        Next
        Registry.LocalMachine.CreateSubKey(ServiceKey).Close()
        Using serialComm As RegistryKey = Registry.LocalMachine.CreateSubKey("HARDWARE\DEVICEMAP\SERIALCOMM")
            For i As Integer = 0 To ports.Length - 1
                serialComm.SetValue("\Device\Serial" & i, ports(i))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Runs act while a timer answers each modal window that it opens: a frmSetting gets the next of
    ''' answers (Cancel when none is left), a message box is closed. Returns the message boxes' texts.
    ''' </summary>
    Friend Function Answering(ByVal act As Action, ByVal ParamArray answers As Action(Of frmSetting)()) As List(Of String)
        Dim messages As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Dim nextAnswer As Integer = 0
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                        If Not f.Modal OrElse Not answered.Add(f) Then Continue For
                        Dim setting As frmSetting = TryCast(f, frmSetting)
                        If setting Is Nothing Then
                            ' Mono's message box keeps its text in this field.
                            messages.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                            f.Close()
                        Else
                            Dim answer As Action(Of frmSetting) = If(nextAnswer < answers.Length, answers(nextAnswer), Sub(s) s.btnCancel.PerformClick())
                            nextAnswer += 1
                            ' Run from the message loop, so that a message box it opens is answered too.
                            setting.BeginInvoke(New MethodInvoker(
                                Sub()
                                    Try
                                        answer(setting)
                                    Catch ex As Exception
                                        messages.Add(ex.ToString())
                                        setting.Close()
                                    End Try
                                End Sub))
                        End If
                    Next
                End Sub
            timer.Start()
            act()
        End Using
        Return messages
    End Function

    ''' <summary>
    ''' An answer to the setting dialog: the device name and the index in the port list, then OK.
    ''' </summary>
    Friend Function OkWith(ByVal deviceName As String, Optional ByVal portIndex As Integer = 0) As Action(Of frmSetting)
        Return Sub(setting)
                   setting.txtDeviceName.Text = deviceName
                   setting.cboPort.SelectedIndex = portIndex
                   setting.btnOK.PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' A frmMain, shown over the registry as it stands; its start shows no message.
    ''' </summary>
    Friend Function StartMain() As frmMain
        Dim main As New frmMain
        Assert.Empty(Answering(AddressOf main.Show))
        Return main
    End Function

    ''' <summary>
    ''' Raises a control's event the way a user's click does, through its protected On... method.
    ''' </summary>
    Friend Sub UserEvent(ByVal control As Control, ByVal onEvent As String)
        control.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
    End Sub
End Module
