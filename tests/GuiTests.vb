Imports System.Reflection
Imports System.Windows.Forms

' The configuration GUI (003) driven through its main window, on the default network that its
' Load reads from the program folder (R1-R2-R3 in a line, SW1 joining R1 and PC1).
Public Class GuiTests
    Implements IDisposable
    Private ReadOnly errors As New List(Of String)
    Private ReadOnly onerror As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception.ToString())

    Public Sub New()
        ' Mono hands an exception of an event handler (Load, Click...) to ThreadException.
        AddHandler Application.ThreadException, onerror
    End Sub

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
        Dim waited = Date.Now
        Do While main.lbltime.Text = "" And Date.Now < waited.AddSeconds(3)
            Application.DoEvents()
        Loop
        Assert.NotEqual("", main.lbltime.Text)
        Assert.Equal({"R1", "R2", "R3", "SW1", "PC1"}, main.cbocomumember.Items.Cast(Of String)())
        Assert.False(main.trdevconf.Enabled)

        ' The chosen host name becomes the device in use, with its kind and its first prompt.
        main.cbocomumember.SelectedIndex = 4
        Assert.Equal({"PC1", "PC1", "3", ":"}, {deviceused, device, CStr(dev_used_ind), prompt})
        main.cbocomumember.SelectedIndex = 3
        Assert.Equal({"SW1", "2", ">"}, {deviceused, CStr(dev_used_ind), prompt})
        ' Activated refills the list and puts back the device in use.
        Raise(main, "OnActivated", EventArgs.Empty)
        Assert.Equal({"SW1", "SW1"}, {main.cbocomumember.Text, deviceused})

        main.cbocomumember.SelectedIndex = 0
        main.butconfigure.PerformClick()
        Assert.True(main.navpanel1.Enabled And main.trdevconf.Enabled)
        Assert.Equal("R1", deviceused)

        Dim tasks = {"Interface and Connections", "Static Routing", "Dynamic Routing", "Ping and Traceroute",
                     "IOS show commands", "Router Options", "User Accounts/View", "VTY", "DHCP Pools",
                     "DHCP Bindings", "ACL Editor", "MPLS", "Default Routing", "Frame-Relay Configuration",
                     "Basic NAT", "Switch Fundamentals", "STP", "VLAN Database", "Route Redistribution",
                     "IPV6 Configuration", "RIP", "EIGRP", "OSPF", "HSRP", "Site-to-Site VPN"}
        Dim opened As New List(Of String)
        For Each task In tasks
            Dim before = Application.OpenForms.Cast(Of Form)().ToList()
            ClickNode(main, task)
            Dim frm = Application.OpenForms.Cast(Of Form)().Except(before).Single()
            opened.Add(frm.Name)
            Assert.False(main.trdevconf.Enabled Or main.butconfigure.Enabled)
            If opened.Count = 1 Then
                ' Exit is refused while a task window is open.
                main.butexit.PerformClick()
                Assert.False(main.IsDisposed)
            End If
            frm.Close()
            Raise(main, "OnActivated", EventArgs.Empty)
            Assert.True(main.trdevconf.Enabled And main.butconfigure.Enabled, task)
        Next
        Assert.Equal({"frminterfacesandconnections", "frmrouting", "frmdynamicrouting", "frmtestconnectivity",
                      "frmiosshowcommands", "frmadditionaltask", "frmadditionaltask", "frmadditionaltask",
                      "frmdhcppools", "frmdhcpbindings", "frmadditionaltask", "frmadditionaltask",
                      "frmdefaultroute", "frmframerelayconf", "frmNATConfiguration", "frmswitchfundamentals",
                      "frmstpconfiguration", "frmvlanconfiguration", "frmrouteredistribution",
                      "frmipv6configuration", "frmipv6ripconfiguration", "frmipv6eigrpconfiguration",
                      "frmipv6ospfconfiguration", "Frmhsrpconfiguration", "frmvpnwizard1"}, opened)
        Assert.Empty(errors)

        main.butexit.PerformClick()
        Assert.True(main.IsDisposed)
    End Sub

    <Fact>
    Public Sub DefaultRoutingEndsInTheDeliveryWindowWhichReleasesTheMainWindow()
        Dim main = OpenMain()
        main.butconfigure.PerformClick()
        strcmddeldet = ""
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
        Assert.False(main.trdevconf.Enabled)

        comdel.butok.PerformClick()
        Assert.True(comdel.IsDisposed)
        Raise(main, "OnActivated", EventArgs.Empty)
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
        Assert.True(blnbutendis)
        Dim user = Open(Of frmadduseraccount)()
        user.txtusername.Text = "admin"
        user.txtnewpassword.Text = "cisco1"
        user.txtconfirmpassword.Text = "cisco2"
        user.cboprevlevel.SelectedItem = "15"
        query_rec = ""
        Assert.Equal({"Newpassword and confirm password must be same"}, Answering(Sub() user.butok.PerformClick()))
        Assert.Equal("", query_rec)
        Assert.False(user.IsDisposed)
        ' While the dialog is open its opener refuses to close.
        task.butclose.PerformClick()
        Assert.False(task.IsDisposed)

        user.txtconfirmpassword.Text = "cisco1"
        Assert.Empty(Answering(Sub() user.butok.PerformClick()))
        Assert.Equal("username admin privilege 15 secret cisco1", query_rec)
        Assert.True(user.IsDisposed)
        Assert.Equal({"admin", "cisco1"}, {Sql("select R1 from routervariables where Config_Variable='user_name'"), Sql("select R1 from routervariables where Config_Variable='user_pass'")})
        Assert.False(blnbutendis)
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
        Assert.False(rule.butadd.Enabled)
        Dim assoc = Open(Of frmaclassociateinterface)()
        Assert.Equal({"FastEthernet0/0", "FastEthernet0/1", "Serial0/0", "Serial0/1"}, assoc.cbointerface.Items.Cast(Of String)())
        assoc.cbointerface.SelectedItem = "Serial0/0"
        assoc.rboutbound.Checked = True
        Dim msgs = Answering(Sub() assoc.butok.PerformClick())
        Assert.Equal("ip access-group 10 out", query_rec)
        Assert.Equal("(config-if)#", prompt)
        Assert.True(assoc.IsDisposed, String.Join(" ", msgs))
        Assert.Equal(10, Sql("select out_acl_num from route_ip where ref=1 and int_name='WAN Slot 0/Serial0'"))
        Assert.False(blnbutendis)
        Raise(rule, "OnActivated", EventArgs.Empty)
        Assert.True(rule.butadd.Enabled)
        Assert.Empty(errors)
    End Sub

    ' A fresh database and the main window as the program shows it, its Load run.
    Friend Shared Function OpenMain() As frmciscocp
        TestDb.Fresh()
        gstrpath = AppDomain.CurrentDomain.BaseDirectory
        Dim main As New frmciscocp
        main.Show()
        Application.DoEvents()
        Return main
    End Function

    Friend Shared Function Open(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T)().Single()
    End Function

    ' A click on the task of the tree, as the TreeView reports it.
    Friend Shared Sub ClickNode(main As frmciscocp, text As String)
        Dim node = main.trdevconf.Nodes.Cast(Of TreeNode)().SelectMany(Function(p) p.Nodes.Cast(Of TreeNode)()).Single(Function(n) n.Text = text)
        Raise(main.trdevconf, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
        Application.DoEvents()
    End Sub

    ' Raises an event of a control the way Windows Forms does (Activated is not raised without a
    ' window manager).
    Friend Shared Sub Raise(ctl As Control, onevent As String, e As EventArgs)
        ctl.GetType().GetMethod(onevent, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(ctl, {e})
        Application.DoEvents()
    End Sub

    ''' <summary>Runs act, answering each message box it shows; returns their texts.</summary>
    Friend Shared Function Answering(act As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.GetType().Name = "MessageBoxForm").ToList()
                                   Dim fld = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   texts.Add(If(fld Is Nothing, f.Text, CStr(fld.GetValue(f))))
                                   f.Close()
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Stop() : t.Dispose()
        End Try
        Return texts
    End Function
End Class
