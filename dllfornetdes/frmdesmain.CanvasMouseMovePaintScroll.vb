' Handles the network-design canvas and a few menu, panel and text-box handlers on the same form.
' On the canvas it drags a placed device, drags the loose end of a connection line, paints device
' icons and interface labels, and enlarges the scroll area when a device sits near the edge. A
' device drag writes the new position into the shared useddev array and the devicenames table.
' condto_movethe_line then reads the ip and sub_int_det tables to re-anchor each line touching the
' device, and condto_movethelable redraws the labels at both ends. Each redraw sets booldoinvoke
' False, then calls Invalidate and Refresh, because picnetwork_Paint draws only while that flag is
' False and sets it True afterwards.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form

    Private Sub picnetwork_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picnetwork.MouseMove

        ' These are stored before the bounds check, so the line-drawing branches below always use
        ' the latest pointer position.
        line_startx = e.X
        line_starty = e.Y
        ' Pointer positions within 50 pixels of the right or bottom edge, or negative, are ignored
        ' entirely, so a device can never be dropped partly off the canvas.
        If Not check_coordinates(e.X, e.Y) Then Exit Sub
        Dim p As Integer
        ' Three modes are exclusive here: picmove drags the selected device, line_draw stretches
        ' the newest line, and conmove tracks a pending connection without a button held.
        If e.Button = Windows.Forms.MouseButtons.Left And picmove Then
            ' Each listed model gets the router cursor. strico also becomes non-empty, and
            ' picnetwork_Paint needs that before it draws any icon.
            If (seldev = "2501" Or seldev = "2503" Or seldev = "2610" Or seldev = "2620" Or seldev = "805" Or seldev = "806" Or seldev = "1710" _
            Or seldev = "1720" Or seldev = "2621" Or seldev = "3620" Or seldev = "3640" Or seldev = "2610XM" Or seldev = "2620XM" Or seldev = "1905" _
            Or seldev = "1921" Or seldev = "1941" Or seldev = "2611XM" Or seldev = "2621XM") Then
                strico = gstrpath + "/router.ico"
                picnetwork.Cursor = New System.Windows.Forms.Cursor(gstrpath + "/router.ico")
            ElseIf (seldev = "2950" Or seldev = "1912" Or seldev = "2960-24TT-L" Or seldev = "2960-8TC-L" Or seldev = "2970G-24T") Then
                picnetwork.Cursor = New System.Windows.Forms.Cursor(gstrpath + "/switch.ico")
                strico = gstrpath + "/switch.ico"
            ElseIf seldev = "PC" Then
                strico = gstrpath + "/Pc04.ico"
                picnetwork.Cursor = New System.Windows.Forms.Cursor(gstrpath + "/Pc04.ico")
            End If
            ' Column rec of useddev is the moved device: row 0 holds x, row 1 y, row 2 the model
            ' and row 3 the host name.
            If seldev <> "" Then
                useddev(0, rec) = e.X
                useddev(1, rec) = e.Y
                useddev(2, rec) = seldev
                useddev(3, rec) = devicenet
                ' OleDb binds the question marks by position, not by the parameter names, so the
                ' AddWithValue calls must stay in this order.
                Dim cmdread As New OleDbCommand("UPDATE devicenames SET xpos = ?, ypos = ? WHERE hostname = ? ", con)
                cmdread.Parameters.AddWithValue("@xpos", e.X)
                cmdread.Parameters.AddWithValue("@ypos", e.Y)
                ' Nothing is replaced by an empty string so that a value is always bound to the
                ' third marker.
                cmdread.Parameters.AddWithValue("@hostname", If(devicenet, ""))
                cmdread.ExecuteNonQuery()
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
                ' Lines are re-anchored only after the new position is in useddev, because
                ' condto_movethe_line reads the device position back from column rec.
                condto_movethe_line(e.X, e.Y)
                cond_toscrollbar()
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Left And line_draw Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
            ' Example: a pointer at (100, 100) gives a start of (90, 110), and the two lines after
            ' it put the line end at (80, 120).
            line_startx = e.X - 10
            line_starty = e.Y + 10
            ' UBound minus one addresses the line currently being drawn, the slot just below the
            ' array's upper bound.
            Line1(UBound(Line1, 1) - 1).X2 = line_startx - 10
            Line1(UBound(Line1, 1) - 1).Y2 = line_starty + 10
        ElseIf conmove Then
            For p = 0 To dv
                If (useddev(0, p) <> "" And useddev(1, p) <> "") Then
                    ' A device occupies a 50 by 50 box whose top-left corner is its stored
                    ' position; a device at (100, 200) is hit by a pointer at (130, 240).
                    If (e.X >= CDbl(useddev(0, p)) And e.X <= CDbl(useddev(0, p)) + 50 And e.Y >= CDbl(useddev(1, p)) And e.Y <= CDbl(useddev(1, p)) + 50) Then
                        ' The cross cursor is built from the embedded resource bytes through a
                        ' memory stream.
                        Dim stream As New System.IO.MemoryStream(My.Resources.CROSS03)
                        picnetwork.Cursor = New System.Windows.Forms.Cursor(stream)
                    Else
                        picnetwork.Cursor = Cursors.Default
                    End If
                End If
            Next
            ' In this mode line_startx and line_starty equal the raw pointer position, so the
            ' pending line ends 10 pixels left of and 10 below the pointer.
            Line1(ln - 1).X2 = line_startx - 10
            Line1(ln - 1).Y2 = line_starty + 10
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Enlarges the panel's scroll area to 1148 by 720 when any placed device lies within 50 pixels
    ''' of the canvas's right or bottom edge, and otherwise removes scrolling.
    ''' </summary>
    Private Sub cond_toscrollbar()
        ' The size is reset first so that scrolling disappears once no device is near an edge any
        ' more.
        Panel1.AutoScrollMinSize = New Size(0, 0)
        Dim rix As Integer
        Dim riy As Integer
        For i = 0 To dv
            If (useddev(0, i) <> "" And useddev(1, i) <> "") Then
                ' useddev holds strings, so the stored positions are converted to Integer here.
                rix = useddev(0, i)
                riy = useddev(1, i)
                If rix > picnetwork.Width - 50 Then
                    Panel1.AutoScrollMinSize = New Size(1148, 720)
                    Exit For
                ElseIf riy > picnetwork.Height - 50 Then
                    Panel1.AutoScrollMinSize = New Size(1148, 720)
                    Exit For
                End If
            End If
        Next
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub
    ''' <summary>
    ''' Returns True only for points from zero up to the canvas size minus 50; on an 800-pixel-wide
    ''' canvas an x of 750 passes and 751 fails.
    ''' </summary>
    Private Function check_coordinates(ByVal xpos As Integer, ByVal ypos As Integer) As Boolean
        Dim blncheck As Boolean = True
        If xpos < 0 Then blncheck = False
        If ypos < 0 Then blncheck = False
        If xpos > picnetwork.Width - 50 Then blncheck = False
        If ypos > picnetwork.Height - 50 Then blncheck = False
        Return blncheck
    End Function
    ''' <summary>
    ''' Moves every line that ends at the device named by devicenet, first the direct interface
    ''' connections in ip, then the entries in sub_int_det that point at it, and then redraws the
    ''' canvas.
    ''' </summary>
    Private Sub condto_movethe_line(ByVal rix As Integer, ByVal riy As Integer)
        Dim cmdread As OleDbCommand
        Dim readerobj As OleDbDataReader
        Dim lineno As Integer
        Dim labx As Integer
        Dim laby As Integer
        ' The lineno <> 0 condition matters because line numbers are one-based and index Line1 at
        ' lineno minus 1.
        cmdread = New OleDbCommand("select * from ip where hostname = ? and connected = true and lineno <> 0 order by lineno ", con)
        cmdread.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        readerobj = cmdread.ExecuteReader()
        Do While readerobj.Read
            ' The columns are read by ordinal, so a change to the column order of the ip table
            ' breaks these reads.
            lineno = readerobj(7)
            labx = readerobj(9)
            laby = readerobj(10)

            Dim lne As String = fetch_linestartx_endx(lineno)
            ' When the device is the line's start, the start is pinned 30 pixels right and 15 down
            ' from the device corner; a device at (200, 100) gives (230, 115).
            If lne = "s" Then
                Dim xpos As String = (useddev(0, rec))
                Dim ypos As String = (useddev(1, rec))
                Line1(lineno - 1).X1 = CDbl(xpos) + 30
                Line1(lineno - 1).Y1 = CDbl(ypos) + 15
                condto_movethelable(devicenet, lineno)
            ElseIf lne = "e" Then
                Line1(lineno - 1).X2 = line_startx + 5
                Line1(lineno - 1).Y2 = line_starty + 5
                condto_movethelable(devicenet, lineno)
            End If
        Loop
        readerobj.Close()
        cmdread = New OleDbCommand("select * from sub_int_det where todevice=? and lineno <> 0 order by lineno ", con)
        cmdread.Parameters.AddWithValue("@todevice", If(devicenet, ""))
        readerobj = cmdread.ExecuteReader()
        Do While readerobj.Read
            ' sub_int_det uses different ordinals: the line number is column 3.
            lineno = readerobj(3)
            labx = readerobj(4)
            laby = readerobj(5)

            Dim lne As String = fetch_linestartx_endx(lineno)
            If lne = "s" Then
                Dim xpos As String = (useddev(0, rec))
                Dim ypos As String = (useddev(1, rec))
                Line1(lineno - 1).X1 = CDbl(xpos) + 30
                Line1(lineno - 1).Y1 = CDbl(ypos) + 15
                condto_movethelable(devicenet, lineno)
            ElseIf lne = "e" Then
                Line1(lineno - 1).X2 = line_startx + 5
                Line1(lineno - 1).Y2 = line_starty + 5
                condto_movethelable(devicenet, lineno)
            End If
        Loop
        readerobj.Close()
        ' The picture's image is cleared so the forced repaint and paintpic start from an empty
        ' background.
        picnetwork.Image = Nothing
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
        pic_refresh = True
        paintpic("")
    End Sub
    ''' <summary>
    ''' Redraws the labels at both ends of one line after a device move. The host_name argument is
    ''' replaced by the moved device's name from useddev column rec.
    ''' </summary>
    Private Sub condto_movethelable(ByVal host_name As String, ByVal line_no As Integer)
        Dim cmdread As OleDbCommand
        Dim readerobj As OleDbDataReader
        Dim ipindex As String = ""
        Dim ipfromdb As String = ""
        Dim subnetfromdb As String = ""
        Dim p As Integer
        Dim drawfrompos As Integer
        Dim drawendpos As Integer
        host_name = useddev(3, rec)
        move_drawint(line_no, host_name)
        host_name = useddev(3, rec)
        cmdread = New OleDbCommand("select * from ip where lineno = ? and hostname = ? ", con)
        cmdread.Parameters.AddWithValue("@lineno", line_no)
        cmdread.Parameters.AddWithValue("@hostname", If(host_name, ""))
        readerobj = cmdread.ExecuteReader()
        frame_connection = False
        ' A direct ip row for the line is used first. Otherwise the interface is found through
        ' sub_int_det, whose ref column joins to ip_index, and frame_connection marks that path.
        If readerobj.HasRows Then
            readerobj.Read()
            ipindex = readerobj(0)
            ipfromdb = readerobj(5)
            subnetfromdb = readerobj(6)
            readerobj.Close()
        Else
            readerobj.Close()
            cmdread = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].[lineno] = ? and  [ip].hostname = ? ", con)
            cmdread.Parameters.AddWithValue("@lineno", line_no)
            cmdread.Parameters.AddWithValue("@hostname", If(host_name, ""))
            readerobj = cmdread.ExecuteReader()
            If readerobj.HasRows Then
                readerobj.Read()
                frame_connection = True
                ipindex = readerobj(0)
                ' In the joined row the ip table's columns come first, so the values sit at
                ' ordinals 14 and 15 instead of 5 and 6.
                ipfromdb = readerobj(14)
                subnetfromdb = readerobj(15)
            End If
            readerobj.Close()
        End If
        If ipfromdb <> "" Then
            ' The value read into ipfromdb is matched against the device names in row 3 to find p,
            ' the device at the other end of the line.
            For p = 0 To dv
                If useddev(3, p) <> "" Then
                    If useddev(3, p) = ipfromdb Then
                        Exit For
                    End If
                End If
            Next
            drawfrompos = useddev(0, rec)
            drawendpos = useddev(1, rec)
            ' The first label is drawn from the moved device (rec) towards p at the moved device's
            ' position. host_name then switches to the other device for the second lookup.
            drawlbl_move(line_no, rec, p, ipindex, drawfrompos, drawendpos, ipfromdb, subnetfromdb)
            host_name = useddev(3, p)
        End If
        cmdread = New OleDbCommand("select * from ip where lineno = ? and hostname = ? ", con)
        cmdread.Parameters.AddWithValue("@lineno", line_no)
        cmdread.Parameters.AddWithValue("@hostname", If(host_name, ""))
        readerobj = cmdread.ExecuteReader()
        frame_connection = False
        If readerobj.HasRows Then
            readerobj.Read()
            ipindex = readerobj(0)
            ipfromdb = readerobj(5)
            subnetfromdb = readerobj(6)
            readerobj.Close()
        Else
            readerobj.Close()
            cmdread = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].[lineno] = ? and  [ip].hostname = ? ", con)
            cmdread.Parameters.AddWithValue("@lineno", line_no)
            cmdread.Parameters.AddWithValue("@hostname", If(host_name, ""))
            readerobj = cmdread.ExecuteReader()
            frame_connection = True
            If readerobj.HasRows Then
                readerobj.Read()
                ipindex = readerobj(0)
                ipfromdb = readerobj(14)
                subnetfromdb = readerobj(15)
            End If
            readerobj.Close()
        End If
        drawfrompos = useddev(0, p)
        drawendpos = useddev(1, p)
        ' The second call swaps rec and p and passes the other device's position, so both ends of
        ' the line get their labels.
        drawlbl_move(line_no, p, rec, ipindex, drawfrompos, drawendpos, ipfromdb, subnetfromdb)
        ' The flag is reset so that later drawing starts from the direct-connection case.
        frame_connection = False
    End Sub
    ''' <summary>
    ''' Returns "s" when devicenet is the start of the given line and "e" when it is the end, with
    ''' start winning if both flags are set.
    ''' </summary>
    Private Function fetch_linestartx_endx(ByVal line_no As Integer) As String
        Dim cmdline As OleDbCommand = New OleDbCommand("select *  from linestart_endx where hostname=? and lineno=?", con)
        cmdline.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        cmdline.Parameters.AddWithValue("@lineno", line_no)
        Dim rdrline As OleDbDataReader = cmdline.ExecuteReader()
        Dim blnendx As Boolean
        Dim blnstx As Boolean
        Dim rval As String
        ' With no matching row both flags stay False and rval stays Nothing, which equals neither
        ' "s" nor "e", so the caller leaves the line alone.
        If rdrline.HasRows Then
            rdrline.Read()
            blnstx = rdrline(1)
            blnendx = rdrline(2)
        End If
        rdrline.Close()

        If blnstx = True Then
            rval = "s"
        ElseIf blnendx = True Then
            rval = "e"
        End If
        Return rval
    End Function
    Private Sub picnetwork_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picnetwork.MouseUp
        picnetwork.Cursor = Cursors.Default
        ' A repaint is forced only when a device exists, and line drawing always ends on button
        ' release.
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
        line_draw = False
    End Sub

    Private Sub picnetwork_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picnetwork.Paint
        Dim p As Integer
        Dim xpos As Integer
        Dim ypos As Integer
        Dim font1 As New Font("Arial", 10, FontStyle.Regular)
        Dim brush1 As New SolidBrush(Color.Black)
        ' Paint events that arrive while the flag is True draw nothing from this handler; the
        ' redraw helpers clear it first.
        If booldoinvoke = True Then Exit Sub
        If strico <> "" Then
            For p = 0 To dv
                If (useddev(0, p) <> "" And useddev(1, p) <> "") Then
                    ' Row 4 of useddev holds the image file path. Each icon is loaded, drawn at
                    ' the device corner with its name 30 pixels below, and disposed.
                    Dim image1 As New Bitmap(useddev(4, p))
                    xpos = useddev(0, p)
                    ypos = useddev(1, p)
                    e.Graphics.DrawImage(image1, xpos, ypos)
                    e.Graphics.DrawString(useddev(3, p), font1, brush1, xpos, ypos + 30)
                    image1.Dispose()
                End If
            Next
        End If
        ' Called on each paint, this sets the scroll minimum to 1456 by 876 when a device is near
        ' an edge. It overrides the 1148 by 720 set by cond_toscrollbar.
        proctoenable_picboxscrollbar()
        Dim param() As String
        ' strint_text holds entries in the form text#x#y and keeps one spare slot at its upper
        ' bound, so the loop stops one short. For example, label#120#80 draws "label" at (120,
        ' 80).
        If UBound(strint_text, 1) > 0 Then
            For p = 0 To UBound(strint_text, 1) - 1
                param = Split(strint_text(p), "#")
                xpos = CInt(param(1))
                ypos = CInt(param(2))
                e.Graphics.DrawString(param(0), font1, brush1, xpos, ypos)
            Next
        End If
        ' Setting the flag here means the next paint is skipped unless a caller clears it again.
        booldoinvoke = True
    End Sub
    Private Sub proctoenable_picboxscrollbar()
        Dim xpos As Integer
        Dim ypos As Integer
        Dim p As Integer
        For p = 0 To dv
            If (useddev(0, p) <> "" And useddev(1, p) <> "") Then
                Dim image1 As New Bitmap(useddev(4, p))
                image1.Dispose()
                xpos = useddev(0, p)
                ypos = useddev(1, p)
                If xpos > picnetwork.Width - 50 Then
                    Panel1.AutoScrollMinSize = New Size(1456, 876)
                    Exit For
                ElseIf ypos > picnetwork.Height - 50 Then
                    Panel1.AutoScrollMinSize = New Size(1456, 876)
                    Exit For
                End If
            End If
        Next
    End Sub

    Private Sub txtnetdes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtnetdes.KeyPress
        Dim validchar As String = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789." & Chr(Keys.Back) & "." & ChrW(Keys.Enter) & ChrW(Keys.Tab) & " "
        ' Any key not in the list is swallowed. Letters, digits, period, space, backspace, Enter
        ' and Tab pass through to the text box.
        If validchar.Contains(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub


    Private Sub mnuexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuexit.Click
        blncancelclk = False
        Me.Close()
    End Sub
    Private Sub mnunew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnunew.Click
        Dim option_user As Integer
        If picedit = True And mnusave_file = False Then 'the condition for the msgbox to display
            ' OkCancel (1) Or AbortRetryIgnore (2) gives 3, the Yes/No/Cancel button set, so vbYes
            ' can come back; Yes saves, No goes on to clear the lab, and Cancel keeps it.
            option_user = MsgBox("Do you want to save the network", MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, "Save the Network?")
            If option_user = vbYes Then 'the condition if the user wants t save his file.
                proctoquitwith_saving()
            ElseIf option_user = vbCancel Then
                Exit Sub
            End If
        End If
        ' The lines are removed from the shape container before ln is reset below, because the
        ' loop needs the old count.
        picnetwork.Image = Nothing
        picnetwork.Refresh()
        For i As Integer = 0 To ln - 1
            ShapeCon.Shapes.Remove(Line1(i))
            Line1(i).Visible = False
            Line1(i).Name = ""

        Next
        booldoinvoke = True
        blncancelclk = False 'for the mouse up hence it will not allow the drawing of the lines
        endcon = False ' to check weather the connection is cancelled or not
        picedit = False ' to changes have been made by the user
        init_txtclk = False 'to check the intial focus of the network label   
        init_txtclk1 = False 'to check the intial focus of the network label  
        r = 0 'to update the network label as the text chnages
        delete_tableentries()
        dv = 0 'to get the device no of auto and manual devices
        s = 0
        p = 0
        rec = 0
        ln = 0
        ' This leaves a single device column with the five rows x, y, model, host name and image
        ' path, all empty.
        ReDim useddev(4, dv)
        nodeclick = False
        mnusave_file = False
        ' Line1 and strint_text go back to one empty slot, matching the spare-slot use in
        ' MouseMove and Paint.
        ReDim Line1(0)
        ReDim strint_text(0)
        seldevcat = ""
        txtnetlabel.Text = ""
        txtnetlabel.Text = "Enter the Lab Title here"
        txtnetdes.Text = ""
        txtnetdes.Text = "Please enter the description of the lab here"
    End Sub
    Private Sub panel_devicemodelinfo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles panel_devicemodelinfo.MouseEnter
        ' Wheel messages go to the focused control, so the panel takes focus on entry in order to
        ' receive MouseWheel.
        panel_devicemodelinfo.Focus()
    End Sub
    Private Sub panel_devicemodelinfo_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles panel_devicemodelinfo.MouseWheel

        ' Each wheel notch moves the panel two units. The value is clamped to Minimum or Maximum
        ' because ScrollProperties.Value throws when set outside its range.
        If e.Delta > 0 Then
            If (panel_devicemodelinfo.VerticalScroll.Value - 2) >= panel_devicemodelinfo.VerticalScroll.Minimum Then
                panel_devicemodelinfo.VerticalScroll.Value -= 2
            Else
                panel_devicemodelinfo.VerticalScroll.Value = panel_devicemodelinfo.VerticalScroll.Minimum
            End If
        Else
            If (panel_devicemodelinfo.VerticalScroll.Value + 2) <= panel_devicemodelinfo.VerticalScroll.Maximum Then
                panel_devicemodelinfo.VerticalScroll.Value += 2
            Else
                panel_devicemodelinfo.VerticalScroll.Value = panel_devicemodelinfo.VerticalScroll.Maximum
            End If
        End If
    End Sub

    Private Sub buthide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buthide.Click
        lblnetworkdes.Visible = False
        picdevmodel.Visible = False
        ' The third table row is collapsed to zero absolute height, and the canvas is repainted
        ' because its visible area changed.
        TableLayoutPanel1.RowStyles.Item(2).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles.Item(2).Height = 0
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub
    Private Sub picdevmodel_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picdevmodel.DoubleClick
        Dim frmobj As New frmimageresize(strdevmodelimgpath)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
        ' explicitly here.
        frmobj.ShowDialog()
        frmobj.Dispose()
    End Sub

    Private Sub frmdesmain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' Resizing and scrolling trigger a full repaint only when at least one device has been
        ' placed.
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
    End Sub
    Private Sub Panel1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles Panel1.Scroll
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
    End Sub
End Class
