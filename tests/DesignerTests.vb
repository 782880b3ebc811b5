Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

''' <summary>
''' The network designer (004) driven as a user drives it: the pointer is moved and pressed through
''' the X server (XTest), so the palette's own drag and drop and the canvas's mouse handlers run;
''' each modal window (MsgBox, InputBox, the designer's dialogs, file dialogs) is answered with its
''' own controls by the next queued answer a moment after it opens.
''' </summary>
Public Class DesignerTests
    Implements IDisposable

    ''' <summary>
    ''' Xlib and XTest functions from the system's native libraries; the events XTest fakes reach
    ''' the X server as real pointer input. The last argument of each fake event is a delay in
    ''' milliseconds before the server applies it.
    ''' </summary>
    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeMotionEvent(ByVal display As IntPtr, ByVal screen As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delay As ULong) As Integer
    End Function
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeButtonEvent(ByVal display As IntPtr, ByVal button As Integer, ByVal press As Integer, ByVal delay As ULong) As Integer
    End Function

    ''' <summary>
    ''' Answers for modal windows, used in the order the windows appear. A test queues them before
    ''' the step that opens those windows.
    ''' </summary>
    Private ReadOnly answers As New Queue(Of Action(Of Form))
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, so it also fires inside the message loop of a
    ''' MsgBox or ShowDialog. That is how it reaches windows that block the test.
    ''' </summary>
    Private ReadOnly answerer As New System.Windows.Forms.Timer With {.Interval = 100}
    ''' <summary>
    ''' Each window is handled once; Dispose later checks the designer's windows in this set.
    ''' </summary>
    Private ReadOnly answered As New HashSet(Of Form)
    ''' <summary>
    ''' Titles of windows that opened with no queued answer, each in brackets; Dispose fails the
    ''' test if any were seen.
    ''' </summary>
    Private unexpected As String = ""
    Private ReadOnly folder As String
    Private f As des.frmdesmain

    ''' <summary>
    ''' Runs before each test. It sets up a fresh database, copies the icons and images next to the
    ''' program, empties the user_conf folder, starts the answer timer and shows the designer.
    ''' </summary>
    Public Sub New()
        TestDb.Fresh()
        folder = App_path()
        ' The art the build puts in the program folder, where a shadow copy of the assemblies
        ' runs: the designer's folder and that of its own assembly (frmimageresize).
        For Each art As String In {"router.ico", "switch.ico", "Pc04.ico", "serial.ico", "router.png", "switch.png", "pc.png"}
            Dim built As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, art)
            File.Copy(built, Path.Combine(folder, art), True)
            ' Each image goes both to the program folder and to the folder the designer's assembly
            ' was loaded from.
            File.Copy(built, Path.Combine(Path.GetDirectoryName(GetType(des.frmdesmain).Assembly.Location), art), True)
        Next
        ' The designer's path is set before procto_accdatabase runs; Rows and Dispose later use
        ' des.ModNwDes.con.
        des.ModNwDes.gstrpath = folder
        des.ModNwDes.procto_accdatabase()
        ' user_conf is deleted and recreated, so file checks such as the count of .dgm files see
        ' only what this test wrote.
        If Directory.Exists(Path.Combine(folder, "user_conf")) Then Directory.Delete(Path.Combine(folder, "user_conf"), True)
        Directory.CreateDirectory(Path.Combine(folder, "user_conf"))
        Directory.CreateDirectory(Path.Combine(folder, "labs"))
        AddHandler answerer.Tick, AddressOf AnswerModal
        answerer.Start()
        ' The designer is placed at the screen origin, so canvas points map to fixed screen points
        ' for XTest and screen captures.
        f = New des.frmdesmain With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        f.Show()
        ' Every group is expanded, so each palette leaf has on-screen bounds to drag from.
        f.treDevices.ExpandAll()
        Pump()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test may already have disposed the designer, as the exit tests do. Otherwise, any
        ' queued answers left unused are dropped before it is disposed.
        If Not f.IsDisposed Then
            answers.Clear()
            f.Dispose()
        End If
        answerer.Dispose()
        des.ModNwDes.con.Close()
        ' This is checked only after the timer and the connection are released, so a failing test
        ' still leaves them closed.
        Assert.Equal("", unexpected)
        ' Each window of the designer is disposed once it is closed: Mono would finalize it and may
        ' die there, on its owner's layout.
        For Each dlg As Form In answered
            ' Only windows from the designer's assembly must be disposed by now; windows from
            ' other assemblies are not checked.
            If dlg.GetType().Assembly Is GetType(des.frmdesmain).Assembly Then Assert.True(dlg.IsDisposed, dlg.Name)
        Next
    End Sub

    Private Sub AnswerModal(ByVal sender As Object, ByVal e As EventArgs)
        For Each dlg As Form In Application.OpenForms
            ' Looks for the first visible open window, other than the designer, that has not been
            ' handled yet. The window is marked at once, so a later tick never answers it twice,
            ' even while its answer is still running.
            If dlg IsNot f AndAlso dlg.Visible AndAlso Not answered.Contains(dlg) Then
                answered.Add(dlg)
                If answers.Count = 0 Then
                    ' With no queued answer, the window's title is recorded and the window is
                    ' closed, so the test can go on.
                    unexpected &= "[" & dlg.Text & "] "
                    dlg.Close()
                Else
                    ' Posted, so that the timer is free to answer a window that this answer opens.
                    Dim act As Action(Of Form) = answers.Dequeue()
                    dlg.BeginInvoke(act, dlg)
                End If
                ' Only one window is handled per tick; leaving the loop here also stops
                ' enumerating OpenForms before a closed window changes it.
                Exit For
            End If
        Next
    End Sub

    Private Sub Answer(ByVal act As Action(Of Form))
        answers.Enqueue(act)
    End Sub

    ''' <summary>Answers the next modal window by pressing its button of that text.</summary>
    Private Sub Press(ByVal button As String)
        ' Mnemonic ampersands are removed, so a button captioned "&Yes" matches "Yes".
        Answer(Sub(dlg) Find(Of Button)(dlg, Function(b) b.Text.Replace("&", "") = button).PerformClick())
    End Sub

    ''' <summary>Answers the next InputBox with a text.</summary>
    Private Sub Reply(ByVal text As String)
        Answer(Sub(dlg)
                   ' The first TextBox found, searching depth first, takes the text.
                   Find(Of TextBox)(dlg, Function(t) True).Text = text
                   Find(Of Button)(dlg, Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
               End Sub)
    End Sub

    ''' <summary>Answers the next file dialog with a file of the program folder.</summary>
    Private Sub FileName(ByVal name As String)
        Answer(Sub(dlg)
                   ' The editable combo box is the file name field, and the name is placed under
                   ' user_conf. The same answer serves a Save and an Open dialog, pressing
                   ' whichever of the two buttons is found.
                   Find(Of ComboBox)(dlg, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Path.Combine(folder, "user_conf", name)
                   Find(Of Button)(dlg, Function(b) b.Text.Replace("&", "") = "Save" Or b.Text.Replace("&", "") = "Open").PerformClick()
               End Sub)
    End Sub

    ''' <summary>Answers the next list dialog (frminterfaces, frmremcon) with an item and a button.</summary>
    Private Sub Choose(ByVal item As String, ByVal button As String)
        Answer(Sub(dlg)
                   ' The list is the one that contains the item. The button text is compared as it
                   ' is, without removing ampersands.
                   Dim lst = Find(Of ListBox)(dlg, Function(l) l.Items.Contains(item))
                   lst.SelectedItem = item
                   Find(Of Button)(dlg, Function(b) b.Text = button).PerformClick()
               End Sub)
    End Sub

    ''' <summary>
    ''' Searches depth first: each child is tested, then its own children, before the next sibling,
    ''' so the first match in control order wins. Returns Nothing when no control matches.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso match(CType(c, T)) Then Return CType(c, T)
            Dim inner As T = Find(c, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Shared Sub Pump()
        ' Twenty rounds of DoEvents with 5 ms sleeps take at least 100 ms, the timer's interval.
        ' This gives posted answers, paints and a timer tick their chance to run.
        For i As Integer = 1 To 20
            Application.DoEvents()
            Thread.Sleep(5)
        Next
    End Sub

    ''' <summary>Presses the pointer at one screen point, moves it and releases it at another.</summary>
    Private Sub Mouse(ByVal from As Point, ByVal [to] As Point, Optional ByVal button As Integer = 1)
        Dim done As Boolean = False
        ' The fake events are sent from another thread while the UI thread keeps pumping. The
        ' drag, and any modal window it opens, must be handled on the UI thread while the pointer
        ' is still moving.
        Dim x As New Thread(Sub()
                                Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
                                XTestFakeMotionEvent(d, 0, from.X, from.Y, 0)
                                ' The button is pressed after 150 ms, then four moves follow 150
                                ' ms apart, each a quarter further, with integer division
                                ' truncating. From (100,100) to (300,180) the moves go to
                                ' (150,120), (200,140), (250,160) and (300,180), so the fourth
                                ' always lands exactly on the end point. When both points are
                                ' equal, every move stays in place, which makes a click.
                                XTestFakeButtonEvent(d, button, 1, 150)
                                For i As Integer = 1 To 4
                                    XTestFakeMotionEvent(d, 0, from.X + ([to].X - from.X) * i \ 4, from.Y + ([to].Y - from.Y) * i \ 4, 150)
                                Next
                                ' The release comes 200 ms after the last move; closing the
                                ' display sends any events still buffered.
                                XTestFakeButtonEvent(d, button, 0, 200)
                                XCloseDisplay(d)
                                done = True
                            End Sub)
        x.Start()
        ' The UI thread waits at most 30 seconds for the sender, pumping messages meanwhile, so
        ' the timer can answer dialogs opened mid-drag.
        Dim deadline As Date = Now.AddSeconds(30)
        While Not done And Now < deadline
            Application.DoEvents()
            Thread.Sleep(5)
        End While
        ' A final Pump lets the handlers of the last events finish before the test reads any
        ' state.
        Pump()
    End Sub

    Private Function OnCanvas(ByVal x As Integer, ByVal y As Integer) As Point
        ' Converts canvas client coordinates to the screen coordinates that XTest and screen
        ' captures use.
        Return f.picnetwork.PointToScreen(New Point(x, y))
    End Function

    ''' <summary>Drags a palette leaf onto the canvas.</summary>
    Private Sub Drop(ByVal leaf As String, ByVal x As Integer, ByVal y As Integer)
        Dim node As TreeNode = Nothing
        ' Only leaves one level below the groups are searched; if two leaves share the text, the
        ' last one wins.
        For Each group As TreeNode In f.treDevices.Nodes
            For Each n As TreeNode In group.Nodes
                If n.Text = leaf Then node = n
            Next
        Next
        ' The node is scrolled into view and the tree repainted before its bounds are read, so the
        ' bounds match the screen.
        node.EnsureVisible()
        Pump()
        Dim b As Rectangle = node.Bounds
        ' The drag starts 10 pixels in from the node's left edge, at half its height.
        Mouse(f.treDevices.PointToScreen(New Point(b.X + 10, b.Y + b.Height \ 2)), OnCanvas(x, y))
    End Sub

    Private Sub Click(ByVal x As Integer, ByVal y As Integer, Optional ByVal button As Integer = 1)
        ' Presses and releases at one point; button 3 is the right button, which Popup uses.
        Mouse(OnCanvas(x, y), OnCanvas(x, y), button)
    End Sub

    ''' <summary>
    ''' Each row becomes its fields joined with "|" in column order, for example "R1|60|60" for
    ''' hostname, xpos and ypos.
    ''' </summary>
    Private Shared Function Rows(ByVal sql As String) As List(Of String)
        Dim list As New List(Of String)
        Dim cmd As Data.Common.DbCommand = des.ModNwDes.con.CreateCommand()
        cmd.CommandText = sql
        Dim rdr As Data.Common.DbDataReader = cmd.ExecuteReader
        While rdr.Read()
            Dim fields As New List(Of String)
            For i As Integer = 0 To rdr.FieldCount - 1
                fields.Add(CStr(rdr(i)))
            Next
            list.Add(String.Join("|", fields))
        End While
        rdr.Close()
        Return list
    End Function

    ''' <summary>Answers the IP dialog that follows a new device: one address, then Close.</summary>
    Private Sub Address(ByVal ip As String, ByVal mask As String)
        Answer(Sub(dlg)
                   Dim frm = CType(dlg, des.frmIPassign)
                   frm.txtipaddress.Text = ip
                   frm.txtmaskaddress.Text = mask
                   frm.cmdipassign.PerformClick()
                   frm.cmdclose.PerformClick()
               End Sub)
    End Sub

    ''' <summary>Drops a model at (x,y), names it and gives its first interface an address (mask 255.0.0.0).</summary>
    Private Sub Place(ByVal model As String, ByVal host As String, ByVal ip As String, ByVal x As Integer, ByVal y As Integer)
        ' Answers are queued in the order the windows appear after the drop: the host name prompt
        ' first, then the address dialog.
        Reply(host)
        Address(ip, "255.0.0.0")
        Drop(model, x, y)
    End Sub

    ''' <summary>Drops a connector on a device at (x1,y1), clicks the other at (x2,y2) and chooses each end's interface.</summary>
    Private Sub Link(ByVal connector As String, ByVal from As String, ByVal x1 As Integer, ByVal y1 As Integer, ByVal [to] As String, ByVal x2 As Integer, ByVal y2 As Integer)
        ' The first list answer is for the device the connector is dropped on, the second for the
        ' device clicked next.
        Choose(from, "OK")
        Drop(connector, x1, y1)
        Choose([to], "OK")
        Click(x2, y2)
    End Sub

    ''' <summary>A 2501 router R1 at (60,60) and a PC PC1 at (300,150), each with an address.</summary>
    Private Sub RouterAndPc()
        Place("2501", "R1", "10.0.0.1", 60, 60)
        Place("PC", "PC1", "10.0.0.2", 300, 150)
    End Sub

    ''' <summary>Connects R1 Ethernet0 to PC1 Ethernet0 with an Ethernet cable.</summary>
    Private Sub Connect()
        Link("Ethernet", "Ethernet0", 70, 70, "Ethernet0", 310, 160)
    End Sub

    ''' <summary>Right-clicks a device and chooses an item of its popup menu.</summary>
    Private Sub Popup(ByVal x As Integer, ByVal y As Integer, ByVal item As ToolStripMenuItem)
        ' The right-click goes through the canvas's own mouse handling. The menu it opens is then
        ' closed, and the item is performed directly rather than clicked on screen.
        Click(x, y, 3)
        f.popupmenu.Close()
        item.PerformClick()
        Pump()
    End Sub

    ''' <summary>The colour of the canvas on the screen, as the user sees it, at a point.</summary>
    Private Function Shown(ByVal x As Integer, ByVal y As Integer) As Color
        ' Reads one pixel from the screen, so it shows what is really visible there, including
        ' anything covering the canvas.
        Using bmp As New Bitmap(1, 1)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(OnCanvas(x, y), Point.Empty, New Size(1, 1))
            End Using
            Return bmp.GetPixel(0, 0)
        End Using
    End Function

    ''' <summary>The colour of the canvas, as drawn, at a point.</summary>
    Private Function Drawn(ByVal x As Integer, ByVal y As Integer) As Color
        Using bmp As New Bitmap(f.picnetwork.Width, f.picnetwork.Height)
            ' Renders the canvas into a bitmap, whatever covers it on screen.
            f.picnetwork.DrawToBitmap(bmp, f.picnetwork.ClientRectangle)
            Return bmp.GetPixel(x, y)
        End Using
    End Function

    <Fact>
    Public Sub OpenTheDesignerWithAnEmptyCanvas()
        ' Expects four palette groups, the fourth with six leaves, no devices in the database, and
        ' no model picture yet.
        Assert.Equal(4, f.treDevices.Nodes.Count)
        Assert.Equal(6, f.treDevices.Nodes(3).Nodes.Count)
        Assert.Empty(Rows("select * from devicenames"))
        Assert.False(f.picdevmodel.Visible)
    End Sub
    <Fact>
    Public Sub AddARouterWithASlotModuleASwitchAndAPcFromThePalette()
        ' Queues, in order: the host name, the slot module dialog choosing two serial ports for
        ' WAN slot 0, and the address dialog.
        Reply("R1")
        Answer(Sub(dlg)
                   Dim cbo = Find(Of ComboBox)(dlg, Function(c) CStr(c.Tag) = "WAN Slot 0")
                   cbo.SelectedItem = "2 Serial"
                   Find(Of Button)(dlg, Function(b) b.Text = "OK").PerformClick()
               End Sub)
        Answer(Sub(dlg)
                   Dim frm = CType(dlg, des.frmIPassign)
                   frm.txtipaddress.Text = "10.0.0.300"
                   frm.txtmaskaddress.Text = "255.0.0.0"
                   ' The invalid address makes the assign button open a message box. Its OK is
                   ' queued before the click, and because this answer was posted, the timer
                   ' answers that box inside its modal loop.
                   Press("OK")
                   frm.cmdipassign.PerformClick()
                   frm.txtipaddress.Text = "10.0.0.1"
                   frm.cmdipassign.PerformClick()
                   frm.cmdclose.PerformClick()
               End Sub)
        Drop("2621XM", 60, 60)
        ' The space in "SW 1" is dropped, and the switch is stored as SW1.
        Reply("SW 1")
        Address("10.0.0.9", "255.0.0.0")
        Drop("2950", 200, 60)
        ' A PC dropped with an empty name is not added, and no address dialog follows it; any such
        ' window would have been recorded as unexpected.
        Reply("")
        Drop("PC", 300, 200)
        Reply("PC1")
        Address("10.0.0.2", "255.0.0.0")
        Drop("PC", 300, 200)

        Assert.Equal({"R1|60|60", "SW1|200|60", "PC1|300|200"}, Rows("select hostname,xpos,ypos from devicenames"))
        Assert.Equal({"FastEthernet0/0|10.0.0.1", "FastEthernet0/1|", "WAN Slot 0/Serial0|", "WAN Slot 0/Serial1|"},
                     Rows("select interfacetype,ipadd from ip where hostname='R1' order by ip_index"))
        Assert.Equal("FastEthernet1|10.0.0.9|NA", Rows("select interfacetype,ipadd,todevice from ip where hostname='SW1' order by ip_index")(0))
        ' The switch gets 13 ip rows, the first being FastEthernet1 with todevice NA, and one
        ' switch_macaddr row.
        Assert.Equal(13, Rows("select * from ip where hostname='SW1'").Count)
        Assert.Single(Rows("select * from switch_macaddr where dev_name='SW1'"))
        Assert.Equal({"Ethernet0|10.0.0.2"}, Rows("select interfacetype,ipadd from ip where hostname='PC1'"))
    End Sub

    <Fact>
    Public Sub ConnectTwoDevicesThenMoveOne()
        RouterAndPc()
        Connect()

        Assert.Equal({"R1|Ethernet0|PC1|Ethernet0|1", "PC1|Ethernet0|R1|Ethernet0|1"},
                     Rows("select hostname,interfacetype,todevice,tointerface,lineno from ip where connected = 1"))
        Assert.Equal({"PC1|False|True|1|Ethernet0", "R1|True|False|1|Ethernet0"}, Rows("select * from linestart_endx"))
        Dim line = f.Line1(0)
        Assert.Equal(New Point(70, 70), New Point(line.X1, line.Y1))
        ' The line starts where the connector was dropped on R1, and its midpoint is drawn black.
        Assert.Equal(Color.Black.ToArgb(), Drawn((line.X1 + line.X2) \ 2, (line.Y1 + line.Y2) \ 2).ToArgb())

        ' Dragging PC1 from (310,160) to (420,100) stores its new position and moves the line's
        ' far end to (425,105).
        Mouse(OnCanvas(310, 160), OnCanvas(420, 100))
        Assert.Equal({"R1|60|60", "PC1|420|100"}, Rows("select hostname,xpos,ypos from devicenames"))
        Assert.Equal(New Point(425, 105), New Point(line.X2, line.Y2))
    End Sub

    <Fact>
    Public Sub DevicePropertiesOfARouterAndASwitch()
        RouterAndPc()
        Connect()
        Reply("SW1")
        Address("10.0.0.9", "255.0.0.0")
        Drop("2950", 200, 60)
        Dim shown As New List(Of String)
        ' Two property answers collect into one list: PC1's connection list first, then the
        ' switch's address and port count.
        Answer(Sub(dlg)
                   Dim frm = CType(dlg, des.frmdevicestats)
                   shown.AddRange(frm.lstConnections.Items.Cast(Of String))
                   frm.cmdclose.PerformClick()
               End Sub)
        Popup(310, 160, f.mnudevprop)
        Answer(Sub(dlg)
                   Dim frm = CType(dlg, des.frmSwdevicestats)
                   shown.Add(frm.txtipadd.Text)
                   shown.Add(frm.lstports.Items.Count & " ports")
                   frm.cmdclose.PerformClick()
               End Sub)
        Popup(210, 70, f.mnudevprop)
        Assert.Equal({"R1,Ethernet0", "10.0.0.9", "12 ports"}, shown)
    End Sub

    <Fact>
    Public Sub FrameRelayLinkFollowsItsDeviceAndIsRemovedFromTheDeviceProperties()
        Place("2501", "R1", "10.0.0.1", 60, 60)
        Place("2501", "R2", "10.0.0.2", 300, 150)
        Link("Frame Relay", "Serial0", 70, 70, "Serial0", 310, 160)
        ' The Frame Relay link makes one sub_int_det row for each end, and its ip rows are
        ' connected but have an empty todevice.
        Assert.Equal({"1|R2|Serial0|1|1", "1|R1|Serial0|1|1"}, Rows("select sun_int_num,todevice,tointerface,lineno,to_sub_int_num from sub_int_det"))
        Assert.Equal({"R1|Serial0|", "R2|Serial0|"}, Rows("select hostname,interfacetype,todevice from ip where connected = 1"))
        Mouse(OnCanvas(310, 160), OnCanvas(420, 100))
        Assert.Equal(New Point(425, 105), New Point(f.Line1(0).X2, f.Line1(0).Y2))

        ' This answer opens another window itself: it queues the sub-interface answer, then clicks
        ' the Serial0 item with the real pointer. Because answers are posted, the timer can still
        ' answer the sub-interface dialog while Mouse pumps.
        Answer(Sub(dlg)
                   Dim frm = CType(dlg, des.frmdevicestats)
                   Dim item As Rectangle = frm.lstInterfaces.GetItemRectangle(frm.lstInterfaces.Items.IndexOf("Serial0"))
                   Dim p As Point = frm.lstInterfaces.PointToScreen(item.Location + New Size(5, 5))
                   Answer(Sub(subint)
                              Dim frmsub = CType(subint, des.frmSubintProp)
                              frmsub.lstintname.SelectedIndex = 0
                              ' The OK for the message that cmdremove raises is queued before the
                              ' click.
                              Press("OK")
                              frmsub.cmdremove.PerformClick()
                              frmsub.cmdclose.PerformClick()
                              frm.cmdclose.PerformClick()
                          End Sub)
                   Mouse(p, p)
               End Sub)
        Popup(70, 70, f.mnudevprop)

        ' Removing the sub-interface removes the link: no sub_int_det rows, no connected ip rows,
        ' and the line hidden.
        Assert.Empty(Rows("select * from sub_int_det"))
        Assert.Empty(Rows("select * from ip where connected = 1"))
        Assert.False(f.Line1(0).Visible)
        Assert.Equal(0, des.ModNwDes.ln)

        ' An Ethernet link drawn after the Frame Relay line was moved keeps its labels in ip.
        Place("PC", "PC1", "10.0.0.3", 200, 250)
        ' The connector is dropped at (430,110), where R2 lies after the move.
        Link("Ethernet", "Ethernet0", 430, 110, "Ethernet0", 210, 260)
        Assert.Equal({"R2|Ethernet0|386|159", "PC1|Ethernet0|254|216"}, Rows("select hostname,interfacetype,label_x,label_y from ip where connected = 1"))
    End Sub

    <Fact>
    Public Sub FrameRelayLinkToAnInterfaceWithSubInterfacesThenRemoveTheLastLinkedDevice()
        Place("2501", "R1", "10.0.0.1", 60, 60)
        Place("2501", "R2", "10.0.0.2", 300, 150)
        Place("2501", "R3", "10.0.0.3", 60, 250)
        Place("2501", "R4", "10.0.0.4", 220, 250)
        ' R2's Serial1 is linked to R4 and its Serial0 to R1 by Frame Relay before R3's Frame
        ' Relay connector is dropped.
        Link("Serial", "Serial1", 310, 160, "Serial0", 230, 260)
        Link("Frame Relay", "Serial0", 70, 70, "Serial0", 310, 160)
        ' R2 has no free serial port left: the dialog of the far end offers Serial0, which has a
        ' sub-interface.
        Dim listed As New List(Of String)
        Choose("Serial0", "OK")
        Answer(Sub(dlg)
                   Dim lst = Find(Of ListBox)(dlg, Function(l) True)
                   listed.AddRange(lst.Items.Cast(Of String))
                   lst.SelectedItem = "Serial0"
                   ' If Serial0 cannot be selected, the dialog is closed instead of being left
                   ' open, and the listed items still reach the assertion.
                   If lst.SelectedIndex < 0 Then dlg.Close() Else Find(Of Button)(dlg, Function(b) b.Text = "OK").PerformClick()
               End Sub)
        Drop("Frame Relay", 70, 260)
        Click(310, 160)
        Assert.Equal({"Serial0"}, listed)
        Assert.Equal({"R3|Serial0|3|2"}, Rows("select todevice,tointerface,lineno,sun_int_num from sub_int_det where todevice = 'R3'"))

        ' Removing R3 takes its line 3 away; lines 1 and 2 stay where they were drawn.
        Press("Yes")
        Press("OK")
        Popup(70, 260, f.mnuremdev)
        Assert.Equal(2, des.ModNwDes.ln)
        Assert.Equal({"310,160-230,260", "70,70-310,160"}, f.Line1.Take(2).Select(Function(l) l.X1 & "," & l.Y1 & "-" & l.X2 & "," & l.Y2))
    End Sub

    <Fact>
    Public Sub DeviceModelInformationAndItsEnlargedImage()
        Reply("R1")
        Address("10.0.0.1", "255.0.0.0")
        ' Dropping a router fills the model label and the model picture.
        Drop("2501", 60, 60)
        Assert.Equal("Model: 2501(End of Date)" & vbCrLf & "Access router: 1 Ethernet, 2 Serial", f.lblnetworkdes.Text)
        Assert.NotNull(f.picdevmodel.Image)
        Dim enlarged As Size
        Answer(Sub(dlg)
                   enlarged = CType(dlg, des.frmimageresize).picBox.Image.Size
                   dlg.Close()
               End Sub)
        Dim p As Point = f.picdevmodel.PointToScreen(New Point(20, 20))
        ' Two press-release pairs 50 ms apart make a double-click on the model picture. Unlike the
        ' wait in Mouse, this wait has no deadline.
        Dim done As Boolean = False
        Dim x As New Thread(Sub()
                                Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
                                XTestFakeMotionEvent(d, 0, p.X, p.Y, 0)
                                For i As Integer = 1 To 2
                                    XTestFakeButtonEvent(d, 1, 1, 50)
                                    XTestFakeButtonEvent(d, 1, 0, 50)
                                Next
                                XCloseDisplay(d)
                                done = True
                            End Sub)
        x.Start()
        While Not done
            Application.DoEvents()
        End While
        Pump()
        ' The size is read inside the answer because the window is closed right after.
        Assert.Equal(New Size(240, 120), enlarged)
    End Sub

    <Fact>
    Public Sub RemoveAConnection()
        RouterAndPc()
        Connect()
        ' The connection list is answered with Ethernet0 and Remove, and the message that follows
        ' with OK. Afterwards no ip row is connected or has a line number, and linestart_endx is
        ' empty.
        Choose("Ethernet0", "Remove")
        Press("OK")
        Popup(70, 70, f.mnuremcon)
        Assert.Empty(Rows("select * from ip where connected = 1 or lineno <> 0"))
        Assert.Empty(Rows("select * from linestart_endx"))
        Assert.Equal(0, des.ModNwDes.ln)
        Assert.False(f.Line1(0).Visible)
    End Sub

    <Fact>
    Public Sub RemoveADeviceWithItsConnection()
        RouterAndPc()
        Connect()
        ' Line 2 joins R1 Serial0 to R2 Serial0; then R1, on lines 1 and 2, is moved, and line 3,
        ' R1 Serial1 to R3 Serial0, is drawn after the move.
        Place("2501", "R2", "10.0.0.3", 60, 250)
        Link("Serial", "Serial0", 70, 70, "Serial0", 70, 260)
        Mouse(OnCanvas(70, 70), OnCanvas(100, 80))
        Place("2501", "R3", "10.0.0.4", 220, 250)
        Link("Serial", "Serial1", 110, 90, "Serial0", 230, 260)
        ' These answer the two windows raised when PC1, right-clicked at its position, is removed.
        Press("Yes")
        Press("OK")
        Popup(310, 160, f.mnuremdev)
        Assert.Equal({"R1", "R2", "R3"}, Rows("select hostname from devicenames"))
        Assert.Equal({"R1", "R2", "R3"}, Rows("select distinct hostname from ip"))
        Assert.Equal({"R1|Serial0|1|70|139", "R2|Serial0|1|90|206", "R1|Serial1|2|144|139", "R3|Serial0|2|196|216"},
                     Rows("select hostname,interfacetype,lineno,label_x,label_y from ip where connected = 1 order by lineno,hostname"))
        Assert.Equal({"R1|True|False|1|Serial0", "R2|False|True|1|Serial0", "R1|True|False|2|Serial1", "R3|False|True|2|Serial0"},
                     Rows("select * from linestart_endx order by lineno,hostname"))
        Assert.Equal(2, des.ModNwDes.ln)
        ' The line left to R2 follows it when it moves.
        Mouse(OnCanvas(70, 260), OnCanvas(200, 250))
        ' After the renumbering, the first line is the one to R2, so moving R2 to (200,250) puts
        ' its end at (205,255).
        Assert.Equal(New Point(205, 255), New Point(f.Line1(0).X2, f.Line1(0).Y2))
    End Sub

    <Fact>
    Public Sub SaveADesignStartANewOneAndOpenTheSavedOne()
        RouterAndPc()
        Connect()
        ' The tables are captured before the design is cleared, to compare them after reopening.
        Dim devices = Rows("select * from devicenames")
        Dim interfaces = Rows("select hostname,interfacetype,connected,todevice,tointerface,lineno,label_x,label_y,ip_index from ip")
        Dim addresses = Rows("select hostname,ipadd,maskadd from ip where ipadd <> ''")
        Dim ends = Rows("select * from linestart_endx")
        ' New asks first, and Cancel keeps the unsaved design.
        Press("Cancel")
        f.mnunew.PerformClick()
        Pump()
        Assert.Equal(devices, Rows("select * from devicenames"))
        ' The save dialog gets lab1.dgm, and the message after saving gets OK.
        FileName("lab1.dgm")
        Press("OK")
        f.cmdsaveconf.PerformClick()
        Pump()
        ' After a save, New clears the design without asking; a prompt here would have been
        ' recorded as unexpected.
        f.mnunew.PerformClick()
        Assert.Empty(Rows("select * from devicenames"))
        Assert.Equal(0, des.ModNwDes.ln)

        FileName("lab1.dgm")
        f.cmdopenconffile.PerformClick()
        Pump()
        Assert.Equal(devices, Rows("select * from devicenames"))
        Assert.Equal(interfaces, Rows("select hostname,interfacetype,connected,todevice,tointerface,lineno,label_x,label_y,ip_index from ip"))
        ' An address left empty comes back from the file as UA (unassigned).
        Assert.Equal(addresses, Rows("select hostname,ipadd,maskadd from ip where ipadd <> 'UA'"))
        Assert.Equal(ends, Rows("select * from linestart_endx"))
        ' After reopening there is one line again, starting at (70,70).
        Assert.Equal(1, des.ModNwDes.ln)
        Assert.Equal(New Point(70, 70), New Point(f.Line1(0).X1, f.Line1(0).Y1))
    End Sub

    <Fact>
    Public Sub NetworkDiagramOfTheMainWindowExportsANetworkThatLoadsBack()
        ' The main window on the program folder, and the designer its Network Diagram opens.
        For Each file1 As String In {"defaultr.exp", "defaultr.jpg"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file1), Path.Combine(folder, file1), True)
        Next
        gstrpath = folder
        Dim main As New frmciscocp
        ' The main window is marked as handled, so the timer never treats it as a modal window to
        ' answer or close.
        answered.Add(main)
        main.Show()
        Pump()
        ' The designer from the constructor is disposed, and the one Network Diagram opens takes
        ' its place; Single fails unless there is exactly one.
        f.Dispose()
        main.cmdnetwdgm.PerformClick()
        f = Application.OpenForms.OfType(Of des.frmdesmain)().Single()
        f.Location = New Point(0, 0)
        f.treDevices.ExpandAll()
        Pump()
        RouterAndPc()
        Connect()
        f.txtnetlabel.Text = "Lab one"
        f.txtnetdes.Text = "Two hosts"
        FileName("net.exp")
        ' Export writes net.exp and, next to it, the picture net.jpg, whose pixel at the line's
        ' midpoint must be dark.
        f.cmdexpconf.PerformClick()
        Pump()
        Dim exp As String() = File.ReadAllLines(Path.Combine(folder, "user_conf", "net.exp"))
        Assert.Contains("<2501>", exp)
        Assert.Contains("Two hosts#Lab one", exp)
        Assert.Contains("<dev_coordinates>", exp)
        Using jpg As New Bitmap(Path.Combine(folder, "user_conf", "net.jpg"))
            Dim line = f.Line1(0)
            Assert.True(jpg.GetPixel((line.X1 + line.X2) \ 2, (line.Y1 + line.Y2) \ 2).GetBrightness() < 0.5)
        End Using
        ' No answers the save prompt on exit.
        Press("No")
        f.cmdexit.PerformClick()
        Pump()

        main.butconfigure.PerformClick()
        FileName("net.exp")
        GuiTests.ClickNode(main, "Open Exported File")
        Pump()
        Assert.Equal({"R1", "PC1"}, main.cbocomumember.Items.Cast(Of String)())
        ' The timer is stopped because it would close any visible window, other than the designer,
        ' that has no queued answer. The connections window and the console are driven directly
        ' instead.
        answerer.Stop()
        GuiTests.ClickNode(main, "Interface and Connections")
        Dim connections As frminterfacesandconnections = GuiTests.Open(Of frminterfacesandconnections)()
        Assert.Equal(Path.Combine(folder, "user_conf", "net.jpg"), connections.picrouterdgm.ImageLocation)
        connections.Dispose()
        blnisfrunning = False
        ' R1's console shows the address given in the designer.
        main.cbocomumember.SelectedItem = "R1"
        main.butconsole.PerformClick()
        Dim console As frmconsole = GuiTests.Open(Of frmconsole)()
        ConsoleTests.Type(console, "enable")
        ConsoleTests.Type(console, "show ip interface brief")
        ' R1's console shows the address assigned in the designer.
        Assert.Matches("Ethernet0 +10\.0\.0\.1 ", console.txtoutput.Text)
        console.Close()
        main.Dispose()
    End Sub

    <Fact>
    Public Sub ExitWithoutSavingClearsTheDesign()
        ' Exit answered No disposes the designer, empties devicenames and writes no .dgm file.
        RouterAndPc()
        Press("No")
        f.cmdexit.PerformClick()
        Pump()
        Assert.True(f.IsDisposed)
        Assert.Empty(Rows("select * from devicenames"))
        Assert.Empty(Directory.GetFiles(Path.Combine(folder, "user_conf"), "*.dgm"))
    End Sub

    <Fact>
    Public Sub ExitWithSavingWritesTheDesign()
        RouterAndPc()
        ' Yes on the exit prompt leads to the save dialog, which is answered with exit.dgm; the
        ' file then holds a [PC1] line.
        Press("Yes")
        FileName("exit.dgm")
        f.mnuexit.PerformClick()
        Pump()
        Assert.True(f.IsDisposed)
        Assert.Empty(Rows("select * from devicenames"))
        Assert.Contains("[PC1]", File.ReadAllLines(Path.Combine(folder, "user_conf", "exit.dgm")))
    End Sub

    <Fact>
    Public Sub ConfigureADeviceAndTheCanvasShowsItAgain()
        RouterAndPc()
        ' Configuring R1 reopens the address dialog. The new address replaces the old one on
        ' Ethernet0, leaving one non-empty address.
        Address("10.0.0.5", "255.0.0.0")
        Popup(70, 70, f.mnuconfdev)
        Assert.Equal({"Ethernet0|10.0.0.5"}, Rows("select interfacetype,ipadd from ip where hostname='R1' and ipadd <> ''"))
        ' A row chosen with the arrow keys (no Click) is the one that gets the address.
        Dim chosen As String = ""
        Answer(Sub(dlg)
                   Dim frm = CType(dlg, des.frmIPassign)
                   ' Only SelectedIndex is set, as the arrow keys do, and the row's text is kept
                   ' for the assertion.
                   frm.lstintname.SelectedIndex = 1
                   chosen = frm.lstintname.Text
                   frm.txtipaddress.Text = "11.0.0.1"
                   frm.txtmaskaddress.Text = "255.0.0.0"
                   frm.cmdipassign.PerformClick()
                   frm.cmdclose.PerformClick()
               End Sub)
        Popup(70, 70, f.mnuconfdev)
        Assert.Equal({chosen & "|11.0.0.1"}, Rows("select interfacetype,ipadd from ip where hostname='R1' and ipadd = '11.0.0.1'"))
        ' The screen pixel at canvas (70,70) must equal the icon's pixel (10,10); that is, the
        ' router icon is drawn again with its corner at R1's position (60,60).
        Using icon As New Bitmap(Path.Combine(folder, "router.ico"))
            Assert.Equal(icon.GetPixel(10, 10).ToArgb(), Shown(70, 70).ToArgb())
        End Using
    End Sub
End Class
