' Acts on clicks in the device task tree: most nodes open a task window for the current device,
' and a few save the configuration to a text file, load an exported file, or send a save command
' to the device. Loading an exported file runs a fixed series of table-rebuilding steps while a
' progress bar advances. Saving hands one StreamWriter to a series of routines, so the order of
' those calls sets the order of sections in the file. All database work goes through the shared
' OleDb connection con and builds SQL from form-level table-name fields such as riptbl,
' rvblestble, rdevtble, bgpdevtbl and bgpiptbl. Two of those fields fall back to default names
' when they are empty.
Imports System.IO
Imports System.Data.OleDb

Partial Public Class frmciscocp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads every row of the riptbl table. For each row it looks up the device name and host name
    ''' from the reference in column 11, then resolves the interface type from column 3. A type of
    ''' "UA" becomes "Not Set", or becomes the DHCP address when column 2 names an Ethernet
    ''' interface.
    ''' </summary>
    Private Sub fetchdevice_detailsincommunity()

        Dim counter As Integer = 0
        Dim intrefid As Integer
        Dim strhostname As String = ""
        Dim strdevname As String = ""
        Dim ripiftype As String = ""
        Dim rip_ipadd As String = ""
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        ' An empty table name falls back to the default route_ip table.
        If riptbl = "" Then
            riptbl = "route_ip"
        End If
        Dim indxno As Integer = functoret_devindex()
        cmd = New OleDbCommand("select * from " & riptbl, con)
        dr = cmd.ExecuteReader
        While dr.Read
            ' CInt throws if column 11 is DBNull, and the reader is then left open.
            intrefid = CInt(dr(11))
            strdevname = fetch_devname(intrefid)
            ripiftype = CStr(dr(3))
            rip_ipadd = CStr(dr(2))
            strhostname = fetchhostname(intrefid)
            ' The Ethernet test is case-insensitive and matches any value containing "ETHERNET",
            ' so FastEthernet0/0 passes on the first test alone.
            If ripiftype = "UA" Then
                ripiftype = "Not Set"
                'if the interface is an ethernet interface
                If InStr(UCase(rip_ipadd), "ETHERNET") > 0 _
                Or InStr(UCase(rip_ipadd), "FASTETHERNET") > 0 Then
                    'fetching the ipaddress of the dhcp
                    ripiftype = fnd_dhcp_add(rip_ipadd, strdevname)
                    ' fnd_dhcp_add can itself return "UA", which gets the same "Not Set" mapping.
                    If ripiftype = "UA" Then
                        ripiftype = "Not Set"
                    End If
                End If
            End If
            counter = counter + 1
        End While
        dr.Close()

    End Sub
    ''' <summary>
    ''' Fills cbocomumember with the HostName value of each device column in rvblestble, then sets
    ''' its text to the host name in the column named by deviceused.
    ''' </summary>
    Private Sub filldevin_combobox()

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fieldcount As Integer = 0
        Dim looper As Integer = 0
        Dim dt As New DataTable

        Dim strdev_no As String = ""
        ' An empty table name falls back to the routervariables layout, which changes which
        ' columns are device columns below.
        If rvblestble = "" Then
            rvblestble = "routervariables"
        End If
        cbocomumember.Items.Clear()
        cmd = New OleDbCommand("select * from " & rvblestble & " where Config_Variable = 'HostName'", con)
        dr = cmd.ExecuteReader()
        ' Only the first HostName row is read; if there is none, reading a column below throws.
        dr.Read()
        fieldcount = dr.FieldCount()

        ' In the routervariables layout every column after column 0 is a device, so fieldcount 5
        ' lists columns 1 to 4. In the other layout devices sit in every second column from 2, so
        ' fieldcount 7 lists columns 2, 4 and 6.
        If rvblestble = "routervariables" Then
            For looper = 1 To fieldcount - 1
                cbocomumember.Items.Add(dr(looper))
            Next
        Else

            For looper = 2 To fieldcount - 1 Step 2
                cbocomumember.Items.Add(dr(looper))
            Next
        End If
        dr.Close()
        Dim da As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        da.Fill(dt)
        ' The column name is compared with deviceused ignoring case, and only the first row is
        ' examined because the outer loop exits after one pass. If no column matches, strdev_no
        ' stays empty and the combo text is cleared.
        For Each row As DataRow In dt.Rows
            For Each col As DataColumn In dt.Columns
                If StrComp(col.ColumnName, deviceused, CompareMethod.Text) = 0 Then
                    strdev_no = row(col)
                    Exit For
                End If

            Next
            Exit For

        Next
        dt.Rows.Clear()
        cbocomumember.Text = strdev_no
    End Sub

    ''' <summary>
    ''' Returns column 1 of the rdevtble row whose dev_no equals intrefid, or an empty string when
    ''' no row matches.
    ''' </summary>
    Private Function fetch_devname(ByVal intrefid As Integer) As String

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim strdevname As String = ""

        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_no = " & intrefid, con)
        dr = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            strdevname = CStr(dr(1))
        End If
        dr.Close()
        fetch_devname = strdevname
    End Function

    Private Sub procto_readfromafile()

        Dim cnt As Integer

        If UBound(strmanageip, 1) > 0 Then
            For cnt = 0 To UBound(strmanageip, 1) - 1
            Next


        End If

    End Sub

    ''' <summary>
    ''' The node text is trimmed and then compared exactly, case included, against each branch; text
    ''' that matches no branch does nothing beyond the two lookups below.
    ''' </summary>
    Private Sub trdevconf_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trdevconf.NodeMouseClick
        Dim strline As String = ""

        strline = Trim(e.Node.Text)

        'fetch the host name
        fetchhostnameforthe_device()
        ' Both lookups run before any branch, so every window opened below starts with the host
        ' name and device index of the device now selected.
        fetchdeviceindexfromtable()

        If strline = "Interface and Connections" Then
            ' Each window-opening branch sets blnisfrunning and disables the tree and
            ' butconfigure, so no second task can be started from this form until something
            ' re-enables them.
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frm As New frminterfacesandconnections

            frm.Show()

        ElseIf strline = "Static Routing" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmrouting As New frmrouting
            frmrouting.Show()
        ElseIf strline = "Dynamic Routing" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmrouting As New frmdynamicrouting
            frmrouting.Show()
        ElseIf strline = "Ping and Traceroute" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmcmds As New frmtestconnectivity
            frmcmds.Show()
        ElseIf strline = "IOS show commands" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmcmds As New frmiosshowcommands
            frmcmds.Show()
        ElseIf strline = "Router Options" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            ' Five nodes (Router Options, User Accounts/View, VTY, ACL Editor and MPLS) open the
            ' same frmadditionaltask class, each passing its own short string to the constructor.
            Dim frmtsks As New frmadditionaltask("ro")
            frmtsks.Show()
        ElseIf strline = "User Accounts/View" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmtsks As New frmadditionaltask("ua")
            frmtsks.Show()
        ElseIf strline = "VTY" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmtsks As New frmadditionaltask("vty")
            frmtsks.Show()

        ElseIf strline = "DHCP Pools" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmdhcp As New frmdhcppools
            frmdhcp.Show()

        ElseIf strline = "DHCP Bindings" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmdhcp As New frmdhcpbindings
            frmdhcp.Show()

        ElseIf strline = "Save Running config to PC" Then
            ' This branch leaves the tree enabled. It puts the command text and the expected "#"
            ' prompt in shared fields before multicmdlevelcheck2 runs, then passes the same
            ' command to checkfor_useranswers after the message box.
            query_rec = "copy running-config startup-config"
            prompt = "#"
            multicmdlevelcheck2()
            MsgBox("Configuration has been saved to NVRAM", vbOKOnly, "CYDEVEX")
            checkfor_useranswers("copy running-config startup-config")
            ' As after Open Exported File: Mono does not activate this window again after the
            ' message box, and Activated moves the lab progress.
            frmciscocp_Activated(Me, EventArgs.Empty)
        ElseIf strline = "ACL Editor" Then

            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmtsks As New frmadditionaltask("acl")
            frmtsks.Show()

        ElseIf strline = "MPLS" Then

            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmtsks As New frmadditionaltask("mpls")
            frmtsks.Show()
        ElseIf strline = "Default Routing" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False
            ' interfacetype_wizard and strcmddeldet are cleared before the default route window opens.
            interfacetype_wizard = ""
            strcmddeldet = ""
            Dim frmdefaultroute As New frmdefaultroute
            frmdefaultroute.Show()

        ElseIf strline = "Frame-Relay Configuration" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmdefaultroute As New frmframerelayconf
            frmdefaultroute.Show()

        ElseIf strline = "Save Configuration" Then
            ' Saving and loading a .con file run inline without disabling the tree or setting
            ' blnisfrunning.
            procto_saveconfig()

        ElseIf strline = "Load Configuration" Then
            procto_loadconfig()

        ElseIf strline = "Basic NAT" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmdefaultroute As New frmNATConfiguration
            frmdefaultroute.Show()

        ElseIf strline = "Switch Fundamentals" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmswitch As New frmswitchfundamentals
            frmswitch.Show()

        ElseIf strline = "STP" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmstp As New frmstpconfiguration
            frmstp.Show()
        ElseIf strline = "VLAN Database" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmvlan As New frmvlanconfiguration
            frmvlan.Show()

        ElseIf strline = "Route Redistribution" Then
            blnisfrunning = True
            trdevconf.Enabled = False

            butconfigure.Enabled = False

            Dim frmrr As New frmrouteredistribution
            frmrr.Show()

        ElseIf strline = "Open Exported File" Then

            procto_expfilename()

        ElseIf strline = "IPV6 Configuration" Then
            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim frmipv6 As New frmipv6configuration
            frmipv6.Show()
        ElseIf strline = "RIP" Then
            ' The RIP, EIGRP and OSPF nodes open the IPv6 configuration windows for those
            ' protocols.
            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim frmipv6rip As New frmipv6ripconfiguration
            frmipv6rip.Show()
        ElseIf strline = "EIGRP" Then
            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim frmipv6eigrp As New frmipv6eigrpconfiguration
            frmipv6eigrp.Show()
        ElseIf strline = "OSPF" Then
            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim frmipv6ospf As New frmipv6ospfconfiguration
            frmipv6ospf.Show()
        ElseIf strline = "HSRP" Then
            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim frmhsrp As New Frmhsrpconfiguration
            frmhsrp.Show()
        ElseIf strline = "Site-to-Site VPN" Then
            blnisfrunning = True
            trdevconf.Enabled = False
            butconfigure.Enabled = False
            Dim frmvpnwizard As New frmvpnwizard1
            frmvpnwizard.Show()
        End If


    End Sub

    ''' <summary>
    ''' Loads an exported file chosen by the user into the working tables. It records the path in
    ''' current_configfile, clears and refills the tables, reads several sections from the file, and
    ''' then builds derived tables such as the ARP and BGP ones.
    ''' </summary>
    Private Sub procto_expfilename()
        Dim linecount As Integer
        Dim strfilename As String = ""
        linecount = 10
        'open a dialog box to choose the exported file

        strfilename = fetch_exported_filename()
        ' A cancelled dialog returns an empty name, so nothing is loaded and the progress bar
        ' never appears.
        If Not strfilename = "" Then
            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ' The bar starts at 10 and gains 10 after each of the 19 steps, ending at 200 of the
            ' 300 maximum before it is hidden.
            ProgressBar1.Maximum = 300
            ProgressBar1.Value = linecount

            current_configfile = strfilename
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            ' Later steps depend on the table-name fields; for example, addbgp_iptableinfo builds
            ' its SQL from rdevtble, riptbl, bgpdevtbl and bgpiptbl.
            assigntblnameto_variable()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            clearthetable_entries()
            linecount = linecount + 10
            ProgressBar1.Value = linecount

            insertinto_routervariablestable()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            delcolumn()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            ' openfile and device_id_populate run before the steps that re-read sections such as
            ' descriptions, subinterfaces, coordinates and connection types from the same path.
            openfile(strfilename)
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            device_id_populate()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            fetch_netdesfromfile(strfilename)
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            subint_fromfile(strfilename)
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            devcoordinates_fromfile(strfilename)
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            devconntype_fromfile(strfilename)
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            fetch_netdgmpathfromlabpath(strfilename)
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            fetchthedevusedandind()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            updateintstatefor_pc()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            populate_arptable()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            'added for the pc database part
            rempcswitchfrom_inttbl()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            fetchdatafrom_ethiplisttable()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            add_sw_riplist()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            addbgp_iptableinfo()
            linecount = linecount + 10
            ProgressBar1.Value = linecount
            ' After a load these shared output fields go back to fixed values, the local path is
            ' cleared, and gblnopenexp is set True.
            outputdisp = False
            buffer1 = ""
            response = "nill"
            moredisp = False
            strfilename = ""
            gblnopenexp = True
            ProgressBar1.Visible = False
            ' Windows activates this window again when the file dialog closes, and Activated lists
            ' the loaded network's members; Mono does not, so it runs here.
            frmciscocp_Activated(Me, EventArgs.Empty)
        End If

    End Sub

    ''' <summary>
    ''' Copies columns 0 and 1 of every rdevtble row into bgpdevtbl as dev_no and dev_name. It then
    ''' copies, for each device, its riptbl rows (matched by ref = dev_no) into bgpiptbl. Rows are
    ''' only appended here, so running it twice over the same data inserts every row twice.
    ''' </summary>
    Private Sub addbgp_iptableinfo()

        Dim strdevname As String
        Dim strip_add As String
        Dim strmask_add As String
        Dim strnext_hop_devname As String
        Dim strnext_hop_intname As String
        Dim strnext_hopip As String
        Dim strnext_hopmask As String
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim dr2 As OleDbDataReader
        Dim intref As Integer

        cmd = New OleDbCommand("select * from " & rdevtble, con)
        dr = cmd.ExecuteReader
        While dr.Read()
            ' The insert runs on con while dr is still open on the same connection.
            cmd = New OleDbCommand("insert into " & bgpdevtbl & " (" & _
                   "dev_no," & _
                   "dev_name) values(?,?)", con)
            ' OleDb matches "?" parameters by position, so the AddWithValue calls must follow the
            ' order of the column list.
            cmd.Parameters.AddWithValue("?", dr(0))
            cmd.Parameters.AddWithValue("?", dr(1).ToString())
            cmd.ExecuteNonQuery()
        End While
        dr.Close()
        cmd = New OleDbCommand("SELECT * from " & rdevtble, con)
        dr = cmd.ExecuteReader()
        ' The Finally blocks close both readers even when a CStr conversion throws on a DBNull
        ' column.
        Try
        While dr.Read
            intref = CInt(dr(0))
            ' The device number is concatenated straight into the WHERE clause, so ref must be
            ' numeric.
            cmd = New OleDbCommand("select int_name,ip,mask,next_hop_devname,next_hop_intname,next_hopip,next_hopmask from " & riptbl & " where ref=" & intref, con)
            dr2 = cmd.ExecuteReader
            Try
            While dr2.Read()

                strdevname = CStr(dr2(0))
                strip_add = CStr(dr2(1))
                strmask_add = CStr(dr2(2))
                strnext_hop_devname = CStr(dr2(3))
                strnext_hop_intname = CStr(dr2(4))
                strnext_hopip = CStr(dr2(5))
                strnext_hopmask = CStr(dr2(6))


                ' The seven selected columns are written in select order. ip, mask and the
                ' next-hop fields move to ip_add, mask_add and the same next-hop names, and intref
                ' fills ref last.
                cmd = New OleDbCommand("insert into " & bgpiptbl & " (int_name,ip_add,mask_add,next_hop_devname,next_hop_intname,next_hopip,next_hopmask,ref) values(?,?,?,?,?,?,?,?)", con)
                cmd.Parameters.AddWithValue("?", strdevname)
                cmd.Parameters.AddWithValue("?", strip_add)
                cmd.Parameters.AddWithValue("?", strmask_add)
                cmd.Parameters.AddWithValue("?", strnext_hop_devname)
                cmd.Parameters.AddWithValue("?", strnext_hop_intname)
                cmd.Parameters.AddWithValue("?", strnext_hopip)
                cmd.Parameters.AddWithValue("?", strnext_hopmask)
                cmd.Parameters.AddWithValue("?", intref)
                cmd.ExecuteNonQuery()
            End While
            Finally
            dr2.Close()
            End Try
        End While
        Finally
        dr.Close()
        End Try


    End Sub
    ''' <summary>
    ''' Returns the full path picked in an .exp-only open dialog that starts in the user_conf folder
    ''' under gstrpath, or an empty string if the user cancels.
    ''' </summary>
    Private Function fetch_exported_filename() As String

        Dim ofd As New OpenFileDialog
        Dim strexpfilename As String = ""

        ofd.Title = "Open Exported File"
        ofd.Filter = "Exported files (*.exp)|*.exp"
        ofd.DefaultExt = ".exp"
        ofd.InitialDirectory = gstrpath + "/user_conf/"
        If ofd.ShowDialog() = DialogResult.OK Then
            strexpfilename = ofd.FileName
        End If
        fetch_exported_filename = strexpfilename

    End Function

    ''' <summary>
    ''' Writes the whole configuration to a .con text file as consecutive sections, starting with
    ''' device variables, diagram path and routing tables and ending with coordinates, MPLS and NAT
    ''' pool data.
    ''' </summary>
    Private Sub procto_saveconfig()

        Dim sfd As New SaveFileDialog
        Dim fs As System.IO.Stream

        sfd.Title = "Save Config As"
        sfd.Filter = "conf files (*.con)|*.con"
        sfd.FilterIndex = 1
        sfd.InitialDirectory = gstrpath + "/user_guiconf/"
        If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            fs = sfd.OpenFile()
            ' The writer is only created when the dialog returned a stream.
            If Not fs Is Nothing Then

                Using sw As New StreamWriter(fs) 'Point to the file you have to write to

                    'saving the device variables and the table details here
                    save_deviceinfotofile(sw)
                    save_netdgmpath(sw)
                    Saveriprouting_tblinfo(sw)
                    saveospfrouting_tblinfo(sw)
                    save_eigrproutingtblinfo(sw)
                    save_networkdescription(sw)
                    save_vlaninfotofile(sw)
                    save_macaddtofile(sw)
                    save_portsecuritytblinfo(sw)
                    save_frame_maptblinfo(sw)
                    save_int_deviceinfotofile(sw)
                    save_intdetinfotofile(sw)
                    save_virtuallinktofile(sw)
                    save_NATdevtblinfotofile(sw)
                    save_NATmaptblinfotofile(sw)
                    save_accesslisttblinfo(sw)
                    save_extaccesslisttblinfo(sw)
                    save_namedacllist(sw)
                    save_namedacllistdet(sw)
                    save_arptbl_macaddtofile(sw)
                    save_ipv6tblinfotofile(sw)
                    save_dhcptblinfotofile(sw)
                    save_bgptblinfotofile(sw)
                    save_bgpnegtblinfotofile(sw)
                    save_routeredist_tblinfotofile(sw)
                    save_devcoordinfotofile(sw)
                    save_eigrpasnumtofile(sw)
                    save_devconntypetofile(sw)
                    save_imagecoordinatestofile(sw)
                    save_mplsdet_tofile(sw)
                    save_natpooltblinfotofile(sw)

                    ' Closing the writer flushes its buffered text to the file before the Using
                    ' block disposes it.
                    sw.Close()
                    fs.Close()
                End Using
                ' The confirmation appears only if every save routine returned without throwing.
                MsgBox("Configuration saved")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the number of columns in rvblestble. The count comes from the reader's schema, so it
    ''' does not depend on which row is read.
    ''' </summary>
    Private Function functo_retfieldcntfrom_routervariablestable() As Integer

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim fieldcnt As Integer

        cmd = New OleDbCommand("select * from " & rvblestble & "", con)
        dr = cmd.ExecuteReader()
        dr.Read()
        fieldcnt = dr.FieldCount()
        dr.Close()
        functo_retfieldcntfrom_routervariablestable = fieldcnt
    End Function
    ''' <summary>
    ''' For each device column of rvblestble, using the same two column layouts as
    ''' filldevin_combobox, writes a block to the file. The block is "&lt;id&gt;" (column 1 of the
    ''' device row whose Device_Name equals the column name, or empty if none), then "[column
    ''' name]", then one "column0:value" line for every row of the table.
    ''' </summary>
    Private Sub save_deviceinfotofile(ByVal sw As StreamWriter)

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim dr1 As OleDbDataReader
        Dim sline As String
        Dim cnt As Integer
        Dim fieldcount As Integer
        Dim colname As String
        Dim deviceidname As String = ""


        fieldcount = functo_retfieldcntfrom_routervariablestable()
        cnt = 1
        If rvblestble = "routervariables" Then
            For cnt = 1 To fieldcount - 1
                deviceidname = ""
                ' A fresh reader on the whole table is opened for each device column only to read
                ' that column's name.
                cmd = New OleDbCommand("select * from " & rvblestble & "", con)
                dr = cmd.ExecuteReader
                dr.Read()
                colname = dr.GetName(cnt)
                cmd = New OleDbCommand("select * from device where Device_Name = ? ", con)
                cmd.Parameters.AddWithValue("?", colname)
                dr1 = cmd.ExecuteReader()
                If dr1.HasRows Then
                    dr1.Read()
                    deviceidname = CStr(dr1(1))
                End If
                dr1.Close()
                sline = "<" & deviceidname & ">"
                sw.WriteLine(sline)
                sline = "[" & dr.GetName(cnt) & "]"
                sw.WriteLine(sline)
                ' The first reader is closed before the table is read again from the first row to
                ' list every variable of this device column.
                dr.Close()
                cmd = New OleDbCommand("select * from " & rvblestble & "", con)
                dr = cmd.ExecuteReader
                While dr.Read()
                    sline = dr(0) & ":" & dr(cnt)
                    'writeto file
                    sw.WriteLine(sline)
                End While
                dr.Close()
            Next
        Else

            ' In the non-routervariables layout, fieldcount 7 writes blocks for columns 2, 4 and 6
            ' only.
            For cnt = 2 To fieldcount - 1 Step 2
                deviceidname = ""
                cmd = New OleDbCommand("select * from " & rvblestble & "", con)
                dr = cmd.ExecuteReader
                dr.Read()
                colname = dr.GetName(cnt)
                cmd = New OleDbCommand("select * from device where Device_Name = ? ", con)
                cmd.Parameters.AddWithValue("?", colname)
                dr1 = cmd.ExecuteReader()
                If dr1.HasRows Then
                    dr1.Read()
                    deviceidname = CStr(dr1(1))
                End If
                dr1.Close()
                sline = "<" & deviceidname & ">"
                sw.WriteLine(sline)
                sline = "[" & dr.GetName(cnt) & "]"
                sw.WriteLine(sline)
                dr.Close()
                cmd = New OleDbCommand("select * from " & rvblestble & "", con)
                dr = cmd.ExecuteReader
                While dr.Read()
                    sline = dr(0) & ":" & dr(cnt)
                    'writeto file
                    sw.WriteLine(sline)
                End While
                dr.Close()
            Next

        End If

    End Sub
    ''' <summary>
    ''' Writes the diagram path as a single line with a "netpath:" prefix.
    ''' </summary>
    Private Sub save_netdgmpath(ByVal sw As StreamWriter)

        sw.WriteLine("netpath:" & ndgmpath)


    End Sub
    ''' <summary>
    ''' Writes a "&lt;routing information&gt;" header, then one record per riptbl row joined to its
    ''' rdevtble device and ordered by rip_index. Columns 0 and 1 are each written in angle brackets
    ''' on their own line, and every later column goes on its own line.
    ''' </summary>
    Private Sub Saveriprouting_tblinfo(ByVal sw As StreamWriter)

        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim rjoin_tblcount As Integer
        Dim rjoincntr As Integer
        Dim sline As String

        sw.WriteLine("<routing information>")
        ' SELECT * over the join returns the rdevtble columns first and then the riptbl columns,
        ' so the column positions below depend on both table layouts.
        cmd = New OleDbCommand("SELECT * FROM " & rdevtble & " INNER JOIN " & riptbl & " ON [" & rdevtble & "].[dev_no]=[" & riptbl & "].[ref] order by [" & riptbl & "].[rip_index] ", con)

        dr = cmd.ExecuteReader
        While dr.Read()

            rjoin_tblcount = dr.FieldCount()
            rjoincntr = 0
            'devname
            sline = dr(0)
            sline = "<" & sline & ">"
            sw.WriteLine(sline)
            'interface type
            sline = dr(1)
            sline = "<" & sline & ">"
            sw.WriteLine(sline)

            'fetching the fields and writing them to the file.
            For rjoincntr = 2 To rjoin_tblcount - 1

                sline = ""
                ' An empty string is written as a blank line, but CStr throws on a DBNull column
                ' before the test is made.
                If Not CStr(dr(rjoincntr)) = "" Then
                    sline = CStr(dr(rjoincntr))
                End If
                sw.WriteLine(sline)


            Next

        End While
        dr.Close()
    End Sub

End Class
