' Builds the text of router show commands for the device named in deviceused: frame-relay PVC, map
' and LMI reports, telnet sessions, logged-in users and interface protocol status. Each routine
' queries the shared OleDb connection con, joining device, interface and map tables whose names
' come from module variables, and writes its report, ending in a line break, into the shared
' buffer1. Interface names pass through functocheck_waninterfaces before they are shown. The
' session and users reports read a variables table with one row per setting and one column per
' device name. Some routines leave buffer1 unchanged when they find nothing to print, so the
' caller then sees whatever buffer1 held before.
Imports System.Data.OleDb

Partial Module modcon

#Region "router disp procedures"

    ''' <summary>
    ''' Reports one PVC of deviceused. The DLCI is the fourth space-separated word of query_rec, so
    ''' "show frame-relay pvc 102" gives 102; with any other word count dlci stays 0.
    ''' </summary>
    Private Sub disp_routerframerelaypvcdet(showquery As String)
        showquery = showquery & " pvc_num"
        Dim dlci As Integer
        Dim tempcmd As OleDbCommand
        Dim temp As OleDbDataReader, tempstring As String
        Dim numpart() As String
        numpart = Split(query_rec, " ")
        ' Assigning the word to an Integer uses implicit conversion, so a non-numeric fourth word
        ' raises an InvalidCastException here.
        If UBound(numpart) = 3 Then dlci = numpart(3)
        ' The DLCI is concatenated into the SQL as a number, while the device name is bound to the
        ' ? placeholder; OleDb binds placeholders by position, so the order of AddWithValue calls
        ' must match the order of the ? marks.
        tempcmd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_name," & frmaptble & ".dlci_num FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? and " & frmaptble & ".dlci_num =  " & dlci & " ", con)
        tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        temp = tempcmd.ExecuteReader
        ' Only the first matching row is used, and column 1 of the select list is the interface
        ' name.
        If temp.HasRows() Then
            temp.Read()
            tempstring = temp(1)
            tempstring = functocheck_waninterfaces(tempstring)
            temp.Close()
            ' Only the interface name and DLCI vary; every counter and time in this report is
            ' fixed text.
            buffer1 = "PVC Statistics for interface " & tempstring & " (Frame Relay DTE)" & vbCrLf & "DLCI = " & dlci & " DLCI  USAGE  =  LOCAL,  PVC STATUS = ACTIVE, INTERFACE = " & tempstring & vbCrLf & "input pkts 15 output pkts 26 in bytes 508" & vbCrLf & "out bytes 638 dropped pkts 1 in FECN pkts 0" & vbCrLf & "in BECN pkts 0" & Chr(9) & "out FECN pkts 0" & Chr(9) & "out BECN pkts 0" & vbCrLf & "in DE pkts 0 out DE pkts 0" & vbCrLf & "out bcast pkts 0 out bcast bytes 0" & vbCrLf & "pvc create time 10:12:20, last time pvc status changed 11:17:15" & vbCrLf
        Else
            ' With no matching map, the report is just the header line with no interface name.
            buffer1 = "PVC Statistics for interface" & vbCrLf
            temp.Close()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Lists every frame-relay map of deviceused, one line per map row, in the form "name (line) :
    ''' ip address dlci number, Dynamic, Broadcast, type status defined, active".
    ''' </summary>
    Private Sub disp_routerframerelaymapdet()
        Dim tempcmd As OleDbCommand
        Dim tempread As OleDbDataReader, tempstring As String
        Dim tempstring2 As String
        Dim buffer As String = ""
        tempstring2 = ""
        Dim tempread2 As OleDbDataReader
        tempcmd = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_name, " & frmaptble & ".dest_ipadd," & frmaptble & ".dlci_num," & frmaptble & ".broadcast," & frmaptble & ".frame_type," & frmaptble & ".subint_num FROM (" & frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & frdevtble & ".dev_name = ? ", con)
        tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        tempread = tempcmd.ExecuteReader

        While tempread.Read
            ' interface_type is module-level state, overwritten on each row, so after the loop it
            ' holds the interface of the last map read.
            interface_type = tempread(1)
            ' A second query runs while the outer reader is still open, fetching the line state of
            ' the same interface for the text shown in parentheses.
            tempcmd = New OleDbCommand("SELECT int_det.line FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name = ? ", con)
            tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tempcmd.Parameters.AddWithValue("?", If(interface_type, ""))
            tempread2 = tempcmd.ExecuteReader
            ' When this lookup finds no row, tempstring2 keeps the value from the previous map
            ' row, or "" for the first one.
            If tempread2.HasRows Then
                tempread2.Read()
                tempstring2 = tempread2(0)
            End If
            tempread2.Close()
            tempstring = tempread(1)
            tempstring = functocheck_waninterfaces(tempstring)
            ' The separator is added only between entries, so the report has no leading blank
            ' line.
            If buffer <> "" Then buffer = buffer & vbCrLf
            buffer = buffer & tempstring & " " & "(" & tempstring2 & ")" & " : ip " & tempread(2) & " " & "dlci " & tempread(3) & ", Dynamic,"
            ' Column 4 is the broadcast flag; column 5 is the frame type, appended right after the
            ' preceding comma unless it is "NA".
            If tempread(4) = True Then buffer = buffer & " Broadcast,"
            If tempread(5) <> "NA" Then buffer = buffer & tempread(5)
            buffer = buffer & " status defined, active"
        End While
        tempread.Close()
        ' When the device has no maps, buffer1 is left as it was.
        If buffer <> "" Then buffer1 = buffer & vbCrLf
    End Sub

    ''' <summary>
    ''' Reads fields by position from SELECT * over int_device joined to int_det: 3 is the interface
    ''' name, 11 the encapsulation and 15 the LMI type, so changing column order in either table
    ''' changes what is read.
    ''' </summary>
    Private Sub disp_routerframerelaylmidet()
        Dim tempcmd As OleDbCommand
        Dim tempread As OleDbDataReader, tempstring As String, tempstring3 As String = ""
        Dim buffer As String = "", tempstring2 As String
        tempstring = ""
        tempcmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        tempread = tempcmd.ExecuteReader
        While tempread.Read
            ifacetype = tempread(3)
            tempstring3 = ifacetype
            tempstring3 = functocheck_waninterfaces(tempstring3)
            tempstring = tempread(11)
            tempstring2 = tempread(15)
            ' buffer is assigned, not appended, so when several interfaces use frame relay only
            ' the block of the last one read appears. All counters are fixed text.
            If tempstring = "framerelay" Then buffer = "LMI Statistics for interface " & tempstring3 & " (Frame Relay DTE) " & "LMI TYPE= " & tempstring2 & vbCrLf & "Invalid Unnumbered info" & Space(1) & "0     " & "Invalid Prot Disc" & Space(5) & "0" & vbCrLf & "Invalid dummy call ref" & Space(2) & "0     " & "Invalid Msg Type" & Space(6) & "0" & vbCrLf & "Invalid Status Message" & Space(2) & "0     " & "Invalid Lock Shift" & Space(4) & "0" & vbCrLf & "Invalid Information ID" & Space(2) & "0     " & "Invalid Report IE Len 0" & vbCrLf & "Invalid Report Request  0     Invalid Keep IE Len" & Space(3) & "0" & vbCrLf & "Num Status Enq. Sent" & Space(4) & "9     " & "Num Status msgs Rcvd  0" & vbCrLf & "Num Update Status Rcvd" & Space(2) & "0     " & "Num Status Timeouts" & Space(3) & "9"
        End While
        tempread.Close()
        ' When no interface uses frame relay, buffer1 is left as it was.
        If buffer <> "" Then buffer1 = buffer & vbCrLf
    End Sub

    ''' <summary>
    ''' Finds up to three hosts that deviceused has telneted to, and their session ids, and prints
    ''' one fixed-width row per host.
    ''' </summary>
    Private Sub disp_routersessiondet()

        Dim tempcmd As OleDbCommand
        Dim tempadp As OleDbDataAdapter
        Dim curdev_no As Integer
        Dim tempread As OleDbDataReader
        Dim temptable As New DataTable
        Dim address As String, buffer As String
        Dim tdevused_1 As String = "", tdevused_2 As String = ""
        Dim tdevused_3 As String = "", tdevused_1_ses_id As String = ""
        Dim tdevused_2_ses_id As String = "", tdevused_3_ses_id As String = ""
        buffer = ""
        curdev_no = 0
        address = ""
        buffer = "Conn   Host      Address        Byte  Idle  Conn Name "
        'get list of connections
        tempadp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telneted_host1' ", con)
        tempadp.Fill(temptable)
        Dim tempvrow As DataRow
        Dim tempvcol As DataColumn

        For Each tempvrow In temptable.Rows
            For Each tempvcol In temptable.Columns
                ' Column names are matched case-insensitively because CompareMethod.Text is used.
                If StrComp(tempvcol.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    tdevused_1 = tempvrow(tempvcol)
                    Exit For
                End If
            Next
            Exit For
        Next

        ' Rows must be cleared before the refill because each loop reads only the first row;
        ' otherwise it would read the previous setting again. The columns are kept, which works
        ' because every query selects from the same table.
        temptable.Rows.Clear()
        tempadp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telneted_host2' ", con)
        tempadp.Fill(temptable)
        Dim tempvrow2 As DataRow
        Dim tempvcol2 As DataColumn

        For Each tempvrow2 In temptable.Rows
            For Each tempvcol2 In temptable.Columns
                If StrComp(tempvcol2.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    tdevused_2 = tempvrow2(tempvcol2)
                    Exit For
                End If
            Next
            Exit For
        Next

        temptable.Rows.Clear()
        tempadp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telneted_host3' ", con)
        tempadp.Fill(temptable)
        Dim tempvrow3 As DataRow
        Dim tempvcol3 As DataColumn

        For Each tempvrow3 In temptable.Rows
            For Each tempvcol3 In temptable.Columns
                If StrComp(tempvcol3.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    tdevused_3 = tempvrow3(tempvcol3)
                    Exit For
                End If
            Next
            Exit For
        Next

        temptable.Rows.Clear()
        ' Each host's session id sits in the telnetsession_id row under that host's own column, so
        ' this row is fetched once for each of the three hosts.
        tempadp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        tempadp.Fill(temptable)
        Dim tempvrow4 As DataRow
        Dim tempvcol4 As DataColumn

        For Each tempvrow4 In temptable.Rows
            For Each tempvcol4 In temptable.Columns
                If StrComp(tempvcol4.ColumnName, tdevused_1, CompareMethod.Text) = 0 Then
                    tdevused_1_ses_id = tempvrow4(tempvcol4)
                    Exit For
                End If
            Next
            Exit For
        Next

        temptable.Rows.Clear()
        tempadp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        tempadp.Fill(temptable)
        Dim tempvrow5 As DataRow
        Dim tempvcol5 As DataColumn

        For Each tempvrow5 In temptable.Rows
            For Each tempvcol5 In temptable.Columns
                If StrComp(tempvcol5.ColumnName, tdevused_2, CompareMethod.Text) = 0 Then
                    tdevused_2_ses_id = tempvrow5(tempvcol5)
                    Exit For
                End If
            Next
            Exit For
        Next

        temptable.Rows.Clear()
        tempadp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        tempadp.Fill(temptable)
        Dim tempvrow6 As DataRow
        Dim tempvcol6 As DataColumn

        For Each tempvrow6 In temptable.Rows
            For Each tempvcol6 In temptable.Columns
                If StrComp(tempvcol6.ColumnName, tdevused_3, CompareMethod.Text) = 0 Then
                    tdevused_3_ses_id = tempvrow6(tempvcol6)
                    Exit For
                End If
            Next
            Exit For
        Next

        temptable.Rows.Clear()

        ' "nill" is the stored marker for no value. Host 1's row is printed even when its name or
        ' session id is missing; host, address and name then show "nill".
        If tdevused_1 <> "nill" And tdevused_1 <> "" And (tdevused_1_ses_id <> "" And tdevused_1_ses_id <> "nill") Then
            'get the dev_no of this device_name
            tempcmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            tempcmd.Parameters.AddWithValue("?", tdevused_1)
            tempread = tempcmd.ExecuteReader
            tempread.Read()
            ' The first column of the device table is dev_no. The address comes from column 3 of
            ' the riptbl row owned by the host that names deviceused as next hop; if there is no
            ' such row, address stays "".
            curdev_no = tempread(0)
            tempread.Close()
            tempcmd = New OleDbCommand("SELECT * from " & riptbl & " where next_hop_devname = ? and ref = " & curdev_no & "   ", con)
            tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tempread = tempcmd.ExecuteReader
            If tempread.HasRows Then
                tempread.Read()
                address = tempread(3)
            End If
            tempread.Close()
        Else
            address = "nill"
            tdevused_1 = "nill"
        End If
        ' The padding makes fixed-width columns of 7, 10 and 15 characters: id "1" gets 6 spaces,
        ' host "R2" gets 8, and an 8-character address gets 7. A longer value gives a negative
        ' count, on which Space raises an ArgumentException.
        buffer = buffer & vbCrLf & tdevused_1_ses_id & Space(7 - Len(tdevused_1_ses_id)) & tdevused_1 & Space(10 - Len(tdevused_1)) & address & Space(15 - Len(address)) & "0     " & "0     " & tdevused_1

        ' Hosts 2 and 3 are printed only when both the name and the session id are present.
        ' address is reset before their lookup so that a missing riptbl row does not reuse the
        ' previous host's address.
        If tdevused_2 <> "" And tdevused_2 <> "nill" And (tdevused_2_ses_id <> "" And tdevused_2_ses_id <> "nill") Then
            'get the dev_no of this device_name
            tempcmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            tempcmd.Parameters.AddWithValue("?", tdevused_2)
            tempread = tempcmd.ExecuteReader
            tempread.Read()
            curdev_no = tempread(0)
            address = ""
            tempread.Close()
            tempcmd = New OleDbCommand("SELECT * from " & riptbl & " where next_hop_devname = ? and ref = " & curdev_no & "   ", con)
            tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tempread = tempcmd.ExecuteReader
            If tempread.HasRows Then
                tempread.Read()
                address = tempread(3)
            End If
            tempread.Close()
            buffer = buffer & vbCrLf & tdevused_2_ses_id & Space(7 - Len(tdevused_2_ses_id)) & tdevused_2 & Space(10 - Len(tdevused_2)) & address & Space(15 - Len(address)) & "0     " & "0     " & tdevused_2
        End If
        If tdevused_3 <> "" And tdevused_3 <> "nill" And (tdevused_3_ses_id <> "" And tdevused_3_ses_id <> "nill") Then
            'get the dev_no of this device_name
            tempcmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            tempcmd.Parameters.AddWithValue("?", tdevused_3)
            tempread = tempcmd.ExecuteReader
            tempread.Read()
            curdev_no = tempread(0)
            address = ""
            tempread.Close()
            tempcmd = New OleDbCommand("SELECT * from " & riptbl & " where next_hop_devname = ? and ref = " & curdev_no & "   ", con)
            tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tempread = tempcmd.ExecuteReader
            If tempread.HasRows Then
                tempread.Read()
                address = tempread(3)
            End If
            tempread.Close()
            buffer = buffer & vbCrLf & tdevused_3_ses_id & Space(7 - Len(tdevused_3_ses_id)) & tdevused_3 & Space(10 - Len(tdevused_3)) & address & Space(15 - Len(address)) & "0     " & "0     " & tdevused_3
        End If
        ' buffer1 is set on every call: the header plus at least host 1's row.
        buffer1 = buffer & vbCrLf
    End Sub

    ''' <summary>
    ''' Prints the vty line of the session from prevdevused into deviceused, with a location address
    ''' chosen from NAT data or routing data.
    ''' </summary>
    Private Sub disp_routerusersdet()
        Dim tempcmd As OleDbCommand
        Dim tempadp As OleDbDataAdapter
        Dim curdev_no As Integer
        Dim tempread As OleDbDataReader
        Dim temptable As New DataTable
        Dim address As String, buffer As String, ipaddress As String
        Dim telnethostno As String, telnethostno_2 As String = ""
        buffer = ""
        curdev_no = 0
        address = ""
        buffer = "Line         User      Host(s)    Idle        Location"

        ' deviceused's session id is read from its own column in the telnetsession_id row; only
        ' the first returned row is examined.
        tempadp = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        tempadp.Fill(temptable)

        Dim tempvrow2 As DataRow
        Dim tempvcol2 As DataColumn
        For Each tempvrow2 In temptable.Rows
            For Each tempvcol2 In temptable.Columns
                If StrComp(tempvcol2.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    telnethostno = tempvcol2.ColumnName
                    telnethostno_2 = tempvrow2(tempvcol2)
                    Exit For
                End If
            Next
            Exit For
        Next
        temptable.Rows.Clear()
        'get the dev_no of this device_name
        tempcmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        tempcmd.Parameters.AddWithValue("?", If(prevdevused, ""))
        tempread = tempcmd.ExecuteReader
        tempread.Read()
        curdev_no = tempread(0)
        tempread.Close()
        ' buffer1 is written only when deviceused has a session id; otherwise it keeps its earlier
        ' contents.
        If telnethostno_2 <> "" And telnethostno_2 <> "nill" Then

            ' This is deviceused's address as recorded on prevdevused's side, taken from column 3.
            ' It is used only as the last fallback for the location.
            tempcmd = New OleDbCommand("SELECT * from " & riptbl & " where ref = " & curdev_no & " and next_hop_devname = ?", con)
            tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tempread = tempcmd.ExecuteReader
            If tempread.HasRows Then
                tempread.Read()
                address = tempread(3)
            End If
            tempread.Close()
            ' The location is the first inside_global in the NAT table. Failing that, it is the
            ' start of nat_pool, and failing both it is the routing address. For example, with
            ' empty NAT tables the routing address is shown.
            tempcmd = New OleDbCommand("select inside_global from " & tbl_nat_inout, con)
            tempread = tempcmd.ExecuteReader
            If tempread.HasRows Then
                tempread.Read()
                ipaddress = tempread(0)
                tempread.Close()
            Else
                tempread.Close()

                tempcmd = New OleDbCommand("select beg_in_global from nat_pool", con)
                tempread = tempcmd.ExecuteReader
                If tempread.HasRows Then
                    tempread.Read()
                    ipaddress = tempread(0)
                Else
                    ipaddress = address
                End If
                tempread.Close()
            End If
            ' "*2 vty 0" and the idle time are fixed text. The user column is prevdevused padded
            ' to 10 characters; a longer name makes Space raise an exception.
            buffer = buffer & vbCrLf & "*2 vty 0" & Space(5) & prevdevused & Space(10 - Len(prevdevused)) & "idle       00:00:00    " & ipaddress
            buffer1 = buffer & vbCrLf
        End If
    End Sub

    ''' <summary>
    ''' Prints fixed global lines, then one line per interface of deviceused, using positional
    ''' columns 7 and 8 for status and line protocol, for example "Serial0/0 is up , line protocol
    ''' is up".
    ''' </summary>
    Private Sub procto_showrouter_protocols()
        Dim tempcmd As OleDbCommand
        Dim tempread As OleDbDataReader, buffer As String = "", tempstring As String, tempstring2 As String
        Dim tempstring4 As String = ""
        buffer = "Global values:" & vbCrLf & "Internet Protocol routing is enabled"
        tempcmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? ", con)
        tempcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        tempread = tempcmd.ExecuteReader
        While tempread.Read
            ' interface_type is shared module state and holds the last interface read once the
            ' loop ends.
            interface_type = tempread(3)
            tempstring4 = interface_type
            tempstring4 = functocheck_waninterfaces(tempstring4)
            tempstring = tempread(7)
            tempstring2 = tempread(8)
            buffer = buffer & vbCrLf & tempstring4 & " is " & tempstring & " , line protocol is " & tempstring2

        End While
        tempread.Close()
        ' buffer1 is set even when the device has no interfaces, leaving only the global lines.
        buffer1 = buffer & vbCrLf
    End Sub

#End Region

End Module
