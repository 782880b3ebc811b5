' Computes spanning-tree results for simulated switches by reading and writing database tables
' through the shared OleDb connection con. remove_redundant_connection rebuilds temptbl from the
' routing table named by riptbl so that each device keeps one link per neighbouring switch. It
' picks that link through functofinddevandintname, which orders the two switches by MAC text and
' then lets the lower-MAC switch's port priorities decide, falling back to the lowest interface
' name on a tie. insertupdatestptbl and functo_retnexthopdevnames record designated ports in
' tempstp, the latter reading the links that remove_redundant_connection left in temptbl.
' disp_spanningtree_info clears tempstp, records the root switch and builds the display text in
' buffer1.
Imports System.Data.OleDb

Partial Module modcon

    ''' <summary>
    ''' Takes two "device#port" ends of a link and records in tempstp the end whose switch wins. The
    ''' lower switch_priority wins first; on equal priority the lower MAC text from switch_macaddr
    ''' wins, and equal MACs choose s2's end. A device with no stp_info row keeps priority 0, so it
    ''' beats any stored priority. The winning row is deleted before it is reinserted, so repeated
    ''' calls leave one row per device and port. Example: s1 "SW1#Fa0/1" at 32768 and s2 "SW2#Fa0/2"
    ''' at 4096 write SW2 with Fa0/2.
    ''' </summary>
    Private Sub insertupdatestptbl(ByVal s1 As String, ByVal s2 As String)
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim devname, ports, devname1, ports1, tmpmacadd, tmpmacadd1 As String
        Dim tmppriority, tmppriority1 As Long
        Dim tmpstring() As String
        Dim tmpstring1() As String
        ' Each argument must contain a '#', otherwise index 1 below does not exist.
        tmpstring = Split(s1, "#")
        tmpstring1 = Split(s2, "#")
        devname = tmpstring(0)
        ports = tmpstring(1)
        devname1 = tmpstring1(0)
        ports1 = tmpstring1(1)
        command = New OleDbCommand("select switch_priority from stp_info where devname=?", con)
        command.Parameters.AddWithValue("?", devname)
        reader = command.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            tmppriority = reader(0)
        End If
        reader.Close()
        command = New OleDbCommand("select switch_priority from stp_info where devname=?", con)
        command.Parameters.AddWithValue("?", devname1)
        reader = command.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            tmppriority1 = reader(0)
        End If
        reader.Close()
        If tmppriority < tmppriority1 Then
            command = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
            command.Parameters.AddWithValue("?", devname)
            command.Parameters.AddWithValue("?", ports)
            command.ExecuteNonQuery()
            ' Concatenating True puts the literal True into the SQL text as the desport value.
            command = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
            command.Parameters.AddWithValue("?", devname)
            command.Parameters.AddWithValue("?", ports)
            command.ExecuteNonQuery()
        ElseIf tmppriority1 < tmppriority Then
            command = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
            command.Parameters.AddWithValue("?", devname1)
            command.Parameters.AddWithValue("?", ports1)
            command.ExecuteNonQuery()
            command = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
            command.Parameters.AddWithValue("?", devname1)
            command.Parameters.AddWithValue("?", ports1)
            command.ExecuteNonQuery()
        ElseIf tmppriority = tmppriority1 Then
            tmpmacadd = functofndmacadd(devname)
            tmpmacadd1 = functofndmacadd(devname1)
            ' String comparison, so MAC text is ordered character by character rather than
            ' numerically.
            If tmpmacadd < tmpmacadd1 Then
                command = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
                command.Parameters.AddWithValue("?", devname)
                command.Parameters.AddWithValue("?", ports)
                command.ExecuteNonQuery()
                command = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                command.Parameters.AddWithValue("?", devname)
                command.Parameters.AddWithValue("?", ports)
                command.ExecuteNonQuery()
            Else
                command = New OleDbCommand("delete from tempstp where devname=? and ports=?", con)
                command.Parameters.AddWithValue("?", devname1)
                command.Parameters.AddWithValue("?", ports1)
                command.ExecuteNonQuery()
                command = New OleDbCommand("insert into tempstp(devname,ports,desport) values(?,?," & True & ")", con)
                command.Parameters.AddWithValue("?", devname1)
                command.Parameters.AddWithValue("?", ports1)
                command.ExecuteNonQuery()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the first mac_addr stored for the device. When there is none the result is left as
    ''' Nothing, which VB string comparison treats as an empty string, so such a device sorts before
    ''' any stored MAC.
    ''' </summary>
    Private Function functofndmacadd(ByVal tmpdevname As String) As String
        Dim macaddfnd As String
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader

        command = New OleDbCommand("select mac_addr from switch_macaddr where dev_name=?", con)
        command.Parameters.AddWithValue("?", tmpdevname)
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            macaddfnd = reader(0)
        End If
        reader.Close()
        Return macaddfnd
    End Function
    ''' <summary>
    ''' For the device numbered brdgdev_ind, reads its remaining links from temptbl and writes one
    ''' tempstp row per link, marking brdgdevname's local port as designated with rootswitch True.
    ''' It returns the neighbour names. The array grows after each row, so its last slot is always
    ''' unfilled: two links give three elements, and no links give one element holding Nothing.
    ''' </summary>
    Private Function functo_retnexthopdevnames(ByVal brdgdev_ind As Integer, ByVal brdgdevname As String) As String()
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim brdgdevname1(0) As String


        ' brdgdev_ind is concatenated as a number, and rows whose next hop is 'UA' are skipped.
        command = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from temptbl where ref=" & brdgdev_ind & " and next_hop_devname<>'UA'", con)
        reader = command.ExecuteReader()
        While reader.Read
            brdgdevname1((UBound(brdgdevname1))) = reader(1)
            command = New OleDbCommand("insert into tempstp(rootswitch,devname,ports,desport) values(" & True & ",?,?," & True & ")", con)
            ' If passes an empty string when brdgdevname is Nothing.
            command.Parameters.AddWithValue("?", If(brdgdevname, ""))
            command.Parameters.AddWithValue("?", reader(0))
            command.ExecuteNonQuery()
            ReDim Preserve brdgdevname1(UBound(brdgdevname1) + 1)

        End While
        reader.Close()
        functo_retnexthopdevnames = brdgdevname1
    End Function
    ''' <summary>
    ''' Rebuilds temptbl so that each stp_info device keeps a single link to each neighbouring
    ''' device. Devices are walked in devnum order, and each one's rows in riptbl are copied across.
    ''' When a neighbour appears a second time, the rows for that neighbour are replaced by the one
    ''' link chosen in functofinddevandintname.
    ''' </summary>
    Private Sub remove_redundant_connection()
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader
        Dim i As Integer

        Dim tmpint_name1 As String
        Dim tmpbrdgdevname() As String
        Dim tmpstring() As String
        Dim tmpprocess As Boolean

        ' temptbl is rebuilt from scratch on each call.
        command = New OleDbCommand("delete * from temptbl", con)
        command.ExecuteNonQuery()
        command = New OleDbCommand("select devnum,devname from stp_info order by devnum,devname", con)
        reader = command.ExecuteReader
        While reader.Read
            ' riptbl supplies the table name; ref matches the devnum of the current stp_info row.
            command = New OleDbCommand("select int_name,next_hop_devname,next_hop_intname from " & riptbl & " where ref=" & reader(0) & " and next_hop_devname<>'UA'", con)
            reader1 = command.ExecuteReader
            ' Holds the neighbour names already seen for this device only. It is reset for each
            ' device, and its last slot is kept free for the current row.
            ReDim tmpbrdgdevname(0)
            While reader1.Read
                tmpprocess = False
                ' Scans only the filled slots 0..UBound-1. On the first row of a device the range
                ' is empty, so that link is inserted as read.
                For i = 0 To UBound(tmpbrdgdevname) - 1
                    tmpprocess = False
                    If UBound(tmpbrdgdevname) > 0 Then
                        If reader1(1) = tmpbrdgdevname(i) Then
                            ' Neighbour first, current device second, so the result is "neighbour
                            ' interface#local interface"; that is why tmpstring(1) becomes
                            ' int_name and tmpstring(0) next_hop_intname below.
                            tmpint_name1 = functofinddevandintname(reader1(1), reader(1))
                            tmpstring = Split(tmpint_name1, "#")
                            ' Deleting every row for this neighbour and inserting one keeps a
                            ' single link per pair. Example: SW1 has Fa0/1 and Fa0/2 to SW2. The
                            ' first row is inserted as read; the second finds SW2 in slot 0 and
                            ' replaces it with the chosen pair. A third parallel link repeats the
                            ' same delete and insert.
                            command = New OleDbCommand("delete from temptbl where next_hop_devname=? and ref=" & reader(0), con)
                            command.Parameters.AddWithValue("?", reader1(1))
                            command.ExecuteNonQuery()
                            command = New OleDbCommand("insert into temptbl(int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?," & reader(0) & ")", con)
                            command.Parameters.AddWithValue("?", tmpstring(1))
                            command.Parameters.AddWithValue("?", reader1(1))
                            command.Parameters.AddWithValue("?", tmpstring(0))
                            command.ExecuteNonQuery()
                            tmpprocess = True
                            Exit For
                        End If
                    End If

                Next
                ' Recorded after the scan so the name is never compared with itself.
                tmpbrdgdevname((UBound(tmpbrdgdevname))) = reader1(1)
                If Not tmpprocess Then
                    command = New OleDbCommand("insert into temptbl(int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?," & reader(0) & ")", con)
                    command.Parameters.AddWithValue("?", reader1(0))
                    command.Parameters.AddWithValue("?", reader1(1))
                    command.Parameters.AddWithValue("?", reader1(2))
                    command.ExecuteNonQuery()
                End If
                ReDim Preserve tmpbrdgdevname(UBound(tmpbrdgdevname) + 1)
            End While
            reader1.Close()
        End While
        reader.Close()
    End Sub
    ''' <summary>
    ''' Chooses among devname's links to devname1, read from riptbl rows for device number tmpdevind
    ''' (devname's number), using devname's port priorities. It returns "devname interface#devname1
    ''' interface". A port without a stp_portinfo row counts as 128.
    ''' </summary>
    Private Function checkfor_switchpriority(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim int_name As String
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader
        Dim tmpflag As Boolean = False
        Dim tmppriority() As Long
        Dim smallpriority As Long
        Dim i As Integer
        ' Each link fills the last slot and then grows the array, so the entries are 0..UBound-1
        ' and the final slot stays 0. With no links, smallpriority is 0. With one link the loop
        ' never runs, tmpflag stays False and the priority path is taken.
        ReDim tmppriority(0)
        command = New OleDbCommand("select int_name from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", con)
        command.Parameters.AddWithValue("?", devname1)
        reader = command.ExecuteReader()
        While reader.Read()
            command = New OleDbCommand("select port_priority from stp_portinfo where ports=? and devname=?", con)
            command.Parameters.AddWithValue("?", reader(0))
            command.Parameters.AddWithValue("?", devname)
            reader1 = command.ExecuteReader()
            If reader1.HasRows() Then
                reader1.Read()
                tmppriority((UBound(tmppriority))) = reader1(0)
                ReDim Preserve tmppriority(UBound(tmppriority) + 1)
            Else
                tmppriority((UBound(tmppriority))) = 128

                ReDim Preserve tmppriority(UBound(tmppriority) + 1)
            End If
            reader1.Close()
        End While
        reader.Close()

        smallpriority = tmppriority(0)
        For i = 1 To UBound(tmppriority) - 1
            ' StrComp compares the text forms of the two Longs, which are equal exactly when the
            ' numbers are equal. The first entry is the starting minimum, so tmpflag becomes True
            ' whenever a later entry matches the current minimum. It is cleared only when a strictly smaller value
            ' replaces the minimum. Priorities 128,64 end False and select the port with priority
            ' 64. Priorities 64,64 end True and select by lowest interface name.
            If StrComp(smallpriority, tmppriority(i), CompareMethod.Text) = 0 Then
                smallpriority = tmppriority(i)
                tmpflag = True
            Else
                If tmppriority(i) < smallpriority Then
                    smallpriority = tmppriority(i)
                    tmpflag = False
                End If
            End If
        Next
        ' A tie at the minimum goes to the lowest interface name; otherwise the choice is the port
        ' carrying the smallest priority.
        If tmpflag Then
            int_name = functoret_switchinterface(devname, devname1, tmpdevind)
        Else
            int_name = functoret_switchinterface1(devname, devname1, tmpdevind, smallpriority)
        End If
        Return int_name
    End Function
    ''' <summary>
    ''' Mirror of checkfor_switchpriority for when devname's MAC is not lower. tmpdevind is
    ''' devname1's device number, so links are read from devname1 toward devname, and devname1's
    ''' port priorities decide.
    ''' </summary>
    Private Function checkfor_switchpriority1(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim int_name As String
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader
        Dim tmpflag As Boolean = False
        Dim tmppriority() As Long
        Dim smallpriority As Long
        Dim i As Integer
        ReDim tmppriority(0)
        command = New OleDbCommand("select int_name from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", con)
        command.Parameters.AddWithValue("?", devname)
        reader = command.ExecuteReader()
        While reader.Read()
            command = New OleDbCommand("select port_priority from stp_portinfo where ports=? and devname=?", con)
            command.Parameters.AddWithValue("?", reader(0))
            command.Parameters.AddWithValue("?", devname1)
            reader1 = command.ExecuteReader()
            If reader1.HasRows() Then
                reader1.Read()
                tmppriority((UBound(tmppriority))) = reader1(0)
                ReDim Preserve tmppriority(UBound(tmppriority) + 1)
            Else
                tmppriority((UBound(tmppriority))) = 128

                ReDim Preserve tmppriority(UBound(tmppriority) + 1)
            End If
            reader1.Close()
        End While
        reader.Close()

        smallpriority = tmppriority(0)
        For i = 1 To UBound(tmppriority) - 1
            ' Same minimum and tie scan as in checkfor_switchpriority, applied to devname1's
            ' priorities.
            If StrComp(smallpriority, tmppriority(i), CompareMethod.Text) = 0 Then
                smallpriority = tmppriority(i)
                tmpflag = True
            Else
                If tmppriority(i) < smallpriority Then
                    smallpriority = tmppriority(i)
                    tmpflag = False
                End If
            End If
        Next
        If tmpflag Then
            int_name = functoret_switchinterface(devname1, devname, tmpdevind)
        Else
            int_name = functoret_switchinterface1(devname1, devname, tmpdevind, smallpriority)
        End If
        ' The helpers return devname1's interface first. Swapping gives "devname
        ' interface#devname1 interface", the order checkfor_switchpriority returns, so both
        ' branches of functofinddevandintname share one layout. For example "Fa0/3#Fa0/1" becomes
        ' "Fa0/1#Fa0/3".
        Dim tmpparts() As String = Split(int_name, "#")
        Return tmpparts(1) & "#" & tmpparts(0)
    End Function
    ''' <summary>
    ''' Finds a port of devname whose stp_portinfo priority equals smallpriority and looks up in
    ''' riptbl the interface it reaches on devname1, returning "port#remote port". The first query
    ''' filters only by device and priority, so the first matching row is used. If no row matches,
    ''' for example when the 128 came from the default, both parts stay empty.
    ''' </summary>
    Private Function functoret_switchinterface1(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer, ByVal smallpriority As Long) As String
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim tmpstring As String
        Dim int_name As String = ""
        Dim next_hop_intname As String = ""

        ' smallpriority is concatenated into the SQL as a number.
        command = New OleDbCommand("select ports from stp_portinfo where devname=? and port_priority=" & smallpriority, con)
        command.Parameters.AddWithValue("?", devname)
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            int_name = reader(0)
        End If
        reader.Close()
        command = New OleDbCommand("select next_hop_intname from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=? and int_name=?", con)
        command.Parameters.AddWithValue("?", devname1)
        command.Parameters.AddWithValue("?", int_name)
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            next_hop_intname = reader(0)
        End If
        reader.Close()
        tmpstring = int_name & "#" & next_hop_intname
        Return tmpstring
    End Function
    ''' <summary>
    ''' Used when several links tie on the lowest priority. Picks the smallest int_name by text
    ''' among devname's links to devname1 and pairs it with its next_hop_intname. Text order means
    ''' Fa0/10 is taken before Fa0/2.
    ''' </summary>
    Private Function functoret_switchinterface(ByVal devname As String, ByVal devname1 As String, ByVal tmpdevind As Integer) As String
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim tmpstring As String
        Dim int_name As String = ""
        Dim next_hop_intname As String = ""

        command = New OleDbCommand("select min(int_name) from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=?", con)
        command.Parameters.AddWithValue("?", devname1)
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            ' MIN over no rows still returns one row holding DBNull, and ToString turns that into
            ' an empty string.
            int_name = reader(0).ToString()
        End If
        reader.Close()
        command = New OleDbCommand("select next_hop_intname from " & riptbl & " where ref=" & tmpdevind & " and next_hop_devname=? and int_name=?", con)
        command.Parameters.AddWithValue("?", devname1)
        command.Parameters.AddWithValue("?", int_name)
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            next_hop_intname = reader(0)
        End If
        reader.Close()
        tmpstring = int_name & "#" & next_hop_intname
        Return tmpstring
    End Function
    ''' <summary>
    ''' Orders the two switches by MAC text from find_macaddressof_switch and lets the lower-MAC
    ''' switch's port priorities choose the link. Both branches return "devname interface#devname1
    ''' interface", and equal MACs take the second branch.
    ''' </summary>
    Private Function functofinddevandintname(ByVal devname As String, ByVal devname1 As String) As String
        Dim macadd, macadd1 As String
        Dim tmpdevind As Integer
        Dim tmpint As String
        macadd = find_macaddressof_switch(devname)
        macadd1 = find_macaddressof_switch(devname1)

        If macadd < macadd1 Then
            tmpdevind = functofnddevid(devname)
            tmpint = checkfor_switchpriority(devname, devname1, tmpdevind)
            functofinddevandintname = tmpint
        Else

            tmpdevind = functofnddevid(devname1)
            tmpint = checkfor_switchpriority1(devname, devname1, tmpdevind)
            functofinddevandintname = tmpint
        End If

    End Function

    ''' <summary>
    ''' Returns the devnum stored in stp_info for the device, or 0 when the device has no row.
    ''' </summary>
    Private Function functofnddevid(ByVal dev_name As String) As Integer
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim dev_ind As Integer

        command = New OleDbCommand("select devnum from stp_info where devname=?", con)
        command.Parameters.AddWithValue("?", dev_name)
        reader = command.ExecuteReader
        If reader.HasRows Then
            reader.Read()
            dev_ind = reader(0)
        End If
        reader.Close()
        Return dev_ind
    End Function
    ''' <summary>
    ''' Builds the spanning-tree display for deviceused into buffer1. It records the root switch in
    ''' tempstp and starts with root or non-root detail text. It then appends the text of each VLAN
    ''' whose spanning tree is enabled, in VLAN order.
    ''' </summary>
    Private Sub disp_spanningtree_info()
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim reader1 As OleDbDataReader

        Dim tmpdata As String
        Dim tmpstring() As String
        Dim roswicname As String
        Dim roswicint As String
        Dim tmpinfo As Boolean

        Dim tmpstring1 As String
        Dim tmpinfo1 As String
        Dim tmpvalue As Integer
        roswicname = ""
        roswicint = ""
        tmpdata = ""
        ' functofind_rootswitch is expected to return "name#interface". Without a '#' the split
        ' has one part, roswicname stays empty, and buffer1 receives only a line break.
        tmpstring = Split(functofind_rootswitch(), "#")
        If UBound(tmpstring) > 0 Then
            roswicname = tmpstring(0)
            roswicint = tmpstring(1)
        End If
        ' tempstp is cleared on every call, including when no root switch is found.
        command = New OleDbCommand("delete * from tempstp", con)
        command.ExecuteNonQuery()
        If roswicname <> "" Then
            command = New OleDbCommand("insert into tempstp(rootswitch,devname) values(" & True & ",?)", con)
            command.Parameters.AddWithValue("?", roswicname)
            command.ExecuteNonQuery()
            ' Different detail text is produced when the device being shown is itself the root
            ' switch.
            If roswicname = deviceused Then
                tmpdata = functoret_spanningtreeswitchdet(roswicname, roswicint)
            Else
                tmpdata = functoret_spanningtreeswitchdet1()
            End If
            command = New OleDbCommand("select vlan_num,vlan_name from pvst_info where devname=? and vlan_num<>0 order by vlan_num", con)
            ' If passes an empty string when deviceused is Nothing.
            command.Parameters.AddWithValue("?", If(deviceused, ""))
            reader = command.ExecuteReader()

            While reader.Read()
                tmpvalue = reader(0)
                tmpstring1 = reader(1)
                tmpinfo1 = display_pvstinfo(tmpvalue, tmpstring1)
                ' The VLAN number is concatenated into the SQL as a number.
                command = New OleDbCommand("select sp_endis from pvst_info where devname=? and vlan_num=" & tmpvalue, con)
                command.Parameters.AddWithValue("?", If(deviceused, ""))
                reader1 = command.ExecuteReader

                If reader1.HasRows Then
                    reader1.Read()
                    ' tmpinfo is not reset between VLANs, so a VLAN without an sp_endis row reuses
                    ' the previous VLAN's value (False before the first).
                    tmpinfo = reader1(0)
                End If
                reader1.Close()
                If tmpinfo Then
                    tmpdata = tmpdata & vbCrLf & tmpinfo1
                End If
            End While
            reader.Close()
        End If

        ' The module-level buffer1 receives the text with a trailing CRLF.
        buffer1 = tmpdata & vbCrLf
    End Sub
End Module
