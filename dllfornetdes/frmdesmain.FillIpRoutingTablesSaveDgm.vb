' Fills the route, OSPF, EIGRP, BGP and ARP tables and the per-device configdata columns from the
' designed network's ip and sub_int_det rows. It also places interface labels on the diagram and
' saves the design to a .dgm file. All database work runs through the shared connection con, one
' command per statement, often while an outer reader on the same connection is still open. delcol
' rebuilds configdata from config_template and empties the routing tables. The fill routines only
' append rows, so rows from an earlier fill remain unless delcol has cleared them first. Label
' positions are written back to ip.label_x and ip.label_y.
Imports System.Data.OleDb
Imports System.IO
Imports Microsoft.VisualBasic.PowerPacks

Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes one row into each of route_ip, ospf_ip, eigrp_ip and bgp_ip for every sub-interface
    ''' joined to its parent ip row. The local interface name is the parent interface type plus '.'
    ''' plus the sub-interface number. The next hop is the far device with its sub-interface name,
    ''' built the same way.
    ''' </summary>
    Private Sub save_subintdettotbl()
        Dim rsiprefsubintdet As OleDbCommand
        Dim rsiprefsubintdet_today As OleDbDataReader
        Dim rsroutedev As OleDbCommand
        Dim rsroutedev_today As OleDbDataReader
        Dim strnxthop As String
        Dim intrefnum As Integer
        Dim strinterface As String
        Dim nextinterface As String

        ' The reader indexes below depend on this column order: 0 hostname, 1 interfacetype, 2
        ' sun_int_num, 3 todevice, 4 tointerface, 5 to_sub_int_num.
        rsiprefsubintdet = New OleDbCommand("SELECT [ip].[hostname],[ip].[interfacetype],[sub_int_det].[sun_int_num],[sub_int_det].[todevice],[sub_int_det].[tointerface],[sub_int_det].[to_sub_int_num] FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] ", con)
        rsiprefsubintdet_today = rsiprefsubintdet.ExecuteReader
        Do While rsiprefsubintdet_today.Read

            rsroutedev = New OleDbCommand("select * from rout_dev where dev_name = ? ", con)
            rsroutedev.Parameters.AddWithValue("@dev_name", rsiprefsubintdet_today(0))
            rsroutedev_today = rsroutedev.ExecuteReader
            ' The first rout_dev column becomes the reference number. When no rout_dev row has
            ' this hostname, intrefnum keeps the value from the previous row, or 0 on the first
            ' row.
            If rsroutedev_today.HasRows Then
                rsroutedev_today.Read()
                intrefnum = rsroutedev_today(0)
            End If
            rsroutedev_today.Close()


            ' Example: interfacetype 'Fa0/1' with sub-interface 20 gives 'Fa0/1.20'. The far side
            ' is built the same way from tointerface and to_sub_int_num.
            strinterface = rsiprefsubintdet_today(1) & "." & rsiprefsubintdet_today(2)
            nextinterface = rsiprefsubintdet_today(4) & "." & rsiprefsubintdet_today(5)
            strnxthop = rsiprefsubintdet_today(3)

            ' The reference number is concatenated into the SQL text while the names go in as ?
            ' parameters. OleDb binds parameters by position, not by the @ names, so the
            ' AddWithValue calls must stay in column order.
            rsroutedev = New OleDbCommand("INSERT into route_ip (int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?," & intrefnum & ")", con)
            rsroutedev.Parameters.AddWithValue("@int_name", strinterface)
            rsroutedev.Parameters.AddWithValue("@next_hop_devname", strnxthop)
            rsroutedev.Parameters.AddWithValue("@next_hop_intname", nextinterface)
            rsroutedev.ExecuteNonQuery()

            rsroutedev = New OleDbCommand("INSERT into ospf_ip (int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?," & intrefnum & ")", con)
            rsroutedev.Parameters.AddWithValue("@int_name", strinterface)
            rsroutedev.Parameters.AddWithValue("@next_hop_devname", strnxthop)
            rsroutedev.Parameters.AddWithValue("@next_hop_intname", nextinterface)
            rsroutedev.ExecuteNonQuery()

            rsroutedev = New OleDbCommand("INSERT into eigrp_ip (int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?," & intrefnum & ")", con)
            rsroutedev.Parameters.AddWithValue("@int_name", strinterface)
            rsroutedev.Parameters.AddWithValue("@next_hop_devname", strnxthop)
            rsroutedev.Parameters.AddWithValue("@next_hop_intname", nextinterface)
            rsroutedev.ExecuteNonQuery()

            ' Here bgp_ip takes the same four columns as the other tables, unlike
            ' procto_loadipmaskdet_toiptable, which fills ip_add and mask_add.
            rsroutedev = New OleDbCommand("insert into bgp_ip(int_name,next_hop_devname,next_hop_intname,ref) values(?,?,?," & intrefnum & ")", con)
            rsroutedev.Parameters.AddWithValue("@int_name", strinterface)
            rsroutedev.Parameters.AddWithValue("@next_hop_devname", strnxthop)
            rsroutedev.Parameters.AddWithValue("@next_hop_intname", nextinterface)
            rsroutedev.ExecuteNonQuery()

        Loop
        rsiprefsubintdet_today.Close()

    End Sub

    ''' <summary>
    ''' For each ip row whose todevice is not 'NA', inserts the interface with its address, mask and
    ''' next hop into route_ip, ospf_ip, eigrp_ip and bgp_ip. Interfaces with a real address also
    ''' get a generated MAC in route_ip and an ARP row.
    ''' </summary>
    Private Sub procto_loadipmaskdet_toiptable()

        Dim rsiprefsubintdet As OleDbCommand
        Dim rsiprefsubintdet_today As OleDbDataReader
        Dim rsroutedev As OleDbCommand
        Dim rsroutedev_today As OleDbDataReader

        Dim strque As String
        Dim intrefnum As Integer
        Dim strint As String
        Dim strdevicename As String
        Dim strip As String
        Dim strmask As String
        Dim strnxthop As String
        Dim strnxtint As String
        Dim mac_add As String
        Dim intrefnum_ospf As Integer

        rsiprefsubintdet = New OleDbCommand("select * from ip where todevice <> 'NA' ", con)
        rsiprefsubintdet_today = rsiprefsubintdet.ExecuteReader
        ' intrefnum counts the rows read, so the first row gets 1, the second 2, and so on. The
        ' same number is stored as rip_index, osip_index and eiip_index, so the three tables share
        ' one index per interface.
        intrefnum = 0

        Do While rsiprefsubintdet_today.Read
            intrefnum = intrefnum + 1

            strdevicename = rsiprefsubintdet_today(3)

            rsroutedev = New OleDbCommand("select * from rout_dev where dev_name = ? ", con)
            rsroutedev.Parameters.AddWithValue("@dev_name", strdevicename)
            rsroutedev_today = rsroutedev.ExecuteReader
            ' Read is called without a HasRows check, so a rout_dev row matching column 3 is
            ' required. Reading column 0 with no current row throws.
            rsroutedev_today.Read()
            intrefnum_ospf = rsroutedev_today(0)
            rsroutedev_today.Close()


            strint = rsiprefsubintdet_today(0)
            strip = rsiprefsubintdet_today(1)
            strmask = rsiprefsubintdet_today(2)
            ' The next hop comes from columns 5 and 6 only when column 4 is True and column 5 is
            ' not empty; otherwise both become 'UA'. Empty address and mask also become 'UA',
            ' which later keeps the row out of the MAC update and ARP.
            If rsiprefsubintdet_today(4) = True Then
                If rsiprefsubintdet_today(5) = "" Then
                    strnxthop = "UA"
                    strnxtint = "UA"
                Else
                    strnxthop = rsiprefsubintdet_today(5)
                    strnxtint = rsiprefsubintdet_today(6)
                End If
            Else
                strnxthop = "UA"
                strnxtint = "UA"
            End If

            If strip = "" Then
                strip = "UA"
            End If
            If strmask = "" Then
                strmask = "UA"
            End If
            ' The MAC is this fixed prefix followed by the value CreateMacAddr returns, called
            ' once per row.
            mac_add = "00A0.c914."
            mac_add = mac_add & CreateMacAddr()
            strque = "INSERT into route_ip (int_name,ip,mask,next_hop_devname,next_hop_intname,ref,rip_index) values(?, ?,?,?,?," & intrefnum_ospf & "," & intrefnum & ")  "
            rsroutedev = New OleDbCommand(strque, con)
            rsroutedev.Parameters.AddWithValue("@int_name", strint)
            rsroutedev.Parameters.AddWithValue("@ip", strip)
            rsroutedev.Parameters.AddWithValue("@mask", strmask)
            rsroutedev.Parameters.AddWithValue("@next_hop_devname", strnxthop)
            rsroutedev.Parameters.AddWithValue("@next_hop_intname", strnxtint)
            rsroutedev.ExecuteNonQuery()
            ' The update matches on ip alone, so every route_ip row holding this address,
            ' including rows from earlier runs, gets the new MAC. Skipping 'UA' and 'NA' keeps the
            ' placeholder values from being matched.
            If strip <> "UA" And strip <> "NA" Then
                strque = "update route_ip set mac_addr=? where ip =?"
                rsroutedev = New OleDbCommand(strque, con)
                rsroutedev.Parameters.AddWithValue("@mac_addr", mac_add)
                rsroutedev.Parameters.AddWithValue("@ip", strip)
                rsroutedev.ExecuteNonQuery()

                strque = "insert into ARP (int_name,ip_addr,mac_addr,ref) values(?,?,?," & intrefnum_ospf & ")"
                rsroutedev = New OleDbCommand(strque, con)
                rsroutedev.Parameters.AddWithValue("@int_name", strint)
                rsroutedev.Parameters.AddWithValue("@ip_addr", strip)
                rsroutedev.Parameters.AddWithValue("@mac_addr", mac_add)
                rsroutedev.ExecuteNonQuery()
            End If


            ' ospf_ip and eigrp_ip take the same values as route_ip, each with its own index
            ' column set to intrefnum.
            strque = "INSERT into ospf_ip (int_name,ip,mask,next_hop_devname,next_hop_intname,ref,osip_index) values(?, ?,?,?,?," & intrefnum_ospf & "," & intrefnum & ")"
            rsroutedev = New OleDbCommand(strque, con)
            rsroutedev.Parameters.AddWithValue("@int_name", strint)
            rsroutedev.Parameters.AddWithValue("@ip", strip)
            rsroutedev.Parameters.AddWithValue("@mask", strmask)
            rsroutedev.Parameters.AddWithValue("@next_hop_devname", strnxthop)
            rsroutedev.Parameters.AddWithValue("@next_hop_intname", strnxtint)
            rsroutedev.ExecuteNonQuery()


            strque = "INSERT into eigrp_ip (int_name,ip,mask,next_hop_devname,next_hop_intname,ref,eiip_index) values(?, ?,?,?,?," & intrefnum_ospf & "," & intrefnum & ")  "
            rsroutedev = New OleDbCommand(strque, con)
            rsroutedev.Parameters.AddWithValue("@int_name", strint)
            rsroutedev.Parameters.AddWithValue("@ip", strip)
            rsroutedev.Parameters.AddWithValue("@mask", strmask)
            rsroutedev.Parameters.AddWithValue("@next_hop_devname", strnxthop)
            rsroutedev.Parameters.AddWithValue("@next_hop_intname", strnxtint)
            rsroutedev.ExecuteNonQuery()


            ' bgp_ip names its address columns ip_add and mask_add and has no index column, so
            ' only ref is appended to the SQL.
            strque = "insert into bgp_ip(int_name,ip_add,mask_add,next_hop_devname,next_hop_intname,ref) values(?, ?,?,?,?," & intrefnum_ospf & ")"
            rsroutedev = New OleDbCommand(strque, con)
            rsroutedev.Parameters.AddWithValue("@int_name", strint)
            rsroutedev.Parameters.AddWithValue("@ip_add", strip)
            rsroutedev.Parameters.AddWithValue("@mask_add", strmask)
            rsroutedev.Parameters.AddWithValue("@next_hop_devname", strnxthop)
            rsroutedev.Parameters.AddWithValue("@next_hop_intname", strnxtint)
            rsroutedev.ExecuteNonQuery()

        Loop
        rsiprefsubintdet_today.Close()

    End Sub
    ''' <summary>
    ''' Copies each interface's address and mask into configdata. In that table, rows are keyed by
    ''' Config_Variable and each device has a column named after it.
    ''' </summary>
    Private Sub procto_saveipmaskdet()

        Dim rsiprefsubintdet As OleDbCommand
        Dim rsiprefsubintdet_today As OleDbDataReader
        Dim strque As String
        Dim strdevicename As String
        Dim strip As String
        Dim strmask As String
        Dim strint As String
        Dim stripadd As String
        Dim strmaskadd As String
        rsiprefsubintdet = New OleDbCommand("select * from ip where ipadd <> 'NA'", con)

        rsiprefsubintdet_today = rsiprefsubintdet.ExecuteReader


        Do While rsiprefsubintdet_today.Read

            ' Variable names are built from the interface name: 'Fa0/0' gives 'Fa0/0_ip_address'
            ' and 'Fa0/0_dec_mask'. A configdata row with that exact name must exist, or the
            ' update changes nothing.
            strint = rsiprefsubintdet_today(0)
            stripadd = strint & "_ip_address"
            strmaskadd = strint & "_dec_mask"
            strip = rsiprefsubintdet_today(1)
            strmask = rsiprefsubintdet_today(2)
            strdevicename = rsiprefsubintdet_today(3)


            If strip <> "" Then
                ' The device name becomes the bracketed column name, and that column must exist in
                ' configdata. Any ']' is removed first so the name cannot close the bracket early.
                strque = "UPDATE configdata SET [" & strdevicename.Replace("]", "") & "] = ? where Config_Variable = ? "
                ' Reusing this variable for the update commands leaves the open reader untouched,
                ' since the reader is a separate object.
                rsiprefsubintdet = New OleDbCommand(strque, con)
                rsiprefsubintdet.Parameters.AddWithValue("@value", strip)
                rsiprefsubintdet.Parameters.AddWithValue("@Config_Variable", stripadd)
                rsiprefsubintdet.ExecuteNonQuery()
                strque = "UPDATE configdata SET [" & strdevicename.Replace("]", "") & "] = ? where Config_Variable = ? "
                rsiprefsubintdet = New OleDbCommand(strque, con)
                rsiprefsubintdet.Parameters.AddWithValue("@value", strmask)
                rsiprefsubintdet.Parameters.AddWithValue("@Config_Variable", strmaskadd)
                rsiprefsubintdet.ExecuteNonQuery()
            Else
                strque = "UPDATE configdata SET [" & strdevicename.Replace("]", "") & "] = 'Unassigned' where Config_Variable = ? "
                rsiprefsubintdet = New OleDbCommand(strque, con)
                rsiprefsubintdet.Parameters.AddWithValue("@Config_Variable", stripadd)
                rsiprefsubintdet.ExecuteNonQuery()
                strque = "UPDATE configdata SET [" & strdevicename.Replace("]", "") & "] = 'Unassigned' where Config_Variable = ? "
                rsiprefsubintdet = New OleDbCommand(strque, con)
                rsiprefsubintdet.Parameters.AddWithValue("@Config_Variable", strmaskadd)
                rsiprefsubintdet.ExecuteNonQuery()
            End If

            ' The hostname row is rewritten for each interface of the device; the value is the
            ' same every time.
            strque = "UPDATE configdata SET [" & strdevicename.Replace("]", "") & "] = ? where Config_Variable = 'hostname' "
            rsiprefsubintdet = New OleDbCommand(strque, con)
            rsiprefsubintdet.Parameters.AddWithValue("@value", strdevicename)
            rsiprefsubintdet.ExecuteNonQuery()


        Loop
        rsiprefsubintdet_today.Close()


    End Sub

    ''' <summary>
    ''' Reads devicenames twice: once to count the rows and size the array, then again to fill it,
    ''' so the array length equals the row count.
    ''' </summary>
    Private Function fetch_totalnumof_devices() As String()


        Dim rsdevicenames As OleDbCommand
        Dim rsdevicenames_today As OleDbDataReader
        Dim intnm As Integer
        Dim ds() As String
        rsdevicenames = New OleDbCommand("select hostname from devicenames ", con)
        rsdevicenames_today = rsdevicenames.ExecuteReader

        intnm = 0
        Do While rsdevicenames_today.Read
            intnm = intnm + 1


        Loop

        rsdevicenames_today.Close()
        ' With zero rows this is ReDim ds(-1), which gives an empty array, and the second loop
        ' adds nothing.
        ReDim ds(intnm - 1)
        intnm = 0
        rsdevicenames = New OleDbCommand("select hostname from devicenames ", con)
        rsdevicenames_today = rsdevicenames.ExecuteReader

        Do While rsdevicenames_today.Read

            ds(intnm) = rsdevicenames_today(0)
            intnm = intnm + 1
        Loop
        rsdevicenames_today.Close()
        Return ds

    End Function
    ''' <summary>
    ''' Rebuilds configdata as a copy of the first two columns of config_template, then empties the
    ''' route, protocol and ARP tables so later fills start from no rows.
    ''' </summary>
    Public Sub delcol()
        Dim rsdelcol, rscnfsav As OleDbCommand
        Dim defval, confvar As String
        Dim rsdelcol_today As OleDbDataReader

        ' DROP TABLE throws when configdata does not exist, and then none of the following steps
        ' run.
        rsdelcol = New OleDbCommand("DROP TABLE configdata", con)
        rsdelcol.ExecuteNonQuery()
        ' The recreated table holds only Config_Variable and default1. The per-device columns that
        ' procto_saveipmaskdet writes to are not recreated here.
        rsdelcol = New OleDbCommand("CREATE TABLE configdata (Config_Variable TEXT, default1 MEMO)", con)
        rsdelcol.ExecuteNonQuery()
        rsdelcol = New OleDbCommand("SELECT * FROM config_template", con)
        rsdelcol_today = rsdelcol.ExecuteReader
        Do While rsdelcol_today.Read

            confvar = rsdelcol_today(0)
            defval = rsdelcol_today(1)
            rscnfsav = New OleDbCommand("INSERT INTO configdata  (Config_Variable,default1) VALUES (?,?)", con)
            rscnfsav.Parameters.AddWithValue("@Config_Variable", confvar)
            rscnfsav.Parameters.AddWithValue("@default1", defval)
            rscnfsav.ExecuteNonQuery()

        Loop
        rsdelcol_today.Close()
        ' DELETE * is the Access form of delete-all: the tables stay and their rows are removed.
        rsdelcol = New OleDbCommand("DELETE * from rout_dev", con)
        rsdelcol.ExecuteNonQuery()
        rsdelcol = New OleDbCommand("DELETE * from route_ip", con)
        rsdelcol.ExecuteNonQuery()
        rsdelcol = New OleDbCommand("delete * from ARP", con)
        rsdelcol.ExecuteNonQuery()
        rsdelcol = New OleDbCommand("DELETE * from ospf_dev", con)
        rsdelcol.ExecuteNonQuery()
        rsdelcol = New OleDbCommand("DELETE * from ospf_ip", con)
        rsdelcol.ExecuteNonQuery()
        rsdelcol = New OleDbCommand("DELETE * from eigrp_dev", con)
        rsdelcol.ExecuteNonQuery()
        rsdelcol = New OleDbCommand("DELETE * from eigrp_ip", con)
        rsdelcol.ExecuteNonQuery()


        rsdelcol = New OleDbCommand("delete * from bgp_dev", con)
        rsdelcol.ExecuteNonQuery()


        rsdelcol = New OleDbCommand("delete * from bgp_ip", con)
        rsdelcol.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Looks up the interface on line line_num at host h_name and shortens its name. It then looks
    ''' up the same line from the host stored in that row and shortens that name the same way.
    ''' </summary>
    Public Sub move_drawint(ByVal line_num As Integer, ByVal h_name As String)
        Dim rsdev As OleDbCommand
        Dim rsdev_today As OleDbDataReader
        Dim sec, last As String
        Dim str As String = ""
        Dim arrint() As String
        Dim rem_str As String
        Dim labx, laby As Integer
        Dim sec_str, lst_str As String
        Dim str_h As String = ""

        ' The line number goes into the SQL text and the host name is a positional parameter,
        ' passed as '' when h_name is Nothing.
        rsdev = New OleDbCommand("select * from ip where lineno = " & line_num & " and hostname = ? ", con)
        rsdev.Parameters.AddWithValue("@hostname", If(h_name, ""))
        rsdev_today = rsdev.ExecuteReader

        ' A direct ip row gives the name in column 0, the label position in columns 9 and 10, and
        ' the other end's host in column 5. Otherwise the sub-interface join is tried, where the
        ' same values sit in columns 0, 17, 18 and 14.
        If rsdev_today.HasRows Then
            rsdev_today.Read()

            labx = rsdev_today(9)
            laby = rsdev_today(10)

            str = rsdev_today(0)
            str_h = rsdev_today(5)


            rsdev_today.Close()
        Else
            rsdev_today.Close()

            rsdev = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].[lineno] = " & line_num & " and  [ip].hostname = ? ", con)
            rsdev.Parameters.AddWithValue("@hostname", If(h_name, ""))
            rsdev_today = rsdev.ExecuteReader
            If rsdev_today.HasRows Then
                rsdev_today.Read()

                labx = rsdev_today(17)
                laby = rsdev_today(18)

                str = rsdev_today(0)
                str_h = rsdev_today(14)


            End If
            rsdev_today.Close()

        End If
        ' Example: 'Fa0/12' splits into 'Fa0' and '12'. The prefix keeps the first and last
        ' characters, 'F0', and the part after the slash becomes str. Without a slash, str stays
        ' whole and no prefix is set.
        arrint = Split(str, "/")
        If UBound(arrint) > 0 Then
            sec_str = Strings.Left(arrint(0), 1)
            lst_str = Strings.Right(arrint(0), 1)
            sec_str = sec_str & lst_str
            str = arrint(1)
        End If

        ' A part longer than one character is cut to its first and last characters, so '12' stays
        ' '12' and 'Ethernet1' becomes 'E1'. A one-character part is kept as it is.
        If Len(str) > 1 Then
            sec = Strings.Left(str, 1)

            last = Strings.Right(str, 1)
            rem_str = Strings.Left(last, 1)
            If Not (Asc(rem_str) >= 49 And Asc(rem_str) <= 57) Then
                last = Strings.Right(str, 1)
            End If

            lst_str = sec & last
        Else
            lst_str = str
        End If

        ' An unassigned sec_str compares equal to '' in VB string comparison, so a name without a
        ' slash yields just the shortened part. 'Fa0/12' yields 'F0/12'.
        If sec_str <> "" Then
            sec = sec_str & "/" & lst_str
        Else
            sec = lst_str
        End If

        ' str_h came from the first lookup, so this finds the row for the same line as seen from
        ' the other host.
        rsdev = New OleDbCommand("select * from ip where lineno = " & line_num & " and hostname = ? ", con)
        rsdev.Parameters.AddWithValue("@hostname", str_h)
        rsdev_today = rsdev.ExecuteReader

        If rsdev_today.HasRows Then
            rsdev_today.Read()

            labx = rsdev_today(9)
            laby = rsdev_today(10)

            str = rsdev_today(0)

            rsdev_today.Close()
        Else
            rsdev_today.Close()

            rsdev = New OleDbCommand("SELECT * FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] where [sub_int_det].[lineno] = " & line_num & " and  [ip].hostname = ? ", con)
            rsdev.Parameters.AddWithValue("@hostname", str_h)
            rsdev_today = rsdev.ExecuteReader
            If rsdev_today.HasRows Then
                rsdev_today.Read()

                labx = rsdev_today(17)
                laby = rsdev_today(18)

                str = rsdev_today(0)
                str_h = rsdev_today(14)


            End If
            rsdev_today.Close()

        End If
        arrint = Split(str, "/")
        ' Clearing sec_str keeps a prefix from the first end from carrying into a second name that
        ' has no slash.
        sec_str = ""
        If UBound(arrint) > 0 Then
            sec_str = Strings.Left(arrint(0), 1)
            lst_str = Strings.Right(arrint(0), 1)
            sec_str = sec_str & lst_str
            str = arrint(1)
        End If

        If Len(str) > 1 Then
            sec = Strings.Left(str, 1)

            last = Strings.Right(str, 1)
            rem_str = Strings.Left(last, 1)
            If Not (Asc(rem_str) >= 49 And Asc(rem_str) <= 57) Then
                last = Strings.Right(str, 1)
            End If

            lst_str = sec & last
        Else
            lst_str = str
        End If

        If sec_str <> "" Then
            sec = sec_str & "/" & lst_str
        Else
            sec = lst_str

        End If

    End Sub

    Private Sub mnuexportconf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuexportconf.Click
        procto_exportconf()

    End Sub
    ''' <summary>
    ''' Cancel and exit both close the form and differ only in the value they leave in blncancelclk:
    ''' True for cancel, False for exit.
    ''' </summary>
    Private Sub cmdcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdcancel.Click
        blncancelclk = True

        Me.Close()
    End Sub
    Private Sub cmdexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdexit.Click
        blncancelclk = False

        Me.Close()
    End Sub

    ''' <summary>
    ''' The button and the menu item both run the same save routine.
    ''' </summary>
    Private Sub cmdsaveconf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdsaveconf.Click
        procto_saveconftofile()

    End Sub
    Private Sub mnusaveconfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnusaveconfig.Click
        procto_saveconftofile()

    End Sub

    ''' <summary>
    ''' Save variant that writes through the stream from SaveFileDialog.OpenFile, keeping the file
    ''' name exactly as chosen. Disposing the writer at the end of the Using block also closes the
    ''' stream.
    ''' </summary>
    Private Sub procto_saveconftofile1()
        Dim stream As System.IO.Stream
        Dim savefiledialog As SaveFileDialog
        Dim filename As String


        filename = ""

        ' picedit False means nothing has been drawn, so the routine stops before any dialog is
        ' shown.
        If picedit = False Then
            MsgBox("No Network has been designed to save", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        End If


        savefiledialog = New SaveFileDialog()

        savefiledialog.Title = "Save Network As"
        savefiledialog.Filter = "netmap(*.dgm)|*.dgm"
        savefiledialog.FilterIndex = 1


        savefiledialog.InitialDirectory = gstrpath & "/user_conf/"

        savefiledialog.Title = "Save Network as"


        If savefiledialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            filename = savefiledialog.FileName
            stream = savefiledialog.OpenFile()
            filename = savefiledialog.FileName
            If Not (stream Is Nothing) Then

                Using writer As StreamWriter = New StreamWriter(stream)

                    savenetmap(writer)

                End Using
            End If
        End If
        ' Once past the picedit check, mnusave_file is set True whether or not the dialog was
        ' confirmed.
        mnusave_file = True


    End Sub


    ''' <summary>
    ''' Save routine used by the button and the menu: forces the .dgm extension, writes the design
    ''' with savenetmap and confirms with a message box.
    ''' </summary>
    Private Sub procto_saveconftofile()

        Dim filename As String
        Dim strext As String
        Dim strfilepath As String
        Dim savefiledialog As SaveFileDialog
        filename = ""

        If picedit = False Then
            MsgBox("No Network has been designed to save", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
            Exit Sub
        End If


        savefiledialog = New SaveFileDialog()

        savefiledialog.Title = "Save Network As"
        savefiledialog.Filter = "netmap(*.dgm)|*.dgm"
        savefiledialog.FilterIndex = 1


        savefiledialog.InitialDirectory = gstrpath & "/user_conf/"

        savefiledialog.Title = "Save Network as"


        If savefiledialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            filename = savefiledialog.FileName
            ' The comparison is case-sensitive, so 'net.DGM' and 'net.txt' both become 'net.dgm'.
            ' A name with no extension gets '.dgm' added.
            strext = System.IO.Path.GetExtension(filename)
            If strext <> ".dgm" Then

                strfilepath = System.IO.Path.ChangeExtension(filename, ".dgm")
            Else
                strfilepath = filename
            End If

            ' The file is created or overwritten at the adjusted path, which differs from the
            ' dialog's name whenever the extension was changed.
            Dim writer As StreamWriter = New StreamWriter(strfilepath)

            savenetmap(writer)
            writer.Close()
            MsgBox("Configuration has been saved")
            Me.Cursor = Cursors.Default
        End If

        mnusave_file = True
    End Sub
    ''' <summary>
    ''' Splits a description at the first '#': 'Core#Lab' sets txtnetdes to 'Core' and txtnetlabel
    ''' to 'Lab', and 'a#b#c' gives 'a' and 'b#c'. With no '#', both boxes keep their text.
    ''' </summary>
    Private Sub checkfornetlable(ByVal strds As String)
        Dim intloc As Integer

        intloc = InStr(strds, "#")
        If intloc > 0 Then
            txtnetdes.Text = Mid(strds, 1, intloc - 1)
            txtnetlabel.Text = Mid(strds, intloc + 1)

        End If

    End Sub
    ''' <summary>
    ''' Places two interface labels on line line_num. The given interface goes near the end point
    ''' beside device dev_num; the peer interface read from ip goes near the start point beside
    ''' prevdev_num. Each position is stored in ip and drawn.
    ''' </summary>
    Private Sub draw_intname(ByVal interface_name As String, ByVal line_num As Integer, ByVal dev_num As Integer, ByVal prevdev_num As Integer)
        Dim rsfindint As OleDbCommand
        Dim rsfindint_today As OleDbDataReader
        Dim intdistx, intdisty As Integer
        Dim strlable As String
        Dim sec As String
        Dim last As String
        Dim i As Integer


        ' The label is the first and last characters of the name; 'Serial0' gives 'S0'.
        sec = Strings.Left(interface_name, 1)
        last = Strings.Right(interface_name, 1)
        strlable = sec & last

        i = 0

        Dim startX, endX As Integer
        ' useddev(0, n) and useddev(1, n) are read as the device's x and y, and useddev(3, n) as
        ' its host name.
        startX = Line1(line_num).X1
        endX = Line1(line_num).X2

        Dim startY, endY As Integer
        startY = Line1(line_num).Y1
        endY = Line1(line_num).Y2
        intdistx = 0
        intdisty = 0

        If startX > endX Then
            intdistx = startX - endX
        Else
            intdistx = endX - startX
        End If
        If startY > endY Then
            intdisty = startY - endY
        Else
            intdisty = endY - startY
        End If
        ' Assigning the Double quotient to an Integer rounds halves to the nearest even number: a
        ' span of 7 gives 4 and a span of 5 gives 2.
        intdistx = intdistx / 2
        intdisty = intdisty / 2
        ' The offset starts at half the span and drops by one per pass until the label falls in a
        ' window around the device: below x+40 when right of endX, above x-20 when left. Example:
        ' startX 100, endX 300, device x 290 gives a first label at 200; the offset shrinks to 29,
        ' giving 271.
        Do While True

            If startX > endX Then


                If endX + intdistx < useddev(0, dev_num) + 40 Then
                    Exit Do
                Else
                    intdistx = intdistx - 1
                End If
            Else
                Dim checklabX As Integer
                checklabX = endX - intdistx
                If endX - intdistx > useddev(0, dev_num) - 20 Then
                    Exit Do
                Else
                    intdistx = intdistx - 1
                End If

            End If
        Loop


        ' Same search vertically, with a window of +30 below and -20 above the device's y.
        Do While True

            If startY > endY Then


                If endY + intdisty < useddev(1, dev_num) + 30 Then
                    Exit Do
                Else
                    intdisty = intdisty - 1
                End If
            Else
                If endY - intdisty > useddev(1, dev_num) - 20 Then
                    Exit Do
                Else
                    intdisty = intdisty - 1
                End If
            End If
        Loop


        ' picnetwork is moved to the label point, and its Left and Top are read back as the stored
        ' coordinates.
        If startX > endX Then
            picnetwork.Left = endX + intdistx
        Else
            picnetwork.Left = endX - intdistx
        End If
        If startY > endY Then
            picnetwork.Top = endY + intdisty
        Else
            picnetwork.Top = endY - intdisty
        End If
        Dim labx, laby As Integer
        labx = picnetwork.Left
        laby = picnetwork.Top

        ' Every ip row with this interface type on this line gets the position, since the host is
        ' not part of the match.
        rsfindint = New OleDbCommand("UPDATE ip SET label_x = " & labx & " ,label_y = " & laby & " where interfacetype = ? and lineno = " & line_num, con)
        rsfindint.Parameters.AddWithValue("@interfacetype", If(interface_name, ""))
        rsfindint.ExecuteNonQuery()
        draw_interface_text(strlable, labx, laby)

        ' The peer name is column 6 of the ip row for dev_num's host and this interface. Read is
        ' not checked, so that row must exist.
        rsfindint = New OleDbCommand("select * from ip where hostname = ?  and interfacetype = ? ", con)
        rsfindint.Parameters.AddWithValue("@hostname", If(useddev(3, dev_num), ""))
        rsfindint.Parameters.AddWithValue("@interfacetype", If(interface_name, ""))
        rsfindint_today = rsfindint.ExecuteReader
        rsfindint_today.Read()
        interface_name = rsfindint_today(6)
        rsfindint_today.Close()
        sec = Strings.Left(interface_name, 1)
        last = Strings.Right(interface_name, 1)
        strlable = sec & last
        intdistx = 0
        intdisty = 0
        If startX > endX Then
            intdistx = startX - endX
        Else
            intdistx = endX - startX
        End If
        If startY > endY Then
            intdisty = startY - endY
        Else
            intdisty = endY - startY
        End If
        intdistx = intdistx / 2
        intdisty = intdisty / 2
        ' The second label mirrors the first around the start point and prevdev_num's position,
        ' with the offset restarting from half the span.
        Do While True

            If startX > endX Then

                If startX + intdistx < useddev(0, prevdev_num) + 40 Then
                    Exit Do
                Else
                    intdistx = intdistx - 1
                End If

            Else


                Dim maxlabX As Integer
                maxlabX = endX - intdistx
                If startX - intdistx > useddev(0, prevdev_num) - 20 Then
                    Exit Do
                Else
                    intdistx = intdistx - 1
                End If
            End If

        Loop


        Do While True

            If startY > endY Then


                If startY + intdisty < useddev(1, prevdev_num) + 30 Then
                    Exit Do
                Else
                    intdisty = intdisty - 1
                End If
            Else
                If startY - intdisty > useddev(1, prevdev_num) - 20 Then
                    Exit Do
                Else
                    intdisty = intdisty - 1
                End If
            End If
        Loop


        If startX > endX Then
            labx = startX + intdistx
        Else
            labx = startX - intdistx
        End If
        If startY > endY Then
            laby = startY + intdisty
        Else
            laby = startY - intdisty
        End If

        ' interface_name now holds the peer name, so this update targets the peer's rows on the
        ' same line.
        rsfindint = New OleDbCommand("UPDATE ip SET label_x = " & labx & " ,label_y = " & laby & " where interfacetype = ? and lineno = " & line_num, con)
        rsfindint.Parameters.AddWithValue("@interfacetype", interface_name)
        rsfindint.ExecuteNonQuery()
        draw_interface_text(strlable, labx, laby)


    End Sub

End Class
