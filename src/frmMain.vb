' Keeps magnetic stripe reader device entries under the MSR service key in HKLM, and registers or
' unregisters the control's .ocx, all from one form. On load the form fills a fixed model list,
' lists each existing device subkey, and ticks the checkbox when the control's CLSID
' InprocServer32 key exists. Register, double-click edit and Unregister each change the subkey
' named after the device and then update the device list so it stays in step with the registry. An
' edit deletes the old subkey and then writes a new one under the name returned by the settings
' dialog.
Imports Microsoft.Win32

Public Class frmMain

    ''' <summary>
    ''' End stops the process at once, so form closing events are not raised; every registry key
    ''' here is already closed in the method that opened it.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        End
    End Sub

    Private Sub Initial_lstDeviceName()
        ' Each subkey name under this key is one configured device, and the device list shows them
        ' in the order GetSubKeyNames returns.
        Dim oRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\OLEforRetail\ServiceOPOS\MSR", True)

        ' Without the service key there is nothing to unregister, so the button is disabled;
        ' AddDeviceIntoReg later creates the whole path through CreateSubKey.
        If oRegKey Is Nothing Then
            MessageBox.Show("register key is null", "OPOS POSMSR Register", MessageBoxButtons.OK)
            btnUnreg.Enabled = False
        Else
            Dim saDeviceName As String()
            Dim sDeviceName As String
            Try
                saDeviceName = oRegKey.GetSubKeyNames()

                With lstDeviceName
                    .Items.Clear()
                    For Each sDeviceName In saDeviceName
                        .Items.Add(sDeviceName)
                    Next
                    ' Selecting the first entry keeps lstDeviceName.Text non-empty for btnUnreg
                    ' and the double-click editor; an empty list disables Unregister instead.
                    If .Items.Count > 0 Then
                        .SelectedIndex = 0
                    Else
                        btnUnreg.Enabled = False
                    End If
                End With
            Catch ex As Exception

            End Try
            ' Any failure while listing is swallowed, leaving the list cleared or partly filled;
            ' the key is still closed here because this line is outside the Try.
            oRegKey.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reports the control as registered when its InprocServer32 key exists; the value inside the
    ''' key is not read.
    ''' </summary>
    Private Function CCOisRegistered() As Boolean
        Dim oRegKey As RegistryKey = Registry.ClassesRoot.OpenSubKey("CLSID\{CCB90122-B81E-11D2-AB74-0040054C3719}\InprocServer32", True)

        If oRegKey Is Nothing Then
            Return False
        Else
            oRegKey.Close()
            Return True
        End If
    End Function

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim filever As System.Reflection.Assembly
        filever = System.Reflection.Assembly.GetExecutingAssembly()
        Dim objVer As FileVersionInfo = FileVersionInfo.GetVersionInfo(filever.Location)

        Me.Text = "OPOS POSMSR Register-Qu V" & objVer.ProductMajorPart & "." & objVer.ProductMinorPart & "R" & objVer.ProductPrivatePart

        'initial lstModelName
        With Me.lstModelName
            ' These names must match the Select Case labels in AddDeviceIntoReg exactly, because
            ' the chosen text is passed on as the model.
            .Items.Clear()
            .Items.Add("MJR243")
            .Items.Add("MSR250-RS232")
            .Items.Add("MSR250-HID")
            .Items.Add("MSRHK")
            .Items.Add("MSRHK-HID")
            .SelectedIndex = 0
        End With

        Initial_lstDeviceName()
        ' Setting Checked here raises CheckedChanged but not Click, so loading the form never runs
        ' regsvr32.
        If CCOisRegistered() = True Then
            Me.chkRegControlObject.Checked = True
        Else
            Me.chkRegControlObject.Checked = False
        End If
    End Sub

    Private Function DeviceNotDuplicated(ByVal i_sDeviceName As String) As Boolean
        Dim index As Integer

        With Me.lstDeviceName
            ' FindStringExact ignores case, so 'msr1' counts as a duplicate of 'MSR1', which
            ' agrees with registry key names, since they also ignore case.
            index = .FindStringExact(i_sDeviceName, 0)
            If index >= 0 Then
                Return False
            Else
                Return True
            End If
        End With
    End Function

    Private Function AddDeviceIntoReg(ByVal i_sDeviceName As String, ByVal i_sPortName As String, ByVal i_sModelName As String, ByVal i_Debug As Integer) As Boolean
        Dim rk As RegistryKey
        ' CreateSubKey opens the key if it already exists, so calling this with an existing name
        ' overwrites its values instead of failing.
        rk = Registry.LocalMachine.CreateSubKey("SOFTWARE\OLEforRetail\ServiceOPOS\MSR\" & i_sDeviceName, RegistryKeyPermissionCheck.ReadWriteSubTree)
        If rk Is Nothing Then
            Return False
        Else
            With rk
                ' Only the two serial models use i_sPortName and write a Baudrate, while the HID
                ' and MSRHK models get fixed Port strings. A model that matches no case, such as
                ' the 'MSR250' fallback in the double-click handler, gets only the common values
                ' below.
                Select Case i_sModelName
                    Case "MSR250-RS232"
                        .SetValue("Port", i_sPortName)
                        .SetValue("Baudrate", "9600")
                        .SetValue("Description", "CYTEREN MSR250 POS MSR")
                        .SetValue("HardwareProvider", "1")
                        .SetValue("CapISO", "1")
                        .SetValue("CapJISOne", "0")
                        .SetValue("CapJISTwo", "0")
                    Case "MSR250-HID"
                        .SetValue("Port", "HID;VID=2049;PID=2")
                        .SetValue("Description", "CYTEREN MSR250 POS MSR")
                        .SetValue("HardwareProvider", "1")
                        .SetValue("CapISO", "1")
                        .SetValue("CapJISOne", "0")
                        .SetValue("CapJISTwo", "0")
                    Case "MJR243"
                        .SetValue("Port", i_sPortName)
                        .SetValue("Baudrate", "19200")
                        .SetValue("Description", "CYTEREN MJR243 POS MSR")
                        .SetValue("HardwareProvider", "0")
                        .SetValue("CapISO", "1")
                        .SetValue("CapJISOne", "1")
                        .SetValue("CapJISTwo", "1")
                    Case "MSRHK"
                        .SetValue("Port", "HOK")
                        .SetValue("Description", "CYTEREN MSRHK POS MSR")
                        .SetValue("HardwareProvider", "0")
                        .SetValue("CapISO", "1")
                        .SetValue("CapJISOne", "1")
                        .SetValue("CapJISTwo", "1")
                    Case "MSRHK-HID"
                        .SetValue("Port", "MSRHK-HID;VID=5735;PID=26")
                        .SetValue("Description", "CYTEREN MSRHK POS MSR")
                        .SetValue("HardwareProvider", "0")
                        .SetValue("CapISO", "1")
                        .SetValue("CapJISOne", "1")
                        .SetValue("CapJISTwo", "1")
                End Select
                ' Every value is written as a string, numeric ones included; GetDeviceInfo
                ' converts Debug back with Convert.ToInt32.
                .SetValue("CapTransmitSentinels", "1")
                .SetValue("Debug", i_Debug.ToString)
                .SetValue("FileName", "")
                'The parity for RS-232 serial port, legal values are 'ODD', 'EVEN', 'NONE'.
                .SetValue("Parity", "NONE")
                'Supports for VCOM port, legal values are 'Hardware' and 'Software', default by 'Hardware'.
                .SetValue("Protocol", "Hardware")

                .SetValue("Model", i_sModelName)
                .SetValue("DeviceName", i_sDeviceName)

                ' An empty name sets the key's unnamed default value, which here holds the service
                ' identifier string.
                .SetValue("", "CYTEREN.OPOSMSR.Service")
                .Close()
                rk = Nothing
                Return True
            End With
        End If
    End Function

    Private Function DeleteDeviceFromReg(ByVal i_sDeviceName As String) As Boolean
        Dim rk As RegistryKey
        ' If the service key is missing, rk is Nothing and DeleteSubKey throws, and the Catch
        ' shows the error and returns False; DeleteSubKey also throws when the device key is
        ' absent or has subkeys of its own.
        rk = Registry.LocalMachine.OpenSubKey("SOFTWARE\OLEforRetail\ServiceOPOS\MSR", True)

        Try
            rk.DeleteSubKey(i_sDeviceName)
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        Finally
            If rk IsNot Nothing Then
                rk.Close()
            End If
        End Try
    End Function

    Private Sub btnReg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReg.Click
        ' The dialog is seeded with the selected model, and the model name doubles as the
        ' suggested device name, so choosing 'MSRHK' proposes a device named 'MSRHK'.
        Dim o As New frmSetting
        Dim RetDebug As Integer
        Dim RetDeviceName As String
        Dim RetPort As String
        Dim bIsAdded As Boolean

        With o
            .ModelName = lstModelName.Text
            .DeviceName = lstModelName.Text

            .ShowDialog()

            If .IsOK = True Then
                If DeviceNotDuplicated(.DeviceName) = True Then
                    RetDeviceName = .DeviceName
                    RetPort = .PortName
                    RetDebug = .IsDebug

                    ' The model written here is read from lstModelName again, not from the dialog.
                    bIsAdded = AddDeviceIntoReg(RetDeviceName, RetPort, lstModelName.Text, RetDebug)
                    If bIsAdded Then
                        ' The list is updated only after the registry write succeeds; the new
                        ' entry is selected, and Unregister is re-enabled in case the list was
                        ' empty.
                        Me.lstDeviceName.Items.Add(RetDeviceName)
                        lstDeviceName.SelectedIndex = lstDeviceName.Items.Count - 1
                        Me.btnUnreg.Enabled = True
                    Else
                        MsgBox("Can create specified device name.", vbOKOnly + vbExclamation)
                    End If
                Else
                    MsgBox("[" & .DeviceName & "] is already used.", vbOKOnly + vbExclamation)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Fills the ByRef outputs from the device key. If the key is missing, rk is Nothing and the
    ''' first GetValue throws, so the outputs keep the caller's values. A missing Port value yields
    ''' Nothing, Model falls back to the value passed in, and a missing Debug converts to 0.
    ''' </summary>
    Private Sub GetDeviceInfo(ByVal i_sOldDeviceName As String, ByRef o_sPortName As String, ByRef o_sModel As String, ByRef o_Debug As Integer)

        Dim rk As RegistryKey
        rk = Registry.LocalMachine.OpenSubKey("SOFTWARE\OLEforRetail\ServiceOPOS\MSR\" & i_sOldDeviceName, True)

        Try
            o_sPortName = CType(rk.GetValue("Port"), String)
            o_sModel = CType(rk.GetValue("Model", o_sModel), String)
            o_Debug = System.Convert.ToInt32(rk.GetValue("Debug"))
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            If rk IsNot Nothing Then
                rk.Close()
            End If
        End Try

    End Sub

    Private Sub lstDeviceName_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDeviceName.DoubleClick
        Dim RetDebug As Integer
        Dim RetPort As String
        Dim RetModelName As String

        Dim OldDeviceName As String
        Dim NewDeviceName As String

        ' These defaults last only when GetDeviceInfo cannot read the key; 'MSR250' matches no
        ' model case in AddDeviceIntoReg.
        RetPort = "COM1"
        RetModelName = "MSR250"
        If Me.lstDeviceName.Items.Count > 0 Then
            'GET selectItem information
            OldDeviceName = Me.lstDeviceName.Text
            Dim o As New frmSetting
            ' Port and debug are edited in the dialog, but the model is kept as read from the
            ' registry, since the dialog's ModelName is not read back below.
            GetDeviceInfo(OldDeviceName, RetPort, RetModelName, RetDebug)
            With o
                .DeviceName = OldDeviceName
                .ModelName = RetModelName
                .PortName = RetPort
                .IsDebug = RetDebug

                .ShowDialog()

                If .IsOK = True Then
                    NewDeviceName = .DeviceName
                    ' The duplicate check runs only when the name changes other than in case,
                    ' because such a name would always match its own list entry.
                    If String.Compare(NewDeviceName, OldDeviceName, True) <> 0 Then
                        If DeviceNotDuplicated(.DeviceName) = False Then
                            MsgBox("[" & NewDeviceName & "] is already used.", vbOKOnly + vbExclamation)
                            Return
                        Else
                            ' The old key is removed before the new one is written; if removal
                            ' fails the edit stops and the list is left as it was.
                            If DeleteDeviceFromReg(OldDeviceName) = False Then
                                Return
                            End If
                        End If
                    Else
                        ' Registry names ignore case, so CreateSubKey would reopen the old key and
                        ' keep its old spelling; deleting first lets the new spelling be stored.
                        DeleteDeviceFromReg(OldDeviceName)
                    End If
                    RetPort = .PortName
                    RetDebug = .IsDebug

                    AddDeviceIntoReg(NewDeviceName, RetPort, RetModelName, RetDebug)

                    ' Replacing the item in place keeps its position and the current selection.
                    Me.lstDeviceName.Items(Me.lstDeviceName.SelectedIndex) = NewDeviceName
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' CheckBox toggles Checked before raising Click, so Checked holds the newly requested state.
    ''' Shell starts regsvr32 without waiting; /s suppresses its dialogs and /u unregisters, and the
    ''' .ocx path is quoted in case the folder contains spaces.
    ''' </summary>
    Private Sub chkRegControlObject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRegControlObject.Click
        Try
            If chkRegControlObject.Checked Then
                Shell("Regsvr32.exe  """ & My.Application.Info.DirectoryPath & "\OPOSMSR.ocx"" /s", AppWinStyle.NormalNoFocus)
            Else
                Shell("Regsvr32.exe  """ & My.Application.Info.DirectoryPath & "\OPOSMSR.ocx"" /u /s", AppWinStyle.NormalNoFocus)
            End If
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.ToString)
        End Try
    End Sub

    Private Sub btnUnreg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnreg.Click
        Dim index As Integer
        With Me.lstDeviceName
            ' The selected text names the key to delete; on failure the entry stays in the list,
            ' so the list still matches the registry.
            If DeleteDeviceFromReg(.Text) = False Then
                Return
            End If
            ' The same index is reselected so the next item moves up into it. Removing the last of
            ' three items (index 2) leaves two, and since 2 is not below 2, index 1 is selected.
            index = .SelectedIndex
            .Items.RemoveAt(index)
            If .Items.Count > 0 Then
                If index < .Items.Count Then
                    .SelectedIndex = index
                Else
                    .SelectedIndex = .Items.Count - 1
                End If
            Else
                Me.btnUnreg.Enabled = False
            End If
        End With
    End Sub

    ''' <summary>
    ''' Left empty because CheckedChanged also fires when Load sets Checked; registration runs from
    ''' the Click handler instead.
    ''' </summary>
    Private Sub chkRegControlObject_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkRegControlObject.CheckedChanged

    End Sub

    ''' <summary>
    ''' Selection changes need no handling, since the other handlers read lstDeviceName.Text and
    ''' SelectedIndex when they run.
    ''' </summary>
    Private Sub lstDeviceName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstDeviceName.SelectedIndexChanged

    End Sub
End Class
