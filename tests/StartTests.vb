Imports TelreMex.My

Public Class StartTests

    <Fact>
    Public Sub SettingsFileWrittenBySaveIniIsReadBackIntoTheForms()
        Dim f1 = MyProject.Forms.Form1
        Dim fo = MyProject.Forms.Form_Options
        Load_INI()
        f1.tkbar_Zoom.Value = 150
        f1.tkbar_Transparency.Value = 30
        f1.cmb_ComPort.Text = "/tmp/ttyTest"
        fo.NumericUpDown_Enable.Value = 40
        fo.NumericUpDown_FirstID.Value = 3
        fo.txt_SerialNumberPassword.Text = "pw"
        ' The Options window at the screen's left edge, and no settings file yet
        fo.Left = 0
        File.Delete(Path.Combine(Windows.Forms.Application.StartupPath, "TelreMex_INI.txt"))
        Save_INI()
        f1.tkbar_Zoom.Value = 100
        f1.tkbar_Transparency.Value = 0
        f1.cmb_ComPort.Text = ""
        fo.NumericUpDown_Enable.Value = 55
        fo.NumericUpDown_FirstID.Value = 1
        fo.txt_SerialNumberPassword.Text = ""
        Load_INI()
        Assert.Equal(150, f1.tkbar_Zoom.Value)
        Assert.Equal(30, f1.tkbar_Transparency.Value)
        Assert.Equal("/tmp/ttyTest", f1.cmb_ComPort.Text)
        Assert.Equal(40D, fo.NumericUpDown_Enable.Value)
        Assert.Equal(3D, fo.NumericUpDown_FirstID.Value)
        Assert.Equal("pw", fo.txt_SerialNumberPassword.Text)
    End Sub

    ''' <summary>
    ''' Another program (the slots tool, in its own process) and the program share the slots.
    ''' </summary>
    <Fact>
    Public Sub ASlotWrittenByOneProgramIsReadByAnother()
        Dim tool As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/SlotsTool/bin/Debug/net48/SlotsTool.exe"))
        Dim run = Function(args As String)
                      Dim p = Process.Start(New ProcessStartInfo("mono", """" & tool & """ " & args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
                      Dim o As String = p.StandardOutput.ReadToEnd
                      p.WaitForExit()
                      Return o.Trim
                  End Function
        run("321 12.5")
        Assert.Equal(12.5F, Slots.ReadSlot(321))
        Slots.WriteSlot(321, -7.25F)
        Assert.Equal("-7.25", run("321"))
    End Sub

    ''' <summary>
    ''' Without Reconnect a lost port is not opened again (a file here would open) and the button
    ''' shows that it is lost.
    ''' </summary>
    <Fact>
    Public Sub ALostPortIsShownWithoutReconnect()
        Dim f1 = MyProject.Forms.Form1
        ReinitTransferLists({})
        f1.cmb_ComPort.Text = Path.GetTempFileName
        f1.chk_Reconnect.Checked = False
        f1.chk_Connect.Checked = True : f1.chk_Connect.Text = "CONNECTED"
        ConnectionEnabled = True
        Try
            GetType(Form1).GetMethod("Timer1_Tick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f1, {Nothing, EventArgs.Empty})
            Assert.Equal("NO PORT", f1.chk_Connect.Text)
            Assert.False(COM_IsOpened())
        Finally
            ConnectionEnabled = False
            f1.UpdateConnectionState()
            File.Delete(f1.cmb_ComPort.Text)
            ' The bus tests run ReadWriteRegisters themselves, which the stopped thread's flag ends.
            StopThreadFlag = False
        End Try
    End Sub

    <Fact>
    Public Sub SettingsLinesReachTheirVariables()
        ReinitTransferLists({"stepsperunit 5 2.5", "stepsperunit 6 3 4", "mirror 7 100", "looptimemillisec 5",
                             "sectionselectorslot 12", "baudrates ""1m 500k""", "disablereturnpackets"})
        Assert.Equal(2.5F, StepsPerUnits_Send(5))
        Assert.Equal(2.5F, StepsPerUnits_Receive(5))
        Assert.Equal(3.0F, StepsPerUnits_Send(6))
        Assert.Equal(4.0F, StepsPerUnits_Receive(6))
        Assert.Equal(100.0F, MirrorValues(7))
        Assert.Equal({1000000, 500000}, BaudRates)
        Assert.True(DisableReturnPackets)
        ' A text without them: only its own lines count, the rest start from their defaults.
        ReinitTransferLists({"dxp1 1 5-2 to slot 24 u"})
        Assert.Equal(0.0F, StepsPerUnits_Receive(6))
        Assert.Equal(0.0F, MirrorValues(7))
        Assert.Equal(1, GetType(TransferFunctions).GetField("LoopTimeMillisec", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing))
    End Sub

End Class
