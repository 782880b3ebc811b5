' Loads a saved network diagram file (*.dgm) back into the form. The file's sections feed the
' sub_int_det table, the connector Line shapes, the device array useddev and the description box,
' and the ip and sub_int_det tables then supply the interface label strings kept in strint_text.
' procto_openconf drives the sequence: it resets shared state, rewrites the database from the file
' and then calls paintpic, which paints connectors first and loads interface labels after. The
' pic_refresh flag decides whether paintpic rebuilds lines and devices from the file or keeps what
' is already in memory, and procto_loadsubinterfaces clears it at the end of each paint.
Imports System.Data.OleDb
Imports System.IO
Imports System.Collections.Generic
Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form

    'purpose : to open the selected configuration
    '          file
    'input  : none
    'output : none
    Private Sub procto_openconf()
        ' The wait cursor stays for the whole load, including the database work, and is restored
        ' at the end whether or not a file was chosen.
        Me.Cursor = Cursors.WaitCursor
        Dim fd As New OpenFileDialog
        Dim strfname As String = ""
        fd.Filter = "netmap(*.dgm)|*.dgm"
        fd.InitialDirectory = gstrpath & "/user_conf/"
        fd.Title = "Open Network File"
        ' Cancelling the dialog leaves strfname empty, so the block below is skipped and nothing
        ' in memory or in the database changes.
        If fd.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strfname = fd.FileName
        End If
        If strfname <> "" Then
            ' useddev is reset to a single spare column; procto_paintconnectors later resizes it
            ' to the device count read from the database.
            ReDim useddev(4, 0)
            init_txtclk = True
            init_txtclk1 = True
            picedit = True
            Dim i As Integer
            pgmexit()
            picnetwork.Image = Nothing
            ' Only the first ln entries of Line1 hold live shapes, so each one is detached from
            ' ShapeCon and blanked before the arrays are rebuilt from the new file.
            For i = 0 To ln - 1
                ShapeCon.Shapes.Remove(Line1(i))
                Line1(i).Visible = False
                Line1(i).Name = ""
            Next
            opennetmap(strfname)
            ' The order matters: sub_int_det is rewritten from the file here before paintpic reads
            ' it back through procto_loadsubinterfaces.
            subint_infofromfile(strfname)
            line_startendx_fromfile(strfname)
            picnetwork.Image = Nothing
            paintpic(strfname)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ' purpose : to draw shapes  
    '         : on the panel
    ' input   : file name
    ' output  : none
    Private Sub paintpic(Optional ByVal strfname As String = "")
        ' When pic_refresh is True, the existing lines are kept and procto_paintconnectors skips
        ' its file and database work; otherwise the line list is emptied so the connectors section
        ' can rebuild it from index 0.
        If pic_refresh = False Then
            ln = 0
            ReDim Line1(0)
        End If
        ' procto_loadinterfaces must run before procto_loadsubinterfaces, because only the former
        ' resets strint_text and the latter appends to it.
        procto_paintconnectors(strfname)
        procto_loadinterfaces()
        procto_loadsubinterfaces()
    End Sub

    'purpose    : to load 
    '            subinterface
    '            details
    'input      : none
    'output     : none
    Private Sub procto_loadsubinterfaces()
        Dim interface_name, portion_one, portion_two, portport As String
        Dim slotnumber() As String
        Dim txtpart1, txtpart2 As String
        Dim strtext As String
        Dim lblsubint_x, lblsubint_y As Integer
        ' Appends one label per subinterface row to strint_text, after the interface labels
        ' already there, using the same abbreviation as procto_loadinterfaces; rows here are not
        ' filtered by label position.
        Dim cmd As New OleDb.OleDbCommand("SELECT [ip].[interfacetype],[sub_int_det].[label_x],[sub_int_det].[label_y] FROM ip INNER JOIN sub_int_det ON [ip].[ip_index]=[sub_int_det].[ref]", con)
        Dim reader As OleDb.OleDbDataReader = cmd.ExecuteReader
        While (reader.Read())
            interface_name = reader(0)
            lblsubint_x = reader(1)
            lblsubint_y = reader(2)
            txtpart1 = interface_name
            ' The text before the first slash is cut to its first and last character, and the part
            ' after the slash becomes txtpart1; e.g. "FastEthernet0/1" gives portion_one "F0" and
            ' txtpart1 "1", so the label is "F0/1".
            slotnumber = Split(interface_name, "/", , CompareMethod.Binary)
            portion_one = ""
            If UBound(slotnumber) > 0 Then
                portion_one = Microsoft.VisualBasic.Left(slotnumber(0), 1)
                portport = Microsoft.VisualBasic.Right(slotnumber(0), 1)
                portion_one = portion_one & portport
                txtpart1 = slotnumber(1)
            End If
            ' A part longer than one character is cut to its first and last character; e.g.
            ' "Serial0" with no slash gives "S0".
            If Len(txtpart1) > 1 Then
                strtext = Microsoft.VisualBasic.Left(txtpart1, 1)
                portion_two = Microsoft.VisualBasic.Right(txtpart1, 1)
                portport = Microsoft.VisualBasic.Left(portion_two, 1)
                ' Codes 49 to 57 are the digits 1 to 9; for any other last character, the last
                ' character of the whole interface name is used instead, which differs from
                ' txtpart1's last character only when the name has more than one slash.
                If Not (Asc(portport) >= 49 And Asc(portport) <= 57) Then
                    portion_two = Microsoft.VisualBasic.Right(interface_name, 1)
                End If
                txtpart2 = strtext & portion_two
            Else
                txtpart2 = txtpart1
            End If
            If portion_one <> "" Then
                strtext = portion_one & "/" & txtpart2
            Else
                strtext = txtpart2
            End If
            ' Each entry has the form text#x#y, e.g. "F0/1#120#45". It is written into the spare
            ' last slot before the array grows by one, so the array always ends with one empty
            ' element.
            strint_text(UBound(strint_text)) = strtext & "#" & lblsubint_x & "#" & lblsubint_y
            ReDim Preserve strint_text(UBound(strint_text) + 1)
        End While
        reader.Close()
        ' Clearing pic_refresh here means a refresh-mode paint applies to one call of paintpic
        ' only.
        pic_refresh = False
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub

    ' purpose : to load interfaces
    ' input   : none
    ' output  : none
    Private Sub procto_loadinterfaces()
        Dim txtpart1 As String
        Dim txtpart2 As String
        Dim slotnumber() As String
        Dim portion_one, portion_two, portport As String
        Dim strtext As String
        Dim lblsubint_x, lblsubint_y As Integer
        ' Starts strint_text afresh and fills it with one label per connected interface, in the
        ' same text#x#y form used for subinterfaces.
        Dim cmd As New OleDbCommand("SELECT interfacetype,label_x,label_y from ip where connected = true", con)
        ReDim strint_text(0)
        Dim interface_name As String
        Dim reader As OleDbDataReader = cmd.ExecuteReader()
        While (reader.Read())
            ' Rows whose label_x is 0 get no label; label_y is not checked.
            If reader(1) <> 0 Then
                interface_name = reader(0)
                lblsubint_x = reader(1)
                lblsubint_y = reader(2)
                txtpart1 = interface_name
                slotnumber = Split(interface_name, "/", , CompareMethod.Binary)
                portion_one = ""
                If UBound(slotnumber) > 0 Then
                    portion_one = Microsoft.VisualBasic.Left(slotnumber(0), 1)
                    portport = Microsoft.VisualBasic.Right(slotnumber(0), 1)
                    portion_one = portion_one & portport
                    txtpart1 = slotnumber(1)
                End If
                If Len(txtpart1) > 1 Then
                    strtext = Microsoft.VisualBasic.Left(txtpart1, 1)
                    portion_two = Microsoft.VisualBasic.Right(txtpart1, 1)
                    portport = Microsoft.VisualBasic.Left(portion_two, 1)
                    If Not (Asc(portport) >= 49 And Asc(portport) <= 57) Then
                        portion_two = Microsoft.VisualBasic.Right(interface_name, 1)
                    End If
                    txtpart2 = strtext & portion_two
                Else
                    txtpart2 = txtpart1
                End If
                If portion_one <> "" Then
                    strtext = portion_one & "/" & txtpart2
                Else
                    strtext = txtpart2
                End If
                strint_text(UBound(strint_text)) = strtext & "#" & lblsubint_x & "#" & lblsubint_y
                ReDim Preserve strint_text(UBound(strint_text) + 1)
            End If
        End While
        reader.Close()
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub

    ' purpose : to paint connectors
    ' on the form
    ' input   : file name
    ' output  : none
    Private Sub procto_paintconnectors(ByVal fname As String)
        Dim cmd As OleDbCommand
        Dim reader As OleDbDataReader
        Dim i As Integer
        Dim fs As FileStream
        Dim str1 As String
        Dim sr As StreamReader
        Dim linecolor As String = ""
        ' This reads as (pic_refresh = False) = True, so the body runs only when pic_refresh is
        ' False.
        If pic_refresh = False = True Then
            If File.Exists(fname) Then

                fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                ln = 0

                'line color
                While sr.Peek <> -1
                    str1 = sr.ReadLine
                    str1 = Trim(str1)

                    ' Everything from the "<connectors>" marker to the end of the file is read as
                    ' records of five lines: X1, X2, Y1, Y2 and a color line, in that order.
                    If str1 = "<connectors>" Then
                        While sr.Peek <> -1
                            str1 = sr.ReadLine
                            str1 = Trim(str1)
                            ' create_linecontrol is called for every record, but ln advances only
                            ' when the fifth line contains "Color", so a record without it is
                            ' overwritten by the next record at the same index.
                            create_linecontrol()
                            Line1(ln).X1 = str1
                            str1 = sr.ReadLine
                            str1 = Trim(str1)
                            Line1(ln).X2 = str1
                            str1 = sr.ReadLine
                            str1 = Trim(str1)
                            Line1(ln).Y1 = str1
                            str1 = sr.ReadLine
                            str1 = Trim(str1)
                            Line1(ln).Y2 = str1
                            str1 = sr.ReadLine
                            str1 = Trim(str1)
                            If InStr(str1, "Color", CompareMethod.Binary) > 0 Then
                                linecolor = Trim(str1)
                                ' The color line looks like "Color [Red]": the second
                                ' space-separated word is "[Red]", and dropping its first and last
                                ' characters leaves "Red".
                                Dim line() As String = Split(linecolor, " ", , CompareMethod.Binary)
                                linecolor = line(1)
                                linecolor = Microsoft.VisualBasic.Left(linecolor, Len(linecolor) - 1)
                                linecolor = Microsoft.VisualBasic.Right(linecolor, Len(linecolor) - 1)
                                procto_assignbordercolorto_line(linecolor)
                                ln = ln + 1
                            End If
                        End While
                    End If
                End While
                sr.Close()
            End If
            cmd = New OleDbCommand("SELECT [devicetemplate].[device], [devicenames].[hostname], [devicenames].[xpos], [devicenames].[ypos] FROM devicetemplate INNER JOIN devicenames ON [devicetemplate].[device_index]=[devicenames].[ref]", con)
            reader = cmd.ExecuteReader
            ' The join query is run once just to count the rows, so useddev can be sized before it
            ' is filled; the extra column from ReDim (4, dv) stays as a spare.
            dv = 0
            While reader.Read()
                dv = dv + 1
            End While
            reader.Close()
            ReDim Preserve useddev(4, dv)
            i = 0
            cmd = New OleDbCommand("SELECT [devicetemplate].[device], [devicenames].[hostname], [devicenames].[xpos], [devicenames].[ypos] FROM devicetemplate INNER JOIN devicenames ON [devicetemplate].[device_index]=[devicenames].[ref]", con)
            reader = cmd.ExecuteReader
            While reader.Read()
                ' Rows 0 to 3 of useddev hold xpos, ypos, device model and hostname for device i;
                ' row 4 gets the icon path in the next pass.
                useddev(0, i) = reader(2)
                useddev(1, i) = reader(3)
                useddev(2, i) = reader(0)
                useddev(3, i) = reader(1)
                i = i + 1
            End While
            reader.Close()

            i = 0

            '<<<<<<<find(used devices)>>>>>>>>
            cmd = New OleDbCommand("SELECT [devicetemplate].[device], [devicenames].[hostname], [devicenames].[xpos], [devicenames].[ypos] FROM devicetemplate INNER JOIN devicenames ON [devicetemplate].[device_index]=[devicenames].[ref]", con)
            reader = cmd.ExecuteReader
            While reader.Read()
                ' The model name picks the router, switch or PC icon. strico is not reset for each
                ' row, so a model outside these lists gets whatever path strico last held.
                If reader(0) = "2501" Or reader(0) = "2503" Or reader(0) = "2610" Or reader(0) = "2620" Or reader(0) = "805" _
                 Or reader(0) = "806" Or reader(0) = "1710" Or reader(0) = "1720" Or reader(0) = "2621" Or reader(0) = "3620" _
                 Or reader(0) = "3640" Or reader(0) = "2610XM" Or reader(0) = "2620XM" Or reader(0) = "1905" Or reader(0) = "1921" _
                 Or reader(0) = "1941" Or reader(0) = "2611XM" Or reader(0) = "2621XM" Then
                    strico = gstrpath & "/router.ico"
                ElseIf reader(0) = "2950" Or reader(0) = "1912" Or reader(0) = "2960-24TT-L" Or reader(0) = "2960-8TC-L" _
                 Or reader(0) = "2970G-24T" Or reader(0) = "2960S-24PS-L" Then
                    strico = gstrpath & "/switch.ico"
                ElseIf reader(0) = "PC" Then
                    strico = gstrpath & "/Pc04.ico"
                End If

                ' Icon paths are matched to devices by position i, in the order the query returns
                ' rows, as in the previous pass.
                useddev(4, i) = strico
                i = i + 1
            End While
            reader.Close()

            If File.Exists(fname) Then
                fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                While sr.Peek <> -1
                    str1 = sr.ReadLine
                    str1 = Trim(str1)
                    ' Only the first "<deviceindex>" marker is used; the three lines after it go
                    ' into r, s and p in that order.
                    If str1 = "<deviceindex>" Then
                        str1 = sr.ReadLine
                        str1 = Trim(str1)
                        r = str1
                        str1 = sr.ReadLine
                        str1 = Trim(str1)
                        s = str1
                        str1 = sr.ReadLine
                        str1 = Trim(str1)
                        p = str1
                        Exit While
                    End If
                End While
                sr.Close()
            End If
            txtnetdes.Text = ""
            Dim linewithoutpara As String
            If File.Exists(fname) Then
                fs = New FileStream(fname, FileMode.Open, FileAccess.Read)
                sr = New StreamReader(fs)
                While sr.Peek <> -1
                    str1 = sr.ReadLine
                    str1 = Trim(str1)
                    ' The first line after "<description>" is handed to checkfornetlable rather
                    ' than added to the text box, unless that line is already "<connectors>".
                    If str1 = "<description>" Then Exit While
                End While
                str1 = sr.ReadLine
                str1 = Trim(str1)
                If str1 = "<connectors>" Then
                Else
                    linewithoutpara = str1
                    checkfornetlable(linewithoutpara)
                End If
                While str1 <> "<connectors>"
                    str1 = sr.ReadLine
                    str1 = Trim(str1)
                    If str1 = "<connectors>" Then
                        Exit While
                    Else
                        ' Each later line is added with a line break before it, so the box text
                        ' starts with a new line.
                        txtnetdes.Text = txtnetdes.Text & vbNewLine & str1
                    End If
                End While
                sr.Close()
                ' init_txtclk is cleared when the box ends up holding only the placeholder prompt,
                ' or when the file gave no description and the prompt is put in.
                If txtnetdes.Text = "Please enter the Description of the Network here" & vbNewLine Then init_txtclk = False
                If txtnetdes.Text = "" Then
                    txtnetdes.Text = "Please enter the Description of the Network here" & vbNewLine
                    init_txtclk = False
                End If
            End If
        End If
        booldoinvoke = False
        ' Refresh repaints picnetwork at once rather than waiting for the paint queued by
        ' Invalidate.
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub

    ' purpose : to assign border color to 
    '           line
    ' input   : string for connector
    ' output  : none
    Private Sub procto_assignbordercolorto_line(ByVal strlinebordercolor As String)
        ' Sets the color of the line at the current index ln, so it must be called before ln is
        ' advanced; names other than these four leave the line's color and width unchanged.
        If strlinebordercolor = "Black" Then
            Line1(ln).BorderColor = Color.Black
            Line1(ln).BorderWidth = 2
        ElseIf strlinebordercolor = "LightPink" Then
            Line1(ln).BorderColor = Color.LightPink
            Line1(ln).BorderWidth = 2
        ElseIf strlinebordercolor = "LightGreen" Then
            Line1(ln).BorderColor = Color.LightGreen
            Line1(ln).BorderWidth = 2
        ElseIf strlinebordercolor = "Red" Then
            Line1(ln).BorderColor = Color.Red
            Line1(ln).BorderWidth = 2
        End If
    End Sub

    ''' <summary>
    ''' Fills useddev in one pass, growing its last dimension by one column per row and giving each
    ''' device an icon path by model, as procto_paintconnectors does; useddev must already have at
    ''' least column 0 when this is called.
    ''' </summary>
    Private Sub fetch_picdet()
        Dim cmd As New OleDbCommand("SELECT devicetemplate.device, devicenames.hostname, devicenames.xpos, devicenames.ypos FROM devicetemplate INNER JOIN devicenames ON devicetemplate.device_index = devicenames.ref", con)
        Dim reader As OleDbDataReader = cmd.ExecuteReader
        Dim i As Integer
        While reader.Read()
            If reader(0) = "2501" Or reader(0) = "2503" Or reader(0) = "2610" Or reader(0) = "2620" Or reader(0) = "805" _
                    Or reader(0) = "806" Or reader(0) = "1710" Or reader(0) = "1720" Or reader(0) = "2621" Or reader(0) = "3620" _
                    Or reader(0) = "3640" Or reader(0) = "2610XM" Or reader(0) = "2620XM" Or reader(0) = "1905" Or reader(0) = "1921" _
                    Or reader(0) = "1941" Or reader(0) = "2611XM" Or reader(0) = "2621XM" Then
                strico = gstrpath & "/router.ico"
            ElseIf reader(0) = "2950" Or reader(0) = "1912" Or reader(0) = "2960-24TT-L" Or reader(0) = "2960-8TC-L" _
                 Or reader(0) = "2970G-24T" Or reader(0) = "2960S-24PS-L" Then
                strico = gstrpath & "/switch.ico"
            ElseIf reader(0) = "PC" Then
                strico = gstrpath & "/Pc04.ico"
            End If
            useddev(0, i) = reader(2)
            useddev(1, i) = reader(3)
            useddev(2, i) = reader(0)
            useddev(3, i) = reader(1)
            useddev(4, i) = strico
            i = i + 1
            ' ReDim Preserve can only change the last dimension, so devices are stored as columns;
            ' the array ends with one spare column.
            ReDim Preserve useddev(4, i)
        End While
        reader.Close()
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub

    ' purpose :to assign the 
    '          subinterface name
    '          read from file to 
    '          database
    ' input : filename 
    ' ouput : none
    Private Sub subint_infofromfile(ByVal strfilename As String)
        Dim fs As FileStream
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str4 As String = ""
        Dim strfielddatatype() As String
        fs = New FileStream(strfilename, FileMode.Open, FileAccess.Read)
        Dim sr As StreamReader = New StreamReader(fs)
        Try
        While sr.Peek <> -1
            str1 = sr.ReadLine
            str1 = Trim(str1)
            ' The file is read only as far as the "<sub_int_inforamtion>" marker here, and the
            ' lines that follow are the table's rows. If the marker is absent, the whole file is
            ' used up and no rows are inserted.
            If str1 = "<sub_int_inforamtion>" Then Exit While
        End While
        ' The first row of sub_int_det is read only to get the column names and .NET type names,
        ' which fix the column order the file's values must follow.
        Dim cmd As New OleDbCommand("select * from sub_int_det", con)
        Dim rdr As OleDbDataReader = cmd.ExecuteReader
        rdr.Read()
        Dim dc, j As Integer
        dc = rdr.FieldCount - 1
        Dim strfname As String
        ReDim strfielddatatype(dc)
        For j = 0 To dc
            strfname = rdr.GetName(j)
            str2 = str2 & strfname & ","
            strfielddatatype(j) = rdr.GetFieldType(j).ToString()
        Next j
        rdr.Close()
        ' Drops the trailing comma, e.g. "a,b,c," becomes "a,b,c".
        str2 = Microsoft.VisualBasic.Left(str2, Len(str2) - 1)
        Dim m As Integer
        Dim co As Integer = 0
        Dim fieldvals As New List(Of Object)
        ' The table is emptied before any rows are read, so after this call it holds exactly the
        ' rows in the file's section.
        cmd = New OleDbCommand("delete * from sub_int_det", con)
        cmd.ExecuteNonQuery()
        While sr.Peek <> -1
            str1 = sr.ReadLine
            str1 = Trim(str1)
            ' The section ends at either of these markers or at the end of the file; values read
            ' after the last EOR line are not inserted.
            If str1 = "<deviceindex>" Or str1 = "<line_startendpoint_inforamtion>" Then
                Exit While
            End If
            m = InStr(str1, "EOR")
            ' A line starting with "EOR" closes a record. With three columns, the lines "5", "10",
            ' "20", "EOR" give "insert into sub_int_det(a,b,c) values(?,?,?)" with 5, 10 and 20
            ' bound in that order, since OleDb parameters are positional.
            If m = 1 Then
                str4 = Microsoft.VisualBasic.Left(str4, Len(str4) - 1)
                cmd = New OleDbCommand("insert into sub_int_det(" & str2 & ") values(" & str4 & ")", con)
                For Each fieldval As Object In fieldvals
                    cmd.Parameters.AddWithValue("?", fieldval)
                Next
                cmd.ExecuteNonQuery()
                str4 = ""
                fieldvals.Clear()
                co = 0
            Else
                ' Each value is converted to the type of column co; a record with more values than
                ' the table has columns runs past the end of strfielddatatype and raises an
                ' exception.
                fieldvals.Add(fieldvalue_fortype(str1, strfielddatatype(co)))
                str4 = str4 & "?" & ","
                co = co + 1
            End If
        End While
        Finally
        sr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Converts one text value from the file to the column type named by strtype, e.g. "42" with
    ''' "System.Int32" gives the integer 42.
    ''' </summary>
    Private Function fieldvalue_fortype(ByVal strval As String, ByVal strtype As String) As Object
        Dim t As Type = Type.GetType(strtype)
        ' A type name that Type.GetType cannot resolve, or the String type, keeps the text as it
        ' is.
        If t Is Nothing OrElse t Is GetType(String) Then Return strval
        ' An empty value for a non-string column is stored as a database null.
        If strval = "" Then Return DBNull.Value
        ' Text that does not parse as the type makes Convert.ChangeType throw, which stops the
        ' import once the Finally block has closed the file.
        Return Convert.ChangeType(strval, t)
    End Function
End Class
