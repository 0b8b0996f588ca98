Public Class StartTests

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
    End Sub

End Class
