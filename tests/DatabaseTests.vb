' The engine's own routines on the built database, through procto_accdatabase and con.
Public Class DatabaseTests
    <Fact>
    Public Sub AnAddressInUseOnAnotherDeviceIsARepeat()
        Fresh()
        Sql("INSERT INTO rout_dev (dev_no, dev_name) VALUES (?, ?)", 1, "R1")
        Sql("INSERT INTO rout_dev (dev_no, dev_name) VALUES (?, ?)", 2, "R2")
        Sql("INSERT INTO route_ip (int_name, ip, mask, ref) VALUES (?, ?, ?, ?)", "Serial0", "10.0.0.1", "255.0.0.0", 1)
        Sql("INSERT INTO route_ip (int_name, ref) VALUES (?, ?)", "Serial0", 2)
        deviceused = "R2"
        interface_type = "serial0"
        Assert.True(check_iprepeat("10.0.0.1", "R2", "serial0"))
        Assert.False(check_iprepeat("10.0.0.2", "R2", "serial0"))
    End Sub

    ' updateintstatefor_pc runs "SET int_status = yes", rempcswitchfrom_inttbl "DELETE * from"
    ' while its reader on int_device stays open.
    <Fact>
    Public Sub PcInterfacesComeUpAndLeaveTheInterfaceTables()
        Fresh()
        For Each d In {New Object() {1, "PC1", 3, "PC"}, New Object() {2, "R1", 1, "2501"}}
            Sql("INSERT INTO rout_dev (dev_no, dev_name) VALUES (?, ?)", d(0), d(1))
            Sql("INSERT INTO device (dev_index, Dev_cat, Device_Name) VALUES (?, ?, ?)", d(2), d(3), d(1))
            Sql("INSERT INTO route_ip (int_name, ip, ref) VALUES (?, ?, ?)", "Ethernet0", "10.0.0." & d(0), d(0))
            Sql("INSERT INTO int_device (int_index, dev_name) VALUES (?, ?)", d(0), d(1))
            Sql("INSERT INTO int_det (int_name, ref) VALUES (?, ?)", "Ethernet0", d(0))
        Next
        Assert.False(interfaceup_check("10.0.0.1"))
        updateintstatefor_pc()
        Assert.True(interfaceup_check("10.0.0.1"))
        Assert.False(interfaceup_check("10.0.0.2"))
        rempcswitchfrom_inttbl()
        Assert.Equal(2L, Sql("SELECT SUM(ref) FROM int_det"))
    End Sub
End Class
