Imports System.Reflection
Imports System.Windows.Forms

' The configuration GUI (003) driven through its main window, on the default network that its
' Load reads from the program folder (R1-R2-R3 in a line, SW1 joining R1 and PC1).
Public Class GuiTests
    Implements IDisposable
    ''' <summary>
    ''' Gathers the text of every exception routed to Application.ThreadException, so tests can end
    ''' with Assert.Empty(errors) instead of losing failures that happen inside handlers.
    ''' </summary>
    Private ReadOnly errors As New List(Of String)
    ''' <summary>
    ''' The handler is kept in a field because RemoveHandler must receive the same delegate
    ''' instance. A lambda written again in Dispose would not match, and the handler would stay
    ''' attached.
    ''' </summary>
    Private ReadOnly onerror As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception.ToString())

    Public Sub New()
        ' Mono hands an exception of an event handler (Load, Click...) to ThreadException.
        AddHandler Application.ThreadException, onerror
    End Sub

    ''' <summary>
    ''' Resets the shared flags and closes every form, copying the form list first as in FormsTests.
    ''' It then detaches the handler so exceptions from later tests do not land in this instance's
    ''' list.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        blnisfrunning = False : blnbutendis = False : gblnconsole = False
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close() : f.Dispose()
        Next
        RemoveHandler Application.ThreadException, onerror
    End Sub

    <Fact>
    Public Sub MainWindowShowsTheNetworkAndOpensEachTaskWithTheTreeLocked()
        Dim main = OpenMain()
        Assert.Equal(Date.Now.ToString("dddd, MMMM dd, yyyy"), main.lbldate.Text)
        ' The time label is not filled by the time Show returns. The loop pumps messages for up to
        ' three seconds until the label has text, then asserts on it.
        Dim waited = Date.Now
        Do While main.lbltime.Text = "" And Date.Now < waited.AddSeconds(3)
            Application.DoEvents()
        Loop
        Assert.NotEqual("", main.lbltime.Text)
        ' This is the default network's device order, which later indexes rely on (0 is R1, 3 is
        ' SW1, 4 is PC1).
        Assert.Equal({"R1", "R2", "R3", "SW1", "PC1"}, main.cbocomumember.Items.Cast(Of String)())
        ' The task tree stays disabled until Configure is pressed.
        Assert.False(main.trdevconf.Enabled)

        ' The chosen host name becomes the device in use, with its kind and its first prompt.
        main.cbocomumember.SelectedIndex = 4
        ' Choosing PC1 gives kind 3 and the prompt ":". Choosing SW1 below gives kind 2 and ">".
        Assert.Equal({"PC1", "PC1", "3", ":"}, {deviceused, device, CStr(dev_used_ind), prompt})
        main.cbocomumember.SelectedIndex = 3
        Assert.Equal({"SW1", "2", ">"}, {deviceused, CStr(dev_used_ind), prompt})
        ' Activated refills the list and puts back the device in use.
        Raise(main, "OnActivated", EventArgs.Empty)
        Assert.Equal({"SW1", "SW1"}, {main.cbocomumember.Text, deviceused})

        main.cbocomumember.SelectedIndex = 0
        main.butconfigure.PerformClick()
        ' Configure unlocks both the navigation panel and the tree and keeps the chosen device in
        ' use.
        Assert.True(main.navpanel1.Enabled And main.trdevconf.Enabled)
        Assert.Equal("R1", deviceused)

        Dim tasks = {"Interface and Connections", "Static Routing", "Dynamic Routing", "Ping and Traceroute",
                     "IOS show commands", "Router Options", "User Accounts/View", "VTY", "DHCP Pools",
                     "DHCP Bindings", "ACL Editor", "MPLS", "Default Routing", "Frame-Relay Configuration",
                     "Basic NAT", "Switch Fundamentals", "STP", "VLAN Database", "Route Redistribution",
                     "IPV6 Configuration", "RIP", "EIGRP", "OSPF", "HSRP", "Site-to-Site VPN"}
        Dim opened As New List(Of String)
        For Each task In tasks
            ' Takes a snapshot of the open forms before the click. Except then leaves only the
            ' window the click opened, and Single fails if the click opened none or more than one.
            Dim before = Application.OpenForms.Cast(Of Form)().ToList()
            ClickNode(main, task)
            Dim frm = Application.OpenForms.Cast(Of Form)().Except(before).Single()
            opened.Add(frm.Name)
            ' While a task window is open, both the tree and Configure stay locked.
            Assert.False(main.trdevconf.Enabled Or main.butconfigure.Enabled)
            If opened.Count = 1 Then
                ' Exit is refused while a task window is open.
                main.butexit.PerformClick()
                Assert.False(main.IsDisposed)
            End If
            frm.Close()
            ' Closing the task does not unlock the main window by itself; the unlock happens when
            ' Activated is raised. The task text is the assert message, so a failure names the
            ' task.
            Raise(main, "OnActivated", EventArgs.Empty)
            Assert.True(main.trdevconf.Enabled And main.butconfigure.Enabled, task)
        Next
        ' The order follows the tasks list. Several tasks share frmadditionaltask, so it appears
        ' more than once.
        Assert.Equal({"frminterfacesandconnections", "frmrouting", "frmdynamicrouting", "frmtestconnectivity",
                      "frmiosshowcommands", "frmadditionaltask", "frmadditionaltask", "frmadditionaltask",
                      "frmdhcppools", "frmdhcpbindings", "frmadditionaltask", "frmadditionaltask",
                      "frmdefaultroute", "frmframerelayconf", "frmNATConfiguration", "frmswitchfundamentals",
                      "frmstpconfiguration", "frmvlanconfiguration", "frmrouteredistribution",
                      "frmipv6configuration", "frmipv6ripconfiguration", "frmipv6eigrpconfiguration",
                      "frmipv6ospfconfiguration", "Frmhsrpconfiguration", "frmvpnwizard1"}, opened)
        Assert.Empty(errors)

        ' With no task window open, Exit now closes and disposes the main window.
        main.butexit.PerformClick()
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub DefaultRoutingEndsInTheDeliveryWindowWhichReleasesTheMainWindow()
        Dim main = OpenMain()
        main.butconfigure.PerformClick()
        ClickNode(main, "Default Routing")
        Dim route = Open(Of frmdefaultroute)()
        route.txtipadd1.Text = "10" : route.txtipadd2.Text = "0" : route.txtipadd3.Text = "0" : route.txtipadd4.Text = "2"
        route.butnext.PerformClick()
        Assert.Equal("ip route 0.0.0.0 0.0.0.0 10.0.0.2", query_rec)
        Dim summary = Open(Of frminterfacesummary)()
        Assert.Contains("Forwarding IP address (Exit interface)10.0.0.2", summary.txtsummary.Text)

        summary.butfinish.PerformClick()
        Dim comdel = Open(Of frmcomdel)()
        Assert.Equal("Preparing commands for delivery " & vbCrLf & "Submitting commands" & vbCrLf & "Configuration delivered to router", comdel.txtcomdel.Text)
        Raise(main, "OnActivated", EventArgs.Empty)
        ' While the delivery window is open, Activated keeps the tree locked.
        Assert.False(main.trdevconf.Enabled)

        comdel.butok.PerformClick()
        Assert.True(comdel.IsDisposed)
        Raise(main, "OnActivated", EventArgs.Empty)
        ' Once OK has disposed the delivery window, the next Activated unlocks the tree.
        Assert.True(main.trdevconf.Enabled)
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub UserAccountRefusesPasswordsThatDifferThenSendsTheUser()
        Dim main = OpenMain()
        main.butconfigure.PerformClick()
        ClickNode(main, "User Accounts/View")
        Dim task = Open(Of frmadditionaltask)()
        task.butadd.PerformClick()
        ' Add raises blnbutendis while the account dialog is open. It is cleared again once the
        ' dialog finishes.
        Assert.True(blnbutendis)
        Dim user = Open(Of frmadduseraccount)()
        user.txtusername.Text = "admin"
        user.txtnewpassword.Text = "cisco1"
        user.txtconfirmpassword.Text = "cisco2"
        user.cboprevlevel.SelectedItem = "15"
        ' query_rec is cleared first, so the check below proves that mismatched passwords sent
        ' nothing.
        query_rec = ""
        Assert.Equal({"Newpassword and confirm password must be same"}, Answering(Sub() user.butok.PerformClick()))
        Assert.Equal("", query_rec)
        Assert.False(user.IsDisposed)
        ' While the dialog is open its opener refuses to close.
        task.butclose.PerformClick()
        Assert.False(task.IsDisposed)

        user.txtconfirmpassword.Text = "cisco1"
        Assert.Empty(Answering(Sub() user.butok.PerformClick()))
        ' With matching passwords, the command is built from the name, the level and the password.
        ' The dialog closes, and the name and password are stored for R1.
        Assert.Equal("username admin privilege 15 secret cisco1", query_rec)
        Assert.True(user.IsDisposed)
        Assert.Equal({"admin", "cisco1"}, {Sql("select R1 from routervariables where Config_Variable='user_name'"), Sql("select R1 from routervariables where Config_Variable='user_pass'")})
        Assert.False(blnbutendis)
        ' Back on top, the list frees Add and Edit again.
        Raise(task, "OnActivated", EventArgs.Empty)
        Assert.True(task.butadd.Enabled And task.butedit.Enabled)
        task.butclose.PerformClick()
        Assert.True(task.IsDisposed)
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub AclIsAssociatedWithAnInterfaceOutbound()
        Dim main = OpenMain()
        main.butconfigure.PerformClick()
        ClickNode(main, "ACL Editor")
        Open(Of frmadditionaltask)().butadd.PerformClick()
        Dim rule = Open(Of frmaclrule)()
        rule.cboacltype.SelectedItem = "Standard Rule"
        rule.txtaclnumname.Text = "10"
        rule.butassociate.PerformClick()
        ' Associate disables Add on the rule window until that window is activated again.
        Assert.False(rule.butadd.Enabled)
        Dim assoc = Open(Of frmaclassociateinterface)()
        Assert.Equal({"FastEthernet0/0", "FastEthernet0/1", "Serial0/0", "Serial0/1"}, assoc.cbointerfacetype.Items.Cast(Of String)())
        assoc.cbointerfacetype.SelectedItem = "Serial0/0"
        assoc.rdooutbound.Checked = True
        ' The message texts are kept only to serve as the failure message if the dialog did not
        ' close.
        Dim msgs = Answering(Sub() assoc.butok.PerformClick())
        Assert.Equal("ip access-group 10 out", query_rec)
        Assert.Equal("(config-if)#", prompt)
        Assert.True(assoc.IsDisposed, String.Join(" ", msgs))
        ' The ACL number is stored in route_ip against the interface under its stored name, which
        ' differs from the name shown in the list.
        Assert.Equal(10, Sql("select out_acl_num from route_ip where ref=1 and int_name='WAN Slot 0/Serial0'"))
        Assert.False(blnbutendis)
        Raise(rule, "OnActivated", EventArgs.Empty)
        Assert.True(rule.butadd.Enabled)
        ' An extended rule between two networks keeps its destination port.
        Dim entry As frmaddaclruleentry = Nothing
        Dim octets = Sub(box As String, address As String)
                         For i = 1 To 4
                             entry.Controls.Find(box & i, True)(0).Text = address.Split("."c)(i - 1)
                         Next
                     End Sub
        rule.cboacltype.SelectedItem = "Extended Rule"
        rule.txtaclnumname.Text = "110"
        rule.butadd.PerformClick()
        entry = Open(Of frmaddaclruleentry)()
        entry.cboaction.SelectedItem = "permit"
        entry.rdotcp.Checked = True
        entry.cbosourcetype.SelectedItem = "A Network"
        entry.cbodesttype.SelectedItem = "A Network"
        octets("txtsipadd", "192.168.1.0") : octets("txtswmask", "0.0.0.255")
        octets("txtdipadd", "192.168.2.0") : octets("txtdwmask", "0.0.0.255")
        entry.cbodestportnum.SelectedItem = "="
        entry.cbodestporttype.SelectedItem = "telnet"
        Answering(Sub() entry.butok.PerformClick())
        ' Choosing telnet with = is stored as destination port 23.
        Assert.Equal(23, Sql("select dportno from Ext_Aclist where acl_num=110"))
        ' Any source to one host without ports has no command of its own: a message, and nothing is sent.
        Raise(rule, "OnActivated", EventArgs.Empty)
        rule.butadd.PerformClick()
        entry = Open(Of frmaddaclruleentry)()
        entry.cboaction.SelectedItem = "permit"
        entry.rdotcp.Checked = True
        entry.cbosourcetype.SelectedItem = "Any IP Address"
        entry.cbodesttype.SelectedItem = "IP Address"
        octets("txtdipadd", "192.168.2.5")
        ' query_rec is cleared so the check after the refusal shows that no command was prepared.
        query_rec = ""
        Assert.Equal({"This combination of source, destination and ports is not supported"}, Answering(Sub() entry.butok.PerformClick()))
        Assert.Equal("", query_rec)
        ' A standard deny rule with a wildcard, edited, leaves only the edited rule.
        Raise(rule, "OnActivated", EventArgs.Empty)
        rule.cboacltype.SelectedItem = "Standard Rule"
        rule.txtaclnumname.Text = "10"
        For Each mask In {"255", "127"}
            If mask = "255" Then rule.butadd.PerformClick() Else rule.butedit.PerformClick()
            entry = Open(Of frmaddaclruleentry)()
            entry.cboaction.SelectedItem = "deny"
            entry.cbosourcetype.SelectedItem = "A Network"
            octets("txtsipadd", "192.168.3.0") : octets("txtswmask", "0.0.0." & mask)
            Answering(Sub() entry.butok.PerformClick())
            Raise(rule, "OnActivated", EventArgs.Empty)
            rule.lstruleentry.SelectedItem = "access-list 10 deny 192.168.3.0 0.0.0." & mask
        Next
        ' The 1L is a Long because the count query returns a Long.
        Assert.Equal(1L, Sql("select count(*) from access_list where ip='192.168.3.0'"))
        Assert.Empty(errors)
    End Sub

    ' A fresh database and the main window as the program shows it, its Load run.
    Friend Shared Function OpenMain() As frmciscocp
        ' Rebuilds the database before the main window is created. gstrpath points at the test
        ' output folder, which Load reads the network from.
        TestDb.Fresh()
        gstrpath = AppDomain.CurrentDomain.BaseDirectory
        Dim main As New frmciscocp
        main.Show()
        ' Pumps the messages queued by Show before the window is used.
        Application.DoEvents()
        Return main
    End Function

    Friend Shared Function Open(Of T As Form)() As T
        ' Pumps pending messages so a window opened by the last click is shown. Single then
        ' requires exactly one open form of type T.
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ' A click on the task of the tree, as the TreeView reports it.
    Friend Shared Sub ClickNode(main As frmciscocp, text As String)
        ' Only the second level of the tree is searched, meaning the children of each root node.
        ' Single fails if the text is missing or appears under two parents.
        Dim node = main.trdevconf.Nodes.Cast(Of TreeNode)().SelectMany(Function(p) p.Nodes.Cast(Of TreeNode)()).Single(Function(n) n.Text = text)
        ' The event reports a single left click at 0,0 on the found node.
        Raise(main.trdevconf, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
        Application.DoEvents()
    End Sub

    ' Raises an event of a control the way Windows Forms does (Activated is not raised without a
    ' window manager).
    Friend Shared Sub Raise(ctl As Control, onevent As String, e As EventArgs)
        ' On* methods are protected, so the lookup is non-public and per instance. Matching on the
        ' runtime type of e picks the overload whose parameter is exactly that event-args type.
        ctl.GetType().GetMethod(onevent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(ctl, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>Runs act, answering each message box it shows; returns their texts.</summary>
    Friend Shared Function Answering(act As Action) As List(Of String)
        Dim texts As New List(Of String)
        ' Imports brings in the Windows Forms Timer, whose Tick runs on the UI thread. It
        ' therefore still fires inside the modal loop of a message box that blocks act, and it
        ' checks for boxes every 50 ms.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                   ' Reads the message from the box's private msgbox_text field by
                                   ' reflection, and falls back to the window title if that field
                                   ' is absent.
                                   Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   texts.Add(If(fld Is Nothing, f.Text, CStr(fld.GetValue(f))))
                                   f.Close()
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            ' Finally stops and disposes the timer even when act throws, so it cannot close boxes
            ' in later tests.
            t.Stop() : t.Dispose()
        End Try
        Return texts
    End Function

    <Fact>
    Public Sub DefaultRoutingAfterAnotherTaskSummarizesOnlyItsRouteAndCancelCloses()
        Dim main = OpenMain()
        main.butconfigure.PerformClick()
        ' Dynamic Routing: RIP on 192.168.1.0, which leaves its commands for a summary.
        ClickNode(main, "Dynamic Routing")
        Dim dynamic = Open(Of frmdynamicrouting)()
        ' Activated fills the routing grid, whose rows are the four protocols.
        Raise(dynamic, "OnActivated", EventArgs.Empty)
        Assert.Equal({"RIP", "EIGRP", "OSPF", "BGP"}, dynamic.dgdynamicrouting.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
        dynamic.dgdynamicrouting.Rows(0).Selected = True
        dynamic.buteditdynamic.PerformClick()
        Open(Of frmeditdynamicrouting)().butripadd.PerformClick()
        Dim network = Open(Of frmaddnetwork)()
        network.txtipadd1.Text = "192" : network.txtipadd2.Text = "168" : network.txtipadd3.Text = "1" : network.txtipadd4.Text = "0"
        network.butok.PerformClick()
        ' Adding the network leaves RIP commands in strcmddeldet, ready for a summary.
        Assert.StartsWith("router rip", strcmddeldet)
        ' Closes every window except the main one before raising Activated, so the tree unlocks
        ' for the next task.
        For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot main).ToList()
            f.Close()
        Next
        Raise(main, "OnActivated", EventArgs.Empty)

        ' Cancel takes the window away.
        ClickNode(main, "Default Routing")
        Dim route = Open(Of frmdefaultroute)()
        route.butcancel.PerformClick()
        ' Cancel only hides the route window, so the check is on Visible rather than IsDisposed.
        Assert.False(route.Visible)
        Raise(main, "OnActivated", EventArgs.Empty)

        ClickNode(main, "Default Routing")
        route = Open(Of frmdefaultroute)()
        route.txtipadd1.Text = "10" : route.txtipadd2.Text = "0" : route.txtipadd3.Text = "0" : route.txtipadd4.Text = "2"
        route.butnext.PerformClick()
        ' The summary begins with the default route, not with the RIP commands left over from the
        ' earlier task.
        Assert.StartsWith(vbCrLf & "Default Route:", Open(Of frminterfacesummary)().txtsummary.Text)
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub ClosedConsoleFreesTheTreeWhoseWindowsShowWhatWasTyped()
        Dim main = OpenMain()
        main.cbocomumember.SelectedIndex = 0
        main.butconsole.PerformClick()
        Dim console = Open(Of frmconsole)()
        For Each line In {"enable", "configure terminal", "access-list 1 permit 192.168.1.0 0.0.0.255", "ip access-list extended web",
                          "permit ip any any", "exit", "interface serial 0/0", "encapsulation ppp", "ip access-group web out", "end"}
            ConsoleTests.Type(console, line)
        Next
        console.Close()
        ' Closing the console unlocks the navigation panel at once. The tree waits for Activated.
        Assert.True(main.navpanel1.Enabled)
        Raise(main, "OnActivated", EventArgs.Empty)
        Assert.True(main.trdevconf.Enabled)

        ' The named list as applied (outbound) and its permit entry.
        ClickNode(main, "ACL Editor")
        Dim acl = Open(Of frmadditionaltask)()
        ' The named list's row shows where it is applied: the interface name with a leading space,
        ' followed by the direction.
        Dim named = acl.dgdeviceprop.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "web")
        Assert.Equal(" WAN Slot 0/serial0 outbound", named.Cells(1).Value)
        ' Row 1 of the entry grid holds the permit entry typed as "permit ip any any".
        Assert.Equal({"permit", "any", "any"}, {acl.dgaclprop.Rows(1).Cells(0).Value, acl.dgaclprop.Rows(1).Cells(1).Value, acl.dgaclprop.Rows(1).Cells(2).Value})
        acl.butclose.PerformClick()
        Raise(main, "OnActivated", EventArgs.Empty)

        ' The summary of Serial0/0 shows the encapsulation its stored name holds.
        ClickNode(main, "Interface and Connections")
        Dim ifaces = Open(Of frminterfacesandconnections)()
        ' The edit tab is selected before Activated, so the grid is filled for that tab.
        ifaces.TabControl1.SelectedTab = ifaces.tabpageeditinterface
        Raise(ifaces, "OnActivated", EventArgs.Empty)
        ifaces.dginterfacecon.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "Serial0/0").Selected = True
        ifaces.butsummary.PerformClick()
        Assert.Equal({"Serial0/0", "ppp"}, {ifaces.lblinterfacename.Text, ifaces.lblencapvalue.Text})
        ifaces.Close()
        Raise(main, "OnActivated", EventArgs.Empty)

        ' Basic NAT: list 1 overloaded on Serial0/0 translates to that interface's address.
        ClickNode(main, "Basic NAT")
        Dim nat = Open(Of frmNATConfiguration)()
        nat.butedit.PerformClick()
        Dim rule = Open(Of frmeditaddresstranslationrule)()
        rule.cbotype.SelectedItem = "Interface"
        rule.cboaclnumber.SelectedIndex = 0
        rule.cbointerface.SelectedItem = "Serial0/0"
        rule.butok.PerformClick()
        Assert.Equal("", response)
        Raise(nat, "OnActivated", EventArgs.Empty)
        Assert.Equal({"192.168.1.0", "10.0.0.1"}, {nat.dgnatdet.Rows(0).Cells(0).Value, nat.dgnatdet.Rows(0).Cells(1).Value})
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub TransparentSwitchAddsVlansThatAPortAndARangeTakeApart()
        Dim main = OpenMain()
        main.cbocomumember.SelectedItem = "SW1"
        main.butconfigure.PerformClick()
        ClickNode(main, "VLAN Database")
        Dim vlans = Open(Of frmvlanconfiguration)()
        vlans.cbovtpmode.SelectedItem = "transparent"
        For Each num In {"10", "20"}
            vlans.txtvlannumber.Text = num
            Assert.Empty(Answering(Sub() vlans.butadd.PerformClick()))
        Next
        vlans.butok.PerformClick()
        ' The transparent mode is stored for SW1, and both VLANs added before OK are kept.
        Assert.Equal({"transparent", "2"}, {Sql("select SW1 from routervariables where Config_Variable='vtp_mode'"), CStr(Sql("select count(*) from vlan_info where ref_dev=4"))})
        Raise(main, "OnActivated", EventArgs.Empty)

        ' FastEthernet0/3 to VLAN 10 and the range 0/5 - 6 to VLAN 20, in one OK.
        main.butconfigure.PerformClick()
        ClickNode(main, "Switch Fundamentals")
        Dim sw = Open(Of frmswitchfundamentals)()
        sw.cboselinterface.SelectedItem = "FastEthernet0/3"
        ' Index 0 here and index 1 in the range list pick VLANs 10 and 20. FastEthernet0/4 stays
        ' outside the range and keeps VLAN 1.
        sw.cboswportvlan.SelectedIndex = 0
        sw.cbointrange1.SelectedItem = "FastEthernet0/5"
        sw.cbointrange2.SelectedItem = "FastEthernet0/6"
        sw.cboswportvlanrange.SelectedIndex = 1
        sw.butadd.PerformClick()
        sw.butok.PerformClick()
        ' The port name is passed as a ? parameter, e.g. FastEthernet0/5_vlan, one query per port.
        Dim ports = {"3", "4", "5", "6"}.Select(Function(n) CStr(Sql("select SW1 from routervariables where Config_Variable=?", "FastEthernet0/" & n & "_vlan")))
        Assert.Equal({"10", "1", "20", "20"}, ports)
        Raise(main, "OnActivated", EventArgs.Empty)

        ' Delete takes the selected VLAN 10 off the grid too, though the current row is VLAN 20.
        main.butconfigure.PerformClick()
        ClickNode(main, "VLAN Database")
        vlans = Open(Of frmvlanconfiguration)()
        ' The current cell is put on VLAN 20's row while only VLAN 10's row is selected. Delete
        ' must follow the selection, which the two checks after it confirm.
        vlans.dgvlandet.CurrentCell = vlans.dgvlandet.Rows(1).Cells(0)
        vlans.dgvlandet.ClearSelection()
        vlans.dgvlandet.Rows(0).Selected = True
        vlans.butdelete.PerformClick()
        Assert.Equal({"20"}, vlans.dgvlandet.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)))
        Assert.Equal(20, Sql("select vlan_num from vlan_info where ref_dev=4"))
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub MainWindowStartsAgainWhereItWasClosed()
        Dim main = OpenMain()
        main.Bounds = New Drawing.Rectangle(50, 40, 800, 650)
        main.Close()
        main = OpenMain()
        ' Bounds set before Close come back on the window created by the next OpenMain, even
        ' though the database is rebuilt.
        Assert.Equal(New Drawing.Rectangle(50, 40, 800, 650), main.Bounds)
    End Sub

    <Fact>
    Public Sub Ipv6OspfWindowSetsTheRouterProcess()
        Dim main = OpenMain()
        main.butconfigure.PerformClick()
        ClickNode(main, "OSPF")
        With Open(Of frmipv6ospfconfiguration)()
            .cbointerface.SelectedItem = "Serial0/0"
            .chkipv6enable.Checked = True
            .txtospfprocid.Text = "1"
            .txtareaid.Text = "0"
            .txtospfrouterprocid.Text = "7"
            .butok.PerformClick()
        End With
        ' The row stores the interface under its stored name, the area from the area box, and the
        ' router process number 7 as proc_id.
        Assert.Equal({"WAN Slot 0/serial0", "0", "7"}, {Sql("select int_name from IPV6_OSPF_Info where ref=1"), CStr(Sql("select int_area_num from IPV6_OSPF_Info where ref=1")), CStr(Sql("select proc_id from IPV6_OSPF_Info where ref=1"))})
        Assert.Empty(errors)
    End Sub
End Class
