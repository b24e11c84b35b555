' A settings dialog where the caller passes in a model name, device name, COM port and debug
' level, the user edits them, and the caller reads them back. ModelName must be set before the
' form loads, because Load uses mModelName and txtModelName to decide which ports to mark and
' which controls to enable. OK sets IsOK before closing, so the caller knows whether to read
' DeviceName, PortName and IsDebug. The health check opens mSP through OpenCOMM, probes the device
' and closes it again through CloseCOMM; these report their outcome through mPortOpen and
' mResultCode.
Imports Microsoft.Win32

Public Class frmSetting
    Private mModelName As String
    Private mDeviceName As String
    Private mPortName As String
    Private mIsOK As Boolean
    Private mSP As System.IO.Ports.SerialPort
    Private mPortOpen As Boolean
    Private mResultCode As Long
    Private mDebug As Integer

    Private Sub OpenCOMM()
        Dim oExcpt As Exception

        With mSP
            ' Combo index i maps to port "COM(i+1)", matching the 255 entries built in
            ' Initial_cboPort; for example, index 2 opens COM3.
            .PortName = "COM" & (cboPort.SelectedIndex + 1).ToString
            ' Model "MSR211" uses 9600 baud and every other model uses 19200, always with 8 data
            ' bits, no parity and one stop bit.
            If txtModelName.Text = "MSR211" Then
                .BaudRate = 9600
            Else
                .BaudRate = 19200
            End If
            .DataBits = 8
            .Parity = IO.Ports.Parity.None
            .StopBits = IO.Ports.StopBits.One
        End With

        ' Failure is signalled by mResultCode -1 rather than a thrown exception, so callers must
        ' test mResultCode before using the port.
        Try
            mSP.Open()
            mPortOpen = True
            mResultCode = 0
        Catch oExcpt
            mPortOpen = False
            mResultCode = -1
            MsgBox(oExcpt.Message)
        End Try
    End Sub

    Private Sub CloseCOMM()
        Try
            mSP.Close()
            mPortOpen = False
            mResultCode = 0
        Catch ex As Exception
            MsgBox(ex.ToString)
            mPortOpen = False
            mResultCode = -1
        End Try
    End Sub

    ''' <summary>
    ''' Collects the data values of the SERIALCOMM registry key into o_sPortName and their count
    ''' into o_iPortCount. If the key cannot be opened, both outputs are left as passed in. For
    ''' "MSR211" only value names containing "\MTHIDSR" at a position after 0 are kept; every entry
    ''' is kept for other models.
    ''' </summary>
    Public Sub GetPortName(ByRef o_sPortName() As String, ByRef o_iPortCount As Integer)
        Dim rk As Microsoft.Win32.RegistryKey
        Dim sValueNames() As String
        Dim i As Integer
        Dim bIfUsb As Boolean

        rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("HARDWARE\DEVICEMAP\SERIALCOMM", False)

        If rk Is Nothing Then
            Exit Sub
        End If

        sValueNames = rk.GetValueNames()
        i = 0
        For Each sValueName As String In sValueNames
            If txtModelName.Text = "MSR211" Then
                If sValueName.IndexOf("\MTHIDSR") > 0 Then
                    bIfUsb = True
                Else
                    bIfUsb = False
                End If
            Else
                bIfUsb = True
            End If
            If bIfUsb Then
                ' The array grows by one slot per kept entry, so its length stays equal to i + 1
                ' after the assignment.
                ReDim Preserve o_sPortName(i)

                o_sPortName(i) = CStr(rk.GetValue(sValueName))
                i += 1
            End If
        Next
        rk.Close()
        o_iPortCount = i
    End Sub

    Private Sub Initial_cboPort()
        ' The single empty element keeps the array valid even when GetPortName exits early and the
        ' count stays 0.
        Dim sPortName() As String = New String() {""}
        Dim iPortCount As Integer
        Dim iIndex As Integer
        Dim sPort As String
        Dim j As Integer
        Dim bUsePort, bShowHealth As Boolean

        GetPortName(sPortName, iPortCount)

        cboPort.Items.Clear()
        ' All of COM1 to COM255 are listed whether present or not, so list position always equals
        ' port number minus 1; registry ports get a marker, e.g. "COM3 (*)".
        For iIndex = 1 To 255
            sPort = "COM" & iIndex.ToString
            For j = 1 To iPortCount
                If sPortName(j - 1) = sPort Then
                    sPort &= " (*)"
                End If
            Next
            cboPort.Items.Add(sPort)
        Next
        If mPortName <> "" Then
            ' Substring(3) drops "COM" and Val reads the leading digits, so "COM12" selects index
            ' 11.
            cboPort.SelectedIndex = CInt(Val(mPortName.Substring(3)) - 1)
        Else
            cboPort.SelectedIndex = 0
        End If

        ' Any model not listed leaves both flags False, which disables port selection and the
        ' health check.
        Select Case mModelName
            Case "MJR243"
                bUsePort = True
                bShowHealth = True
            Case "MSR250-RS232"
                bUsePort = True
                bShowHealth = True
            Case "MSR250-HID"
                bUsePort = False
                bShowHealth = False
            Case "MSRHK"
                bUsePort = False
                bShowHealth = False
            Case "MSRHK-HID"
                bUsePort = False
                bShowHealth = False
        End Select
        Label3.Enabled = bUsePort
        cboPort.Enabled = bUsePort
        btnCheckHealth.Enabled = bShowHealth
    End Sub

    Private Sub frmSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mIsOK = False
        Initial_cboPort()
        ' The stored debug level is used as an index only when it is in range; otherwise the first
        ' item is selected.
        If cmbDebug.Items.Count > mDebug Then
            cmbDebug.SelectedIndex = mDebug
        ElseIf cmbDebug.Items.Count > 0 Then
            cmbDebug.SelectedIndex = 0
        End If
        ' mSP exists only after Load has run, and OpenCOMM depends on it.
        mSP = New System.IO.Ports.SerialPort()
    End Sub

    Public WriteOnly Property ModelName() As String
        Set(ByVal Value As String)
            mModelName = Value
            txtModelName.Text = mModelName
        End Set
    End Property

    Public Property DeviceName() As String
        Get
            ' Reading the text box means the getter returns the user's edits, not the value
            ' originally set.
            mDeviceName = txtDeviceName.Text
            Return mDeviceName
        End Get
        Set(ByVal Value As String)
            mDeviceName = Value
            txtDeviceName.Text = mDeviceName
        End Set
    End Property

    Public Property IsDebug() As Integer
        Get
            Return mDebug
        End Get
        Set(ByVal Value As Integer)
            mDebug = Value
        End Set
    End Property

    Public Property PortName() As String
        Get
            ' The getter is recomputed from the current selection and overwrites the stored value.
            mPortName = "COM" & (cboPort.SelectedIndex + 1).ToString
            Return mPortName
        End Get
        Set(ByVal Value As String)
            mPortName = Value
        End Set
    End Property

    Public ReadOnly Property IsOK() As Boolean
        Get
            Return mIsOK
        End Get
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        mModelName = txtModelName.Text
        ' IsOK becomes True only here; Cancel or closing the window leaves it False.
        mIsOK = True
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefault.Click
        txtDeviceName.Text = txtModelName.Text
        cboPort.SelectedIndex = 0
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Restores the device name and port from mDeviceName and mPortName, using the same index
        ' rule as Initial_cboPort.
        txtDeviceName.Text = mDeviceName
        If mPortName <> "" Then
            cboPort.SelectedIndex = CInt(Val(mPortName.Substring(3)) - 1)
        Else
            cboPort.SelectedIndex = 0
        End If
    End Sub

    Private Sub CheckHealth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheckHealth.Click
        Dim baBuff() As Byte = New Byte(255) {}
        Dim baCmd() As Byte = New Byte() {2, 68, 13}
        Dim iBytes As Integer

        Cursor = Cursors.WaitCursor

        OpenCOMM()
        If mResultCode = 0 Then
            ' Bytes already waiting are read first, so that only a reply to the command counts.
            iBytes = Math.Min(mSP.BytesToRead, baBuff.Length)
            mSP.Read(baBuff, 0, iBytes)
            ' "MSR211" is probed by toggling RTS with 50 ms pauses; other models are sent baCmd
            ' and given 200 ms to answer.
            If txtModelName.Text = "MSR211" Then
                mSP.RtsEnable = True
                System.Threading.Thread.Sleep(50)
                mSP.RtsEnable = False
                System.Threading.Thread.Sleep(50)
                mSP.RtsEnable = True
            Else
                mSP.Write(baCmd, 0, baCmd.Length)
                System.Threading.Thread.Sleep(200)
            End If
            ' Success means only that at least one byte arrived; the content is not checked.
            If mSP.BytesToRead > 0 Then
                MsgBox("Test connection OK.", MsgBoxStyle.Information)
            Else
                MsgBox("Test connection failed.", MsgBoxStyle.Exclamation)
            End If
            CloseCOMM()
        End If

        Cursor = Cursors.Default
    End Sub

    Private Sub cmbDebug_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDebug.SelectedIndexChanged
        ' Keeps mDebug in step with the selection, so IsDebug returns the current choice.
        mDebug = cmbDebug.SelectedIndex
    End Sub
End Class
