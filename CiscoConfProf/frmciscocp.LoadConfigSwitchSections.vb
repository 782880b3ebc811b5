' Writes database tables to a configuration text file section by section, and loads such a file
' back into the database. The save procedures write a section label, then each row's fields one
' per line, then an EOR line after the row; null and empty values become blank lines.
' procto_loadconfig asks for a .con file, clears and rebuilds working tables, then calls one
' reader per section in a fixed order while advancing a progress bar. net_des_fromfile,
' vlanadd_fromfile, macadd_fromfile, port_security_fromfile and framemap_fromfile each reopen the
' file, skip to their own marker and stop at the next section's marker. Most of these readers take
' column names and types from the target table and insert each EOR-terminated record through
' configparamvalue and insert_configrecord.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports System.Data.OleDb
Imports System.IO

Partial Public Class frmciscocp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Always writes the device_coordinates label, but adds records only while gblnopenexp is True;
    ''' otherwise the section is a bare label. The records come from devicenames, one field per line
    ''' with EOR after each row.
    ''' </summary>
    Private Sub save_devcoordinfotofile(ByVal sw As StreamWriter)
        'this procedure populates the stream with records from device_coordinates  table

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim i As Integer
        Dim varr As String
        Dim fcnt As Integer

        sw.WriteLine("device_coordinates")

        If gblnopenexp = True Then

            cmd = New OleDbCommand("select * from devicenames", con)
            rs = cmd.ExecuteReader
            While rs.Read
                fcnt = rs.FieldCount
                For i = 0 To fcnt - 1
                    varr = ""
                    ' A null or empty field is written as a blank line. Any other value is
                    ' converted to text implicitly under Option Strict Off, so a Boolean comes out
                    ' as "True" or "False". On load, configparamvalue turns a blank line back into
                    ' DBNull.
                    If CStr(IIf(IsDBNull(rs(i)), "", rs(i))) <> "" Then varr = rs(i)
                    sw.WriteLine(varr)
                Next i
                ' EOR closes the record; the loaders treat any line that starts with EOR as the
                ' end of a record.
                sw.WriteLine("EOR")
            End While
            rs.Close()
        End If

    End Sub

    ''' <summary>
    ''' Same section layout as save_devcoordinfotofile, but with no flag check: label, one line per
    ''' field, and EOR after each eigrp_asnum row.
    ''' </summary>
    Private Sub save_eigrpasnumtofile(ByVal sw As StreamWriter)
        'this procedure populates the stream with records from the table eigrp_asnum

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim i As Integer
        Dim varr As String
        Dim fcnt As Integer

        sw.WriteLine("eigrp_asnum")

        cmd = New OleDbCommand("select * from eigrp_asnum", con)
        rs = cmd.ExecuteReader
        While rs.Read
            fcnt = rs.FieldCount
            For i = 0 To fcnt - 1
                varr = ""
                If CStr(IIf(IsDBNull(rs(i)), "", rs(i))) <> "" Then varr = rs(i)
                sw.WriteLine(varr)
            Next i
            sw.WriteLine("EOR")
        End While
        rs.Close()

    End Sub

    ''' <summary>
    ''' Same label, field-per-line and EOR-per-row layout, here for the dev_conntype rows.
    ''' </summary>
    Private Sub save_devconntypetofile(ByVal sw As StreamWriter)
        'this procedure populates the stream with records from the table dev_conntype

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim i As Integer
        Dim varr As String
        Dim fcnt As Integer

        sw.WriteLine("dev_conntype")

        cmd = New OleDbCommand("select * from dev_conntype", con)
        rs = cmd.ExecuteReader
        While rs.Read
            fcnt = rs.FieldCount
            For i = 0 To fcnt - 1
                varr = ""
                If CStr(IIf(IsDBNull(rs(i)), "", rs(i))) <> "" Then varr = rs(i)
                sw.WriteLine(varr)
            Next i
            sw.WriteLine("EOR")
        End While
        rs.Close()

    End Sub

    ''' <summary>
    ''' This section holds a single line, the current expfilepath, with no EOR terminator.
    ''' </summary>
    Private Sub save_imagecoordinatestofile(ByVal sw As StreamWriter)
        'this procedure writes the image_coordinates section with the export file path to the stream

        sw.WriteLine("image_coordinates")
        sw.WriteLine(expfilepath)

    End Sub

    ''' <summary>
    ''' The section label in the file is mplsdet, while the rows come from the MPLS_prot_det table,
    ''' so the label and the table name differ.
    ''' </summary>
    Private Sub save_mplsdet_tofile(ByVal sw As StreamWriter)
        'this procedure populates the stream with records from mplsdet table

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim i As Integer
        Dim varr As String
        Dim fcnt As Integer

        sw.WriteLine("mplsdet")

        cmd = New OleDbCommand("SELECT * FROM MPLS_prot_det", con)
        rs = cmd.ExecuteReader
        While rs.Read
            fcnt = rs.FieldCount
            For i = 0 To fcnt - 1
                varr = ""
                If CStr(IIf(IsDBNull(rs(i)), "", rs(i))) <> "" Then varr = rs(i)
                sw.WriteLine(varr)
            Next i
            sw.WriteLine("EOR")
        End While
        rs.Close()

    End Sub

    ''' <summary>
    ''' Writes the nat pool section, whose label contains a space, from nat_pool rows in the same
    ''' field-per-line, EOR-per-row layout.
    ''' </summary>
    Private Sub save_natpooltblinfotofile(ByVal sw As StreamWriter)

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim i As Integer
        Dim varr As String
        Dim fcnt As Integer

        sw.WriteLine("nat pool")

        cmd = New OleDbCommand("SELECT * FROM nat_pool", con)
        rs = cmd.ExecuteReader
        While rs.Read
            fcnt = rs.FieldCount
            For i = 0 To fcnt - 1
                varr = ""
                If CStr(IIf(IsDBNull(rs(i)), "", rs(i))) <> "" Then varr = rs(i)
                sw.WriteLine(varr)
            Next i
            sw.WriteLine("EOR")
        End While
        rs.Close()

    End Sub

    Private Sub procto_loadconfig()
        'this procedure actually loads the configuration from the file selected
        'deletes existing entries in various tables
        'populates tables from the configuraton file using other procedures
        'copies the processed runningconfig information and displays it , after populating in canvas, in case save to database button is clciked

        Dim cmd As OleDbCommand
        Dim fname As String
        Dim progval As Integer

        fname = fetch_configuration_filename()
        ' The bar starts at 10 and then gets 32 further steps of 10, ending exactly at the Maximum
        ' of 330. Adding a step without raising Maximum would push Value past it, which the
        ' ProgressBar rejects with an exception.
        progval = 10

        ' An empty name means the dialog was cancelled. Then nothing is cleared or loaded, and
        ' only the bar is hidden at the end.
        If fname <> "" Then

            ' Reset before the loaders run, so the running-config copy near the end happens only
            ' if a step in between sets it back to True.
            blnfncopy = False

            ProgressBar1.Visible = True
            ProgressBar1.Minimum = 0
            ProgressBar1.Maximum = 330
            ProgressBar1.Value = progval

            ' Must run before the DELETE below and before device_id_populate and
            ' framemap_fromfile, which build their SQL from frmaptble and osdevtble.
            assigntblnameto_variable()

            progval = progval + 10
            ProgressBar1.Value = progval

            net_des = ""

            clearthetable_entries()

            progval = progval + 10
            ProgressBar1.Value = progval

            ' frame_map is emptied here because its name comes from frmaptble rather than being a
            ' fixed name in clearthetable_entries.
            cmd = New OleDbCommand(" DELETE * from " + frmaptble, con)
            cmd.ExecuteNonQuery()

            progval = progval + 10
            ProgressBar1.Value = progval

            insertinto_routervariablestable()

            progval = progval + 10
            ProgressBar1.Value = progval

            delcolumn()

            progval = progval + 10
            ProgressBar1.Value = progval

            openfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            '//////////////FOR populating table ospf_dev/////////////////////////////////
            device_id_populate()

            progval = progval + 10
            ProgressBar1.Value = progval

            'With this we fetch info for device, int_device and int_det tables along with all the 
            'major information like ip we store in appropriate variables
            fetchthedevusedandind()

            progval = progval + 10
            ProgressBar1.Value = progval

            ' This reader and the four after it open fname by path and scan from its start, so
            ' they do not share a read position with each other.
            net_des_fromfile(fname)

            vlanadd_fromfile(fname)

            macadd_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            ' port_security_fromfile stops at the framemap marker, which is the line
            ' framemap_fromfile then searches for.
            port_security_fromfile(fname)
            framemap_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            'new function added for removing switchname which remains in int table inadvertently and causes issues while deleteing int info
            rempcswitchfrom_inttbl()

            progval = progval + 10
            ProgressBar1.Value = progval

            intdev_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            intdet_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            vlink_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            nat_device_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            natmap_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            acclist_fromfile(fname)
            progval = progval + 10
            ProgressBar1.Value = progval
            ExtAclistfromfile(fname)
            progval = progval + 10
            ProgressBar1.Value = progval

            named_acllist_fromfile(fname)
            progval = progval + 10
            ProgressBar1.Value = progval
            named_acllistdet_fromfile(fname)
            progval = progval + 10
            ProgressBar1.Value = progval

            ' TO HAVE A DISTINCT LOCATION OF DISPLAY OF MAC INFO ON DIAGRAM 
            mac_add_from_fileforrouter(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            IPv6info_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            DHCPinfo_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            bgpinfo_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            bgpneginfo_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            routeredistinfo_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            devcoordinates_fromconfigfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            eigrpasnum_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            deviceconntype_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            exppathfromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            mplsdetfromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            natpool_fromfile(fname)

            progval = progval + 10
            ProgressBar1.Value = progval

            fetchdatafrom_ethiplisttable()

            add_sw_riplist()

            'IF NOT called during PB1CLICK EVENT 
            If blnfncopy = True Then
                ' Reached only when an earlier step has set blnfncopy to True, since it was False
                ' from the start of this procedure; it is cleared again afterwards.
                fetch_runningconfigdetails()
                blnfncopy = False
            End If

            MsgBox("Configuration loaded successfully")
            ' As after Open Exported File: Activated lists the loaded network's members.
            frmciscocp_Activated(Me, EventArgs.Empty)

        End If

        ' Hidden on both paths, whether or not a file was chosen.
        ProgressBar1.Visible = False

    End Sub

    ''' <summary>
    ''' Returns the full path of the chosen .con file, or an empty string when the dialog is
    ''' cancelled; procto_loadconfig treats the empty string as a request to do nothing.
    ''' </summary>
    Private Function fetch_configuration_filename() As String
        'this function opens a dialog box to return selected filename or null string

        Dim conf As OpenFileDialog
        Dim filename As String

        conf = New OpenFileDialog
        filename = ""

        conf.Title = "Load Config File"
        conf.Filter = "conf files (*.con)|*.con"
        conf.DefaultExt = ".con"


        conf.InitialDirectory = gstrpath & "/user_guiconf/"

        If conf.ShowDialog() = Windows.Forms.DialogResult.OK Then
            filename = conf.FileName
        End If

        fetch_configuration_filename = filename

    End Function

    Private Sub assigntblnameto_variable()
        'this procedure assigns values to the  table  name variables.
        'this helps in adding an extension to the table name while saving as new configuration and later retrieving it.

        rvblestble = "routervariables"
        rdevtble = "rout_dev"
        riptbl = "route_ip"
        osdevtble = "ospf_dev"
        osiptbl = "ospf_ip"
        eidevtble = "eigrp_dev"
        eiiptbl = "eigrp_ip"
        tbl_nat_dev = "nat_dev"
        tbl_nat_inout = "nat_inout"

        frdevtble = "frame_device"
        friptble = "frame_ip"
        frmaptble = "frame_map"

        bgpdevtbl = "bgp_dev"
        bgpiptbl = "bgp_ip"

    End Sub

    Private Sub clearthetable_entries()
        'this procedure deletes existing entries in various tables

        Dim cmd As OleDbCommand

        ' Jet's DELETE * removes every row of these eight fixed tables. frame_map is emptied by
        ' procto_loadconfig, and the router variables table is dropped and rebuilt in
        ' insertinto_routervariablestable.
        cmd = New OleDbCommand("DELETE * from device", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from vlan_info", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from mac_addr", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from port_security", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from int_device", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from int_det", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from eth_iplist", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("DELETE * from sw_riplist", con)
        cmd.ExecuteNonQuery()

    End Sub

    ''' <summary>
    ''' Drops and recreates the table named by rvblestble with a single text column, then copies
    ''' every Config_Variable from config_template into it with one parameterized INSERT per row.
    ''' </summary>
    Private Sub insertinto_routervariablestable()
        'this procedure populates tables in database with  name of various variables that need to be saved , picking it from templates in 
        'database table config_template

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim tempvar As String

        'deleting an already existing table routervariables or route_variables
        cmd = New OleDbCommand("DROP TABLE " & rvblestble, con)
        ' The table must already exist: a failing statement makes ExecuteNonQuery raise an
        ' OleDbException, which stops the whole load.
        cmd.ExecuteNonQuery()

        'creating table routervariables or the respective named table
        cmd = New OleDbCommand("CREATE TABLE " & rvblestble & " (Config_Variable TEXT)", con)
        cmd.ExecuteNonQuery()

        'populating table routervariables or the respective named table
        cmd = New OleDbCommand("SELECT Config_Variable FROM config_template  ", con)
        rs = cmd.ExecuteReader
        While rs.Read
            ' The reader stays open while each INSERT runs on the same connection. cmd is
            ' reassigned, but rs keeps reading the original SELECT.
            tempvar = rs(0)
            cmd = New OleDbCommand("INSERT INTO " & rvblestble & " (Config_Variable) VALUES (?)", con)
            cmd.Parameters.AddWithValue("@Config_Variable", tempvar)
            cmd.ExecuteNonQuery()
        End While
        rs.Close()


    End Sub

    ''' <summary>
    ''' For each ospf_dev row, picks one address from the ospf_ip rows whose ref equals that row's
    ''' first column. It then stores that address as device_id on the osdevtble row whose dev_no has
    ''' the same value.
    ''' </summary>
    Private Sub device_id_populate()
        'this procedure uses table ospf_dev mainly and distributes ospf dictionary router points to other tables where a reference number dev_no is present

        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim rsip As OleDbDataReader
        Dim i As Integer
        Dim foundrouter As Integer
        Dim tempip As String
        Dim idarray() As String
        Dim tempiparray() As String
        Dim label As String

        i = 0
        ' tempip starts empty, so it is empty only for the first router; after each router it is
        ' reset to "UA".
        tempip = ""
        cmd = New OleDbCommand("SELECT * from ospf_dev ", con)
        rs = cmd.ExecuteReader
        While rs.Read
            foundrouter = rs.Item(0)
            cmd = New OleDbCommand("SELECT ip from  ospf_ip where ref = " & foundrouter & " ", con)
            rsip = cmd.ExecuteReader
            If rsip.HasRows Then
                ' This Read makes the first address the candidate and consumes it, so the loop
                ' below starts at the second row.
                rsip.Read()
                tempip = rsip.Item(0)
            End If
            While rsip.Read
                idarray = Split(tempip, ".")
                tempiparray = Split(rsip.Item(0), ".")
                If UBound(idarray) = 3 And UBound(tempiparray) = 3 Then
                    label = idarray(0)
                    Dim label1 As String
                    label1 = tempiparray(0)
                    For i = 1 To 3
                        label = label & idarray(i)
                        label1 = label1 & tempiparray(i)
                    Next
                    If label < label1 Then tempip = rsip.Item(0)
                ElseIf UBound(tempiparray) = 3 Then
                    tempip = rsip.Item(0)
                End If
            End While
            rsip.Close()
            cmd = New OleDbCommand("UPDATE " & osdevtble & " SET " & " device_id  = ? where dev_no = " & foundrouter, con)
            cmd.Parameters.AddWithValue("@device_id", tempip)
            cmd.ExecuteNonQuery()
            ' A later router with no ospf_ip rows therefore gets device_id "UA". The first router
            ' gets "" in that case, because tempip began empty.
            tempip = "UA"
        End While
        rs.Close()

    End Sub

    Private Sub net_des_fromfile(ByVal fname As String)
        'this procedure populates net_des from configuration file and stores it in global variable net_des

        Dim RDFile As FileStream
        Dim rdr As StreamReader
        Dim strline As String

        net_des = ""
        strline = ""

        If File.Exists(fname) = True Then
            RDFile = New FileStream(fname, FileMode.Open, FileAccess.Read)
            rdr = New StreamReader(RDFile)

            While rdr.Peek <> -1
                strline = rdr.ReadLine()
                strline = Trim(strline)
                ' Lines are trimmed before comparison, so markers may be indented or padded.
                If strline = "<description>" Then Exit While
            End While

            'this line takes you to the net_des
            strline = rdr.ReadLine
            ' The line right after the marker starts the description, and later lines are joined
            ' with vbCrLf until <vlan information>. For example, "Lab A" and "Floor 2" followed by
            ' the marker give "Lab A" & vbCrLf & "Floor 2".
            strline = Trim(strline)
            net_des = strline

            While rdr.Peek <> -1
                strline = rdr.ReadLine

                strline = Trim(strline)

                If strline = "<vlan information>" Then Exit While

                net_des = net_des + vbCrLf + strline

            End While
            rdr.Close()
        End If

    End Sub

    Private Sub vlanadd_fromfile(ByVal fname As String)
        'this procedure populates vlan_info table from configuration file

        Dim RDfile As FileStream
        Dim rdr As StreamReader
        Dim strline As String
        Dim cmd As OleDbCommand
        Dim r_s As OleDbDataReader
        Dim fldcnt As Integer
        Dim fldname As String
        Dim eorkwdstr As Integer
        Dim fldvalarr() As String
        Dim cur_cnt As Integer
        Dim retvallstnt As String
        Dim valstrg As String
        Dim j As Integer

        strline = ""
        fldname = ""
        valstrg = ""

        If File.Exists(fname) = True Then

            RDfile = New FileStream(fname, FileMode.Open, FileAccess.Read)
            rdr = New StreamReader(RDfile)

            While rdr.Peek <> -1
                strline = rdr.ReadLine
                strline = Trim(strline)
                If strline = "<vlan information>" Then Exit While
            End While

            'this piece finds out the fieldtypes and fieldcounts to store it in  array fldvalarr()
            cmd = New OleDbCommand("select * from vlan_info ", con)
            r_s = cmd.ExecuteReader
            ' The table was emptied by clearthetable_entries, so this Read normally finds no row.
            ' GetName and GetFieldType still work, because they come from the result schema.
            r_s.Read()
            fldcnt = r_s.FieldCount - 1

            ReDim fldvalarr(fldcnt)

            ' fldname becomes the column list, such as "col1,col2,". fldvalarr holds each column's
            ' type name, such as "System.String", for configparamvalue.
            For j = 0 To fldcnt
                fldname = fldname & r_s.GetName(j) + ","
                fldvalarr(j) = r_s.GetFieldType(j).ToString
            Next
            r_s.Close()
            ' Removes the trailing comma left by the loop.
            fldname = Microsoft.VisualBasic.Left(fldname, Len(fldname) - 1)

            Dim fldvals As New List(Of Object)
            cur_cnt = 0
            ' Values are matched to columns by position, so each record needs exactly one line per
            ' column in table order. An extra line overruns fldvalarr, and a short record gives
            ' fewer placeholders than listed columns, so the INSERT fails.
            While rdr.Peek <> -1
                strline = rdr.ReadLine
                strline = Trim(strline)
                If strline = "<mac information>" Then Exit While
                ' InStr returns 1 only when the line starts with EOR, so a value beginning with
                ' EOR also ends the record. Lines after the last EOR, up to the next marker, are
                ' never inserted.
                eorkwdstr = InStr(strline, "EOR")
                If eorkwdstr = 1 Then
                    insert_configrecord("vlan_info", fldname, fldvals)
                    fldvals.Clear()
                    cur_cnt = 0
                Else
                    fldvals.Add(configparamvalue(strline, fldvalarr(cur_cnt)))
                    cur_cnt = cur_cnt + 1

                End If
            End While
            rdr.Close()

        End If

    End Sub

    ''' <summary>
    ''' Same reader as vlanadd_fromfile, here for mac_addr, reading from &lt;mac information&gt; up
    ''' to &lt;port security&gt;.
    ''' </summary>
    Private Sub macadd_fromfile(ByVal fname As String)
        'this procedure populates mac_addr table from configuration file

        Dim RDfile As FileStream
        Dim rdr As StreamReader
        Dim strline As String
        Dim cmd As OleDbCommand
        Dim r_s As OleDbDataReader
        Dim fldcnt As Integer
        Dim fldname As String
        Dim eorkwdstr As Integer
        Dim fldvalarr() As String
        Dim cur_cnt As Integer
        Dim retvallstnt As String
        Dim valstrg As String
        Dim j As Integer

        strline = ""
        fldname = ""
        valstrg = ""

        If File.Exists(fname) = True Then

            RDfile = New FileStream(fname, FileMode.Open, FileAccess.Read)
            rdr = New StreamReader(RDfile)

            While rdr.Peek <> -1
                strline = rdr.ReadLine
                strline = Trim(strline)
                If strline = "<mac information>" Then Exit While
            End While

            'this piece finds out the fieldtypes and fieldcounts to store it in  array fldvalarr()
            cmd = New OleDbCommand("select * from mac_addr", con)
            r_s = cmd.ExecuteReader
            r_s.Read()
            fldcnt = r_s.FieldCount - 1

            ReDim fldvalarr(fldcnt)

            For j = 0 To fldcnt
                fldname = fldname & r_s.GetName(j) + ","
                fldvalarr(j) = r_s.GetFieldType(j).ToString
            Next
            r_s.Close()
            fldname = Microsoft.VisualBasic.Left(fldname, Len(fldname) - 1)

            Dim fldvals As New List(Of Object)
            cur_cnt = 0
            While rdr.Peek <> -1
                strline = rdr.ReadLine
                strline = Trim(strline)
                If strline = "<port security>" Then Exit While
                eorkwdstr = InStr(strline, "EOR")
                If eorkwdstr = 1 Then
                    insert_configrecord("mac_addr", fldname, fldvals)
                    fldvals.Clear()
                    cur_cnt = 0
                Else
                    fldvals.Add(configparamvalue(strline, fldvalarr(cur_cnt)))
                    cur_cnt = cur_cnt + 1

                End If
            End While
            rdr.Close()

        End If

    End Sub

    Private Sub port_security_fromfile(ByVal fname As String)
        'this procedure populates the port_security table from configuration file

        Dim RDFile As FileStream
        Dim rdr As StreamReader
        Dim strline As String
        Dim cmd As OleDbCommand
        Dim r_s As OleDbDataReader
        Dim cnt As Integer
        Dim fldcnt As Integer
        Dim fldname As String
        Dim i As Integer
        Dim eorkwdstr As Integer

        strline = ""
        fldname = ""

        If File.Exists(fname) = True Then
            RDFile = New FileStream(fname, FileMode.Open, FileAccess.Read)
            rdr = New StreamReader(RDFile)

            While rdr.Peek <> -1
                strline = rdr.ReadLine
                strline = Trim(strline)
                If strline = "<port security>" Then Exit While
            End While

            cnt = 0
            i = 0
            'adding column to handle multiple row insertion
            cmd = New OleDbCommand("ALTER TABLE port_security ADD COLUMN rec_index NUMBER ", con)
            cmd.ExecuteNonQuery()
            i = i + 1
            cmd = New OleDbCommand("INSERT INTO port_security (rec_index) VALUES (" & i & ")", con)
            cmd.ExecuteNonQuery()

            cmd = New OleDbCommand("select * from port_security ", con)
            r_s = cmd.ExecuteReader
            r_s.Read()
            ' rec_index was added last, so fldcnt counts it too. Positions 0 to fldcnt-2 are the
            ' table's own columns in order, and lines past position fldcnt-1 in a record are
            ' ignored.
            fldcnt = r_s.FieldCount

            While rdr.Peek <> -1
                strline = rdr.ReadLine
                strline = Trim(strline)
                If strline = "framemap" Then Exit While

                eorkwdstr = InStr(strline, "EOR")
                If eorkwdstr = 1 Then
                    eorkwdstr = 0
                    cnt = 0
                    ' Each EOR inserts the next placeholder row, so after the last complete record
                    ' there is always one empty row, which is removed at the end.
                    i = i + 1
                    cmd = New OleDbCommand("INSERT INTO port_security (rec_index) VALUES (" & i & ")", con)
                    cmd.ExecuteNonQuery()
                Else

                    If cnt < fldcnt Then
                        fldname = r_s.GetName(cnt)
                        ' Boolean text is placed into the SQL as a Jet True/False literal, so it
                        ' is stored as a boolean; every other value goes through a parameter.
                        If strline = "True" Or strline = "False" Then
                            cmd = New OleDbCommand("UPDATE port_security SET " & fldname & "  = " & strline & " WHERE rec_index = " & i, con)
                            cmd.ExecuteNonQuery()
                        Else
                            cmd = New OleDbCommand("UPDATE port_security SET " & fldname & "  = ? WHERE rec_index = " & i, con)
                            cmd.Parameters.AddWithValue("@value", strline)
                            cmd.ExecuteNonQuery()
                        End If
                        cnt = cnt + 1
                    End If

                End If
            End While

            r_s.Close()

            rdr.Close()

        End If

        'deleting the tableinserting record to the database
        cmd = New OleDbCommand("DELETE * from port_security where rec_index = " & i, con)
        ' Deletes the placeholder with the highest index. For example, with columns a,b,c and the
        ' lines v1, v2, v3, EOR, framemap, row 1 is filled and the empty row 2 is removed here. A
        ' final record without EOR sits in that last row and is removed too.
        cmd.ExecuteNonQuery()

        'removing the column from the table
        cmd = New OleDbCommand("ALTER TABLE port_security DROP COLUMN rec_index", con)
        ' Dropping rec_index gives the table back its original columns, so later saves and loads
        ' see the same layout.
        cmd.ExecuteNonQuery()


    End Sub

    ''' <summary>
    ''' Same reader as vlanadd_fromfile, for the table named by frmaptble, reading from the framemap
    ''' line up to the intdevice line.
    ''' </summary>
    Private Sub framemap_fromfile(ByVal fname As String)
        'this procedure populates the frame map table from configuration file

        Dim RDfile As FileStream
        Dim rdr As StreamReader
        Dim strline As String
        Dim cmd As OleDbCommand
        Dim r_s As OleDbDataReader
        Dim fldcnt As Integer
        Dim fldname As String
        Dim eorkwdstr As Integer
        Dim fldvalarr() As String
        Dim cur_cnt As Integer
        Dim retvallstnt As String
        Dim valstrg As String
        Dim j As Integer
        Dim field As String

        strline = ""
        fldname = ""
        valstrg = ""

        If File.Exists(fname) = True Then

            RDfile = New FileStream(fname, FileMode.Open, FileAccess.Read)
            rdr = New StreamReader(RDfile)

            While rdr.Peek <> -1
                strline = rdr.ReadLine
                strline = Trim(strline)
                If strline = "framemap" Then Exit While
            End While

            'this piece finds out the fieldtypes and fieldcounts to store it in  array fldvalarr()
            cmd = New OleDbCommand("select * from " & frmaptble, con)
            r_s = cmd.ExecuteReader
            r_s.Read()
            fldcnt = r_s.FieldCount - 1

            ReDim fldvalarr(fldcnt)

            For j = 0 To fldcnt
                field = r_s.GetName(j)
                fldname = fldname & field & ","

                fldvalarr(j) = r_s.GetFieldType(j).ToString
            Next
            r_s.Close()
            fldname = Microsoft.VisualBasic.Left(fldname, Len(fldname) - 1)

            Dim fldvals As New List(Of Object)
            cur_cnt = 0
            While rdr.Peek <> -1
                strline = rdr.ReadLine
                strline = Trim(strline)
                If strline = "intdevice" Then Exit While
                eorkwdstr = InStr(strline, "EOR")
                If eorkwdstr = 1 Then
                    insert_configrecord(frmaptble, fldname, fldvals)
                    fldvals.Clear()
                    cur_cnt = 0
                Else
                    fldvals.Add(configparamvalue(strline, fldvalarr(cur_cnt)))
                    cur_cnt = cur_cnt + 1

                End If
            End While
            rdr.Close()

        End If

    End Sub

    ''' <summary>
    ''' For example, ("42","System.Int32") gives 42, ("True","System.Boolean") gives True, and
    ''' ("","System.Int32") gives DBNull. Type names that GetType cannot resolve, strings, and types
    ''' that do not implement IConvertible, such as byte arrays, pass the text through unchanged.
    ''' </summary>
    Private Function configparamvalue(ByVal strline As String, ByVal fldtype As String) As Object
        'converts a value read from the configuration file to the type of its table field

        Dim t As Type

        If strline = "" Then Return DBNull.Value
        t = Type.GetType(fldtype)
        If t Is Nothing OrElse t Is GetType(String) OrElse Not GetType(IConvertible).IsAssignableFrom(t) Then Return strline
        ' ChangeType uses the current culture, so decimals and dates must be written in that
        ' culture's format. Text that does not parse raises an exception, which ends the load.
        Return Convert.ChangeType(strline, t)

    End Function

    ''' <summary>
    ''' OLE DB placeholders are positional, so the parameter names are ignored. fldvals must be in
    ''' the same order as the column list in fldname and have one value per listed column.
    ''' </summary>
    Private Sub insert_configrecord(ByVal tblname As String, ByVal fldname As String, ByVal fldvals As List(Of Object))
        'inserts one record read from the configuration file into the given table

        Dim cmd As OleDbCommand
        Dim placeholders As String
        Dim k As Integer

        placeholders = ""
        For k = 0 To fldvals.Count - 1
            placeholders = placeholders & "?,"
        Next
        ' An empty fldvals, as produced by two EOR lines in a row, makes the length -1, which Left
        ' rejects with an ArgumentException.
        placeholders = Microsoft.VisualBasic.Left(placeholders, Len(placeholders) - 1)
        cmd = New OleDbCommand("insert into " & tblname & "(" & fldname & ") " & "values(" & placeholders & ")", con)
        For k = 0 To fldvals.Count - 1
            cmd.Parameters.AddWithValue("@p" & k, fldvals(k))
        Next
        cmd.ExecuteNonQuery()

    End Sub


End Class
