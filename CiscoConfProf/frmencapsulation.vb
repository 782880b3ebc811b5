' A wizard step that asks which encapsulation an interface should use and pre-selects the choice
' already stored for it in the int_device/int_det tables. On Next, it builds the "encapsulation
' ..." command in query_rec and sets the IOS prompt, then calls multicmdlevelcheck2. It then
' records the answer against the lab's LabGUI_CorAnswers rows and opens the static IP address
' step. The code shares state through globals such as con, deviceused, gintlabind,
' interfacetype_wizard, prompt, strcmddeldet and gblnlabsuccess.
Imports System.Data.OleDb
Public Class frmencapsulation
    ''' <summary>
    ''' Only a close with reason UserClosing clears blnisfrunning; any other close reason leaves the
    ''' flag as it was.
    ''' </summary>
    Private Sub frmencapsulation_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim reason As System.Windows.Forms.CloseReason
        reason = e.CloseReason
        If reason = System.Windows.Forms.CloseReason.UserClosing Then

            blnisfrunning = False
        End If
    End Sub

    ''' <summary>
    ''' For names that contain "ETHERNET" in any case, the serial encapsulation radios are hidden
    ''' and only the PPPoE checkbox is offered. All radios are then unchecked, so fetch_encap_type
    ''' must run last or its selection would be wiped.
    ''' </summary>
    Private Sub frmencapsulation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = interfacetype_wizard + " Wizard" + " - " + interfacetype_wizard
        lblinterfacename.Text = interfacetype_wizard
        chkppoeencapsulation.Visible = False
        If InStr(UCase(interfacetype_wizard), "ETHERNET") > 0 Then
            rdoframerelay.Visible = False
            rdohdlc.Visible = False
            rdopointtopoint.Visible = False
            chkppoeencapsulation.Visible = True
        Else
            rdoframerelay.Checked = False
        End If

        rdohdlc.Checked = False
        rdopointtopoint.Checked = False
        fetch_encap_type()
    End Sub

    ''' <summary>
    ''' The checked radio wins over the checkbox. If the name from functocheck_waninterfaces
    ''' contains a period, such as "Serial0/0.1", the sub-interface prompt is used; otherwise the
    ''' plain interface prompt is used.
    ''' </summary>
    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        Dim encap_type As String
        Dim interfaceformatted As String
        Dim ifpos As Integer
        Dim tmpanswerkey As String
        encap_type = ""
        tmpanswerkey = ""
        If rdoframerelay.Checked = True Then
            encap_type = "frame-relay"
        ElseIf rdohdlc.Checked = True Then
            encap_type = "hdlc"
        ElseIf rdopointtopoint.Checked = True Then
            encap_type = "ppp"
        ElseIf chkppoeencapsulation.Checked = True Then
            encap_type = "PPoE"
        Else
            encap_type = ""
        End If

        ' The command text and prompt are set, and multicmdlevelcheck2 is called, only when
        ' something was chosen.
        If encap_type <> "" Then
            query_rec = "encapsulation " + encap_type
            tmpanswerkey = interfacetype_wizard
            tmpanswerkey = functocheck_waninterfaces(tmpanswerkey)
            ifpos = InStr(tmpanswerkey, ".")
            If ifpos > 0 Then
                prompt = "(config-subif)#"
            Else
                prompt = "(config-if)#"
            End If
            multicmdlevelcheck2()
        End If

        If encap_type <> "" Then
            strcmddeldet = "Encapsulation : " + encap_type
        Else
            strcmddeldet = "Encapsulation is not set"
        End If

        ' The answer key is the interface name, "#", and the encapsulation, for example
        ' "Serial0/0#hdlc". With nothing chosen, tmpanswerkey is still "" and the key is just "#".
        checkforuserans(tmpanswerkey + "#" + encap_type)
        Me.Dispose()
        Dim obj As New frmintstaticipaddress
        obj.Show()
    End Sub
    ''' <summary>
    ''' Clears gblnlabsuccess and walks every correct-answer row for this lab and device, reading
    ''' columns by position. A row matches when column 3 equals the key ignoring case. Each match
    ''' sets userans on rows whose corans equals that value.
    ''' </summary>
    Private Sub checkforuserans(ByVal tmpuservalue As String)

        gblnlabsuccess = False
        Dim cmd As New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim dbr As OleDbDataReader
        Dim cmd1 As OleDbCommand

        Dim tmpflag As String
        Dim tmpdevname As String
        Dim tmpcorans As String
        Dim tmpseq As String
        dbr = cmd.ExecuteReader()
        While dbr.Read()

            tmpdevname = CStr(dbr(1))
            tmpcorans = CStr(dbr(2))
            tmpseq = CStr(dbr(3))
            tmpflag = CStr(dbr(5))

            If tmpdevname = deviceused Then
                If UCase(tmpuservalue) = UCase(tmpseq) Then
                    cmd1 = New OleDb.OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    cmd1.Parameters.AddWithValue("?", gintlabind)
                    cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
                    cmd1.Parameters.AddWithValue("?", If(tmpseq, ""))
                    cmd1.ExecuteNonQuery()

                    ' Completion is checked after every match. Once all rows are marked, the lab
                    ' answer table is updated.
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        dbr.Close()
    End Sub
    ''' <summary>
    ''' If no labsuccess row exists, tmpflag keeps its default of False. gblnlabsuccess then becomes
    ''' True, and the update affects no rows. If labsuccess is already true, gblnlabsuccess stays
    ''' False from the reset in checkforuserans, so success is reported only the first time.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim cmd As OleDbCommand
        Dim dbr As OleDbDataReader
        Dim cmd1 As OleDbCommand
        Dim tmpflag As Boolean
        cmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dbr = cmd.ExecuteReader()
        If dbr.HasRows = True Then
            dbr.Read()
            tmpflag = CBool(dbr(0))
        End If
        dbr.Close()

        If tmpflag = False Then
            gblnlabsuccess = True
            cmd1 = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            cmd1.Parameters.AddWithValue("?", gintlabind)
            cmd1.Parameters.AddWithValue("?", If(deviceused, ""))
            cmd1.ExecuteNonQuery()

        End If
    End Sub
    ''' <summary>
    ''' Compares the total row count with the count of rows where userans is yes. For example, three
    ''' rows with two marked gives False. Zero rows gives 0 = 0 and so True.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmd As OleDbCommand
        Dim dbr As OleDbDataReader
        Dim intcoransans As Integer
        Dim intuseransyes As Integer

        cmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dbr = cmd.ExecuteReader()
        dbr.Read()
        intcoransans = CInt(dbr(0))
        dbr.Close()

        cmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        cmd.Parameters.AddWithValue("?", gintlabind)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        dbr = cmd.ExecuteReader()
        dbr.Read()
        intuseransyes = CInt(dbr(0))
        dbr.Close()

        If intcoransans = intuseransyes Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If

    End Function
    ''' <summary>
    ''' Looks up by interface_type rather than interfacetype_wizard and reads only the first joined
    ''' row, taking ordinal column 11 as the stored encapsulation. It expects "FRAMERELAY" with no
    ''' hyphen, unlike the "frame-relay" that Next writes. Any unrecognised value leaves every
    ''' option unchecked.
    ''' </summary>
    Private Sub fetch_encap_type()
        Dim cmd As OleDbCommand
        Dim dbr As OleDbDataReader
        Dim tmpencap As String
        tmpencap = ""
        cmd = New OleDbCommand("SELECT * FROM int_device INNER JOIN int_det ON int_device.int_index = int_det.ref where int_device.dev_name = ? and int_det.int_name=?", con)
        cmd.Parameters.AddWithValue("?", If(deviceused, ""))
        cmd.Parameters.AddWithValue("?", If(interface_type, ""))
        dbr = cmd.ExecuteReader()
        If dbr.HasRows = True Then
            dbr.Read()
            tmpencap = CStr(dbr(11))
        End If
        dbr.Close()

        If UCase(tmpencap) = "FRAMERELAY" Then
            rdoframerelay.Checked = True
        ElseIf UCase(tmpencap) = "HDLC" Then
            rdohdlc.Checked = True
        ElseIf UCase(tmpencap) = "PPP" Then
            rdopointtopoint.Checked = True
        End If

    End Sub

    ''' <summary>
    ''' Cancel goes through Close, so FormClosing sees UserClosing and clears blnisfrunning.
    ''' </summary>
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Back discards the form without recording an answer and reopens the interface configuration
    ''' wizard.
    ''' </summary>
    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        Me.Dispose()
        Dim obj As frminterfaceconfwizard = New frminterfaceconfwizard()
        obj.Show()
    End Sub
End Class
