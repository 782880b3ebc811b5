Imports System.Windows.Forms

' The command syntax rows (commandsyntax.sql) as the engine reads them: lines typed at the console
' of a member of the default network, as the main window loads the network and opens the console.
Public Class CommandSyntaxTests
    Implements IDisposable
    ''' <summary>
    ''' The main window stays open across every Console call of one test and is closed only in
    ''' Dispose.
    ''' </summary>
    Private main As frmciscocp
    ''' <summary>
    ''' The console of the member chosen last; Console replaces it on each call after the first.
    ''' </summary>
    Private frm As frmconsole

    ' The console closes before the main window, which refuses to close while it is open.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Either field is still Nothing when the test failed before its first Console call, so
        ' each close is guarded.
        If frm IsNot Nothing Then frm.Close()
        If main IsNot Nothing Then main.Close()
    End Sub

    ' The console of a member: the main window with the default network on the first call, then
    ' Console on the member chosen in its list (the console open before is closed first).
    Private Sub Console(member As String)
        ' The first call builds the main window with the default network. Later calls reuse it, so
        ' devices configured earlier in the same test keep their settings.
        If main Is Nothing Then
            main = GuiTests.OpenMain()
        Else
            ' The earlier console is closed before another member is chosen, and OnActivated is
            ' then raised on the main window by name before the list is changed.
            frm.Close()
            GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
        End If
        ' Choosing the member in the list and clicking butconsole brings up a new frmconsole,
        ' which Open then returns as the current console.
        main.cbocomumember.SelectedItem = member
        main.butconsole.PerformClick()
        frm = GuiTests.Open(Of frmconsole)()
    End Sub

    ''' <summary>
    ''' Sends one line and asserts nothing. It is used where a line is expected to be refused, or
    ''' where the test checks cmdfnd, incompcmd or prompt itself.
    ''' </summary>
    Private Sub Typed(line As String)
        ConsoleTests.Type(frm, line)
    End Sub

    ' Several lines typed one after another; each must be a known, complete command.
    Private Sub Lines(ParamArray text() As String)
        For Each line In text
            Typed(line)
            ' The three flags are combined with the non-short-circuit And, and the typed line is
            ' the failure message, so a failing assertion names the command that was not accepted.
            Assert.True(cmdfnd And Not ambcmd And Not incompcmd, line)
        Next
    End Sub

    Private Shared Function IntDet(column As String, intname As String) As Object
        ' int_det rows are tied to a device through int_device, where ref matches int_index. The
        ' "?" placeholders are filled in order with deviceused and the interface name. The column
        ' name is pasted into the text, so it must be a real column.
        Return Sql("SELECT " & column & " FROM int_det INNER JOIN int_device ON int_det.ref = int_device.int_index WHERE int_device.dev_name = ? AND int_name = ?", deviceused, intname)
    End Function

    ' A column of the device's row of an interface in the routing table.
    Private Shared Function RouteIp(column As String, intname As String) As Object
        ' The table names come from riptbl and rdevtble, and the two are joined on dev_no = ref.
        ' The row returned belongs to the current device and the named interface.
        Return Sql("SELECT " & column & " FROM " & riptbl & " INNER JOIN " & rdevtble & " ON " & rdevtble & ".dev_no = " & riptbl & ".ref WHERE dev_name = ? AND int_name = ?", deviceused, intname)
    End Function

    Private Shared Function Variable(name As String) As Object
        ' Each device has its own column in the variables table, named by the current value of
        ' deviceused. A setting is therefore read from the row whose Config_Variable is the name,
        ' in that device's column.
        Return Sql("SELECT " & deviceused & " FROM " & rvblestble & " WHERE Config_Variable = ?", name)
    End Function

    Private Shared Function Rows(table As String) As Long
        ' COUNT(*) is converted with CLng, so callers compare the result with Long literals such
        ' as 1L. A boxed Integer would not equal a Long.
        Return CLng(Sql("SELECT COUNT(*) FROM " & table))
    End Function

    <Fact>
    Public Sub SwitchConsoleConfiguresShowsAndPings()
        ' The switch pings through R1's LAN interface.
        Console("R1")
        Lines("enable", "configure terminal", "interface fastethernet 0/0", "no shutdown", "end")
        Console("SW1")
        ' Right after hostname, the variable device already holds the new name.
        Lines("enable", "configure terminal", "hostname S9")
        Assert.Equal("S9", device)
        ' On the switch this interface name is not found, so cmdfnd is False, and Typed is used
        ' because Lines would fail.
        Typed("interface fastethernet 0/0")
        Assert.False(cmdfnd)
        Lines("interface fastethernet 0/1", "no shutdown")
        ' Typing "interface fastethernet 0/1" leaves ifacetype in the capitalised form
        ' "FastEthernet0/1", the same prefix the per-port variable keys use.
        Assert.Equal("FastEthernet0/1", ifacetype)
        Assert.Equal("up", Variable("FastEthernet0/1_line"))
        Lines("exit", "interface vlan 1", "ip address 192.168.1.2 255.255.255.0", "no shutdown", "end")
        ' The address given under interface vlan 1 is stored under the key
        ' FastEthernet1_ip_address.
        Assert.Equal("192.168.1.2", Variable("FastEthernet1_ip_address"))
        Typed("sh run")
        Assert.Contains("HostName" & vbCrLf & "S9", buffer1)
        Assert.Contains("192.168.1.2", buffer1)
        Typed("show ip interface brief")
        ' The pattern needs "vlan 1", spaces, the address, then "up" twice separated by spaces:
        ' the status and protocol columns of the brief table.
        Assert.Matches("vlan 1 +192\.168\.1\.2 .* up +up", buffer1)
        Typed("ping 192.168.1.10")
        Assert.Contains("Success rate is 100 percent", response)
    End Sub

    <Fact>
    Public Sub PcTakesItsAddressAndPings()
        Console("R1")
        Lines("enable", "configure terminal", "interface fastethernet 0/0", "no shutdown", "end")
        Console("PC1")
        ' The PC's console shows ":" as its prompt, and enable is not a known command there.
        Assert.Equal(":", prompt)
        Typed("enable")
        Assert.False(cmdfnd)
        Lines("ip address 192.168.1.11 255.255.255.0", "ip default-gateway 192.168.1.1")
        ' A PC's address is stored in the routing-table row of its Ethernet0 interface rather than
        ' in int_det.
        Assert.Equal("192.168.1.11", RouteIp("ip", "Ethernet0"))
        Assert.Equal("192.168.1.1", Variable("default_gateway"))
        ' "p" alone is taken as ping.
        Typed("p 192.168.1.1")
        Assert.Contains("Success rate is 100 percent", response)
    End Sub

    ' 1 Modes: each mode's exit and end, do from a configuration mode, disable, vlan database.
    <Fact>
    Public Sub ModesChangeAndDoRunsExecCommands()
        Console("R1")
        Lines("enable", "configure terminal")
        ' Each entry opens a different configuration sub-mode from "(config)#". Every pass checks
        ' that exit returns to "(config)#" and end returns to "#", then ends with configure
        ' terminal. This keeps the invariant that each pass starts in "(config)#".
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
        ' Exit from global configuration lands at "#", the state configure terminal on the next
        ' line expects.
        Lines("exit")
        ' "do" runs an exec show from configuration mode. The prompt stays "(config)#" and the
        ' output lands in buffer1.
        Lines("configure terminal", "do show version")
        Assert.Contains("C2621XM Software", buffer1)
        Assert.Equal("(config)#", prompt)
        ' "do" followed by a configuration command is found but refused with the message below, so
        ' Typed is used.
        Typed("do configure terminal")
        Assert.Equal("This particular command is disabled at this level", response)
        Lines("exit", "disable")
        Assert.Equal(">", prompt)
        Console("SW1")
        Lines("enable", "vlan database")
        Assert.Equal("(vlan)#", prompt)
        ' vlan 20 from configuration mode enters its own "(config-vlan)#" mode, different from
        ' "(vlan)#" of vlan database.
        Lines("exit", "configure terminal", "vlan 20")
        Assert.Equal("(config-vlan)#", prompt)
    End Sub

    ' 2, 3 Hostname and the global settings stored per device.
    <Fact>
    Public Sub GlobalSettingsAreStored()
        Console("R1")
        ' All the settings are typed in one batch, so the first refused line stops the test before
        ' any stored value is read.
        Lines("enable", "configure terminal", "hostname Core", "banner motd #Authorized only#", "enable secret s3cret",
              "enable password p4ss", "line console 0", "password c0n", "login", "exit", "line vty 0 4", "password vty1",
              "exit", "cdp timer 30", "cdp holdtime 120", "cdp run", "ip default-gateway 10.0.0.2", "ip domain-name lab.com",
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
        Assert.Equal("10.0.0.2", Variable("default_gateway"))
        ' The "no" forms write back "disable" for CDP and "unassigned" for the banner rather than
        ' removing the rows.
        Lines("no cdp run", "no banner motd")
        Assert.Equal("disable", Variable("cdp_enabled"))
        Assert.Equal("unassigned", Variable("banner"))
    End Sub

    ' 4, 5 Router interfaces, subinterfaces and loopbacks, and their settings in int_det.
    <Fact>
    Public Sub RouterInterfacesAreConfigured()
        Console("R1")
        ' R2's address of the serial line is refused; another is taken.
        Lines("enable", "configure terminal", "interface serial 0/0", "ip address 10.0.0.2 255.255.255.252")
        Assert.Equal("This address is already assigned.Please choose another Address", response)
        Assert.Equal("10.0.0.1", IntDet("ip_address", "WAN Slot 0/Serial0"))
        Lines("ip address 10.0.0.9 255.255.255.252",
              "clock rate 64000", "bandwidth 64", "keepalive 10", "description WAN", "encapsulation ppp", "cdp enable", "shutdown")
        ' interface_type carries a lowercase "serial0", while int_det keys the same port as "WAN
        ' Slot 0/Serial0". The assertions below use the latter.
        Assert.Equal("WAN Slot 0/serial0", interface_type)
        ' Each entry is column=expected value. For example, "clock_rate=64000" splits into column
        ' clock_rate and expected "64000". The trailing shutdown shows as line=down.
        For Each c In {"ip_address=10.0.0.9", "clock_rate=64000", "bandwidth=64", "keepalive=10", "description=WAN",
                       "encap_short=ppp", "cdp_status=enabled", "line=down"}
            Assert.Equal(c.Split("="c)(1), IntDet(c.Split("="c)(0), "WAN Slot 0/Serial0"))
        Next
        Lines("no clock rate", "no shutdown", "no ip address", "exit")
        ' "no clock rate" stores the text "Not Set" rather than clearing the column, and "no
        ' shutdown" stores "up".
        Assert.Equal("Not Set", IntDet("clock_rate", "WAN Slot 0/Serial0"))
        Assert.Equal("up", IntDet("line", "WAN Slot 0/Serial0"))
        Lines("interface serial 0/0.1 point-to-point")
        Assert.Equal("(config-subif)#", prompt)
        Lines("exit", "interface loopback 0", "ip address 1.1.1.1 255.255.255.255")
        Assert.Equal("1.1.1.1", IntDet("ip_address", "loopback0"))
        ' A subinterface number that is not a number is refused.
        Lines("exit")
        ' A subinterface suffix that is not a number is refused without leaving configuration
        ' mode, so the prompt is still "(config)#".
        Typed("interface fastethernet 0/0.x")
        Assert.Equal("(config)#", prompt)
        ' A subinterface of the second LAN port is taken, one of a port R1 lacks is refused.
        Lines("interface fastethernet 0/1.20")
        ' For subinterface 0/1.20, interface_type holds the port name without the ".20" suffix.
        Assert.Equal("FastEthernet0/1", interface_type)
        Lines("exit")
        ' Port 0/7 is not on R1, so the subinterface is refused and the prompt stays "(config)#".
        Typed("interface fastethernet 0/7.20")
        Assert.Equal("(config)#", prompt)
    End Sub

    ' 6 Switch ports: mode, access VLAN, port security, duplex and speed, ranges, static MAC entries.
    <Fact>
    Public Sub SwitchPortsAreConfigured()
        Console("SW1")
        Lines("enable", "configure terminal", "interface fa0/1", "switchport mode access", "switchport port-security",
              "switchport port-security maximum 2", "switchport port-security violation restrict", "duplex full", "speed 100",
              "switchport trunk encapsulation dot1q")
        ' Switch-port settings are variables named port_setting. For example, "sec_max=2" reads
        ' Variable("FastEthernet0/1_sec_max") and expects "2".
        For Each c In {"trunk_opmode=access", "security=enable", "sec_max=2", "sec_violat_mode=restrict", "dtype=full", "speed=100"}
            Assert.Equal(c.Split("="c)(1), Variable("FastEthernet0/1_" & c.Split("="c)(0)))
        Next
        ' The violation mode is also written to the port_security table, besides the per-port
        ' variable.
        Assert.Equal("restrict", Sql("SELECT violation_mode FROM port_security"))
        Lines("switchport mode trunk")
        Assert.Equal("trunk", Variable("FastEthernet0/1_trunk_admode"))
        ' The range 0/2 - 4 applies to each of ports 0/2, 0/3 and 0/4. The checks on 0/4 and 0/3
        ' show that its last port and a middle one are included.
        Lines("exit", "interface range fastethernet 0/2 - 4", "switchport mode access", "no shutdown", "exit",
              "mac-address-table static 000C.0C03.DA05 vlan 1 interface fastethernet 0/2")
        Assert.Equal("access", Variable("FastEthernet0/4_trunk_opmode"))
        Assert.Equal("up", Variable("FastEthernet0/3_line"))
        ' The static MAC entry keeps only the port number "0/2" in mac_addr.ports.
        Assert.Equal("0/2", Sql("SELECT ports FROM mac_addr"))
        Lines("end", "show port-security interface fastethernet 0/1")
        ' Output lines are joined by CRLF. The pattern needs the three fields in this order, with
        ' any lines between them.
        Assert.Matches("Port Security +: Enabled\r\n(.*\r\n)*Violation Mode +: restrict\r\n(.*\r\n)*Maximum MAC Addresses +: 2\r\n", buffer1)
        ' A second port's options leave the first port's row as it was.
        Lines("configure terminal", "interface fa0/2", "switchport port-security", "switchport port-security violation protect")
        ' Configuring port 0/2 with "protect" must not overwrite the "restrict" row already stored
        ' for 0/1, so exactly one "restrict" row remains.
        Assert.Equal(1L, CLng(Sql("SELECT COUNT(*) FROM port_security WHERE violation_mode = 'restrict'")))
    End Sub

    ' 7 VLANs in vlan database and in configuration mode, VTP.
    <Fact>
    Public Sub VlansAndVtpAreConfigured()
        Console("SW1")
        ' vlan database and configuration mode both write VLANs to vlan_info. Names are read back
        ' by vlan_num, from either path.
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
        ' Removing a VLAN on this switch leaves the same number on another device (ref_dev 999).
        Sql("INSERT INTO vlan_info (vlan_num, vlan_name, ref_dev) VALUES (40, 'X', 999), (50, 'Y', 999)")
        ' VLAN 40 is removed from configuration mode and VLAN 50 from vlan database, so both
        ' removal paths are checked against the foreign rows.
        Lines("configure terminal", "vlan 40", "exit", "no vlan 40", "end", "vlan database", "vlan 50", "no vlan 50", "exit")
        Assert.Equal(2L, CLng(Sql("SELECT COUNT(*) FROM vlan_info WHERE ref_dev = 999")))
    End Sub

    ' 8 Spanning tree of VLAN 1 and of a port.
    <Fact>
    Public Sub SpanningTreeIsConfigured()
        Console("SW1")
        Lines("enable", "configure terminal", "spanning-tree vlan 1 priority 4096", "spanning-tree vlan 1 hello-time 3",
              "spanning-tree vlan 1 root primary diameter 4", "interface fa0/1", "spanning-tree port-priority 32", "end")
        ' The assertion compares both sides as Object, so the column must come back as an Integer.
        ' A Long holding 4096 would not be equal.
        Assert.Equal(4096, Sql("SELECT switch_priority FROM stp_info WHERE devname = ?", deviceused))
        Assert.Equal(3, Sql("SELECT hello_time FROM stp_info WHERE devname = ?", deviceused))
        Assert.Equal(4, Sql("SELECT diameter FROM stp_info WHERE devname = ?", deviceused))
        Lines("show spanning-tree vlan 1")
        Assert.Contains("4096", buffer1)
    End Sub

    ' 9, 10, 11 Static and dynamic routes, and the routing shows.
    <Fact>
    Public Sub RoutesAndRoutingProtocolsAreConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "interface fa0/0", "no shutdown", "exit", "interface serial 0/0", "no shutdown", "exit",
              "ip route 192.168.5.0 255.255.255.0 10.0.0.2", "do show ip route")
        Assert.Equal("192.168.5.0", Sql("SELECT dest_ipadd FROM staticroutedet"))
        ' Here the static route's next hop becomes the gateway of last resort, with its
        ' destination network as the target.
        Assert.Contains("Gateway of last resort is 10.0.0.2 to network 192.168.5.0", buffer1)
        ' An unrelated "no" command must leave staticroutedet untouched; only the matching "no ip
        ' route" removes the row.
        Lines("no banner motd")
        Assert.Equal(1L, Rows("staticroutedet"))
        Lines("no ip route 192.168.5.0 255.255.255.0 10.0.0.2")
        Assert.Equal(0L, Rows("staticroutedet"))
        Lines("router rip", "version 2", "network 10.0.0.0", "network 192.168.1.0", "redistribute static metric 2", "end")
        ' After router rip, the serial interface's nw_protocol holds "r". After RIP and EIGRP are
        ' removed further on, it reads "d".
        Assert.Equal("r", RouteIp("nw_protocol", "WAN Slot 0/Serial0"))
        Assert.Equal(1L, Rows("redist_tbl"))
        Lines("show ip route")
        Assert.Contains("C    192.168.1.0 is directly connected, FastEthernet0/0", buffer1)
        Assert.Contains("10.0.0.0 is directly connected, Serial0/0", buffer1)
        ' R2, across the serial line, learns R1's LAN from RIP.
        Console("R2")
        Lines("enable", "configure terminal", "interface serial 0/0", "no shutdown", "exit", "router rip", "network 10.0.0.0", "end",
              "show ip route")
        Assert.Matches("R +192\.168\.1\.0 +\[\d+/\d+\] via 10\.0\.0\.1, .*Serial0/0", buffer1)
        Console("R1")
        Lines("enable", "configure terminal", "router eigrp 10", "network 10.0.0.0", "redistribute rip metric 1500 100 255 1 1500", "exit")
        Assert.Equal(10, Sql("SELECT As_Num FROM eigrp_asnum"))
        Lines("router ospf 1", "network 10.0.0.0 0.0.0.3 area 0", "area 1 stub no-summary", "area 1 virtual-link 2.2.2.2",
              "exit", "router bgp 100", "network 192.168.1.0", "bgp default local-preference 150", "neighbor 10.0.0.2 remote-as 200")
        Assert.Equal("Neighbor ip doesn't match or check the AS number of this router", response)
        Lines("exit", "no router rip", "no router eigrp 10")
        Assert.Equal("d", RouteIp("nw_protocol", "WAN Slot 0/Serial0"))
        Assert.Equal(0L, Rows("eigrp_asnum"))
        ' These shows are checked only for being known, complete commands.
        Lines("end", "show ip protocols", "show ip ospf neighbor", "show ip eigrp topology", "show ip bgp summary")
    End Sub

    ' 12, 13 Ping and traceroute (IPv4, IPv6, MPLS), telnet and its sessions.
    <Fact>
    Public Sub PingTracerouteAndTelnetReachTheirRoutines()
        Console("R1")
        Lines("enable", "configure terminal", "interface fa0/0", "no shutdown", "end", "ping 192.168.1.10")
        ' Five "!" marks, a space and CRLF must precede the success line.
        Assert.Contains("!!!!! " & vbCrLf & "Success rate is 100 percent (5/5)", response)
        Lines("traceroute 192.168.1.10")
        Assert.Contains("Tracing route to  192.168.1.10 ", response)
        Lines("ping ipv6 ::1")
        Assert.Contains("64 bytes from ::1", response)
        ' An unknown host name is still a known command, and the refusal is in response.
        Lines("telnet R9")
        Assert.Equal("% Unrecognized host or address, or protocol not running.", response)
        Lines("show users", "show sessions")
        Assert.Contains("Conn", buffer1)
        ' resume is not a known command on this console.
        Typed("resume 1")
        Assert.False(cmdfnd)
    End Sub

    ' 14, 15 Saving the configuration, and the plain shows.
    <Fact>
    Public Sub ConfigurationIsSavedAndShown()
        Console("R1")
        Lines("enable", "configure terminal", "hostname R5", "end", "copy running-config startup-config")
        ' The running configuration is copied into the startup-config variable as text, so CStr is
        ' needed before Contains.
        Assert.Contains("hostname R5", CStr(Variable("startup-config")))
        Lines("erase startup-config")
        ' After erase, the variable holds the message text shown, and write memory then fills it
        ' again like copy.
        Assert.Equal("%% Non-volatile configuration memory is not present", Variable("startup-config"))
        Lines("write memory")
        Assert.Contains("hostname R5", CStr(Variable("startup-config")))
        ' Each show with a line of what it shows, for R1 and then for SW1.
        For Each s In {"show version|C2621XM Software", "show flash|c2621XM.bin", "show clock|" & Date.Now.ToString("dddd, d MMMM yyyy"),
                       "show interfaces|Serial0/0 is down , line protocol is down", "show interfaces serial 0/0|Hardware is PowerQUICC Serial",
                       "show controller serial 0/0|HD unit 0/0", "show cdp neighbors|Device ID      Local Intrfce",
                       "show protocols|FastEthernet0/0 is down , line protocol is down", "show arp|Internet   10.0.0.1          120",
                       "SW1|", "show version|WS-C2960S-24", "show interfaces|FastEthernet0/12 is down , line protocol is down",
                       "show mac-address-table|Total Mac Addresses for this criterion:0", "show vlan-membership|12        1         Static",
                       "show interfaces fastethernet 0/1 switchport|Name: Fa0/1"}
            ' Each entry is command|expected text. "SW1|" is a marker that switches the console to
            ' SW1 and enables, so entries after it run on the switch. The show clock entry is
            ' built once from Date.Now in the current culture's day and month names.
            If s = "SW1|" Then
                Console("SW1")
                Lines("enable")
            Else
                Lines(s.Split("|"c)(0))
                Assert.Contains(s.Split("|"c)(1), buffer1)
            End If
        Next
    End Sub

    ' 16 Standard, extended and named access lists, and their use on an interface.
    <Fact>
    Public Sub AccessListsAreConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "access-list 10 permit any", "access-list 10 deny host 192.168.1.10",
              "access-list 10 permit 192.168.2.0 0.0.0.255")
        ' Each "access-list 10" line adds a row to access_list, so three lines give three rows.
        Assert.Equal(3L, Rows("access_list"))
        Lines("access-list 101 permit tcp any any eq telnet", "access-list 101 deny ip host 192.168.1.10 192.168.2.0 0.0.0.255",
              "access-list 101 permit tcp 192.168.1.0 0.0.0.255 any eq 80")
        Assert.Equal(3L, Rows("Ext_Aclist"))
        Lines("access-list 102 permit ip any host 192.168.2.5", "access-list 102 permit ip host 192.168.1.10 host 192.168.2.5",
              "access-list 102 permit tcp 192.168.1.0 0.0.0.255 192.168.2.0 0.0.0.255 eq 80")
        ' In extended lists, "host X" is stored as the plain address in saddr or daddr, and "eq
        ' 80" as the integer dportno.
        Assert.Equal("192.168.2.5", Sql("SELECT daddr FROM Ext_Aclist WHERE acl_num = 102 AND saddr = '192.168.1.10'"))
        Assert.Equal(80, Sql("SELECT dportno FROM Ext_Aclist WHERE acl_num = 102 AND prot_type = 'tcp'"))
        Lines("ip access-list extended A1", "permit ip any any", "exit")
        Assert.Equal("A1", Sql("SELECT acl_name FROM Namd_Aclist"))
        ' The named list gets one row in Namd_Aclist and one detail row per entry; "permit ip any
        ' any" is the only entry.
        Assert.Equal(1L, Rows("Namd_Aclist_Det"))
        Lines("interface fa0/0", "ip access-group 10 in")
        ' The inbound list number sits in the routing-table row of the interface. "no ip
        ' access-group" sets it to -1, not Nothing.
        Assert.Equal(10, RouteIp("in_acl_num", "FastEthernet0/0"))
        Lines("no ip access-group 10 in", "exit", "no access-list 10", "end", "show access-list")
        Assert.Equal(-1, RouteIp("in_acl_num", "FastEthernet0/0"))
        Assert.Equal(0L, Rows("access_list"))
    End Sub

    ' 17 NAT pools, static and dynamic rules, inside and outside interfaces.
    <Fact>
    Public Sub NatIsConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "ip nat pool P1 200.1.1.1 200.1.1.10 netmask 255.255.255.0",
              "ip nat inside source static 192.168.1.10 200.1.1.20", "access-list 1 permit 192.168.1.0 0.0.0.255",
              "ip nat inside source list 1 pool P1", "interface fa0/0", "ip nat inside", "exit")
        Assert.Equal("P1", Sql("SELECT pool_name FROM nat_pool"))
        Assert.Equal("200.1.1.20", Sql("SELECT inside_global FROM nat_inout"))
        ' nat_inside_int comes back as a Boolean, so it is compared with True.
        Assert.Equal(True, RouteIp("nat_inside_int", "FastEthernet0/0"))
        Lines("no ip nat inside source static 192.168.1.10 200.1.1.20", "end", "show ip nat translations")
        ' Removing the static rule deletes its row from nat_inout.
        Assert.Equal(0L, Rows("nat_inout"))
    End Sub

    ' 18 DHCP server pools and a DHCP client interface.
    <Fact>
    Public Sub DhcpIsConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "service dhcp", "ip dhcp pool POOL1")
        Assert.Equal("(config-dhcp)#", prompt)
        ' "ip address dhcp" followed by its "no" form checks both are accepted. The pool's values
        ' are then read back by pool name.
        Lines("network 192.168.1.0 255.255.255.0", "default-router 192.168.1.1", "dns-server 192.168.1.2", "domain-name lab.local",
              "lease 7", "exit", "interface fa0/1", "ip address dhcp", "no ip address dhcp", "end", "clear ip dhcp binding *",
              "show ip dhcp binding")
        Assert.Equal("192.168.1.1", Sql("SELECT default_gate_addr FROM dhcp_info_tbl WHERE pool_name = 'POOL1'"))
        Assert.Equal("lab.local", Sql("SELECT domain_name FROM dhcp_info_tbl WHERE pool_name = 'POOL1'"))
    End Sub

    ' 19, 20 Frame Relay and ISDN.
    <Fact>
    Public Sub FrameRelayAndIsdnAreConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "isdn switch-type basic-ni1", "dialer-list 1 protocol ip permit",
              "interface serial 0/0", "encapsulation frame-relay", "frame-relay lmi-type ansi",
              "frame-relay map ip 10.0.0.2 102 broadcast", "end", "show frame-relay map")
        Assert.Equal("basic-ni1", Variable("isdn_switch_type"))
        Assert.Equal("permit", Variable("dlist_type"))
        ' Frame Relay encapsulation is stored as "framerelay", without the hyphen typed.
        Assert.Equal("framerelay", IntDet("encap_short", "WAN Slot 0/Serial0"))
        Assert.Equal("ansi", IntDet("lmi_type", "WAN Slot 0/Serial0"))
        Assert.Contains("dlci 102", buffer1)
        Lines("show frame-relay pvc", "show frame-relay lmi")
    End Sub

    ' 21 IPv6 addresses, static routes and the RIP, OSPF and EIGRP processes.
    <Fact>
    Public Sub Ipv6IsConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "ipv6 unicast-routing", "interface fa0/0", "ipv6 address 2001:db8::1/64",
              "ipv6 enable", "ipv6 rip R1 enable", "ipv6 ospf 1 area 0", "ipv6 eigrp 10", "exit")
        ' "ipv6 route" without arguments is found but incomplete, so it is checked with Typed and
        ' the flags instead of Lines.
        Typed("ipv6 route")
        Assert.True(cmdfnd And incompcmd And Not ambcmd, "ipv6 route")
        Assert.Equal("enable", Variable("unicast_routing"))
        ' The address is stored fully expanded: 2001:db8::1 becomes eight four-digit groups.
        Assert.Equal("2001:0db8:0000:0000:0000:0000:0000:0001", Sql("SELECT ip_fulladd FROM IPV_Info INNER JOIN " & rdevtble & " ON dev_no = ref WHERE dev_name = ? AND int_name = 'FastEthernet0/0'", deviceused))
        Lines("ipv6 router rip R1", "maximum-paths 4", "timers 10 30 30 60", "exit", "ipv6 router ospf 1", "router-id 1.1.1.1",
              "exit", "ipv6 router eigrp 10", "router-id 1.1.1.1", "no shutdown", "exit")
        Assert.Equal(4, Sql("SELECT maximum_path FROM IPV6_riprouter_info"))
        Lines("ipv6 route 2001:db8:5::/64 2001:db8::2", "ipv6 route ::/0 serial 0/0")
        ' Two routes, one by next-hop address and one by interface, give two rows. Removing the
        ' first leaves one.
        Assert.Equal(2L, Rows("ipv6_static_route"))
        Lines("no ipv6 route 2001:db8:5::/64 2001:db8::2", "end", "show ipv6 route", "show ipv6 interface brief",
              "show ipv6 interface fastethernet 0/0", "show ipv6 protocols")
        Assert.Equal(1L, Rows("ipv6_static_route"))
    End Sub

    ' 22, 23 MPLS and CEF, route maps.
    <Fact>
    Public Sub MplsAndRouteMapsAreConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "ip cef", "mpls label protocol ldp", "interface fa0/0", "no shutdown", "mpls ip", "exit")
        Assert.Equal("enable", Variable("ip_cef"))
        ' MPLS rows use the lowercase interface name "fastethernet0/0", and mplsen is a Boolean.
        Assert.Equal(True, Sql("SELECT mplsen FROM MPLS_prot_det WHERE interface_name = 'fastethernet0/0'"))
        Lines("route-map RM permit 10")
        Assert.Equal("(config-route-map)#", prompt)
        Lines("match ip address 10", "set metric 20", "end", "ping mpls ipv4 192.168.1.1")
        Assert.Contains("MPLS Echos", response)
        ' "set metric 20" is kept as the text "20" in rout_map_tbl.
        Assert.Equal("20", Sql("SELECT metric_set FROM rout_map_tbl WHERE routmap_name = 'RM'"))
        Lines("show mpls interfaces", "show route-map")
    End Sub

    ' 24, 25, 26 AAA and TACACS+, HSRP, site-to-site VPN.
    <Fact>
    Public Sub AaaHsrpAndVpnAreConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "aaa new-model", "aaa authentication login default group tacacs+ local",
              "tacacs-server host 192.168.1.9 key secret", "username bob privilege 15 secret pw1")
        Assert.Equal("192.168.1.9", Sql("SELECT tacacshost FROM aaaservtbl"))
        ' The privilege is read from the previlege column as an Integer.
        Assert.Equal(15, Sql("SELECT previlege FROM aaaservtbl"))
        Assert.Equal("bob", Variable("user_name"))
        Lines("interface fa0/0", "standby 1 ip 192.168.1.254", "standby 1 priority 110", "exit")
        Assert.Equal("192.168.1.254", Sql("SELECT standby_ip FROM tbl_hsrpinfo"))
        ' The second exit inside this list leaves global configuration, and access-list 101 then
        ' follows at "#". The crypto map below refers to it.
        Lines("crypto isakmp policy 10", "encryption aes", "hash sha", "exit", "crypto isakmp key KEY1 address 10.0.0.2",
              "crypto ipsec transform-set TS esp-aes esp-sha-hmac", "exit", "access-list 101 permit ip any any",
              "crypto map MAP1 10 ipsec-isakmp", "set peer 10.0.0.2", "set transform-set TS", "match address 101", "end")
        Assert.Equal("aes", Sql("SELECT crypto_encryption FROM tbl_vpninfo"))
        Assert.Equal("10.0.0.2", Sql("SELECT peer_add FROM tbl_vpncryptomap_info WHERE map_name = 'MAP1'"))
        Lines("show crypto map", "show standby brief")
        ' Alone in group 1 and not set to preempt: no P flag, and the state is Active.
        Assert.Contains("1   110     Active     Local", buffer1)
        Lines("show tacacs")
    End Sub

    ' 27, 28, 29, 30, 31 Host names, password rules, syslog, NTP, clearing the ARP cache and debug.
    <Fact>
    Public Sub HostsPasswordRulesLoggingAndNtpAreConfigured()
        Console("R1")
        Lines("enable", "configure terminal", "ip host R2 10.9.9.9")
        ' An ip host entry is checked against the network: an address no device has, or a name
        ' that does not match the address's device, is refused with these messages.
        Assert.Equal("Host device is not configured with this ip address", response)
        Lines("ip host R9 10.0.0.2")
        Assert.Equal("Host name doesnot match, please check", response)
        Lines("ip host R2 10.0.0.2")
        Assert.Equal("10.0.0.2", Sql("SELECT IPAddress FROM host_table WHERE host_name = 'R2'"))
        Lines("service password-encryption", "security passwords min-length 8", "enable secret short")
        ' With the minimum length set to 8, the five-letter "short" is refused. The ten-letter
        ' "longenough" is accepted next.
        Assert.Contains("Password too short", response)
        Lines("enable secret longenough")
        Assert.DoesNotContain("failed", response)
        Lines("no security passwords min-length", "logging 192.168.1.50", "logging trap warning", "ntp server 192.168.1.60", "end",
              "clear arp-cache", "debug ip rip", "show logging", "show ntp associations", "show hosts")
        ' service password-encryption is stored as a Boolean in tbl_passwd_limit. It is read only
        ' after the whole batch, so the later "no security passwords min-length" is shown not to
        ' clear it.
        Assert.Equal(True, Sql("SELECT secpass_encryption FROM tbl_passwd_limit"))
        Assert.Equal("192.168.1.50", Sql("SELECT syslog_host FROM syslog_info"))
        Assert.Equal("192.168.1.60", Sql("SELECT ntp_server FROM tbl_ntp"))
    End Sub
End Class
