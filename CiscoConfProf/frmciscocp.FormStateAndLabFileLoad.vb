Imports System.Data.OleDb
Imports System.IO
Partial Public Class frmciscocp
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up and tears down the main form and loads the default network from disk into the
    ''' database. On load, the form resets its flags, restores the saved window bounds, clears the
    ''' simulation tables and refills them from the default .exp file, then builds ten hidden
    ''' lab-progress slots in Panel4. When the user closes the form, it refuses while blnisfrunning
    ''' or gblnconsole is set; otherwise it saves the window settings, deletes the netsimgui marker
    ''' file, saves lab completion and resets the lab globals. Table names are shared variables set
    ''' by assigndeftableto_variables or proctosetdeftblnametovariable, so every query here depends
    ''' on which of those ran last.
    ''' </summary>
    Private lblincsteps() As Label
    ''' <summary>
    ''' The three arrays are parallel: index n holds the header label, step label and read-only
    ''' textbox of progress slot n. txtlabsteps holds Labels despite its prefix.
    ''' </summary>
    Private txtlabsteps() As Label
    Private txtincsteps() As TextBox

    ''' <summary>
    ''' Reads load_labs.txt as key=value lines. A "labname" line equal to lab_name arms the flag,
    ''' and the next "labpath" line gives the result. For example, "labname = Lab A" followed by
    ''' "labpath = labs/a.txt", with lab_name "Lab A", returns "labs/a.txt". A missing file or no
    ''' match returns "".
    ''' </summary>
    Private Function functoret_labpath() As String
        Dim labname As String = ""
        Dim blnretvalue As Boolean = False
        Dim labfilepath As String = gstrpath & "/load_labs.txt"
        Dim intcnt As Integer = 0
        Dim fname As String = ""
        Dim vartxt As String = ""
        Dim vartxt1 As String = ""
        Dim strarr() As String
        Dim readstr As String


        If File.Exists(labfilepath) Then
            Dim reader As New FileStream(labfilepath, FileMode.Open, FileAccess.Read)
            Dim writer As New StreamReader(reader)

            Do While writer.Peek() <> -1
                readstr = writer.ReadLine()
                readstr = Trim(readstr)
                ' A blank line ends the search with a message. The empty readstr is returned, so
                ' the caller sees the same "" as for "not found".
                If readstr = "" Then
                    MsgBox("This version doesn't support this lab", MsgBoxStyle.Information)
                    writer.Close()
                    Return readstr
                End If
                strarr = Split(readstr, "=")
                strarr(0) = Trim(strarr(0))
                If strarr(0) = "labname" Then
                    labname = Trim(strarr(1))
                    ' The flag is never cleared once set. A later non-matching labname line does
                    ' not disarm it, but the Exit Do on the first following labpath ends the
                    ' search anyway.
                    If labname = lab_name Then
                        blnretvalue = True
                    End If
                ElseIf strarr(0) = "labpath" Then
                    If blnretvalue = True Then
                        fname = Trim(strarr(1))
                        Exit Do
                    End If
                End If
            Loop
            writer.Close()
        End If
        Return fname
    End Function

    ''' <summary>
    ''' Only a user-initiated close does anything here. Other close reasons skip saving settings and
    ''' resetting the lab state.
    ''' </summary>
    Private Sub frmciscocp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' While blnisfrunning is set, the close is cancelled silently, with no message.
                If blnisfrunning = True Then
                    e.Cancel = True
                    Exit Sub
                Else
                    If gblnconsole Then
                        e.Cancel = True
                        MsgBox("Close the console window", MsgBoxStyle.OkOnly, "CYDEVEX")
                        Exit Sub
                    End If
                    ' The window bounds are saved first, while the form still has its final size
                    ' and position. The lab globals are reset afterwards.
                    Me.Cursor = Cursors.WaitCursor
                    proctosave_formsettings()
                    checkfor_ccpopened()
                    save_labcompleted()
                    blnlabmanual = False
                    gintlabcomplete = 0
                    gintlabind = 0
                    gintprevlabind = 0
                    gblnlabsuccess = False

                    intlabattemptedcnt = 0
                    Try
                        ' Every open form named frmlabs is closed and disposed. Any exception from
                        ' this loop is swallowed, so the main form still closes.
                        For Each f In Application.OpenForms
                            If f.name = "frmlabs" Then
                                f.close()
                                f.dispose()
                            End If
                        Next
                    Catch ex As Exception
                    End Try
                    Me.Cursor = Cursors.Default

                End If

        End Select
    End Sub

    ''' <summary>
    ''' Deletes the labs/netsimgui.txt marker file if present. It has no effect when the file is
    ''' absent.
    ''' </summary>
    Private Sub checkfor_ccpopened()
        Dim strfname As String = gstrpath & "/labs/netsimgui.txt"
        If File.Exists(strfname) = True Then
            File.Delete(strfname)
        End If
    End Sub
    ''' <summary>
    ''' Writes through the VB SaveSetting store under appname "CiscoConfProf". When maximized, only
    ''' Max is written, as CStr of the enum, so "2". The earlier Left/Top/Width/Height are kept for
    ''' the next normal-size restore. When normal, the bounds are written and Max becomes "0". When
    ''' minimized, nothing is written.
    ''' </summary>
    Private Sub proctosave_formsettings()

        If (Me.WindowState = FormWindowState.Maximized) Then
            ' Save the form state of a nonminimized window.
            SaveSetting(appname:="CiscoConfProf", _
            section:="frmciscocp", key:="Max", setting:=CStr(FormWindowState.Maximized))

        ElseIf Me.WindowState = FormWindowState.Normal Then
            ' Save the form bounds if the window state is normal.
            SaveSetting(appname:="CiscoConfProf", _
            section:="frmciscocp", key:="Left", setting:=CStr(Me.Left))

            SaveSetting(appname:="CiscoConfProf", _
            section:="frmciscocp", key:="Top", setting:=CStr(Me.Top))


            SaveSetting(appname:="CiscoConfProf", _
            section:="frmciscocp", key:="Width", setting:=CStr(Me.Width))

            SaveSetting(appname:="CiscoConfProf", _
            section:="frmciscocp", key:="Height", setting:=CStr(Me.Height))

            ' Save the normal state of the window.
            SaveSetting(appname:="CiscoConfProf", section:="frmciscocp", _
            key:="Max", setting:="0")

        End If

    End Sub
    ''' <summary>
    ''' Reads back what proctosave_formsettings wrote, with "" as the default for each key. An empty
    ''' Max means nothing was ever saved, so the designer layout stays.
    ''' </summary>
    Private Sub procto_restoreform_settings()
        ' Restore the location and size of the form from the saved settings.

        Dim sglLeft As String
        Dim sglTop, sglWidth, sglHeight As String

        Dim strState As String

        sglLeft = GetSetting(appname:="CiscoConfProf", _
        section:="frmciscocp", key:="Left", Default:="")

        sglTop = GetSetting(appname:="CiscoConfProf", _
        section:="frmciscocp", key:="Top", Default:="")

        sglWidth = GetSetting(appname:="CiscoConfProf", _
        section:="frmciscocp", key:="Width", Default:="")

        sglHeight = GetSetting(appname:="CiscoConfProf", _
            section:="frmciscocp", key:="Height", Default:="")

        strState = GetSetting(appname:="CiscoConfProf", _
        section:="frmciscocp", key:="Max", Default:="")

        ' Set the window state, location, and size. Note that
        ' width (or height) must be set only if the window 
        ' state is normal.
        ' The setting must occur in the following order: 
        ' 1. Window state
        ' 2. The top/left
        ' 3. The width/height

        If strState = "" Then
            Exit Sub
        ElseIf (CType(strState, Double) = FormWindowState.Maximized) Then
            Me.WindowState = FormWindowState.Maximized
            Exit Sub
        ElseIf (CType(strState, Double) = FormWindowState.Minimized) Then
            Exit Sub
        End If
        ' The restore is skipped only when all four bounds are empty. Otherwise each string is
        ' converted implicitly to an Integer below.
        If sglLeft = ("") And sglTop = ("") And sglWidth = ("") And sglHeight = ("") Then
            Exit Sub
        End If

        Me.Left = sglLeft
        Me.Top = sglTop
        Me.Width = sglWidth
        Me.Height = sglHeight
    End Sub


    ''' <summary>
    ''' The order matters: the flags reset first, then the window is restored, then the default .exp
    ''' network is loaded. Device lists and the combobox are filled from that loaded data, and only
    ''' then are the progress slots built and hidden.
    ''' </summary>
    Private Sub frmciscocp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        blnisfrunning = False
        blnbutendis = False
        blnlabmanual = False
        procto_restoreform_settings()
        lbldate.Text = Date.Now.ToString("dddd, MMMM dd, yyyy")

        Timer1.Enabled = True
        Timer1.Interval = 1000

        fetch_defdetails()

        ' The device tree and navigation panel start disabled. Nothing in this load sequence
        ' enables them.
        trdevconf.Enabled = False
        navpanel1.Enabled = False

        ReDim strmanageip(0)
        fetchdevice_detailsincommunity()

        'create device combobox
        filldevin_combobox()

        create_labprogresstextboxes()
        procto_visinviscontrols()

        ' "no" is the Access yes/no literal. Every row of Lab_GUIExercises gets lab_reset cleared
        ' on each start.
        Dim cmd As New OleDbCommand("update Lab_GUIExercises set lab_reset=no", con)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Builds ten slots, numbered 0 to 9, laid out left to right starting at x 134. In each slot,
    ''' the header label sits at top 5, the step label at top 3, and the textbox below at top 28.
    ''' </summary>
    Private Sub create_labprogresstextboxes()

        Dim intcnt As Integer = 0
        Dim xlabsteps As Single = 134
        Dim yincsteps As Single = 3

        ReDim txtlabsteps(0)
        ReDim txtincsteps(0)
        ReDim lblincsteps(0)


        For intcnt = 0 To 9
            txtlabsteps(intcnt) = New Label
            txtincsteps(intcnt) = New TextBox
            lblincsteps(intcnt) = New Label


            txtlabsteps(intcnt).Name = "txtlabsteps" & intcnt + 1
            txtincsteps(intcnt).Name = "txtincsteps" & intcnt + 1
            lblincsteps(intcnt).Name = "lblincsteps" & intcnt + 1


            lblincsteps(intcnt).AutoSize = True
            txtlabsteps(intcnt).Size = New System.Drawing.Size(10, 20)
            txtincsteps(intcnt).Size = New System.Drawing.Size(5, 16)

            txtincsteps(intcnt).BorderStyle = BorderStyle.Fixed3D
            lblincsteps(intcnt).Font = New System.Drawing.Font("Arial", 9, FontStyle.Regular)
            txtlabsteps(intcnt).Font = New System.Drawing.Font("Arial", 9, FontStyle.Regular)
            txtincsteps(intcnt).Font = New System.Drawing.Font("Arial", 10, FontStyle.Regular)

            txtlabsteps(intcnt).AutoSize = True
            txtlabsteps(intcnt).BorderStyle = BorderStyle.FixedSingle
            txtincsteps(intcnt).ReadOnly = True
            txtincsteps(intcnt).BackColor = Color.White

            If intcnt = 0 Then
                lblincsteps(intcnt).Left = 134
                lblincsteps(intcnt).Top = 5

                txtlabsteps(intcnt).Top = 3
                ' The step label starts 2 px after its header label. For example, if
                ' lblincsteps(0) is 40 px wide, txtlabsteps(0).Left = 134 + 40 + 2 = 176.
                txtlabsteps(intcnt).Left = lblincsteps(intcnt).Left + lblincsteps(intcnt).Width + 2

                txtincsteps(intcnt).Top = 28
                txtincsteps(intcnt).Left = txtlabsteps(intcnt).Left
            Else
                txtlabsteps(intcnt).Top = 3
                lblincsteps(intcnt).Top = 5
                ' Each later header starts 2 px right of the previous step label's right edge, so
                ' the slot positions depend on the auto-sized widths of earlier labels.
                lblincsteps(intcnt).Left = txtlabsteps(intcnt - 1).Left + txtlabsteps(intcnt - 1).Width + 2

                txtlabsteps(intcnt).Left = lblincsteps(intcnt).Left + lblincsteps(intcnt).Width + 2
                txtincsteps(intcnt).Top = 28
                ' This expands to the same sum as txtlabsteps(intcnt).Left, so each textbox sits
                ' directly under its step label.
                txtincsteps(intcnt).Left = txtlabsteps(intcnt - 1).Left + txtlabsteps(intcnt - 1).Width + 2 + lblincsteps(intcnt).Width + 2

            End If
            txtlabsteps(intcnt).Visible = False
            txtincsteps(intcnt).Visible = False
            lblincsteps(intcnt).Visible = False
            Panel4.Controls.Add(txtlabsteps(intcnt))
            Panel4.Controls.Add(txtincsteps(intcnt))
            Panel4.Controls.Add(lblincsteps(intcnt))
            ' Each array grows by one slot per pass so the next index exists. After the loop, each
            ' array has 11 slots, and slot 10 is Nothing.
            ReDim Preserve txtincsteps(UBound(txtincsteps) + 1)

            ReDim Preserve txtlabsteps(UBound(txtlabsteps) + 1)
            ReDim Preserve lblincsteps(UBound(lblincsteps) + 1)
        Next
    End Sub
    Private Sub procto_visinviscontrols()
        lbllabsteps.Visible = False
        Dim cntr As Integer
        ' UBound - 1 is 9, so the loop visits only the ten real slots and skips the trailing
        ' Nothing slot.
        For cntr = 0 To UBound(txtincsteps) - 1
            txtlabsteps(cntr).Visible = False
            txtincsteps(cntr).Visible = False

        Next

        ' Row 5 of TableLayoutPanel1 collapses to 0 percent height, which hides the whole progress
        ' strip.
        TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Percent
        TableLayoutPanel1.RowStyles(5).Height = 0

        intlabattemptedcnt = 0

        intlabattemptedcnt = 0

        gintprevlabind = 0

    End Sub
    ''' <summary>
    ''' Sets the "_def" table names first. loadexpfile then calls assigndeftableto_variables, so the
    ''' non-"_def" names are in force for everything it touches. The prompts are set after the load,
    ''' to user-exec "&gt;" and device &amp; "&gt;".
    ''' </summary>
    Private Sub fetch_defdetails()

        proctosetdeftblnametovariable()
        'INITIALISE VARS
        ndgmpath = gstrpath & "/defaultr.jpg"
        ' expfilepath is relative. loadexpfile prefixes it with gstrpath.
        expfilepath = "/defaultr.exp"

        'LOAD EXPFILE
        loadexpfile()

        prompt = ">"
        prompt1 = device & ">"

        'startup telnetprompt
        startpmt = True

    End Sub
    ''' <summary>
    ''' The order is required. The live table names must be set before delete_tableentries, because
    ''' it drops rvblestble. insertdatato_routervartable then recreates that table with CREATE
    ''' TABLE, which would fail if the old table still existed. The *_fromfile readers all take the
    ''' same path and fill tables that were just emptied.
    ''' </summary>
    Private Sub loadexpfile()


        'set the current router configfile to defaultconfig
        Dim fname As String

        fname = gstrpath & expfilepath
        current_configfile = fname
        assigndeftableto_variables()

        delete_tableentries()

        ReDim ipaddarr(0)
        ReDim redist_prot(0)
        'MOVING CISCO VARIABLES TO DATABSE 'router_variabes
        insertdatato_routervartable()
        delcolumn()

        openfile(fname)

        fetch_netdesfromfile(fname)
        subint_fromfile(fname)
        spanningtreeswmacaddr_fromfile(fname)

        devcoordinates_fromfile(fname)
        devconntype_fromfile(fname)
        bgptableinfo_fromfile(fname)
        fetch_netdgmpathfromlabpath(fname)
        fetchthedevusedandind()
        updateintstatefor_pc()
        populate_arptable()

        rempcswitchfrom_inttbl()
        fetchdatafrom_ethiplisttable()
        add_sw_riplist()

        ' The display and buffer state is reset after loading, so the first command starts with an
        ' empty buffer and response "nill".
        outputdisp = False
        buffer1 = ""
        response = "nill"
        moredisp = False

    End Sub
    ''' <summary>
    ''' Creates rvblestble with a single TEXT column. It then copies every Config_Variable from
    ''' config_template, one parameterized INSERT per row.
    ''' </summary>
    Private Sub insertdatato_routervartable()


        'CREATE TABLE
        Dim cmd As New OleDbCommand("CREATE TABLE " & rvblestble _
                & " (Config_Variable TEXT)", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("SELECT Config_Variable FROM config_template  ", con)

        Dim readervar As OleDbDataReader = cmd.ExecuteReader
        Dim strconfigvariable As String
        Do While readervar.Read
            strconfigvariable = (readervar(0))
            cmd = New OleDbCommand("INSERT INTO " & rvblestble & " (Config_Variable) VALUES (?)", con)
            cmd.Parameters.AddWithValue("@Config_Variable", strconfigvariable)
            cmd.ExecuteNonQuery()

        Loop
        readervar.Close()

    End Sub
    ''' <summary>
    ''' Skips the file up to "&lt;bgp information&gt;". It then reads rows for bgpiptbl until
    ''' "&lt;switchmacaddress&gt;". A device tag line (&lt;R, &lt;PC, &lt;SW, &lt;WS, &lt;2950)
    ''' registers a device in bgpdevtbl. Any other "&lt;" line starts a new row, and each plain line
    ''' becomes the next column value of the current row.
    ''' </summary>
    Private Sub bgptableinfo_fromfile(ByVal fname As String)
        Dim cmd As OleDbCommand
        Dim readerport As OleDbDataReader = Nothing
        Dim int_pos, cntr As Integer
        Dim indarr() As String
        Dim jcntr, intcur As Integer
        Dim qrystr, fieldnames As String
        Dim devval1 As String = ""
        Dim devval As String = ""
        Dim readstr As String
        Dim strconfval As String

        If File.Exists(fname) Then
            Dim reader As New FileStream(fname, FileMode.Open, FileAccess.Read)
            Dim writer As New StreamReader(reader)
            Try


            Do While writer.Peek() <> -1
                readstr = writer.ReadLine()
                readstr = Trim(readstr)

                If readstr = "<bgp information>" Then
                    Exit Do
                End If
            Loop

            qrystr = ""
            fieldnames = ""
            cmd = New OleDbCommand("select * from " & bgpiptbl, con)

            readerport = cmd.ExecuteReader
            ' The Read result is ignored. FieldCount, GetName and GetFieldType come from the
            ' schema, so the column list and types are known even for an empty table.
            readerport.Read()
            'Compute the number of columns in the table and store it in int_pos variable
            int_pos = readerport.FieldCount - 1
            ReDim indarr(int_pos)

            For jcntr = 0 To int_pos
                fieldnames = fieldnames + readerport.GetName(jcntr) & ","
                indarr(jcntr) = readerport.GetFieldType(jcntr).ToString
            Next
            readerport.Close()

            ' Drops the trailing comma. For example, "a,b,c," becomes "a,b,c", which is then used
            ' as the INSERT column list.
            fieldnames = Strings.Left(fieldnames, Len(fieldnames) - 1)

            intcur = 0
            Do While writer.Peek() <> -1
                readstr = writer.ReadLine()
                readstr = Trim(readstr)
                'Checking for the start of SWITCH MAC ADDR Info in the file
                If readstr = "<switchmacaddress>" Then
                    ' Flushes the last pending row before leaving, because no further "<" line
                    ' will trigger the insert.
                    If Trim(devval) <> "" Then
                        devval = Strings.Left(devval, Len(devval) - 1)
                        cmd = New OleDbCommand("insert into " & bgpiptbl & "(" & fieldnames & ") values(" & devval & ")", con)
                        cmd.ExecuteNonQuery()
                    End If
                    devval = ""
                    intcur = 0
                    Exit Do
                End If
                ' The positions from InStr are combined with a bitwise Or. The result is nonzero
                ' if any device tag occurs. For example, "<R1>" gives 1 Or 0 Or 0 Or 0 Or 0 = 1.
                cntr = InStr(readstr, "<R") Or InStr(readstr, "<PC") Or InStr(readstr, "<SW") Or InStr(readstr, "<WS") Or InStr(readstr, "<2950")
                If cntr = 0 Then

                    cntr = InStr(readstr, "<")
                    If cntr > 0 Then
                        If Trim(devval) <> "" Then
                            devval = Strings.Left(devval, Len(devval) - 1)
                            cmd = New OleDbCommand("insert into " & bgpiptbl & "(" & fieldnames & ") values(" & devval & ")", con)
                            cmd.ExecuteNonQuery()
                            intcur = 0
                            ' Takes only the single character after "<" as the ref key for the
                            ' next device tag. For example, "<3>" gives qrystr = "3".
                            devval1 = Mid(readstr, 2, 1) & ","
                            qrystr = devval1
                            qrystr = Strings.Left(qrystr, Len(qrystr) - 1)
                            devval = ""
                        Else
                            devval1 = Mid(readstr, 2, 1) & ","
                            qrystr = devval1
                            qrystr = Strings.Left(qrystr, Len(qrystr) - 1)


                        End If

                    Else
                        ' Each value is formatted by configstr using the .NET type of column
                        ' intcur, so values must appear in the file in table-column order.
                        strconfval = configstr(readstr, indarr(intcur))
                        devval = devval & strconfval & ","
                        intcur = intcur + 1

                    End If
                Else
                    cmd = New OleDbCommand("select * from " & bgpdevtbl & " where dev_no = ? ", con)
                    cmd.Parameters.AddWithValue("@dev_no", qrystr)
                    readerport = cmd.ExecuteReader
                    ' Strips the first and last character, so "<R1>" becomes "R1". The device is
                    ' then stored as dev_no "3", dev_name "R1" if qrystr is "3" and that number is
                    ' not already present.
                    readstr = Strings.Left(readstr, Len(readstr) - 1)
                    readstr = Strings.Right(readstr, Len(readstr) - 1)

                    If Not readerport.HasRows Then


                        cmd = New OleDbCommand("INSERT INTO " & bgpdevtbl & " (dev_no,dev_name) VALUES (?,?)", con)
                        cmd.Parameters.AddWithValue("@dev_no", qrystr)
                        cmd.Parameters.AddWithValue("@dev_name", readstr)
                        cmd.ExecuteNonQuery()
                        devval1 = ""

                    End If
                    readerport.Close()

                End If
            Loop
            Finally
                ' The Finally block closes the last reader and the file even if a parse or insert
                ' throws.
                If readerport IsNot Nothing Then readerport.Close()
                writer.Close()
            End Try
        End If

        ' Runs even when the file is missing, so next-hop columns are filled from whatever rows
        ' the BGP tables already hold.
        procto_addnexthopdet()

    End Sub
    ''' <summary>
    ''' For each joined device/IP row, columns 7 and 8 are taken as a neighbour device name and
    ''' interface. These ordinals follow the column order of bgpdevtbl then bgpiptbl. Rows where
    ''' either column is "UA" are skipped. Otherwise, the neighbour's ip_add and mask_add are copied
    ''' into next_hopip and next_hopmask of the current row, keyed by int_name (column 4) and ref
    ''' (column 0).
    ''' </summary>
    Private Sub procto_addnexthopdet()

        Dim cmd As OleDbCommand
        Dim devno As Integer
        Dim int_name1 As String
        Dim reader, reader1 As OleDbDataReader
        Dim devname, intname, nexthp, subntmask As String

        cmd = New OleDbCommand("SELECT * FROM " & bgpdevtbl & " INNER JOIN " & bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" _
               & bgpiptbl & "].[ref] ", con)
        reader = cmd.ExecuteReader
        Do While reader.Read()
            If reader(7) <> "UA" And reader(8) <> "UA" Then
                devno = reader(0)
                int_name1 = reader(4)
                devname = reader(7)
                intname = reader(8)

                cmd = New OleDbCommand("SELECT [" & bgpiptbl & "].[ip_add],[" & bgpiptbl & "].[mask_add] FROM " & bgpdevtbl & " INNER JOIN " & bgpiptbl & " ON [" & bgpdevtbl & "].[dev_no]=[" _
                       & bgpiptbl & "].[ref] where [" & bgpdevtbl & "].[dev_name] = ? and [" & bgpiptbl & "].[int_name] = ? ", con)
                cmd.Parameters.AddWithValue("@dev_name", devname)
                cmd.Parameters.AddWithValue("@int_name", intname)
                reader1 = cmd.ExecuteReader
                If reader1.HasRows Then
                    reader1.Read()
                    Dim strswtvar1, strrouvar1 As String
                    strrouvar1 = reader1(0).ToString
                    strswtvar1 = reader1(1).ToString
                    ' An empty neighbour address or mask is stored as "UA", the same marker this
                    ' method uses to skip rows.
                    If strrouvar1 = "" Then
                        strrouvar1 = "UA"
                    End If
                    If strswtvar1 = "" Then
                        strswtvar1 = "UA"
                    End If
                    cmd = New OleDbCommand("UPDATE " & bgpiptbl & " SET next_hopip  = ?,next_hopmask  = ? WHERE int_name = ? and ref = ?", con)
                    cmd.Parameters.AddWithValue("@next_hopip", strrouvar1)
                    cmd.Parameters.AddWithValue("@next_hopmask", strswtvar1)
                    cmd.Parameters.AddWithValue("@int_name", int_name1)
                    cmd.Parameters.AddWithValue("@ref", devno)
                    cmd.ExecuteNonQuery()
                End If
                reader1.Close()
            End If
        Loop
        reader.Close()

    End Sub
    ''' <summary>
    ''' Empties each simulation table before a new file is loaded. It also drops rvblestble so
    ''' insertdatato_routervartable can create it fresh. "DELETE *" is Access/Jet syntax.
    ''' </summary>
    Private Sub delete_tableentries()
        Dim cmd As New OleDbCommand("DELETE * from device", con)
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

        'table used to contain the list of rip networks per device
        cmd = New OleDbCommand("DELETE * from sw_riplist", con)
        cmd.ExecuteNonQuery()

        'stores the IPV6 address and status  for each device
        cmd = New OleDbCommand("delete * from IPV_Info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from dhcp_info_tbl", con)
        cmd.ExecuteNonQuery()
        'stores the info of the networks ipadd/prefix for each device
        cmd = New OleDbCommand("delete * from IPV6_OSPF_Info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from IPV6_rip_info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from IPV6_riprouter_info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from IPV6_eigrp_info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("DROP TABLE " & rvblestble, con)
        cmd.ExecuteNonQuery()

        'DELETING SWITCH MAC ADDR ENTRIES FROM DB

        cmd = New OleDbCommand("delete * from stp_info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from stp_portinfo", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from switch_macaddr", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from redist_tbl", con)
        cmd.ExecuteNonQuery()

        'EXTENSION LABS 1.2
        cmd = New OleDbCommand("delete * from MPLS_prot_det", con)
        cmd.ExecuteNonQuery()

        'delete vpn info
        cmd = New OleDbCommand("delete * from tbl_vpninfo", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_vpntranformset_info", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_hsrpinfo", con)
        cmd.ExecuteNonQuery()

        cmd = New OleDbCommand("delete * from tbl_vpncryptomap_info", con)
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Points every shared table-name variable at the live tables. loadexpfile and every query
    ''' built from these variables then use these names.
    ''' </summary>
    Private Sub assigndeftableto_variables()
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
    ''' <summary>
    ''' Points the same variables at the "_def" copies of the tables. Whichever of these two methods
    ''' ran last decides which tables later queries use.
    ''' </summary>
    Private Sub proctosetdeftblnametovariable()

        rvblestble = "routervariables_def"
        rdevtble = "rout_dev_def"
        riptbl = "route_ip_def"
        osdevtble = "ospf_dev_def"
        osiptbl = "ospf_ip_def"
        eidevtble = "eigrp_dev_def"
        eiiptbl = "eigrp_ip_def"
        tbl_nat_dev = "nat_dev_def"
        tbl_nat_inout = "nat_inout_def"
        frdevtble = "frame_device_def"
        friptble = "frame_ip_def"
        frmaptble = "frame_map_def"
        bgpdevtbl = "bgp_dev_def"
        bgpiptbl = "bgp_ip_def"

    End Sub

End Class
