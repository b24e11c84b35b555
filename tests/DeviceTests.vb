''' <summary>
''' Tests of registering, editing and unregistering devices through frmMain, each starting from a
''' registry emptied by ResetRegistry and a window shown by StartMain. Every click runs inside
''' Answering, whose timer answers the setting dialog with the given actions and closes message
''' boxes. An empty result therefore means no message appeared, and a one-item result holds the
''' single message's text. Outcomes are then read back from the keys under ServiceKey through Value,
''' and from the device list through Devices.
''' </summary>
Public Class DeviceTests

    ''' <summary>
    ''' Passing "" as name reads the key's default value. A missing value gives Nothing, but a
    ''' missing device key leaves key as Nothing and the GetValue call fails, so absence of a key is
    ''' checked with OpenSubKey instead.
    ''' </summary>
    Private Shared Function Value(ByVal device As String, ByVal name As String) As String
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(ServiceKey & "\" & device)
            Return CStr(key.GetValue(name))
        End Using
    End Function

    Private Shared Function Devices(ByVal main As frmMain) As String()
        ' Copies the items in display order, so assertions compare both content and order.
        Return main.lstDeviceName.Items.Cast(Of String)().ToArray()
    End Function

    <Fact>
    Public Sub RegisterWritesTheDeviceOfTheSelectedModelAndListsIt()
        ResetRegistry({})
        Using main As frmMain = StartMain()
            ' No device is listed yet, so there is nothing to unregister.
            Assert.False(main.btnUnreg.Enabled)
            Dim offered As String = Nothing
            Assert.Empty(Answering(AddressOf main.btnReg.PerformClick,
                                   Sub(setting)
                                       ' Captured before OK: the dialog offers the selected
                                       ' model's name (index 0, MJR243) as the device name.
                                       offered = setting.txtDeviceName.Text
                                       setting.btnOK.PerformClick()
                                   End Sub))
            Assert.Equal("MJR243", offered)
            Assert.Equal({"MJR243"}, Devices(main))
            Assert.Equal(0, main.lstDeviceName.SelectedIndex)
            Assert.True(main.btnUnreg.Enabled)
            Assert.Equal("MJR243", Value("MJR243", "Model"))
            Assert.Equal("CYTEREN.OPOSMSR.Service", Value("MJR243", ""))
        End Using
    End Sub

    <Fact>
    Public Sub EachModelWritesItsOwnValuesAndTheCommonOnes()
        ' Each row of expected follows names, one row per model index. Port index 4 is COM5
        ' because the port list starts at COM1. The non-serial rows expect Nothing for Baudrate,
        ' meaning no such value is written.
        Dim names As String() = {"Port", "Baudrate", "Description", "HardwareProvider", "CapISO", "CapJISOne", "CapJISTwo"}
        ' In the order of the model list; the serial models take the port chosen (COM5).
        Dim expected As String()() = {
            New String() {"COM5", "19200", "CYTEREN MJR243 POS MSR", "0", "1", "1", "1"},
            New String() {"COM5", "9600", "CYTEREN MSR250 POS MSR", "1", "1", "0", "0"},
            New String() {"HID;VID=2049;PID=2", Nothing, "CYTEREN MSR250 POS MSR", "1", "1", "0", "0"},
            New String() {"HOK", Nothing, "CYTEREN MSRHK POS MSR", "0", "1", "1", "1"},
            New String() {"MSRHK-HID;VID=5735;PID=26", Nothing, "CYTEREN MSRHK POS MSR", "0", "1", "1", "1"}}
        ' Values that are the same for every model, except Model and DeviceName, which follow the
        ' selection and the entered name. The empty name is the key's default value.
        Dim common As String() = {"CapTransmitSentinels", "Debug", "FileName", "Parity", "Protocol", "Model", "DeviceName", ""}
        ResetRegistry({})
        Using main As frmMain = StartMain()
            For model As Integer = 0 To 4
                main.lstModelName.SelectedIndex = model
                ' A distinct name per model (Device0 to Device4) keeps each registration in its
                ' own key.
                Dim device As String = "Device" & model
                Assert.Empty(Answering(AddressOf main.btnReg.PerformClick, OkWith(device, 4)))
                Assert.Equal(expected(model), names.Select(Function(name) Value(device, name)))
                Assert.Equal({"1", "0", "", "NONE", "Hardware", main.lstModelName.Text, device, "CYTEREN.OPOSMSR.Service"},
                             common.Select(Function(name) Value(device, name)))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RegisterRefusesAListedNameInOtherCaseAndCancelWritesNothing()
        ResetRegistry({"POS1"})
        Using main As frmMain = StartMain()
            main.lstModelName.SelectedIndex = 3
            ' POS1 already exists and "Pos1" is refused, so names are compared without regard to
            ' case. The message repeats the text as entered.
            Assert.Equal({"[Pos1] is already used."}, Answering(AddressOf main.btnReg.PerformClick, OkWith("Pos1")))
            Assert.Null(Value("POS1", "Model"))
            ' With no answer given, Answering's timer presses Cancel. The service key must still
            ' hold only POS1.
            Assert.Empty(Answering(AddressOf main.btnReg.PerformClick))
            Assert.Equal(1, Devices(main).Length)
            Using service As RegistryKey = Registry.LocalMachine.OpenSubKey(ServiceKey)
                Assert.Equal(1, service.SubKeyCount)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub EditRenamesTheDeviceInPlaceKeepingItsModelAndRefusesAnotherDevicesName()
        ResetRegistry({})
        Using main As frmMain = StartMain()
            main.lstModelName.SelectedIndex = 1
            ' First is registered at port index 2 (COM3) as MSR250-RS232, and Second at the
            ' default port index.
            Assert.Empty(Answering(AddressOf main.btnReg.PerformClick, OkWith("First", 2)))
            Assert.Empty(Answering(AddressOf main.btnReg.PerformClick, OkWith("Second")))
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(ServiceKey & "\First", True)
                key.SetValue("Debug", "1")
            End Using
            ' Selecting another model before editing shows that the edit keeps the stored model
            ' rather than the selected one.
            main.lstModelName.SelectedIndex = 0
            main.lstDeviceName.SelectedIndex = 0

            Dim opened As String() = Nothing
            Assert.Empty(Answering(Sub() UserEvent(main.lstDeviceName, "OnDoubleClick"),
                                   Sub(setting)
                                       opened = {setting.txtDeviceName.Text, setting.cboPort.Text, setting.txtModelName.Text}
                                       OkWith("Renamed", 2)(setting)
                                   End Sub))
            ' The dialog opens filled from First's stored values.
            Assert.Equal({"First", "COM3", "MSR250-RS232"}, opened)
            Assert.Equal({"Renamed", "Second"}, Devices(main))
            Assert.Null(Registry.LocalMachine.OpenSubKey(ServiceKey & "\First"))
            ' After the rename, Renamed holds First's values, including Debug, which was written
            ' outside the dialog. Renamed also stays at First's place in the list.
            Assert.Equal({"MSR250-RS232", "COM3", "9600", "1"}, {"Model", "Port", "Baudrate", "Debug"}.Select(Function(name) Value("Renamed", name)))

            ' "second" clashes with Second regardless of case. The list and Renamed's values stay
            ' unchanged.
            Assert.Equal({"[second] is already used."}, Answering(Sub() UserEvent(main.lstDeviceName, "OnDoubleClick"), OkWith("second", 2)))
            Assert.Equal({"Renamed", "Second"}, Devices(main))
            Assert.Equal("MSR250-RS232", Value("Renamed", "Model"))
        End Using
    End Sub

    <Fact>
    Public Sub EditOfADeviceWithoutAModelValueKeepsTheDefaultModel()
        ResetRegistry({"Old"})
        Using main As frmMain = StartMain()
            ' Old has no values at all. After the edit, Model is MSR250, not the selected MJR243.
            Assert.Empty(Answering(Sub() UserEvent(main.lstDeviceName, "OnDoubleClick"), OkWith("New")))
            Assert.Equal({"New"}, Devices(main))
            Assert.Equal({"MSR250", "New"}, {"Model", "DeviceName"}.Select(Function(name) Value("New", name)))
        End Using
    End Sub

    <Fact>
    Public Sub UnregisterDeletesTheKeyAndKeepsTheSelectionInTheList()
        ResetRegistry({"A", "B", "C"})
        Using main As frmMain = StartMain()
            ' The listing order is taken from the list itself, since the test does not assert it.
            Dim listed As String() = Devices(main)
            main.lstDeviceName.SelectedIndex = 1
            Assert.Empty(Answering(AddressOf main.btnUnreg.PerformClick))
            Assert.Equal({listed(0), listed(2)}, Devices(main))
            ' After removing the middle item, the index stays at 1, which now points at the next
            ' device.
            Assert.Equal(1, main.lstDeviceName.SelectedIndex)

            Assert.Empty(Answering(AddressOf main.btnUnreg.PerformClick))
            Assert.Equal({listed(0)}, Devices(main))
            ' Removing the last item moves the selection back to index 0.
            Assert.Equal(0, main.lstDeviceName.SelectedIndex)

            Assert.Empty(Answering(AddressOf main.btnUnreg.PerformClick))
            Assert.Empty(Devices(main))
            Assert.False(main.btnUnreg.Enabled)
            Using service As RegistryKey = Registry.LocalMachine.OpenSubKey(ServiceKey)
                Assert.Equal(0, service.SubKeyCount)
            End Using
        End Using
    End Sub
End Class
