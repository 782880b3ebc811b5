' Handles the simulated router's frame-relay subinterface commands against the OleDb database held
' in con: removing a subinterface, and giving it an IP address and mask. condfor_ipaddresscommand
' checks the address with check_subint_iprepeat. Then frame_ip_insert builds the subinterface name
' and rout_ipadd writes the address, a generated MAC and an ARP entry across the interface tables,
' adjusts the device id and updates the neighbor's next-hop fields. Removal deletes the
' subinterface's rows and resets its neighbor's next-hop fields to 'UA'. All methods share the
' module state deviceused, interface_type, subint_num and response.
#Region "IMPORTS"
Imports System.Management
Imports System.Data.OleDb
Imports System.Math
Imports CCENTDSIM.CiscoConfProfCCENTDemo
Imports CCENTDSIM.CDS_CLI.DNF
Imports System.ComponentModel.ByteConverter
Imports System.Convert
#End Region
Partial Module modcon

    ''' <summary>
    ''' Removes the current subinterface interface_type.subint_num on deviceused: its frame-relay
    ''' map rows, its rows in three router IP tables, and the neighbor's next-hop link to it. The
    ''' first two lookups leave their number at 0 when no row matches.
    ''' </summary>
    Public Sub frame_subint_remove()
        Dim rdevnum, devnum As Integer
        Dim nexthopdevname, nexthopintname As String
        Dim com As OleDbCommand
        Dim reader As OleDbDataReader
        Dim drivetoopen As String

        nexthopdevname = ""
        nexthopintname = ""

        ' Column 0 of the router device row is the device number, used below as ref in the IP
        ' tables.
        com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        add_sqlparam(com, deviceused)
        reader = com.ExecuteReader()

        If reader.HasRows Then
            reader.Read()
            rdevnum = reader(0)
        End If
        reader.Close()


        ' devnum becomes int_index of the physical frame-relay interface, which is the ref of its
        ' map rows.
        com = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & _
          frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & _
          frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        add_sqlparam(com, deviceused)
        add_sqlparam(com, interface_type)
        reader = com.ExecuteReader()

        If reader.HasRows Then
            reader.Read()
            devnum = reader(1)
        End If
        reader.Close()

        ' Built before subint_num is reset below, because afterwards the subinterface name can no
        ' longer be formed.
        drivetoopen = interface_type & "." & subint_num


        ' devnum is concatenated as a number, while subint_num is bound as a Double, e.g. "102"
        ' becomes 102.
        com = New OleDbCommand("DELETE * from " & frmaptble & " where subint_num = ? and ref = " & devnum, con)
        com.Parameters.AddWithValue("?", CDbl(subint_num))
        com.ExecuteNonQuery()

        ' frame_ip_insert treats "-1" as no subinterface selected, so a later address command is
        ' refused until another subinterface is chosen.
        subint_num = -1

        ' Columns 5 and 6 hold the next-hop device and interface names; they must be read before
        ' the row is deleted.
        com = New OleDbCommand("SELECT * from " & riptbl & " where int_name = ? and ref = " & rdevnum, con)
        add_sqlparam(com, drivetoopen)
        reader = com.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            nexthopdevname = reader(5)
            nexthopintname = reader(6)
        End If
        reader.Close()

        com = New OleDbCommand("DELETE * from " & riptbl & " where int_name = ? and ref = " & rdevnum, con)
        add_sqlparam(com, drivetoopen)
        com.ExecuteNonQuery()

        com = New OleDbCommand("DELETE * from " & osiptbl & " where int_name = ? and ref = " & rdevnum, con)
        add_sqlparam(com, drivetoopen)
        com.ExecuteNonQuery()

        com = New OleDbCommand("DELETE * from " & eiiptbl & " where int_name = ? and ref = " & rdevnum, con)
        add_sqlparam(com, drivetoopen)
        com.ExecuteNonQuery()


        ' VB evaluates (x = "") = False, so this reads "not empty and not UA"; "UA" marks an
        ' unassigned value, and only a real neighbor gets its link cleared.
        If nexthopdevname = "" = False And nexthopdevname = "UA" = False Then

            com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            add_sqlparam(com, nexthopdevname)
            reader = com.ExecuteReader()
            reader.Read()
            ' rdevnum is reused, now holding the neighbor router's number.
            rdevnum = reader(0)

            If nexthopintname = "" = False And nexthopintname = "UA" = False Then


                ' In each of the three tables the neighbor's interface has all four next-hop
                ' fields reset to 'UA'.
                com = New OleDbCommand("UPDATE " & riptbl & " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & rdevnum, con)
                add_sqlparam(com, nexthopintname)
                com.ExecuteNonQuery()

                com = New OleDbCommand("UPDATE " & osiptbl & " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & rdevnum, con)
                add_sqlparam(com, nexthopintname)
                com.ExecuteNonQuery()

                com = New OleDbCommand("UPDATE " & eiiptbl & " SET  next_hop_devname = 'UA',next_hop_intname = 'UA', next_hopip  = 'UA' ,next_hopmask  = 'UA' where int_name = ? and ref = " & rdevnum, con)
                add_sqlparam(com, nexthopintname)
                com.ExecuteNonQuery()

            End If
            reader.Close()

        End If

    End Sub

    ''' <summary>
    ''' Takes the address from routvalues(0) and the mask from routvalues(1); on a clash only
    ''' response is set and nothing is written.
    ''' </summary>
    Private Sub condfor_ipaddresscommand()
        Dim ipaddresses, maskaddresses As String

        ipaddresses = routvalues(0)
        maskaddresses = routvalues(1)

        If check_subint_iprepeat(ipaddresses) = False Then

            frame_ip_insert(ipaddresses, maskaddresses)

        Else

            response = "This address is already assigned.Please choose another Address"

        End If
    End Sub

    Private Function check_subint_iprepeat(ByVal ip_address As String) As Boolean
        Dim com As OleDbCommand
        Dim temp As String
        Dim reader As OleDbDataReader
        Dim presentinvariables As Boolean
        Dim no_of_drives_present As Integer
        Dim presentintname As Boolean

        ' Any router interface row with this ip counts as a clash, including the current
        ' subinterface's own row.
        com = New OleDbCommand("SELECT ip FROM " & riptbl & " where ip = ? ", con)
        add_sqlparam(com, ip_address)
        reader = com.ExecuteReader()

        presentintname = False
        If reader.HasRows Then
            reader.Read()
            presentintname = True
        End If
        reader.Close()

        com = New OleDbCommand("SELECT * from " & rvblestble & " where Config_Variable = 'FastEthernet1_ip_address' ", con)
        reader = com.ExecuteReader()
        presentinvariables = False

        While reader.Read()
            temp = reader(0)
        End While
        reader.Close()

        com = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_name, " & frmaptble & ".subint_num," & frmaptble & ".subint_ip FROM (" & _
           frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref) INNER JOIN " & frmaptble & " ON " & friptble & ".int_index = " & frmaptble & ".ref where " & _
           frmaptble & ".subint_ip = ? ", con)
        add_sqlparam(com, ip_address)
        reader = com.ExecuteReader()
        While reader.Read

            ' StrComp with compare mode 1 (text) ignores case. A map row counts only when it
            ' belongs to another device, interface or subinterface number, so the subinterface's
            ' own mapping is not counted.
            If reader(0) <> deviceused Or StrComp(reader(1), interface_type, 1) <> 0 Or StrComp(reader(2), subint_num, 1) <> 0 Then
                no_of_drives_present += 1
            End If
        End While
        reader.Close()
        If no_of_drives_present = 1 Or presentintname = True Or presentinvariables = True Then
            Return True
        Else
            Return False

        End If


    End Function


    ''' <summary>
    ''' Refuses when no subinterface is selected (subint_num empty, or "-1" as left by
    ''' frame_subint_remove). Otherwise it passes the address to rout_ipadd under the name
    ''' interface_type.subint_num, e.g. Serial0/0 with 102 gives "Serial0/0.102".
    ''' </summary>
    Public Sub frame_ip_insert(ByVal ip_add As String, ByVal mask_add As String)
        Dim com As OleDbCommand
        Dim reader As OleDbDataReader
        Dim interface_refno As Integer = 0

        If subint_num = "" OrElse subint_num = "-1" Then
            response = "Please create the suninterface fiirst"
            Return
        End If

        com = New OleDbCommand("SELECT " & frdevtble & ".dev_name, " & friptble & ".int_index, " & friptble & ".int_name FROM " & _
          frdevtble & " INNER JOIN " & friptble & " ON " & frdevtble & ".dev_no = " & friptble & ".ref where " & _
          frdevtble & ".dev_name = ? and " & friptble & ".int_name = ? ", con)
        add_sqlparam(com, deviceused)
        add_sqlparam(com, interface_type)
        reader = com.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            interface_refno = reader(1)
        End If
        reader.Close()
        Dim ints_drive_open As String = interface_type & "." & subint_num
        rout_ipadd(ip_add, mask_add, deviceused, ints_drive_open)
    End Sub


    ''' <summary>
    ''' Returns column 0 of the router device row named rout_dev, or 0 when no row matches.
    ''' </summary>
    Private Function functoret_devnumfrom_routdevtable(ByVal rout_dev As String) As Integer
        Dim reader As OleDbDataReader
        Dim com As OleDbCommand
        Dim rdevnum As Integer
        com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        add_sqlparam(com, rout_dev)
        reader = com.ExecuteReader()
        If reader.HasRows Then
            reader.Read()
            rdevnum = reader(0)

        End If
        reader.Close()
        Return rdevnum
    End Function

    ''' <summary>
    ''' Writes ip and mask for interface int_type on router rout_dev into riptbl, osiptbl, eiiptbl
    ''' and bgpiptbl. It then picks the device id, copies the address into the neighbor's next-hop
    ''' fields, echoes the command and refreshes ipaddarr.
    ''' </summary>
    Private Sub rout_ipadd(ByVal rout_ip As String, ByVal rout_mask As String, ByVal rout_dev As String, ByVal int_type As String)
        Dim nexthopdevname, nexthopintname As String
        Dim rdevnum As Integer
        nexthopdevname = ""
        nexthopintname = ""
        Dim com As OleDbCommand
        Dim ipadd, tempname As String
        Dim ipaddarray(), tempipaddarray() As String
        Dim recordset As OleDbDataReader
        rdevnum = functoret_devnumfrom_routdevtable(rout_dev)

        Dim tee As String
        ' The MAC is a fixed prefix followed by four random characters from CreateMacAddr, e.g.
        ' "00A0.c914.b4e9".
        tee = "00A0.c914."
        tee = tee & CreateMacAddr()

        ' Only riptbl stores the MAC; the ARP row for the same interface is upserted right after
        ' with the same value.
        com = New OleDbCommand("UPDATE " & riptbl & " SET  ip  = ? ,mask  = ?,mac_addr =? where int_name = ? and ref = " & rdevnum, con)
        add_sqlparam(com, rout_ip)
        add_sqlparam(com, rout_mask)
        add_sqlparam(com, tee)
        add_sqlparam(com, int_type)
        com.ExecuteNonQuery()
        update_arp_table(int_type, rout_ip, tee, rdevnum)

        com = New OleDbCommand("UPDATE " & osiptbl & " SET  ip  = ? ,mask  = ? where int_name = ? and ref = " & rdevnum, con)
        add_sqlparam(com, rout_ip)
        add_sqlparam(com, rout_mask)
        add_sqlparam(com, int_type)
        com.ExecuteNonQuery()

        com = New OleDbCommand("UPDATE " & eiiptbl & " SET  ip  = ? ,mask  = ? where int_name = ? and ref = " & rdevnum, con)
        add_sqlparam(com, rout_ip)
        add_sqlparam(com, rout_mask)
        add_sqlparam(com, int_type)
        com.ExecuteNonQuery()
        com = New OleDbCommand("update " & bgpiptbl & " set ip_add=?,mask_add=? where int_name=? and ref=" & rdevnum, con)
        add_sqlparam(com, rout_ip)
        add_sqlparam(com, rout_mask)
        add_sqlparam(com, int_type)
        com.ExecuteNonQuery()

        ' The current device_id is looked up for deviceused by name here, not for rout_dev.
        com = New OleDbCommand("SELECT [" & osdevtble & "].[device_id] FROM " & osdevtble & " where [" & osdevtble & "].[dev_name] = ? ", con)
        add_sqlparam(com, deviceused)


        recordset = com.ExecuteReader()
        ipadd = rout_ip
        If recordset.HasRows Then
            recordset.Read()
            ipaddarray = Split(ipadd, ".")
            tempipaddarray = Split(recordset(0), ".")
            If UBound(ipaddarray) = 3 And UBound(tempipaddarray) = 3 Then
                Dim i As Integer
                Dim ofid As Double

                ofid = ipaddarray(0)
                tempname = tempipaddarray(0)
                For i = 1 To 3

                    ofid = ofid & ipaddarray(i)
                    tempname = tempname & tempipaddarray(i)

                Next
                ' ofid is a Double, so VB converts tempname to a number for this comparison.
                If ofid < tempname Then
                    ipadd = recordset(0)
                End If
            End If
        End If
        recordset.Close()

        ' Written on every call, as either the new address or the unchanged old id.
        com = New OleDbCommand("UPDATE " & osdevtble & " SET  device_id  = ? where dev_no = " & rdevnum, con)
        add_sqlparam(com, ipadd)
        com.ExecuteNonQuery()

        ' Same neighbor lookup as in frame_subint_remove, but here the neighbor's next-hop IP and
        ' mask receive the new address in all four tables.
        com = New OleDbCommand("SELECT * from " & riptbl & " where int_name = ? and ref = " & rdevnum & "   ", con)
        add_sqlparam(com, int_type)
        recordset = com.ExecuteReader()
        If recordset.HasRows Then
            recordset.Read()
            nexthopdevname = recordset(5)
            nexthopintname = recordset(6)
        End If
        recordset.Close()

        'Here updating next_hop both devname and Intname
        If nexthopdevname = "" = False And nexthopdevname = "UA" = False Then
            com = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
            add_sqlparam(com, nexthopdevname)
            recordset = com.ExecuteReader()
            recordset.Read()
            rdevnum = recordset(0)
            If nexthopintname = "" = False And nexthopintname = "UA" = False Then

                com = New OleDbCommand("UPDATE " & riptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & rdevnum, con)
                add_sqlparam(com, rout_ip)
                add_sqlparam(com, rout_mask)
                add_sqlparam(com, nexthopintname)
                com.ExecuteNonQuery()

                com = New OleDbCommand("UPDATE " & osiptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & rdevnum, con)
                add_sqlparam(com, rout_ip)
                add_sqlparam(com, rout_mask)
                add_sqlparam(com, nexthopintname)
                com.ExecuteNonQuery()

                com = New OleDbCommand("UPDATE " & eiiptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & rdevnum, con)
                add_sqlparam(com, rout_ip)
                add_sqlparam(com, rout_mask)
                add_sqlparam(com, nexthopintname)
                com.ExecuteNonQuery()
                com = New OleDbCommand("UPDATE " & bgpiptbl & " SET  next_hopip  = ? ,next_hopmask  = ? where int_name = ? and ref = " & rdevnum, con)
                add_sqlparam(com, rout_ip)
                add_sqlparam(com, rout_mask)
                add_sqlparam(com, nexthopintname)
                com.ExecuteNonQuery()
            End If
            recordset.Close()
        End If

        ' Appends the command line to the console buffer, then rebuilds ipaddarr so it includes
        ' the new address.
        strconsoleres1 &= vbCrLf & deviceused & prompt & int_type & "#" & query_rec
        store_ipaddinarray()
    End Sub

    ''' <summary>
    ''' Upsert keyed on int_name and ref: updates the row when one exists for this interface and
    ''' device, otherwise inserts one.
    ''' </summary>
    Private Sub update_arp_table(ByVal int_type As String, ByVal rout_ip As String, ByVal strmacaddr As String, ByVal dev_num As Integer)
        Dim oledbcommand_check_for_records As New OleDbCommand("select * from ARP where int_name=? and ref=" & dev_num, con)
        add_sqlparam(oledbcommand_check_for_records, int_type)
        Dim oledbdatarea As OleDbDataReader = oledbcommand_check_for_records.ExecuteReader()

        If oledbdatarea.HasRows Then
            oledbcommand_check_for_records = New OleDbCommand("update ARP set ip_addr=?, mac_addr=? where ref=" & dev_num & " and int_name=?", con)
            add_sqlparam(oledbcommand_check_for_records, rout_ip)
            add_sqlparam(oledbcommand_check_for_records, strmacaddr)
            add_sqlparam(oledbcommand_check_for_records, int_type)
            oledbcommand_check_for_records.ExecuteNonQuery()
        Else
            oledbcommand_check_for_records = New OleDbCommand("insert into ARP(int_name,ip_addr,mac_addr,ref) values(?,?,?," & dev_num & ")", con)
            add_sqlparam(oledbcommand_check_for_records, int_type)
            add_sqlparam(oledbcommand_check_for_records, rout_ip)
            add_sqlparam(oledbcommand_check_for_records, strmacaddr)
            oledbcommand_check_for_records.ExecuteNonQuery()
        End If
        oledbdatarea.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds ipaddarr from column 3 of every riptbl row, skipping "UA". Each kept address fills
    ''' the last slot and the array then grows by one, so it always ends with one unfilled slot: two
    ''' addresses give three elements.
    ''' </summary>
    Private Sub store_ipaddinarray()
        Dim com As OleDbCommand
        Dim ipaddtemp As String
        Dim recordset As OleDbDataReader
        ipaddtemp = ""
        ReDim ipaddarr(0)
        com = New OleDbCommand("select * from " & riptbl, con)

        recordset = com.ExecuteReader()

        While recordset.Read()
            ipaddtemp = recordset(3)
            If ipaddtemp <> "UA" Then
                ipaddarr(UBound(ipaddarr)) = ipaddtemp
                ReDim Preserve ipaddarr(UBound(ipaddarr) + 1)
            End If

        End While
        recordset.Close()
    End Sub

    ''' <summary>
    ''' OleDb binds ? placeholders by position, so calls must follow the order of ? in the SQL; a
    ''' Nothing value is sent as "".
    ''' </summary>
    Private Sub add_sqlparam(ByVal com As OleDbCommand, ByVal value As String)
        com.Parameters.AddWithValue("?", If(value, ""))
    End Sub
#Region "CreateMacAddr"
    Public Function AtoF() As String

        Dim num As Integer


        ' Rnd is in [0,1); the scaled value Mod 6, truncated by Int, is 0 to 5, so the result is a
        ' lowercase letter a to f (codes 97 to 102).
        num = 97 + Int(Rnd() * 862150000 Mod ((102 - 97) + 1))

        AtoF = Chr(num)

    End Function


    '''''Function to return Numbers


    ''''' Generate Random Number


    Public Function zerotoNine() As String

        Dim num As Integer


        ' Same scheme with Mod 10, giving a digit 0 to 9 (codes 48 to 57).
        num = 48 + Int(Rnd() * 862150000 Mod ((57 - 48) + 1))

        zerotoNine = Chr(num)

    End Function


    ''' <summary>
    ''' Randomize seeds Rnd from the timer, then two letter-digit pairs make a four-character suffix
    ''' such as "c2a9", always in the order letter, digit, letter, digit.
    ''' </summary>
    Public Function CreateMacAddr() As String
        Dim strAddr As String = ""


        Randomize()
        Dim i As Integer
        For i = 0 To 1
            strAddr &= AtoF()
            strAddr &= zerotoNine()

        Next

        Return strAddr

    End Function
#End Region
End Module
