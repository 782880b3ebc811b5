Imports System.IO

' The command syntax rows (commandsyntax.sql) as the engine reads them: a typed line through the
' console's path (Trim_spaces, query_rec, commandcheck1) or a configuration window's line through
' multicmdlevelcheck2, on a lab of three devices loaded by the engine's own openfile.
Public Class CommandSyntaxTests
    ' R1 (2621) Fa0/0 - S1 (2950) Fa0/1, S1 Fa0/2 - PC1 Ethernet0: interface, peer device, peer
    ' interface.
    Private Shared ReadOnly Lab As String()() = {
        New String() {"2621", "R1", "1", "FastEthernet0/0|S1|FastEthernet0/1", "FastEthernet0/1||", "WAN Slot 0/Serial0||"},
        New String() {"2950", "S1", "2", "FastEthernet0/1|R1|FastEthernet0/0", "FastEthernet0/2|PC1|Ethernet0"},
        New String() {"PC", "PC1", "3", "Ethernet0|S1|FastEthernet0/2"}}

    ' Writes the lab the way the designer exports it (each device with every config_template
    ' variable at its default, then one record a routing-table row) with the named device first,
    ' and loads it as the main window does (frmciscocp loadexpfile): the console opens on it.
    Private Shared Sub Load(first As String)
        Fresh()
        Sql("DROP TABLE routervariables")
        Sql("CREATE TABLE routervariables (Config_Variable TEXT)")
        Sql("INSERT INTO routervariables (Config_Variable) SELECT Config_Variable FROM config_template")
        Dim vars As New List(Of String)
        Dim cmd = con.CreateCommand()
        cmd.CommandText = "SELECT Config_Variable, default_value FROM config_template"
        Dim rd = cmd.ExecuteReader()
        While rd.Read()
            vars.Add(rd(0) & ":" & rd(1))
        End While
        rd.Close()
        cmd.CommandText = "SELECT * FROM route_ip"
        rd = cmd.ExecuteReader()
        Dim cols As New List(Of String)
        For i = 0 To rd.FieldCount - 1
            cols.Add(rd.GetName(i))
        Next
        rd.Close()
        Dim devs = Lab.OrderBy(Function(d) If(d(1) = first, 0, 1)).ToList()
        Dim text As New List(Of String)
        For Each d In devs
            text.Add("<" & d(0) & ">") : text.Add("[" & d(1) & "]")
            text.AddRange(vars.Select(Function(v) If(v.StartsWith("hostname:"), "hostname:" & d(1), v)))
        Next
        text.Add("<routing information>")
        Dim index = 0
        For Each d In devs
            For Each intf In d.Skip(3)
                Dim p = intf.Split("|"c)
                index += 1
                Dim values As New Dictionary(Of String, String) From {
                    {"nw_protocol", "d"}, {"int_name", p(0)}, {"ip", "UA"}, {"mask", "UA"},
                    {"next_hop_devname", If(p(1) = "", "UA", p(1))}, {"next_hop_intname", If(p(2) = "", "UA", p(2))},
                    {"next_hopip", "UA"}, {"next_hopmask", "UA"}, {"ref", d(2)}, {"rip_index", CStr(index)},
                    {"in_acl_num", "-1"}, {"out_acl_num", "-1"}, {"mac_addr", "UA"}}
                text.Add("<" & d(2) & ">") : text.Add("<" & d(1) & ">")
                For Each c In cols
                    text.Add(If(values.ContainsKey(c), values(c), If(c.StartsWith("int_status") Or c.StartsWith("l2_") Or c.StartsWith("nat_"), "False", "")))
                Next
            Next
        Next
        text.AddRange({"<ospf information>", "<eigrp information>", "<description>"})
        Dim file = Path.Combine(App_path(), "lab.exp")
        IO.File.WriteAllLines(file, text)
        ReDim ipaddarr(0) : ReDim redist_prot(0)
        delcolumn()
        openfile(file)
        fetch_netdesfromfile(file)
        subint_fromfile(file)
        spanningtreeswmacaddr_fromfile(file)
        devcoordinates_fromfile(file)
        devconntype_fromfile(file)
        fetchthedevusedandind()
        updateintstatefor_pc()
        populate_arptable()
        rempcswitchfrom_inttbl()
        fetchdatafrom_ethiplisttable()
        add_sw_riplist()
        ' What the console window and the main window set up for the device chosen.
        ifacetype = "nill" : interface_type = "" : response = "nill" : buffer1 = "" : prevdevused = deviceused
        cmdfnd = False : ambcmd = False : incompcmd = False
        ReDim cmdhis(0)
    End Sub

    ' A line typed at the console.
    Private Shared Sub Typed(line As String)
        query_rec = Trim_spaces(Trim(line))
        response = "nill"
        buffer1 = ""
        commandcheck1()
    End Sub

    ' A line a configuration window sends, at the prompt it sets.
    Private Shared Sub Sent(atprompt As String, line As String)
        prompt = atprompt
        query_rec = line
        multicmdlevelcheck2()
    End Sub

    ' Several lines typed one after another; each must be a known, complete command.
    Private Shared Sub Lines(ParamArray text() As String)
        For Each line In text
            Typed(line)
            Assert.True(cmdfnd And Not ambcmd And Not incompcmd, line)
        Next
    End Sub

    Private Shared Function IntDet(column As String, intname As String) As Object
        Return Sql("SELECT " & column & " FROM int_det INNER JOIN int_device ON int_det.ref = int_device.int_index WHERE int_device.dev_name = ? AND int_name = ?", deviceused, intname)
    End Function

    Private Shared Function Variable(name As String) As Object
        Return Sql("SELECT " & deviceused & " FROM routervariables WHERE Config_Variable = ?", name)
    End Function

    Private Shared Function Rows(table As String) As Long
        Return CLng(Sql("SELECT COUNT(*) FROM " & table))
    End Function


    <Fact>
    Public Sub RouterConsoleConfiguresShowsAndPings()
        Load("R1")
        Assert.Equal(">", prompt)
        Typed("enable")
        Assert.Equal("#", prompt)
        Typed("configure terminal")
        Assert.Equal("(config)#", prompt)
        Typed("hostname R9")
        Assert.Equal("R9", device)
        Typed("interface fastethernet 0/0")
        Assert.Equal("(config-if)#", prompt)
        Typed("ip address 10.1.1.1 255.255.255.0")
        Assert.Equal("10.1.1.1", IntDet("ip_address", "FastEthernet0/0"))
        Typed("no shutdown")
        Assert.Equal("up", IntDet("line", "FastEthernet0/0"))
        Typed("end")
        Assert.Equal("#", prompt)
        Typed("show running-config")
        Assert.Contains("hostname R9", buffer1)
        Assert.Contains("ip address 10.1.1.1", buffer1)
        Typed("show ip interface brief")
        Assert.Matches("FastEthernet0/0 +10\.1\.1\.1 .* up +up", buffer1)
        Typed("ping 10.1.1.1")
        Assert.Contains("Success rate is 100 percent", response)
        Typed("conf t")
        Assert.Equal("(config)#", prompt)
        Typed("do sh run")
        Assert.Contains("hostname R9", buffer1)
        Assert.Equal("(config)#", prompt)
    End Sub

    <Fact>
    Public Sub WrongWordsMissingArgumentsAndAmbiguousPrefixesAreFlagged()
        Load("R1")
        Typed("enable")
        Typed("shw version")
        Assert.False(cmdfnd)
        Typed("show version extra")
        Assert.False(cmdfnd)
        Typed("show")
        Assert.True(incompcmd)
        Typed("configure")
        Assert.True(incompcmd)
        Typed("c")
        Assert.True(ambcmd)
        Typed("sh i")
        Assert.True(ambcmd)
        Typed("conf t")
        Typed("hostname")
        Assert.True(incompcmd)
        Typed("hostname R#9")
        Assert.False(cmdfnd)
        Typed("interface fa0/0")
        Typed("ip address")
        Assert.True(incompcmd)
        Typed("ip address 10.1.1.300 255.255.255.0")
        Assert.False(cmdfnd)
    End Sub

    <Fact>
    Public Sub SwitchConsoleConfiguresShowsAndPings()
        Load("S1")
        Lines("enable", "configure terminal", "hostname S9")
        Assert.Equal("S9", device)
        Typed("interface fastethernet 0/0")
        Assert.False(cmdfnd)
        Lines("interface fastethernet 0/1", "no shutdown")
        Assert.Equal("FastEthernet0/1", ifacetype)
        Assert.Equal("up", Variable("FastEthernet0/1_line"))
        Lines("exit", "interface vlan 1", "ip address 10.1.1.1 255.255.255.0", "no shutdown", "end")
        Assert.Equal("10.1.1.1", Variable("FastEthernet1_ip_address"))
        Typed("sh run")
        Assert.Contains("S9", buffer1)
        Assert.Contains("10.1.1.1", buffer1)
        Typed("show ip interface brief")
        Assert.Matches("vlan 1 +10\.1\.1\.1 .* up +up", buffer1)
        Typed("ping 10.1.1.1")
        Assert.Contains("10.1.1.1", response)
    End Sub

    <Fact>
    Public Sub PcTakesItsAddressAndPings()
        Load("PC1")
        Assert.Equal(":", prompt)
        Typed("enable")
        Assert.False(cmdfnd)
        Lines("ip address 10.1.1.5 255.255.255.0", "ip default-gateway 10.1.1.1")
        Assert.Equal("10.1.1.5", Sql("SELECT ip FROM route_ip WHERE int_name = 'Ethernet0'"))
        Assert.Equal("10.1.1.1", Variable("default_gateway"))
        Typed("p 10.1.1.1")
        Assert.Contains("10.1.1.1", response)
    End Sub

    ' The configuration windows send their lines through multicmdlevelcheck2 at the prompt they set.
    <Fact>
    Public Sub WindowsLinesReachTheEngine()
        Load("R1")
        Sent("#", "configure terminal")
        Assert.Equal("(config)#", prompt)
        Sent("(config)#", "hostname R9")
        Sent("(config)#", "interface FastEthernet0/0")
        Assert.Equal("(config-if)#", prompt)
        Sent("(config-if)#", "ip address 10.1.1.1 255.255.255.0")
        Sent("(config-if)#", "no shutdown")
        Assert.Equal("up", IntDet("line", "FastEthernet0/0"))
        Sent("#", "show running-config")
        Assert.Contains("hostname R9", buffer1)
        Sent("#", "show ip interface brief")
        Assert.Contains("10.1.1.1", buffer1)
        Sent("#", "ping 10.1.1.1")
        Assert.Contains("Success rate is 100 percent", response)
        Sent("#", "sh run")
        Assert.Contains("10.1.1.1", buffer1)
        Load("S1")
        Sent("(config)#", "interface vlan 1")
        Sent("(config-if)#", "ip address 10.1.1.10 255.255.255.0")
        Assert.Equal("10.1.1.10", Variable("FastEthernet1_ip_address"))
        Sent("(vlan)#", "vlan 10 name SALES")
        Sent("(config)#", "interface range FastEthernet 0/2 - 4")
        Assert.Equal("(config-if-range)#", prompt)
        Sent("(config-if-range)#", "switchport access vlan 10")
        Assert.Equal("10", Variable("FastEthernet0/3_vlan"))
        Load("PC1")
        Sent(":", "ip address 10.1.1.5 255.255.255.0")
        Assert.Equal("10.1.1.5", Sql("SELECT ip FROM route_ip WHERE int_name = 'Ethernet0'"))
    End Sub

    ' 1 Modes: each mode's exit and end, do from a configuration mode, disable, vlan database.
    <Fact>
    Public Sub ModesChangeAndDoRunsExecCommands()
        Load("R1")
        Lines("enable", "configure terminal")
        For Each m In {"interface serial 0/0", "line vty 0 4", "router rip", "ip dhcp pool P1", "ip access-list extended A1",
                       "crypto isakmp policy 10", "crypto ipsec transform-set T1 esp-aes esp-sha-hmac", "route-map M permit 10"}
            Lines(m)
            Assert.NotEqual("(config)#", prompt)
            Lines("exit")
            Assert.Equal("(config)#", prompt)
            Lines(m, "end")
            Assert.Equal("#", prompt)
            Lines("configure terminal")
        Next
        Lines("exit")
        Lines("configure terminal", "do show version")
        Assert.NotEmpty(buffer1)
        Assert.Equal("(config)#", prompt)
        Typed("do configure terminal")
        Assert.Equal("This particular command is disabled at this level", response)
        Lines("exit", "disable")
        Assert.Equal(">", prompt)
        Load("S1")
        Lines("enable", "vlan database")
        Assert.Equal("(vlan)#", prompt)
        Lines("exit", "configure terminal", "vlan 20")
        Assert.Equal("(config-vlan)#", prompt)
    End Sub

    ' 2, 3 Hostname and the global settings stored per device.
    <Fact>
    Public Sub GlobalSettingsAreStored()
        Load("R1")
        Lines("enable", "configure terminal", "hostname Core", "banner motd #Authorized only#", "enable secret s3cret",
              "enable password p4ss", "line console 0", "password c0n", "login", "exit", "line vty 0 4", "password vty1",
              "exit", "cdp timer 30", "cdp holdtime 120", "cdp run", "ip default-gateway 10.1.1.254", "ip domain-name lab.com",
              "no ip domain-lookup")
        Assert.Equal("Core", Variable("hostname"))
        Assert.Equal("Authorized only", Variable("banner"))
        Assert.Equal("s3cret", Variable("secret_password"))
        Assert.Equal("p4ss", Variable("enable_password"))
        Assert.Equal("c0n", Variable("lineconsole_pass"))
        Assert.Equal("vty1", Variable("linevty_pass"))
        Assert.Equal("30", Variable("cdp_send"))
        Assert.Equal("120", Variable("cdp_holdtime"))
        Assert.Equal("enable", Variable("cdp_enabled"))
        Assert.Equal("10.1.1.254", Variable("default_gateway"))
        Lines("no cdp run", "no banner motd")
        Assert.Equal("disable", Variable("cdp_enabled"))
        Assert.Equal("unassigned", Variable("banner"))
    End Sub

    ' 4, 5 Router interfaces, subinterfaces and loopbacks, and their settings in int_det.
    <Fact>
    Public Sub RouterInterfacesAreConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "interface serial 0/0", "ip address 192.168.1.1 255.255.255.252",
              "clock rate 64000", "bandwidth 64", "keepalive 10", "description WAN", "encapsulation ppp", "cdp enable", "shutdown")
        Assert.Equal("WAN Slot 0/serial0", interface_type)
        For Each c In {"ip_address=192.168.1.1", "clock_rate=64000", "bandwidth=64", "keepalive=10", "description=WAN",
                       "encap_short=ppp", "cdp_status=enabled", "line=down"}
            Assert.Equal(c.Split("="c)(1), IntDet(c.Split("="c)(0), "WAN Slot 0/Serial0"))
        Next
        Lines("no clock rate", "no shutdown", "no ip address", "exit")
        Assert.Equal("Not Set", IntDet("clock_rate", "WAN Slot 0/Serial0"))
        Assert.Equal("up", IntDet("line", "WAN Slot 0/Serial0"))
        Lines("interface serial 0/0.1 point-to-point")
        Assert.Equal("(config-subif)#", prompt)
        Lines("exit", "interface fastethernet 0/0.10 point-to-point", "encapsulation dot1q 10")
        Assert.Equal("(config-subif)#", prompt)
        Lines("exit", "interface loopback 0", "ip address 1.1.1.1 255.255.255.255")
        Assert.Equal("1.1.1.1", IntDet("ip_address", "loopback0"))
    End Sub

    ' 6 Switch ports: mode, access VLAN, port security, duplex and speed, ranges, static MAC entries.
    <Fact>
    Public Sub SwitchPortsAreConfigured()
        Load("S1")
        Lines("enable", "configure terminal", "interface fa0/1", "switchport mode access", "switchport port-security",
              "switchport port-security maximum 2", "switchport port-security violation restrict", "duplex full", "speed 100",
              "switchport trunk encapsulation dot1q")
        For Each c In {"trunk_opmode=access", "security=enable", "sec_max=2", "sec_violat_mode=restrict", "dtype=full", "speed=100"}
            Assert.Equal(c.Split("="c)(1), Variable("FastEthernet0/1_" & c.Split("="c)(0)))
        Next
        Assert.Equal("restrict", Sql("SELECT violation_mode FROM port_security"))
        Lines("switchport mode trunk")
        Assert.Equal("trunk", Variable("FastEthernet0/1_trunk_admode"))
        Lines("exit", "interface range fastethernet 0/2 - 4", "switchport mode access", "no shutdown", "exit",
              "mac-address-table static 000C.0C03.DA05 vlan 1 interface fastethernet 0/2")
        Assert.Equal("access", Variable("FastEthernet0/4_trunk_opmode"))
        Assert.Equal("up", Variable("FastEthernet0/3_line"))
        Assert.Equal("0/2", Sql("SELECT ports FROM mac_addr"))
    End Sub

    ' 7 VLANs in vlan database and in configuration mode, VTP.
    <Fact>
    Public Sub VlansAndVtpAreConfigured()
        Load("S1")
        Lines("enable", "vlan database", "vlan 10 name SALES", "vtp transparent", "vtp domain LAB", "vtp password pw1", "exit",
              "configure terminal", "vlan 30", "name ENG", "exit", "interface fa0/1", "switchport access vlan 30")
        Assert.Equal("SALES", Sql("SELECT vlan_name FROM vlan_info WHERE vlan_num = 10"))
        Assert.Equal("ENG", Sql("SELECT vlan_name FROM vlan_info WHERE vlan_num = 30"))
        Assert.Equal("transparent", Variable("vtp_mode"))
        Assert.Equal("LAB", Variable("vtp_domain"))
        Assert.Equal("30", Variable("FastEthernet0/1_vlan"))
        Lines("exit", "no vlan 30", "vtp mode server", "end", "show vlan")
        Assert.Equal(0L, CLng(Sql("SELECT COUNT(*) FROM vlan_info WHERE vlan_num = 30")))
        Assert.Contains("SALES", buffer1)
        Lines("show vtp status")
        Assert.Contains("LAB", buffer1)
    End Sub

    ' 8 Spanning tree of VLAN 1 and of a port.
    <Fact>
    Public Sub SpanningTreeIsConfigured()
        Load("S1")
        Lines("enable", "configure terminal", "spanning-tree vlan 1 priority 4096", "spanning-tree vlan 1 hello-time 3",
              "spanning-tree vlan 1 root primary diameter 4", "interface fa0/1", "spanning-tree port-priority 32", "end")
        Assert.Equal(4096, Sql("SELECT switch_priority FROM stp_info"))
        Assert.Equal(3, Sql("SELECT hello_time FROM stp_info"))
        Assert.Equal(4, Sql("SELECT diameter FROM stp_info"))
        Lines("show spanning-tree vlan 1")
        Assert.Contains("4096", buffer1)
    End Sub

    ' 9, 10, 11 Static and dynamic routes, and the routing shows.
    <Fact>
    Public Sub RoutesAndRoutingProtocolsAreConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "interface fa0/0", "ip address 10.1.1.1 255.255.255.0", "no shutdown", "exit",
              "ip route 192.168.5.0 255.255.255.0 10.1.1.2")
        Assert.Equal("192.168.5.0", Sql("SELECT dest_ipadd FROM staticroutedet"))
        Lines("no ip route 192.168.5.0 255.255.255.0 10.1.1.2")
        Assert.Equal(0L, Rows("staticroutedet"))
        Lines("router rip", "version 2", "network 10.1.1.0", "redistribute static metric 2", "exit")
        Assert.Equal("r", Sql("SELECT nw_protocol FROM route_ip WHERE ip = '10.1.1.1'"))
        Assert.Equal(1L, Rows("redist_tbl"))
        Lines("router eigrp 10", "network 10.1.1.0", "redistribute rip metric 1500 100 255 1 1500", "exit")
        Assert.Equal(10, Sql("SELECT As_Num FROM eigrp_asnum"))
        Lines("router ospf 1", "network 10.1.1.0 0.0.0.255 area 0", "area 1 stub no-summary", "area 1 virtual-link 2.2.2.2",
              "exit", "router bgp 100", "network 10.1.1.0", "bgp default local-preference 150", "neighbor 10.1.1.2 remote-as 200")
        Assert.Equal("This autonomous system number doesn't exist", response)
        Lines("exit", "no router rip", "no router eigrp 10")
        Assert.Equal("d", Sql("SELECT nw_protocol FROM route_ip WHERE ip = '10.1.1.1'"))
        Assert.Equal(0L, Rows("eigrp_asnum"))
        Lines("end", "show ip route")
        Assert.Contains("C", buffer1)
        Lines("show ip protocols", "show ip ospf neighbor", "show ip eigrp topology", "show ip bgp summary")
    End Sub

    ' 12, 13 Ping and traceroute (IPv4, IPv6, MPLS), telnet and its sessions.
    <Fact>
    Public Sub PingTracerouteAndTelnetReachTheirRoutines()
        Load("R1")
        Lines("enable", "configure terminal", "interface fa0/0", "ip address 10.1.1.1 255.255.255.0", "no shutdown", "end",
              "ping 10.1.1.1")
        Assert.Contains("!!!!!", response)
        Lines("traceroute 10.1.1.1")
        Assert.Contains("Tracing route to  10.1.1.1", response)
        Lines("ping ipv6 ::1")
        Assert.Contains("64 bytes from ::1", response)
        Lines("telnet S1")
        Assert.Equal("% Unrecognized host or address, or protocol not running.", response)
        Lines("show users", "show sessions")
        Assert.Contains("Conn", buffer1)
        Typed("resume 1")
        Assert.False(cmdfnd)
    End Sub

    ' 14, 15 Saving the configuration, and the plain shows.
    <Fact>
    Public Sub ConfigurationIsSavedAndShown()
        Load("R1")
        Lines("enable", "configure terminal", "hostname R5", "end", "copy running-config startup-config")
        Assert.Contains("hostname R5", CStr(Variable("startup-config")))
        Lines("erase startup-config")
        Assert.Equal("%% Non-volatile configuration memory is not present", Variable("startup-config"))
        Lines("write memory")
        Assert.Contains("hostname R5", CStr(Variable("startup-config")))
        For Each s In {"show version", "show flash", "show clock", "show interfaces", "show interfaces serial 0/0",
                       "show controller serial 0/0", "show cdp neighbors", "show protocols", "show arp"}
            Lines(s)
            Assert.NotEmpty(buffer1)
        Next
        Load("S1")
        For Each s In {"enable", "show version", "show interfaces", "show mac-address-table", "show vlan-membership",
                       "show port-security interface fastethernet 0/1", "show interfaces fastethernet 0/1 switchport"}
            Lines(s)
        Next
        Assert.Contains("Name: Fa0/1", buffer1)
    End Sub

    ' 16 Standard, extended and named access lists, and their use on an interface.
    <Fact>
    Public Sub AccessListsAreConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "access-list 10 permit any", "access-list 10 deny host 10.1.1.5",
              "access-list 10 permit 10.1.2.0 0.0.0.255")
        Assert.Equal(3L, Rows("access_list"))
        Lines("access-list 101 permit tcp any any eq telnet", "access-list 101 deny ip host 10.1.1.1 10.2.2.2 0.0.0.255",
              "access-list 101 permit tcp 10.1.1.0 0.0.0.255 any eq 80")
        Assert.Equal(3L, Rows("Ext_Aclist"))
        Lines("ip access-list extended A1", "permit ip any any", "exit")
        Assert.Equal("A1", Sql("SELECT acl_name FROM Namd_Aclist"))
        Assert.Equal(1L, Rows("Namd_Aclist_Det"))
        Lines("interface fa0/0", "ip access-group 10 in")
        Assert.Equal(10, Sql("SELECT in_acl_num FROM route_ip WHERE int_name = 'FastEthernet0/0'"))
        Lines("no ip access-group 10 in", "exit", "no access-list 10", "end", "show access-list")
        Assert.Equal(-1, Sql("SELECT in_acl_num FROM route_ip WHERE int_name = 'FastEthernet0/0'"))
        Assert.Equal(0L, Rows("access_list"))
    End Sub

    ' 17 NAT pools, static and dynamic rules, inside and outside interfaces.
    <Fact>
    Public Sub NatIsConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "ip nat pool P1 200.1.1.1 200.1.1.10 netmask 255.255.255.0",
              "ip nat inside source static 10.1.1.5 200.1.1.20", "access-list 1 permit 10.1.1.0 0.0.0.255",
              "ip nat inside source list 1 pool P1", "interface fa0/0", "ip nat inside", "exit")
        Assert.Equal("P1", Sql("SELECT pool_name FROM nat_pool"))
        Assert.Equal("200.1.1.20", Sql("SELECT inside_global FROM nat_inout"))
        Assert.Equal(True, Sql("SELECT nat_inside_int FROM route_ip WHERE int_name = 'FastEthernet0/0'"))
        Lines("no ip nat inside source static 10.1.1.5 200.1.1.20", "end", "show ip nat translations")
        Assert.Equal(0L, Rows("nat_inout"))
    End Sub

    ' 18 DHCP server pools and a DHCP client interface.
    <Fact>
    Public Sub DhcpIsConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "service dhcp", "ip dhcp pool POOL1")
        Assert.Equal("(config-dhcp)#", prompt)
        Lines("network 10.1.1.0 255.255.255.0", "default-router 10.1.1.1", "dns-server 10.1.1.2", "domain-name lab.local",
              "lease 7", "exit", "interface fa0/1", "ip address dhcp", "no ip address dhcp", "end", "clear ip dhcp binding *",
              "show ip dhcp binding")
        Assert.Equal("10.1.1.1", Sql("SELECT default_gate_addr FROM dhcp_info_tbl WHERE pool_name = 'POOL1'"))
        Assert.Equal("lab.local", Sql("SELECT domain_name FROM dhcp_info_tbl WHERE pool_name = 'POOL1'"))
    End Sub

    ' 19, 20 Frame Relay and ISDN.
    <Fact>
    Public Sub FrameRelayAndIsdnAreConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "isdn switch-type basic-ni1", "dialer-list 1 protocol ip permit",
              "interface serial 0/0", "encapsulation frame-relay", "frame-relay lmi-type ansi",
              "frame-relay map ip 192.168.1.2 102 broadcast", "end", "show frame-relay map")
        Assert.Equal("basic-ni1", Variable("isdn_switch_type"))
        Assert.Equal("permit", Variable("dlist_type"))
        Assert.Equal("framerelay", IntDet("encap_short", "WAN Slot 0/Serial0"))
        Assert.Equal("ansi", IntDet("lmi_type", "WAN Slot 0/Serial0"))
        Assert.Contains("dlci 102", buffer1)
        Lines("show frame-relay pvc", "show frame-relay lmi")
    End Sub

    ' 21 IPv6 addresses, static routes and the RIP, OSPF and EIGRP processes.
    <Fact>
    Public Sub Ipv6IsConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "ipv6 unicast-routing", "interface fa0/0", "ipv6 address 2001:db8::1/64",
              "ipv6 enable", "ipv6 rip R1 enable", "ipv6 ospf 1 area 0", "ipv6 eigrp 10", "exit")
        Assert.Equal("enable", Variable("unicast_routing"))
        Assert.NotEqual("UA", Sql("SELECT ip_fulladd FROM IPV_Info WHERE int_name = 'FastEthernet0/0'"))
        Lines("ipv6 router rip R1", "maximum-paths 4", "timers 10 30 30 60", "exit", "ipv6 router ospf 1", "router-id 1.1.1.1",
              "exit", "ipv6 router eigrp 10", "router-id 1.1.1.1", "no shutdown", "exit")
        Assert.Equal(4, Sql("SELECT maximum_path FROM IPV6_riprouter_info"))
        Lines("ipv6 route 2001:db8:5::/64 2001:db8::2", "ipv6 route ::/0 serial 0/0")
        Assert.Equal(2L, Rows("ipv6_static_route"))
        Lines("no ipv6 route 2001:db8:5::/64 2001:db8::2", "end", "show ipv6 route", "show ipv6 interface brief",
              "show ipv6 interface fastethernet 0/0", "show ipv6 protocols")
        Assert.Equal(1L, Rows("ipv6_static_route"))
    End Sub

    ' 22, 23 MPLS and CEF, route maps.
    <Fact>
    Public Sub MplsAndRouteMapsAreConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "ip cef", "mpls label protocol ldp", "interface fa0/0",
              "ip address 10.1.1.1 255.255.255.0", "no shutdown", "mpls ip", "exit")
        Assert.Equal("enable", Variable("ip_cef"))
        Assert.Equal(True, Sql("SELECT mplsen FROM MPLS_prot_det WHERE interface_name = 'fastethernet0/0'"))
        Lines("route-map RM permit 10")
        Assert.Equal("(config-route-map)#", prompt)
        Lines("match ip address 10", "set metric 20", "end", "ping mpls ipv4 10.1.1.1")
        Assert.Contains("MPLS Echos", response)
        Assert.Equal("20", Sql("SELECT metric_set FROM rout_map_tbl WHERE routmap_name = 'RM'"))
        Lines("show mpls interfaces", "show ip cef", "show route-map")
    End Sub

    ' 24, 25, 26 AAA and TACACS+, HSRP, site-to-site VPN.
    <Fact>
    Public Sub AaaHsrpAndVpnAreConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "aaa new-model", "aaa authentication login default group tacacs+ local",
              "tacacs-server host 10.1.1.9 key secret", "username bob privilege 15 secret pw1")
        Assert.Equal("10.1.1.9", Sql("SELECT tacacshost FROM aaaservtbl"))
        Assert.Equal(15, Sql("SELECT previlege FROM aaaservtbl"))
        Assert.Equal("bob", Variable("user_name"))
        Lines("interface fa0/0", "ip address 10.1.1.1 255.255.255.0", "standby 1 ip 10.1.1.254", "standby 1 priority 110", "exit")
        Assert.Equal("10.1.1.254", Sql("SELECT standby_ip FROM tbl_hsrpinfo"))
        Lines("crypto isakmp policy 10", "encryption aes", "hash sha", "exit", "crypto isakmp key KEY1 address 10.2.2.2",
              "crypto ipsec transform-set TS esp-aes esp-sha-hmac", "exit", "access-list 101 permit ip any any",
              "crypto map MAP1 10 ipsec-isakmp", "set peer 10.2.2.2", "set transform-set TS", "match address 101", "end")
        Assert.Equal("aes", Sql("SELECT crypto_encryption FROM tbl_vpninfo"))
        Assert.Equal("10.2.2.2", Sql("SELECT peer_add FROM tbl_vpncryptomap_info WHERE map_name = 'MAP1'"))
        Lines("show crypto map", "show standby brief", "show tacacs")
    End Sub

    ' 27, 28, 29, 30, 31 Host names, password rules, syslog, NTP, clearing the ARP cache and debug.
    <Fact>
    Public Sub HostsPasswordRulesLoggingAndNtpAreConfigured()
        Load("R1")
        Lines("enable", "configure terminal", "ip host R2 10.1.1.2")
        Assert.Equal("Host device is not configured with this ip address", response)
        Lines("service password-encryption", "security passwords min-length 8", "enable secret short")
        Assert.Contains("Password too short", response)
        Lines("no security passwords min-length", "logging 10.1.1.50", "logging trap warning", "ntp server 10.1.1.60", "end",
              "clear arp-cache", "debug ip rip", "show logging", "show ntp associations", "show hosts")
        Assert.Equal(True, Sql("SELECT secpass_encryption FROM tbl_passwd_limit"))
        Assert.Equal("10.1.1.50", Sql("SELECT syslog_host FROM syslog_info"))
        Assert.Equal("10.1.1.60", Sql("SELECT ntp_server FROM tbl_ntp"))
    End Sub
End Class
