''' <summary>
''' Form that displays and manages the DHCP pool stored for the current device. It finds the
''' device's row by deviceused in the table named by rdevtble and takes that row's first column as a
''' key. It then shows the matching dhcp_info_tbl row, skipping rows whose next_hop_dev is 'UA'. Add
''' and Edit open frmadddhcppool in mode "a" or "e" and set the shared flag blnbutendis, which keeps
''' the buttons disabled and blocks user closing until the flag is False again. Delete removes the
''' matching rows and reloads.
''' </summary>
Public Class frmdhcppools

    Private Sub frmdhcppools_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        ' Activated fires again when focus returns from the add/edit window, so reloading here
        ' shows any saved change.
        fetch_dhcp_details()

        If blnbutendis = False Then
            butadd.Enabled = True
            butedit.Enabled = True
        End If


    End Sub

    Private Sub frmdhcppools_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Only user-initiated closes are checked: while an add/edit window is pending the close is
        ' cancelled, otherwise blnisfrunning is cleared.
        If e.CloseReason = CloseReason.UserClosing Then

            If blnbutendis = False Then
                blnisfrunning = False
            Else
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub

    Private Sub frmdhcppools_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        fetch_dhcp_details()

    End Sub

    Private Sub clear_controls()
        lbldhcppoolrange.Text = ""
        lbldefrouteripadd.Text = ""
        lbldnsserver.Text = ""
        lbldomainname.Text = ""
        lblleasetime.Text = ""
    End Sub

    Private Sub fetch_dhcp_details()

        clear_controls()

        dgdhcppool.Rows.Clear()

        Dim cmd As OleDb.OleDbCommand
        Dim dr As OleDb.OleDbDataReader

        Dim rid_EIGRP As Integer
        Dim strnexthopdev As String

        ' If no device row matches, rid_EIGRP stays 0 and the next query runs with ref=0.
        cmd = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        dr = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            rid_EIGRP = dr(0)
        End If
        dr.Close()

        cmd = New OleDb.OleDbCommand("select * from dhcp_info_tbl where ref=" & rid_EIGRP & " and next_hop_dev<>'UA'", con)
        dr = cmd.ExecuteReader
        ' Only the first matching row is read, so the grid never holds more than one row.
        If dr.HasRows Then
            dr.Read()
            dgdhcppool.Rows.Add()
            strnexthopdev = dr(0)

            If strnexthopdev <> "UA" Then
                ' Grid gets columns 0 and 8, while the pool range label joins columns 1 and 2 with
                ' a space, for example "start end".
                dgdhcppool.Rows(0).Cells(0).Value = dr(0)
                dgdhcppool.Rows(0).Cells(1).Value = dr(8)

                lbldhcppoolrange.Text = dr(1) & " " & dr(2)
                lbldefrouteripadd.Text = dr(4)
                lbldnsserver.Text = dr(3)
                lbldomainname.Text = dr(5)
                lblleasetime.Text = dr(6)
            End If
        End If
        dr.Close()

    End Sub

    Private Sub butadd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butadd.Click
        ' Setting the flag blocks closing this form and keeps the buttons off until it is cleared.
        blnbutendis = True
        butadd.Enabled = False
        butedit.Enabled = False
        Dim frmaddddhcppool As New frmadddhcppool("a")
        frmaddddhcppool.Show()
    End Sub

    Private Sub butedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butedit.Click
        blnbutendis = True
        butadd.Enabled = False
        butedit.Enabled = False
        Dim frmaddddhcppool As New frmadddhcppool("e")
        frmaddddhcppool.Show()
    End Sub

    Private Sub butdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butdelete.Click
        Dim rid_EIGRP As Integer
        Dim cmd As New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmd.Parameters.AddWithValue("@dev_name", deviceused)
        Dim dr As OleDb.OleDbDataReader = cmd.ExecuteReader
        If dr.HasRows Then
            dr.Read()
            rid_EIGRP = dr(0)
        End If
        dr.Close()

        ' Removes every non-'UA' row for this device's ref, not only the one displayed, then
        ' reloads the now-empty view.
        cmd = New OleDb.OleDbCommand("delete * from dhcp_info_tbl where ref=" & rid_EIGRP & " and next_hop_dev<>'UA'", con)
        cmd.ExecuteNonQuery()
        fetch_dhcp_details()

    End Sub

    Private Sub butclose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butclose.Click
        Me.Close()
    End Sub
End Class
