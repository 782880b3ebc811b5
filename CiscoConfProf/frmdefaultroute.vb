Imports System.Data.OleDb
Public Class frmdefaultroute
    Private Sub frmdefaultroute_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Clears the shared running flag when the form closes through Close, which the Cancel
        ' button uses.
        blnisfrunning = False
    End Sub

    Private Sub frmdefaultroute_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An empty interfacetype_wizard means the form is used on its own rather than as a wizard
        ' step. In that case Back is hidden, Finish is disabled and Next is relabelled OK.
        If interfacetype_wizard = "" Then
            Me.Text = "Default Routing"
            butback.Visible = False
            butfinish.Enabled = False
            butnext.Text = "OK"
        Else
            Me.Text = interfacetype_wizard + " Wizard - " + interfacetype_wizard
            butback.Visible = True
            butnext.Text = "Next"
        End If
        ' Runs after the buttons are set up, so prefilling does not depend on the mode.
        fetch_default_gateway()
    End Sub

    Private Sub dispipadd(ByVal stripadd As String)
        Dim stripadds() As String
        stripadds = Split(stripadd, ".")

        ' Any value containing a dot is spread over the four boxes. A value with no dot leaves
        ' them unchanged.
        If UBound(stripadds) > 0 Then

            txtipadd1.Text = stripadds(0)
            txtipadd2.Text = stripadds(1)
            txtipadd3.Text = stripadds(2)
            txtipadd4.Text = stripadds(3)
        End If
    End Sub

    Private Sub fetch_default_gateway()
        Dim dadp3 As OleDbDataAdapter
        Dim dt3 As New DataTable()
        Dim strcol, strcolvalue As String
        strcol = ""
        strcolvalue = ""
        ' Each device has its own column in this table, and the row is picked by the
        ' Config_Variable value.
        dadp3 = New OleDbDataAdapter("SELECT * from " + rvblestble + " where Config_Variable = 'default_gateway' ", con)
        dadp3.Fill(dt3)
        ' Only the first returned row is read, because of the outer Exit For. The column match is
        ' case-insensitive, so deviceused "R1" finds a column named "r1".
        For Each row As DataRow In dt3.Rows
            For Each col As DataColumn In dt3.Columns
                strcol = col.ColumnName
                If StrComp(strcol, deviceused, vbTextCompare) = 0 Then
                    strcolvalue = row(col)
                    Exit For
                End If
            Next
            Exit For
        Next
        ' Empty values and the placeholders UA, NA and Unassigned leave the boxes blank for the
        ' user.
        If strcolvalue <> "" And strcolvalue <> "UA" And strcolvalue <> "NA" And strcolvalue <> "Unassigned" Then
            Call dispipadd(strcolvalue)
        End If
    End Sub

    Private Sub butnext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles butnext.Click
        Dim dipadd As String = ""
        Dim strcmdtyped As String
        ' If any box has text, all four are joined. For example "10", "", "0", "1" gives
        ' "10..0.1", which CheckValidate then judges.
        If txtipadd1.Text <> "" Or txtipadd2.Text <> "" Or txtipadd3.Text <> "" Or txtipadd4.Text <> "" Then
            dipadd = txtipadd1.Text + "." + txtipadd2.Text + "." + txtipadd3.Text + "." + txtipadd4.Text
        End If
        ' When all boxes are empty, no command is built and the form still moves on to the
        ' summary.
        If dipadd <> "" Then
            If Not CheckValidate(dipadd) Then
                MsgBox("Invalid ip address", vbOKOnly, "CYDEVEX")
                Exit Sub
            End If
            ' multicmdlevelcheck2 takes no arguments, so these three globals are set first.
            query_rec = "ip route 0.0.0.0 0.0.0.0 " + dipadd
            prompt = "(config)#"
            ifacetype = "nill"
            multicmdlevelcheck2()
            ' The forwarding address is appended straight after the label, with no separator.
            strcmddeldet = strcmddeldet + vbCrLf + "Default Route:" + vbCrLf + Space(5) + "Destination Prefix :0.0.0.0" + vbCrLf + Space(5) + "Destination Prefix Mask :0.0.0.0" + vbCrLf + Space(5) + "Forwarding IP address (Exit interface)" + dipadd
            strcmdtyped = "0.0.0.0#0.0.0.0#" + dipadd
            checkfor_userans(strcmdtyped)
        End If
        ' The form is disposed before the summary opens, and nothing after this line touches its
        ' controls.
        Me.Dispose()
        Dim frmintsum As New frminterfacesummary()
        frmintsum.Show()
    End Sub
    Private Sub checkfor_userans(ByVal strcmdtyped As String)
        Dim strdevname As String
        Dim strhiddencolval As String
        Dim cm As OleDbCommand
        Dim cb As OleDbCommand
        Dim dt As OleDbDataReader
        ' Reset on every check, so the flag is true only if this call records a new lab success.
        gblnlabsuccess = False
        Dim stranswertbl As String = "select * from LabGUI_CorAnswers where labind=? and devname=?"
        cm = New OleDbCommand(stranswertbl, con)
        cm.Parameters.AddWithValue("@labind", gintlabind)
        cm.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dt = cm.ExecuteReader
        While dt.Read()
            ' The code depends on column positions: column 1 holds the device name and column 3
            ' the correct answer text.
            strdevname = dt(1)
            strhiddencolval = dt(3)
            ' Only an exact match of the typed key marks the row as answered.
            If (strdevname = deviceused) AndAlso (strcmdtyped = strhiddencolval) Then
                Dim straddansbuser As String = "update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?"
                cb = New OleDbCommand(straddansbuser, con)
                cb.Parameters.AddWithValue("@labind", gintlabind)
                cb.Parameters.AddWithValue("@devname", If(deviceused, ""))
                cb.Parameters.AddWithValue("@corans", If(strhiddencolval, ""))
                cb.ExecuteNonQuery()
                ' After each mark, the counts are compared to see whether the device's whole
                ' answer set is now complete.
                If checkfor_corans() Then
                    update_labanswerstable()
                End If
            End If
        End While
        dt.Close()
    End Sub

    ''' <summary>
    ''' Returns true when the number of answer rows for this lab and device equals the number
    ''' already marked userans. For example, 3 rows with 3 marked gives true, while 3 rows with 2
    ''' marked gives false.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim result As Boolean
        Dim command As OleDbCommand
        Dim reader As OleDbDataReader
        Dim corans As String = "select count(*) from LabGUI_CorAnswers where labind=? and devname=?"
        command = New OleDbCommand(corans, con)
        command.Parameters.AddWithValue("@labind", gintlabind)
        command.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = command.ExecuteReader()
        reader.Read()
        Dim countcorans As Integer = reader(0)
        reader.Close()
        Dim corusrans As String = "SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?"
        command = New OleDbCommand(corusrans, con)
        command.Parameters.AddWithValue("@labind", gintlabind)
        command.Parameters.AddWithValue("@devname", If(deviceused, ""))
        reader = command.ExecuteReader()
        reader.Read()
        Dim countcorusrans As Integer = reader(0)
        reader.Close()
        ' With no rows at all both counts are 0, which also yields true.
        If countcorans = countcorusrans Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    ''' <summary>
    ''' Records lab success only on its first transition, so gblnlabsuccess signals a newly
    ''' completed lab.
    ''' </summary>
    Private Sub update_labanswerstable()
        Dim labsuccess As Boolean
        Dim cm As OleDbCommand
        Dim dt As OleDbDataReader
        Dim getlabsucesscmd As String = "select labsuccess from Lab_GUIAnswers where labind=? and devname=?"
        cm = New OleDbCommand(getlabsucesscmd, con)
        cm.Parameters.AddWithValue("@labind", gintlabind)
        cm.Parameters.AddWithValue("@devname", If(deviceused, ""))
        dt = cm.ExecuteReader
        ' If there is no row, labsuccess keeps its default False. The update below then runs and
        ' matches no rows.
        If dt.HasRows Then
            dt.Read()
            labsuccess = dt(0)
        End If
        dt.Close()
        ' When the lab is already marked successful, gblnlabsuccess stays False from the reset in
        ' checkfor_userans.
        If labsuccess = False Then
            gblnlabsuccess = True
            Dim updatelabsuccess As String = "update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?"
            cm = New OleDbCommand(updatelabsuccess, con)
            cm.Parameters.AddWithValue("@labind", gintlabind)
            cm.Parameters.AddWithValue("@devname", If(deviceused, ""))
            cm.ExecuteNonQuery()
        End If

    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub


    Private Sub txtipadd1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd1.KeyDown
        ' The arrow keys move between octet boxes; the first box only moves right.
        If e.KeyCode = Keys.Right Then
            txtipadd2.Focus()
        End If
    End Sub

    Private Sub txtipadd1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd1.KeyPress
        ' Only digits and control keys such as Backspace are accepted, so each box holds just
        ' digit characters.
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If

    End Sub


    Private Sub txtipadd1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd1.TextChanged
        ' At three characters the octet is range-checked and focus auto-advances. For example
        ' "192" moves on, while "300" gives Val 300, which is out of range, so the box is cleared.
        ' One- or two-digit values are at most 99 and are not checked here.
        If Len(txtipadd1.Text) >= 3 Then
            If (Val(txtipadd1.Text) >= 0) And (Val(txtipadd1.Text) <= 255) Then
                txtipadd2.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
                txtipadd1.Text = ""
                txtipadd1.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtipadd2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd2.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd3.Focus()

        ElseIf e.KeyCode = Keys.Left Then
            txtipadd1.Focus()
        End If
    End Sub

    Private Sub txtipadd2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd2.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub


    Private Sub txtipadd2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd2.TextChanged
        If Len(txtipadd2.Text) >= 3 Then
            If (Val(txtipadd2.Text) >= 0) And (Val(txtipadd2.Text) <= 255) Then
                txtipadd3.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
                txtipadd2.Text = ""
                txtipadd2.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtipadd3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd3.KeyDown
        If e.KeyCode = Keys.Right Then
            txtipadd4.Focus()
        ElseIf e.KeyCode = Keys.Left Then
            txtipadd2.Focus()
        End If
    End Sub

    Private Sub txtipadd3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd3.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If

    End Sub


    Private Sub txtipadd3_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd3.TextChanged
        If Len(txtipadd3.Text) >= 3 Then
            If (Val(txtipadd3.Text) >= 0) And (Val(txtipadd3.Text) <= 255) Then
                txtipadd4.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
                txtipadd3.Text = ""
                txtipadd3.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub txtipadd4_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtipadd4.KeyDown
        ' The last box only moves left.
        If e.KeyCode = Keys.Left Then
            txtipadd3.Focus()

        End If
    End Sub


    Private Sub txtipadd4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtipadd4.KeyPress
        If Not (Char.IsDigit(e.KeyChar)) And Not (Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If

    End Sub


    Private Sub txtipadd4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtipadd4.TextChanged
        If Len(txtipadd4.Text) >= 3 Then
            If (Val(txtipadd4.Text) >= 0) And (Val(txtipadd4.Text) <= 255) Then
                ' The last valid octet sends focus to the Next/OK button instead of another box.
                butnext.Focus()
            Else
                MsgBox("Invalid ip address,please enter the value between 0-255", vbOKOnly, "CYDEVEX")
                txtipadd4.Text = ""
                txtipadd4.Focus()
                Exit Sub
            End If
        End If
    End Sub

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        ' Back disposes this step and reopens the static IP address form.
        Me.Dispose()
        Dim form = New frmintstaticipaddress()
        form.Show()
    End Sub
End Class
