' Loads table data from the shared line reader objread into OLE DB tables, then derives further
' tables from the data it loaded. The osiptbl and eiiptbl loaders read objread line by line. Tag
' lines become device headers in the module-level deviceinfoarr, and value lines become SQL
' literals through configstr. Each loader then fills its device table from deviceinfoarr and
' resolves next-hop ip and mask with a join over its own tables. Each loader consumes objread up
' to its own end marker, so the order of calls on the reader decides which section each one sees.
' The remaining routines rebuild IPV_Info, dhcp_info_tbl and stp_info from the rdevtble and riptbl
' data, and add MEMO columns to the rvblestble table.
Imports System.Data.OleDb
Imports System.IO

Partial Module modcon
    ''' <summary>
    ''' Copies each riptbl row with a non-zero rip_index into friptble and int_det, then fills
    ''' next_hopip and next_hopmask in riptbl from the row that columns 7 and 8 of each joined row
    ''' point to.
    ''' </summary>
    Private Sub insertnexthopipinfotoritable()
        Dim Cmd As New OleDbCommand("select * from " & riptbl, con)
        Dim rdr As OleDbDataReader = Cmd.ExecuteReader
        While rdr.Read = True
            ' Rows with rip_index 0 are skipped, so they reach neither friptble nor int_det.
            If rdr("rip_index") <> 0 Then

                ' Numeric values are spliced into the SQL text, while the interface name goes
                ' through a positional ? parameter; OleDb binds parameters by their order, not by
                ' the @ names.
                Cmd = New OleDbCommand("INSERT INTO " & friptble & " (int_index,int_name,ref) VALUES (" & rdr("rip_index") & _
                                       ",?," & rdr("ref") & ")", con)
                Cmd.Parameters.AddWithValue("@int_name", rdr("int_name").ToString())
                Cmd.ExecuteNonQuery()

                ' int_det receives the same index, name and ref, plus the row's ip and Mask
                ' converted to text.
                Cmd = New OleDbCommand("INSERT INTO int_det (int_index,int_name,ip_address,mask_address,ref) VALUES (" & rdr("rip_index") & _
                                       ",?,?,?," & _
                                       rdr("ref") & ")", con)
                Cmd.Parameters.AddWithValue("@int_name", rdr("int_name").ToString())
                Cmd.Parameters.AddWithValue("@ip_address", rdr("ip").ToString())
                Cmd.Parameters.AddWithValue("@mask_address", rdr("Mask").ToString())
                Cmd.ExecuteNonQuery()
            End If
        End While
        rdr.Close()
        Dim r As OleDbDataReader
        Dim devno As Integer
        Dim devname, tempdevname, tmpintname, tempnexthopip, tempnext_mask As String
        ' The join pairs each riptbl row with its device through ref = dev_no; the positions read
        ' below (0, 4, 7, 8) depend on the combined column order of both tables.
        Cmd = New OleDbCommand("SELECT * FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & _
                                                 "].[dev_no]=[" & riptbl & "].[ref] ", con)
        rdr = Cmd.ExecuteReader
        While rdr.Read
            ' A row whose column 7 or 8 holds UA has nothing to look up and is left unchanged.
            If rdr(7) <> "UA" And rdr(8) <> "UA" Then
                devno = rdr(0)
                devname = rdr(4)
                tempdevname = rdr(7)
                tmpintname = rdr(8)
                ' Finds the ip and mask of the interface named by column 8 on the device named by
                ' column 7; only the first matching row is used.
                Cmd = New OleDbCommand("SELECT [" & riptbl & "].[ip],[" & riptbl & "].[mask] FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & _
                                      "].[dev_no]=[" & riptbl & "].[ref] where [" & rdevtble & "].[dev_name] = ? and [" & _
                                      riptbl & "].[int_name] = ? ", con)
                Cmd.Parameters.AddWithValue("@dev_name", tempdevname)
                Cmd.Parameters.AddWithValue("@int_name", tmpintname)
                r = Cmd.ExecuteReader
                If r.HasRows Then
                    r.Read()
                    tempnexthopip = r(0)
                    tempnext_mask = r(1)
                    ' An empty address or mask is stored as UA, the same marker the filter above
                    ' skips on.
                    If tempnexthopip = "" Then tempnexthopip = "UA"
                    If tempnext_mask = "" Then tempnext_mask = "UA"
                    Cmd = New OleDbCommand("UPDATE " & riptbl & " SET next_hopip  = ?" & _
                               ",next_hopmask  = ? WHERE int_name = ? and ref = " & devno & "", con)
                    Cmd.Parameters.AddWithValue("@next_hopip", tempnexthopip)
                    Cmd.Parameters.AddWithValue("@next_hopmask", tempnext_mask)
                    Cmd.Parameters.AddWithValue("@int_name", devname)
                    Cmd.ExecuteNonQuery()
                End If
                ' The inner reader is closed on each pass so the next joined row can open another.
                r.Close()
            End If
        End While
        rdr.Close()
        Cmd.Dispose()
    End Sub
    ''' <summary>
    ''' Turns a value into an SQL literal chosen by the .NET type name from GetFieldType. Strings
    ''' are single-quoted with embedded quotes doubled, so it's becomes 'it''s'. Int32 goes through
    ''' Val, so "12abc" gives 12 and an empty line gives 0. Boolean uses CBool. Any other type name
    ''' matches no case, and the untyped function returns Nothing.
    ''' </summary>
    Public Function configstr(ByVal fldval As Object, ByVal fldtype As String)


        Select Case fldtype

            Case "System.String"
                configstr = "'" & Replace(CStr(fldval), "'", "''") & "'"


            Case "System.Int32"
                configstr = Val(fldval)


            Case "System.Boolean"
                configstr = CBool(fldval)

        End Select

    End Function
    ''' <summary>
    ''' Reads the osiptbl section from objread and inserts one row per record, then fills osdevtble
    ''' and the next-hop columns. The table's own column list and types drive the parsing: the nth
    ''' value line of a record goes to the nth column, converted by configstr with that column's
    ''' type.
    ''' </summary>
    Private Sub insertdatato_ospftablefromfile(ByVal fname As String)

        Dim Cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim ctr, i, lineread As Integer
        Dim fields() As String
        Dim fldtype, flds, iplevel, line, fldname, stempstr As String
        Dim arrayctr As Integer
        Dim tempstore As String
        tempstore = ""
        flds = ""
        iplevel = ""
        ' deviceinfoarr is module state read by insertdatato_ospfdevtbl; it is reset to one empty
        ' slot, and that trailing slot is kept empty after every append.
        ReDim deviceinfoarr(0)
        ' Only this reader's schema is used, since GetName and GetFieldType describe the columns
        ' even when the table holds no rows.
        Cmd = New OleDbCommand("select * from " & osiptbl, con)
        rdr = Cmd.ExecuteReader
        rdr.Read()
        ctr = rdr.FieldCount
        ctr = ctr - 1
        ReDim fields(ctr)

        For i = 0 To ctr
            fldname = rdr.GetName(i)
            flds = flds & fldname & ","
            fields(i) = rdr.GetFieldType(i).ToString()
        Next

        rdr.Close()
        ' Drops the trailing comma, so "a,b,c," becomes "a,b,c".
        flds = Left(flds, Len(flds) - 1)

        arrayctr = 0
        ' A record is written only when a later tag line or the section marker arrives, so values
        ' still pending when the stream ends are not inserted.
        While objread.Peek <> -1
            line = objread.ReadLine
            line = Trim(line)
            ' Reaching "<eigrp information>" with a row pending writes that row and stops, so the
            ' shared reader is left just past the marker for the next section. If no row is
            ' pending, the loop still stops at the marker without writing anything.
            If line = "<eigrp information>" Then
                If Trim(tempstore) <> "" Then
                    tempstore = Left(tempstore, Len(tempstore) - 1)
                    Cmd = New OleDbCommand("insert into " & osiptbl & "(" & flds & ") values(" & tempstore & ")", con)
                    Cmd.ExecuteNonQuery()
                End If
                tempstore = ""
                arrayctr = 0
                Exit While
            End If

            ' Any line containing < is treated as a tag.
            lineread = InStr(line, "<", CompareMethod.Binary)
            If lineread > 0 Then
                ' A tag that follows values closes the pending record: the record is inserted
                ' before this tag starts the next header.
                If Trim(tempstore) <> "" Then
                    tempstore = Left(tempstore, Len(tempstore) - 1)

                    Cmd = New OleDbCommand("insert into " & osiptbl & "(" & flds & ") values(" & tempstore & ")", con)
                    Cmd.ExecuteNonQuery()
                    tempstore = ""
                    arrayctr = 0
                    ' Strips the first and last characters and appends the rest to the
                    ' colon-separated header, so tags <3> and <R1> build 3:R1:.
                    line = Left(line, Len(line) - 1)
                    line = Right(line, Len(line) - 1)
                    iplevel = iplevel & line & ":"
                    tempstore = ""
                Else
                    line = Left(line, Len(line) - 1)
                    line = Right(line, Len(line) - 1)
                    iplevel = iplevel & line & ":"
                End If
            Else

                ' The first value line after a run of tags stores the header without its trailing
                ' colon, e.g. 3:R1, then grows the array so the last slot is empty again.
                If iplevel <> "" Then
                    iplevel = Left(iplevel, Len(iplevel) - 1)
                    deviceinfoarr(UBound(deviceinfoarr)) = iplevel
                    ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
                End If
                iplevel = ""

                line = Trim(line)
                ' A record with more value lines than the table has columns pushes this index past
                ' the end of fields.
                fldtype = fields(arrayctr)
                stempstr = configstr(line, fldtype)
                ' Each literal gets a trailing comma, which is trimmed just before the insert.
                tempstore = tempstore & stempstr & ","
                arrayctr = arrayctr + 1

            End If


        End While


        'Add the data of the device table of the ospf part of the file
        insertdatato_ospfdevtbl()

        'Add next hop ip to the Ospf table
        insertnexthopipto_ospftable()

    End Sub
    ''' <summary>
    ''' Adds an osdevtble row for each header in deviceinfoarr, skipping the empty trailing slot.
    ''' Part 0 of a header becomes dev_no and part 1 becomes dev_name. A header without a colon
    ''' keeps the previous entry's values, which start as 0 and an empty name.
    ''' </summary>
    Private Sub insertdatato_ospfdevtbl()
        Dim Cmd As OleDbCommand
        Dim strar() As String
        Dim rdr As OleDbDataReader
        Dim icnt As Integer
        Dim devname As String
        Dim devno As Integer
        devname = ""
        For icnt = 0 To UBound(deviceinfoarr) - 1
            strar = Split(deviceinfoarr(icnt), ":")

            If UBound(strar) > 0 Then
                ' Implicit conversion to Integer, so a non-numeric first part throws here.
                devno = strar(0)
                devname = strar(1)
            End If

            ' Existence is checked by dev_no alone, so a repeated number keeps the name it was
            ' first inserted with.
            Cmd = New OleDbCommand("select * from " & osdevtble & " where dev_no = " & devno, con)
            rdr = Cmd.ExecuteReader

            If rdr.HasRows = False Then
                rdr.Read()
                Cmd = New OleDbCommand("INSERT INTO " & osdevtble & " (dev_no,dev_name) VALUES (" & devno & _
                                       ",?)", con)
                Cmd.Parameters.AddWithValue("@dev_name", devname)
                Cmd.ExecuteNonQuery()
            End If
            rdr.Close()

        Next


    End Sub
    ''' <summary>
    ''' Same next-hop resolution as the riptbl routine, but over osdevtble and osiptbl. Their
    ''' combined layout puts the target device and interface names at 12 and 13 and the int_name
    ''' match value at 9.
    ''' </summary>
    Private Sub insertnexthopipto_ospftable()
        Dim Cmd As OleDbCommand
        Dim devno As Integer
        Dim tmpintname, devname, tempdevname, tempnexthopip, tempnext_mask As String
        Dim rdr, r As OleDbDataReader
        Cmd = New OleDbCommand("SELECT * FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & _
                                                 "].[dev_no]=[" & osiptbl & "].[ref] ", con)
        rdr = Cmd.ExecuteReader
        While rdr.Read
            If rdr(12) <> "UA" And rdr(13) <> "UA" Then


                devno = rdr(0)
                devname = rdr(9)
                tempdevname = rdr(12)
                tmpintname = rdr(13)
                Cmd = New OleDbCommand("SELECT [" & osiptbl & "].[ip],[" & osiptbl & "].[mask] FROM " & osdevtble & " INNER JOIN " & osiptbl & " ON [" & osdevtble & _
                                     "].[dev_no]=[" & osiptbl & "].[ref] where [" & osdevtble & "].[dev_name] = ? and [" & _
                                     osiptbl & "].[int_name] = ? ", con)
                Cmd.Parameters.AddWithValue("@dev_name", tempdevname)
                Cmd.Parameters.AddWithValue("@int_name", tmpintname)

                r = Cmd.ExecuteReader
                If r.HasRows Then
                    r.Read()
                    tempnexthopip = r(0)
                    tempnext_mask = r(1)
                    ' Empty results become UA, as in the riptbl version.
                    If tempnexthopip = "" Then tempnexthopip = "UA"
                    If tempnext_mask = "" Then tempnext_mask = "UA"
                    Cmd = New OleDbCommand("UPDATE " & osiptbl & " SET next_hopip  = ?" & _
                               ",next_hopmask  = ? WHERE int_name = ? and ref = " & devno & "", con)
                    Cmd.Parameters.AddWithValue("@next_hopip", tempnexthopip)
                    Cmd.Parameters.AddWithValue("@next_hopmask", tempnext_mask)
                    Cmd.Parameters.AddWithValue("@int_name", devname)
                    Cmd.ExecuteNonQuery()
                End If
                r.Close()
            End If
        End While
        rdr.Close()
        Cmd.Dispose()

    End Sub
    ''' <summary>
    ''' Mirrors the osiptbl loader for eiiptbl with the same tag and value rules, but the section
    ''' ends at the &lt;description&gt; marker. That marker is consumed, leaving objread at the line
    ''' after it.
    ''' </summary>
    Private Sub insertdatato_eigrptablefromfile(ByVal fname As String)

        Dim Cmd As OleDbCommand
        Dim rdr As OleDbDataReader
        Dim ctr, i, lineread As Integer
        Dim fields() As String
        Dim fldtype, flds, iplevel, line, fldname, stempstr As String
        Dim arrayctr As Integer
        Dim tempstore As String
        tempstore = ""
        flds = ""
        iplevel = ""
        ReDim deviceinfoarr(0)
        Cmd = New OleDbCommand("select * from " & eiiptbl, con)
        rdr = Cmd.ExecuteReader
        rdr.Read()
        ctr = rdr.FieldCount
        ctr = ctr - 1
        ReDim fields(ctr)

        For i = 0 To ctr
            fldname = rdr.GetName(i)
            flds = flds & fldname & ","
            fields(i) = rdr.GetFieldType(i).ToString()
        Next

        rdr.Close()
        flds = Left(flds, Len(flds) - 1)

        arrayctr = 0
        While objread.Peek <> -1
            line = objread.ReadLine
            line = Trim(line)
            ' With a record pending, the marker flushes it first, just as the osiptbl loader does
            ' at its own marker.
            If line = "<description>" Then
                If Trim(tempstore) <> "" Then
                    tempstore = Left(tempstore, Len(tempstore) - 1)
                    Cmd = New OleDbCommand("insert into " & eiiptbl & "(" & flds & ") values(" & tempstore & ")", con)
                    Cmd.ExecuteNonQuery()
                End If
                tempstore = ""
                arrayctr = 0
                Exit While
            End If

            lineread = InStr(line, "<", CompareMethod.Binary)
            If lineread > 0 Then
                If Trim(tempstore) <> "" Then
                    tempstore = Left(tempstore, Len(tempstore) - 1)

                    Cmd = New OleDbCommand("insert into " & eiiptbl & "(" & flds & ") values(" & tempstore & ")", con)
                    Cmd.ExecuteNonQuery()
                    tempstore = ""
                    arrayctr = 0
                    line = Left(line, Len(line) - 1)
                    line = Right(line, Len(line) - 1)
                    iplevel = iplevel & line & ":"
                    tempstore = ""
                Else
                    line = Left(line, Len(line) - 1)
                    line = Right(line, Len(line) - 1)
                    iplevel = iplevel & line & ":"
                End If
            Else

                If iplevel <> "" Then
                    iplevel = Left(iplevel, Len(iplevel) - 1)
                    deviceinfoarr(UBound(deviceinfoarr)) = iplevel
                    ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
                End If
                iplevel = ""

                line = Trim(line)
                fldtype = fields(arrayctr)
                stempstr = configstr(line, fldtype)
                tempstore = tempstore & stempstr & ","
                arrayctr = arrayctr + 1

            End If


        End While


        'Add the data of the device table of the eigrp file
        insertdatato_eigrpdevtbl()

        'Add next hop ip to the eigrp table
        insertnexthopip_toeigrptable()

    End Sub
    ''' <summary>
    ''' Fills eidevtble from the headers the eiiptbl loader left in deviceinfoarr, using the same
    ''' split and dev_no existence rules as the osdevtble routine.
    ''' </summary>
    Private Sub insertdatato_eigrpdevtbl()
        Dim Cmd As OleDbCommand
        Dim strar() As String
        Dim rdr As OleDbDataReader
        Dim icnt As Integer
        Dim devname As String
        Dim devno As Integer
        devname = ""
        For icnt = 0 To UBound(deviceinfoarr) - 1
            strar = Split(deviceinfoarr(icnt), ":")

            If UBound(strar) > 0 Then
                devno = strar(0)
                devname = strar(1)
            End If

            Cmd = New OleDbCommand("select * from " & eidevtble & " where dev_no = " & devno, con)
            rdr = Cmd.ExecuteReader

            If rdr.HasRows = False Then
                rdr.Read()
                Cmd = New OleDbCommand("INSERT INTO " & eidevtble & " (dev_no,dev_name) VALUES (" & devno & _
                                       ",?)", con)
                Cmd.Parameters.AddWithValue("@dev_name", devname)
                Cmd.ExecuteNonQuery()
            End If
            rdr.Close()

        Next


    End Sub
    ''' <summary>
    ''' Resolves next-hop ip and mask for eiiptbl rows using positions 0, 4, 7 and 8, the same as
    ''' the riptbl routine, so the joined layout of eidevtble and eiiptbl must line up the same way.
    ''' </summary>
    Private Sub insertnexthopip_toeigrptable()
        Dim Cmd As OleDbCommand
        Dim devno As Integer
        Dim tmpintname, devname, tempdevname, tempnexthopip, tempnext_mask As String
        Dim rdr, r As OleDbDataReader
        Cmd = New OleDbCommand("SELECT * FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & _
                                                 "].[dev_no]=[" & eiiptbl & "].[ref] ", con)
        rdr = Cmd.ExecuteReader
        While rdr.Read
            If rdr(7) <> "UA" And rdr(8) <> "UA" Then
                devno = rdr(0)
                devname = rdr(4)
                tempdevname = rdr(7)
                tmpintname = rdr(8)
                Cmd = New OleDbCommand("SELECT [" & eiiptbl & "].[ip],[" & eiiptbl & "].[mask] FROM " & eidevtble & " INNER JOIN " & eiiptbl & " ON [" & eidevtble & _
                                      "].[dev_no]=[" & eiiptbl & "].[ref] where [" & eidevtble & "].[dev_name] = ? and [" & _
                                      eiiptbl & "].[int_name] = ? ", con)
                Cmd.Parameters.AddWithValue("@dev_name", tempdevname)
                Cmd.Parameters.AddWithValue("@int_name", tmpintname)
                r = Cmd.ExecuteReader
                If r.HasRows Then
                    r.Read()
                    tempnexthopip = r(0)
                    tempnext_mask = r(1)
                    If tempnexthopip = "" Then tempnexthopip = "UA"
                    If tempnext_mask = "" Then tempnext_mask = "UA"
                    Cmd = New OleDbCommand("UPDATE " & eiiptbl & " SET next_hopip  = ?" & _
                               ",next_hopmask  = ? WHERE int_name = ? and ref = " & devno & "", con)
                    Cmd.Parameters.AddWithValue("@next_hopip", tempnexthopip)
                    Cmd.Parameters.AddWithValue("@next_hopmask", tempnext_mask)
                    Cmd.Parameters.AddWithValue("@int_name", devname)
                    Cmd.ExecuteNonQuery()
                End If
                r.Close()
            End If
        End While
        rdr.Close()

    End Sub
    ''' <summary>
    ''' Rebuilds IPV_Info from scratch: every row is deleted, then each riptbl interface row whose
    ''' ref equals a device number in rdevtble is copied with that ref.
    ''' </summary>
    Private Sub addinterfaceinfoto_ipv6table()
        Dim Cmd As OleDbCommand
        Cmd = New OleDbCommand("delete * from IPV_Info", con)
        Cmd.ExecuteNonQuery()
        Cmd = New OleDbCommand("SELECT * from " & rdevtble, con)
        Dim rdr As OleDbDataReader
        rdr = Cmd.ExecuteReader()
        Dim ref As Integer
        Dim rdr1 As OleDbDataReader
        While rdr.Read
            ' Column 0 of the device row is both the riptbl filter and the ref stored with each
            ' copied row.
            ref = rdr(0)
            Cmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from " & riptbl & " where ref=" & ref, con)
            rdr1 = Cmd.ExecuteReader
            Dim int_name, next_hop_dev, next_hop_intname As String
            While rdr1.Read
                int_name = rdr1(0)
                next_hop_dev = rdr1(1)
                next_hop_intname = rdr1(2)
                Cmd = New OleDbCommand("insert into IPV_Info(int_name,next_hop_dev,next_hop_intname,ref) values(?,?,?," & ref & ")", con)
                Cmd.Parameters.AddWithValue("@int_name", int_name)
                Cmd.Parameters.AddWithValue("@next_hop_dev", next_hop_dev)
                Cmd.Parameters.AddWithValue("@next_hop_intname", next_hop_intname)
                Cmd.ExecuteNonQuery()
            End While
            rdr1.Close()

        End While
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Same rebuild as for IPV_Info, but into dhcp_info_tbl, copying the same three riptbl columns.
    ''' </summary>
    Private Sub add_dhcpinfo_totable()
        Dim Cmd As OleDbCommand
        Cmd = New OleDbCommand("delete * from dhcp_info_tbl", con)
        Cmd.ExecuteNonQuery()
        Cmd = New OleDbCommand("SELECT * from " & rdevtble, con)
        Dim rdr As OleDbDataReader
        rdr = Cmd.ExecuteReader()
        Dim ref As Integer
        Dim rdr1 As OleDbDataReader
        While rdr.Read
            ref = rdr(0)
            Cmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from " & riptbl & " where ref=" & ref, con)
            rdr1 = Cmd.ExecuteReader
            Dim int_name, next_hop_dev, next_hop_intname As String
            While rdr1.Read
                int_name = rdr1(0)
                next_hop_dev = rdr1(1)
                next_hop_intname = rdr1(2)
                Cmd = New OleDbCommand("insert into dhcp_info_tbl(int_name,next_hop_dev,next_hop_intname,ref) values(?,?,?," & ref & ")", con)
                Cmd.Parameters.AddWithValue("@int_name", int_name)
                Cmd.Parameters.AddWithValue("@next_hop_dev", next_hop_dev)
                Cmd.Parameters.AddWithValue("@next_hop_intname", next_hop_intname)
                Cmd.ExecuteNonQuery()
            End While
            rdr1.Close()

        End While
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Clears stp_info, then adds one row per rdevtble device, taking its columns 0 and 1 as devnum
    ''' and devname.
    ''' </summary>
    Private Sub adddeviceinfo_tostptable()
        Dim Cmd As OleDbCommand
        Cmd = New OleDbCommand("delete * from stp_info", con)
        Cmd.ExecuteNonQuery()
        Dim rdr As OleDbDataReader
        Cmd = New OleDbCommand("SELECT * from " & rdevtble, con)

        rdr = Cmd.ExecuteReader()
        While rdr.Read
            Cmd = New OleDbCommand("insert into stp_info(devnum,devname) values(" & rdr(0) & ",?)", con)
            Cmd.Parameters.AddWithValue("@devname", rdr(1).ToString())
            Cmd.ExecuteNonQuery()
        End While
        rdr.Close()
    End Sub
    ''' <summary>
    ''' Adds a MEMO (long text) column to the table named by rvblestble. colname is spliced in
    ''' without brackets, so it must be a valid unquoted column name, and a name that already exists
    ''' makes the statement fail.
    ''' </summary>
    Private Sub addingcolumnto_routervariables_table(ByVal colname As String)
        Dim Cmd As OleDbCommand
        Cmd = New OleDbCommand("ALTER TABLE " & rvblestble & " ADD COLUMN " & colname & " MEMO", con)
        Cmd.ExecuteNonQuery()
        Cmd.Dispose()
    End Sub
End Module
