' Validates single argument tokens of a parsed command line and returns True when a token is
' acceptable for its position. The command words are read from the shared scmds array. Interface
' checks combine an interface word from scmds with the token and compare the result, ignoring
' case, with the int_name values joined from int_device and int_det for the device in deviceused;
' the resulting name is left in the shared interface_type. Many value checks append an accepted
' token to routvalues at index rval and then advance rval, so the order of successful checks fixes
' each value's position. A successful port check on a non-show command also records the port
' through update_inttypeinstptbl.
Imports System.Data.OleDb
Partial Module modcon
    ''' <summary>
    ''' Accepts a slot/port token such as 0/1 only when it names an interface of the current device,
    ''' and leaves that interface name in interface_type.
    ''' </summary>
    Private Function slotnumportnumchecking(ByVal cmndvalue As String) As Boolean
        Dim word As Integer
        Dim result As Boolean
        Dim value() As String
        Dim objdbcmd As OleDbCommand
        Dim objdtrdr As OleDbDataReader
        Dim wordposition As Integer
        Dim strtmp As String
        Dim m As Integer
        result = False
        ' A token without a slash skips all work and returns False, leaving interface_type
        ' unchanged.
        word = InStr(cmndvalue, "/")
        If word <> 0 Then
            value = Split(cmndvalue, "/")
            ' Only exactly two parts go on; a token such as 0/1/2 returns False without clearing
            ' interface_type.
            If UBound(value) = 1 Then
                ' scmds is rewritten in place, so later checks and callers also see IsdnBri
                ' instead of bri.
                If scmds(1) = "bri" Then
                    scmds(1) = "IsdnBri"
                End If
                If scmds(2) = "bri" Then
                    scmds(2) = "IsdnBri"
                End If
                ' Picks the command word that names the interface type: the ipv6 show form uses
                ' scmds(3), show interfaces and show controller use scmds(2), and anything else
                ' uses scmds(1). For interface serial 0/1, int_port becomes serial1.
                If scmds(0) = "show" And cmndvalue1 = "ipv6" And scmds(1) = "" Then
                    int_port = scmds(3) & value(1)
                ElseIf scmds(0) = "show" And scmds(1) = "interfaces" Then
                    int_port = scmds(2) & value(1)
                ElseIf scmds(0) = "show" And scmds(1) = "controller" Then
                    int_port = scmds(2) & value(1)
                Else
                    int_port = scmds(1) & value(1)
                End If
                ' The device name is passed as a parameter, and a Nothing device becomes an empty
                ' string, so the query then returns no rows.
                objdbcmd = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
                objdbcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                objdtrdr = objdbcmd.ExecuteReader
                Do While objdtrdr.Read
                    ' interface_type is rebuilt for every row. A row whose name contains WAN Slot
                    ' is tested against WAN Slot, then the slot, a slash and int_port, for example
                    ' WAN Slot 0/serial1; any other row is tested against scmds(2) followed by the
                    ' raw token.
                    m = InStr(objdtrdr(1), "WAN Slot")
                    If m > 0 Then
                        strtmp = "WAN Slot " & value(0)
                        interface_type = strtmp & "/" & int_port
                    Else
                        wordposition = InStr(objdtrdr(1), "/")
                        If wordposition > 0 Then
                            interface_type = scmds(2) & cmndvalue
                        Else
                            interface_type = scmds(2) & cmndvalue
                        End If
                    End If
                    ' The first case-insensitive match ends the scan, and interface_type keeps the
                    ' matching form.
                    If StrComp(objdtrdr(1), interface_type, vbTextCompare) = 0 Then
                        result = True
                        Exit Do
                    End If
                Loop
                objdtrdr.Close()
                ' After a failed scan, interface_type is cleared so callers do not see the name
                ' built from the last row.
                If result = False Then
                    interface_type = ""
                End If
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Accepts a plain port number with no slash, such as the 1 in interface vlan 1, when the
    ''' interface word joined to it (vlan1) is an interface name of the current device.
    ''' </summary>
    Private Function portnumchecking(ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        Dim wordposition As Integer
        Dim objdbcmd As OleDbCommand
        Dim objdtrdr As OleDbDataReader
        result = False
        ' subint_num is cleared on every call, including when the token is rejected.
        subint_num = ""
        wordposition = InStr(cmndvalue, "/")
        If wordposition = 0 Then
            If scmds(1) = "bri" Then
                scmds(1) = "IsdnBri"
            End If
            If scmds(2) = "bri" Then
                scmds(2) = "IsdnBri"
            End If
            ' Chooses the command word in the same way as slotnumportnumchecking. Unlike that
            ' function, a failed lookup leaves the built name in interface_type.
            If scmds(0) = "show" And scmds(1) = "" And cmndvalue1 = "ipv6" Then
                interface_type = scmds(3) & cmndvalue
            ElseIf scmds(0) = "show" And scmds(1) = "interfaces" Then
                interface_type = scmds(2) & cmndvalue
            ElseIf scmds(0) = "show" And scmds(1) = "controller" Then
                interface_type = scmds(2) & cmndvalue
            Else
                interface_type = scmds(1) & cmndvalue
            End If
            ' Every interface row of the device is compared case-insensitively, and the loop stops
            ' at the first match.
            objdbcmd = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
            objdbcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
            objdtrdr = objdbcmd.ExecuteReader
            Do While objdtrdr.Read
                If StrComp(objdtrdr(1), interface_type, vbTextCompare) = 0 Then
                    result = True
                    Exit Do
                End If
            Loop
            objdtrdr.Close()
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Accepts a port.subinterface token such as 0.100. On success int_num gets the part before the
    ''' dot and subint_num the part after it.
    ''' </summary>
    Private Function portnumdotsubintnum(ByVal cmndvalue As String) As Boolean
        Dim wordposition As Integer
        Dim result As Boolean
        Dim value() As String
        Dim objdbcmd As OleDbCommand
        Dim objdtrdr As OleDbDataReader
        result = False
        ' Exactly one dot is required, and a slash in the port part rejects the token.
        value = Split(cmndvalue, ".")
        If UBound(value) = 1 Then
            wordposition = InStr(value(0), "/")
            If wordposition = 0 Then
                ' Show commands take the interface word from scmds(2), and all others take it from
                ' scmds(1). For interface serial 0.100 the name becomes serial0.
                If scmds(0) = "show" Then
                    interface_type = scmds(2) & value(0)
                Else
                    interface_type = scmds(1) & value(0)
                End If
                objdbcmd = New OleDbCommand("SELECT [int_device].[dev_name], [int_det].[int_name] FROM int_device INNER JOIN int_det ON [int_device].[int_index]=[int_det].[ref] where [int_device].[dev_name] = ? ", con)
                objdbcmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
                objdtrdr = objdbcmd.ExecuteReader
                Do While objdtrdr.Read
                    ' An empty subinterface, as in 0., never matches.
                    If value(1) <> "" Then
                        ' AndAlso makes the numeric range comparison run only after
                        ' condtocheck_numeric accepts the subinterface text. That text must lie
                        ' between 1 and 429497293.
                        If StrComp(objdtrdr(1), interface_type, vbTextCompare) = 0 AndAlso condtocheck_numeric(value(1)) AndAlso (value(1) >= 1 And value(1) <= 429497293) Then
                            result = True
                            int_num = value(0)
                            subint_num = value(1)
                            Exit Do
                        End If
                    End If
                Loop
                objdtrdr.Close()
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Accepts 0 or a multiple of 4096 up to 61440, that is, 15 times 4096.
    ''' </summary>
    Private Function condfor_switchpriority(ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        Dim basevalue As Object
        Dim calvari As Object
        Dim intmp As Integer
        Dim varidy As Boolean
        result = False
        basevalue = 4096
        varidy = condtocheck_numeric(cmndvalue)
        If varidy = True Then
            ' A value from 1 to 4095 passes this range test but fails both inner branches.
            If (cmndvalue >= 0 And cmndvalue <= 61440) Then
                If cmndvalue = 0 Or cmndvalue = 4096 Then
                    result = True
                ElseIf cmndvalue > 4096 Then
                    ' Tries each multiple from 8192 (2 × 4096) to 61440 (15 × 4096). For example,
                    ' 12288 matches at intmp = 3, while 5000 matches none and returns False.
                    For intmp = 2 To 15
                        calvari = basevalue * intmp
                        calvari = CStr(calvari)
                        If cmndvalue = calvari Then
                            result = True
                            Exit For
                        End If
                    Next intmp
                End If
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Range check selected by strtmpval, with numeric input required. month, year, areaid and
    ''' autosys store the accepted value in routvalues. cost and autosysnum only return the result,
    ''' and an unknown kind returns False.
    ''' </summary>
    Private Function condfor_monthyearcheck(ByVal cmndvalue As String, ByVal strtmpval As String) As Boolean
        Dim value As Boolean
        Dim result As Boolean
        result = False
        value = condtocheck_numeric(cmndvalue)
        If value = True Then
            If strtmpval = "month" Then
                If cmndvalue >= 1 And cmndvalue <= 12 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    result = True
                End If
            ElseIf strtmpval = "year" Then
                ' Years from 2004 to 2050 inclusive are accepted.
                If cmndvalue >= 2004 And cmndvalue <= 2050 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    result = True
                End If
            ElseIf strtmpval = "areaid" Then
                If cmndvalue >= 0 And cmndvalue <= 65535 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    result = True
                End If
            ElseIf strtmpval = "cost" Then
                If cmndvalue >= 1 And cmndvalue <= 65535 Then
                    result = True
                End If
            ElseIf strtmpval = "autosysnum" Then
                ' A value from 1 to 64511 is accepted for any command, but aut_sysnum is set only
                ' under router bgp.
                If cmndvalue >= 1 And cmndvalue <= 64511 Then
                    If scmds(0) = "router" And scmds(1) = "bgp" Then
                        aut_sysnum = cmndvalue
                    End If
                    result = True
                End If
            ElseIf strtmpval = "autosys" Then
                If cmndvalue >= 0 And cmndvalue <= 65535 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    result = True
                End If
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Accepts an address written as three dot-separated groups of four hex digits, such as
    ''' 00a0.c9ff.1234, and stores it in routvalues when valid.
    ''' </summary>
    Private Function condfor_macaddr(ByVal cmndvalue As String) As Boolean
        Dim srtmp() As String
        Dim valy As Boolean
        Dim ismatch As Boolean
        Dim value As Integer
        Dim i As Integer
        srtmp = Split(cmndvalue, ".")
        valy = False
        ' Exactly two dots are required. The first group that is not four characters long, or that
        ' holds a non-hex character, stops the loop with False.
        If UBound(srtmp) = 2 Then
            valy = True
            For i = 0 To UBound(srtmp)
                value = Len(srtmp(i))
                If value = 4 Then
                    ' Each character class holds upper- and lower-case hex letters, so letter case
                    ' does not matter.
                    ismatch = srtmp(i) Like "[0-9A-Fa-f][0-9A-Fa-f][0-9A-Fa-f][0-9A-Fa-f]"
                    If ismatch = True Then
                        Continue For
                    Else
                        valy = False
                        Exit For
                    End If
                Else
                    valy = False
                    Exit For
                End If
            Next i
        End If
        If valy = True Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
        End If
        Return (valy)
    End Function
    ''' <summary>
    ''' Accepts a time in the form hh:mm:ss with hours 0 to 23 and minutes and seconds 0 to 59, and
    ''' stores the whole string when valid.
    ''' </summary>
    Private Function condfor_timeformatcheck(ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        Dim value As Integer
        Dim arrayvals() As String
        result = False
        arrayvals = Split(cmndvalue, ":")
        Dim boolhr, boolmin, boolsec As Boolean
        boolhr = False
        ' boolmin and boolsec are locals that start False, so a token with more or fewer than two
        ' colons fails the final test.
        If UBound(arrayvals) = 2 Then
            ' Only the first character of each part is checked for a digit (codes 48 to 57), and
            ' then the part is compared as a number. For example, 23:59:07 passes and 24:00:00
            ' fails on the hour.
            value = Asc(arrayvals(0))
            If (value >= 48 And value <= 57) Then
                If (arrayvals(0) >= 0 And arrayvals(0) <= 23) Then
                    boolhr = True
                End If
            End If
            boolmin = False
            value = Asc(arrayvals(1))
            If (value >= 48 And value <= 57) Then
                If (arrayvals(1) >= 0 And arrayvals(1) <= 59) Then
                    boolmin = True
                End If
            End If
            boolsec = False
            value = Asc(arrayvals(2))
            If (value >= 48 And value <= 57) Then
                If (arrayvals(2) >= 0 And arrayvals(2) <= 59) Then
                    boolsec = True
                End If
            End If
        End If
        If ((boolhr = True) And (boolmin = True) And (boolsec = True)) Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
            result = True
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Accepts auto, full or half in any letter case and stores the token.
    ''' </summary>
    Private Function condfor_duplextypecheck(ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        result = False
        If StrComp(cmndvalue, "auto", vbTextCompare) = 0 Or StrComp(cmndvalue, "full", vbTextCompare) = 0 Or StrComp(cmndvalue, "half", vbTextCompare) = 0 Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
            result = True
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Accepts a slot/port token whose slot is 0 and whose port is 1 to 12, such as 0/5, and sets
    ''' interface_type to the scmds(1) word followed by the token.
    ''' </summary>
    Private Function condfor_portnumcheck(ByVal cmndvalue As String) As Boolean
        Dim value As Integer
        Dim values() As String
        Dim result As Boolean
        values = Split(cmndvalue, "/")
        result = False
        ' Exactly one slash is required. The slot part must start with a digit, and the port part
        ' must be non-empty, numeric and start with a digit.
        If UBound(values) = 1 Then
            value = Asc(values(0))
            If (value >= 48 And value <= 57) Then
                If values(1) <> "" Then
                    If condtocheck_numeric(values(1)) = True Then
                        value = Asc(values(1))
                        If (value >= 48 And value <= 57) Then
                            ' The slot is compared as a number, so 00 also counts as slot 0.
                            If values(0) = 0 And values(1) >= 1 And values(1) <= 12 Then
                                interface_type = scmds(1) & cmndvalue
                                ' interface_type must be set before this call, because
                                ' update_inttypeinstptbl inserts that value as the port. Show
                                ' commands only validate and do not write a row.
                                If scmds(0) <> "show" Then
                                    Call update_inttypeinstptbl()
                                End If
                                result = True
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Validates the upper end of a port range. The start port is taken from the 0/n text in
    ''' query_rec, and interface_type becomes scmds(2) followed by 0/start-end.
    ''' </summary>
    Private Function condfor_portnumcheck1(ByVal cmndvalue As String) As Boolean
        Dim value As Boolean
        Dim result As Boolean
        Dim tmpstr As String
        Dim wordposition As Integer
        Dim qtmp As String
        Dim val1, val2 As Integer
        result = False
        value = condtocheck_numeric(cmndvalue)
        If value = True Then
            qtmp = query_rec
            ' The search finds the first 0 in query_rec and takes three characters from there. The
            ' window holds one digit after the slash, so only ports 1 to 9 can be read as the
            ' start.
            wordposition = InStr(1, qtmp, "0", vbBinaryCompare)
            tmpstr = Mid(qtmp, wordposition, 3)
            Dim values As Object
            values = Split(tmpstr, "/")
            values(0) = Trim(values(0))
            values(1) = Trim(values(1))
            val1 = values(1)
            val2 = cmndvalue
            ' The end must be no lower than the start, the start at least 1, and the end at most
            ' 12. For example, a start of 0/3 with token 7 gives the suffix 0/3-7, while token 2
            ' is rejected.
            If Val(val2) >= val1 Then
                If Val(val1) >= 1 And Val(val2) <= 12 Then
                    tmpstr = "0/" & values(1) & "-"
                    interface_type = scmds(2) & tmpstr & cmndvalue
                    result = True
                End If
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Adds one stp_portinfo row linking the current device to the port in interface_type.
    ''' </summary>
    Private Sub update_inttypeinstptbl()
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim devnum As Integer
        ' The device number is looked up first in the table named by rdevtble and then in the
        ' device table, where the first column is used.
        cmd = New OleDbCommand("SELECT [" & rdevtble & "].[dev_no]  FROM " & rdevtble & " where [" & rdevtble & "].[dev_name] = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        reader = cmd.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            devnum = reader(0)
        Else
            ' If neither table has the device, devnum stays 0 and the row is still inserted with
            ' 0.
            cmd = New OleDbCommand("select * from device where Device_Name = ?", con)
            cmd.Parameters.AddWithValue("@Device_Name", If(deviceused, ""))
            reader = cmd.ExecuteReader
            If reader.HasRows Then
                reader.Read()
                devnum = reader(0)
            End If
        End If
        reader.Close()
        ' There is no check for an existing row, so each call adds a new row even for a port
        ' already recorded.
        cmd = New OleDbCommand("insert into stp_portinfo(devnum,devname,ports) values(?,?,?)", con)
        cmd.Parameters.AddWithValue("@devnum", devnum)
        cmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        cmd.Parameters.AddWithValue("@ports", If(interface_type, ""))
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Returns True when the token equals any column value in the first telnetsession_id row of the
    ''' rvblestble table. The token nill is always rejected.
    ''' </summary>
    Private Function condfor_telnetid(ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        Dim da As OleDbDataAdapter
        Dim dtbl As New DataTable
        Dim rowval As String = ""
        result = False
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'telnetsession_id' ", con)
        da.Fill(dtbl)
        result = False
        For Each dr As DataRow In dtbl.Rows
            For Each dc As DataColumn In dtbl.Columns
                rowval = dr(dc)
                If rowval = cmndvalue And cmndvalue <> "nill" Then
                    result = True
                    GoTo uptohere
                End If
            Next
            ' Control leaves after the first row's columns, so later rows are never examined, and
            ' an empty table returns False.
            GoTo uptohere
        Next
uptohere:
        da.Dispose()
        Return (result)
    End Function
    ''' <summary>
    ''' Looks in the accesslist_num row of the rvblestble table for the column whose name equals the
    ''' current device name, ignoring case, and returns True only when that column's first-row value
    ''' equals the token.
    ''' </summary>
    Private Function condfor_agnum(ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        Dim da As OleDbDataAdapter
        Dim dtbl As New DataTable
        Dim colname As String
        colname = ""
        da = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'accesslist_num'", con)
        da.Fill(dtbl)
        result = False
        For Each dc As DataColumn In dtbl.Columns
            colname = dc.ColumnName
            If StrComp(colname, deviceused, vbTextCompare) = 0 Then
                ' A mismatch in the device's column ends the search with False. Columns named
                ' after other devices are ignored.
                If cmndvalue <> dtbl.Rows(0)(dc) Then
                    Exit For
                Else
                    result = True
                    GoTo uptohere
                End If
            End If
        Next
uptohere:
        Return (result)
    End Function
    ''' <summary>
    ''' Keyword check selected by strtmpval; nothing is stored in routvalues. prottype accepts tcp,
    ''' udp, icmp or ip; oprtr accepts lt, gt or eq; protoport accepts telnet, ftp, tftp, pop3 or
    ''' http. Case is ignored and any other kind returns False.
    ''' </summary>
    Private Function protocolcheckfor_acclist(ByVal cmndvalue As String, ByVal strtmpval As String) As Boolean
        Dim result As Boolean
        result = False
        If (strtmpval = "prottype") Then
            If (StrComp(UCase(cmndvalue), UCase("tcp"), vbTextCompare) = 0 Or StrComp(UCase(cmndvalue), UCase("udp"), vbTextCompare) = 0 Or StrComp(UCase(cmndvalue), UCase("icmp"), vbTextCompare) = 0 Or StrComp(UCase(cmndvalue), UCase("ip"), vbTextCompare) = 0) Then
                result = True
            End If
        ElseIf (strtmpval = "oprtr") Then
            If (StrComp(cmndvalue, "lt", vbTextCompare) = 0 Or StrComp(cmndvalue, "gt", vbTextCompare) = 0 Or StrComp(cmndvalue, "eq", vbTextCompare) = 0) Then
                result = True
            End If
        ElseIf (strtmpval = "protoport") Then
            If ((StrComp(UCase(cmndvalue), UCase("telnet"), vbTextCompare) = 0 Or StrComp(UCase(cmndvalue), UCase("ftp"), vbTextCompare) = 0 Or StrComp(UCase(cmndvalue), UCase("tftp"), vbTextCompare) = 0) Or (StrComp(UCase(cmndvalue), UCase("pop3"), vbTextCompare) = 0 Or StrComp(UCase(cmndvalue), UCase("http"), vbTextCompare) = 0)) Then
                result = True
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Numeric range check selected by strtmpval: anumg accepts 1 to 99 and anum1g accepts 100 to
    ''' 199, and the accepted value goes into routvalues.
    ''' </summary>
    Private Function condfor_accnum(ByVal cmndvalue As String, ByVal strtmpval As String) As Boolean
        Dim result As Boolean
        Dim val As Boolean
        result = False
        val = condtocheck_numeric(cmndvalue)
        If val = True Then
            If (strtmpval = "anumg") Then
                If cmndvalue >= 1 And cmndvalue <= 99 Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    result = True
                End If
            ElseIf (strtmpval = "anum1g") Then
                If (cmndvalue >= 100 And cmndvalue <= 199) Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    result = True
                End If
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' Accepts PPP or hdlc in any letter case and stores the token.
    ''' </summary>
    Private Function condfor_ppphdlc(ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        result = False
        If StrComp(cmndvalue, "PPP", vbTextCompare) = 0 Or StrComp(cmndvalue, "hdlc", vbTextCompare) = 0 Then
            routvalues(rval) = cmndvalue
            rval = rval + 1
            result = True
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' After condtocheck_numeric accepts the token, the only bound tested here is below 60. A valid
    ''' value is stored in routvalues.
    ''' </summary>
    Private Function condfor_minutes(ByVal cmndvalue As String) As Boolean
        Dim val As Boolean
        Dim result As Boolean
        result = False
        val = condtocheck_numeric(cmndvalue)
        If val = True Then
            If cmndvalue < 60 Then
                routvalues(rval) = cmndvalue
                rval = rval + 1
                result = True
            End If
        End If
        Return (result)
    End Function
    ''' <summary>
    ''' The kind comes first in this function's parameters, unlike condfor_monthyearcheck. load,
    ''' reliability and mtub only validate, while vlannum (1 to 1005) and vlanid (2 to 4094) also
    ''' store the value.
    ''' </summary>
    Private Function condfor_loadandreliability(ByVal strtmpval As String, ByVal cmndvalue As String) As Boolean
        Dim result As Boolean
        Dim value As Boolean
        result = False
        value = condtocheck_numeric(cmndvalue)
        If value = True Then
            If (strtmpval = "load") Then
                If (cmndvalue >= 1 And cmndvalue <= 255) Then
                    result = True
                End If
            ElseIf (strtmpval = "reliability") Then
                If (cmndvalue >= 0 And cmndvalue <= 255) Then
                    result = True
                End If
            ElseIf (strtmpval = "mtub") Then
                ' The upper limit 4294967295 is beyond the Integer range, so the check accepts any
                ' numeric value from 1 up to that bound.
                If (cmndvalue >= 1 And cmndvalue <= 4294967295) Then
                    result = True
                End If
            ElseIf (strtmpval = "vlannum") Then
                If (cmndvalue >= 1 And cmndvalue <= 1005) Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    result = True
                End If
            ElseIf (strtmpval = "vlanid") Then
                If (cmndvalue >= 2 And cmndvalue <= 4094) Then
                    routvalues(rval) = cmndvalue
                    rval = rval + 1
                    result = True
                End If
            End If
        End If
        Return (result)
    End Function

End Module
