' Removes devices and links from a network drawing stored in an OLE DB database, and handles the
' mouse, click and drag-drop events of the drawing surface. A link is a pair of ip rows keyed by
' hostname and interfacetype. Each link carries a 1-based lineno, and its line shape sits in the
' 0-based array Line1, counted by ln, so lineno n is drawn by Line1(n-1). Removing a link resets
' both ends to unconnected, deletes its line record, shifts later shapes down one slot and lowers
' every larger lineno by one, which keeps the two numbering schemes aligned. Placed devices sit in
' the useddev table, with dv columns in use, and the click handlers hit-test them using the point
' that MouseDown stores.
Imports dllfornetdes.ModNwDes
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.PowerPacks
Imports System.Windows.Forms
Imports System.Diagnostics

Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes the link on interface selinterface of device devicenet, both in the database and on
    ''' screen. It assumes a matching row exists: the result of Read is not checked, so with no row
    ''' the Item calls throw.
    ''' </summary>
    Private Sub remove_interfaceconnection()
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim i, k, ln1, ln2, ln3 As Integer
        Dim dv2, iftname2 As String

        If selinterface <> "" Then
            cmd = New OleDbCommand("select * from ip where hostname = ? and interfacetype = ?", con)
            cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
            cmd.Parameters.AddWithValue("@interfacetype", selinterface)
            rdr = cmd.ExecuteReader
            rdr.Read()
            dv2 = rdr.Item("todevice")
            iftname2 = rdr.Item("tointerface")
            ln2 = rdr.Item("lineno")
            move_drawint(ln2, devicenet)

            ' Both ends are reset the same way: connected False, partner fields set to 'UA', and
            ' line number and label position zeroed. The far end's host and interface were read
            ' before this update, since afterwards this row no longer names them.
            cmd = New OleDbCommand("UPDATE ip SET  connected  = False, todevice = 'UA',tointerface = 'UA',lineno = 0, label_x= 0,label_y = 0 where hostname = ? and interfacetype = ?", con)
            cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
            cmd.Parameters.AddWithValue("@interfacetype", selinterface)
            cmd.ExecuteNonQuery()
            rdr.Close()
            ' The line record is deleted before any renumbering. Deleting it afterwards would hit
            ' the next line, which by then carries number ln2.
            cmd = New OleDbCommand("delete * from linestart_endx where lineno=" & ln2 & " and hostname=? and interface_name=?", con)
            cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
            cmd.Parameters.AddWithValue("@interface_name", selinterface)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("UPDATE ip SET  connected  = False, todevice = 'UA',tointerface = 'UA',lineno = 0, label_x= 0,label_y = 0 where hostname = ? and interfacetype = ? ", con)
            cmd.Parameters.AddWithValue("@hostname", If(dv2, ""))
            cmd.Parameters.AddWithValue("@interfacetype", If(iftname2, ""))
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("delete * from linestart_endx where lineno=" & ln2 & " and hostname=? and interface_name=?", con)
            cmd.Parameters.AddWithValue("@hostname", If(dv2, ""))
            cmd.Parameters.AddWithValue("@interface_name", If(iftname2, ""))
            cmd.ExecuteNonQuery()
            ' Shifts each later shape down one slot. For ln = 4 and ln2 = 2, Line1(2) is copied
            ' into Line1(1) and Line1(3) into Line1(2), leaving Line1(3) as a duplicate that is
            ' dropped below.
            For i = ln2 To ln - 1
                ln1 = i - 1
                k = ln2 + 1
                ln3 = ln2
                cmd = New OleDbCommand("UPDATE ip SET lineno = " & ln3 & " where lineno = " & k, con)
                cmd.ExecuteNonQuery()
                ' Copies only from a slot that exists, has a name and is visible; otherwise the
                ' target slot keeps its old geometry.
                If Line1(ln1 + 1) IsNot Nothing Then
                    If ((Line1(ln1 + 1).Name <> "") And (Line1(ln1 + 1).Visible = True)) Then
                        Line1(ln1).X1 = Line1(ln1 + 1).X1
                        Line1(ln1).X2 = Line1(ln1 + 1).X2
                        Line1(ln1).Y1 = Line1(ln1 + 1).Y1
                        Line1(ln1).Y2 = Line1(ln1 + 1).Y2
                        Line1(ln1).BorderColor = Line1(ln1 + 1).BorderColor
                    End If
                End If
            Next i
            ' booldoinvoke is cleared before every forced repaint in this file; here the repaint
            ' shows the moved lines before the last shape is dropped.
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()

            ' The last slot now duplicates its neighbour, so its shape is taken out of ShapeCon,
            ' hidden, unnamed and cut off the array, and the count ln drops by one.
            ShapeCon.Shapes.Remove(Line1(ln - 1))
            Line1(ln - 1).Visible = False
            Line1(ln - 1).Name = ""
            ln = ln - 1
            ReDim Preserve Line1(UBound(Line1) - 1)

            ' Every stored line number above the removed one drops by one, so ip and
            ' linestart_endx match the shifted Line1 slots. A lineno of 0 means unconnected and is
            ' left alone.
            cmd = New OleDbCommand("UPDATE ip SET lineno = lineno - 1 where lineno > 0 and lineno > " & ln2, con)
            cmd.ExecuteNonQuery()
            cmd = New OleDbCommand("UPDATE linestart_endx SET lineno = lineno - 1 where lineno > 0 and lineno > " & ln2, con)
            cmd.ExecuteNonQuery()
            MsgBox("The Connection has been removed successfully", , "Connection Removal Success")
        End If
    End Sub

    ''' <summary>
    ''' Device removal is offered only when dv shows at least one placed device.
    ''' </summary>
    Private Sub mnuremdev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuremdev.Click
        Dim ans As Integer
        If dv > 0 Then
            ans = MsgBox("Are you sure you want to remove the Device", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Confirm Remove Device")

            ' The order matters because connections and sub-interfaces are found through this
            ' device's ip rows, which procto_remove_allinterfaces deletes.
            If ans = MsgBoxResult.Yes Then
                procto_remcon()
                procto_remsubinterface()
                procto_remove_allinterfaces()
            End If
            ' The drawing is cleared and repainted whether or not the user confirmed.
            picnetwork.Image = Nothing
            pic_refresh = True
            paintpic("")
            ' pic_refresh is set again after paintpic, so it is True on return whatever paintpic
            ' does with it.
            pic_refresh = True
        End If

    End Sub

    ''' <summary>
    ''' Deletes the device's ip rows and its devicenames row, then removes its column from the
    ''' useddev table. rec must already hold the index of that column.
    ''' </summary>
    Private Sub procto_remove_allinterfaces()
        Dim devx, devy, devx2, devy2, i As Integer
        Dim rdr As OleDbDataReader
        Dim cmd As OleDbCommand
        cmd = New OleDbCommand("delete * from ip where hostname = ?", con)
        cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from devicenames where hostname = ?", con)
        cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        cmd.ExecuteNonQuery()
        devx = useddev(0, rec)
        devy = useddev(1, rec)
        devx2 = useddev(0, rec) + 140
        devy2 = useddev(1, rec) + 140
        ' Closes the gap by moving columns rec+1 through dv-1 down one place. For dv = 3 and rec =
        ' 0, column 1 goes to 0, column 2 goes to 1, column 2 is then blanked and dv becomes 2.
        For i = rec To dv - 2
            useddev(0, i) = useddev(0, i + 1)
            useddev(1, i) = useddev(1, i + 1)
            useddev(2, i) = useddev(2, i + 1)
            useddev(3, i) = useddev(3, i + 1)
        Next i
        useddev(0, dv - 1) = ""
        useddev(1, dv - 1) = ""
        useddev(2, dv - 1) = ""
        useddev(3, dv - 1) = ""
        dv = dv - 1

        MsgBox("The device and all its connections have been removed successfully", , "Device Removal Success")
        ' This only checks whether any device row remains: the loop exits on the first row, so i
        ' ends as 0 or 1.
        cmd = New OleDbCommand("select hostname from devicenames", con)
        rdr = cmd.ExecuteReader()
        i = 0
        While rdr.Read
            i = i + 1
            Exit While
        End While
        rdr.Close()
        ' With no devices left, r, s, p and picedit go back to their starting values.
        If i = 0 Then
            r = 0
            s = 0
            p = 0
            picedit = False
        End If
    End Sub

    ''' <summary>
    ''' Removes each sub-interface link of device devicenet. The outer reader only sets how many
    ''' passes run. Each pass re-runs the query and handles its first row, because the sub_int_det
    ''' rows a pass handles are deleted before the next pass.
    ''' </summary>
    Private Sub procto_remsubinterface()
        Dim src1, iftname3 As String
        Dim ipn As Integer
        Dim cmd As OleDbCommand
        Dim rdr, rdr1, rdr2 As OleDbDataReader
        cmd = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].[connected] = true order by [sub_int_det].[lineno] ", con)
        cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        rdr1 = cmd.ExecuteReader
        While rdr1.Read
            cmd = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].[connected] = true order by [sub_int_det].[lineno] ", con)
            cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
            rdr = cmd.ExecuteReader
            rdr.Read()
            ' Columns are read by ordinal from SELECT *, so they depend on the column order of ip
            ' followed by sub_int_det. Ordinal 16 serves as the line number, 13 as the sun_int_num
            ' in the final delete, 14 and 15 as the far end's host and interface, and 21 as the
            ' far end's sun_int_num.
            Dim ln1 As Integer = rdr.Item(16)
            Dim vl1 As Integer = rdr.Item(13)
            If (ln1 <> 0) Then
                cmd = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].lineno = " & ln1 & " ", con)
                rdr2 = cmd.ExecuteReader

                Dim nv As Integer
                nv = 0
                ' nv counts the sub_int_det rows that share this line number. When there are two
                ' or fewer, the line's shape is removed and later line numbers are shifted.
                While rdr2.Read
                    nv = nv + 1
                End While
                rdr2.Close()
                If nv <= 2 Then
                    move_drawint(ln1, devicenet)

                    ' This is the same shift as elsewhere, but it runs up to UBound(Line1) rather
                    ' than ln, and the array itself is not shrunk here.
                    For i = ln1 - 1 To UBound(Line1) - 1
                        If Line1(i + 1) IsNot Nothing Then
                            Line1(i).X1 = Line1(i + 1).X1
                            Line1(i).X2 = Line1(i + 1).X2
                            Line1(i).Y1 = Line1(i + 1).Y1
                            Line1(i).Y2 = Line1(i + 1).Y2
                            Line1(i).BorderColor = Line1(i + 1).BorderColor
                        End If
                    Next i
                    If ln <> 0 Then
                        ShapeCon.Shapes.Remove(Line1(ln - 1))
                        Line1(ln - 1).Visible = False
                        ln = ln - 1
                    End If
                End If
                ' The far end's values are taken before rdr is closed and are reused in the
                ' queries below.
                src1 = rdr.Item(14)
                iftname3 = rdr.Item(15)
                Dim dbn As Integer = rdr.Item(21)

                rdr.Close()
                cmd = New OleDbCommand("SELECT ip_index FROM ip where hostname = ? and interfacetype = ? ", con)
                cmd.Parameters.AddWithValue("@hostname", If(src1, ""))
                cmd.Parameters.AddWithValue("@interfacetype", If(iftname3, ""))
                rdr = cmd.ExecuteReader
                ' If the far interface is not found, ipn keeps its earlier value.
                If rdr.HasRows Then
                    rdr.Read()
                    ipn = rdr.Item(0)
                End If
                rdr.Close()
                cmd = New OleDbCommand("delete * from sub_int_det where ref = " & ipn & " and sun_int_num = " & dbn, con)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].[interfacetype] = ? ", con)
                cmd.Parameters.AddWithValue("@hostname", If(src1, ""))
                cmd.Parameters.AddWithValue("@interfacetype", If(iftname3, ""))
                rdr = cmd.ExecuteReader
                ' Once the far interface has no sub_int_det rows left, it is marked not connected.
                If Not rdr.HasRows Then
                    cmd = New OleDbCommand("UPDATE ip SET connected = False where hostname = ? and interfacetype = ? ", con)
                    cmd.Parameters.AddWithValue("@hostname", If(src1, ""))
                    cmd.Parameters.AddWithValue("@interfacetype", If(iftname3, ""))
                    cmd.ExecuteNonQuery()
                End If
                rdr.Close()
                ' This side's row is deleted before renumbering, so the delete cannot hit the
                ' record of the next line after it has taken ln1's number.
                cmd = New OleDbCommand("delete * from sub_int_det where lineno = " & ln1 & " and sun_int_num =  " & vl1, con)
                cmd.ExecuteNonQuery()
                If nv <= 2 Then
                    ' Renumbering happens only when the line itself was removed above, which keeps
                    ' numbers in step with the shapes.
                    cmd = New OleDbCommand("UPDATE ip SET lineno = lineno - 1 where lineno > 0 and lineno > " & ln1, con)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDbCommand("UPDATE sub_int_det SET lineno = lineno - 1 where lineno > 0 and lineno > " & ln1, con)
                    cmd.ExecuteNonQuery()
                End If
            End If
        End While
        rdr1.Close()
    End Sub

    ''' <summary>
    ''' Removes each direct link of device devicenet. Each pass re-queries and handles the first
    ''' row, and the pass deletes that ip row, so the next query yields the next link in lineno
    ''' order.
    ''' </summary>
    Private Sub procto_remcon()
        Dim src, dv3, iftname3 As String
        Dim j As Integer
        Dim cmd As OleDbCommand
        Dim rdr, rdr1 As OleDbDataReader
        cmd = New OleDbCommand("select * from ip where hostname = ? and connected = true and lineno <> 0 order by lineno ", con)
        cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        rdr1 = cmd.ExecuteReader
        While rdr1.Read
            cmd = New OleDbCommand("select * from ip where hostname = ? and connected = true and lineno <> 0 order by lineno ", con)
            cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
            rdr = cmd.ExecuteReader
            rdr.Read()
            ' Ordinal 7 of SELECT * supplies the line number.
            Dim ln1 As Integer = rdr.Item(7)
            src = rdr.Item(0)
            If (ln1 <> 0) Then
                move_drawint(ln1, devicenet)
                ' j is never assigned, so it stays 0 and this branch runs for every link.
                If j <= 2 Then
                    move_drawint(ln1, devicenet)

                    ' For ln1 = 2 and ln = 4, Line1(2) moves into Line1(1) and Line1(3) into
                    ' Line1(2); the last slot is then dropped and the array shrunk.
                    For i = ln1 To ln - 1
                        Dim k As Integer
                        k = i - 1
                        If Line1(k + 1) IsNot Nothing Then
                            Line1(k).X1 = Line1(k + 1).X1
                            Line1(k).X2 = Line1(k + 1).X2
                            Line1(k).Y1 = Line1(k + 1).Y1
                            Line1(k).Y2 = Line1(k + 1).Y2
                            Line1(k).BorderColor = Line1(k + 1).BorderColor
                        End If
                    Next i
                    booldoinvoke = False
                    picnetwork.Invalidate()
                    picnetwork.Refresh()
                    If ln <> 0 Then
                        ShapeCon.Shapes.Remove(Line1(ln - 1))
                        Line1(ln - 1).Visible = False
                        Line1(ln - 1).Name = ""
                        ln = ln - 1
                        ReDim Preserve Line1(UBound(Line1) - 1)
                    End If
                End If
                dv3 = rdr.Item("todevice")
                iftname3 = rdr.Item("tointerface")

                rdr.Close()
                ' Only the far end is reset here, because this device's row is deleted outright
                ' just below.
                cmd = New OleDbCommand("UPDATE ip SET connected = False,todevice = 'UA',tointerface = 'UA',lineno = 0,label_x = 0,label_y = 0 where hostname = ? and interfacetype = ? ", con)
                cmd.Parameters.AddWithValue("@hostname", If(dv3, ""))
                cmd.Parameters.AddWithValue("@interfacetype", If(iftname3, ""))
                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("delete * from ip where hostname = ? and lineno = " & ln1 & " ", con)
                cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("UPDATE ip SET lineno = lineno - 1 where lineno > 0 and lineno > " & ln1, con)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("UPDATE sub_int_det SET lineno = lineno - 1 where lineno > 0 and lineno > " & ln1, con)
                cmd.ExecuteNonQuery()
                ' The linestart_endx row is deleted before that table is renumbered. Reversing the
                ' two steps would delete the record of line ln1+1 after it took ln1's number.
                cmd = New OleDbCommand("delete * from linestart_endx where lineno = ?", con)
                cmd.Parameters.AddWithValue("@lineno", ln1)
                cmd.ExecuteNonQuery()
                cmd = New OleDbCommand("UPDATE linestart_endx SET lineno = lineno - 1 where lineno > ?", con)
                cmd.Parameters.AddWithValue("@lineno", ln1)
                cmd.ExecuteNonQuery()
            End If
        End While
        rdr1.Close()

    End Sub
    ''' <summary>
    ''' Clears the starting text on the first click only; init_txtclk keeps later clicks from
    ''' erasing typed text.
    ''' </summary>
    Private Sub txtnetdes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtnetdes.Click
        If init_txtclk = False Then
            init_txtclk = True
            txtnetdes.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Does the same for the label box, using its own flag, init_txtclk1.
    ''' </summary>
    Private Sub txtnetlabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtnetlabel.Click
        If init_txtclk1 = False Then
            init_txtclk1 = True
            txtnetlabel.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Accepts letters, digits, dots, backspace, Enter, Tab and space. Setting Handled to True
    ''' swallows any other key.
    ''' </summary>
    Private Sub txtnetlabel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtnetlabel.KeyPress
        Dim pos = "abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789." & vbBack & "." & vbCr & vbTab & " "
        If Not pos.Contains(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Collapses the model panel, then hit-tests the point stored by picnetwork_MouseDown, which
    ''' runs before Click.
    ''' </summary>
    Private Sub picnetwork_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picnetwork.Click
        lblnetworkdes.Visible = False
        picdevmodel.Visible = False
        TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(2).Height = 0
        If conmove = False Then
            For i = 0 To dv - 1
                ' Each device occupies a 30 by 30 box from its stored x and y. For a device at
                ' (100, 50), a click at (120, 70) hits and one at (131, 70) misses. The loop does
                ' not stop at a hit, so with overlapping boxes the last match wins.
                If dbclickx >= useddev(0, i) And dbclickx <= (useddev(0, i) + 30) And dbclicky >= useddev(1, i) And dbclicky <= (useddev(1, i) + 30) Then
                    ipassign_dev = useddev(2, i)
                    fetch_devicemodel_info()

                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Shows the model text and picture for seldev. The text comes from column 4 and the image path
    ''' from column 5 of its device_models row. A missing row gives empty strings, and then no image
    ''' is loaded.
    ''' </summary>
    Private Sub fetch_devicemodel_info()
        Dim dcrp As String = ""
        lblnetworkdes.Visible = True
        picdevmodel.Visible = True
        dcrp = fetch_device_information()
        ' These four model names get an "(End of Date)" marker after the model.
        If (seldev = "2501") Or (seldev = "2503") Or (seldev = "2950") Or (seldev = "1912") Then
            lblnetworkdes.Text = "Model: " & seldev & "(End of Date)" & vbCrLf & dcrp
        Else
            lblnetworkdes.Text = "Model: " & seldev & vbCrLf & dcrp
        End If
        TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(2).Height = 135
        Dim strdevmodelimgpath1 As String = fetch_devmodel_imgpath()
        strdevmodelimgpath = strdevmodelimgpath1
        If strdevmodelimgpath1 <> "" Then
            ' The image path is relative to gstrpath and the image is scaled to the picture box;
            ' the path is also kept in the shared field strdevmodelimgpath.
            picdevmodel.Image = ScaleImage(Image.FromFile(gstrpath & "/" & strdevmodelimgpath1), picdevmodel.Height, picdevmodel.Width)
        End If
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns column 5 of the device_models row matching seldev, or an empty string if there is
    ''' none.
    ''' </summary>
    Private Function fetch_devmodel_imgpath() As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim strimgpath As String = ""

        cmd = New OleDbCommand("select * from device_models where device_model=?", con)
        cmd.Parameters.AddWithValue("@device_model", If(seldev, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            strimgpath = rdr.Item(5)
        End If
        rdr.Close()
        Return strimgpath
    End Function

    ''' <summary>
    ''' Returns column 4 of the same row, or an empty string if there is none.
    ''' </summary>
    Private Function fetch_device_information() As String
        Dim cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim strcrip As String = ""
        cmd = New OleDbCommand("select * from device_models where device_model=?", con)
        cmd.Parameters.AddWithValue("@device_model", If(seldev, ""))
        rdr = cmd.ExecuteReader
        If rdr.HasRows Then
            rdr.Read()
            strcrip = rdr.Item(4)
        End If
        rdr.Close()
        Return strcrip
    End Function

    ''' <summary>
    ''' Uses the same hit test as picnetwork_Click but opens the device properties instead.
    ''' </summary>
    Private Sub picnetwork_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles picnetwork.DoubleClick
        If conmove = False Then
            For i = 0 To dv - 1
                If dbclickx >= useddev(0, i) And dbclickx <= (useddev(0, i) + 30) And dbclicky >= useddev(1, i) And dbclicky <= (useddev(1, i) + 30) Then
                    ipassign_dev = useddev(2, i)
                    showdevprop()
                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Dispatches a drop according to what is being dragged. e.X and e.Y are screen coordinates,
    ''' while localmouseposition holds the cursor position in picture-box coordinates.
    ''' </summary>
    Private Sub picnetwork_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picnetwork.DragDrop

        localmouseposition = picnetwork.PointToClient(Cursor.Position)
        ' A True result from condfor_picdragdrop ends the drop with nothing placed.
        If condfor_picdragdrop(e.X, e.Y) = True Then
            Exit Sub
        End If
        'this section selects which image to drop
        If picdrag = True Then
            condfor_picdragtrue(e.X, e.Y)
        ElseIf seldev = "Serial" Or seldev = "Ethernet" Or seldev = "IsdnBri" Or seldev = "Frame Relay" Or seldev = "Fast Ethernet" Or seldev = "Gigabit Ethernet" Or seldev = "Cloud" Then

            ' Interface and cloud names take the interface path; any other seldev is treated as a
            ' device model, whose info is shown before it is placed.
            condfor_selected_device_interface(e.X, e.Y)
        Else
            fetch_devicemodel_info()
            condfor_selected_device_routerswitchpc()
        End If

    End Sub
    ''' <summary>
    ''' Accepts only bitmap data, as a copy; anything else gets no drop effect.
    ''' </summary>
    Private Sub picnetwork_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picnetwork.DragEnter
        Try
            If e.Data.GetDataPresent(DataFormats.Bitmap) Or e.Data.GetDataPresent(GetType(Bitmap)) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch ex As Exception
            MessageBox.Show("Drag Enter error")
        End Try

    End Sub

    ''' <summary>
    ''' Records the press point for line drawing and for the Click and DoubleClick hit tests, then
    ''' acts by button and by whether connect mode (conmove) is on.
    ''' </summary>
    Private Sub picnetwork_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picnetwork.MouseDown
        Dim ret1 As Boolean
        Dim lnnumber As Integer = 0
        Dim ret As String = ""

        line_startx = e.X
        line_starty = e.Y
        picmove = False
        dbclickx = e.X
        dbclicky = e.Y
        If e.Button = MouseButtons.Left Then
            If conmove Then
                ret = conmove_istrue(line_startx, line_starty)
                ' conmove_istrue answers as "flag#line", which is split on "#". The first part
                ' converts to the Boolean hit result and the second to the line number.
                Dim arr() = Split(ret, "#")
                ret1 = arr(0)
                lnnumber = arr(1)
                ' A pending cancel keeps connect mode on, clears itself and ignores this click.
                If concancel Then
                    conmove = True
                    concancel = False
                    Exit Sub
                End If
                Me.picnetwork.Cursor = Cursors.Default
                ' For a connection being drawn, the newest line's end moves to the click point.
                If new_connection Then
                    Line1(ln - 1).X2 = e.X
                    Line1(ln - 1).Y2 = e.Y
                End If
                booldoinvoke = False
                Me.picnetwork.Invalidate()
                If ret1 Then
                    condfor_clkin_true(line_startx, line_starty, lnnumber)
                    ret1 = False
                    int_cat = ""
                Else
                    'This section cancels the connection process when the user
                    'makes a mistake
                    Dim Ans As Integer
                    Ans = MsgBox("Please select the appropriate place to make the Connection." & vbCrLf & "Click on Cancel to cancel this connection", MsgBoxStyle.OkCancel, "Improper Selection")
                    ' Cancel ends connect mode and drops the unfinished line.
                    If Ans = MsgBoxResult.Cancel Then
                        conmove = False
                        Me.picnetwork.Controls.Remove(ShapeCon)
                        ShapeCon.Shapes.Remove(Line1(ln))
                        ln = ln - 1
                        ReDim Preserve Line1(ln)
                    End If
                    booldoinvoke = False
                    Me.picnetwork.Invalidate()
                    Me.picnetwork.Refresh()
                End If
            Else
                conmove_isfalse(line_startx, line_starty)
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            ' The right button acts only outside connect mode.
            If conmove = False Then
                conmove_isfalse_forrightbutton()

            End If
        End If
    End Sub

End Class
