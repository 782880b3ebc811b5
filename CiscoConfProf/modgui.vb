Imports System.Data.OleDb
''' <summary>
''' The state the main window and its task windows share, and the start of the program. The
''' command engine itself is modcon, which this project calls modciscocp.
''' </summary>
Module modgui
    ''' <summary>The program folder: the database, defaultr.exp/.jpg, labs/, user_conf/ and user_guiconf/.</summary>
    Public gstrpath As String
    ''' <summary>A task window opened from the tree is open: the main window keeps its tree locked and cannot close.</summary>
    Public blnisfrunning As Boolean
    ''' <summary>A child dialog of a task window is open: the task window keeps its buttons disabled and cannot close.</summary>
    Public blnbutendis As Boolean
    ''' <summary>The typed console window is open.</summary>
    Public gblnconsole As Boolean
    ''' <summary>The lab manual is shown.</summary>
    Public blnlabmanual As Boolean
    ''' <summary>How often the "lab attempted" progress strip was rebuilt, so that it is rebuilt once.</summary>
    Public intlabattemptedcnt As Integer
    Public gintprevlabind As Integer
    ''' <summary>The interface the connection wizard configures; "" when Default Routing runs on its own.</summary>
    Public interfacetype_wizard As String = ""
    ''' <summary>The commands a wizard delivers, shown by its summary and by frmcomdel.</summary>
    Public strcmddeldet As String = ""
    ''' <summary>The IP addresses assigned in this session; the last slot is always the free one.</summary>
    Public strmanageip() As String
    ''' <summary>frmaddnetwork or frmbgpaddneighbor is open over frmeditdynamicrouting.</summary>
    Public gblnaddnetclose As Boolean

    Sub Main()
        gstrpath = App_path()
        procto_accdatabase()
        ' A lab named on the command line is the lab of this session; without one there is none.
        If Environment.GetCommandLineArgs().Length > 1 Then procto_loadlab(Environment.GetCommandLineArgs()(1))
        Application.Run(New frmciscocp)
    End Sub

    ''' <summary>
    ''' Makes the lab that Lab_GUIExercises holds under strlabname the current one: its index into
    ''' gintlabind and its name into lab_name. A name that no lab has leaves no lab.
    ''' </summary>
    Public Sub procto_loadlab(ByVal strlabname As String)
        Dim cmd As New OleDbCommand("select labind, lab_name from Lab_GUIExercises where lab_name=?", con)
        cmd.Parameters.AddWithValue("lab_name", strlabname)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If dr.Read() Then
            gintlabind = dr(0)
            lab_name = dr(1)
        Else
            MsgBox("This version doesn't support this lab", MsgBoxStyle.Information)
        End If
        dr.Close()
    End Sub

    ''' <summary>
    ''' True for a dotted-quad IPv4 address or mask: four numbers of 0 to 255. "", "10..1.5" and
    ''' "10.1.1" give False.
    ''' </summary>
    Public Function CheckValidate(ByVal strFindin As String) As Boolean
        Return System.Text.RegularExpressions.Regex.IsMatch(If(strFindin, ""), "^(([01]?\d\d?|2[0-4]\d|25[0-5])\.){3}([01]?\d\d?|2[0-4]\d|25[0-5])$")
    End Function

    ''' <summary>
    ''' Records the outcome of the current lab in Lab_GUIExercises: attempted, and passed when it has
    ''' answer rows and every device's answers are done. Without a lab (gintlabind = 0) nothing is
    ''' written.
    ''' </summary>
    Public Sub save_labcompleted()
        If gintlabind = 0 Then Exit Sub
        Dim inttotal, intdone As Integer
        Dim cmd As New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=?", con)
        cmd.Parameters.AddWithValue("labind", gintlabind)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        While dr.Read
            inttotal = inttotal + 1
            If dr(0) = True Then intdone = intdone + 1
        End While
        dr.Close()
        cmd = New OleDbCommand("update Lab_GUIExercises set labcomplete=yes, labsuccess=? where labind=?", con)
        cmd.Parameters.AddWithValue("labsuccess", inttotal > 0 And intdone = inttotal)
        cmd.Parameters.AddWithValue("labind", gintlabind)
        cmd.ExecuteNonQuery()
    End Sub

    Public Sub checkfor_useranswers(ByVal cmdtyped As String)
        ' The flag is cleared on every command, so it is True only when this command completes the
        ' lab.
        gblnlabsuccess = False
        Dim sqlcmdtmp As OleDb.OleDbCommand
        Dim odrtmp As OleDb.OleDbDataReader
        Dim corans As String
        Dim strchk As String
        Dim devname As String, strupd As String
        Dim intstrno As Integer, incr As Integer
        Dim cmdarray As String()
        sqlcmdtmp = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        sqlcmdtmp.Parameters.AddWithValue("devname", If(deviceused, ""))
        odrtmp = sqlcmdtmp.ExecuteReader
        While odrtmp.Read
            ' These positional columns rely on the column order of LabGUI_CorAnswers, because the
            ' query uses select *.
            devname = odrtmp.Item(1)
            corans = odrtmp.Item(3)
            cmdarray = Split(corans, "#")
            If devname = deviceused Then
                If UBound(cmdarray) > 0 Then
                    For incr = 0 To UBound(cmdarray)
                        If cmdtyped = cmdarray(incr) Then
                            ' The update matches the whole stored corans string. Every row of this
                            ' lab and device with that exact text is marked, whichever alternative
                            ' was typed.
                            strupd = "update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?"
                            sqlcmdtmp = New OleDb.OleDbCommand(strupd, con)
                            sqlcmdtmp.Parameters.AddWithValue("devname", If(deviceused, ""))
                            sqlcmdtmp.Parameters.AddWithValue("corans", If(corans, ""))
                            sqlcmdtmp.ExecuteNonQuery()
                            ' Only the first matching alternative is handled. The row is already
                            ' marked, so further matches would change nothing.
                            If checkfor_corans() = False Then
                                Exit For
                            Else
                                update_labanswerstable()
                                Exit For
                            End If

                        End If
                    Next
                Else
                    If cmdtyped = corans Then
                        strupd = "update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?"
                        sqlcmdtmp = New OleDb.OleDbCommand(strupd, con)
                        sqlcmdtmp.Parameters.AddWithValue("devname", If(deviceused, ""))
                        sqlcmdtmp.Parameters.AddWithValue("corans", If(corans, ""))
                        sqlcmdtmp.ExecuteNonQuery()
                        If checkfor_corans() = True Then
                            update_labanswerstable()
                        End If
                    End If
                End If
            End If
        End While
        odrtmp.Close()
    End Sub
    Private Function checkfor_corans() As Boolean
        Dim sqlcmdtmp As OleDb.OleDbCommand
        Dim odrtmp As OleDb.OleDbDataReader
        Dim inttotalcount As Integer
        Dim intusercount As Integer
        sqlcmdtmp = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        sqlcmdtmp.Parameters.AddWithValue("devname", If(deviceused, ""))
        odrtmp = sqlcmdtmp.ExecuteReader
        odrtmp.Read()
        inttotalcount = odrtmp.Item(0) 'total no commands to be supplied in the connectivity test
        odrtmp.Close()
        sqlcmdtmp = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        sqlcmdtmp.Parameters.AddWithValue("devname", If(deviceused, ""))
        odrtmp = sqlcmdtmp.ExecuteReader
        odrtmp.Read()
        intusercount = odrtmp.Item(0) 'total no commands supplied in the connectivity test so far
        odrtmp.Close()
        ' The lab counts as passed only when every expected command for this lab and device has
        ' been typed. Example: 3 rows with 2 marked gives False, and marking the third gives True.
        If inttotalcount = intusercount Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    Private Sub update_labanswerstable()
        Dim sqlcmdtmp2 As OleDb.OleDbCommand
        Dim odrtmp1 As OleDb.OleDbDataReader
        Dim blnold As Boolean
        sqlcmdtmp2 = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        sqlcmdtmp2.Parameters.AddWithValue("devname", If(deviceused, ""))
        odrtmp1 = sqlcmdtmp2.ExecuteReader()
        If odrtmp1.HasRows = True Then
            odrtmp1.Read()
            blnold = odrtmp1.Item(0)
        End If
        odrtmp1.Close()
        ' With no Lab_GUIAnswers row, blnold stays False, so the flag is set even though the
        ' update changes no row. An already passed lab leaves gblnlabsuccess False.
        If blnold = False Then
            gblnlabsuccess = True
            sqlcmdtmp2 = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            sqlcmdtmp2.Parameters.AddWithValue("devname", If(deviceused, ""))
            sqlcmdtmp2.ExecuteNonQuery()
        End If
    End Sub
    Private Function fetch_devname(ByVal intrefid As Integer) As String
        Dim cmd As OleDbCommand
        Dim rs As OleDbDataReader
        Dim devname As String = ""
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_no = " & intrefid, con)
        rs = cmd.ExecuteReader()
        If rs.HasRows Then
            rs.Read()
            devname = rs.Item(1)
        End If
        rs.Close()
        fetch_devname = devname
    End Function
    Public Function fetchhostname(ByVal intrefid As Integer) As String
        Dim dta As OleDbDataAdapter
        Dim dtb As DataTable
        Dim hostname As String = ""
        dtb = New DataTable
        Dim devname As String = fetch_devname(intrefid)
        ' Each device's hostname is stored in a column named after the device. The column name is
        ' matched ignoring case.
        dta = New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        dta.Fill(dtb)
        For Each drw As DataRow In dtb.Rows
            For Each dcl As DataColumn In dtb.Columns
                If StrComp(dcl.ColumnName, devname, CompareMethod.Text) = 0 Then
                    hostname = CStr(drw(dcl))
                    Exit For
                End If
            Next
            ' Only the first row is read. With no rows or no matching column, the hostname is
            ' empty.
            Exit For
        Next
        fetchhostname = hostname
    End Function
End Module
