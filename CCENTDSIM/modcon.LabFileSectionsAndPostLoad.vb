' Loads the named sections of a lab file into the Access-style tables reached through the shared
' connection con, then derives further table rows and module state from what was loaded. Each file
' reader opens the file, skips lines until its own marker line such as "<dev_coordinates>", and
' reads until a following marker or the end of the file. Table names come from module variables
' such as frmaptble and rvblestble. Values read from the file are matched to table columns by
' position, so the line order in each section must follow the table's column order.
Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.IO

Partial Module modcon


    ''' <summary>
    ''' Fills frmaptble from the "&lt;subint information&gt;" section. A line starting with "&lt;"
    ''' is a device header such as "&lt;R1&gt;", and the line after it is an interface name. Each
    ''' following value line fills the next column, starting at column 1, of the row created for
    ''' that header. Column 0 is never written from the file.
    ''' </summary>
    Public Sub subint_fromfile(ByVal fname As String)

        Dim index, rowsaffected, getref As Integer
        Dim cmd As OleDbCommand
        Dim itemfield As String

        Dim dr, rd As OleDbDataReader
        Dim fldcnt, rowcnt As Integer
        Dim ln, dev_name, frm_stl As String
        Dim ary(5), pline As String

        ln = ""
        pline = ""

        ' When the file does not exist, nothing is read and the table schema is left unchanged.
        If File.Exists(fname) Then

            Dim fs As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim sr As StreamReader = New StreamReader(fs)
            'fetch the subinterface information data 
            Do While sr.Peek() <> -1
                ' If the marker is never found, the stream is already at its end, so the main loop
                ' below reads nothing.
                ln = sr.ReadLine()
                ln = Trim(ln)
                If ln = "<subint information>" Then
                    Exit Do
                End If
            Loop

            ' rowcnt is the column number the next value line goes into. It restarts at 1 on every
            ' header.
            rowcnt = 1
            rowsaffected = 0

            ' This column exists only while the section is loaded. It is dropped at the end, also
            ' when an update throws, so the next ADD COLUMN does not find it still in the table.
            cmd = New OleDbCommand("ALTER TABLE " + frmaptble + " ADD COLUMN rec_index NUMBER ", con)
            cmd.ExecuteNonQuery()
            Try

            cmd = New OleDbCommand("select * from " + frmaptble + " ", con)

            ' The reader is used only for FieldCount and GetName, and it stays open until the
            ' Finally block. The column list includes rec_index, because the column was added just
            ' before.
            dr = cmd.ExecuteReader()
            dr.Read()
            'read from file and update the frame relay map table 

            fldcnt = dr.FieldCount
            Do While sr.Peek() <> -1
                ln = sr.ReadLine()
                ln = Trim(ln)

                ' The image coordinates section follows this one, so its marker ends the read.
                If ln = "<img_coordinates>" Then
                    Exit Do
                End If

                ' InStr is 1-based, so 1 means the line begins with "<". A "<" found later in the
                ' line is treated as a value.
                index = InStr(ln, "<")
                If index = 1 Then
                    index = 0
                    rowcnt = 1
                    ' Trims one character from each end, so "<R1>" becomes "R1".
                    dev_name = Strings.Left(ln, Len(ln) - 1)
                    dev_name = Strings.Right(dev_name, Len(dev_name) - 1)

                    ' A header on the last line has no interface line after it, so no row is
                    ' created for it.
                    If sr.EndOfStream Then
                        Exit Do
                    End If

                    ln = sr.ReadLine()
                    ln = Trim(ln)
                    frm_stl = ln

                    ' Finds the int_index of this device and interface by joining the device table
                    ' to the interface table. getref stays 0 when no match exists, and that 0 is
                    ' then written as ref.
                    cmd = New OleDbCommand("SELECT " + friptble + ".int_index FROM " + frdevtble + " INNER JOIN " + friptble + " ON " + frdevtble + ".dev_no = " + friptble + ".ref where " + frdevtble + ".dev_name = ? and " + friptble + ".int_name = ? ", con)
                    cmd.Parameters.AddWithValue("?", dev_name)
                    cmd.Parameters.AddWithValue("?", frm_stl)
                    rd = cmd.ExecuteReader()

                    getref = 0
                    If rd.HasRows Then
                        rd.Read()
                        getref = rd.Item(0)
                    End If
                    rd.Close()

                    ' Each header inserts an empty row tagged with the next counter value (1, 2,
                    ' 3, and so on). The UPDATEs below use that tag to find the row until the next
                    ' header.
                    rowsaffected = rowsaffected + 1
                    cmd = New OleDbCommand("INSERT INTO " + frmaptble + " (rec_index) VALUES (" & rowsaffected & ")", con)
                    cmd.ExecuteNonQuery()

                Else
                    ' Value lines beyond the table's last column are ignored until the next
                    ' header.
                    If rowcnt < fldcnt Then
                        itemfield = dr.GetName(rowcnt)
                        ' "True" and "False" are put into the SQL as boolean literals, and any
                        ' other text is passed as a parameter. For example, the second value line
                        ' "True" under header 1 runs "SET <column 2> = True, ref = getref WHERE
                        ' rec_index = 1".
                        If ln = "True" Or ln = "False" Then
                            cmd = New OleDbCommand("UPDATE " + frmaptble + " SET " & itemfield & "  = " & ln & ",ref = " & getref & " WHERE rec_index = " & rowsaffected & "", con)
                            cmd.ExecuteNonQuery()
                        Else
                            cmd = New OleDbCommand("UPDATE " + frmaptble + " SET " & itemfield & "  = ?,ref = " & getref & " WHERE rec_index = " & rowsaffected & "", con)
                            cmd.Parameters.AddWithValue("?", ln)
                            cmd.ExecuteNonQuery()
                        End If
                        rowcnt = rowcnt + 1
                    End If
                End If

            Loop
            Finally
            ' Runs even if an update throws, so both readers and the file are closed and the
            ' temporary column is removed.
            If rd IsNot Nothing Then rd.Close()
            If dr IsNot Nothing Then dr.Close()
            sr.Close()
            cmd = New OleDbCommand("ALTER TABLE " + frmaptble + " DROP COLUMN rec_index ", con)
            cmd.ExecuteNonQuery()
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Replaces every row of switch_macaddr with the records in the "&lt;switchmacaddress&gt;"
    ''' section. Each line is one column value in table order, and a line beginning with "[EOR]"
    ''' ends a record. Reading stops at "&lt;dev_coordinates&gt;" or "&lt;subint information&gt;".
    ''' </summary>
    Public Sub spanningtreeswmacaddr_fromfile(ByVal fname As String)

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fldcnt, line_ind, index As Integer
        Dim cols, pline As String
        Dim ary() As String
        Dim ln As String
        Dim ref As String

        pline = ""
        cols = ""

        If File.Exists(fname) Then

            Dim fs As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim sr As StreamReader = New StreamReader(fs)
            'fetch the spanning tree switch mac address information  data 
            Do While sr.Peek() <> -1
                ln = sr.ReadLine()
                ln = Trim(ln)
                If ln = "<switchmacaddress>" Then
                    Exit Do
                End If
            Loop

            cmd = New OleDbCommand("select * from switch_macaddr", con)
            dr = cmd.ExecuteReader()
            ' The reader is opened only to learn the table's column names and types. It is closed
            ' before any rows change.
            dr.Read()
            'read from file and update the switch mac address table 

            fldcnt = dr.FieldCount

            ' ary holds each column's .NET type name, for example "System.Int32". lab_field_value
            ' uses it to convert the text on the matching line.
            ReDim ary(fldcnt)
            For i As Integer = 0 To fldcnt - 1
                cols = cols + dr.GetName(i) + ","
                ary(i) = dr.GetFieldType(i).ToString
            Next

            dr.Close()
            ' Drops the trailing comma, so "a,b,c," becomes "a,b,c".
            cols = Strings.Left(cols, Len(cols) - 1)

            line_ind = 0
            ' The table is emptied first, so after loading it holds only the file's records.
            cmd = New OleDbCommand("delete * from switch_macaddr", con)
            cmd.ExecuteNonQuery()

            Dim vals As New List(Of Object)

            Do While sr.Peek() <> -1

                ln = sr.ReadLine()
                ln = Trim(ln)

                If ln = "<dev_coordinates>" Or ln = "<subint information>" Then
                    Exit Do
                End If

                index = InStr(ln, "[EOR]")
                If index = 1 Then
                    ' pline holds one "?," for each value line since the last [EOR]. For three
                    ' lines, "?,?,?," becomes "?,?,?". OleDb matches the values to these
                    ' placeholders by position, in the order they were added.
                    pline = Strings.Left(pline, Len(pline) - 1)

                    cmd = New OleDbCommand("insert into switch_macaddr(" & cols & ") values(" & pline & ")", con)
                    For Each v As Object In vals
                        cmd.Parameters.AddWithValue("?", v)
                    Next
                    cmd.ExecuteNonQuery()
                    pline = ""
                    vals.Clear()
                    line_ind = 0
                Else
                    ' line_ind selects the type of the column this line belongs to. It goes back
                    ' to 0 after each record.
                    vals.Add(lab_field_value(ln, ary(line_ind)))
                    pline = pline + "?,"
                    line_ind = line_ind + 1
                End If
            Loop
            sr.Close()
        End If

    End Sub

    ''' <summary>
    ''' Replaces every row of devicenames with the records in the "&lt;dev_coordinates&gt;" section,
    ''' using the same line-per-column and "[EOR]" format as the switch MAC loader. Reading stops at
    ''' "&lt;subint information&gt;" or "&lt;dev_conntype&gt;".
    ''' </summary>
    Public Sub devcoordinates_fromfile(ByVal fname As String)

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fldcnt, line_ind, index As Integer
        Dim cols, pline As String
        Dim ary() As String
        Dim ln As String
        Dim ref As String

        pline = ""
        cols = ""

        If File.Exists(fname) Then

            Dim fs As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim sr As StreamReader = New StreamReader(fs)
            'fetch the device coordinates data 
            Do While sr.Peek() <> -1
                ln = sr.ReadLine()
                ln = Trim(ln)
                If ln = "<dev_coordinates>" Then
                    Exit Do
                End If
            Loop

            cmd = New OleDbCommand("select * from devicenames", con)
            dr = cmd.ExecuteReader()
            dr.Read()
            'read from file and update the devicenames table 

            fldcnt = dr.FieldCount() - 1

            ReDim ary(fldcnt)
            For i As Integer = 0 To fldcnt
                cols = cols + dr.GetName(i) + ","
                ary(i) = dr.GetFieldType(i).ToString
            Next

            dr.Close()
            cols = Strings.Left(cols, Len(cols) - 1)

            line_ind = 0
            cmd = New OleDbCommand("delete * from devicenames", con)
            cmd.ExecuteNonQuery()

            Dim vals As New List(Of Object)

            Do While sr.Peek() <> -1

                ln = sr.ReadLine()
                ln = Trim(ln)

                If ln = "<subint information>" Or ln = "<dev_conntype>" Then
                    Exit Do
                End If

                index = InStr(ln, "[EOR]")
                If index = 1 Then
                    pline = Strings.Left(pline, Len(pline) - 1)

                    ' Column names come from the table schema, and values are bound through the
                    ' "?" placeholders in the order they were read.
                    cmd = New OleDbCommand("insert into devicenames(" & cols & ") values(" & pline & ")", con)
                    For Each v As Object In vals
                        cmd.Parameters.AddWithValue("?", v)
                    Next
                    cmd.ExecuteNonQuery()
                    pline = ""
                    vals.Clear()
                    line_ind = 0
                Else
                    vals.Add(lab_field_value(ln, ary(line_ind)))
                    pline = pline + "?,"
                    line_ind = line_ind + 1
                End If
            Loop
            sr.Close()
        End If

    End Sub

    ''' <summary>
    ''' Replaces every row of dev_conntype with the records in the "&lt;dev_conntype&gt;" section,
    ''' in the same "[EOR]"-delimited format. Reading stops only at "&lt;subint information&gt;" or
    ''' at the end of the file.
    ''' </summary>
    Public Sub devconntype_fromfile(ByVal fname As String)

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fldcnt, line_ind, index As Integer
        Dim cols, pline As String
        Dim ary() As String
        Dim ln As String
        Dim ref As String

        pline = ""
        cols = ""

        If File.Exists(fname) Then

            Dim fs As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim sr As StreamReader = New StreamReader(fs)
            'fetch the device conntype data 
            Do While sr.Peek() <> -1
                ln = sr.ReadLine()
                ln = Trim(ln)
                If ln = "<dev_conntype>" Then
                    Exit Do
                End If
            Loop

            cmd = New OleDbCommand("select * from dev_conntype", con)
            dr = cmd.ExecuteReader()
            dr.Read()
            'read from file and update the dev_conntype table 

            fldcnt = dr.FieldCount - 1

            ReDim ary(fldcnt)
            For i As Integer = 0 To fldcnt
                cols = cols + dr.GetName(i) + ","
                ary(i) = dr.GetFieldType(i).ToString
            Next

            dr.Close()
            cols = Strings.Left(cols, Len(cols) - 1)

            line_ind = 0
            cmd = New OleDbCommand("delete * from dev_conntype", con)
            cmd.ExecuteNonQuery()

            Dim vals As New List(Of Object)

            Do While sr.Peek() <> -1

                ln = sr.ReadLine()
                ln = Trim(ln)

                If ln = "<subint information>" Then
                    Exit Do
                End If

                index = InStr(ln, "[EOR]")
                If index = 1 Then
                    pline = Strings.Left(pline, Len(pline) - 1)

                    cmd = New OleDbCommand("insert into dev_conntype(" & cols & ") values(" & pline & ")", con)
                    For Each v As Object In vals
                        cmd.Parameters.AddWithValue("?", v)
                    Next
                    cmd.ExecuteNonQuery()
                    pline = ""
                    vals.Clear()
                    line_ind = 0
                Else
                    ' A record with more value lines than the table has columns would index past
                    ' ary, so each record must have at most one line per column.
                    vals.Add(lab_field_value(ln, ary(line_ind)))
                    pline = pline + "?,"
                    line_ind = line_ind + 1
                End If
            Loop
            sr.Close()
        End If

    End Sub

    ''' <summary>
    ''' Turns a line of text into a value for a column whose type name came from GetFieldType. If
    ''' the type name does not resolve, or the type is String, the text is returned unchanged. Empty
    ''' text for any other type becomes DBNull. Text that cannot be converted is returned as the raw
    ''' string. For example, "12" with "System.Int32" gives 12, "" gives DBNull, and "abc" gives
    ''' "abc".
    ''' </summary>
    Private Function lab_field_value(ByVal ln As String, ByVal typename As String) As Object
        Dim t As Type = Type.GetType(typename)
        If t Is Nothing OrElse t Is GetType(String) Then Return ln
        If ln = "" Then Return DBNull.Value
        Try
            Return Convert.ChangeType(ln, t)
        Catch ex As Exception
            Return ln
        End Try
    End Function
    ''' <summary>
    ''' Sets ndgmpath to the lab file's path with its last extension replaced by "jpg". For example,
    ''' "C:\labs\net.v1.lab" splits into folder "C:\labs\" and parts {net, v1, lab}, and becomes
    ''' "C:\labs\net.v1.jpg". A name with no dot, such as "net", becomes "net.jpg".
    ''' </summary>
    Public Sub fetch_netdgmpathfromlabpath(ByVal lbpath As String)

        Dim ind As Integer
        Dim p1, p2 As String
        Dim ad(), dgmpath As String
        ' InStrRev returns 0 when there is no backslash, so p1 is empty and p2 is the whole path.
        ind = InStrRev(lbpath, "\")
        p1 = Strings.Left(lbpath, ind)
        p2 = Strings.Right(lbpath, Len(lbpath) - ind)
        ad = Split(p2, ".")
        dgmpath = ad(0)
        For i As Integer = 1 To UBound(ad) - 1
            dgmpath = dgmpath & "." & ad(i)
        Next

        dgmpath = dgmpath & "."
        ndgmpath = p1 & dgmpath & "jpg"

    End Sub

    ''' <summary>
    ''' Reads the hostname row of the variables table. Column 1's value becomes device, and column
    ''' 1's name becomes deviceused. A row with Config_Variable "hostname" must exist, because Read
    ''' is not checked before the columns are accessed.
    ''' </summary>
    Public Sub fetchthedevusedandind()

        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand("SELECT * from " + rvblestble + " where Config_Variable = 'hostname'  ", con)
        dr = cmd.ExecuteReader()
        dr.Read()
        device = dr.Item(1)
        prevdev = device
        deviceused = dr.GetName(1)
        prevdevused = deviceused
        dr.Close()

        cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", deviceused)
        dr = cmd.ExecuteReader()
        ' When no device row matches, dev_used_ind and device_cat keep whatever values they had
        ' before.
        If dr.HasRows Then
            dr.Read()
            dev_used_ind = dr.Item(0)
            device_cat = dr.Item(1)
        End If
        dr.Close()

        ' Index 3 gets the ":" prompt and every other index gets ">". For example, device "R1"
        ' with index 1 gives prompt1 "R1>".
        If dev_used_ind = 3 Then
            prompt = ":"
            prompt1 = device & prompt
        Else
            prompt = ">"
            prompt1 = device & prompt
        End If
    End Sub

    ''' <summary>
    ''' For each device in rdevtble whose device-table index is 3, sets int_status to yes in the
    ''' three interface tables and shutdown to 'up' in int_det, all for rows whose ref equals that
    ''' device's column 0.
    ''' </summary>
    Public Sub updateintstatefor_pc()
        Dim cmd As OleDbCommand
        Dim dr1, dr2 As OleDbDataReader
        Dim dev_name As String
        Dim getref, dev_ind As Integer
        cmd = New OleDbCommand("select * from " + rdevtble + " ", con)
        dr1 = cmd.ExecuteReader()
        While dr1.Read()
            dev_name = dr1.Item(1)
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("?", dev_name)
            dr2 = cmd.ExecuteReader()
            If dr2.HasRows Then
                dr2.Read()
                dev_ind = dr2.Item(0)
                If dev_ind = 3 Then
                    getref = dr1.Item(0)
                    cmd = New OleDbCommand("UPDATE " + riptbl + " SET  int_status = yes where ref = " & getref, con)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDbCommand("UPDATE " + osiptbl + " SET  int_status = yes where ref = " & getref, con)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDbCommand("UPDATE " + eiiptbl + " SET  int_status = yes where ref = " & getref, con)
                    cmd.ExecuteNonQuery()
                    cmd = New OleDbCommand("UPDATE int_det SET  shutdown = 'up' where ref = " & getref, con)
                    cmd.ExecuteNonQuery()
                End If
            End If

            dr2.Close()
        End While
        dr1.Close()
    End Sub

    ''' <summary>
    ''' Adds one ARP row for each interface joined to its device. The variables do not hold what
    ''' their names suggest: dev_name holds riptbl.ip, and ip_addr holds riptbl.mac_addr. The insert
    ''' therefore writes the interface name, the IP and the MAC into int_name, ip_addr and mac_addr.
    ''' </summary>
    Public Sub populate_arptable()
        Dim dr As OleDbDataReader
        Dim cmd As OleDbCommand

        Dim int_name, dev_name, ip_addr As String
        Dim ref As Integer

        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip], [" + riptbl + "].[mac_addr],[" + riptbl + "].[int_name],[" + riptbl + "].[ref] FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref]", con)
        dr = cmd.ExecuteReader()

        While dr.Read()
            int_name = dr.Item(3)
            dev_name = dr.Item(1)
            ip_addr = dr.Item(2)
            ref = dr.Item(4)

            ' Rows whose IP column is "UA" or "NA" are skipped.
            If Not (dev_name = "UA") And Not (dev_name = "NA") Then
                cmd = New OleDbCommand("insert into ARP(int_name,ip_addr,mac_addr,ref) values(?,?,?," & ref & ")", con)
                cmd.Parameters.AddWithValue("?", int_name)
                cmd.Parameters.AddWithValue("?", dev_name)
                cmd.Parameters.AddWithValue("?", ip_addr)
                cmd.ExecuteNonQuery()
            End If

        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' For each int_device row whose device name maps to device index 2 or 3, deletes that row's
    ''' column-0 value from int_device, int_det, frdevtble and friptble. These deletes run while the
    ''' outer reader is still reading int_device.
    ''' </summary>
    Public Sub rempcswitchfrom_inttbl()
        Dim cmd As OleDbCommand
        Dim dr, dr1 As OleDbDataReader
        Dim dev_name As String

        cmd = New OleDbCommand("select * from int_device", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            dev_name = dr.Item(1)
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("?", dev_name)
            dr1 = cmd.ExecuteReader()
            If dr1.HasRows Then
                dr1.Read()
                Dim dev_ind As Integer
                dev_ind = dr1.Item(0)
                If dev_ind = 2 Or dev_ind = 3 Then
                    Dim getref As Integer
                    getref = dr.Item(0)
                    cmd = New OleDbCommand("DELETE * from int_device where int_index = " & getref, con)
                    cmd.ExecuteNonQuery()

                    cmd = New OleDbCommand("DELETE * from int_det where ref = " & getref, con)
                    cmd.ExecuteNonQuery()

                    cmd = New OleDbCommand("DELETE * from " + frdevtble + " where dev_no = " & getref, con)
                    cmd.ExecuteNonQuery()

                    cmd = New OleDbCommand("DELETE * from " + friptble + " where ref = " & getref, con)
                    cmd.ExecuteNonQuery()
                End If
            End If
            dr1.Close()
        End While

        dr.Close()

    End Sub

    ''' <summary>
    ''' Sends the IP and mask of every interface on an index-1 device whose name contains "ethernet"
    ''' (case-insensitive, so "FastEthernet0/0" also matches) to ip_router_populate_new. A device
    ''' missing from the device table has ind 0 and is skipped.
    ''' </summary>
    Public Sub fetchdatafrom_ethiplisttable()
        Dim dev_name, ip_addr, sub_mask, eth_int_name As String

        Dim dr, dr1 As OleDbDataReader
        Dim ind As Integer
        Dim cmd As OleDbCommand

        cmd = New OleDbCommand("SELECT [" + rdevtble + "].[dev_name], [" + riptbl + "].[ip] ,[" + riptbl + "].[mask],[" + riptbl + "].[int_name]  FROM " + rdevtble + " INNER JOIN " + riptbl + " ON [" + rdevtble + "].[dev_no]=[" + riptbl + "].[ref]", con)

        dr = cmd.ExecuteReader()

        While dr.Read()
            dev_name = dr.Item(0)
            eth_int_name = dr.Item(3)
            ip_addr = dr.Item(1)
            sub_mask = dr.Item(2)


            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("?", dev_name)
            dr1 = cmd.ExecuteReader()
            ind = 0
            If dr1.HasRows Then
                dr1.Read()
                ind = dr1.Item(0)
            End If

            dr1.Close()

            If ind = 1 And (InStr(1, eth_int_name, "ethernet", vbTextCompare) <> 0 Or InStr(1, eth_int_name, "fastethernet", vbTextCompare) <> 0) Then
                ip_router_populate_new(ip_addr, sub_mask)
            End If
        End While
        dr.Close()

    End Sub

    ''' <summary>
    ''' When rvblestble is "routervariables", drops every column of that table except column 0 and
    ''' empties the router-side device, IP, BGP, EIGRP and NAT tables. The tables from access_list
    ''' onward are emptied whatever rvblestble is.
    ''' </summary>
    Public Sub delcolumn()
        Dim cmd, cmd1 As OleDbCommand
        Dim dre As OleDbDataReader
        Dim fldcnt As Integer
        Dim ary() As String
        fldcnt = 0
        ReDim ary(0)
        If rvblestble = "routervariables" Then
            cmd = New OleDbCommand("select * from " & rvblestble & "", con)
            dre = cmd.ExecuteReader()
            dre.Read()
            fldcnt = dre.FieldCount
            ' With FieldCount 4, ary gets the names of columns 1 to 3. A table with only one
            ' column has nothing dropped.
            If fldcnt > 1 Then
                ReDim ary(fldcnt - 2)
                For i As Integer = 1 To fldcnt - 1
                    ary(i - 1) = dre.GetName(i)
                Next
                ' The reader on the table is closed before its columns are altered.
                dre.Close()

                For i1 As Integer = 0 To UBound(ary)
                    cmd1 = New OleDbCommand("ALTER TABLE " + rvblestble + " DROP COLUMN " + ary(i1), con)
                    cmd1.ExecuteNonQuery()
                Next
            End If
            dre.Close()

            cmd = New OleDbCommand("DELETE * from " + rdevtble, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("DELETE * from " + riptbl, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("DELETE * from " + osdevtble, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("DELETE * from " + osiptbl, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("DELETE * from " + eidevtble, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("DELETE * from " + eiiptbl, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand(" DELETE * from " + frdevtble, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand(" DELETE * from " + friptble, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand(" DELETE * from " + frmaptble, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("delete * from " + bgpdevtbl, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("delete * from " + bgpiptbl, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("delete * from eigrp_asnum", con)
            cmd.ExecuteNonQuery()
            'NAT tables 
            cmd = New OleDbCommand("DELETE * from " + tbl_nat_dev, con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("DELETE * from " + tbl_nat_inout, con)
            cmd.ExecuteNonQuery()

        End If

        cmd = New OleDbCommand("DELETE * from access_list", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("Delete * from Ext_Aclist", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from Namd_Aclist", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from Namd_Aclist_Det", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from staticroutedet", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from ARP", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DELETE * from nat_pool", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("Delete * from rout_map_tbl", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from bgp_negtbl", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from redist_tbl", con)
        cmd.ExecuteNonQuery()

        cmd.Dispose()

        cmd = New OleDbCommand("delete * from MPLS_prot_det", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_hsrpinfo", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_vpninfo", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_vpntranformset_info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_vpncryptomap_info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from host_table", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_passwd_limit", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from ipv6_eth_iplist", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from syslog_info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from ipv6_static_route", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_ntp", con)
        cmd.ExecuteNonQuery()

    End Sub


    ''' <summary>
    ''' Sets net_des to the lines after "&lt;description&gt;", each trimmed and followed by CRLF, up
    ''' to the first switch MAC, subinterface or BGP marker. net_des is reset to empty even when the
    ''' file is missing, and indentation inside the description is not kept.
    ''' </summary>
    Public Sub fetch_netdesfromfile(ByVal fname As String)
        Dim ln As String

        Dim fs As FileStream
        Dim sr As StreamReader

        net_des = ""
        ln = ""
        Dim pline As String = ""
        If File.Exists(fname) Then
            fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(fs)

            'Read from file 
            Do While sr.Peek() <> -1
                ln = sr.ReadLine()
                ln = Trim(ln)
                If ln = "<description>" Then
                    Exit Do
                End If
            Loop

            Do While sr.Peek() <> -1
                ln = sr.ReadLine()
                ln = Trim(ln)
                If ln = "<switchmacaddress>" Or ln = "<subint information>" Or ln = "<bgp information>" Then
                    Exit Do
                End If

                net_des = net_des & ln & vbCrLf  'collect the description as read from file
            Loop

            sr.Close()
        End If
    End Sub
    ''' <summary>
    ''' Returns every line after "&lt;img_coordinates&gt;" to the end of the file, each trimmed and
    ''' preceded by CRLF, so a non-empty result starts with CRLF. The result is empty when the file
    ''' or the marker is missing. The return type is not declared, so the string is returned as
    ''' Object.
    ''' </summary>
    Public Function image_coordinates_fromfile(ByVal fname As String)
        Dim ln, pline As String
        pline = ""
        If File.Exists(fname) Then

            Dim fs As FileStream = New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim sr As StreamReader = New StreamReader(fs)
            'fetch the image coordinates data 
            Do While sr.Peek() <> -1
                ln = sr.ReadLine()
                ln = Trim(ln)
                If ln = "<img_coordinates>" Then
                    Exit Do
                End If
            Loop

            Do While sr.Peek() <> -1
                ln = sr.ReadLine()
                ln = Trim(ln)
                pline = pline & vbCrLf & ln
            Loop
            sr.Close()
        End If

        Return pline
    End Function

End Module
