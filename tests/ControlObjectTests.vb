Public Class ControlObjectTests

    <Fact>
    Public Sub TickingRegistersTheControlAndUntickingRemovesIt()
        ResetRegistry({})
        ' The Regsvr32 stand-in writes from its own process, and this process caches the keys it has
        ' opened: the key is looked for as Mono stores it, a folder.
        Dim controlFolder As String = IO.Path.Combine(RegistryPath, "ClassesRoot", "clsid", "{ccb90122-b81e-11d2-ab74-0040054c3719}", "inprocserver32")
        Using main As New frmMain
            Assert.Empty(Answering(AddressOf main.Show))

            Assert.Empty(Answering(Sub() UserEvent(main.chkRegControlObject, "OnClick")))
            Assert.True(main.chkRegControlObject.Checked)
            Assert.True(Threading.SpinWait.SpinUntil(Function() IO.Directory.Exists(controlFolder), 10000))

            Assert.Empty(Answering(Sub() UserEvent(main.chkRegControlObject, "OnClick")))
            Assert.False(main.chkRegControlObject.Checked)
            Assert.True(Threading.SpinWait.SpinUntil(Function() Not IO.Directory.Exists(controlFolder), 10000))
        End Using
    End Sub
End Class
