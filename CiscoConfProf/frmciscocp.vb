' Drives the main device-configuration form: it picks the device in use from a member list, opens
' the task tree, the console, the lab manual or the network designer, and draws a lab progress
' strip. The strip is built from three arrays: txtincsteps bars, txtlabsteps "done/total" counters
' and lblincsteps device labels. fetch_labsteps fills the strip from Lab_GUIAnswers and
' LabGUI_CorAnswers and stores "devname#index" in each bar's Tag and the total in each counter's
' Tag. Every later drawing method splits those tags to find a device's bar, so fetch_labsteps has
' to run before any of them. Each Activated event refreshes the member list and then reruns the
' whole lab check, so progress is redrawn whenever focus returns from the console or a task
' window.
Imports System.Data.OleDb

Partial Public Class frmciscocp
    Inherits System.Windows.Forms.Form

    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbldate As System.Windows.Forms.Label
    Friend WithEvents trdevconf As System.Windows.Forms.TreeView
    Friend WithEvents butlabmanual As System.Windows.Forms.Button
    Friend WithEvents butconfigure As System.Windows.Forms.Button
    Friend WithEvents butexit As System.Windows.Forms.Button
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lbltime As System.Windows.Forms.Label
    Friend WithEvents navpanel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdnetwdgm As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents cbocomumember As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents butconsole As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lbllabsteps As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Private WithEvents frmcon As frmconsole

    ''' <summary>
    ''' Activated only ever turns butconfigure and the tree on; butconsole_Click is what turns them
    ''' off.
    ''' </summary>
    Private Sub frmciscocp_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        fetchdevice_detailsincommunity()
        filldevin_combobox()

        ' VB's And evaluates both sides. Both flags must be False, and otherwise the controls keep
        ' their current state.
        If blnisfrunning = False And gblnconsole = False Then
            butconfigure.Enabled = True
            trdevconf.Enabled = True
        End If
        proctocheckfor_labcompletion()
        cbocomumember.Focus()
    End Sub
    ''' <summary>
    ''' Order matters here. enabledisablecontrols hides the strip when no lab is chosen. A chosen
    ''' lab with no answer flagged labsuccess gets a freshly built strip. After that, unless the
    ''' exercise row already records the lab as finished, a pending device success is drawn and full
    ''' completion is tested.
    ''' </summary>
    Private Sub proctocheckfor_labcompletion()
        enabledisablecontrols()

        If gintlabind <> 0 Then
            If checkfor_labsuccess() = False Then
                proctoset_defvalues_labprogresstext()
                ' Row 5 of TableLayoutPanel1 gets a fixed 69-pixel height to hold the strip;
                ' enabledisablecontrols collapses it to 0 percent when gintlabind is 0.
                TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Absolute
                TableLayoutPanel1.RowStyles(5).Height = 69
                lbllabsteps.Visible = True
            End If
        End If

        ' When check_labattempted_completed returns True it has already drawn the finished state,
        ' so this block only runs for a lab that is not yet recorded as finished.
        If check_labattempted_completed() = False Then
            ' The success flag is drawn once and then cleared. Otherwise every activation would
            ' widen the same bar by another 3 pixels.
            If gblnlabsuccess = True Then
                procto_increment_labprogresstext_forlabsuccess1()
                gblnlabsuccess = False
            End If
            If gintlabind <> 0 Then
                If checkfor_labcompletion() = True Then
                    ' checkfor_labcompletion adds 1 to gintlabcomplete on each True result.
                    ' Testing for exactly 1 limits the completion drawing, the lab_reset update
                    ' and save_labcompleted to the first activation that finds every answer
                    ' successful.
                    If gintlabcomplete = 1 Then
                        procto_increment_labprogresstext_forcompletion()
                        gblnlabsuccess = False
                        ' This update has no WHERE clause, so it sets lab_reset to no on every row
                        ' of Lab_GUIExercises.
                        Dim cmd As New OleDbCommand("update Lab_GUIExercises set lab_reset=no", con)
                        cmd.ExecuteNonQuery()
                        save_labcompleted()
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the bar whose tag names deviceused and widens it by 3 pixels. It then turns the bar
    ''' green and sets its counter to total/total, reading the total from the counter's Tag; a total
    ''' of 4 gives "4/4". Exit For stops at the first matching bar.
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forlabsuccess1()
        For l As Integer = 0 To UBound(txtincsteps) - 1 Step 1
            Dim tagarr As String() = Split(txtincsteps(l).Tag, "#")
            Dim ind As Integer
            If tagarr(0) = deviceused Then
                ' The index comes from the tag, not from the loop. fetch_labsteps writes the same
                ' value into both.
                ind = CInt(tagarr(1))
                txtincsteps(ind).Width = txtincsteps(ind).Width + 3
                txtincsteps(ind).Height = 16
                txtincsteps(ind).BackColor = Color.LightGreen
                Dim tot As Integer = CInt(txtlabsteps(ind).Tag)
                txtlabsteps(ind).Text = CInt(tot) & "/" & CInt(tot)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' For each answer row of the lab, every bar tagged with that row's device (column 1) is drawn
    ''' full. Its width is set to 5 plus 3 per step, it turns green, and its counter shows
    ''' total/total. A total of 4 gives a width of 17 and "4/4".
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forcompletion()
        Dim tot As Integer
        Dim cmd As New OleDbCommand("select * from Lab_GUIAnswers where labind=" & gintlabind, con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        While dr.Read
            Dim devname As String = dr(1)
            For l As Integer = 0 To UBound(txtincsteps) - 1 Step 1
                Dim tagarr As String() = Split(txtincsteps(l).Tag, "#")
                Dim ind As Integer
                If tagarr(0) = devname Then
                    ind = CInt(tagarr(1))
                    tot = CInt(txtlabsteps(ind).Tag)
                    ' The width is reset to 5 before the total is added, so repeated calls give
                    ' the same width instead of growing like the +3 steps elsewhere.
                    txtincsteps(ind).Width = 5
                    txtincsteps(ind).Width = txtincsteps(ind).Width + tot * 3
                    txtincsteps(ind).Height = 16
                    txtincsteps(ind).BackColor = Color.LightGreen
                    tot = CInt(txtlabsteps(ind).Tag)

                    txtlabsteps(ind).Text = CInt(tot) & "/" & CInt(tot)
                End If
            Next
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Counts the lab's LabGUI_CorAnswers rows whose column 4 is True. The strip is wiped and
    ''' rebuilt by fetch_labsteps only when that count is 0; if any answer is already correct, the
    ''' existing strip is left as it is.
    ''' </summary>
    Private Sub proctoset_defvalues_labprogresstext()

        Dim l As Integer = 0
        Dim cmd As New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind, con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim chkcorans As Boolean
        Dim cnt As Integer = 0
        While dr.Read
            chkcorans = dr(4)
            If chkcorans = True Then
                cnt = cnt + 1
            End If
        End While
        dr.Close()
        If cnt = 0 Then
            For l = 0 To UBound(txtincsteps) - 1 Step 1
                txtincsteps(l).BackColor = Color.White
                txtincsteps(l).Width = 5
                txtincsteps(l).Height = 16
                txtlabsteps(l).Text = ""
                txtlabsteps(l).Size = New Size(10, 20)
                txtlabsteps(l).Visible = False
                txtincsteps(l).Visible = False
                lblincsteps(l).Visible = False
            Next

            fetch_labsteps()
        End If

    End Sub
    ''' <summary>
    ''' Refreshes the current device's bar first, then compares the number of answer rows for the
    ''' lab with the number marked labsuccess. For example, 3 and 3 gives True, and 3 and 2 gives
    ''' False. 0 and 0 also gives False, because a success count of 0 is rejected.
    ''' </summary>
    Private Function checkfor_labcompletion() As Boolean
        Dim blnret As Boolean = False
        proctocheck_eachguicommands()
        Dim totquest As Integer
        Dim cmd As New OleDbCommand("select count(*) from Lab_GUIAnswers where labind=" & gintlabind, con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim chksucc As Integer
        ' A count(*) query returns one row. If no row is read, the count stays 0.
        If (dr.HasRows) Then
            dr.Read()
            totquest = CInt(dr(0))
        End If
        dr.Close()

        cmd = New OleDbCommand("select count(*) from Lab_GUIAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
        dr = cmd.ExecuteReader()

        If (dr.HasRows) Then
            dr.Read()
            chksucc = CInt(dr(0))
        End If
        dr.Close()
        If chksucc <> 0 Then
            If totquest = chksucc Then
                blnret = True
                gintlabcomplete = gintlabcomplete + 1
            End If
        End If
        Return blnret
    End Function
    ''' <summary>
    ''' Resets the deviceused bar to a white, 5-pixel stub. Then, for each of that device's
    ''' LabGUI_CorAnswers rows whose column 4 is True, the bar grows by 3 pixels and turns green. So
    ''' two such rows leave it 11 pixels wide. The counter shows the number of userans rows over the
    ''' total stored in the counter's Tag.
    ''' </summary>
    Private Sub proctocheck_eachguicommands()
        Dim l As Integer
        Dim indval, tot As Integer
        For l = 0 To UBound(txtincsteps) - 1 Step 1
            Dim tagarr As String() = Split(txtincsteps(l).Tag, "#")
            ' Only tags that contain a '#' are looked at. A tag without one splits into a single
            ' element and is skipped.
            If UBound(tagarr) > 0 Then
                indval = CInt(tagarr(1))
                If tagarr(0) = deviceused Then
                    txtincsteps(l).BackColor = Color.White
                    txtincsteps(l).Width = 5
                    txtincsteps(l).Height = 16
                    Exit For

                End If
            End If
        Next
        Dim cmd As New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("devname", If(deviceused, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        Dim chkcorans As Boolean
        While dr.Read
            chkcorans = dr(4)
            If chkcorans = True Then
                For l = 0 To UBound(txtincsteps) - 1 Step 1
                    Dim tagarr As String() = Split(txtincsteps(l).Tag, "#")
                    If tagarr(0) = deviceused Then
                        indval = CInt(tagarr(1))
                        ' The total is read from the counter at the loop index, but the text is
                        ' written at the tag index. fetch_labsteps keeps the two equal.
                        tot = CInt(txtlabsteps(l).Tag)
                        Exit For

                    End If
                Next
                Dim cnt As Integer = functoret_numberofsteps()

                txtlabsteps(indval).Text = CInt(cnt) & "/" & CInt(tot)
                txtincsteps(indval).Width = txtincsteps(indval).Width + 3
                txtincsteps(indval).Height = 16
                txtincsteps(indval).BackColor = Color.LightGreen
            End If
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Counts rows by reading them one at a time, since the reader gives no row count. A Nothing
    ''' deviceused is sent as an empty string, not as a null parameter.
    ''' </summary>
    Private Function functoret_numberofsteps() As Integer
        Dim cntnum As Integer
        Dim cmd As New OleDbCommand("select * from LabGUI_CorAnswers where userans=yes and labind=" & gintlabind & " and devname=?", con)
        cmd.Parameters.AddWithValue("devname", If(deviceused, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        While dr.Read
            cntnum = cntnum + 1
        End While
        dr.Close()
        Return cntnum
    End Function
    ''' <summary>
    ''' Reads columns 4 and 5 of the lab's first Lab_GUIExercises row as the finished and success
    ''' flags. When both are set, the strip is rebuilt, every bar is drawn full, the progress bar is
    ''' filled, gintlabcomplete is reset, and the result is True. When the lab is finished but not
    ''' successful, the rebuild happens only on the first call of the session. Every other path,
    ''' including a missing row, returns the Boolean default, False.
    ''' </summary>
    Private Function check_labattempted_completed() As Boolean

        Dim labcomplete, labsuccess As Boolean
        Dim cmd As New OleDbCommand("select * from Lab_GUIExercises where labind=" & gintlabind, con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If (dr.HasRows) Then
            dr.Read()
            labcomplete = dr(4)
            labsuccess = dr(5)
        End If
        dr.Close()

        If labcomplete = True And labsuccess = True Then
            enablecontrolsforlabcompleted()
            ProgressBar1.Value = ProgressBar1.Maximum
            procto_increment_labprogresstext_forcompletion()
            gblnlabsuccess = False
            gintlabcomplete = 0
            Return True

        ElseIf labcomplete = True And labsuccess = False Then

            ' intlabattemptedcnt is raised by enablecontrolsforlabcompleted, so this rebuild
            ' happens only once per run.
            If intlabattemptedcnt = 0 Then
                enablecontrolsforlabcompleted()
                procto_increment_labprogresstext_forlabsuccess()
                gblnlabsuccess = False
                If checkfor_labcompletion() = True Then
                    If gintlabcomplete = 1 Then
                        ProgressBar1.Value = ProgressBar1.Maximum
                        ' Widths go back to 5 so that the second drawing pass starts from scratch
                        ' instead of adding to the widths from the first pass.
                        For l As Integer = 0 To UBound(txtincsteps) - 1 Step 1
                            txtincsteps(l).Width = 5
                        Next
                        procto_increment_labprogresstext_forlabsuccess()
                        gblnlabsuccess = False
                        save_labcompleted()
                        Return True
                    End If
                End If

            End If
        End If


    End Function
    ''' <summary>
    ''' For each answer row's device, finds its bar and walks that device's LabGUI_CorAnswers rows.
    ''' Every row whose column 4 is True adds 3 pixels, turns the bar green and raises the counter.
    ''' For example, 2 true rows out of 4 add 6 pixels and show "2/4". Devices with no true rows
    ''' keep their current bar.
    ''' </summary>
    Private Sub procto_increment_labprogresstext_forlabsuccess()
        Dim labans As Boolean
        Dim cmd1 As OleDbCommand

        Dim cmd As New OleDbCommand("select * from Lab_GUIAnswers where labind=" & gintlabind, con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        While dr.Read
            Dim cntdev As Integer = 0
            Dim indval, totans As Integer
            Dim devname As String = dr(1)
            For l As Integer = 0 To UBound(txtincsteps) - 1 Step 1
                Dim tagarr As String() = Split(txtincsteps(l).Tag, "#")
                If tagarr(0) = devname Then
                    indval = CInt(tagarr(1))
                    totans = CInt(txtlabsteps(indval).Tag)
                    cmd1 = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
                    cmd1.Parameters.AddWithValue("devname", devname)
                    Dim dr1 As OleDbDataReader = cmd1.ExecuteReader()
                    While dr1.Read
                        labans = dr1(4)
                        If labans = True Then
                            cntdev = cntdev + 1
                            txtincsteps(indval).Height = 16
                            txtincsteps(indval).BackColor = Color.LightGreen
                            txtincsteps(indval).Width = txtincsteps(indval).Width + 3
                            txtlabsteps(indval).Text = CInt(cntdev) & "/" & CInt(totans)
                        End If
                    End While
                    dr1.Close()
                    Exit For
                End If
            Next
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Wipes every bar, counter and label and gives the strip its fixed row height and a border. It
    ''' then rebuilds the strip through fetch_labsteps and counts the attempt in intlabattemptedcnt.
    ''' </summary>
    Private Sub enablecontrolsforlabcompleted()
        For l As Integer = 0 To UBound(txtincsteps) - 1 Step 1
            txtincsteps(l).BackColor = Color.White
            txtincsteps(l).Width = 5
            txtincsteps(l).Height = 16
        Next
        For l As Integer = 0 To UBound(txtlabsteps) - 1 Step 1
            txtlabsteps(l).Size = New Size(10, 20)
            txtlabsteps(l).Text = ""
            txtlabsteps(l).Visible = False
            txtincsteps(l).Visible = False
            lblincsteps(l).Visible = False
        Next
        TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(5).Height = 69
        Panel4.BorderStyle = BorderStyle.FixedSingle
        lbllabsteps.Visible = True
        fetch_labsteps()
        intlabattemptedcnt = intlabattemptedcnt + 1
    End Sub
    ''' <summary>
    ''' Builds one strip entry per answer-row device, in the order the rows are read. Each entry
    ''' counts that device's LabGUI_CorAnswers rows as its total and shows "0/total" with a
    ''' "devname:" label. It then stores the tag pair that the other methods parse. The arrays need
    ''' at least as many elements as the lab has answer rows.
    ''' </summary>
    Private Sub fetch_labsteps()
        Dim cnt, tot, i, j As Integer
        Dim strval As String = ""
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        i = 0
        j = 0
        tot = 0
        cmd = New OleDbCommand("select devname from Lab_GUIAnswers where labind=" & gintlabind, con)
        dr = cmd.ExecuteReader()
        While dr.Read
            cnt = 0
            strval = ""
            Dim devname As String = dr(0)
            cmd = New OleDbCommand("select corans from LabGUI_CorAnswers where devname=? and labind=" & gintlabind, con)
            cmd.Parameters.AddWithValue("devname", devname)
            Dim dr1 As OleDbDataReader
            dr1 = cmd.ExecuteReader()
            While dr1.Read()
                cnt = cnt + 1
            End While
            dr1.Close()
            txtlabsteps(i).Text = "0/" & cnt
            lblincsteps(i).Visible = True
            lblincsteps(i).Text = devname & ":"
            txtincsteps(j).Tag = devname & "#" & j
            txtlabsteps(i).Tag = cnt

            ' Layout works left to right. The first label sits at x 100, and each later label
            ' starts 10 pixels right of the previous counter. Each counter sits 2 pixels right of
            ' its label, with its bar below it at y 28. For example, a 40-wide label at 100 puts
            ' its counter at 142, and a 10-wide counter then puts the next label at 162.
            If j = 0 Then
                lblincsteps(j).Left = 100
                lblincsteps(j).Top = 16
                txtlabsteps(j).Top = 16
                txtlabsteps(j).Left = lblincsteps(j).Left + lblincsteps(j).Width + 2
                txtincsteps(j).Top = 28
                txtincsteps(j).Left = txtlabsteps(j).Left
            Else
                txtlabsteps(j).Top = 16
                lblincsteps(j).Top = 16
                lblincsteps(j).Left = txtlabsteps(j - 1).Left + txtlabsteps(j - 1).Width + 10
                txtlabsteps(j).Left = lblincsteps(j).Left + lblincsteps(j).Width + 2
                txtincsteps(j).Top = 28
                txtincsteps(j).Left = txtlabsteps(j).Left
            End If
            txtlabsteps(i).Visible = True
            txtincsteps(j).Visible = True
            ' i and j always advance together, so the counter, label and bar of one device share
            ' an index.
            i = i + 1
            j = j + 1
            tot = cnt
        End While
        dr.Close()
    End Sub
    ''' <summary>
    ''' Only acts when no lab is chosen. It collapses the strip's row to 0 percent and hides every
    ''' strip control, once the arrays exist. For a chosen lab it does nothing.
    ''' </summary>
    Private Sub enabledisablecontrols()
        If gintlabind = 0 Then
            lbllabsteps.Visible = False
            TableLayoutPanel1.RowStyles(5).SizeType = SizeType.Percent
            TableLayoutPanel1.RowStyles(5).Height = 0
            If Not txtincsteps Is Nothing Then
                For l As Integer = 0 To UBound(txtincsteps) - 1 Step 1
                    txtincsteps(l).Visible = False
                Next
                For l As Integer = 0 To UBound(txtlabsteps) - 1 Step 1
                    txtlabsteps(l).Visible = False
                Next
                For l As Integer = 0 To UBound(lblincsteps) - 1 Step 1
                    lblincsteps(l).Visible = False
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' The query already filters on labsuccess=yes, so the result is True exactly when at least one
    ''' answer row of the lab is marked successful.
    ''' </summary>
    Private Function checkfor_labsuccess() As Boolean
        Dim cnt As Integer = 0
        Dim chksuccess As Boolean
        Dim cmd As New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and labsuccess=yes", con)
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        While dr.Read
            chksuccess = dr(0)
            If chksuccess = True Then
                cnt = cnt + 1
            End If
        End While
        dr.Close()
        If cnt > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' An empty rdevtble is replaced by "rout_dev", and that change stays in the shared variable.
    ''' The method returns the first column of the row whose dev_name is deviceused, or 0 when there
    ''' is no such row.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim ind As Integer

        If rdevtble = "" Then rdevtble = "rout_dev"
        Dim cmd As New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("dev_name", If(deviceused, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        If dr.HasRows Then
            dr.Read()
            ind = dr(0)

        End If
        dr.Close()
        Return ind

    End Function
    ''' <summary>
    ''' Returns up to three characters after the last dot. So "manual.pdf" gives "pdf", "guide.docx"
    ''' gives "doc", and a path with no dot gives "".
    ''' </summary>
    Private Function functoret_labpathext(ByVal lbpath As String) As String
        Dim res As String = ""
        Dim pos As Integer

        pos = InStrRev(lbpath, ".")
        If pos > 0 Then
            res = Mid(lbpath, pos + 1, 3)
        End If
        Return res
    End Function

    ''' <summary>
    ''' Lab manual: the document that load_labs.txt names for the lab, opened in the desktop's viewer
    ''' for its type. For a lab the file does not name, or no lab, functoret_labpath gives "" and
    ''' has said that this version doesn't support the lab.
    ''' </summary>
    Private Sub butlabmanual_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butlabmanual.Click
        Dim strlabpath As String = functoret_labpath()
        If strlabpath = "" Then Exit Sub
        strlabpath = gstrpath & "/" & strlabpath
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Then
                ' The path is wrapped in quotes so that spaces in the program folder reach
                ' xdg-open as a single argument.
                Process.Start("xdg-open", """" & strlabpath & """")
            Else
                Process.Start(strlabpath)
            End If
            ' The flag is set only when starting the viewer did not throw.
            blnlabmanual = True
        Catch ex As Exception
            MsgBox("No viewer opened the lab manual " & strlabpath & " (" & ex.Message & ")", MsgBoxStyle.Information, "CYDEVEX")
        End Try
    End Sub

    ''' <summary>
    ''' Configure: the chosen member becomes the device in use and the task tree opens, unless a task
    ''' window or the console is open (the rule Activated keeps).
    ''' </summary>
    Private Sub butconfigure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butconfigure.Click
        If blnisfrunning = False And gblnconsole = False Then
            fetchhostnameforthe_device()
            fetchdeviceindexfromtable()
            navpanel1.Enabled = True
            trdevconf.Enabled = True
            trdevconf.ExpandAll()
            ' This assumes the tree has at least one node.
            trdevconf.Nodes(0).EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Console: the typed command line of the chosen member. Configure and the tree stay locked while
    ''' it is open; closing it clears gblnconsole and frees the tree's panel, so that Activated frees
    ''' them again.
    ''' </summary>
    Private Sub butconsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butconsole.Click
        If blnisfrunning = False And gblnconsole = False Then
            fetchhostnameforthe_device()
            fetchdeviceindexfromtable()
            ' The flag is set before the console is shown, so the Activated event that follows
            ' does not turn the controls back on.
            gblnconsole = True
            butconfigure.Enabled = False
            trdevconf.Enabled = False
            navpanel1.Enabled = False
            ' Each opening creates a new console. Because the field is declared WithEvents, the
            ' FormClosed handler follows the latest one.
            frmcon = New frmconsole
            frmcon.Show()
        End If
    End Sub

    ''' <summary>
    ''' Only the panel is freed here. butconfigure and the tree wait for Activated.
    ''' </summary>
    Private Sub frmcon_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles frmcon.FormClosed
        gblnconsole = False
        navpanel1.Enabled = True
    End Sub

    ''' <summary>
    ''' Network Diagram: the network designer, on the program folder and its database. The network
    ''' it exports to user_conf/ is what Open Exported File loads.
    ''' </summary>
    Private Sub cmdnetwdgm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdnetwdgm.Click
        ' The program folder is copied into the designer library's module before
        ' procto_accdatabase runs.
        dllfornetdes.ModNwDes.gstrpath = gstrpath
        dllfornetdes.ModNwDes.procto_accdatabase()
        Dim frmdes As New dllfornetdes.frmdesmain
        frmdes.Show()
    End Sub

    Private Sub butexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butexit.Click
        ' FormClosing refuses while a task window or the console is open.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Swallowing every typed character limits the combo to picking from the list. Arrow keys do
    ''' not raise KeyPress and still move the selection.
    ''' </summary>
    Private Sub cbocomumember_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbocomumember.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbocomumember_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbocomumember.SelectedIndexChanged
        ' Activated clears the list and sets it back to the device in use, which changes nothing.
        If cbocomumember.SelectedIndex >= 0 Then
            fetchhostnameforthe_device()
            fetchdeviceindexfromtable()
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Twelve-hour clock with an AM/PM marker, for example "03:07:09 PM".
        lbltime.Text = Date.Now.ToString("hh:mm:ss tt")
    End Sub

    ''' <summary>
    ''' The member chosen in cbocomumember becomes the device in use: device is its host name and
    ''' deviceused the name of the column that holds it in the hostname row of rvblestble. A host
    ''' name that no device holds changes nothing.
    ''' </summary>
    Private Sub fetchhostnameforthe_device()
        Dim strhostname As String = Trim(cbocomumember.Text)
        Dim dt As New DataTable
        Dim da As New OleDbDataAdapter("select * from " & rvblestble & " where Config_Variable = 'hostname' ", con)
        da.Fill(dt)
        ' An empty selection or a missing hostname row leaves device and deviceused as they were.
        If strhostname = "" Or dt.Rows.Count = 0 Then Exit Sub
        For Each col As DataColumn In dt.Columns
            ' The first column is skipped, and a DBNull cell counts as "". The comparison ignores
            ' case. For example, if the hostname row holds "R1" under column Router1 and "sw1" is
            ' chosen against "SW1" under Switch1, deviceused becomes "Switch1" and device keeps
            ' the chosen text "sw1".
            If col.Ordinal > 0 AndAlso StrComp(CStr(IIf(IsDBNull(dt.Rows(0)(col)), "", dt.Rows(0)(col))), strhostname, CompareMethod.Text) = 0 Then
                deviceused = col.ColumnName
                device = strhostname
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The kind of the device in use, from table device (1 router, 2 switch, 3 PC), and the prompt
    ''' it starts at: ":" for a PC, ">" otherwise.
    ''' </summary>
    Private Sub fetchdeviceindexfromtable()
        Dim cmd As New OleDbCommand("select * from device where Device_Name = ?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dr As OleDbDataReader = cmd.ExecuteReader()
        ' With no matching row, dev_used_ind and device_cat keep the previous device's values, and
        ' the prompt follows them.
        If dr.HasRows Then
            dr.Read()
            dev_used_ind = dr.Item(0)
            device_cat = dr.Item(1)
        End If
        dr.Close()
        If dev_used_ind = 3 Then
            prompt = ":"
        Else
            prompt = ">"
        End If
        ' For example, a router with host name R1 gives "R1>", and a PC with host name PC1 gives
        ' "PC1:".
        prompt1 = device & prompt
    End Sub

End Class
