' Works out and prints spanning tree port roles for the simulated switches, using the shared OLE
' DB connection con and the scratch table tempstp as the hand-off between the two halves.
' proctosel_desport empties tempstp and walks the root switch's neighbours. Using temptbl links
' and stp_info priorities or switch MAC addresses, it writes rows that flag root ports and
' designated ports. display_spanningtree_vlaninfo later reads the rootswitch, rootport and desport
' flags from tempstp and builds show-spanning-tree style text in buffer1 for deviceused. The
' timer, bridge priority and port priority helpers fall back to 2/15/20 seconds, 32768 and 128
' when a row is missing (timers also when a value is zero), so tempstp must be filled before the
' display is built.
Imports System.Data.OleDb
Partial Module modcon
#Region "STP"
    ''' <summary>
    ''' Has two layouts. When deviceused is the root, it overwrites buffer1 with the root ID and one
    ''' Desg/FWD row per designated port of the root. Otherwise it appends the root ID, this
    ''' device's bridge ID and timers, its RP rows, then its Desg and NDP/BLK rows.
    ''' </summary>
    Private Sub display_spanningtree_vlaninfo(Optional ByVal vlannum As Integer = 0)
        Dim tmprootswitch As String = ""
        Dim tmprootports, tmplistndesports As String()
        Dim tmprootmacaddr As String = ""
        Dim tmpport, tmpports, tmpstr1(), tmpstr2, tmpstr3(), tmpstr4, tmpstr5, tmpdesnetport() As String
        Dim tmpint1, tmpint2, tmpint3, tmpint4, tmpint5, tmpint6, tmpint7 As Integer
        Dim tmpuint1 As Long
        Dim tmpstrrootswitchdet, tmpstring1, tmpstring2, tmpstring3, tmpstring4 As String
        Dim tmprootswitchpriority As Long
        ReDim tmpdesnetport(0)
        ' The string is "root#hello#forward#maxage#priority", for example "SW1#2#15#20#32768".
        ' That is why index 1 goes to the hello variable, 2 to forward delay and 3 to max age.
        ' With no root row it is "#0#0#0#0", which still splits into five parts.
        tmpstrrootswitchdet = functoret_rootswitchdet()
        tmpstr1 = Split(tmpstrrootswitchdet, "#")
        tmprootswitch = tmpstr1(0)
        tmpint3 = CInt(tmpstr1(1))
        tmpint2 = CInt(tmpstr1(2))
        tmpint5 = CInt(tmpstr1(3))
        tmprootswitchpriority = CLng(tmpstr1(4))
        ' With no flagged root switch, nothing is added to buffer1.
        If tmprootswitch <> "" Then
            tmprootmacaddr = find_macaddressof_switch(tmprootswitch)
            tmpdesnetport = functoret_desportinterfaces(tmprootswitch)
            ' Only this branch assigns buffer1 outright; the other branch appends to whatever
            ' buffer1 already holds.
            If tmprootswitch = deviceused Then
                tmpstring1 = "VLAN0001" + vbNewLine + "Spanning tree enabled protocol ieee" + vbNewLine + "Root ID Priority " & tmprootswitchpriority & vbNewLine & "Address " & tmprootmacaddr & vbNewLine & "Cost 19" & vbNewLine & "Hello Time " & tmpint3 & " sec Max Age " & tmpint5 & " sec Forward Delay " & tmpint2 & " sec"
                buffer1 = tmpstring1
                tmpstring1 = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
                buffer1 = buffer1 & vbNewLine & tmpstring1
                ' The designated port array always ends in an empty slot, so the loop stops one
                ' short of UBound.
                For tmpint1 = 0 To UBound(tmpdesnetport) - 1
                    tmpstring2 = tmpdesnetport(tmpint1)
                    tmpuint1 = functo_retportpriority(tmprootswitch, tmpstring2)
                    tmpint6 = CInt(CStr(tmpuint1))
                    ' The digit count of the priority pads the Prio.Nbr column to a width of 10.
                    ' For example, 128 has 3 digits, giving 7 spaces before "P2p".
                    tmpint6 = Len(CStr(tmpint6))
                    tmpstring1 = tmpstring2 & Space(2) & "Desg    FWD   19    " & tmpuint1 & Space(10 - tmpint6) & "P2p"
                    buffer1 = buffer1 & vbNewLine & tmpstring1 & vbNewLine
                Next
            Else
                ' The numeric device index is what temptbl's ref column holds; it selects this
                ' device's interfaces for the blocked port rows.
                tmpint7 = functofnddevid(deviceused)
                tmpstring1 = "VLAN0001" + vbNewLine + "Spanning tree enabled protocol ieee" + vbNewLine + "Root ID Priority " & tmprootswitchpriority & vbNewLine & "Address " & tmprootmacaddr & vbNewLine & "Cost 19" & vbNewLine & "Hello Time " & tmpint3 & " sec Max Age " & tmpint5 & " sec Forward Delay " & tmpint2 & " sec"
                buffer1 = buffer1 & vbNewLine & tmpstring1
                tmpstring4 = functofndmacadd(deviceused)
                ' When deviceused has no stp_info row, this returns Nothing, which becomes 0 in
                ' the Long variable.
                tmpuint1 = func_tofindpriority(deviceused)
                ' The timer string order is hello#forward#maxage, so index 1 is forward delay
                ' here, matching the root string's layout.
                tmpstr2 = functofindtimedelay(deviceused)
                tmpstr3 = Split(tmpstr2, "#")
                tmpint3 = CInt(tmpstr3(0))
                tmpint2 = CInt(tmpstr3(1))
                tmpint5 = CInt(tmpstr3(2))
                tmpstring1 = "Bridge ID Priority " & tmpuint1 & vbNewLine & "Address " & tmpstring4 & vbNewLine & "Hello Time " & tmpint3 & " sec Max Age " & tmpint5 & " sec Forward Delay " & tmpint2 & " sec" & vbNewLine & "Aging Time 300"
                buffer1 = buffer1 & vbNewLine & tmpstring1
                tmpstring1 = "Interface        Role    Sts   Cost  Prio.Nbr  Type"
                buffer1 = buffer1 & vbNewLine & tmpstring1
                tmpstring2 = functoretrootportdet()
                buffer1 = buffer1 & vbNewLine & tmpstring2
                tmpstring3 = functoretdesportdet(tmpint7)
                buffer1 = buffer1 & vbNewLine & tmpstring3 & vbNewLine
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the Desg and NDP rows for deviceused, each prefixed by a new line. It first lists the
    ''' ports flagged desport in tempstp. It then walks every interface of device index tmpdevind in
    ''' name order and adds an NDP/BLK row for each one that has no tempstp row at all. Callers must
    ''' pass the index of deviceused, because the other queries filter on deviceused directly.
    ''' </summary>
    Private Function functoretdesportdet(ByVal tmpdevind As Integer) As String
        Dim tmpstring1, tmpport As String
        Dim tmploop1, tmpint1 As Integer
        Dim tmpportpri As Long
        Dim tmpint2 As Integer
        Dim tmplist1(), tmplist2(), tmpports() As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim tmprd1 As OleDbDataReader
        Dim tmpstr1 As String
        Dim tmpint3 As Integer
        tmpstring1 = ""
        tmpcmd = New OleDbCommand("select ports from tempstp where devname=? and desport=Yes", con)
        tmpcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            tmpport = tmprd(0)
            tmpcmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            tmpcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tmpcmd.Parameters.AddWithValue("?", If(tmpport, ""))
            tmprd1 = tmpcmd.ExecuteReader
            ' A port with no stp_portinfo row is shown with the default port priority 128.
            If tmprd1.HasRows = True Then
                tmprd1.Read()
                tmpportpri = tmprd1(0)
            Else
                tmpportpri = 128
            End If
            tmprd1.Close()
            tmpint2 = CInt(CStr(tmpportpri))
            tmpint2 = Len(CStr(tmpint2))
            tmpstring1 = tmpstring1 & vbNewLine & tmpport & Space(2) & "Desg    FWD   19    " & tmpportpri & Space(10 - tmpint2) & "P2p"
        Loop
        tmprd.Close()
        ReDim tmpports(0)
        ' The index is an Integer concatenated into the SQL; the interface names are ordered so
        ' that the blocked rows come out sorted.
        tmpcmd = New OleDbCommand("select int_name from temptbl where ref=" & tmpdevind & " order by int_name", con)
        tmprd = tmpcmd.ExecuteReader
        ' Each read fills the last slot and then grows the array by one, so the array ends with an
        ' empty slot that the loop below skips.
        Do While tmprd.Read
            tmpports(UBound(tmpports)) = tmprd(0)
            ReDim Preserve tmpports(UBound(tmpports) + 1)
        Loop
        tmprd.Close()
        For tmpint1 = 0 To UBound(tmpports) - 1
            tmpcmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            tmpcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tmpcmd.Parameters.AddWithValue("?", If(tmpports(tmpint1), ""))
            tmprd = tmpcmd.ExecuteReader
            If tmprd.HasRows = True Then
                tmprd.Read()
                tmpportpri = tmprd(0)
            Else
                tmpportpri = 128
            End If
            tmprd.Close()
            tmpint2 = CInt(CStr(tmpportpri))
            tmpint2 = Len(CStr(tmpint2))
            ' Any tempstp row for this port, whether root or designated, means the port was
            ' already printed above. Only ports absent from tempstp are reported as blocked.
            tmpcmd = New OleDbCommand("select ports from tempstp where devname=? and ports=?", con)
            tmpcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tmpcmd.Parameters.AddWithValue("?", If(tmpports(tmpint1), ""))
            tmprd = tmpcmd.ExecuteReader
            If tmprd.HasRows = False Then
                tmprd.Read()
                tmpstring1 = tmpstring1 & vbNewLine & tmpports(tmpint1) & Space(2) & "NDP     BLK   19    " & tmpportpri & Space(10 - tmpint2) & "P2p"
            End If
            tmprd.Close()
        Next
        functoretdesportdet = tmpstring1
    End Function
    ''' <summary>
    ''' Lists the ports of deviceused flagged rootport in tempstp as RP/FWD rows, using the same
    ''' priority lookup, default 128 and column padding as the designated rows.
    ''' </summary>
    Private Function functoretrootportdet() As String
        Dim tmpstring1, tmpport As String
        Dim tmploop1 As Integer
        Dim tmpportpri As Long
        Dim tmpint1 As Integer
        Dim tmplist1(), tmplist2() As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim tmprd1 As OleDbDataReader
        tmpstring1 = ""
        tmpcmd = New OleDbCommand("select ports from tempstp where devname=? and rootport=Yes", con)
        tmpcmd.Parameters.AddWithValue("?", If(deviceused, ""))
        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            tmpport = tmprd(0)
            tmpcmd = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
            tmpcmd.Parameters.AddWithValue("?", If(deviceused, ""))
            tmpcmd.Parameters.AddWithValue("?", If(tmpport, ""))
            tmprd1 = tmpcmd.ExecuteReader
            If tmprd1.HasRows = True Then
                tmprd1.Read()
                tmpportpri = tmprd1(0)
            Else
                tmpportpri = 128
            End If
            tmprd1.Close()
            tmpint1 = CInt(CStr(tmpportpri))
            tmpint1 = Len(CStr(tmpint1))
            tmpstring1 = tmpstring1 & vbNewLine & tmpport & Space(2) & "RP      FWD   19    " & tmpportpri & Space(10 - tmpint1) & "P2p"
        Loop
        tmprd.Close()
        functoretrootportdet = tmpstring1
    End Function
    ''' <summary>
    ''' Returns "hello#forward#maxage" for a device: from stp_info when vlannum is 0, otherwise from
    ''' the pvst_info row for that VLAN. Each zero field is replaced by its default, so a row with
    ''' 0, 10, 0 yields "2#10#20". A missing row yields "2#15#20".
    ''' </summary>
    Private Function functofindtimedelay(ByVal tdevname As String, Optional ByVal vlannum As Integer = 0) As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim tmpint1, tmpint2 As Integer
        Dim tmpstring1, tmpstring2 As String
        Dim tmpint3, tmpint4, tmpint5 As Integer
        Dim tmpstr1() As String
        If vlannum = 0 Then
            tmpcmd = New OleDbCommand("select hello_time,forward_time,max_age from stp_info where devname=?", con)
            tmpcmd.Parameters.AddWithValue("?", If(tdevname, ""))
            tmprd = tmpcmd.ExecuteReader
            If tmprd.HasRows = True Then
                tmprd.Read()
                tmpint3 = CInt(tmprd(0))
                tmpint1 = CInt(tmprd(1))
                tmpint5 = CInt(tmprd(2))
                If tmpint3 = 0 Then
                    tmpint3 = 2
                End If
                If tmpint1 = 0 Then
                    tmpint1 = 15
                End If
                If tmpint5 = 0 Then
                    tmpint5 = 20
                End If
                ' The Integers in the array literal are converted to strings, and String.Concat
                ' joins the five pieces with no separator beyond the "#" elements.
                tmpstr1 = {tmpint3, "#", tmpint1, "#", tmpint5}
                tmpstring1 = String.Concat(tmpstr1)
                functofindtimedelay = tmpstring1
            Else
                tmpstr1 = {2, "#", 15, "#", 20}
                tmpstring1 = String.Concat(tmpstr1)
                functofindtimedelay = tmpstring1
            End If
            tmprd.Close()
        Else
            tmpcmd = New OleDbCommand("select hello_time,forward_time,max_age from pvst_info where devname=? and vlan_num=" & vlannum, con)
            tmpcmd.Parameters.AddWithValue("?", If(tdevname, ""))
            tmprd = tmpcmd.ExecuteReader
            If tmprd.HasRows = True Then
                tmprd.Read()
                tmpint3 = CInt(tmprd(0))
                tmpint1 = CInt(tmprd(1))
                tmpint5 = CInt(tmprd(2))
                If tmpint3 = 0 Then
                    tmpint3 = 2
                End If
                If tmpint1 = 0 Then
                    tmpint1 = 15
                End If
                If tmpint5 = 0 Then
                    tmpint5 = 20
                End If
                tmpstr1 = {tmpint3, "#", tmpint1, "#", tmpint5}
                tmpstring1 = String.Concat(tmpstr1)
                functofindtimedelay = tmpstring1
            Else
                tmpstr1 = {2, "#", 15, "#", 20}
                tmpstring1 = String.Concat(tmpstr1)
                functofindtimedelay = tmpstring1
            End If
            tmprd.Close()
        End If
    End Function
    ''' <summary>
    ''' Returns the raw switch_priority field from stp_info, or from pvst_info for a given VLAN. No
    ''' default is applied, so a missing row leaves the result as Nothing.
    ''' </summary>
    Private Function func_tofindpriority(ByVal tdevname As String, Optional ByVal vlannum As Integer = 0) As Object
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        If vlannum = 0 Then
            tmpcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", con)
            tmpcmd.Parameters.AddWithValue("?", If(tdevname, ""))
            tmprd = tmpcmd.ExecuteReader
            If tmprd.HasRows = True Then
                tmprd.Read()
                func_tofindpriority = tmprd(0)
            End If
            tmprd.Close()
        Else
            tmpcmd = New OleDbCommand("select switch_priority from pvst_info where devname=? and vlan_num=" & vlannum, con)
            tmpcmd.Parameters.AddWithValue("?", If(tdevname, ""))
            tmprd = tmpcmd.ExecuteReader
            If tmprd.HasRows = True Then
                tmprd.Read()
                func_tofindpriority = tmprd(0)
            End If
            tmprd.Close()
        End If
    End Function
    ''' <summary>
    ''' Looks up one port's priority on a device, returning 128 when stp_portinfo has no row for
    ''' that device and port.
    ''' </summary>
    Private Function functo_retportpriority(ByVal strdevname As String, ByVal ports As String) As Long
        Dim tmprd1 As OleDbDataReader
        Dim tmpcmd1 As OleDbCommand
        Dim tmpportpri, tmpportpri1 As Long
        tmpcmd1 = New OleDbCommand("select port_priority from stp_portinfo where devname=? and ports=?", con)
        tmpcmd1.Parameters.AddWithValue("?", If(strdevname, ""))
        tmpcmd1.Parameters.AddWithValue("?", If(ports, ""))
        tmprd1 = tmpcmd1.ExecuteReader
        If tmprd1.HasRows = True Then
            tmprd1.Read()
            tmpportpri1 = tmprd1(0)
        Else
            tmpportpri1 = 128
        End If
        tmprd1.Close()
        tmpportpri = tmpportpri1
        functo_retportpriority = tmpportpri
    End Function
    ''' <summary>
    ''' Collects the ports tempstp flags as designated for a device. The array always ends with one
    ''' empty slot, so a device with none returns a single-element array, and callers loop to UBound
    ''' minus 1.
    ''' </summary>
    Private Function functoret_desportinterfaces(ByVal strdevname As String) As String()
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim tmpports(0), tmppoint() As String
        tmpcmd = New OleDbCommand("select ports from tempstp where devname=? and desport=Yes", con)
        tmpcmd.Parameters.AddWithValue("?", If(strdevname, ""))
        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            tmpports(UBound(tmpports)) = tmprd(0)
            ReDim Preserve tmpports(UBound(tmpports) + 1)
        Loop
        tmprd.Close()
        tmppoint = tmpports
        functoret_desportinterfaces = tmppoint
    End Function
    ''' <summary>
    ''' Only the first tempstp row flagged rootswitch is used. If the root has no stp_info row, the
    ''' timers become 2, 15 and 20 and the priority 32768. A stored priority of 0 is kept as is;
    ''' only the timers get zero defaults.
    ''' </summary>
    Private Function functoret_rootswitchdet() As String
        Dim tmprootswitch As String = ""
        Dim tmpstring1 As String
        Dim tmpcmd, tmpcmd1 As OleDbCommand
        Dim tmprd, tmprd1 As OleDbDataReader
        Dim tmpint1, tmpint2, tmpint3 As Integer
        Dim tmpuint1 As Long
        Dim tmpstrrootswitchdet As String = ""
        tmpcmd = New OleDbCommand("select devname from tempstp where rootswitch=yes", con)
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows = True Then
            tmprd.Read()
            tmprootswitch = tmprd(0)
            tmpcmd1 = New OleDbCommand("select hello_time,forward_time,max_age,switch_priority from stp_info where devname=?", con)
            tmpcmd1.Parameters.AddWithValue("?", If(tmprootswitch, ""))
            tmprd1 = tmpcmd1.ExecuteReader
            If tmprd1.HasRows = True Then
                tmprd1.Read()
                tmpint1 = CInt(tmprd1(0))
                tmpint2 = CInt(tmprd1(1))
                tmpint3 = CInt(tmprd1(2))
                If tmpint1 = 0 Then
                    tmpint1 = 2
                End If
                If tmpint2 = 0 Then
                    tmpint2 = 15
                End If
                If tmpint3 = 0 Then
                    tmpint3 = 20
                End If
                tmpuint1 = CLng(tmprd1(3))
            Else
                tmpint1 = 2
                tmpint3 = 20
                tmpint2 = 15
                tmpuint1 = 32768
            End If
            tmprd1.Close()
        End If
        tmprd.Close()
        ' The field order here (forward delay before max age) is what
        ' display_spanningtree_vlaninfo relies on when it indexes the split result.
        tmpstring1 = tmprootswitch & "#" & tmpint1 & "#" & tmpint2 & "#" & tmpint3 & "#" & tmpuint1
        tmpstrrootswitchdet = tmpstring1
        functoret_rootswitchdet = tmpstrrootswitchdet
    End Function
    ''' <summary>
    ''' Rebuilds tempstp from scratch and processes each neighbour of the root switch's links in
    ''' turn. A link back to the root becomes a root port on the neighbour. A link to another root
    ''' neighbour is handed to insertupdatestptbl with both ends as "device#interface". A link to
    ''' any other device goes to insertupdate_desportdet, which decides designated and root ports
    ''' for that farther device.
    ''' </summary>
    Private Sub proctosel_desport()
        Dim tmprootdevname As String = ""
        Dim tmpstring1, tmpstring2, tmpnxthopdevname, tmpdevname1() As String
        Dim tmpstr1() As String
        Dim tmprdr, tmprd1 As OleDbDataReader
        Dim tmpcmd, tmpcmd1 As OleDbCommand
        Dim tmpinterface As Boolean
        Dim tmpdevnameind, tmpdevnameind1, tmpdevnameind2 As Integer
        Dim tmpnxtdevname As String = ""
        tmpdevnameind = 0
        tmpnxthopdevname = ""
        ' Clearing tempstp first means the flags from a previous run cannot mix with this run's
        ' results.
        tmpcmd = New OleDbCommand("delete * from tempstp", con)
        tmpcmd.ExecuteNonQuery()
        remove_redundant_connection()
        tmpstring1 = functofind_rootswitch()
        tmpstr1 = Split(tmpstring1, "#")
        ' The root name is the first "#" field. If the result has no "#", the root name stays
        ' empty and nothing below runs.
        If UBound(tmpstr1) > 0 Then
            tmprootdevname = tmpstr1(0)
        End If
        tmpdevnameind1 = functofnddevid(tmprootdevname)
        If tmprootdevname <> "" Then
            ReDim tmpdevname1(0)
            tmpdevname1 = functo_retnexthopdevnames(tmpdevnameind1, tmprootdevname)
            ' The last element of the neighbour array is not visited, following the grow-by-one
            ' arrays in this module whose final slot is empty.
            For tmplpc = 0 To UBound(tmpdevname1) - 1
                tmpdevnameind = functofnddevid(tmpdevname1(tmplpc))
                ' Rows with next_hop_devname 'UA' are excluded, and the remaining links are
                ' visited in neighbour name order.
                tmpcmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevnameind & " and next_hop_devname<>'UA' order by next_hop_devname", con)
                tmprdr = tmpcmd.ExecuteReader
                Do While tmprdr.Read
                    tmpinterface = False
                    tmpnxthopdevname = tmprdr(1)
                    If tmpnxthopdevname = tmprootdevname Then
                        ' Concatenating True puts the literal text True into the SQL to set the
                        ' rootport flag.
                        tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                        tmpcmd.Parameters.AddWithValue("?", If(tmpdevname1(tmplpc), ""))
                        tmpcmd.Parameters.AddWithValue("?", tmprdr(0))
                        tmpcmd.ExecuteNonQuery()
                    Else
                        ' The first root neighbour that matches the far end of this link handles
                        ' it; tmpinterface records that so the farther-device path is skipped.
                        For tmplpc1 = 0 To UBound(tmpdevname1) - 1
                            If tmpnxthopdevname = tmpdevname1(tmplpc1) Then
                                tmpstring1 = tmpdevname1(tmplpc) & "#" & tmprdr(0)
                                tmpstring2 = tmpnxthopdevname & "#" & tmprdr(2)
                                insertupdatestptbl(tmpstring1, tmpstring2)
                                tmpinterface = True
                                Exit For
                            End If
                        Next
                        If tmpinterface = False Then
                            tmpdevnameind = functofnddevid(tmprdr(1))
                            insertupdate_desportdet(tmpdevnameind, tmpdevname1(tmplpc), tmpdevname1, tmpnxthopdevname)
                        End If
                    End If
                Loop
                tmprdr.Close()
            Next
        End If
    End Sub
    ''' <summary>
    ''' tmpdevind is the farther device's index and tmpdevname1 the root neighbour being processed.
    ''' Scanning the farther device's links, it collects the priority and MAC address of every root
    ''' neighbour it reaches into parallel arrays. It marks the neighbour's interface facing the
    ''' farther device as designated, then lets checkfor_priorityandmacaddress decide whether that
    ''' link is the farther device's root port.
    ''' </summary>
    Private Sub insertupdate_desportdet(ByVal tmpdevind As Integer, ByVal tmpdevname1 As String, ByVal tmpdevname() As String, ByVal tmpnxthopdevname As String)
        Dim tmprd As OleDbDataReader
        Dim tmpcmd As OleDbCommand
        Dim tmpdevname2 As String = ""
        Dim tmpint As Integer
        Dim tmpmacaddr() As String
        ' Both arrays start with one slot and grow after each append, leaving a trailing 0
        ' priority and Nothing MAC that the next method skips.
        Dim tmppriority(0) As Long
        ReDim tmpmacaddr(0)
        tmpcmd = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & tmpdevind & " and next_hop_devname<>'UA' order by next_hop_devname", con)
        tmprd = tmpcmd.ExecuteReader
        Do While tmprd.Read
            For tmplpc = 0 To UBound(tmpdevname) - 1
                If tmprd(1) = tmpdevname(tmplpc) Then
                    tmppriority(UBound(tmppriority)) = findswitchpriority(CStr(tmprd(1)))
                    ReDim Preserve tmppriority(UBound(tmppriority) + 1)
                    tmpmacaddr(UBound(tmpmacaddr)) = functofndmacadd(CStr(tmprd(1)))
                    ReDim Preserve tmpmacaddr(UBound(tmpmacaddr) + 1)
                    Exit For
                End If
            Next
            ' tmprd(2) is the neighbour's own interface on this link, so the desport row is stored
            ' under the neighbour's name.
            If tmprd(1) = tmpdevname1 Then
                tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                tmpcmd.Parameters.AddWithValue("?", tmprd(1))
                tmpcmd.Parameters.AddWithValue("?", tmprd(2))
                tmpcmd.ExecuteNonQuery()
            End If
        Loop
        tmprd.Close()
        checkfor_priorityandmacaddress(tmppriority, tmpmacaddr, tmpdevname1, tmpdevind, tmpnxthopdevname)
    End Sub
    ''' <summary>
    ''' Picks the best root neighbour seen by the farther device. If that neighbour is tmpdevname1,
    ''' it flags the farther device's interface toward tmpdevname1 as a root port. Lowest priority
    ''' wins. A lowest value of 0 or 32768 is treated as all-default, and the lowest MAC address,
    ''' compared as a string, decides instead.
    ''' </summary>
    Private Sub checkfor_priorityandmacaddress(ByVal tmppriority() As Long, ByVal tmpmacaddr() As String, ByVal tmpdevname1 As String, ByVal tmpdevind As Integer, ByVal tmpnxthopdevname As String)
        Dim tmpcmd, tmpcmd1 As OleDbCommand
        Dim tmprd, tmprd1 As OleDbDataReader
        Dim tmpint As Integer = 0
        Dim tmpmacaddress, tmpdevname As String
        Dim tmpprio As Long
        tmpdevname = ""
        ' tmpprio starts from the first slot. When no neighbour was collected, that slot is 0, so
        ' the MAC path is taken.
        tmpprio = tmppriority(0)
        ' The loop stops before the trailing empty slot so that its 0 does not win the minimum.
        For tmplpc = 0 To UBound(tmppriority) - 1
            If tmppriority(tmplpc) < tmpprio Then
                tmpprio = tmppriority(tmplpc)
            End If
        Next
        ' For example, priorities 4096 and 32768 give 4096 and go to the priority path. Two 32768
        ' entries fall through to the MAC comparison.
        If tmpprio = 0 Or tmpprio = 32768 Then
            tmpprio = 32768
            tmpmacaddress = tmpmacaddr(0)
            For tmplpc = 0 To UBound(tmpmacaddr) - 1
                If tmpmacaddr(tmplpc) < tmpmacaddress Then
                    tmpmacaddress = tmpmacaddr(tmplpc)
                End If
            Next
            tmpcmd1 = New OleDbCommand("select dev_name from switch_macaddr where mac_addr=?", con)
            tmpcmd1.Parameters.AddWithValue("?", If(tmpmacaddress, ""))
            tmprd1 = tmpcmd1.ExecuteReader
            If tmprd1.HasRows = True Then
                tmprd1.Read()
                If tmprd1(0) = tmpdevname1 Then
                    ' The int_name found here is the farther device's interface whose far end is
                    ' tmpdevname1, and it becomes that device's root port.
                    tmpcmd1 = New OleDbCommand("select int_name,next_hop_intname from temptbl where next_hop_devname=? and ref=" & tmpdevind, con)
                    tmpcmd1.Parameters.AddWithValue("?", If(tmpdevname1, ""))
                    tmprd = tmpcmd1.ExecuteReader
                    If tmprd.HasRows = True Then
                        tmprd.Read()
                        tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                        tmpcmd.Parameters.AddWithValue("?", If(tmpnxthopdevname, ""))
                        tmpcmd.Parameters.AddWithValue("?", tmprd(0))
                        tmpcmd.ExecuteNonQuery()
                    End If
                    tmprd.Close()
                End If
            End If
            tmprd1.Close()
        Else
            ' The device name is found by priority alone, taking the first stp_info row with that
            ' value. If several switches share the priority, the name may not equal tmpdevname1
            ' and no root port is written.
            tmpdevname = functofinddevname(tmpprio)
            If tmpdevname = tmpdevname1 Then
                ' This path reads links from the table named by riptbl rather than from temptbl,
                ' using the same filters as the MAC path.
                tmpcmd1 = New OleDbCommand("select int_name,next_hop_intname from " & riptbl & " where next_hop_devname=? and ref=" & tmpdevind, con)
                tmpcmd1.Parameters.AddWithValue("?", If(tmpdevname1, ""))
                tmprd = tmpcmd1.ExecuteReader
                If tmprd.HasRows = True Then
                    tmprd.Read()
                    tmpcmd = New OleDbCommand("insert into tempstp(devname,ports,rootport) values(?,?," & True & ")", con)
                    tmpcmd.Parameters.AddWithValue("?", If(tmpnxthopdevname, ""))
                    tmpcmd.Parameters.AddWithValue("?", tmprd(0))
                    tmpcmd.ExecuteNonQuery()
                End If
                tmprd.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the first stp_info device whose switch_priority equals the value, or Nothing when
    ''' none matches; the number is concatenated into the SQL.
    ''' </summary>
    Private Function functofinddevname(ByVal priority As Long) As String
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        Dim tmpdevname As String
        tmpcmd = New OleDbCommand("select devname from stp_info where switch_priority=" & priority, con)
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows = True Then
            tmprd.Read()
            tmpdevname = tmprd(0)
        End If
        tmprd.Close()
        Return tmpdevname
    End Function
    ''' <summary>
    ''' Returns a device's switch priority from stp_info, or 32768 when the device has no row. The
    ''' candidate lists in insertupdate_desportdet always get a number this way.
    ''' </summary>
    Private Function findswitchpriority(ByVal tmpdevname As String) As Long
        Dim tmppriority As Long
        Dim tmpcmd As OleDbCommand
        Dim tmprd As OleDbDataReader
        tmpcmd = New OleDbCommand("select switch_priority from stp_info where devname=?", con)
        tmpcmd.Parameters.AddWithValue("?", If(tmpdevname, ""))
        tmprd = tmpcmd.ExecuteReader
        If tmprd.HasRows = True Then
            tmprd.Read()
            tmppriority = tmprd(0)
            findswitchpriority = tmppriority
        Else
            tmppriority = 32768
            findswitchpriority = tmppriority
        End If
        tmprd.Close()
    End Function
#End Region
End Module
