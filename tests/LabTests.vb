Imports System.IO
Imports System.Windows.Forms

' The lab BranchLAN (commandsbackup.sql, load_labs.txt) on the default network, taken the way the
' start takes a lab named on its command line, and walked through the main window.
Public Class LabTests
    Implements IDisposable
    ''' <summary>
    ''' Exceptions that Windows Forms routes to its thread-exception event are collected here rather
    ''' than shown, and each test ends with Assert.Empty(errors), so a failure raised inside an
    ''' event handler still fails the test.
    ''' </summary>
    Private ReadOnly errors As New List(Of String)
    ''' <summary>
    ''' The handler is held in a field so that Dispose removes the same delegate instance that the
    ''' constructor added; a fresh lambda passed to RemoveHandler would not match it.
    ''' </summary>
    Private ReadOnly onerror As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception.ToString())

    Public Sub New()
        AddHandler Application.ThreadException, onerror
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Module fields outlive this instance, so Dispose puts the flags and lab globals back to
        ' their start values before the next test runs.
        blnisfrunning = False : blnbutendis = False
        ' ToList takes a copy first, because closing a form changes Application.OpenForms while it
        ' is being walked.
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close() : f.Dispose()
        Next
        gintlabind = 0 : lab_name = Nothing : gintlabcomplete = 0 : intlabattemptedcnt = 0 : blnlabmanual = False
        RemoveHandler Application.ThreadException, onerror
    End Sub

    <Fact>
    Public Sub LabStepsInTheTaskWindowsMoveEachBarUntilTheLabIsSavedComplete()
        TestDb.Fresh()
        procto_loadlab("BranchLAN")
        Dim main = Start()
        Assert.True(main.lbllabsteps.Visible)
        ' With a lab loaded, row 5 of the layout is 69 high; the no-lab test expects 0 for the
        ' same row.
        Assert.Equal(69.0F, main.TableLayoutPanel1.RowStyles(5).Height)
        Assert.Equal("R1: 0/3 5, R2: 0/2 5", Progress(main))

        ' R1: its host name in Router Options, then the address of FastEthernet0/1.
        main.butconfigure.PerformClick()
        GuiTests.ClickNode(main, "Router Options")
        Dim task = GuiTests.Open(Of frmadditionaltask)()
        task.dgdeviceprop.Rows(0).Selected = True
        ' Answering returns the texts of the message boxes that the action raised, so an empty
        ' result means editing gave no message.
        Assert.Empty(GuiTests.Answering(Sub() task.butedit.PerformClick()))
        Dim props = GuiTests.Open(Of frmdevproperties)()
        props.txthostname.Text = "Branch1"
        props.butdevclose.PerformClick()
        task.butclose.PerformClick()
        ' Every progress check follows a raised OnActivated, the way focus coming back to the main
        ' window would.
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
        ' One step done gives a bar of 5 + 1×3 = 8 px.
        Assert.Equal("R1: 1/3 8, R2: 0/2 5", Progress(main))

        main.butconfigure.PerformClick()
        GuiTests.ClickNode(main, "Interface and Connections")
        Dim ifaces = GuiTests.Open(Of frminterfacesandconnections)()
        ifaces.TabControl1.SelectedTab = ifaces.tabpageeditinterface
        GuiTests.Raise(ifaces, "OnActivated", EventArgs.Empty)
        ' Single fails the test if the grid has no FastEthernet0/1 row, or more than one.
        ifaces.dginterfacecon.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "FastEthernet0/1").Selected = True
        ifaces.butedit.PerformClick()
        Dim edit = GuiTests.Open(Of frminterfacefeatureedit)()
        edit.txtipadd1.Text = "192" : edit.txtipadd2.Text = "168" : edit.txtipadd3.Text = "10" : edit.txtipadd4.Text = "1"
        edit.txtsubnetmask1.Text = "255" : edit.txtsubnetmask2.Text = "255" : edit.txtsubnetmask3.Text = "255" : edit.txtsubnetmask4.Text = "0"
        Assert.Empty(GuiTests.Answering(Sub() edit.butok.PerformClick()))
        ifaces.Close()
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
        Assert.Equal("R1: 2/3 11, R2: 0/2 5", Progress(main))

        ' The route to R3's LAN completes R1; R2 is still at 0.
        AddRoute(main, "192.168.3.0", "10.0.0.2")
        ' Three steps done gives 5 + 3×3 = 14 px, yet the next query shows that no lab row is
        ' marked complete yet.
        Assert.Equal("R1: 3/3 14, R2: 0/2 5", Progress(main))
        Assert.Equal(0, Sql("select count(*) from Lab_GUIExercises where labcomplete=1"))

        ' R2: the route back to the branch LAN, then Save Running config to PC completes the lab.
        main.cbocomumember.SelectedItem = "R2"
        AddRoute(main, "192.168.10.0", "10.0.0.1")
        Assert.Equal("R1: 3/3 14, R2: 1/2 8", Progress(main))
        main.butconfigure.PerformClick()
        ' Saving is R2's second step, so R2 reaches 2/2 with a bar of 5 + 2×3 = 11 px, and the lab
        ' row becomes complete and successful.
        Assert.Equal({"Configuration has been saved to NVRAM"}, GuiTests.Answering(Sub() GuiTests.ClickNode(main, "Save Running config to PC")))
        Assert.Equal("R1: 3/3 14, R2: 2/2 11", Progress(main))
        Assert.Equal(1, Sql("select count(*) from Lab_GUIExercises where labind=1 and labcomplete=1 and labsuccess=1"))
        main.butexit.PerformClick()
        Assert.True(main.IsDisposed)
        ' Exit leaves gintlabind at 0, which is why the lab is loaded again before the second
        ' start.
        Assert.Equal(0, gintlabind)

        ' Started again with the lab: it shows complete, and Lab manual opens its document.
        procto_loadlab("BranchLAN")
        main = Start()
        Assert.Equal("R1: 3/3 14, R2: 2/2 11", Progress(main))
        Assert.Equal(main.ProgressBar1.Maximum, main.ProgressBar1.Value)
        Dim oldpath = Environment.GetEnvironmentVariable("PATH")
        ' PATH here points at a folder with no viewer, so opening the manual fails with a message
        ' naming the PDF path; PATH is restored straight after.
        Environment.SetEnvironmentVariable("PATH", Path.Combine(Path.GetTempPath(), "noviewer"))
        Dim msgs = GuiTests.Answering(Sub() main.butlabmanual.PerformClick())
        Environment.SetEnvironmentVariable("PATH", oldpath)
        Assert.StartsWith("No viewer opened the lab manual " & gstrpath & "/labs/BranchLAN.pdf", msgs.Single())
        Assert.False(blnlabmanual)
        Assert.Equal(gstrpath & "/labs/BranchLAN.pdf", OpenedByViewer(Sub() main.butlabmanual.PerformClick()))
        Assert.True(File.Exists(gstrpath & "/labs/BranchLAN.pdf"))
        Assert.True(blnlabmanual)
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub NatInterfaceThatCompletesTheDeviceRaisesTheLabFlagThoughALaterBoxFollows()
        TestDb.Fresh()
        ' R1's answers are replaced by the single NAT answer below, so R1 has one step in all and
        ' finishes at 1/1 with 8 px.
        Sql("delete from LabGUI_CorAnswers where devname='R1'")
        Sql("insert into LabGUI_CorAnswers (labind, devname, question, corans, userans, answer_type) values (1, 'R1', 'ip nat', 'FastEthernet0/0#ip nat inside', 0, 'command')")
        procto_loadlab("BranchLAN")
        Dim main = Start()
        main.butconfigure.PerformClick()
        GuiTests.ClickNode(main, "Basic NAT")
        Dim nat = GuiTests.Open(Of frmNATConfiguration)()
        nat.butdesnatinterface.PerformClick()
        Dim setting = GuiTests.Open(Of frmnatinterfacesetting)()
        Dim row = Function(name As String) setting.dgnatinterface.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = name)
        row("FastEthernet0/0").Cells(1).Value = True
        ' Serial0/0 is ticked in a different column from FastEthernet0/0, and only FastEthernet0/0
        ' is matched by the stored answer.
        row("Serial0/0").Cells(2).Value = True
        setting.butok.PerformClick()
        ' The flag the main window moves the device's bar by stays raised after the later box.
        Assert.True(gblnlabsuccess)
        nat.Close()
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
        Assert.Equal("R1: 1/1 8, R2: 0/2 5", Progress(main))
        Assert.Empty(errors)
    End Sub

    <Fact>
    Public Sub WithoutALabTheProgressRowStaysHiddenAndTheManualIsRefused()
        TestDb.Fresh()
        ' An unknown lab name gives this message and leaves gintlabind at 0, so the main window
        ' starts with no progress row.
        Assert.Equal({"This version doesn't support this lab"}, GuiTests.Answering(Sub() procto_loadlab("nosuchlab")))
        Assert.Equal(0, gintlabind)
        Dim main = Start()
        Assert.False(main.lbllabsteps.Visible)
        Assert.Equal(0.0F, main.TableLayoutPanel1.RowStyles(5).Height)
        Assert.Equal("", Progress(main))
        Assert.Equal({"This version doesn't support this lab"}, GuiTests.Answering(Sub() main.butlabmanual.PerformClick()))
        Assert.False(blnlabmanual)
        Assert.Empty(errors)
    End Sub

    ' The main window as the start shows it, on the program folder (no "/" at its end), activated.
    Private Shared Function Start() As frmciscocp
        ' The trailing "/" is trimmed so that gstrpath & "/labs/BranchLAN.pdf" has no doubled
        ' separator.
        gstrpath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        Dim main As New frmciscocp
        main.Show()
        ' DoEvents lets the messages queued by Show be handled before activation is raised.
        Application.DoEvents()
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
        Return main
    End Function

    ' Static Routing, Add: a /24 route for the device in use; the main window activated after.
    Private Shared Sub AddRoute(main As frmciscocp, prefix As String, nexthop As String)
        main.butconfigure.PerformClick()
        GuiTests.ClickNode(main, "Static Routing")
        Dim routing = GuiTests.Open(Of frmrouting)()
        GuiTests.Raise(routing, "OnActivated", EventArgs.Empty)
        routing.butadd.PerformClick()
        Dim route = GuiTests.Open(Of frmipstaticroute)()
        route.txtprefix.Text = prefix : route.txtprefixmask.Text = "255.255.255.0" : route.txtipaddress.Text = nexthop
        route.butok.PerformClick()
        routing.Close()
        GuiTests.Raise(main, "OnActivated", EventArgs.Empty)
    End Sub

    ' Each device's row: its label, its steps done/total and the width of its bar (5 px and 3 a step).
    Private Shared Function Progress(main As frmciscocp) As String
        Dim rows As New List(Of String)
        ' The panel holds up to ten numbered slots; a slot with a hidden label is skipped, so with
        ' no lab loaded the result is "".
        For i = 1 To 10
            Dim bar = main.Panel4.Controls("txtincsteps" & i)
            If main.Panel4.Controls("lblincsteps" & i).Visible Then
                rows.Add(main.Panel4.Controls("lblincsteps" & i).Text & " " & main.Panel4.Controls("txtlabsteps" & i).Text & " " & If(bar.Visible, CStr(bar.Width), "no bar"))
            End If
        Next
        Return String.Join(", ", rows)
    End Function

    ' Runs act with a stand-in desktop viewer first on PATH (a script that writes down the file it
    ' is given); returns that file.
    Private Shared Function OpenedByViewer(act As Action) As String
        Dim bin = Path.Combine(Path.GetTempPath(), "labviewer")
        Dim opened = Path.Combine(bin, "opened")
        Directory.CreateDirectory(bin)
        ' A file left from an earlier run is removed, so the wait below only ends on what this act
        ' writes.
        File.Delete(opened)
        ' The script is named xdg-open so it is found by that name on PATH, and it writes its
        ' first argument to the opened file.
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > """ & opened & """" & vbLf)
        ' WaitForExit makes sure the script is executable before act can start it.
        Process.Start("chmod", "+x """ & Path.Combine(bin, "xdg-open") & """").WaitForExit()
        Dim oldpath = Environment.GetEnvironmentVariable("PATH")
        ' The folder is placed ahead of the old PATH, with ":" as separator, so it wins over any
        ' installed xdg-open.
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldpath)
        Try
            act()
            Dim waited = Date.Now
            ' The viewer may run after act returns, so this polls every 50 ms for up to 5 s until
            ' the file exists and has content; if it never appears, ReadAllText throws.
            Do While Not (File.Exists(opened) AndAlso New FileInfo(opened).Length > 0) And Date.Now < waited.AddSeconds(5)
                Threading.Thread.Sleep(50)
            Loop
            Return File.ReadAllText(opened).Trim()
        Finally
            ' Finally restores PATH even when act or the read throws.
            Environment.SetEnvironmentVariable("PATH", oldpath)
        End Try
    End Function
End Class
