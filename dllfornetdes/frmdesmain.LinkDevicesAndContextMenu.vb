' Handles the network-drawing canvas: naming newly placed devices, hit-testing the clicks and
' drops on device icons, picking free interfaces to finish a link, and the device context menu.
' Devices live in the shared useddev array, one slot per device: row 0 holds x, row 1 y, row 2
' model, row 3 hostname and row 4 icon path, all as strings, for slots 0 to dv. Shared fields such
' as seldev, devicenet, condev, fromdevice, selinterface and rec carry the current selection
' between handlers. Link state goes through OleDb to the ip, sub_int_det and linestart_endx
' tables, with every query bound by position through add_param.
Imports System.Data.OleDb

Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks a default hostname from the model in seldev: routers become R1, R2 and so on, switches
    ''' SW1, SW2, and PCs PC1, PC2. It then lets the user edit that name. The counter goes up before
    ''' the prompt, so a cancelled prompt still uses a number. A model outside all three lists
    ''' leaves devicenet as it was.
    ''' </summary>
    Private Sub condfor_hostname()
        drag_device_cat = ""
        Dim icopath As String
        If seldev = "2501" Or seldev = "2503" Or seldev = "2610" Or seldev = "2620" Or seldev = "805" Or seldev = "806" Or seldev = "1710" Or seldev = "1720" Or seldev = "2621" Or seldev = "3620" Or seldev = "3640" Or seldev = "2610XM" Or seldev = "2620XM" Or seldev = "1905" Or seldev = "1921" Or seldev = "1941" Or seldev = "2611XM" Or seldev = "2621XM" Then
            r = r + 1
            devicenet = "R" & r
            icopath = gstrpath + "/router.ico"
        ElseIf seldev = "2950" Or seldev = "1912" Or seldev = "2960-24TT-L" Or seldev = "2960-8TC-L" Or seldev = "2970G-24T" Or seldev = "2960S-24PS-L" Then
            s = s + 1
            devicenet = "SW" & s
            icopath = gstrpath + "/switch.ico"
        ElseIf seldev = "PC" Then
            p = p + 1
            devicenet = "PC" & p
            icopath = gstrpath + "/Pc04.ico"
        End If
        dragdevice = seldev
        ' Repaints only when devices already exist, so the canvas is current while the modal
        ' prompt is open.
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
        End If
        ' InputBox returns an empty string on Cancel, so picedit stays unset in that case.
        devicenet = InputBox("Enter The Hostname:", "Host Name", devicenet)
        If Not devicenet = "" Then
            picedit = True
        End If
        Dim arry() As String
        Dim k As Integer
        ' Removes spaces from the name. Split breaks the name at every space and Join with ""
        ' glues the parts back, so "Core Router 1" becomes "CoreRouter1". Only the first two parts
        ' are trimmed.
        k = InStr(devicenet, " ")
        If k > 0 Then
            arry = Split(devicenet, " ")
            arry(0) = Trim(arry(0))
            arry(1) = Trim(arry(1))
            devicenet = Join(arry, "")
        End If
    End Sub


    ''' <summary>
    ''' Returns True when (xcord, ycord) lies strictly inside the 40x40 box of a placed device while
    ''' a device, not a link type, is selected. Otherwise the Boolean function's default False comes
    ''' back.
    ''' </summary>
    Private Function condfor_picdragdrop(ByVal xcord As Integer, ByVal ycord As Integer) As Boolean
        Dim i As Integer
        For i = 0 To dv
            If Not useddev(0, i) = "" And Not useddev(1, i) = "" Then
                If Not seldev = "" Then
                    If xcord > CDbl(useddev(0, i)) And xcord < (CDbl(useddev(0, i)) + 40) And ycord > CDbl(useddev(1, i)) And ycord < (CDbl(useddev(1, i)) + 40) Then
                        ' Link types such as Serial or Ethernet are not caught here, so they can
                        ' still be dropped onto a device.
                        If Not seldev = "Serial" And Not seldev = "Ethernet" And Not seldev = "IsdnBri" And Not seldev = "Frame Relay" And Not seldev = "Fast Ethernet" And Not seldev = "Gigabit Ethernet" Then
                            picnetwork.Cursor = Cursors.Default
                            Return True
                        End If
                    End If
                End If
            End If
        Next
    End Function


    Private Sub picnetwork_givefeedback(sender As Object, e As System.Windows.Forms.GiveFeedbackEventArgs)
    End Sub

    ''' <summary>
    ''' Places the interface labels at both ends of link ln: first at the target end
    ''' (condev/selinterface), then at the source end (fromdevice/frominterface). New links get
    ''' drawn labels and linestart_endx rows. Existing links have their stored label positions
    ''' written back to sub_int_det.
    ''' </summary>
    Private Sub condfor_clkin_true(ByVal xcord As Integer, ByVal ycord As Integer, ByVal lbl_dev As Integer)
        Dim fromi As Integer
        Dim xcord1 As Integer
        Dim ycord1 As Integer
        Dim com As OleDbCommand
        Dim rec_cnt As OleDbDataReader
        Dim todevice As String
        todevice = condev
        Dim from_subint_id As Integer
        Dim lbl_x As Integer
        Dim lbl_y As Integer
        Dim intname As String
        intname = selinterface
        Dim fromdev_name As String
        fromdev_name = fromdevice
        Dim tmp_int As Integer
        ' Finds the useddev slot of fromdevice by hostname. If no slot matches, the loop ends with
        ' tmp_int equal to dv + 1, so fromdevice must already be placed.
        For tmp_int = 0 To dv
            If Not useddev(3, tmp_int) = "" Then
                If useddev(3, tmp_int) = fromdev_name Then
                    Exit For
                End If
            End If
        Next
        fromi = tmp_int
        xcord1 = xcord
        ycord1 = ycord
        If new_connection = True Then
            drawlbl_move(ln, lbl_dev, fromi, intname, xcord1, ycord1, fromdevice, frominterface)
            ' The target end is recorded with stx False and endx True. The source end below gets
            ' the opposite flags, under the same line number.
            update_linestart_endx(ln, todevice, False, True, selinterface)
        Else
            ' Reads the target interface's stored label position for the sub_int_det row that
            ' points back to fromdevice/frominterface. If no row exists, lbl_x and lbl_y keep
            ' their earlier values.
            com = New OleDbCommand("SELECT [sub_int_det].[label_x],[sub_int_det].[label_y] FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].interfacetype = ? and [sub_int_det].todevice  = ? and [sub_int_det].tointerface  = ? ", con)
            add_param(com, condev)
            add_param(com, selinterface)
            add_param(com, fromdevice)
            add_param(com, frominterface)
            rec_cnt = com.ExecuteReader
            If rec_cnt.HasRows Then
                rec_cnt.Read()
                lbl_x = rec_cnt(0)
                lbl_y = rec_cnt(1)
            End If
            rec_cnt.Close()

            ' Looks up the ip_index of the target interface; sub_int_det rows refer to it through
            ' their ref column.
            com = New OleDbCommand("SELECT ip_index FROM ip where hostname = ? and interfacetype = ? ", con)
            add_param(com, condev)
            add_param(com, selinterface)
            rec_cnt = com.ExecuteReader
            If rec_cnt.HasRows Then
                rec_cnt.Read()
                from_subint_id = rec_cnt(0)
            End If
            rec_cnt.Close()

            com = New OleDbCommand("UPDATE sub_int_det SET label_x = ? ,label_y = ? where ref = ? and todevice = ? and tointerface  = ? ", con)
            add_param(com, lbl_x)
            add_param(com, lbl_y)
            add_param(com, from_subint_id)
            add_param(com, fromdevice)
            add_param(com, frominterface)
            com.ExecuteNonQuery()
        End If

        ' Switches to the source end. Its label is anchored at the source device's stored icon
        ' position, and the string coordinates are converted to Integer on assignment.
        todevice = fromdevice
        intname = frominterface
        xcord1 = useddev(0, fromi)
        ycord1 = useddev(1, fromi)
        If new_connection = True Then
            drawlbl_move(ln, fromi, lbl_dev, intname, xcord1, ycord1, condev, selinterface)
            update_linestart_endx(ln, todevice, True, False, frominterface)
        Else
            ' If this lookup finds no row, lbl_x, lbl_y and from_subint_id keep the values read
            ' for the target end above.
            com = New OleDbCommand("SELECT [sub_int_det].[label_x],[sub_int_det].[label_y] FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [ip].interfacetype = ? and [sub_int_det].todevice  = ? and [sub_int_det].tointerface  = ? ", con)
            add_param(com, fromdevice)
            add_param(com, frominterface)
            add_param(com, condev)
            add_param(com, selinterface)
            rec_cnt = com.ExecuteReader()
            If rec_cnt.HasRows Then
                rec_cnt.Read()
                lbl_x = rec_cnt(0)
                lbl_y = rec_cnt(1)
            End If
            rec_cnt.Close()

            com = New OleDbCommand("SELECT ip_index FROM ip where hostname = ? and interfacetype = ? ", con)
            add_param(com, fromdevice)
            add_param(com, frominterface)
            rec_cnt = com.ExecuteReader
            If rec_cnt.HasRows Then
                rec_cnt.Read()
                from_subint_id = rec_cnt(0)
            End If
            rec_cnt.Close()

            com = New OleDbCommand("UPDATE sub_int_det SET label_x = ? ,label_y = ? where ref = ? and todevice = ? and tointerface  = ? ", con)
            add_param(com, lbl_x)
            add_param(com, lbl_y)
            add_param(com, from_subint_id)
            add_param(com, condev)
            add_param(com, selinterface)
            com.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Adds one linestart_endx row that ties a line number to a host and interface. The two flags
    ''' say whether the line starts (stx) or ends (endx) at that host.
    ''' </summary>
    Private Sub update_linestart_endx(ByVal line_no As Integer, ByVal strhost_name As String, ByVal blnstx As Boolean, ByVal blnendx As Boolean, ByVal strintname As String)
        Dim com As OleDbCommand
        com = New OleDbCommand("insert into linestart_endx (hostname,stx,endx,lineno,interface_name) values(?,?,?,?,?)", con)
        add_param(com, strhost_name)
        add_param(com, blnstx)
        add_param(com, blnendx)
        add_param(com, line_no)
        add_param(com, strintname)
        com.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Right-click hit test over a 30x30 box, edges included. For each device under the click
    ''' point, it loads the selection fields and opens popupmenu at that point. The loop does not
    ''' stop at the first match, so with overlapping icons the fields end up holding the highest
    ''' matching slot.
    ''' </summary>
    Private Sub conmove_isfalse_forrightbutton()
        Dim a As Integer
        Dim tmppoint As Drawing.Point
        For a = 0 To dv
            If Not useddev(0, a) = "" And Not useddev(1, a) = "" Then
                If dbclickx >= CDbl(useddev(0, a)) And dbclickx <= (CDbl(useddev(0, a)) + 30) And dbclicky >= CDbl(useddev(1, a)) And dbclicky <= (CDbl(useddev(1, a)) + 30) Then
                    rec = a
                    seldev = useddev(2, a)
                    ipassign_dev = useddev(2, a)
                    devicenet = useddev(3, a)
                    tmppoint = New Drawing.Point(dbclickx, dbclicky)
                    popupmenu.Show(picnetwork, tmppoint)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Starts moving a device. The first device whose 50x50 box contains the point is selected, its
    ''' icon path is worked out again from the model, and picmove is set. Slots 0 to dv - 1 are
    ''' checked here, not dv.
    ''' </summary>
    Private Sub conmove_isfalse(ByVal xcord As Integer, ByVal ycord As Integer)
        Dim i As Integer
        For i = 0 To dv - 1
            If xcord >= CDbl(useddev(0, i)) And xcord <= (CDbl(useddev(0, i)) + 50) And ycord >= CDbl(useddev(1, i)) And ycord <= (CDbl(useddev(1, i)) + 50) Then
                seldev = useddev(2, i)
                devicenet = useddev(3, i)
                If seldev = "2501" Or seldev = "2503" Or seldev = "2610" Or seldev = "2620" Or seldev = "805" Or seldev = "806" Or seldev = "1710" Or seldev = "1720" Or seldev = "2621" Or seldev = "3620" Or seldev = "3640" Or seldev = "2610XM" Or seldev = "2620XM" Or seldev = "1905" Or seldev = "1921" Or seldev = "1941" Or seldev = "2611XM" Or seldev = "2621XM" Then
                    strico = gstrpath + "/router.ico"
                ElseIf seldev = "2950" Or seldev = "1912" Or seldev = "2960-24TT-L" Or seldev = "2960-8TC-L" Or seldev = "2970G-24T" Or seldev = "2960S-24PS-L" Then
                    strico = gstrpath + "/switch.ico"
                ElseIf seldev = "PC" Then
                    strico = gstrpath + "/Pc04.ico"
                End If
                useddev(2, i) = seldev
                useddev(3, i) = devicenet
                useddev(4, i) = strico
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
                ' rec records which slot is being dragged, for the move that follows.
                rec = i
                picmove = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Ends a connection drag on the device under the point, using a 30x30 box. The result is
    ''' "&lt;connected&gt;#&lt;slot&gt;". For example, if a free interface dialog opens for slot 3,
    ''' the result is "True#3". A miss returns "False#0", because intidvalue stays 0.
    ''' </summary>
    Private Function conmove_istrue(ByVal xcord As Integer, ByVal ycord As Integer) As String
        Dim i As Integer
        Dim xcord1 As Integer
        Dim r As Boolean
        Dim com As OleDbCommand
        Dim chkconnected As Boolean
        Dim rec_cnt As OleDbDataReader
        Dim ycord1 As Integer
        Dim intidvalue As Integer
        Dim intcount As Integer
        Dim int_has_subint As Boolean = False
        Dim hostname As String
        hostname = ""
        chkconnected = False
        For i = 0 To dv
            If (Not useddev(0, i) = "" And Not useddev(1, i) = "") AndAlso (xcord >= CDbl(useddev(0, i)) And xcord <= (CDbl(useddev(0, i)) + 30) And ycord >= CDbl(useddev(1, i)) And ycord <= (CDbl(useddev(1, i)) + 30)) Then
                ' In VB, a string plus a number gives numeric addition. This is the right-middle
                ' of the icon: x "100" and y "200" give (130, 215).
                xcord1 = CInt(useddev(0, i) + 30)
                ycord1 = CInt(useddev(1, i) + 15)
                intidvalue = i
                Dim frmfree As New frminterfaces
                intcount = add_interfacesto_listbox(i)
                If seldev = "Frame Relay" Then
                    ' Only Frame Relay links count interfaces that have sub-interfaces. For any
                    ' other link type, int_has_subint stays False, so the free-interface count
                    ' alone decides.
                    int_has_subint = add_subinterfaceto_listbox(i, frmfree)
                End If
                r = check_alreadyconnected(useddev(3, i))
                If intcount = 0 And int_has_subint = False Then
                    MsgBox("There are no free interfaces for this device", MsgBoxStyle.Critical)
                    booldoinvoke = False
                    picnetwork.Invalidate()
                    picnetwork.Refresh()
                    Exit For
                ElseIf r = True Then
                    MsgBox("Already connected with the device", MsgBoxStyle.Critical)
                    booldoinvoke = False
                    picnetwork.Invalidate()
                    picnetwork.Refresh()
                    Exit For
                Else
                    ' endcon and conmove tell the other canvas handlers that the drag is over and
                    ' that an interface choice is in progress.
                    endcon = True
                    conmove = False
                    chkconnected = True
                    With frmfree
                        ' This uses the same filter as add_interfacesto_listbox, so the dialog
                        ' lists exactly the interfaces that were counted, after any Frame Relay
                        ' parents that add_subinterfaceto_listbox put in it.
                        com = New OleDbCommand("select * from ip where hostname = ? and connected = false and int_category = ? and todevice <> 'NA' ", con)
                        add_param(com, useddev(3, i))
                        add_param(com, int_cat)
                        rec_cnt = com.ExecuteReader
                        condev = useddev(3, i)
                        While rec_cnt.Read()
                            ' Lists column 0 of each matching ip row, whatever the variable is
                            ' called.
                            hostname = rec_cnt(0)
                            .lstFreeInterfaces.Items.Add(hostname)
                        End While
                        rec_cnt.Close()
                        booldoinvoke = False
                        picnetwork.Invalidate()
                        picnetwork.Refresh()
                        .ShowDialog()
                        .Dispose()
                    End With
                    Exit For
                End If
            Else
                ' Set for each non-matching slot checked before a hit. After a refused hit,
                ' conmove is still True unless the hit was slot 0.
                conmove = True
            End If
        Next
        conmove_istrue = chkconnected & "#" & intidvalue
    End Function

    ''' <summary>
    ''' Returns True when fromdevice already has a link to strtodevice. First it checks ip rows
    ''' directly, then, only if none is set, sub_int_det rows joined to fromdevice's interfaces.
    ''' Each check reads the fifth column as a Boolean and stops at the first True.
    ''' </summary>
    Private Function check_alreadyconnected(ByVal strtodevice As String) As Boolean
        Dim com As OleDbCommand
        Dim rec_cnt As OleDbDataReader
        Dim r As Boolean
        com = New OleDbCommand("select * from ip where hostname=? and todevice=?", con)
        add_param(com, fromdevice)
        add_param(com, strtodevice)
        rec_cnt = com.ExecuteReader
        While rec_cnt.Read
            r = rec_cnt(4)
            If r = True Then
                Exit While
            End If
        End While
        rec_cnt.Close()
        If r = False Then
            com = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].hostname = ? and [sub_int_det].todevice  = ? ", con)
            add_param(com, fromdevice)
            add_param(com, strtodevice)
            rec_cnt = com.ExecuteReader
            While rec_cnt.Read
                r = rec_cnt(4)
                If r = True Then
                    Exit While
                End If
            End While
            rec_cnt.Close()
        End If
        check_alreadyconnected = r
    End Function

    ''' <summary>
    ''' Adds to the dialog, once each, the interface of every ip row on this host that has
    ''' sub_int_det entries. Because the rows come sorted by ref, duplicates are next to each other:
    ''' refs 5, 5, 7 add the interfaces for 5 and 7. A ref of 0 equals the starting ref_rec, so it
    ''' is never added. Returns True if any row was read.
    ''' </summary>
    Private Function add_subinterfaceto_listbox(ByVal tmpi As Integer, ByVal frmfree As frminterfaces) As Boolean
        Dim com As OleDbCommand
        Dim ref_rec As Integer
        Dim temp_ref_rec As Integer
        Dim rec_cnt As OleDbDataReader
        Dim rec_cnt_new As OleDbDataReader
        With frmfree
            ref_rec = 0
            Dim result As Boolean
            com = New OleDbCommand("SELECT [sub_int_det].ref FROM  ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [ip].[hostname] = ?  order by ref ", con)
            add_param(com, useddev(3, tmpi))
            rec_cnt = com.ExecuteReader
            While rec_cnt.Read
                result = True
                If ref_rec <> rec_cnt(0) Then
                    temp_ref_rec = rec_cnt(0)
                    com = New OleDbCommand("SELECT interfacetype FROM ip where ip_index = ?", con)
                    add_param(com, temp_ref_rec)
                    rec_cnt_new = com.ExecuteReader()
                    rec_cnt_new.Read()
                    .lstFreeInterfaces.Items.Add(rec_cnt_new(0))
                    rec_cnt_new.Close()
                    ref_rec = temp_ref_rec
                End If
            End While
            rec_cnt.Close()
            add_subinterfaceto_listbox = result
        End With
    End Function

    ''' <summary>
    ''' Only counts the host's free interfaces of the current int_cat, excluding 'NA' targets; it
    ''' adds nothing to any list. It also sets condev to that host, and conmove_istrue depends on
    ''' this.
    ''' </summary>
    Private Function add_interfacesto_listbox(ByVal tmpi As Integer) As Integer
        Dim com As OleDbCommand
        Dim rec_cnt As OleDbDataReader
        Dim intcount As Integer
        Dim str As String = ""
        com = New OleDbCommand("select * from ip where hostname = ? and connected = false and int_category = ? and todevice <> 'NA' ", con)
        add_param(com, useddev(3, tmpi))
        add_param(com, int_cat)
        rec_cnt = com.ExecuteReader
        condev = useddev(3, tmpi)
        intcount = 0
        While rec_cnt.Read()
            intcount = intcount + 1
        End While
        rec_cnt.Close()
        add_interfacesto_listbox = intcount
    End Function

    ''' <summary>
    ''' Opens the IP assignment dialog modally, then repaints so that changes made there appear on
    ''' the canvas.
    ''' </summary>
    Private Sub mnuconfdev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuconfdev.Click
        With New frmIPassign
            .ShowDialog()
            .Dispose()
            booldoinvoke = False
            picnetwork.Invalidate()
        End With
    End Sub

    ''' <summary>
    ''' Opens device properties for each device whose 30x30 box, edges included, holds the last
    ''' clicked point. ipassign_dev is set before every showdevprop call.
    ''' </summary>
    Private Sub mnudevprop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnudevprop.Click
        Dim w As Integer
        For w = 0 To dv - 1
            If dbclickx >= CDbl(useddev(0, w)) And dbclickx <= (CDbl(useddev(0, w)) + 30) And dbclicky >= CDbl(useddev(1, w)) And dbclicky <= (CDbl(useddev(1, w)) + 30) Then
                ipassign_dev = useddev(2, w)
                showdevprop()
            End If
        Next
    End Sub

    ''' <summary>
    ''' After the remove-connection dialog closes, a non-empty selinterface triggers removing that
    ''' interface's link and a full repaint.
    ''' </summary>
    Private Sub mnuremcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuremcon.Click
        With New frmremcon
            .ShowDialog()
            .Dispose()
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
            If Not selinterface = "" Then
                remove_interfaceconnection()
                pic_refresh = True
                paintpic("")
            End If
        End With
    End Sub

    ''' <summary>
    ''' OleDb ignores parameter names and binds by position, so callers must add values in the order
    ''' of the ? placeholders. A Nothing argument is replaced by an empty string, so the placeholder
    ''' still gets a value.
    ''' </summary>
    Private Sub add_param(ByVal com As OleDbCommand, ByVal value As Object)
        If value Is Nothing Then
            value = ""
        End If
        com.Parameters.AddWithValue("?", value)
    End Sub
End Class
