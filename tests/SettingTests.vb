''' <summary>
''' Tests of the frmSetting dialog opened by frmMain's register button or by double-clicking a
''' device. Each answer action reads the dialog's controls and then presses Cancel or OK. Closing
''' the dialog this way lets Answering return and the test assert on what was captured.
''' </summary>
Public Class SettingTests

    <Fact>
    Public Sub PortsInTheSerialCommKeyAreMarkedAtTheirOwnNumber()
        ' Two ports are entered in SERIALCOMM, leaving the others unlisted there.
        ResetRegistry({}, "COM3", "COM12")
        Using main As frmMain = StartMain()
            Dim ports As String() = Nothing
            Assert.Empty(Answering(AddressOf main.btnReg.PerformClick,
                                   Sub(setting)
                                       ports = setting.cboPort.Items.Cast(Of String)().ToArray()
                                       setting.btnCancel.PerformClick()
                                   End Sub))
            ' The list always runs from COM1 to COM255, with item i being COM(i+1). Ports found in
            ' SERIALCOMM get " (*)": COM3 at index 2 and COM12 at index 11.
            Assert.Equal(255, ports.Length)
            Assert.Equal({"COM1", "COM3 (*)", "COM4", "COM12 (*)", "COM255"}, {ports(0), ports(2), ports(3), ports(11), ports(254)})
        End Using
    End Sub

    <Fact>
    Public Sub PortAndTestConnectionAreEnabledOnlyForTheSerialModels()
        ResetRegistry({})
        Using main As frmMain = StartMain()
            Dim enabled As New List(Of Boolean)
            For model As Integer = 0 To 4
                main.lstModelName.SelectedIndex = model
                Assert.Empty(Answering(AddressOf main.btnReg.PerformClick,
                                       Sub(setting)
                                           ' The AND and the OR of the two states are recorded per
                                           ' model. A (True, True) pair means both controls are
                                           ' enabled, and (False, False) means neither is. The
                                           ' result is both enabled for MJR243 and MSR250-RS232,
                                           ' and neither for the three others.
                                           enabled.Add(setting.cboPort.Enabled AndAlso setting.btnCheckHealth.Enabled)
                                           enabled.Add(setting.cboPort.Enabled OrElse setting.btnCheckHealth.Enabled)
                                           setting.btnCancel.PerformClick()
                                       End Sub))
            Next
            Assert.Equal({True, True, True, True, False, False, False, False, False, False}, enabled)
        End Using
    End Sub

    <Fact>
    Public Sub DefaultTakesTheModelNameAndCOM1AndResetWhatTheDialogOpenedWith()
        ResetRegistry({})
        Using main As frmMain = StartMain()
            ' Registers Dev at index 4 (COM5) under the default model MJR243.
            Assert.Empty(Answering(AddressOf main.btnReg.PerformClick, OkWith("Dev", 4)))
            Dim seen As New List(Of String)
            Assert.Empty(Answering(Sub() UserEvent(main.lstDeviceName, "OnDoubleClick"),
                                   Sub(setting)
                                       setting.txtDeviceName.Text = "Other"
                                       setting.cboPort.SelectedIndex = 7
                                       setting.btnDefault.PerformClick()
                                       seen.Add(setting.txtDeviceName.Text & " " & setting.cboPort.Text)
                                       setting.btnReset.PerformClick()
                                       seen.Add(setting.txtDeviceName.Text & " " & setting.cboPort.Text)
                                       setting.btnCancel.PerformClick()
                                   End Sub))
            ' Default sets the model name and COM1. Reset restores what the dialog opened with,
            ' not the edits made before it.
            Assert.Equal({"MJR243 COM1", "Dev COM5"}, seen)
            Assert.Equal({"Dev"}, main.lstDeviceName.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub TestConnectionShowsWhyAPortCannotBeOpenedAndTheDialogGoesOn()
        ResetRegistry({})
        Using main As frmMain = StartMain()
            Dim messages As List(Of String) = Answering(AddressOf main.btnReg.PerformClick,
                                                        Sub(setting)
                                                            ' Index 199 is COM200. Its failed opening shows a
                                                            ' message box with the failure's text, and then OK
                                                            ' still registers.
                                                            setting.cboPort.SelectedIndex = 199
                                                            setting.btnCheckHealth.PerformClick()
                                                            OkWith("Tested", 199)(setting)
                                                        End Sub)
            Assert.Equal({"No such file or directory"}, messages)
            Assert.Equal({"Tested"}, main.lstDeviceName.Items.Cast(Of String)())
        End Using
    End Sub
End Class
