Imports Microsoft.VisualBasic.PowerPacks
Imports System.Data.OleDb
Imports System.IO
Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the linestart_endx table from a saved file. It skips ahead to the
    ''' "&lt;line_startendpoint_inforamtion&gt;" marker and learns the table's column names and
    ''' types from a query. It then deletes every existing row and reads one value per line. Each
    ''' line starting with EOR inserts a row, and reading stops at "&lt;deviceindex&gt;" or end of
    ''' file. Values are matched to columns by position, so each record must list its values in the
    ''' table's column order.
    ''' </summary>
    Private Sub line_startendx_fromfile(ByVal strfilename As String)

        Dim rlinestartendx As OleDbCommand
        Dim rreaderlinex As OleDbDataReader
        Dim fo As FileStream
        Dim i, k As Integer
        Dim sr As StreamReader

        Dim str, stro As String
        Dim pos As Integer
        Dim flnames, strfldname As String
        Dim fldtype() As String
        Dim fldval() As String
        Dim placeholders As String
        str = ""
        flnames = ""
        stro = ""

        fo = New FileStream(strfilename, FileMode.Open, FileAccess.Read)
        sr = New StreamReader(fo)
        Try

        ' Lines before the marker are skipped and each line is trimmed before the comparison. If
        ' the marker is missing, this loop reaches end of file and the second loop reads nothing,
        ' but the table is still emptied.
        Do While sr.Peek <> -1
            str = sr.ReadLine()
            'read topology info
            str = Trim(str)
            If str = "<line_startendpoint_inforamtion>" Then
                Exit Do
            End If
        Loop

        'create the field nmes
        rlinestartendx = New OleDbCommand("select * from linestart_endx", con)
        rreaderlinex = rlinestartendx.ExecuteReader
        ' The result of Read is not used. FieldCount, GetName and GetFieldType describe the
        ' columns even when the table has no rows.
        rreaderlinex.Read()
        ' k is the last column index, so both arrays get one slot per column. Later, k is reused
        ' as the count of values collected for the current record.
        k = rreaderlinex.FieldCount - 1

        ReDim fldtype(k)
        ReDim fldval(k)

        For i = 0 To k
            strfldname = rreaderlinex.GetName(i)
            flnames = flnames & strfldname & ","
            ' save field type
            fldtype(i) = rreaderlinex.GetFieldType(i).ToString ' save field type
        Next
        rreaderlinex.Close()
        ' Drops the trailing comma, giving a list such as a,b,c for a three-column table.
        flnames = Microsoft.VisualBasic.Left(flnames, Len(flnames) - 1)
        'delete all records in the dfbx file

        k = 0
        ' Existing rows are removed only after the column list has been read, so the file's
        ' records replace the table contents rather than adding to them.
        rlinestartendx = New OleDbCommand("delete * from linestart_endx", con)
        rlinestartendx.ExecuteNonQuery()

        Do While sr.Peek <> -1
            str = sr.ReadLine()
            str = Trim(str)
            If str = "<deviceindex>" Then
                Exit Do
            End If
            ' InStr is 1-based and returns 0 when the text is absent. So pos = 1 only for a line
            ' that starts with EOR, and a line with EOR further along is stored as an ordinary
            ' value.
            pos = InStr(str, "EOR")
            If pos = 1 Then
                ' insert record
                placeholders = ""
                ' Adds one ? per collected value. With three values read, placeholders becomes
                ' ?,?,? once the trailing comma is cut.
                For i = 0 To k - 1
                    placeholders = placeholders & "?,"
                Next
                placeholders = Microsoft.VisualBasic.Left(placeholders, Len(placeholders) - 1)
                ' The column list always names every column, while the placeholders follow k. A
                ' record must therefore supply exactly as many values as the table has columns.
                rlinestartendx = New OleDbCommand("insert into linestart_endx(" & flnames & ") values(" & placeholders & ")", con)
                For i = 0 To k - 1
                    ' OleDb binds ? placeholders by position, so the @p names do not matter. The
                    ' order of the Add calls is what matches each value to its column.
                    rlinestartendx.Parameters.AddWithValue("@p" & i, linefieldvalue(fldval(i), fldtype(i)))
                Next
                rlinestartendx.ExecuteNonQuery()
                stro = ""
                ' Resets the count so the next record fills fldval from slot 0 again.
                k = 0
            Else
                ' Any other line is the next column value in order. Because of the earlier Trim, a
                ' value keeps no leading or trailing spaces.
                fldval(k) = str
                k = k + 1
            End If
        Loop

        Finally
            ' Closing the StreamReader also closes the FileStream it wraps, so the file is
            ' released even if a query or conversion throws.
            sr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Converts one text value into the type named by strtype. An unresolved name or String returns
    ''' the text unchanged. An empty string for any other type becomes DBNull, so the column is
    ''' stored as null. Otherwise Convert.ChangeType parses with the current culture: "42" with
    ''' System.Int32 gives 42, and "abc" throws.
    ''' </summary>
    Private Function linefieldvalue(ByVal strval As String, ByVal strtype As String) As Object
        Dim t As Type = Type.GetType(strtype)
        If t Is Nothing OrElse t Is GetType(String) Then Return strval
        If strval = "" Then Return DBNull.Value
        Return Convert.ChangeType(strval, t)
    End Function
    ''' <summary>
    ''' Loads devices and interfaces from a map file up to the "&lt;sub_int_inforamtion&gt;" line. A
    ''' line starting with &lt; names a device type and sets ptypedev. A line starting with [ names
    ''' a device; its next two lines, X and Y, go to insert_devicenames with the current type. Any
    ''' other line is an interface type, and insert_iptable consumes the lines that follow it.
    ''' Because all of these share one reader, each helper advances the position the loop continues
    ''' from.
    ''' </summary>
    Sub opennetmap(ByVal fname As String)
        Dim pos3 As Integer
        Dim rdevicenamedet As OleDbCommand
        Dim strdevname As String = ""
        Dim ptypedev As Integer
        Dim strdevtypename As String
        Dim rdevtitdata As OleDbDataReader
        Dim fo As FileStream
        fo = New FileStream(fname, FileMode.Open, FileAccess.Read)
        Dim strend As String
        Dim str As String
        Dim sr As StreamReader
        sr = New StreamReader(fo)
        Try

        Do While sr.Peek <> -1
            strend = sr.ReadLine()
            strend = Trim(strend)

            If strend = "<sub_int_inforamtion>" Then
                ' Stops at the marker. The Finally block closes the reader again, which has no
                ' further effect.
                sr.Close()
                Exit Sub
            Else
                pos3 = InStr(strend, "<")
                Dim pos4 As Integer = InStr(strend, "[")
                ' A line starting with < is a device-type header. Dropping its first and last
                ' characters turns <abc> into abc, which is then looked up in devicetemplate.
                If pos3 = 1 Then
                    'extract device index and save it

                    strdevtypename = Microsoft.VisualBasic.Left(strend, Len(strend) - 1)
                    strdevtypename = Microsoft.VisualBasic.Right(strdevtypename, Len(strdevtypename) - 1)
                    ' The whole template table is scanned in code, and the first row whose device
                    ' column equals the name supplies device_index. If none matches, ptypedev
                    ' keeps its previous value (0 before any match), and the devices that follow
                    ' are inserted with it.
                    rdevicenamedet = New OleDbCommand("select device_index,device from devicetemplate", con)
                    rdevtitdata = rdevicenamedet.ExecuteReader
                    Do While rdevtitdata.Read()
                        If rdevtitdata(1) = strdevtypename Then
                            ptypedev = rdevtitdata(0)
                            Exit Do
                        End If
                    Loop
                    rdevtitdata.Close()

                ElseIf pos4 = 1 Then
                    'extract the device name and save it
                    strdevname = Microsoft.VisualBasic.Left(strend, Len(strend) - 1)
                    ' With the brackets removed, [abc] becomes abc. The name is also kept for the
                    ' interface lines that follow, since insert_iptable receives it as the host
                    ' name.
                    strdevname = Microsoft.VisualBasic.Right(strdevname, Len(strdevname) - 1)
                    ' extract the position and save it
                    strend = sr.ReadLine
                    strend = Trim(strend)
                    ' CInt needs a numeric line: 12.5 is rounded to 12, and non-numeric text
                    ' throws, which ends the load once Finally has closed the reader.
                    Dim xpos As Integer = CInt(strend)


                    strend = sr.ReadLine
                    strend = Trim(strend)
                    Dim ypos As Integer = CInt(strend)
                    insert_devicenames(strdevname, xpos, ypos, ptypedev)

                Else

                    str = strend
                    ' An empty interface-type line is stored as UA, the same placeholder used for
                    ' other empty text fields.
                    If str = "" Then str = "UA"
                    ' insert_iptable reads the rest of the interface block itself, so the loop
                    ' resumes at the line after that block.
                    insert_iptable(sr, strdevname, str)


                End If
                If strend = "<sub_int_inforamtion>" Then
                    sr.Close()
                    Exit Sub
                End If
            End If


        Loop
        Finally
            sr.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Reads the ten lines after an interface type in a fixed order: IP address, mask, connected
    ''' flag, target device, target interface, line number, category, label X, label Y and IP index.
    ''' It then inserts one ip row for host devname. Empty text fields become UA. The flag must
    ''' parse with CBool and the four numeric lines with CInt; otherwise the exception propagates to
    ''' opennetmap.
    ''' </summary>
    Private Sub insert_iptable(ByRef objread As StreamReader, ByVal devname As String, ByVal itype As String)
        Dim conntodev As String = ""
        Dim rinsertipdetails As OleDbCommand
        Dim connstatus As Boolean
        Dim str, ipadd As String
        Dim xcoord, ycord, sizex, sizey, ipindex As Integer
        Dim maskadd, int_category, tointerface, todevice As String
        Dim lineno As Integer
        str = objread.ReadLine()
        str = Trim(str)
        ipadd = str
        If ipadd = "" Then ipadd = "UA"
        str = objread.ReadLine()
        str = Trim(str)
        maskadd = str
        If maskadd = "" Then maskadd = "UA"
        str = objread.ReadLine
        str = Trim(str)
        connstatus = CBool(str)
        str = objread.ReadLine
        str = Trim(str)
        todevice = str
        If todevice = "" Then todevice = "UA"
        str = objread.ReadLine
        str = Trim(str)
        tointerface = str
        If tointerface = "" Then tointerface = "UA"
        str = objread.ReadLine
        str = Trim(str)
        lineno = CInt(str)
        str = objread.ReadLine
        str = Trim(str)
        int_category = str
        If int_category = "" Then int_category = "UA"
        str = objread.ReadLine
        str = Trim(str)
        xcoord = CInt(str)
        str = objread.ReadLine
        str = Trim(str)
        ycord = CInt(str)
        str = objread.ReadLine
        str = Trim(str)
        ipindex = CInt(str)

        ' The twelve values bind to the ? marks by position, so the Add calls must stay in the
        ' same order as the column list.
        rinsertipdetails = New OleDbCommand("INSERT into ip(interfacetype,ipadd,maskadd,hostname,connected,todevice,tointerface,lineno,int_category,label_x,label_y,[ip_index])values(?,?,?,?,?,?,?,?,?,?,?,?)", con)
        rinsertipdetails.Parameters.AddWithValue("@interfacetype", itype)
        rinsertipdetails.Parameters.AddWithValue("@ipadd", ipadd)
        rinsertipdetails.Parameters.AddWithValue("@maskadd", maskadd)
        rinsertipdetails.Parameters.AddWithValue("@hostname", devname)
        rinsertipdetails.Parameters.AddWithValue("@connected", connstatus)
        rinsertipdetails.Parameters.AddWithValue("@todevice", todevice)
        rinsertipdetails.Parameters.AddWithValue("@tointerface", tointerface)
        rinsertipdetails.Parameters.AddWithValue("@lineno", lineno)
        rinsertipdetails.Parameters.AddWithValue("@int_category", int_category)
        rinsertipdetails.Parameters.AddWithValue("@label_x", xcoord)
        rinsertipdetails.Parameters.AddWithValue("@label_y", ycord)
        rinsertipdetails.Parameters.AddWithValue("@ip_index", ipindex)
        rinsertipdetails.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Captures the picture box as a JPEG beside flname, using the same base name. For
    ''' D:\labs\net.v2.ndm, Split gives net, v2 and ndm, and the loop rejoins all parts but the last
    ''' into net.v2., so the image goes to D:\labs\net.v2.jpg. A name without a dot keeps the whole
    ''' name, so abc gives abc.jpg. A path without a backslash gives an empty folder part.
    ''' </summary>
    Private Sub savethenetdgm(ByVal flname As String)

        Dim str As String
        Dim strfilename, strbasename As String

        Dim pos2 As Integer
        Dim ar() As String
        Dim strfolder As String
        Dim li As Integer
        Dim strjpgpath As String

        str = ""
        pos2 = InStrRev(flname, "\")
        strfolder = Microsoft.VisualBasic.Left(flname, pos2)
        strfilename = Microsoft.VisualBasic.Right(flname, Len(flname) - pos2)
        ar = Split(strfilename, ".")
        strbasename = ar(0)
        For li = 1 To UBound(ar) - 1
            strbasename = strbasename & "." & ar(li)
        Next
        strbasename = strbasename & "."
        strjpgpath = strfolder & strbasename & "jpg"


        ' Only a Normal form is maximized for the capture, and str = "n" records that it must be
        ' restored afterwards. A form that is already maximized or minimized keeps its state.
        If Me.WindowState = FormWindowState.Normal Then
            str = "n"
            Me.WindowState = FormWindowState.Maximized
        End If


        booldoinvoke = False
        picnetwork.Invalidate()

        ' The border is removed so it is not part of the capture, and it is not set back here.
        picnetwork.BorderStyle = BorderStyle.None
        Dim bit As New Bitmap(picnetwork.Width, picnetwork.Height)
        picnetwork.DrawToBitmap(bit, picnetwork.ClientRectangle)
        ' The capture replaces the control's image, and the previous image is disposed only after
        ' it has been replaced, so the control never holds a disposed image.
        Dim oldimg As System.Drawing.Image = picnetwork.Image
        picnetwork.Image = bit
        If oldimg IsNot Nothing Then oldimg.Dispose()
        picnetwork.Image.Save(strjpgpath, System.Drawing.Imaging.ImageFormat.Jpeg)
        picnetwork.Refresh()

        If str = "n" Then
            Me.WindowState = FormWindowState.Normal

        End If

        If dv > 0 Then
            booldoinvoke = False
            picnetwork.Invalidate()
            picnetwork.Refresh()
        End If

    End Sub


    ''' <summary>
    ''' For each ip row joined to sub_int_det through ip_index = ref, writes the host name as
    ''' &lt;name&gt;, then the interface type and sub-interface number on separate lines. Each row
    ''' takes three lines, and a host with several entries is repeated.
    ''' </summary>
    Private Sub savesubintinfo_tofile(ByVal sw As StreamWriter)
        sw.WriteLine("<subint information>")
        Dim rsubint As OleDbCommand = New OleDbCommand("SELECT [ip].[hostname],[ip].[interfacetype],[sub_int_det].[sun_int_num] FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref] ", con)
        Dim rsubintd As OleDbDataReader = rsubint.ExecuteReader
        Dim strm As String
        Dim i, nof As Integer


        Do While rsubintd.Read
            nof = rsubintd.FieldCount
            i = 0
            strm = rsubintd(0)
            strm = "<" & strm & ">"
            sw.WriteLine(strm)
            For i = 1 To nof - 1
                strm = ""
                ' An empty value is written as a blank line, which keeps the fixed number of lines
                ' per row.
                If CStr(rsubintd(i)) <> "" Then
                    strm = rsubintd(i)
                End If
                sw.WriteLine(strm)
            Next
        Loop
        rsubintd.Close()

    End Sub
    ''' <summary>
    ''' Writes the host, interface type and connection type of each ip row whose conn_type is not
    ''' UA, then [EOR]. The first query only measures the column count. Rows with a null conn_type
    ''' are also left out, because a comparison with null is never true in SQL.
    ''' </summary>
    Private Sub savedevconntype_tofile(ByVal sw As StreamWriter)

        sw.WriteLine("<dev_conntype>")
        Dim rconntypecoord As OleDbCommand = New OleDbCommand("select hostname,interfacetype,conn_type from ip where conn_type<>'UA'", con)
        Dim rreaderconntypecoord As OleDbDataReader = rconntypecoord.ExecuteReader
        Dim nof, i As Integer
        Dim strf As String


        nof = rreaderconntypecoord.FieldCount
        rreaderconntypecoord.Close()
        i = 0
        rconntypecoord = New OleDbCommand("select hostname,interfacetype,conn_type from ip where conn_type<>'UA'", con)
        rreaderconntypecoord = rconntypecoord.ExecuteReader
        Do While rreaderconntypecoord.Read()
            For i = 0 To nof - 1
                strf = rreaderconntypecoord(i)
                sw.WriteLine(strf)
            Next
            sw.WriteLine("[EOR]")
        Loop
        rreaderconntypecoord.Close()
    End Sub
    ''' <summary>
    ''' Writes every devicenames row as one line per column followed by [EOR]. The column count
    ''' comes from a first query, and the table is queried again to list the rows.
    ''' </summary>
    Private Sub savedevcoord_tofile(ByVal sw As StreamWriter)
        sw.WriteLine("<dev_coordinates>")
        Dim rdevname As OleDbCommand = New OleDbCommand("select * from devicenames", con)
        Dim rreaderdevname As OleDbDataReader = rdevname.ExecuteReader
        Dim nof, i As Integer
        Dim strf As String
        rreaderdevname.Read()
        nof = rreaderdevname.FieldCount
        rreaderdevname.Close()
        i = 0
        rdevname = New OleDbCommand("select * from devicenames", con)
        rreaderdevname = rdevname.ExecuteReader
        Do While rreaderdevname.Read()
            For i = 0 To nof - 1
                strf = rreaderdevname(i)
                sw.WriteLine(strf)
            Next
            sw.WriteLine("[EOR]")
        Loop
        rreaderdevname.Close()
    End Sub

    ''' <summary>
    ''' Uses the same layout for every switch_macaddr row: one line per column, then [EOR].
    ''' </summary>
    Private Sub saveswitchmacadd_tofile(ByVal sw As StreamWriter)
        sw.WriteLine("<switchmacaddress>")
        Dim rswitchmac As OleDbCommand = New OleDbCommand("SELECT * from switch_macaddr", con)
        Dim rreaderswitchmac As OleDbDataReader = rswitchmac.ExecuteReader
        Dim nof, i As Integer
        Dim strf As String
        rreaderswitchmac.Read()
        nof = rreaderswitchmac.FieldCount
        rreaderswitchmac.Close()
        i = 0
        rswitchmac = New OleDbCommand("SELECT * from switch_macaddr", con)
        rreaderswitchmac = rswitchmac.ExecuteReader
        Do While rreaderswitchmac.Read()
            For i = 0 To nof - 1
                strf = rreaderswitchmac(i)
                sw.WriteLine(strf)
            Next
            sw.WriteLine("[EOR]")
        Loop
        rreaderswitchmac.Close()
    End Sub
    ''' <summary>
    ''' For each eigrp_ip row joined to its eigrp_dev row through dev_no = ref, writes the first two
    ''' joined columns wrapped in &lt; and &gt;. Every later column goes on its own line, blank when
    ''' empty. With SELECT *, the column count and order come from both tables' definitions.
    ''' </summary>
    Private Sub saveeigrpinfo_tofile(ByVal sw As StreamWriter)
        ' save eigrp info into the data file
        sw.WriteLine("<eigrp information>")
        Dim reqrpinfo As OleDbCommand = New OleDbCommand("SELECT * FROM eigrp_dev INNER JOIN eigrp_ip ON [eigrp_dev].[dev_no]=[eigrp_ip].[ref] ", con)
        Dim readereqrpinfo As OleDbDataReader = reqrpinfo.ExecuteReader
        Dim nof, i As Integer
        Dim strf As String
        Do While readereqrpinfo.Read()
            nof = readereqrpinfo.FieldCount
            i = 0
            strf = readereqrpinfo(0)
            strf = "<" & strf & ">"
            sw.WriteLine(strf)
            strf = readereqrpinfo(1)
            strf = "<" & strf & ">"
            sw.WriteLine(strf)
            For i = 2 To nof - 1
                strf = ""
                If CStr(readereqrpinfo(i)) <> "" Then
                    strf = readereqrpinfo(i)
                End If
                sw.WriteLine(strf)
            Next
        Loop
        readereqrpinfo.Close()

    End Sub
    ''' <summary>
    ''' Writes one line from the description and title boxes, where each box's prompt text counts as
    ''' empty. Both filled gives desc#title, and only a description gives desc. Only a title gives a
    ''' space, #, then the title, and neither gives a single space. A description with line breaks
    ''' spans several lines.
    ''' </summary>
    Private Sub save_netdestofile(ByVal sw As StreamWriter)
        sw.WriteLine("<description>")
        If txtnetdes.Text = "Please enter the description of the lab here" Or txtnetdes.Text = "" Then
            If txtnetlabel.Text <> "" And txtnetlabel.Text <> "Enter the Lab Title here" Then
                sw.WriteLine(" " & "#" & txtnetlabel.Text)
            Else : sw.WriteLine(" ")
            End If
        Else
            If txtnetdes.Text <> "Please enter the description of the lab here" And txtnetdes.Text <> "" Then

                If txtnetlabel.Text <> "" And txtnetlabel.Text <> "Enter the Lab Title here" Then
                    sw.WriteLine(txtnetdes.Text & "#" & txtnetlabel.Text)
                Else : sw.WriteLine(txtnetdes.Text)

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the EIGRP layout for bgp_dev joined to bgp_ip. Ordering by ref keeps each device's rows
    ''' together in the file.
    ''' </summary>
    Private Sub savebgptbl_tofile(ByVal sw As StreamWriter)
        'save bgp bgp_conf table in the datafile
        ' 20081208 start
        sw.WriteLine("<bgp information>")
        Dim rbgpinfo As OleDbCommand = New OleDbCommand("SELECT * FROM bgp_dev INNER JOIN bgp_ip ON bgp_dev.dev_no = bgp_ip.ref order by bgp_ip.ref ", con)
        Dim readerbgpinfo As OleDbDataReader = rbgpinfo.ExecuteReader
        Dim nof, i As Integer
        Dim strf As String
        Do While readerbgpinfo.Read()
            nof = readerbgpinfo.FieldCount
            strf = readerbgpinfo(0)
            strf = "<" & strf & ">"
            sw.WriteLine(strf)
            strf = readerbgpinfo(1)
            strf = "<" & strf & ">"
            sw.WriteLine(strf)
            For i = 2 To nof - 1
                strf = ""
                If CStr(readerbgpinfo(i)) <> "" Then
                    strf = readerbgpinfo(i)
                End If
                sw.WriteLine(strf)
            Next
        Loop
        readerbgpinfo.Close()
    End Sub
    ''' <summary>
    ''' The select names dev_no and dev_name explicitly, so those two become the &lt; &gt; header
    ''' lines, followed by every ospf_ip column including ref.
    ''' </summary>
    Private Sub saveospfinfo_tofile(ByVal sw As StreamWriter)
        ' saveospfinfo table in the  data file 
        sw.WriteLine("<ospf information>")
        Dim rospfinfo As OleDbCommand = New OleDbCommand("SELECT [ospf_dev].[dev_no],[ospf_dev].[dev_name],ospf_ip.* FROM ospf_dev INNER JOIN ospf_ip ON [ospf_dev].[dev_no]=[ospf_ip].[ref] ", con)
        Dim readerospfinfo As OleDbDataReader = rospfinfo.ExecuteReader
        Dim nof, i As Integer
        Dim strf As String
        Do While readerospfinfo.Read()
            nof = readerospfinfo.FieldCount
            strf = readerospfinfo(0)
            strf = "<" & strf & ">"
            sw.WriteLine(strf)
            strf = readerospfinfo(1)
            strf = "<" & strf & ">"
            sw.WriteLine(strf)
            For i = 2 To nof - 1
                strf = ""
                If CStr(readerospfinfo(i)) <> "" Then
                    strf = readerospfinfo(i)
                End If
                sw.WriteLine(strf)
            Next
        Loop
        readerospfinfo.Close()
    End Sub
    ''' <summary>
    ''' Uses the same header-then-fields layout for the rout_dev and route_ip join.
    ''' </summary>
    Private Sub saveripinfo_tofile(ByVal sw As StreamWriter)
        sw.WriteLine("<routing information>")
        Dim rrouteinfo As OleDbCommand = New OleDbCommand("SELECT * FROM rout_dev INNER JOIN route_ip ON [rout_dev].[dev_no]=[route_ip].[ref] ", con)
        Dim readerrouteinfo As OleDbDataReader = rrouteinfo.ExecuteReader
        Dim nof, i As Integer
        Dim strf As String
        Do While readerrouteinfo.Read()
            nof = readerrouteinfo.FieldCount
            strf = readerrouteinfo(0)
            strf = "<" & strf & ">"
            sw.WriteLine(strf)
            strf = readerrouteinfo(1)
            strf = "<" & strf & ">"
            sw.WriteLine(strf)
            For i = 2 To nof - 1
                strf = ""
                If CStr(readerrouteinfo(i)) <> "" Then
                    strf = readerrouteinfo(i)
                End If
                sw.WriteLine(strf)
            Next
        Loop
        readerrouteinfo.Close()

    End Sub
    ''' <summary>
    ''' Treats configdata columns from index 2 on as one column per device, named by host name, like
    ''' those added in procto_insertdata_toconfiptable. For each such column it writes the device
    ''' type as &lt;type&gt;, then the host as [name]. It then writes one line per configdata row:
    ''' the first column's value, a colon and the device's value. configdata is re-queried for every
    ''' column, so the work grows with columns times rows.
    ''' </summary>
    Private Sub savedevinfo_tofile(ByVal sw As StreamWriter) '21jul09 start
        Dim rdevicens As OleDbCommand
        Dim str As String = ""
        Dim strcap As String
        Dim strfildvalue As String = ""

        rdevicens = New OleDbCommand("select * from configdata ", con)
        Dim rre As OleDbDataReader = rdevicens.ExecuteReader
        rre.Read()
        Dim rtempdevicety As OleDbDataReader
        Dim novlat, i As Integer
        novlat = rre.FieldCount
        rre.Close()

        For i = 2 To novlat - 1

            rdevicens = New OleDbCommand("select * from configdata ", con)
            rre = rdevicens.ExecuteReader
            rre.Read()
            ' The column name is the host name, used both in the type lookup and in the [name]
            ' line.
            strcap = rre.GetName(i)
            strfildvalue = rre(i)
            rre.Close()

            ' Finds the host's device type through devicenames.ref = devicetemplate.device_index.
            ' Only the first matching row is used.
            rdevicens = New OleDbCommand("SELECT [devicetemplate].[device], [devicenames].[hostname] FROM devicetemplate  INNER JOIN devicenames ON [devicetemplate].[device_index]=[devicenames].[ref] where [devicenames].[hostname] = ? ", con)
            rdevicens.Parameters.AddWithValue("@hostname", strcap)
            rtempdevicety = rdevicens.ExecuteReader
            If rtempdevicety.HasRows Then
                rtempdevicety.Read()
                str = "<" & rtempdevicety(0) & ">"
            End If
            rtempdevicety.Close()

            sw.WriteLine(str)
            str = "[" & strcap & "]"
            sw.WriteLine(str)

            rdevicens = New OleDbCommand("select * from configdata ", con)
            Dim rreadernetwork As OleDbDataReader = rdevicens.ExecuteReader
            Do While rreadernetwork.Read()
                strfildvalue = rreadernetwork(i)
                str = rreadernetwork(0) & ":" & strfildvalue
                sw.WriteLine(str)
            Loop
            rreadernetwork.Close()
        Next
        rre.Close()

    End Sub
    ''' <summary>
    ''' Checks the lab title, then the description. For each one that is empty or still shows its
    ''' prompt, the user is asked whether to enter it. Yes clears the box, focuses it and returns
    ''' False. A Yes for the title returns at once, so the description question is skipped.
    ''' Answering No to both, or having both filled, returns True.
    ''' </summary>
    Private Function procto_savelabtitandlabdes() As Boolean

        procto_savelabtitandlabdes = True
        If txtnetlabel.Text = "Enter the Lab Title here" Or txtnetlabel.Text = "" Then
            ' MessageBox.Show returns a DialogResult whose Yes value equals vbYes, so the Integer
            ' comparison works.
            Dim rspo1 As Integer = MessageBox.Show("Do you want to enter the lab title?", "Lab Title", MessageBoxButtons.YesNo)
            If rspo1 = vbYes Then
                txtnetlabel.Text = ""
                txtnetlabel.Focus()
                procto_savelabtitandlabdes = False

                Exit Function
            End If
        End If
        ' 20080520

        If txtnetdes.Text = "Please enter the description of the lab here" Or txtnetdes.Text = "" Then
            Dim rspo3 As Integer = MessageBox.Show("Do you want to enter the lab description?", "Lab Description", MessageBoxButtons.YesNo)
            If rspo3 = vbYes Then
                txtnetdes.Text = ""
                txtnetdes.Focus()
                procto_savelabtitandlabdes = False

            End If
        End If


    End Function
    'delete exisitng columns
    'create one column for each device name in configdata table
    Private Sub procto_insertdata_toconfiptable()

        ' fetch no of devices and network components excluding sources from diagram

        Dim rtablecolname As OleDbCommand
        Dim devname() As String = fetch_totalnumof_devices()
        delcol()
        Dim i As Integer
        For i = 0 To UBound(devname)
            ' Column names cannot be OleDb parameters, so each device name is concatenated into
            ' the ALTER as is. A name that is not a valid column identifier makes it fail.
            rtablecolname = New OleDbCommand("ALTER TABLE configdata ADD COLUMN " & devname(i) & " MEMO ", con)
            rtablecolname.ExecuteNonQuery()
        Next

        '01 sep 08 start dev_rout, devospf,devi,devbgp tables are created
        '02 mar 09 start
        Dim l As Integer = 1
        ' Device i gets dev_no i + 1 in rout_dev, ospf_dev, eigrp_dev and bgp_dev, so one number
        ' identifies the device in all four. The save routines join dev_no to ref to write each
        ' protocol's rows under its device. An empty name array makes UBound -1, so no loop runs.
        For i = 0 To UBound(devname)
            rtablecolname = New OleDbCommand("INSERT into rout_dev  (dev_no,dev_name) values(" & l & ", ?)", con)
            rtablecolname.Parameters.AddWithValue("@dev_name", devname(i))
            rtablecolname.ExecuteNonQuery()
            rtablecolname = New OleDbCommand("INSERT into ospf_dev  (dev_no,dev_name) values(" & l & ", ?)", con)
            rtablecolname.Parameters.AddWithValue("@dev_name", devname(i))
            rtablecolname.ExecuteNonQuery()
            rtablecolname = New OleDbCommand("INSERT into eigrp_dev  (dev_no,dev_name) values(" & l & ", ?)", con)
            rtablecolname.Parameters.AddWithValue("@dev_name", devname(i))
            rtablecolname.ExecuteNonQuery()
            rtablecolname = New OleDbCommand("INSERT into bgp_dev  (dev_no,dev_name) values(" & l & ", ?)", con)
            rtablecolname.Parameters.AddWithValue("@dev_name", devname(i))
            rtablecolname.ExecuteNonQuery()
            l = l + 1
        Next


        '02 mar 09 finish
        '01 sep 08 finish
        For i = 0 To UBound(devname)
            ' Copies default1 into each new device column on every row, so each device starts with
            ' the default values. This relies on the columns added above.
            rtablecolname = New OleDbCommand("UPDATE configdata SET " & devname(i) & " = default1 ", con)
            rtablecolname.ExecuteNonQuery()
        Next
        procto_saveipmaskdet()
        procto_loadipmaskdet_toiptable()
        'load ip and mask to corresponding fields in ip table
    End Sub
End Class
