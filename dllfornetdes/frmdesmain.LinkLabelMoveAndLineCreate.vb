' Creates connection lines on the network diagram in picnetwork and repositions their interface
' labels, storing label positions in the ip and sub_int_det tables through the open OLE DB
' connection con. condfor_selected_device_interface hit-tests the mouse against device icons and
' lists that device's free interfaces in a modal dialog. On confirmation it calls
' create_linecontrol to add a LineShape running from the mouse point to the device. drawlbl_move
' later works out a label point for an existing line, saves it and appends it to strint_text for
' repainting. These methods share form state: Line1 with its counter ln, useddev (row 0 x, row 1
' y, row 3 name), seldev and booldoinvoke.
Option Explicit On
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbCommand

Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
#End Region
#Region "LaPTOPDES part2"

    ''' <summary>
    ''' Places the label of line line_num (1-based into Line1), near the moved point (new_x, new_y)
    ''' and pulled toward device todev_num. It stores the position against device dev_num in the
    ''' database and queues a "label#x#y" entry for drawing.
    ''' </summary>
    Public Sub drawlbl_move(ByVal line_num As Integer, ByVal dev_num As Int32, ByVal todev_num As Int32, ByVal int_name As String, ByVal new_x As Integer, ByVal new_y As Integer, ByVal todev As String, ByVal toint As String)
        Dim strint As String
        Dim i As Integer
        Dim linex1, linex2, liney1, liney2 As Integer
        Dim xcoor As Integer
        Dim ycoor As Integer
        Dim xcoor1 As Integer
        Dim ycoor1 As Integer

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim ok As String
        Dim devname As String
        Dim splitdev() As String
        Dim splitint() As String
        Dim strInterface As String
        Dim interface_name As String
        Dim Lefterface As String
        Dim Righterface As String
        Dim prevdevoflabel As String = ""

        strint = int_name              'to hold int name from device
        ' Builds a short label from int_name. For "fe0/1" the part before the slash gives "f" &
        ' "0" = "f0" and strint becomes "1", so the label is "f0/1".
        splitint = Split((int_name), "/")       'splitting the int name
        If UBound(splitint) > 0 Then
            prevdevoflabel = Microsoft.VisualBasic.Left(splitint(0), 1)
            Righterface = Microsoft.VisualBasic.Right(splitint(0), 1)
            prevdevoflabel = prevdevoflabel & Righterface
            strint = splitint(1)
        End If
        ' Keeps only the first and last characters of a longer name, so "Serial1" becomes "S1".
        If Len(strint) > 1 Then           'to get actual int name with no. as like fe 0/0
            Lefterface = Microsoft.VisualBasic.Left(strint, 1)
            Righterface = Microsoft.VisualBasic.Right(strint, 1)
            ok = Microsoft.VisualBasic.Left(Righterface, 1)
            ' Codes 49 to 57 are the digits 1 to 9. If strint ends in anything else, including
            ' "0", the last character of the whole int_name is used instead.
            If Not (Asc(ok) >= 49 And Asc(ok) <= 57) Then
                Righterface = Microsoft.VisualBasic.Right(int_name, 1)
            End If
            interface_name = Lefterface & Righterface
        Else
            interface_name = strint
        End If
        If prevdevoflabel <> "" Then
            strInterface = prevdevoflabel & "/" & interface_name
        Else
            strInterface = interface_name
        End If
        i = 0
        ' Takes the absolute width and height of the line's bounding box. Halving them below gives
        ' an offset that reaches the line's middle.
        linex1 = Line1(line_num - 1).X1
        linex2 = Line1(line_num - 1).X2
        liney1 = Line1(line_num - 1).Y1
        liney2 = Line1(line_num - 1).Y2
        xcoor = 0
        ycoor = 0
        If linex1 > linex2 Then
            xcoor = linex1 - linex2
        Else
            xcoor = linex2 - linex1
        End If
        If liney1 > liney2 Then
            ycoor = liney1 - liney2
        Else
            ycoor = liney2 - liney1
        End If
        ' Integer assignment from "/" rounds to even, so a width of 45 gives 22.
        xcoor = xcoor / 2
        ycoor = ycoor / 2
        ' Caps the x offset at 34 when the point lies right of the target device and at 44
        ' otherwise. Larger offsets are counted down to that cap one step at a time.
        If new_x > useddev(0, todev_num) Then
            Do While new_x - xcoor <= new_x - 35
                xcoor = xcoor - 1
            Loop
        Else
            Do While new_x + xcoor >= new_x + 45
                xcoor = xcoor - 1
            Loop
        End If

        ' Caps the y offset at 44 when the point lies below the target device. Otherwise the loop
        ' condition reduces to ycoor >= 60, because new_x appears on both sides, so the cap is 59.
        If new_y > useddev(1, todev_num) Then
            Do While new_y - ycoor <= new_y - 45
                ycoor = ycoor - 1
            Loop
        Else
            Do While new_x + ycoor >= new_x + 60
                ycoor = ycoor - 1
            Loop
        End If
        ' Moves the label from the new point back toward the target device's corner on each axis.
        If new_x > useddev(0, todev_num) Then
            xcoor1 = new_x - xcoor
        Else
            xcoor1 = new_x + xcoor
        End If

        If new_y > useddev(1, todev_num) Then
            ycoor1 = new_y - ycoor
        Else
            ycoor1 = new_y + ycoor
        End If
        'to process frame relay lbl updation
        devname = useddev(3, dev_num)
        Dim OK1, OK2 As String
        splitdev = Split(CStr(xcoor1), ",")
        If UBound(splitdev) > 0 Then
            xcoor1 = splitdev(0)
        End If
        splitdev = Split(CStr(ycoor1), ",")
        If UBound(splitdev) > 0 Then
            ycoor1 = splitdev(0)
        End If
        ' A Frame Relay selection, or a frame_connection, stores the label in sub_int_det. Other
        ' links store it in the ip row matched by hostname and the per-device line number.
        If seldev IsNot Nothing Then
            If seldev = "Frame Relay" Or frame_connection Then   'if fr int 
                Dim ref As Integer
                ok2 = "SELECT ip_index FROM ip where hostname = ? and interfacetype = ? "
                cmd = New OleDbCommand(ok2, con)
                ' Finds the ip_index of the moved interface. When no row matches, ref stays 0 and
                ' the update below matches only rows whose ref is 0.
                cmd.Parameters.AddWithValue("@hostname", If(devname, ""))
                cmd.Parameters.AddWithValue("@interfacetype", If(int_name, ""))
                dr = cmd.ExecuteReader
                If dr.HasRows Then
                    dr.Read()
                    ref = dr(0)
                End If
                dr.Close()
                'to update labels in sub_int
                ok2 = "UPDATE sub_int_det SET label_x = " & xcoor1 & " ,label_y = " & ycoor1 & " where ref = " & ref & " and todevice = ? and tointerface = ?"
                cmd = New OleDbCommand(ok2, con)
                cmd.Parameters.AddWithValue("@todevice", If(todev, ""))
                cmd.Parameters.AddWithValue("@tointerface", If(toint, ""))
                cmd.ExecuteNonQuery()
            Else
                'getting int coors --> here line num used bcoz in ip table linenos are int dev based not globally i.e LINENO=1 OF R11 AND FILE LINENO=1 ARE SAME
                ok1 = "UPDATE ip SET label_x = " & xcoor1 & " ,label_y = " & ycoor1 & " where hostname = ? and lineno = " & line_num
                cmd = New OleDbCommand(ok1, con)
                cmd.Parameters.AddWithValue("@hostname", If(devname, ""))
                cmd.ExecuteNonQuery()
            End If
        ElseIf frame_connection Then    'code added here to update LABELS with X nd Y positions on moving line, now it handles both FR and other ints
            Dim ref As Integer
            ok2 = "SELECT ip_index FROM ip where hostname = ? and interfacetype = ? "
            cmd = New OleDbCommand(ok2, con)
            cmd.Parameters.AddWithValue("@hostname", If(devname, ""))
            cmd.Parameters.AddWithValue("@interfacetype", If(int_name, ""))
            dr = cmd.ExecuteReader
            If dr.HasRows Then
                dr.Read()
                ref = dr(0)
            End If
            dr.Close()
            'to update labels in sub_int
            ok2 = "UPDATE sub_int_det SET label_x = " & xcoor1 & " ,label_y = " & ycoor1 & " where ref = " & ref & " and todevice = ? and tointerface = ?"
            cmd = New OleDbCommand(ok2, con)
            cmd.Parameters.AddWithValue("@todevice", If(todev, ""))
            cmd.Parameters.AddWithValue("@tointerface", If(toint, ""))
            cmd.ExecuteNonQuery()
        Else
            'getting int coors --> here line num used bcoz in ip table linenos are int dev based not globally i.e LINENO=1 OF R11 AND FILE LINENO=1 ARE SAME
            ok1 = "UPDATE ip SET label_x = " & xcoor1 & " ,label_y = " & ycoor1 & " where hostname = ? and lineno = " & line_num
            cmd = New OleDbCommand(ok1, con)
            cmd.Parameters.AddWithValue("@hostname", If(devname, ""))
            cmd.ExecuteNonQuery()
        End If

        'to add new positions of lbls to lines
        strint_text(UBound(strint_text)) = strInterface & "#" & xcoor1 & "#" & ycoor1
        ReDim Preserve strint_text(UBound(strint_text) + 1)
        ' Resetting booldoinvoke and calling Refresh repaints the picture box at once, so the new
        ' label appears without waiting for the message loop.
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub
    ''' <summary>
    ''' Draws the bitmap carried by a drag operation onto the PictureBox that raised the event, at
    ''' the event's X and Y.
    ''' </summary>
    Private Sub create_graphics(ByVal sender As Object, _
                            ByVal e As System.Windows.Forms.DragEventArgs)
        Dim g As Graphics

        ' Create a graphics object from the PictureBox
        ' control that raised this event.
        Dim pBox As PictureBox = CType(sender, PictureBox)
        g = pBox.CreateGraphics()

        ' Draw an image on the PictureBox control represented 
        ' by the graphics object.

        g.DrawImage(e.Data.GetData(DataFormats.Bitmap), _
            New Point(e.X, e.Y))
    End Sub
    ''' <summary>
    ''' Finds the device icon under localmouseposition, offers its free interfaces and starts a new
    ''' line from it. Only the first matching device is handled, because of Exit For.
    ''' </summary>
    Private Sub condfor_selected_device_interface(ByVal xpos As Int32, ByVal ypos As Int32)

        Dim cmd1 As OleDbCommand
        Dim dr1, dr2 As OleDbDataReader
        Dim strfreeint As String = ""
        Dim frm1 As frminterfaces = New frminterfaces
        Dim i, freeinterfacecount, localmousex, localmousey As Integer
        Dim path1 As String
        localmousex = localmouseposition.X            'local x position
        localmousey = localmouseposition.Y

        For i = 0 To dv - 1
            ' Hit test against a 30 by 30 icon box whose top-left corner is at useddev(0, i),
            ' useddev(1, i).
            If localmousex >= useddev(0, i) And localmousex <= useddev(0, i) + 30 And localmousey >= useddev(1, i) And localmousey <= useddev(1, i) + 30 Then
                ' Maps the selected link type to the interface category stored in ip: Frame Relay
                ' to Serial, and Fast or Gigabit Ethernet to Ethernet.
                int_cat = seldev
                If int_cat = "Frame Relay" Then
                    int_cat = "Serial"
                ElseIf int_cat = "Fast Ethernet" Then
                    int_cat = "Ethernet"
                ElseIf int_cat = "Gigabit Ethernet" Then
                    int_cat = "Ethernet"
                End If
                pre_dev_num = i 'to get the index of the selected device
                ' Anchors the line end at the icon's right edge, halfway down. For an icon at
                ' (100, 50) that is (130, 65).
                localmousex = (useddev(0, i)) + 30 'from x pos (set these values in the arr first)
                localmousey = (useddev(1, i)) + 15
                'cheking count of free interfaces for the selected device :selected device and
                'selcted device type(Ethr,Ser)
                'toget free interfaces this is the first statement till   inner if statement

                condev = useddev(3, i)
                fromdevice = useddev(3, i)
                ' Free interfaces are unconnected rows of the matching category whose todevice is
                ' not 'NA'. The first column of each row goes into the dialog list.
                cmd1 = New OleDbCommand("select * from ip where hostname = ? and connected = false and int_category = ? and todevice <> 'NA' ", con)
                cmd1.Parameters.AddWithValue("@hostname", If(useddev(3, i), ""))
                cmd1.Parameters.AddWithValue("@int_category", If(int_cat, ""))
                dr1 = cmd1.ExecuteReader
                freeinterfacecount = 0
                While (dr1.Read)
                    freeinterfacecount = freeinterfacecount + 1
                    strfreeint = dr1(0)     'getting the fre interfaces
                    frm1.lstFreeInterfaces.Items.Add(dr1(0))
                End While
                dr1.Close()
                Dim bf As Boolean = False
                If seldev = "Frame Relay" Then
                    Dim pre As Integer = 0
                    Dim m As Integer
                    ' For Frame Relay, also lists parent interfaces that have sub-interface rows.
                    ' Ordering by ref puts duplicates next to each other, so comparing against pre
                    ' adds each parent once.
                    cmd1 = New OleDbCommand("SELECT [sub_int_det].ref FROM  ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].[hostname] = ?  order by ref ", con)
                    cmd1.Parameters.AddWithValue("@hostname", If(useddev(3, i), ""))
                    dr1 = cmd1.ExecuteReader
                    While dr1.Read
                        bf = True
                        If pre <> dr1(0) Then
                            m = dr1(0)
                            cmd1 = New OleDbCommand("SELECT * FROM ip where ip_index = " & m, con)
                            dr2 = cmd1.ExecuteReader
                            dr2.Read()
                            ' Column 4 of ip is read as the connected flag; only unconnected
                            ' parents are listed. Because pre starts at 0, a ref of 0 is never
                            ' looked up.
                            Dim con1 As Boolean = dr2(4)
                            If con1 = False Then
                                frm1.lstFreeInterfaces.Items.Add(dr2(0))
                            End If
                            dr2.Close()
                            pre = m
                        End If
                    End While

                    dr1.Close()
                End If
                ' bf is set by any sub-interface row, even one whose parent is connected, so that
                ' case still opens the dialog.
                If freeinterfacecount = 0 And bf = False Then
                    ' A Cloud with no free interfaces returns quietly without a message or
                    ' repaint.
                    If seldev = "Cloud" Then
                        path1 = gstrpath & "/" & "imgCloud.ico"
                        Exit Sub
                    Else
                        MsgBox("There are no free interfaces for this device", MsgBoxStyle.Critical)
                        booldoinvoke = False
                        picnetwork.Invalidate()
                        picnetwork.Refresh()
                        Exit Sub
                    End If
                End If
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
                ' Blocks until the interface dialog closes. concancel being True afterwards means
                ' the user cancelled; it is reset here so the next attempt starts clear.
                frm1.ShowDialog()
                frm1.Dispose()
                If concancel = True Then
                    booldoinvoke = False
                    picnetwork.Invalidate()
                    picnetwork.Refresh()
                    concancel = False
                    Exit Sub
                End If
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
                ' The line starts at the original mouse point and ends at the icon anchor computed
                ' above.
                linex = localmouseposition.X
                liney = localmouseposition.Y
                ' create_linecontrol fills Line1(ln) and grows the array. Incrementing ln
                ' afterwards keeps it pointing at the next empty slot.
                create_linecontrol()
                Line1(ln).X1 = linex
                Line1(ln).Y1 = liney
                Line1(ln).X2 = localmousex
                Line1(ln).Y2 = localmousey
                ln = ln + 1
                conmove = True  'to connect with other devices
                Exit For
            End If
        Next
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub
    ''' <summary>
    ''' Adds a new LineShape at Line1(ln) inside a new ShapeContainer on picnetwork and colours it
    ''' by seldev. It expects ln to be within Line1's bounds.
    ''' </summary>
    Private Sub create_linecontrol()
        Try
            ShapeCon = New Microsoft.VisualBasic.PowerPacks.ShapeContainer
            ShapeCon.Name = "shapecon1"
            ShapeCon.Parent = Me.picnetwork
            Line1(ln) = New Microsoft.VisualBasic.PowerPacks.LineShape()
            ' The & operator binds looser than +, so ln = 0 gives the name "Lines1".
            Line1(ln).Name = "Lines" & ln + 1
            Line1(ln).Parent = ShapeCon
            Line1(ln).Visible = True
            ' Any link type not listed here keeps the LineShape's default colour and width.
            If seldev = "Ethernet" Then
                Line1(ln).BorderColor = Color.Black
                Line1(ln).BorderWidth = 2
            ElseIf seldev = "IsdnBri" Then
                Line1(ln).BorderColor = Color.LightPink
                Line1(ln).BorderWidth = 2
            ElseIf seldev = "Frame Relay" Then
                Line1(ln).BorderColor = Color.LightGreen
                Line1(ln).BorderWidth = 2
            ElseIf seldev = "Serial" Then
                Line1(ln).BorderColor = Color.Red
                Line1(ln).BorderWidth = 2
            ElseIf seldev = "Fast Ethernet" Then
                Line1(ln).BorderColor = Color.Black
                Line1(ln).BorderWidth = 2

            End If
            Line1(ln).BringToFront()
            ShapeCon.BringToFront()
            ' Grows Line1 by one so that Line1(ln + 1) exists for the next call. Any failure in
            ' this method is shown in a message box and not rethrown.
            ReDim Preserve Line1(UBound(Line1) + 1)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub
    Public Sub paint_picture(ByVal xSize As Integer, ByVal ySize As Integer)
    End Sub
    ''' <summary>
    ''' Measures the width of the name of device rec in the form's font. The Single result is
    ''' rounded to an Int32.
    ''' </summary>
    Private Function functoret_textwidth() As Int32
        'to retive text length
        Dim k As Int32
        Dim mysurface As Graphics = Me.CreateGraphics
        k = mysurface.MeasureString(useddev(3, rec), Me.Font).Width
        'retrieving length of text(device name) 
        Return k
    End Function
    ''' <summary>
    ''' Same measurement as functoret_textwidth, but returns the height of the device name.
    ''' </summary>
    Private Function functoret_textheight() As Int32
        'to retive text height
        Dim k As Int32
        Dim mysurface As Graphics = Me.CreateGraphics
        k = mysurface.MeasureString(useddev(3, rec), Me.Font).Height
        'retrieving height of text(device name) 
        Return k
    End Function
#End Region
End Class
