Public Class EngineTests
    <Fact>
    Public Sub TypedLineIsSplitOnSingleSpacesAndWanNamesShowAsIos()
        Assert.Equal("show ip route", modcon.Trim_spaces("show   ip  route"))
        Assert.Equal("serial0/1", modsave.functocheck_waninterfaces("WAN Slot 0/serial1"))
        Assert.Equal("Serial0/0.1", modsave.functocheck_waninterfaces("WAN Slot 0/Serial0.1"))
        Assert.Equal("fastethernet0/0", modsave.functocheck_waninterfaces("fastethernet0/0"))
    End Sub
End Class
