' A dialog that edits dynamic routing (RIP, OSPF, EIGRP or BGP) for the device named in
' deviceused, using the protocol passed to the constructor. On Load and on each Activated event it
' reads the device's index, then fills the interface grid and the network text boxes from database
' tables filtered by that index, and selects the matching tab. Each add button disables every
' button, sets gblnaddnetclose and opens frmaddnetwork modelessly. While that flag is True the
' form refuses a user close, and Activated re-enables the buttons only once it is False again.
' Choosing RIP version 2 also grades the lab answer, and the delete buttons send a removal command
' through prompt, query_rec and multicmdlevelcheck2.
Option Explicit On
Imports System.Windows.Forms
Imports System.Data.OleDb
Partial Public Class frmeditdynamicrouting
    ''' <summary>
    ''' Protocol name from the constructor, compared with "RIP", "OSPF", "EIGRP" and "BGP". Any
    ''' other value selects no tab, loads no list and leaves the tab pages as they were.
    ''' </summary>
    Dim strprotsel As String
    ''' <summary>
    ''' Number handed to frmaddnetwork by the RIP add button: 0 for the default and version 1
    ''' choices, 2 for version 2.
    ''' </summary>
    Dim intversno As Integer
    ''' <summary>
    ''' OSPF process id taken from the text box. Validation lets only 1 through.
    ''' </summary>
    Dim intprocid As Integer
    ''' <summary>
    ''' Number handed to frmaddnetwork by the BGP network add handler. No shown code assigns it, so
    ''' it stays 0.
    ''' </summary>
    Dim intausysno As Integer

    Public Sub New(strprot As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        strprotsel = strprot
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub butcancel_Click(sender As System.Object, e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' If no RIP radio button is checked, intversno keeps whatever value it held before. The
    ''' buttons stay disabled and the flag stays True until Activated finds the flag False again.
    ''' </summary>
    Private Sub butripadd_Click(sender As System.Object, e As System.EventArgs) Handles butripadd.Click

        Dim cmdtyped As String
        If rdoripdefault.Checked = True Then
            intversno = 0
        ElseIf rdoripvers1.Checked = True Then
            intversno = 0
        ElseIf rdoripvers2.Checked = True Then
            intversno = 2
            cmdtyped = "version 2"
            checkfor_userans(cmdtyped)
        End If
        gblnaddnetclose = True
        butripadd.Enabled = False
        butripdelete.Enabled = False
        butok.Enabled = False
        butcancel.Enabled = False
        butospfadd.Enabled = False
        butospfdelete.Enabled = False
        Dim frmadnetwobj As New frmaddnetwork(strprotsel, intversno)
        frmadnetwobj.Show()

    End Sub
    ''' <summary>
    ''' Marks matching rows of LabGUI_CorAnswers for the current lab and device as answered.
    ''' Whenever a row's correct answer equals the typed command, the row is updated, and the whole
    ''' set for the device is checked for completion. gblnlabsuccess is reset first, so it ends True
    ''' only if this call flips the lab's success flag. A Nothing device name is sent as an empty
    ''' string.
    ''' </summary>
    Private Sub checkfor_userans(strcmdtyped As String)
        Dim cmdcorans As OleDbCommand
        Dim cmdupdate As OleDbCommand
        Dim dtrcorans As OleDbDataReader
        Dim strdevname As String
        Dim strcorans As String
        gblnlabsuccess = False
        cmdcorans = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdcorans.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtrcorans = cmdcorans.ExecuteReader
        While dtrcorans.Read
            ' Column 1 holds the device name and column 3 the expected command. Because the query
            ' already filters on the device, the name test below always matches.
            strdevname = dtrcorans(1)
            strcorans = dtrcorans(3)
            If strdevname = deviceused Then
                If strcmdtyped = strcorans Then
                    cmdupdate = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmdupdate.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    cmdupdate.Parameters.AddWithValue("@corans", strcorans)
                    cmdupdate.ExecuteNonQuery()
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        dtrcorans.Close()
    End Sub

    ''' <summary>
    ''' Counts all answer rows for the lab and device, then only those with userans set, and returns
    ''' True when the two counts are equal. For example, 3 rows with 3 answered gives True, while 3
    ''' with 2 answered gives False. With no rows both counts are 0, so the result is True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmdtotalans As OleDbCommand
        Dim dtrtotalans As OleDbDataReader
        Dim tot_corans As Integer
        Dim tot_userans As Integer
        cmdtotalans = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdtotalans.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtrtotalans = cmdtotalans.ExecuteReader
        dtrtotalans.Read()
        tot_corans = dtrtotalans(0)
        dtrtotalans.Close()
        cmdtotalans = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmdtotalans.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtrtotalans = cmdtotalans.ExecuteReader
        dtrtotalans.Read()
        tot_userans = dtrtotalans(0)
        dtrtotalans.Close()
        If tot_corans = tot_userans Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    ''' <summary>
    ''' Sets labsuccess in Lab_GUIAnswers and raises gblnlabsuccess only when the stored value is
    ''' False. When no row exists, blnlabsuccess stays False, so the flag is still raised and the
    ''' update simply matches no rows.
    ''' </summary>
    Private Sub update_labanswerstable()

        Dim cmdlabsuccess As OleDbCommand
        Dim dtrlabsuccess As OleDbDataReader
        Dim blnlabsuccess As Boolean
        cmdlabsuccess = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdlabsuccess.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtrlabsuccess = cmdlabsuccess.ExecuteReader
        If dtrlabsuccess.HasRows = True Then
            dtrlabsuccess.Read()
            blnlabsuccess = dtrlabsuccess(0)
        End If
        dtrlabsuccess.Close()
        If blnlabsuccess = False Then
            gblnlabsuccess = True
            cmdlabsuccess = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmdlabsuccess.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cmdlabsuccess.ExecuteNonQuery()
        End If

    End Sub

    ''' <summary>
    ''' Runs every time the form regains focus, including after frmaddnetwork closes, so the lists
    ''' reflect what that form changed. The text boxes are cleared first; because Load has already
    ''' filled them, reloading here would otherwise duplicate their lines. Tab indexes 0 to 3
    ''' correspond to RIP, OSPF, EIGRP and BGP in that order.
    ''' </summary>
    Private Sub frmeditdynamicrouting_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        Dim strtmpprot As String
        txtripnetwork.Text = ""
        txtospfnetwork.Text = ""
        If gblnaddnetclose = False Then
            butripadd.Enabled = True
            butripdelete.Enabled = True
            butok.Enabled = True
            butcancel.Enabled = True
            butospfadd.Enabled = True
            butospfdelete.Enabled = True
        End If
        If strprotsel = "RIP" Then
            chkenrip.Checked = True
            strtmpprot = "r"

            fetch_networklist_forrip(strtmpprot)
            TabControl1.SelectedTab = TabControl1.TabPages(0)
        ElseIf strprotsel = "OSPF" Then
            strtmpprot = "o"
            TabControl1.SelectedTab = TabControl1.TabPages(1)
            fetch_networklist_forospf()
        ElseIf strprotsel = "EIGRP" Then
            TabControl1.SelectedTab = TabControl1.TabPages(2)
            strtmpprot = "e"
            fetch_networklist_foreigrp()
        ElseIf strprotsel = "BGP" Then
            TabControl1.SelectedTab = TabControl1.TabPages(3)
            strtmpprot = "b"
            fetch_networklist_forbgp()
            fetch_bgpneighborlist()
        End If

    End Sub

    ''' <summary>
    ''' Only closes with CloseReason.UserClosing are examined. While gblnaddnetclose is True the
    ''' close is cancelled, so the dialog cannot be closed while the add-network form is open.
    ''' Otherwise blnbutendis is cleared and the close proceeds.
    ''' </summary>
    Private Sub frmeditdynamicrouting_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Dim blncancel As Boolean = e.Cancel
        Dim intreason As CloseReason = e.CloseReason
        If (intreason = CloseReason.UserClosing) Then

            If gblnaddnetclose = False Then
                blnbutendis = False
                blncancel = False


            Else
                blncancel = True
                e.Cancel = blncancel
                Exit Sub


            End If


        End If

    End Sub

    ''' <summary>
    ''' Resets the add-form flag, so the first Activated that follows enables every button. The
    ''' interface grid is filled only here, not on each activation.
    ''' </summary>
    Private Sub frmeditdynamicrouting_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Dim strtmpprot As String
        gblnaddnetclose = False
        fetch_interfacelist()
        txtripnetwork.Text = ""
        If strprotsel = "RIP" Then
            chkenrip.Checked = True
            strtmpprot = "r"
            fetch_networklist_forrip(strtmpprot)
        ElseIf strprotsel = "EIGRP" Then
            strtmpprot = "e"
            fetch_networklist_foreigrp()
        ElseIf strprotsel = "OSPF" Then
            strtmpprot = "o"
            fetch_networklist_forospf()
        ElseIf strprotsel = "BGP" Then
            strtmpprot = "b"
            fetch_networklist_forbgp()
            fetch_bgpneighborlist()
        End If
        enabledisabletabs()
    End Sub

    ''' <summary>
    ''' Only TabPage1 and TabPage2 are toggled: RIP enables the first, OSPF the second, and EIGRP or
    ''' BGP disable both.
    ''' </summary>
    Private Sub enabledisabletabs()
        If strprotsel = "RIP" Then
            TabPage1.Enabled = True
            TabPage2.Enabled = False
        ElseIf strprotsel = "OSPF" Then
            TabPage1.Enabled = False
            TabPage2.Enabled = True

        ElseIf strprotsel = "EIGRP" Then
            TabPage1.Enabled = False
            TabPage2.Enabled = False

        ElseIf strprotsel = "BGP" Then


            TabPage1.Enabled = False
            TabPage2.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Clears the grid and adds one row per record whose ref equals the device index. Column 2 of
    ''' each record is passed through functocheck_waninterfaces before display. intrownum starts at
    ''' 0 and always points at the row just added.
    ''' </summary>
    Private Sub fetch_interfacelist()
        Dim cmdripintfc As OleDbCommand
        Dim dtrripintfc As OleDbDataReader
        Dim intrownum As Integer
        Dim strintfcname As String = ""
        Dim intrefno As Integer

        intrefno = functoret_devindex()
        dgripinterfacelist.Rows.Clear()
        cmdripintfc = New OleDbCommand("select * from " & riptbl & " where ref=" & intrefno, con)
        dtrripintfc = cmdripintfc.ExecuteReader
        While dtrripintfc.Read
            dgripinterfacelist.Rows.Add()
            strintfcname = dtrripintfc(2)
            strintfcname = functocheck_waninterfaces(strintfcname)
            dgripinterfacelist.Rows(intrownum).Cells(0).Value = strintfcname
            intrownum = intrownum + 1
        End While
        dtrripintfc.Close()


    End Sub
    ''' <summary>
    ''' The radio buttons follow the global versno, not intversno: 0 checks the default choice, 2
    ''' checks version 2, and any other value leaves them unchanged.
    ''' </summary>
    Private Sub fetch_networklist_forrip(strtmpprot As String)
        Dim cmdripnetwobj As OleDbCommand
        Dim intrefno As Integer
        Dim dtrripnetwobj As OleDbDataReader
        Dim strnetnum As String
        Dim strtmpstr As String
        strtmpstr = ""


        intrefno = functoret_devindex()
        If versno = 0 Then
            rdoripdefault.Checked = True
        ElseIf versno = 2 Then
            rdoripvers2.Checked = True

        End If
        cmdripnetwobj = New OleDbCommand("select ip,mask from " & riptbl & " where ref=" & intrefno & " and nw_protocol='r'", con)
        dtrripnetwobj = cmdripnetwobj.ExecuteReader
        ' Each ip/mask pair is reduced to its network address and appended as one line. A value is
        ' skipped when it equals the previous row's, so only consecutive duplicates are removed.
        Do While dtrripnetwobj.Read
            strnetnum = functoret_netnum(dtrripnetwobj(0), dtrripnetwobj(1))
            If strnetnum <> strtmpstr Then
                txtripnetwork.Text = txtripnetwork.Text & strnetnum & vbCrLf
            End If
            strtmpstr = strnetnum
        Loop

        dtrripnetwobj.Close()
    End Sub
    Private Sub fetch_networklist_foreigrp()


    End Sub
    Private Sub fetch_networklist_forbgp()

    End Sub

    Private Sub fetch_bgpneighborlist()

    End Sub
    ''' <summary>
    ''' Returns column 1 of the first eigrp_asnum row for the device, or 0 when there is none.
    ''' </summary>
    Private Function fetch_easnum(devid As Integer) As Integer
        Dim cmdeigrpasnum As OleDbCommand
        Dim dtreigrpasnum As OleDbDataReader
        Dim easnum As Integer
        cmdeigrpasnum = New OleDbCommand("select * from eigrp_asnum where dev_no=" & devid, con)
        dtreigrpasnum = cmdeigrpasnum.ExecuteReader
        If dtreigrpasnum.HasRows = True Then
            dtreigrpasnum.Read()
            easnum = dtreigrpasnum(1)
        End If
        dtreigrpasnum.Close()
        fetch_easnum = easnum
    End Function
    ''' <summary>
    ''' Works like the RIP loader but reads osiptbl rows tagged 'o'. When any exist, the process id
    ''' box is set to 1, the only id the add button accepts.
    ''' </summary>
    Private Sub fetch_networklist_forospf()
        Dim cmdospfnetwobj As OleDbCommand
        Dim intrefno As Integer
        Dim dtrospfnetwobj As OleDbDataReader
        Dim strnetnum As String
        Dim strtmpstr As String
        strtmpstr = ""

        intrefno = functoret_devindex()

        cmdospfnetwobj = New OleDbCommand("select ip,mask from " & osiptbl & " where ref=" & intrefno & " and nw_protocol='o'", con)
        dtrospfnetwobj = cmdospfnetwobj.ExecuteReader
        If dtrospfnetwobj.HasRows = True Then
            txtospfprocid.Text = 1
            Do While dtrospfnetwobj.Read
                strnetnum = functoret_netnum(dtrospfnetwobj(0), dtrospfnetwobj(1))
                If strnetnum <> strtmpstr Then
                    txtospfnetwork.Text = txtospfnetwork.Text & strnetnum & vbCrLf
                End If
                strtmpstr = strnetnum
            Loop
        End If
        dtrospfnetwobj.Close()


    End Sub
    Private Function functoret_netnum(stripadd As String, strmaskadd As String) As String
        Dim strarripadd() As String
        Dim strarrmaskadd() As String
        Dim strnwaddr As String = ""
        Dim i As Integer
        Dim stresult(3) As String
        strarripadd = Split(stripadd, ".")
        strarrmaskadd = Split(strmaskadd, ".")

        If UBound(strarripadd) = 3 Then
            For i = 0 To UBound(strarripadd)

                stresult(i) = CLng(strarripadd(i)) And CLng(strarrmaskadd(i))

            Next
            strnwaddr = stresult(0) & "." & stresult(1) & "." & stresult(2) & "." & stresult(3)
        End If
        functoret_netnum = strnwaddr
    End Function
    ''' <summary>
    ''' Looks up the device by name and returns the first column of the first matching row. With no
    ''' match it returns 0, so the later queries filter on ref=0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmdyour_rout As OleDbCommand
        Dim dtryour_rout As OleDbDataReader
        Dim intdevindex As Integer
        cmdyour_rout = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdyour_rout.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dtryour_rout = cmdyour_rout.ExecuteReader
        If dtryour_rout.HasRows = True Then
            dtryour_rout.Read()
            intdevindex = dtryour_rout(0)
        End If
        dtryour_rout.Close()
        functoret_devindex = intdevindex
    End Function
    Private Sub butok_Click(sender As System.Object, e As System.EventArgs) Handles butok.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' MessageBox returns a DialogResult whose Yes value equals MsgBoxResult.Yes, so the comparison
    ''' works. On Yes the removal command is queued at the global configuration prompt for
    ''' multicmdlevelcheck2 to handle, and the list is cleared. An empty list only shows a message.
    ''' </summary>
    Private Sub butripdelete_Click(sender As System.Object, e As System.EventArgs) Handles butripdelete.Click
        Dim intmsgboxresult As Integer
        If txtripnetwork.Text <> "" Then
            intmsgboxresult = MessageBox.Show("Do you want to delete the network list?", "Cisco CP", MessageBoxButtons.YesNo)
            If intmsgboxresult = MsgBoxResult.Yes Then
                prompt = "(config)#"
                query_rec = "no router rip"
                multicmdlevelcheck2()
                txtripnetwork.Text = ""
            End If
        Else
            MsgBox("Network doesn't exist", , "CYDEVEX")
        End If
    End Sub

    Private Sub buteigrpadd_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' The id must be present, numeric and exactly 1. For example, "abc" and "2" are rejected and
    ''' the box is cleared, while "1" passes. After that the same lock-and-open sequence as the RIP
    ''' add button runs, passing the process id.
    ''' </summary>
    Private Sub butospfadd_Click(sender As System.Object, e As System.EventArgs) Handles butospfadd.Click

        If txtospfprocid.Text = "" Then
            MsgBox("Enter the OSPF Process Id", , "CYDEVEX")
            txtospfprocid.Focus()
            Exit Sub
        ElseIf IsNumeric(txtospfprocid.Text) = False Then
            MsgBox("Enter valid ospf process id, Numeric only", , "CYDEVEX")
            txtospfprocid.Text = ""
            txtospfprocid.Focus()
            Exit Sub
        ElseIf Val(txtospfprocid.Text) > 1 Or Val(txtospfprocid.Text) < 1 Then
            MsgBox("Only process id 1 is supported", , "CYDEVEX")
            txtospfprocid.Text = ""
            txtospfprocid.Focus()
            Exit Sub
        End If
        intprocid = txtospfprocid.Text
        gblnaddnetclose = True
        butripadd.Enabled = False
        butripdelete.Enabled = False
        butok.Enabled = False
        butcancel.Enabled = False
        butospfadd.Enabled = False
        butospfdelete.Enabled = False
        Dim frmadnetwobj As New frmaddnetwork(strprotsel, intprocid)
        frmadnetwobj.Show()
    End Sub

    ''' <summary>
    ''' Mirrors the RIP delete, but the removal command names process 1, the only id this form
    ''' accepts.
    ''' </summary>
    Private Sub butospfdelete_Click(sender As System.Object, e As System.EventArgs) Handles butospfdelete.Click
        Dim intmsgboxresult As Integer
        If txtospfnetwork.Text <> "" Then
            intmsgboxresult = MessageBox.Show("Do you want to delete the network list?", "Cisco CP", MessageBoxButtons.YesNo)
            If intmsgboxresult = MsgBoxResult.Yes Then
                prompt = "(config)#"
                query_rec = "no router ospf 1"
                multicmdlevelcheck2()
                txtospfnetwork.Text = ""
            End If
        Else
            MsgBox("Network doesn't exist", , "CYDEVEX")
        End If


    End Sub

    Private Sub buteigrpdelete_Click(sender As System.Object, e As System.EventArgs)

    End Sub


    ''' <summary>
    ''' Uses the same lock-and-open sequence as the other add handlers, passing intausysno as the
    ''' number.
    ''' </summary>
    Private Sub butbgpnetwadd_Click(sender As System.Object, e As System.EventArgs)

        gblnaddnetclose = True
        butripadd.Enabled = False
        butripdelete.Enabled = False
        butok.Enabled = False
        butcancel.Enabled = False
        butospfadd.Enabled = False
        butospfdelete.Enabled = False
        Dim frmadnetwobj As New frmaddnetwork(strprotsel, intausysno)
        frmadnetwobj.Show()


    End Sub

    Private Sub butbgpnegadd_Click(sender As System.Object, e As System.EventArgs)


    End Sub

    Private Sub butbgpnetwdel_Click(sender As System.Object, e As System.EventArgs)


    End Sub
    Private Function checkautonomous_number() As Boolean


    End Function

    Private Sub butbgpnegdelete_Click(sender As System.Object, e As System.EventArgs)


    End Sub

End Class
