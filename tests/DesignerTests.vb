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

    <DllImport("libX11.so.6")> Private Shared Function XOpenDisplay(ByVal name As IntPtr) As IntPtr
    End Function
    <DllImport("libX11.so.6")> Private Shared Function XCloseDisplay(ByVal display As IntPtr) As Integer
    End Function
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeMotionEvent(ByVal display As IntPtr, ByVal screen As Integer, ByVal x As Integer, ByVal y As Integer, ByVal delay As ULong) As Integer
    End Function
    <DllImport("libXtst.so.6")> Private Shared Function XTestFakeButtonEvent(ByVal display As IntPtr, ByVal button As Integer, ByVal press As Integer, ByVal delay As ULong) As Integer
    End Function

    Private ReadOnly answers As New Queue(Of Action(Of Form))
    Private ReadOnly answerer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly answered As New HashSet(Of Form)
    Private unexpected As String = ""
    Private ReadOnly folder As String
    Private f As des.frmdesmain

    Public Sub New()
        TestDb.Fresh()
        folder = App_path()
        ' The art the build puts in the program folder, where a shadow copy of the assemblies
        ' runs: the designer's folder and that of its own assembly (frmimageresize).
        For Each art As String In {"router.ico", "switch.ico", "Pc04.ico", "serial.ico", "router.png", "switch.png", "pc.png"}
            Dim built As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, art)
            File.Copy(built, Path.Combine(folder, art), True)
            File.Copy(built, Path.Combine(Path.GetDirectoryName(GetType(des.frmdesmain).Assembly.Location), art), True)
        Next
        des.ModNwDes.gstrpath = folder
        des.ModNwDes.procto_accdatabase()
        Directory.CreateDirectory(Path.Combine(folder, "user_conf"))
        Directory.CreateDirectory(Path.Combine(folder, "labs"))
        AddHandler answerer.Tick, AddressOf AnswerModal
        answerer.Start()
        f = New des.frmdesmain With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0)}
        f.Show()
        f.treDevices.ExpandAll()
        Pump()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not f.IsDisposed Then
            answers.Clear()
            f.Dispose()
        End If
        answerer.Dispose()
        des.ModNwDes.con.Close()
        Assert.Equal("", unexpected)
    End Sub

    Private Sub AnswerModal(ByVal sender As Object, ByVal e As EventArgs)
        For Each dlg As Form In Application.OpenForms
            If dlg IsNot f AndAlso dlg.Visible AndAlso Not answered.Contains(dlg) Then
                answered.Add(dlg)
                If answers.Count = 0 Then
                    unexpected &= "[" & dlg.Text & "] "
                    dlg.Close()
                Else
                    ' Posted, so that the timer is free to answer a window that this answer opens.
                    Dim act As Action(Of Form) = answers.Dequeue()
                    dlg.BeginInvoke(act, dlg)
                End If
                Exit For
            End If
        Next
    End Sub

    Private Sub Answer(ByVal act As Action(Of Form))
        answers.Enqueue(act)
    End Sub

    ''' <summary>Answers the next modal window by pressing its button of that text.</summary>
    Private Sub Press(ByVal button As String)
        Answer(Sub(dlg) Find(Of Button)(dlg, Function(b) b.Text.Replace("&", "") = button).PerformClick())
    End Sub

    ''' <summary>Answers the next InputBox with a text.</summary>
    Private Sub Reply(ByVal text As String)
        Answer(Sub(dlg)
                   Find(Of TextBox)(dlg, Function(t) True).Text = text
                   Find(Of Button)(dlg, Function(b) b.Text.Replace("&", "") = "OK").PerformClick()
               End Sub)
    End Sub

    ''' <summary>Answers the next file dialog with a file of the program folder.</summary>
    Private Sub FileName(ByVal name As String)
        Answer(Sub(dlg)
                   Find(Of ComboBox)(dlg, Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Path.Combine(folder, "user_conf", name)
                   Find(Of Button)(dlg, Function(b) b.Text.Replace("&", "") = "Save" Or b.Text.Replace("&", "") = "Open").PerformClick()
               End Sub)
    End Sub

    ''' <summary>Answers the next list dialog (frminterfaces, frmremcon) with an item and a button.</summary>
    Private Sub Choose(ByVal item As String, ByVal button As String)
        Answer(Sub(dlg)
                   Dim lst = Find(Of ListBox)(dlg, Function(l) l.Items.Contains(item))
                   lst.SelectedItem = item
                   Find(Of Button)(dlg, Function(b) b.Text = button).PerformClick()
               End Sub)
    End Sub

    Private Shared Function Find(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso match(CType(c, T)) Then Return CType(c, T)
            Dim inner As T = Find(c, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Private Shared Sub Pump()
        For i As Integer = 1 To 20
            Application.DoEvents()
            Thread.Sleep(5)
        Next
    End Sub

    ''' <summary>Presses the pointer at one screen point, moves it and releases it at another.</summary>
    Private Sub Mouse(ByVal from As Point, ByVal [to] As Point, Optional ByVal button As Integer = 1)
        Dim done As Boolean = False
        Dim x As New Thread(Sub()
                                Dim d As IntPtr = XOpenDisplay(IntPtr.Zero)
                                XTestFakeMotionEvent(d, 0, from.X, from.Y, 0)
                                XTestFakeButtonEvent(d, button, 1, 150)
                                For i As Integer = 1 To 4
                                    XTestFakeMotionEvent(d, 0, from.X + ([to].X - from.X) * i \ 4, from.Y + ([to].Y - from.Y) * i \ 4, 150)
                                Next
                                XTestFakeButtonEvent(d, button, 0, 200)
                                XCloseDisplay(d)
                                done = True
                            End Sub)
        x.Start()
        Dim deadline As Date = Now.AddSeconds(30)
        While Not done And Now < deadline
            Application.DoEvents()
            Thread.Sleep(5)
        End While
        Pump()
    End Sub

    Private Function OnCanvas(ByVal x As Integer, ByVal y As Integer) As Point
        Return f.picnetwork.PointToScreen(New Point(x, y))
    End Function

    ''' <summary>Drags a palette leaf onto the canvas.</summary>
    Private Sub Drop(ByVal leaf As String, ByVal x As Integer, ByVal y As Integer)
        Dim node As TreeNode = Nothing
        For Each group As TreeNode In f.treDevices.Nodes
            For Each n As TreeNode In group.Nodes
                If n.Text = leaf Then node = n
            Next
        Next
        node.EnsureVisible()
        Pump()
        Dim b As Rectangle = node.Bounds
        Mouse(f.treDevices.PointToScreen(New Point(b.X + 10, b.Y + b.Height \ 2)), OnCanvas(x, y))
    End Sub

    Private Sub Click(ByVal x As Integer, ByVal y As Integer, Optional ByVal button As Integer = 1)
        Mouse(OnCanvas(x, y), OnCanvas(x, y), button)
    End Sub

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

    ''' <summary>A 2501 router R1 at (60,60) and a PC PC1 at (300,200), each with an address.</summary>
    Private Sub RouterAndPc()
        Reply("R1")
        Address("10.0.0.1", "255.0.0.0")
        Drop("2501", 60, 60)
        Reply("PC1")
        Address("10.0.0.2", "255.0.0.0")
        Drop("PC", 300, 200)
    End Sub

    ''' <summary>Connects R1 Ethernet0 to PC1 Ethernet0 with an Ethernet cable.</summary>
    Private Sub Connect()
        Choose("Ethernet0", "OK")
        Drop("Ethernet", 70, 70)
        Choose("Ethernet0", "OK")
        Click(310, 210)
    End Sub

    <Fact>
    Public Sub OpenTheDesignerWithAnEmptyCanvas()
        Assert.Equal(4, f.treDevices.Nodes.Count)
        Assert.Equal(6, f.treDevices.Nodes(3).Nodes.Count)
        Assert.Empty(Rows("select * from devicenames"))
        Assert.False(f.picdevmodel.Visible)
    End Sub
    <Fact>
    Public Sub AddARouterWithASlotModuleASwitchAndAPcFromThePalette()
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
                   Press("OK")
                   frm.cmdipassign.PerformClick()
                   frm.txtipaddress.Text = "10.0.0.1"
                   frm.cmdipassign.PerformClick()
                   frm.cmdclose.PerformClick()
               End Sub)
        Drop("2621XM", 60, 60)
        Reply("SW 1")
        Address("10.0.0.9", "255.0.0.0")
        Drop("2950", 200, 60)
        Reply("")
        Drop("PC", 300, 200)
        Reply("PC1")
        Address("10.0.0.2", "255.0.0.0")
        Drop("PC", 300, 200)

        Assert.Equal({"R1|60|60", "SW1|200|60", "PC1|300|200"}, Rows("select hostname,xpos,ypos from devicenames"))
        Assert.Equal({"FastEthernet0/0|10.0.0.1", "FastEthernet0/1|", "WAN Slot 0/Serial0|", "WAN Slot 0/Serial1|"},
                     Rows("select interfacetype,ipadd from ip where hostname='R1' order by ip_index"))
        Assert.Equal("FastEthernet1|10.0.0.9|NA", Rows("select interfacetype,ipadd,todevice from ip where hostname='SW1' order by ip_index")(0))
        Assert.Equal(13, Rows("select * from ip where hostname='SW1'").Count)
        Assert.Single(Rows("select * from switch_macaddr where dev_name='SW1'"))
        Assert.Equal({"Ethernet0|10.0.0.2"}, Rows("select interfacetype,ipadd from ip where hostname='PC1'"))
    End Sub
End Class
