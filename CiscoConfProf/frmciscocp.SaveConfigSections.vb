' Writes the form's network data out to a text file, one section per database table or join, all
' through one caller-supplied StreamWriter. Every method except the description writer runs a
' query on the shared OleDb connection con, which must already be open. Each of those methods
' reads the result row by row and closes its reader before returning. Each column value goes on
' its own line, and a null or empty value becomes a blank line, so a value's position inside its
' record is what identifies it. Flat-table sections end every row with an "EOR" line. The OSPF,
' EIGRP and BGP sections end rows with no marker and wrap the first two columns in angle brackets.
Imports System.IO
Imports System.Data.OleDb
Partial Public Class frmciscocp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the OSPF section. The query names 27 columns and no row terminator is written, so
    ''' every joined row takes exactly 27 lines: 2 bracketed and 25 plain. Adding, removing or
    ''' reordering a column in the select list changes that fixed record length.
    ''' </summary>
    Private Sub saveospfrouting_tblinfo(sw As StreamWriter)
        sw.WriteLine("<ospf information>")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        ' The inner join pairs each device row with every interface row whose ref equals its
        ' dev_no. A device with three interfaces therefore yields three records, each repeating
        ' its number and name, and the records come out in osip_index order. A device with no
        ' interface rows is not written.
        cmd = New OleDbCommand("select [" + osdevtble + "].[dev_no],[" + osdevtble + "].[dev_name],[" + osiptbl + "].[nw_protocol],[" + osiptbl + "].[nwnum],[" + osiptbl + "].[int_name],[" + osiptbl + "].[ip],[" + osiptbl + "].[mask],[" + osiptbl + "].[next_hop_devname],[" + osiptbl + "].[next_hop_intname],[" + osiptbl + "].[next_hopip],[" + osiptbl + "].[next_hopmask],[" + osiptbl + "].[metric],[" + osiptbl + "].[int_status], [" + osiptbl + "].[ref],[" + osiptbl + "].[l2_isdn],[" + osiptbl + "].[l2_frame],[" + osiptbl + "].[osip_index],[" + osiptbl + "].[int_area_num],[" + osiptbl + "].[int_area_type],[" + osiptbl + "].[con_to_backbone],[" + osiptbl + "].[nxt_int_area_num],[" + osiptbl + "].[nxt_int_area_type],[" + osiptbl + "].[nxt_con_to_backbone],[" + osiptbl + "].[nat_outside_int],[" + osiptbl + "].[in_acl_num],[" + osiptbl + "].[out_acl_num],[" + osiptbl + "].[nat_inside_int] from " + osdevtble + " inner join " + osiptbl + " on [" + osdevtble + "].[dev_no] = [" + osiptbl + "].[ref] order by [" + osiptbl + "].[osip_index] ", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            ' The first two columns skip the DBNull check used in the loop below, so they must
            ' hold a value that converts to String. dev_no is always non-null here, because rows
            ' with a null join key never match an inner join.
            msg = dr.Item(0)
            msg = "<" + msg + ">"
            sw.WriteLine(msg)
            msg = dr.Item(1)
            msg = "<" + msg + ">"
            sw.WriteLine(msg)
            ' Starts at index 2 because columns 0 and 1 were already written above as bracketed
            ' lines.
            For i = 2 To fcount - 1 Step 1
                msg = ""
                ' A DBNull or empty value is written as an empty line rather than skipped, so the
                ' line count per row stays fixed. For example, a null mask still produces one
                ' blank line in its slot. IIf evaluates both branches, but both are plain reads
                ' here, so nothing extra happens.
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    ' Non-string values such as numbers or booleans go through Visual Basic's
                    ' implicit conversion to String, so a metric of 10 is written as the line
                    ' "10".
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Writes the EIGRP section using the same bracketed-first-two-columns layout as OSPF. The
    ''' query uses SELECT *, so each record's length equals the combined column count of both joined
    ''' tables in their schema order. Changing either table's design changes the record length, and
    ''' the join key values appear once from each table.
    ''' </summary>
    Private Sub save_eigrproutingtblinfo(sw As StreamWriter)
        sw.WriteLine("<eigrp information>")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String

        ' Rows are ordered by eiip_index, and device rows with no matching interface row are
        ' dropped by the inner join.
        cmd = New OleDbCommand("SELECT * FROM " + eidevtble + " INNER JOIN " + eiiptbl + " ON [" + eidevtble + "].[dev_no]=[" + eiiptbl + "].[ref] order by [" + eiiptbl + "].[eiip_index] ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            ' Column 0 and column 1 come from the device table, which is listed first in the join,
            ' and must not be DBNull.
            msg = dr.Item(0)
            msg = "<" + msg + ">"
            sw.WriteLine(msg)
            msg = dr.Item(1)
            msg = "<" + msg + ">"
            sw.WriteLine(msg)
            ' Every remaining joined column, including the repeated ref key, is written one per
            ' line with nulls blanked.
            For i = 2 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Writes the header and then the net_des text as a single WriteLine. A description containing
    ''' line breaks will span several lines, and a Nothing value produces just an empty line.
    ''' </summary>
    Private Sub save_networkdescription(sw As StreamWriter)

        sw.WriteLine("<description>")
        sw.WriteLine(net_des)
    End Sub
    ''' <summary>
    ''' Writes every column of vlan_info starting at index 0, one per line, followed by "EOR" for
    ''' each row. An empty table leaves only the header line.
    ''' </summary>
    Private Sub save_vlaninfotofile(sw As StreamWriter)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String = ""
        sw.WriteLine("<vlan information>")
        cmd = New OleDbCommand("SELECT * FROM  vlan_info ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            ' Unlike the routing sections, no column gets brackets, so the section is positional
            ' plus the row terminator.
            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            ' "EOR" closes each row, so records can be split without knowing the column count. A
            ' column whose text is exactly "EOR" would be indistinguishable from the marker.
            sw.WriteLine("EOR")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Dumps mac_addr in the flat layout: one line per column, nulls as blank lines, "EOR" after
    ''' each row.
    ''' </summary>
    Private Sub save_macaddtofile(sw As StreamWriter)

        sw.WriteLine("<mac information>")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("SELECT * FROM  mac_addr ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Dumps port_security in the same flat layout. Row order is whatever the provider returns,
    ''' since the query has no ORDER BY.
    ''' </summary>
    Private Sub save_portsecuritytblinfo(sw As StreamWriter)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        sw.WriteLine("<port security>")
        cmd = New OleDbCommand("SELECT * FROM  port_security ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' The header "framemap" has no angle brackets, unlike the earlier section headers. The table
    ''' name comes from the shared field frmaptble, and rows follow the flat layout with "EOR".
    ''' </summary>
    Private Sub save_frame_maptblinfo(sw As StreamWriter)
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        sw.WriteLine("framemap")
        cmd = New OleDbCommand("SELECT * FROM  " + frmaptble + " ", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Dumps int_device in the flat layout under the header "intdevice".
    ''' </summary>
    Private Sub save_int_deviceinfotofile(sw As StreamWriter)
        sw.WriteLine("intdevice")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("SELECT * FROM  int_device ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Dumps int_det in the flat layout under the header "intdet".
    ''' </summary>
    Private Sub save_intdetinfotofile(sw As StreamWriter)
        sw.WriteLine("intdet")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("SELECT * FROM  int_det ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Reads the same device table used by the OSPF join, this time unjoined, so each device
    ''' appears once here and once per interface in the OSPF section. Rows end with "EOR".
    ''' </summary>
    Private Sub save_virtuallinktofile(sw As StreamWriter)
        sw.WriteLine("virtual link")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        ' osdevtble is concatenated without brackets here, whereas the OSPF query brackets it. A
        ' table name containing spaces would work there but fail in this query.
        cmd = New OleDbCommand("SELECT * FROM   " + osdevtble + " ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps the table named by tbl_nat_dev in the flat layout under "nat device".
    ''' </summary>
    Private Sub save_NATdevtblinfotofile(sw As StreamWriter)
        sw.WriteLine("nat device")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("SELECT * FROM " + tbl_nat_dev + " ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps the table named by tbl_nat_inout in the flat layout under "nat mapping".
    ''' </summary>
    Private Sub save_NATmaptblinfotofile(sw As StreamWriter)
        sw.WriteLine("nat mapping")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String

        cmd = New OleDbCommand("SELECT * FROM " + tbl_nat_inout + " ", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps access_list in the flat layout. Every column, key columns included, is written in
    ''' schema order.
    ''' </summary>
    Private Sub save_accesslisttblinfo(sw As StreamWriter)
        sw.WriteLine("Access list")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("SELECT * FROM access_list", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Dumps Ext_Aclist in the flat layout under "Extended Access list".
    ''' </summary>
    Private Sub save_extaccesslisttblinfo(sw As StreamWriter)
        sw.WriteLine("Extended Access list")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("SELECT * FROM Ext_Aclist", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps Namd_Aclist in the flat layout. Its detail rows are written separately by the next
    ''' method, so both sections are needed to rebuild a named list.
    ''' </summary>
    Private Sub save_namedacllist(sw As StreamWriter)
        sw.WriteLine("Named acl")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("SELECT * FROM Namd_Aclist", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub

    ''' <summary>
    ''' Dumps Namd_Aclist_Det in the flat layout under "Named acl det".
    ''' </summary>
    Private Sub save_namedacllistdet(sw As StreamWriter)
        sw.WriteLine("Named acl det")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("SELECT * FROM Namd_Aclist_Det", con)

        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Reads the ARP table even though the header reads "MAC-Address Information". The output still
    ''' follows the flat layout with "EOR" per row.
    ''' </summary>
    Private Sub save_arptbl_macaddtofile(sw As StreamWriter)
        sw.WriteLine("MAC-Address Information")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("select * from ARP", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub

    ''' <summary>
    ''' Dumps IPV_Info in the flat layout under "IPV6-Information".
    ''' </summary>
    Private Sub save_ipv6tblinfotofile(sw As StreamWriter)
        sw.WriteLine("IPV6-Information")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("select * from IPV_Info", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Dumps dhcp_info_tbl in the flat layout under "DHCP-Information".
    ''' </summary>
    Private Sub save_dhcptblinfotofile(sw As StreamWriter)
        sw.WriteLine("DHCP-Information")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("select * from dhcp_info_tbl", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub

    ''' <summary>
    ''' Writes the BGP section in the joined layout: two bracketed device columns, then the rest of
    ''' the SELECT * columns, with no row terminator. The record length therefore equals both
    ''' tables' combined column count.
    ''' </summary>
    Private Sub save_bgptblinfotofile(sw As StreamWriter)
        sw.WriteLine("<bgp information>")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        ' Ordering by ref groups all rows of one device together. Order among a single device's
        ' rows is not fixed by the query.
        cmd = New OleDbCommand("SELECT * FROM " + bgpdevtbl + " INNER JOIN " + bgpiptbl + " ON [" + bgpdevtbl + "].[dev_no]=[" + bgpiptbl + "].[ref] order by [" + bgpiptbl + "].[ref] ", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            ' The leading device columns must not be DBNull, because they go through the String
            ' conversion without the null check.
            msg = dr.Item(0)
            msg = "<" + msg + ">"
            sw.WriteLine(msg)
            msg = dr.Item(1)
            msg = "<" + msg + ">"
            sw.WriteLine(msg)
            ' The remaining columns are written from index 2 onward, so nothing is emitted twice
            ' within one record.
            For i = 2 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Dumps bgp_negtbl in the flat layout under "BGPneg-Information".
    ''' </summary>
    Private Sub save_bgpnegtblinfotofile(sw As StreamWriter)
        sw.WriteLine("BGPneg-Information")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("select * from bgp_negtbl", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Dumps redist_tbl in the flat layout under "route_redist_information". An empty table still
    ''' writes the header, so the section marker is present even when there are no rows.
    ''' </summary>
    Private Sub save_routeredist_tblinfotofile(sw As StreamWriter)
        sw.WriteLine("route_redist_information")
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fcount, i As Integer
        Dim msg As String
        cmd = New OleDbCommand("select * from redist_tbl", con)
        dr = cmd.ExecuteReader()
        While dr.Read()
            fcount = dr.FieldCount
            i = 0

            For i = 0 To fcount - 1 Step 1
                msg = ""
                If CStr(IIf(IsDBNull(dr.Item(i)), "", dr.Item(i))) <> "" Then
                    msg = dr.Item(i)
                End If
                sw.WriteLine(msg)
            Next
            sw.WriteLine("EOR")
        End While
        dr.Close()

    End Sub
End Class
