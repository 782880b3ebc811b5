Imports System.Windows.Forms

' The console window opened from the main window on the default network, as a user types into
' it: each line through the window's own Enter, Tab and "?" handling.
Public Class ConsoleTests
    ' A line typed into the console's text box, then Enter, as the box hands its keys to the form.
    Friend Shared Sub Type(frm As frmconsole, text As String)
        ' The text is placed in the box first and Enter is raised only then, so the form's Enter
        ' handling reads the whole line at once. GuiTests.Raise calls the box's OnKeyDown by name,
        ' which is the method Windows Forms calls for a key press.
        frm.txtinput.Text = text
        GuiTests.Raise(frm.txtinput, "OnKeyDown", New KeyEventArgs(Keys.Enter))
    End Sub

    ''' <summary>
    ''' Runs one console session on member 0, from user mode through configuration and back. It then
    ''' checks the show output, the error answers, and Tab and "?" help. Last, it checks that
    ''' closing the console gives the main window its buttons back.
    ''' </summary>
    <Fact>
    Public Sub ConsoleConfiguresARouterAndAnswersEveryFlag()
        Dim main = GuiTests.OpenMain()
        main.cbocomumember.SelectedIndex = 0
        main.butconsole.PerformClick()
        ' Or is a bitwise Or of two Booleans here, so the assertion holds only when both the
        ' configure button and trdevconf are disabled while the console is open.
        Assert.False(main.butconfigure.Enabled Or main.trdevconf.Enabled)
        ' strconsoleres1 is emptied before the session, so whatever the later Contains check finds
        ' in it was added by the lines typed here.
        strconsoleres1 = ""
        Dim frm = GuiTests.Open(Of frmconsole)()
        Assert.Equal("R1>", frm.lblprompt.Text)
        ' The prompt starts as R1> and must read R7# afterwards. hostname renames the prompt at
        ' once, and end goes from interface configuration straight back to privileged mode.
        For Each line In {"enable", "configure terminal", "hostname R7", "interface fastethernet 0/0",
                          "ip address 192.168.5.1 255.255.255.0", "no shutdown", "end"}
            Type(frm, line)
        Next
        Assert.Equal("R7#", frm.lblprompt.Text)
        ' Spaces between the words count as one.
        Type(frm, "show   running-config")
        ' Both the new hostname and the interface address set above must appear in the running
        ' configuration.
        Assert.Contains("hostname R7", frm.txtoutput.Text)
        Assert.Contains("ip address 192.168.5.1 255.255.255.0", frm.txtoutput.Text)
        ' strconsoleres1 keeps each line with the prompt it was typed at. So the hostname command
        ' is recorded under R1(config)#, even though the prompt changed right after it.
        Assert.Contains("R1(config)#hostname R7", strconsoleres1)
        Type(frm, "show ip interface brief")
        ' The pattern expects the interface name, spaces, the address, and then both status
        ' columns reading up, which needs the earlier no shutdown.
        Assert.Matches("FastEthernet0/0 +192\.168\.5\.1 .* up +up", frm.txtoutput.Text)
        Type(frm, "show history")
        ' History lists the commands one per line in typing order, so configure terminal is
        ' immediately followed by hostname R7.
        Assert.Contains("configure terminal" & vbCrLf & "hostname R7", frm.txtoutput.Text)

        ' A wrong or extra word, a bad value, a missing argument, an ambiguous prefix: what each line answers.
        Dim invalid = "% Invalid input detected at '^' marker."
        ' Each entry is the typed line, a bar, and the one-line answer expected; an empty answer
        ' after the bar means the line prints nothing. The entries run in order: configure
        ' terminal and interface lead into the two ip address cases, which are answered in
        ' interface mode, and end leaves that mode again.
        For Each pair In {"shw run|" & invalid, "show version extra|" & invalid, "ping|% Incomplete command.",
                          "c|% Ambiguous command:  ""c""", "sh i|% Ambiguous command:  ""sh i""",
                          "configure terminal|Enter configuration commands, one per line.  End with CNTL/Z.", "hostname R#9|" & invalid,
                          "interface fastethernet 0/0|", "ip address 192.168.5.300 255.255.255.0|" & invalid,
                          "ip address|% Incomplete command.", "end|"}
            Dim line = pair.Split("|"c)
            Type(frm, line(0))
            ' The output must end with the "#" of the prompt, the echoed line and a line break,
            ' then the answer and its own line break when there is one. For "ping" the tail is
            ' "#ping", CrLf, "% Incomplete command.", CrLf; for "end" it is just "#end" and CrLf.
            ' The prompt ends in "#" both in privileged and in configuration mode.
            Assert.EndsWith("#" & line(0) & vbCrLf & If(line(1) = "", "", line(1) & vbCrLf), frm.txtoutput.Text)
        Next

        ' Tab completes the only command that starts with "sh" and leaves a space after it, unlike
        ' "sh i" above, which has more than one match.
        frm.txtinput.Text = "sh"
        GuiTests.Raise(frm.txtinput, "OnKeyDown", New KeyEventArgs(Keys.Tab))
        Assert.Equal("show ", frm.txtinput.Text)
        ' "?" arrives through OnKeyPress, not Enter. The output echoes the line with the "?" after
        ' the prompt, prints Possible completions, and lists the choices one per line,
        ' running-config among them padded with spaces.
        GuiTests.Raise(frm.txtinput, "OnKeyPress", New KeyPressEventArgs("?"c))
        Assert.Matches("R7#show \?\r\nPossible completions\r\n(.*\r\n)*running-config +\r\n", frm.txtoutput.Text)
        Type(frm, "configure terminal")
        ' In configuration mode, "?" after the interface type lists the slot, port and
        ' sub-interface number pattern that the command takes.
        frm.txtinput.Text = "interface fastethernet "
        GuiTests.Raise(frm.txtinput, "OnKeyPress", New KeyPressEventArgs("?"c))
        Assert.Contains("<SLOT_NUMBER1>/<PORT_NUMBER1>.<SUBINT_NUM1> ", frm.txtoutput.Text)

        ' Closing clears gblnconsole, but the configure button comes back only once the main
        ' window is activated again. That is why OnActivated is raised before the button is
        ' checked.
        frm.Close()
        Assert.False(gblnconsole)
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
        Assert.True(main.butconfigure.Enabled)
        main.Close()
    End Sub

    <Fact>
    Public Sub TelnetAsksForTheVtyPasswordOfTheFarRouter()
        Dim main = GuiTests.OpenMain()
        For Each member In {1, 0}
            main.cbocomumember.SelectedIndex = member
            main.butconsole.PerformClick()
            Dim frm = GuiTests.Open(Of frmconsole)()
            For Each line In {"enable", "configure terminal", "interface serial 0/0", "no shutdown", "exit", "line vty 0 4", "password cisco", "end"}
                Type(frm, line)
            Next
            If member = 0 Then
                Type(frm, "telnet 10.0.0.2")
                Assert.Equal("password:", frm.lblprompt.Text)
                Type(frm, "wrong")
                Assert.EndsWith("% Bad passwords" & vbCrLf, frm.txtoutput.Text)
                Type(frm, "cisco")
                Assert.Equal("R2#", frm.lblprompt.Text)
            End If
            frm.Close()
        Next
        main.Close()
    End Sub

    <Fact>
    Public Sub PingGoesFromR1AndFromPc1AcrossR1ToR2()
        Dim main = GuiTests.OpenMain()
        RunOn(main, 1, "enable", "configure terminal", "interface serial 0/0", "no shutdown", "exit", "interface fastethernet 0/0",
              "no shutdown", "exit", "ip route 192.168.1.0 255.255.255.0 10.0.0.1")
        Dim r1 = RunOn(main, 0, "enable", "configure terminal", "interface fastethernet 0/0", "no shutdown", "exit", "interface serial 0/0",
                       "no shutdown", "exit", "ip route 192.168.2.0 255.255.255.0 10.0.0.2", "end", "ping 172.31.9.1", "ping 10.0.0.2")
        Assert.Contains("R1#ping 172.31.9.1" & vbCrLf & "Trying 172.31.9.1" & vbCrLf & "% Destination unreachable; gateway or host down", r1)
        ' The success line includes its line break, and EndsWith requires it to be the last thing
        ' shown.
        Dim success = "Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms" & vbCrLf
        Assert.EndsWith(success, r1)
        Assert.EndsWith(success, RunOn(main, 4, "ping 192.168.2.1"))
        main.Close()
    End Sub

    <Fact>
    Public Sub Ipv6PingGoesFromR1AcrossR2ByAStaticRouteAndByOspf()
        ' With OSPFv3 on the three routers, R1 reaches R3's LAN through R2's two other interfaces. With
        ' R2's serial 0/1 and R3's serial 0/0 in area 1, R2's LAN (area 0, listed first) lets neither
        ' serial 0/1 nor R3's LAN behind it through.
        For Each area In {0, 1}
            Dim main = GuiTests.OpenMain()
            ' Member 2 gets serial and LAN addresses. Member 1 gets three interfaces and a static
            ' route to member 2's LAN through member 2's serial, and member 0 a default route to
            ' member 1. OSPF is added only afterwards, so the first ping tests the static routes
            ' alone.
            RunOn(main, 2, "enable", "configure terminal", "ipv6 unicast-routing", "interface serial 0/0", "no shutdown", "ipv6 address 2001:db8:2::2/64",
                  "exit", "interface fastethernet 0/0", "no shutdown", "ipv6 address 2001:db8:3::1/64", "end")
            RunOn(main, 1, "enable", "configure terminal", "ipv6 unicast-routing", "interface fastethernet 0/0", "no shutdown", "ipv6 address 2001:db8:4::1/64",
                  "exit", "interface serial 0/0", "no shutdown", "ipv6 address 2001:db8:1::2/64", "exit", "interface serial 0/1", "no shutdown",
                  "ipv6 address 2001:db8:2::1/64", "exit", "ipv6 route 2001:db8:3::/64 2001:db8:2::2")
            Dim r1 = RunOn(main, 0, "enable", "configure terminal", "ipv6 unicast-routing", "interface serial 0/0", "no shutdown", "ipv6 address 2001:db8:1::1/64",
                           "exit", "ipv6 route ::/0 2001:db8:1::2", "end", "ping ipv6 2001:db8:3:0:0:0:0:5")
            ' R2's static route leads to R3, which does not hold the address.
            Assert.EndsWith("Trying 2001:0db8:0003:0000:0000:0000:0000:0005" & vbCrLf & "% Destination unreachable; gateway or host down" & vbCrLf, r1)
            For Each member In {2, 1, 0}
                ' Member 1 runs OSPF on all three interfaces, member 2 on serial 0/0 and
                ' fastethernet 0/0, member 0 on serial 0/0 only.
                Dim ifaces = If(member = 1, {"fastethernet 0/0", "serial 0/0", "serial 0/1"}, If(member = 2, {"serial 0/0", "fastethernet 0/0"}, {"serial 0/0"}))
                RunOn(main, member, {"enable", "configure terminal", "ipv6 router ospf 1", "router-id " & (member + 1) & ".0.0.1", "exit"}.Concat(
                      ifaces.SelectMany(Function(i) {"interface " & i, "ipv6 ospf 1 area " & If((member = 1 And i = "serial 0/1") Or (member = 2 And i = "serial 0/0"), area, 0), "exit"})).ToArray())
            Next
            ' Each RunOn opens a new console, which is why every ping is preceded by enable.
            If area = 0 Then
                Assert.EndsWith("Success rate is 100 percent (5/5), round-trip min/avg/max = 6/6/6 ms" & vbCrLf, RunOn(main, 0, "enable", "ping ipv6 2001:db8:3:0:0:0:0:1"))
            Else
                For Each address In {"2001:db8:2:0:0:0:0:1", "2001:db8:3:0:0:0:0:1"}
                    Assert.EndsWith("% Destination unreachable; gateway or host down" & vbCrLf, RunOn(main, 0, "enable", "ping ipv6 " & address))
                Next
            End If
            main.Close()
        Next
    End Sub

    <Fact>
    Public Sub ShowCommandsAnswerCefMplsDhcpBgpAndIpv6()
        Dim main = GuiTests.OpenMain()
        ' Member 0 gets CEF, MPLS with LDP, OSPFv3, BGP 100 and a DHCP pool. Its lines stop inside
        ' the DHCP pool without end, yet its later console still shows these settings.
        RunOn(main, 0, "enable", "configure terminal", "ip cef", "interface serial 0/0", "no shutdown", "mpls ip", "mpls label protocol ldp",
              "ipv6 address 2001:db8:1::1/64", "ipv6 ospf 1 area 0", "exit", "ipv6 router ospf 1", "router-id 1.1.1.1", "exit",
              "router bgp 100", "network 10.0.0.0", "exit", "service dhcp", "ip dhcp pool P1", "network 192.168.1.0 255.255.255.0")
        ' show mpls interfaces is the last command, so its row for serial0/0 must be the final
        ' output line.
        Assert.EndsWith("serial0/0             Yes         No        Yes" & vbCrLf,
                        RunOn(main, 2, "enable", "configure terminal", "ip cef", "interface serial 0/0", "mpls ip", "end", "show mpls interfaces"))
        Dim r2 = RunOn(main, 1, "enable", "configure terminal", "ip cef", "interface fastethernet 0/0", "no shutdown", "exit",
                       "interface serial 0/1", "mpls ip", "mpls label protocol ldp", "exit", "interface serial 0/0", "no shutdown", "mpls ip",
                       "mpls label protocol ldp", "ipv6 address 2001:db8:1::2/64", "ipv6 ospf 1 area 0", "exit", "ipv6 router ospf 1",
                       "router-id 2.2.2.2", "exit", "router bgp 200", "network 10.0.0.0", "network 192.168.2.0", "end", "show mpls ldp neighbor",
                       "show ipv6 ospf")
        ' Member 1's LDP neighbour is member 0's serial address, and its local identifier is its
        ' own LAN address.
        Assert.Contains("Peer LDP Ident: 10.0.0.1:0;  Local LDP Ident 192.168.2.1:0", r2)
        Assert.Contains("Routing Process ""ospfv3 1"" with ID 2.2.2.2", r2)
        Dim r1 = RunOn(main, 0, "enable", "show ip cef", "show ip route", "show ip dhcp binding", "show running-config", "show ipv6 ospf")
        ' The first CEF table entry follows the echoed command directly.
        Assert.Contains("R1#show ip cef" & vbCrLf & "10.0.0.4              10.0.0.2              Serial0/0", r1)
        Assert.Contains("B         192.168.2.0       [110/324] via 10.0.0.2, 00:00:08, Serial0/0", r1)
        Assert.Contains("R1#show ip dhcp binding" & vbCrLf & "IP Address        Hardware Address  Lease expiration  Type", r1)
        ' The running configuration writes the IPv4 mask on its own "mask address" line and the
        ' IPv6 address in full eight-group form.
        Assert.Contains("interface Serial0/0" & vbCrLf & "ip address 10.0.0.1" & vbCrLf & "mask address 255.255.255.252" & vbCrLf &
                        "ipv6 address 2001:0db8:0001:0000:0000:0000:0000:0001", r1)
        Assert.Contains("Routing Process ""ospfv3 1"" with ID 1.1.1.1", r1)
        main.Close()
    End Sub

    <Fact>
    Public Sub DefaultRouteIsTheGatewayOfLastResortAndAPortGoesBackToVlan1()
        Dim main = GuiTests.OpenMain()
        Assert.Contains(" Gateway of last resort is 10.0.0.2 to network 0.0.0.0 ",
                        RunOn(main, 0, "enable", "configure terminal", "ip route 0.0.0.0 0.0.0.0 10.0.0.2", "end", "show ip route"))
        ' Member 3 moves fastethernet 0/2 into VLAN 5 and back into VLAN 1. show vlan then lists
        ' it again among the default VLAN's ports, each port followed by a comma.
        Dim sw1 = RunOn(main, 3, "enable", "configure terminal", "vlan 5", "exit", "interface fastethernet 0/2", "switchport access vlan 5",
                        "switchport access vlan 1", "end", "show vlan")
        Assert.Contains("1     default                             active  fa0/1,fa0/2,fa0/3,fa0/4," & vbCrLf, sw1)
        main.Close()
    End Sub

    <Fact>
    Public Sub ClassBRoutesAreGroupedByTheirFirstTwoOctets()
        Dim main = GuiTests.OpenMain()
        ' Both networks are class B, so each /24 is listed under its 172.x.0.0 network as a single
        ' subnet.
        Dim r1 = RunOn(main, 0, "enable", "configure terminal", "interface fastethernet 0/0", "ip address 172.16.1.1 255.255.255.0",
                       "no shutdown", "exit", "interface serial 0/0", "ip address 172.20.1.1 255.255.255.0", "no shutdown", "exit",
                       "router rip", "network 172.16.1.0", "network 172.20.1.0", "end", "show ip route")
        Assert.Contains("172.16.0.0 is subnetted, 1 subnets", r1)
        Assert.Contains("172.20.0.0 is subnetted, 1 subnets", r1)
        main.Close()
    End Sub

    ' The console of a member of the main window: the lines typed into it, then what it shows.
    Private Shared Function RunOn(main As frmciscocp, member As Integer, ParamArray lines() As String) As String
        ' The member must be selected before the console button is clicked, as the console opens
        ' on the selected device.
        main.cbocomumember.SelectedIndex = member
        main.butconsole.PerformClick()
        Dim frm = GuiTests.Open(Of frmconsole)()
        For Each line In lines
            ConsoleTests.Type(frm, line)
        Next
        ' The output is read before Close. It holds the echoes and answers of every line typed,
        ' which callers check with Contains and EndsWith.
        Dim shown = frm.txtoutput.Text
        frm.Close()
        Return shown
    End Function
End Class
