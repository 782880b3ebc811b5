''' <summary>
''' Shows the transform sets stored for the current device and lets the user pick one to view, add
''' or edit, as one wizard step between frmvpnwizard3 and frmvpnwizard6. The device is resolved by
''' name through functoret_devindex, and both transform-set queries filter on the index it returns,
''' over the shared connection con. Each activation reloads the combo box and selects its first
''' entry, which fires the selection handler that fills dgtransformset with that set's methods. Back
''' and Next dispose this form before showing the neighbouring step.
''' </summary>
Public Class frmvpnwizard4

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        Me.Dispose()
        Dim fm3 As New frmvpnwizard3
        fm3.Show()
    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        Me.Dispose()
        Dim fm6 As New frmvpnwizard6
        fm6.Show()
    End Sub

    Private Sub butadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butadd.Click
        ' Passes "a" as both arguments, where edit passes "e" and the selected set name.
        Dim fm As New Frmaddtransformset("a", "a")
        fm.Show()
    End Sub

    Private Sub butedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butedit.Click
        If cbotransformsetname.Text = "" Then
            MsgBox("Select transform set from drop down to which you want to edit")
        Else
            Dim fm As New Frmaddtransformset("e", cbotransformsetname.Text)
            fm.Show()
        End If
    End Sub

    Private Sub frmvpnwizard4_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Runs on each activation, so a set added or edited in Frmaddtransformset is listed when
        ' focus returns here.
        cbotransformsetname.Text = ""
        populate_tranformset()
        If cbotransformsetname.Items.Count > 0 Then
            ' Setting index 0 raises SelectedIndexChanged, which reloads the grid for that set.
            cbotransformsetname.SelectedIndex = 0
        End If
    End Sub

    Private Sub frmvpnwizard4_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim reason As CloseReason = e.CloseReason
        Select Case reason
            Case CloseReason.UserClosing
                ' Other close reasons leave blnisfrunning unchanged.
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmvpnwizard4_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        populate_tranformset()

    End Sub
    Private Sub populate_tranformset()
        Dim int_devrno As Integer
        int_devrno = functoret_devindex()
        cbotransformsetname.Items.Clear()
        Dim cmd As New OleDb.OleDbCommand("select * from tbl_vpntranformset_info where dev_ref=" & int_devrno, con)
        Dim dtrd As OleDb.OleDbDataReader
        dtrd = cmd.ExecuteReader
        While dtrd.Read
            ' Adds the second column once per matching row, so a name stored on several rows
            ' appears more than once.
            cbotransformsetname.Items.Add(dtrd.Item(1))
        End While
        dtrd.Close()
    End Sub
    ''' <summary>
    ''' Returns the first column of the first row whose dev_name equals deviceused in the table
    ''' named by rdevtble. With no match it returns 0, the Integer default, so the later queries
    ''' find only rows with dev_ref 0.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim dtrd As OleDb.OleDbDataReader
        Dim sqlstring As String
        sqlstring = "SELECT * from " & rdevtble & " where dev_name = ? "
        cmd = New OleDb.OleDbCommand(sqlstring, con)
        ' Concatenating with "" turns a Nothing deviceused into an empty string before it is
        ' bound.
        cmd.Parameters.AddWithValue("?", deviceused & "")
        dtrd = cmd.ExecuteReader

        If dtrd.HasRows = True Then
            dtrd.Read()
            functoret_devindex = dtrd.Item(0)
        End If
        dtrd.Close()
    End Function
    Private Sub cbotransformsetname_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbotransformsetname.KeyPress
        ' Discarding every key press means typed text cannot stand in for a listed set name.
        e.Handled = True
    End Sub

    Private Sub cbotransformsetname_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbotransformsetname.SelectedIndexChanged
        Dim introw As Integer = 0, dev_ref As Integer, cmd As OleDb.OleDbCommand, dtrd As OleDb.OleDbDataReader
        Dim strencrymethod As String, strauthmethod As String
        ' Cleared before the lookup, so an empty selection leaves an empty grid.
        dgtransformset.Rows.Clear()
        dev_ref = functoret_devindex()
        If cbotransformsetname.Text <> "" Then
            cmd = New OleDb.OleDbCommand("select * from tbl_vpntranformset_info where dev_ref=" & dev_ref & " and transformset_name=?", con)
            cmd.Parameters.AddWithValue("?", cbotransformsetname.Text)
            dtrd = cmd.ExecuteReader
            While dtrd.Read
                ' Each matching row becomes one grid row, with the encryption method in the first
                ' cell and the authentication method in the second.
                dgtransformset.Rows.Add()
                strencrymethod = dtrd.Item(2)
                strauthmethod = dtrd.Item(3)
                dgtransformset.Rows(introw).Cells(0).Value = strencrymethod
                dgtransformset.Rows(introw).Cells(1).Value = strauthmethod
                introw = introw + 1
            End While
            dtrd.Close()
        End If
    End Sub
End Class
