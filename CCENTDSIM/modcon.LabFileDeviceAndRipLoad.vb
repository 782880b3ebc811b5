Imports System.IO
Imports System.Data.OleDb

Partial Module modcon




    ''' <summary>
    ''' Lists completions for the eighth typed word, cmds(7), by searching tblsublabcmds7 for
    ''' commands that start with it. It then either descends to checkinlevel9 or publishes the list
    ''' as help text.
    ''' </summary>
    Private Sub checkinlevel8()
        Dim cmd As OleDbCommand
        Dim cmdtext As String = cmds(7)
        ' The trailing % turns the LIKE into a prefix match: "sh" matches both "show" and
        ' "shutdown", and an empty word matches every child of the current path.
        Dim cmdlike As String = cmdtext & "%"
        Dim dbrd As OleDbDataReader
        Dim command, cmddesc As String
        Dim nextlevel As Boolean = False
        Dim helptext As String = "Possible completions"

        ' Each nested IN clause limits ref to the tbl_index that an earlier level saved in tblind.
        ' The chain walks from level 6 down to tblsublabcmds, whose ref must equal dev_used_ind,
        ' so only children of the exact path already typed for the current device qualify. Only
        ' the typed word goes in as a parameter; the tblind values are spliced into the text
        ' between quotes.
        cmd = New OleDbCommand("SELECT * From tblsublabcmds7 WHERE tblsublabcmds7.command like ?" _
            & " and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) _
            & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) _
            & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) _
            & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) _
            & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) _
            & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) _
            & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) _
            & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))) order by tblsublabcmds7.command ", con)
        cmd.Parameters.AddWithValue("?", cmdlike)
        dbrd = cmd.ExecuteReader
        ' nextlevel and tblind(7) are overwritten on every row, so after the loop they describe
        ' the last row in command order. With no matching rows, nextlevel stays False and
        ' tblind(7) keeps whatever an earlier lookup left there.
        While dbrd.Read()
            command = dbrd(1)
            ' Columns are read by position (0 index, 1 command, 7 next-level flag, 9 description),
            ' so the table's column order must not change. A null description shows as an empty
            ' string.
            cmddesc = IIf(IsDBNull(dbrd(9)), "", dbrd(9))
            nextlevel = dbrd(7)
            tblind(7) = dbrd(0)
            ' A row named end_cmd marks that the command may end here, and it is shown to the user
            ' as "carriage return".
            If command = "end_cmd" Then
                command = "carriage return"
            End If
            ' The description is aligned at column 41. For example, "show" (4 characters) gets 36
            ' spaces, while a 45-character command still gets one space because of Math.Max.
            helptext = helptext & vbCrLf & command & Space(Math.Max(1, 40 - Len(command))) & cmddesc
        End While
        dbrd.Close()
        ' The search descends only when the last matching row says a deeper level exists and
        ' cmdlevel has reached 7. Otherwise this level's list is the answer.
        If nextlevel And cmdlevel >= 7 Then
            Call checkinlevel9()
        Else
            ' The result is handed back through shared state: outputdisp and cont_help1 are raised
            ' and cmd_help holds the text.
            outputdisp = True
            cmd_help = helptext
            cont_help1 = True
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as checkinlevel8, one level deeper. It matches cmds(8) in
    ''' tblsublabcmds8 under the path ending in tblind(7), which checkinlevel8 stored, and records
    ''' tblind(8) for checkinlevel10.
    ''' </summary>
    Private Sub checkinlevel9()
        Dim cmd As OleDbCommand
        Dim cmdtext As String = cmds(8)
        Dim cmdlike As String = cmdtext & "%"
        Dim dbrd As OleDbDataReader
        Dim command, cmddesc As String
        Dim nextlevel As Boolean = False
        Dim helptext As String = "Possible completions"

        ' The subquery chain now starts at tblsublabcmds7, so tblind(7) must already hold the
        ' index chosen at the previous level.
        cmd = New OleDbCommand("SELECT * From tblsublabcmds8 WHERE tblsublabcmds8.command like ?" _
            & " and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) _
            & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) _
            & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) _
            & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) _
            & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) _
            & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) _
            & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) _
            & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) _
            & "' and tblsublabcmds.ref = " & dev_used_ind & " )))))))) order by tblsublabcmds8.command ", con)
        cmd.Parameters.AddWithValue("?", cmdlike)
        dbrd = cmd.ExecuteReader
        While dbrd.Read()
            command = dbrd(1)
            cmddesc = IIf(IsDBNull(dbrd(9)), "", dbrd(9))
            nextlevel = dbrd(7)
            tblind(8) = dbrd(0)
            If command = "end_cmd" Then
                command = "carriage return"
            End If
            helptext = helptext & vbCrLf & command & Space(Math.Max(1, 40 - Len(command))) & cmddesc
        End While
        dbrd.Close()
        ' Descends to the final level only when cmdlevel has reached 8 and the last row reports a
        ' further level.
        If nextlevel And cmdlevel >= 8 Then
            Call checkinlevel10()
        Else
            outputdisp = True
            cmd_help = helptext
            cont_help1 = True
        End If
    End Sub

    ''' <summary>
    ''' The deepest completion level. It matches cmds(9) in tblsublabcmds9 under the full path
    ''' tblind(0) through tblind(8), and it has no further level to call.
    ''' </summary>
    Private Sub checkinlevel10()
        Dim cmd As OleDbCommand
        Dim cmdtext As String = cmds(9)
        Dim cmdlike As String = cmdtext & "%"
        Dim dbrd As OleDbDataReader
        Dim command, cmddesc As String
        Dim nextlevel As Boolean
        Dim helptext As String = "Possible completions"

        cmd = New OleDbCommand("SELECT * From tblsublabcmds9 WHERE tblsublabcmds9.command like ?" _
            & " and ref in(SELECT tblsublabcmds8.tbl_index From tblsublabcmds8 WHERE tblsublabcmds8.tbl_index like '" & tblind(8) _
            & "' and ref in(SELECT tblsublabcmds7.tbl_index From tblsublabcmds7 WHERE tblsublabcmds7.tbl_index like '" & tblind(7) _
            & "' and ref in(SELECT tblsublabcmds6.tbl_index From tblsublabcmds6 WHERE tblsublabcmds6.tbl_index like '" & tblind(6) _
            & "' and ref in(SELECT tblsublabcmds5.tbl_index From tblsublabcmds5 WHERE tblsublabcmds5.tbl_index like '" & tblind(5) _
            & "' and ref in(SELECT tblsublabcmds4.tbl_index From tblsublabcmds4 WHERE tblsublabcmds4.tbl_index like '" & tblind(4) _
            & "'  and ref in(SELECT tblsublabcmds3.tbl_index From tblsublabcmds3 WHERE tblsublabcmds3.tbl_index like '" & tblind(3) _
            & "' and ref in(SELECT tblsublabcmds2.tbl_index From tblsublabcmds2 WHERE tblsublabcmds2.tbl_index  like '" & tblind(2) _
            & "' and ref in(SELECT tblsublabcmds1.tbl_index  From tblsublabcmds1 WHERE tblsublabcmds1.tbl_index like '" & tblind(1) _
            & "' and ref in(select tblsublabcmds.tbl_index from tblsublabcmds where tblsublabcmds.tbl_index like '" & tblind(0) _
            & "' and tblsublabcmds.ref = " & dev_used_ind & " ))))))))) order by tblsublabcmds9.command ", con)
        cmd.Parameters.AddWithValue("?", cmdlike)
        dbrd = cmd.ExecuteReader
        While dbrd.Read()
            command = dbrd(1)
            cmddesc = IIf(IsDBNull(dbrd(9)), "", dbrd(9))
            nextlevel = dbrd(7)
            tblind(9) = dbrd(0)
            If command = "end_cmd" Then
                command = "carriage return"
            End If
            helptext = helptext & vbCrLf & command & Space(Math.Max(1, 40 - Len(command))) & cmddesc
        End While
        dbrd.Close()
        ' Unlike the shallower levels, this one publishes its help list unconditionally.
        outputdisp = True
        cmd_help = helptext
        cont_help1 = True
    End Sub

    ''' <summary>
    ''' Loads a saved lab file. The device import runs first, and it also parses the RIP, OSPF and
    ''' EIGRP sections. The IPv6, DHCP and STP table steps follow in this fixed order.
    ''' </summary>
    Public Sub openfile(ByVal fname As String)
        Call insertdatato_devtblfromfile(fname)
        Call addinterfaceinfoto_ipv6table()
        Call add_dhcpinfo_totable()
        Call adddeviceinfo_tostptable()
    End Sub

    ''' <summary>
    ''' Reads the file line by line until a routing or OSPF marker. A line starting with "&lt;"
    ''' opens a device: it holds the model name, and the next line holds the instance name. Any
    ''' other line is "variable:value" for the current device. The module-level reader objread stays
    ''' open for the routing parsers, which continue from where this loop stopped.
    ''' </summary>
    Private Sub insertdatato_devtblfromfile(ByVal fname As String)
        Dim ind As Integer
        Dim cmd As OleDbCommand
        Dim position As Integer
        Dim var As String
        Dim dev_type As String
        Dim dev_name As String
        Dim val As String
        Dim val1 As String
        Dim indexdev As Integer
        Dim intdevindex, x, y, j As Integer
        Dim textLine = ""
        dev_name = ""
        dev_type = ""
        val = ""
        var = ""

        ' blnfncopy is cleared before every load.
        blnfncopy = False
        ' If the file does not exist, nothing is loaded and no error is raised.
        If File.Exists(fname) Then
            Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
            objread = New StreamReader(fs)
            Try
            Do While objread.Peek() <> -1
                textLine = objread.ReadLine()
                textLine = Trim(textLine)
                ' The marker line is consumed here, so the next parser starts reading at the line
                ' after it.
                If textLine = "<routing information>" Or textLine = "<ospf information>" Then
                    Exit Do
                End If

                ind = InStr(textLine, "<")
                y = InStr(textLine, "[")
                ' InStr returns 1 only when "<" is the first character, so header lines must begin
                ' with it.
                If ind = 1 Then
                    ind = 0
                    ' Strips the first and last characters, for example "<2621XM>" becomes
                    ' "2621XM".
                    dev_name = Left(textLine, Len(textLine) - 1)
                    dev_name = Right(dev_name, Len(dev_name) - 1)

                    'determining dev_category
                    If dev_name = "2501" Or dev_name = "2503" Or dev_name = "2610" Or dev_name = "2620" Or dev_name = "2621" Or dev_name = "805" _
                    Or dev_name = "806" Or dev_name = "1710" Or dev_name = "1720" Or dev_name = "3620" Or dev_name = "3640" Or dev_name = "2610XM" _
                    Or dev_name = "2620XM" Or dev_name = "1905" Or dev_name = "1921" Or dev_name = "1941" _
                    Or dev_name = "2611XM" Or dev_name = "2621XM" Then
                        ' Model names are grouped into category codes 1, 2 and 3. A model in none
                        ' of the lists leaves intdevindex and dev_type unchanged from the previous
                        ' device, or 0 and "" for the first device.
                        intdevindex = 1
                        dev_type = dev_name
                    ElseIf dev_name = "2950" Or dev_name = "1912" Or dev_name = "2960-8TC-L" Or dev_name = "2960-24TT-L" Or dev_name = "2970G-24T" _
                        Or dev_name = "2960S-24PS-L" Then
                        intdevindex = 2
                        dev_type = dev_name
                    ElseIf dev_name = "PC" Or dev_name = "Work Station" Then
                        intdevindex = 3
                        dev_type = dev_name
                    End If

                    ' The line after the header carries the instance name in brackets, for example
                    ' "[R1]" becomes "R1". It replaces the model in dev_name and is used as a
                    ' column name from here on.
                    textLine = objread.ReadLine()
                    textLine = Trim(textLine)
                    dev_name = Left(textLine, Len(textLine) - 1)
                    dev_name = Right(dev_name, Len(dev_name) - 1)

                    cmd = New OleDbCommand("INSERT INTO device (dev_index,Dev_cat,Device_Name) VALUES (?, ?, ?)", con)
                    cmd.Parameters.AddWithValue("?", intdevindex)
                    cmd.Parameters.AddWithValue("?", dev_type)
                    cmd.Parameters.AddWithValue("?", dev_name)
                    cmd.ExecuteNonQuery()

                    'Attaching cisco device cmds
                    Call addingcolumnto_routervariables_table(dev_name)
                    j = j + 1

                Else
                    ' Splits at the first colon. For example, "hostname:R1" gives position 9, val
                    ' "R1" and var "hostname". A line with no colon keeps the previous var and
                    ' val.
                    position = InStr(textLine, ":")
                    If position > 0 Then
                        val = Right(textLine, Len(textLine) - position)
                        ' This expression reduces to Left(textLine, position - 1), the text before
                        ' the colon.
                        var = Left(textLine, Len(textLine) - (Len(textLine) - (position - 1)))
                    End If

                    ' netpath is kept in ndgmpath instead of being written to the variables table.
                    If var = "netpath" Then
                        ndgmpath = val
                    Else
                        ' Any startup-config content other than the "memory not present" message
                        ' is replaced by the marker value fncopy. That message itself is stored
                        ' unchanged.
                        If var = "startup-config" And val <> "%% Non-volatile configuration memory is not present" Then
                            val = "fncopy"
                        End If
                        ' The column is named after the device, so
                        ' addingcolumnto_routervariables_table must already have run for its
                        ' header. Rows are keyed by Config_Variable, so an unknown variable
                        ' updates no rows.
                        cmd = New OleDbCommand("UPDATE " & rvblestble & " SET " & dev_name & " = ? WHERE Config_Variable = ?", con)
                        cmd.Parameters.AddWithValue("?", val)
                        cmd.Parameters.AddWithValue("?", var)
                        cmd.ExecuteNonQuery()
                    End If

                End If
            Loop
            ' These calls sit inside the Try and share objread, so they consume the rest of the
            ' file in order. The Finally block closes the reader even if one of them throws.
            Call insertdatato_riptablefromfile(fname)
            Call insertdatato_ospftablefromfile(fname)
            Call insertdatato_eigrptablefromfile(fname)
            Finally
            objread.Close()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Parses the RIP section into riptbl. Lines in angle brackets identify a device. Each
    ''' following plain line becomes the value of the next riptbl column, in column order. A new
    ''' device tag or the OSPF marker writes the gathered values as one row. Device identities are
    ''' collected as "number:name" strings in deviceinfoarr for insertdatatoroutdevtable.
    ''' </summary>
    Private Sub insertdatato_riptablefromfile(ByVal fname As String)
        Dim position As Integer
        Dim cmd As OleDbCommand
        Dim dbrd As OleDbDataReader
        Dim nTh As Integer
        Dim x As Integer
        Dim j As Integer

        Dim arrytype() As String

        Dim z As Integer
        Dim str As String
        Dim val As String

        Dim val1 As String
        Dim datafld As String
        Dim deviceinfo As String

        str = ""
        deviceinfo = ""
        val1 = ""

        Dim arry1() As String

        ' deviceinfoarr always ends with one empty slot that the next entry fills. That is why the
        ' consumer stops at UBound - 1.
        ReDim deviceinfoarr(0)

        cmd = New OleDbCommand("select * from " & riptbl, con)
        dbrd = cmd.ExecuteReader

        dbrd.Read()
        ' FieldCount, GetName and GetFieldType come from the result schema, so they work even if
        ' riptbl has no rows.
        nTh = dbrd.FieldCount
        nTh = nTh - 1

        ReDim arrytype(nTh)

        ' Builds the column list, for example "a,b,c," with the trailing comma removed after the
        ' loop. It also builds the matching type names such as "System.String", which configstr
        ' uses to format each value.
        For j = 0 To nTh

            datafld = dbrd.GetName(j)
            str = str & datafld & ","

            'Getting Field Type  
            arrytype(j) = dbrd.GetFieldType(j).ToString

        Next

        Dim textLine As String

        dbrd.Close()
        str = Left(str, Len(str) - 1)
        x = 0

        Do While objread.Peek() <> -1

            textLine = objread.ReadLine()
            textLine = Trim(textLine)
            ' Reaching the OSPF section first writes any pending row and then stops, leaving the
            ' reader just past the marker.
            If textLine = "<ospf information>" Then
                If Trim(val1) <> "" Then
                val1 = Left(val1, Len(val1) - 1)

                cmd = New OleDbCommand("insert into " & riptbl & "(" & str & ") values(" & val1 & ")", con)
                cmd.ExecuteNonQuery()
                End If

                val1 = ""
                x = 0
                Exit Do
            End If

            position = InStr(textLine, "<")

            If position > 0 Then
                ' A tag that follows value lines ends the previous device's row. Consecutive tag
                ' lines are joined with ":", for example "<1>" then "<R1>" gives "1:R1:".
                If Trim(val1) <> "" Then
                    val1 = Left(val1, Len(val1) - 1)
                    cmd = New OleDbCommand("insert into " & riptbl & "(" & str & ") values(" & val1 & ")", con)
                    cmd.ExecuteNonQuery()
                    val1 = ""
                    x = 0
                    textLine = Left(textLine, Len(textLine) - 1)
                    textLine = Right(textLine, Len(textLine) - 1)
                    deviceinfo = deviceinfo & textLine & ":"
                    val1 = ""
                Else
                    textLine = Left(textLine, Len(textLine) - 1)
                    textLine = Right(textLine, Len(textLine) - 1)
                    deviceinfo = deviceinfo & textLine & ":"

                End If
            Else
                ' The first value line after a run of tags closes the identity. It drops the
                ' trailing colon to give "1:R1", stores it, and grows the array by one slot.
                If deviceinfo <> "" Then
                    deviceinfo = Left(deviceinfo, Len(deviceinfo) - 1)
                    deviceinfoarr(UBound(deviceinfoarr)) = deviceinfo
                    ReDim Preserve deviceinfoarr(UBound(deviceinfoarr) + 1)
                End If
                deviceinfo = ""

                textLine = Trim(textLine)
                ' x is the column position, reset to 0 for each row. A device with more value
                ' lines than riptbl has columns would index past arrytype.
                val = configstr(textLine, arrytype(x))
                val1 = val1 & val & ","
                x = x + 1

            End If

        Loop
        ' Only the last command created is disposed here.
        cmd.Dispose()
        Call insertdatatoroutdevtable()
        Call insertnexthopipinfotoritable()
    End Sub

    ''' <summary>
    ''' For each "number:name" pair collected from the RIP section, adds the device to four device
    ''' tables. The check is whether rdevtble already has that dev_no.
    ''' </summary>
    Private Sub insertdatatoroutdevtable()
        Dim arr1() As String
        Dim cmd As OleDbCommand
        Dim dbrd As OleDbDataReader

        Dim i As Integer
        Dim dev_no As Integer = 0
        Dim dev_name As String = ""

        ' UBound - 1 skips the trailing empty slot left by the RIP parser.
        For i = 0 To UBound(deviceinfoarr) - 1

            arr1 = Split(deviceinfoarr(i), ":")
            ' An entry without a colon reuses the previous dev_no and dev_name. The number text is
            ' converted implicitly to Integer, so non-numeric text raises an error.
            If UBound(arr1) > 0 Then
                dev_no = arr1(0)
                dev_name = arr1(1)
            End If

            ' Existence is checked only in rdevtble. When rdevtble lacks the dev_no, the same pair
            ' is inserted into rdevtble, frdevtble, int_device and tbl_nat_dev together.
            cmd = New OleDbCommand("select * from " & rdevtble & " where dev_no = " & dev_no, con)
            dbrd = cmd.ExecuteReader
            If Not dbrd.HasRows Then
                dbrd.Read()

                cmd = New OleDbCommand("INSERT INTO " & rdevtble & " (dev_no,dev_name) VALUES (" & dev_no & ", ?)", con)
                cmd.Parameters.AddWithValue("?", dev_name)
                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("INSERT INTO " & frdevtble & " (dev_no,dev_name) VALUES (" & dev_no & ", ?)", con)
                cmd.Parameters.AddWithValue("?", dev_name)
                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("INSERT INTO int_device (int_index,dev_name) VALUES (" & dev_no & ", ?)", con)
                cmd.Parameters.AddWithValue("?", dev_name)
                cmd.ExecuteNonQuery()

                cmd = New OleDbCommand("INSERT INTO " & tbl_nat_dev & " (dev_no,dev_name) VALUES (" & dev_no & ", ?)", con)
                cmd.Parameters.AddWithValue("?", dev_name)
                cmd.ExecuteNonQuery()


            End If
            ' The reader is closed on every iteration, whether or not inserts were made.
            dbrd.Close()

        Next

    End Sub


End Module
