' Handles dropping device icons on the picnetwork drawing and keeps the in-memory useddev table
' and the OleDb database in step. When an existing device is dropped, condfor_picdragtrue moves
' the ends of its attached lines and redraws the interface labels at both ends through
' drawlbl_move. It then saves the new position in devicenames. When a new device is dropped,
' condfor_selected_device_routerswitchpc checks the hostname and inserts the devicenames row, then
' fills the ip table with one row per interface. Which way the interfaces are added depends on the
' model. All of this shares the connection con and the form fields devicenet, seldev, dragdevice,
' drag_device_cat and dv.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Handles the drop of the device in column rec of useddev. rix and riy are ByVal and are
    ''' overwritten with the mouse position before they are used, so the values the caller passes
    ''' have no effect.
    ''' </summary>
    Private Sub condfor_picdragtrue(ByVal rix As Integer, ByVal riy As Integer)
        Dim cmd As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim strgethostname As String
        Dim strgetinttype As String = ""
        Dim strbindevconnect As String = ""
        Dim strgetinterfaceconnected As String = ""
        Dim gateday As Integer
        Dim gaterix As Integer
        Dim gateriy As Integer
        Dim rxdiff As Integer
        Dim rydiff As Integer
        Dim i As Integer
        Dim count As Integer
        ' A line end counts as attached when it lies in the 50-by-50 box whose top-left corner is
        ' the device's stored position. Because of the ElseIf, a line with both ends in the box
        ' has only its first end moved.
        For count = 0 To (ln - 1)

            'First condition Start
            If Line1(count).X1 >= useddev(0, rec) And Line1(count).X1 <= useddev(0, rec) + 50 And Line1(count).Y1 >= useddev(1, rec) And Line1(count).Y1 <= useddev(1, rec) + 50 Then
                gaterix = Line1(count).X1
                gateriy = Line1(count).Y1

                ' The line end keeps its offset inside the icon. Example: a device at (100,100)
                ' with an end at (130,120) gives offsets 30 and 20. A drop at mouse (200,50) moves
                ' the end to (230,70).
                rxdiff = Line1(count).X1 - useddev(0, rec)
                rydiff = Line1(count).Y1 - useddev(1, rec)
                Line1(count).X1 = localmouseposition.X + rxdiff
                Line1(count).Y1 = localmouseposition.Y + rydiff  'Redraw line
                strgethostname = useddev(3, rec)
                ' The hostname is read again after this call, so the later lookups use useddev(3,
                ' rec) whatever move_drawint does.
                move_drawint(count + 1, strgethostname)
                strgethostname = useddev(3, rec)
                ' Finds the dragged device's interface on this line; lineno is count + 1 because
                ' lines are numbered from 1. A plain ip row is tried first. Otherwise a
                ' sub_int_det row joined to its parent ip row is used, and frame_connection
                ' becomes True. The values are columns 0, 5 and 6 of ip, or columns 0, 14 and 15
                ' of the join.
                cmd = New OleDbCommand("select * from ip where lineno = " & count + 1 & " and hostname = ? ", con)
                cmd.Parameters.AddWithValue("@hostname", If(strgethostname, ""))
                Reader = cmd.ExecuteReader
                frame_connection = False
                If Reader.HasRows = True Then
                    Reader.Read()
                    strgetinttype = Reader.Item(0)
                    strgetinterfaceconnected = Reader.Item(5)
                    strbindevconnect = Reader.Item(6)
                    Reader.Close()
                Else
                    Reader.Close()
                    cmd = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].[lineno] = " & count + 1 & " and  [ip].hostname = ? ", con)
                    cmd.Parameters.AddWithValue("@hostname", If(strgethostname, ""))
                    Reader = cmd.ExecuteReader
                    If Reader.HasRows = True Then
                        Reader.Read()
                        frame_connection = True
                        strgetinttype = Reader.Item(0)
                        strgetinterfaceconnected = Reader.Item(14)
                        strbindevconnect = Reader.Item(15)
                    End If
                    Reader.Close()
                End If


                ' The value read from column 5 or 14 is matched against the hostnames in useddev
                ' row 3, so a non-empty value means the line leads to another device. The scan
                ' skips blank hostnames and stops at the first column i that matches.
                If strgetinterfaceconnected <> "" Then
                    i = 0
                    While i <= dv
                        If useddev(3, i) <> "" Then
                            If useddev(3, i) = strgetinterfaceconnected Then
                                Exit While
                            End If
                        End If

                        i += 1
                    End While

                    gateday = localmouseposition.X
                    gateriy = localmouseposition.Y
                    ' The dragged end's label is drawn at the drop point, with rec passed as the
                    ' first device and i as the second.
                    drawlbl_move(count + 1, rec, i, strgetinttype, gateday, gateriy, strgetinterfaceconnected, strbindevconnect)  ' Interface draw
                    ' Switching to the peer's hostname makes the next lookup fetch the peer's own
                    ' interface on the same line. If the value was empty, the dragged host is kept
                    ' and i keeps its earlier value.
                    strgethostname = useddev(3, i)
                End If

                cmd = New OleDbCommand("select * from ip where lineno = " & count + 1 & " and hostname = ? ", con)
                cmd.Parameters.AddWithValue("@hostname", If(strgethostname, ""))
                Reader = cmd.ExecuteReader
                frame_connection = False
                If Reader.HasRows = True Then
                    Reader.Read()
                    strgetinttype = Reader.Item(0)
                    strgetinterfaceconnected = Reader.Item(5)
                    strbindevconnect = Reader.Item(6)
                    Reader.Close()
                Else
                    Reader.Close()
                    cmd = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].[lineno] = " & count + 1 & " and  [ip].hostname = ? ", con)
                    cmd.Parameters.AddWithValue("@hostname", If(strgethostname, ""))
                    Reader = cmd.ExecuteReader
                    frame_connection = True
                    If Reader.HasRows = True Then
                        Reader.Read()
                        strgetinttype = Reader.Item(0)
                        strgetinterfaceconnected = Reader.Item(14)
                        strbindevconnect = Reader.Item(15)
                    End If
                    Reader.Close()
                End If
                ' The peer's label stays at the peer's stored position, and the two device indexes
                ' are passed in swapped order.
                gaterix = useddev(0, i)
                gateriy = useddev(1, i)
                drawlbl_move(count + 1, i, rec, strgetinttype, gaterix, gateriy, strgetinterfaceconnected, strbindevconnect) ' Device interface draw

                'Second Condition Start
                ' Condition Two Start
            ElseIf Line1(count).X2 >= useddev(0, rec) And Line1(count).X2 <= useddev(0, rec) + 50 And Line1(count).Y2 >= useddev(1, rec) And Line1(count).Y2 <= useddev(1, rec) + 50 Then


                ' Same handling as the first branch, applied to the line's second end (X2, Y2).
                ' frame_connection is not reset anywhere in this branch.
                gaterix = Line1(count).X2
                gateriy = Line1(count).Y2

                rxdiff = Line1(count).X2 - useddev(0, rec)
                rydiff = Line1(count).Y2 - useddev(1, rec)
                Line1(count).X2 = localmouseposition.X + rxdiff
                Line1(count).Y2 = localmouseposition.Y + rydiff   'Redraw line
                strgethostname = useddev(3, rec)
                move_drawint(count + 1, strgethostname)  'Move device interface
                strgethostname = useddev(3, rec)
                cmd = New OleDbCommand("select * from ip where lineno = " & count + 1 & " and hostname = ? ", con)
                cmd.Parameters.AddWithValue("@hostname", If(strgethostname, ""))
                Reader = cmd.ExecuteReader
                If Reader.HasRows = True Then
                    Reader.Read()
                    strgetinttype = Reader.Item(0)
                    strgetinterfaceconnected = Reader.Item(5)
                    strbindevconnect = Reader.Item(6)
                    Reader.Close()
                Else
                    Reader.Close()
                    cmd = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].[lineno] = " & count + 1 & " and  [ip].hostname = ? ", con)
                    cmd.Parameters.AddWithValue("@hostname", If(strgethostname, ""))
                    Reader = cmd.ExecuteReader
                    If Reader.HasRows = True Then
                        Reader.Read()
                        strgetinttype = Reader.Item(0)
                        strgetinterfaceconnected = Reader.Item(14)
                        strbindevconnect = Reader.Item(15)
                    End If
                    Reader.Close()
                End If


                ' Same peer search as in the first branch: i becomes the first useddev column
                ' whose hostname matches.
                If strgetinterfaceconnected <> "" Then

                    i = 0
                    While i <= dv
                        If useddev(3, i) <> "" Then
                            If useddev(3, i) = strgetinterfaceconnected Then
                                Exit While
                            End If
                        End If

                        i += 1
                    End While
                    gateday = localmouseposition.X
                    gateriy = localmouseposition.Y
                    drawlbl_move(count + 1, rec, i, strgetinttype, gateday, gateriy, strgetinterfaceconnected, strbindevconnect) ' Interface draw
                    strgethostname = useddev(3, i)
                End If

                cmd = New OleDbCommand("select * from ip where lineno = " & count + 1 & " and hostname = ? ", con)
                cmd.Parameters.AddWithValue("@hostname", If(strgethostname, ""))
                Reader = cmd.ExecuteReader
                If Reader.HasRows = True Then
                    Reader.Read()
                    strgetinttype = Reader.Item(0)
                    strgetinterfaceconnected = Reader.Item(5)
                    strbindevconnect = Reader.Item(6)
                    Reader.Close()
                Else
                    Reader.Close()
                    cmd = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].[lineno] = " & count + 1 & " and  [ip].hostname = ? ", con)
                    cmd.Parameters.AddWithValue("@hostname", If(strgethostname, ""))
                    Reader = cmd.ExecuteReader
                    If Reader.HasRows = True Then
                        Reader.Read()
                        strgetinttype = Reader.Item(0)
                        strgetinterfaceconnected = Reader.Item(14)
                        strbindevconnect = Reader.Item(15)
                    End If
                    Reader.Close()

                End If
                gaterix = useddev(0, i)
                gateriy = useddev(1, i)
                ' Redraws the peer's label at its stored position, as in the first branch.
                drawlbl_move(count + 1, i, rec, strgetinttype, gaterix, gateriy, strgetinterfaceconnected, strbindevconnect)
            End If
        Next

        'device position update in devicenames table start
        rix = localmouseposition.X
        ' The drop point becomes the device's position both in useddev and in devicenames. The
        ' UPDATE matches on devicenet, which is also stored as the hostname of column rec, so
        ' devicenet must name the dragged device when this runs.
        riy = localmouseposition.Y
        useddev(0, rec) = rix
        useddev(1, rec) = riy
        useddev(2, rec) = seldev
        useddev(3, rec) = devicenet


        cmd = New OleDbCommand("UPDATE devicenames SET xpos = " & rix & ", ypos = " & riy & " WHERE hostname = ? ", con)
        cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        cmd.ExecuteNonQuery()
        'device position update in devicenames table end
        picdrag = False
        ' Only the coordinates of column rec are blanked after the database update; the model and
        ' hostname stay in rows 2 and 3.
        useddev(0, rec) = ""
        useddev(1, rec) = ""
        ' Clears the image, invalidates and refreshes the picture box, then sets pic_refresh and
        ' calls paintpic with an empty string to repaint it.
        picnetwork.Image = Nothing
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
        pic_refresh = True
        paintpic("")
    End Sub


    ''' <summary>
    ''' Adds a newly dropped device. A new name that is free gets a devicenames row, interface rows
    ''' in ip, the IP dialog, its stored position and a new useddev column. A name that is empty or
    ''' already used instead lowers the counter for the model's group.
    ''' </summary>
    Private Sub condfor_selected_device_routerswitchpc()

        ' The dialog is created on every call but is only shown and disposed on the success path.
        Dim ipassignfrm As frmIPassign = New frmIPassign

        Dim cmd As OleDbCommand
        Dim rix As Integer
        Dim riy As Integer
        condfor_hostname()
        Dim booresults As Boolean = checkfor_hostnameexists()
        ' checkfor_hostnameexists has already told the user about a duplicate, so this branch runs
        ' only for a non-empty, unused name.
        If devicenet <> "" And booresults = False Then
            insert_devicenamestable()
            ' Models in this list get their ports through portsadd_ip. Any other model goes
            ' through checkfor_device_configures, which may show the slot dialog, and then
            ' insert_selected_interfaceto_table. ipassign_dev is set by insert_devicenamestable
            ' only when seldev matches a model row; otherwise it keeps its earlier value.
            If ipassign_dev = "2950" Or ipassign_dev = "1912" Or ipassign_dev = "2960-24TT-L" Or ipassign_dev = "2960-8TC-L" Or ipassign_dev = "2970G-24T" Or ipassign_dev = "2960S-24PS-L" Then
                portsadd_ip(devicenet)
            Else
                checkfor_device_configures()
                insert_selected_interfaceto_table()
            End If
            ' When at least one device is already placed, the canvas is redrawn before the modal
            ' IP dialog opens.
            If dv > 0 Then
                booldoinvoke = False
                picnetwork.Invalidate()
                picnetwork.Refresh()
            End If
            ipassignfrm.ShowDialog()
            ipassignfrm.Dispose()
            booldoinvoke = False
            picnetwork.Invalidate()

            rix = Me.localmouseposition.X
            riy = Me.localmouseposition.Y


            ' The mouse position is read after the dialog closes, and that position is stored for
            ' the new hostname.
            cmd = New OleDbCommand("UPDATE devicenames SET xpos = " & rix & ", ypos = " & riy & " WHERE hostname = ?", con)
            cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
            cmd.ExecuteNonQuery()

            ' The device is written into column dv: rows hold x, y, model, hostname and icon. dv
            ' then grows, and ReDim Preserve widens the last dimension, so useddev always keeps
            ' one empty column at index dv for the next device.
            useddev(0, dv) = rix
            useddev(1, dv) = riy
            useddev(2, dv) = seldev
            useddev(3, dv) = devicenet
            useddev(4, dv) = strico
            dv += 1
            ReDim Preserve useddev(4, dv)
        ElseIf seldev = "2501" Or seldev = "2503" Or seldev = "2610" Or seldev = "2620" Or seldev = "805" Or seldev = "806" Or seldev = "1710" Or seldev = "1720" Or seldev = "2621" Or seldev = "3620" Or seldev = "3640" Or seldev = "2610XM" Or seldev = "2620XM" Or seldev = "1905" Or seldev = "1921" Or seldev = "1941" Or seldev = "2611XM" Or seldev = "2621XM" Then
            r -= 1
        ElseIf seldev = "2950" Or seldev = "1912" Or seldev = "2960-24TT-L" Or seldev = "2960-8TC-L" Or seldev = "2960S-24PS-L" Then
            s -= 1
        ElseIf seldev = "PC" Then
            p -= 1
        End If
        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If


    End Sub

    Private Sub drawatext(ByVal strdrawtext As String, ByVal rix As Integer, ByVal riy As Integer)
    End Sub
    Private Sub draw_interface_text(ByVal strdrawtext As String, ByVal rix As Integer, ByVal riy As Integer)
    End Sub

    ''' <summary>
    ''' Adds the default-slot interfaces of the model to ip, then adds more rows through the
    ''' configurable or non-configurable path. It does nothing when dragdevice has no device_models
    ''' row.
    ''' </summary>
    Private Sub insert_selected_interfaceto_table()
        Dim booconfigure As Boolean
        Dim cmd As OleDbCommand
        Dim adp As OleDbDataAdapter
        Dim Reader As OleDbDataReader
        Dim dt As New DataTable
        ' The configure flag is read for dragdevice. This reader stays open across the inserts and
        ' the nested calls and is closed only at the end.
        cmd = New OleDbCommand("select configure from device_models where device_model = ?", con)
        cmd.Parameters.AddWithValue("@model", If(dragdevice, ""))
        Reader = cmd.ExecuteReader
        cmd.Dispose()
        If Reader.HasRows = True Then
            Reader.Read()
            booconfigure = Reader.Item(0)
            Try

                ' The query uses drag_device_cat, which checkfor_device_configures sets to
                ' dragdevice only for configurable models. It returns only the interfaces of the
                ' slot named default_slot.
                adp = New OleDbDataAdapter("SELECT [device_models].[device_model], [slot_info].[slot_number], [interface_info].[interface_type], [interface_info].[interface_num]" & _
                                           "FROM (device_models INNER JOIN slot_info ON [device_models].[device_index]=[slot_info].[ref]) INNER JOIN interface_info ON [slot_info].[slot_index]=[interface_info].[ref] where [device_models].[device_model] = ? and [slot_info].[slot_number] = 'default_slot' ", con)
                adp.SelectCommand.Parameters.AddWithValue("@model", If(drag_device_cat, ""))
                adp.Fill(dt)
                Dim intnum As Integer
                Dim inttype As String
                Dim interface_type As String
                For Each inttdatadr As DataRow In dt.Rows
                    intnum = inttdatadr(3)
                    inttype = inttdatadr(2)
                    ' FastEthernet and Gigabit Ethernet are both stored with the category
                    ' Ethernet; any other type is used as its own category.
                    If inttype = "FastEthernet" Or inttype = "Gigabit Ethernet" Then
                        interface_type = "Ethernet"
                    Else
                        interface_type = inttype
                    End If

                    Dim j As Integer
                    Dim addrec As Integer
                    Dim interfacename As String

                    ' New ip_index values continue upward from what fetch_maxindex returns, and it
                    ' is called again for each DataRow.
                    addrec = fetch_maxindex()

                    ' These models get slot-style names. FastEthernet with 2 interfaces gives
                    ' FastEthernet0/0 and FastEthernet0/1, while other models get FastEthernet0
                    ' and FastEthernet1.
                    If drag_device_cat = "2620" Or drag_device_cat = "2621" Or drag_device_cat = "2610XM" Or drag_device_cat = "2620XM" Or drag_device_cat = "2611XM" Or drag_device_cat = "2621XM" Or drag_device_cat = "1905" Or drag_device_cat = "1921" Or drag_device_cat = "1941" Then
                        For j = 0 To (intnum - 1)
                            interfacename = inttype & "0/" & j

                            addrec += 1
                            cmd = New OleDbCommand("INSERT into ip (interfacetype,hostname,int_category,ip_index) values(?, ?, ?, " & addrec & ")", con)
                            cmd.Parameters.AddWithValue("@interfacetype", interfacename)
                            cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
                            cmd.Parameters.AddWithValue("@int_category", interface_type)
                            cmd.ExecuteNonQuery()
                        Next
                    Else
                        For j = 0 To (intnum - 1)
                            interfacename = inttype & j

                            addrec += 1
                            cmd = New OleDbCommand("INSERT into ip (interfacetype,hostname,int_category,ip_index) values(?, ?, ?, " & addrec & ")", con)
                            cmd.Parameters.AddWithValue("@interfacetype", interfacename)
                            cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
                            cmd.Parameters.AddWithValue("@int_category", interface_type)
                            cmd.ExecuteNonQuery()
                        Next
                    End If


                Next
                dt.Rows.Clear()
                adp.Dispose()
            Catch ex As Exception
                ' Any failure in the loop shows only a generic message. Rows inserted before the
                ' failure stay in ip, and the configure branch below still runs.
                MsgBox("error")
            End Try
            ' Configurable models add rows from interfaces_selected; the others add rows through
            ' condfor_nonconfigurabledev.
            If booconfigure = True Then
                condfor_configurabledev()
            Else
                condfor_nonconfigurabledev()
            End If
        End If
        Reader.Close()
    End Sub

    ''' <summary>
    ''' Inserts one ip row per interface of the default_slot entries for dragdevice. The slot filter
    ''' is applied in code while reading, and names are always the type followed by the number, with
    ''' no 0/ prefix.
    ''' </summary>
    Private Sub condfor_nonconfigurabledev()
        Dim inttype As String
        Dim intnum As Integer
        Dim j As Integer
        Dim cmd As OleDbCommand
        Dim addrec As Integer
        Dim Reader As OleDbDataReader
        Dim interfacename As String
        Dim interface_type As String

        cmd = New OleDbCommand("SELECT [device_models].[device_model], [slot_info].[slot_number], [interface_info].[interface_type], [interface_info].[interface_num] " & _
                                           "FROM (device_models INNER JOIN slot_info ON [device_models].[device_index]=[slot_info].[ref]) INNER JOIN interface_info ON [slot_info].[slot_index]=[interface_info].[ref] where [device_models].[device_model] = ? ", con)
        cmd.Parameters.AddWithValue("@model", If(dragdevice, ""))
        Reader = cmd.ExecuteReader
        While Reader.Read
            If Reader.Item(1) = "default_slot" Then
                inttype = Reader.Item(2)
                intnum = Reader.Item(3)
                If inttype = "FastEthernet" Or inttype = "Gigabit Ethernet" Then
                    interface_type = "Ethernet"
                Else
                    interface_type = inttype
                End If

                ' Numbering restarts from fetch_maxindex for each default_slot row, so each batch
                ' continues after the current highest index.
                addrec = fetch_maxindex()
                For j = 0 To (intnum - 1)
                    interfacename = inttype & j
                    addrec += 1
                    cmd = New OleDbCommand("INSERT into ip (interfacetype,hostname,int_category,ip_index) values(?, ?, ?," & addrec & ")", con)
                    cmd.Parameters.AddWithValue("@interfacetype", interfacename)
                    cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
                    cmd.Parameters.AddWithValue("@int_category", interface_type)
                    cmd.ExecuteNonQuery()
                Next
            End If
        End While
        Reader.Close()
    End Sub

    ''' <summary>
    ''' Reads the ten entries interfaces_selected(0) to (9). Each entry must have the form
    ''' prefix/count type. Entries without a slash, or without a space after it, are skipped.
    ''' </summary>
    Private Sub condfor_configurabledev()
        Dim cmd As OleDbCommand
        Dim splitone() As String
        Dim splittwo() As String
        Dim interfaces As String
        Dim num As Integer
        Dim intname As String
        Dim intvalue As String
        Dim interfacename As String
        Dim addrec As Integer
        Dim interface_type As String

        Dim i As Integer = 0
        While i <= 9

            interfaces = interfaces_selected(i)
            ' Example: 1/2 Serial splits into prefix 1, count 2 and type Serial. Any text after a
            ' second slash is ignored.
            splitone = Split(interfaces, "/")
            If UBound(splitone) > 0 Then
                intname = splitone(0)

                splittwo = Split(splitone(1), " ")
                If UBound(splittwo) > 0 Then
                    ' The count is converted from text, so a non-numeric count raises an exception
                    ' here.
                    num = splittwo(0)

                    intvalue = splittwo(1)
                    ' Only FastEthernet is mapped to the Ethernet category in this path; Gigabit
                    ' Ethernet keeps its own name.
                    If intvalue = "FastEthernet" Then
                        interface_type = "Ethernet"
                    Else
                        interface_type = intvalue
                    End If

                    addrec = fetch_maxindex()
                    For j As Integer = 0 To (num - 1)
                        ' With the example entry this inserts 1/Serial0 and 1/Serial1, with
                        ' consecutive ip_index values after fetch_maxindex.
                        interfacename = intname & "/" & intvalue & j
                        addrec += 1
                        cmd = New OleDbCommand("INSERT into ip (interfacetype,hostname,int_category,ip_index) values(?, ?, ?," & addrec & ")", con)
                        cmd.Parameters.AddWithValue("@interfacetype", interfacename)
                        cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
                        cmd.Parameters.AddWithValue("@int_category", interface_type)
                        cmd.ExecuteNonQuery()
                    Next
                End If
            End If
            i += 1
        End While

    End Sub


    ''' <summary>
    ''' When the device_models row for dragdevice has a true value in column 3, this copies
    ''' dragdevice into drag_device_cat and shows the slot-selection dialog modally. For any other
    ''' model it only reads and closes.
    ''' </summary>
    Private Sub checkfor_device_configures()
        Dim cmd As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim slotselfrm As frmSlotSel = New frmSlotSel
        cmd = New OleDbCommand("select * from device_models where device_model = ? ", con)
        cmd.Parameters.AddWithValue("@model", If(dragdevice, ""))
        Reader = cmd.ExecuteReader
        If Reader.HasRows = True Then
            Reader.Read()
            If Reader.Item(3) = True Then
                drag_device_cat = dragdevice
                slotselfrm.ShowDialog()
                slotselfrm.Dispose()
            End If

        End If
        Reader.Close()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Inserts the new hostname into devicenames, linked through ref to the device_index of the
    ''' model whose trimmed name equals seldev.
    ''' </summary>
    Private Sub insert_devicenamestable()
        Dim refindex As Integer
        Dim cmd As OleDbCommand
        Dim Reader As OleDbDataReader
        Dim strgetmodels As String = ""
        cmd = New OleDbCommand("select device_index,device_name,device_model from device_models", con)
        Reader = cmd.ExecuteReader
        While Reader.Read
            strgetmodels = Reader.Item(2)
            strgetmodels = Trim(strgetmodels)
            ' refindex is taken before the comparison. If no model matches it ends as the last
            ' row's index, or 0 when the table is empty.
            refindex = Reader.Item(0)
            If strgetmodels = seldev Then
                ipassign_dev = strgetmodels
                Exit While
            End If

        End While
        Reader.Close()


        cmd = New OleDbCommand("INSERT into devicenames (hostname,ref) values(?, " & refindex & ")", con)
        cmd.Parameters.AddWithValue("@hostname", If(devicenet, ""))
        cmd.ExecuteNonQuery()
        cmd.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True when any devicenames row has devicenet in column 1, using an exact string
    ''' comparison.
    ''' </summary>
    Private Function checkfor_hostnameexists() As Boolean
        Dim Reader As OleDbDataReader
        Dim gacmd As OleDbCommand
        Dim yes_name_exists As Boolean = False
        gacmd = New OleDbCommand("select * from devicenames", con)
        Reader = gacmd.ExecuteReader
        While Reader.Read
            ' The scan does not stop at a match, so each matching row shows its own message box.
            If Reader.Item(1) = devicenet Then
                MsgBox("This hostname is already used,Please choose another name", MsgBoxStyle.Critical)
                yes_name_exists = True
            End If

        End While
        Reader.Close()
        Return yes_name_exists
    End Function
End Class
