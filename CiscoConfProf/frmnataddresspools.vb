' Lists the NAT address pools stored for the current device and lets the user add, edit or delete
' them. Each activation reloads the grid from the nat_pool table, keyed by a device index that is
' looked up by device name. Add and edit open frmnataddaddresspool with a "#"-joined row string
' and a mode letter, set the shared flag blnbutendis and disable all four buttons. While that flag
' is set, activation leaves the buttons disabled and a user close is refused. Delete builds a "no
' ip nat pool" command, hands it to multicmdlevelcheck2 and removes the row from the grid.
Imports System.Data.OleDb
Public Class frmnataddresspools
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
    Private Sub butdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butdelete.Click
        Dim a, r As Integer
        Dim pn, ip, nm, aip, anm As String
        Dim straddressrange As String
        Dim ar() As String
        r = 0
        If dgnatpooldet.Rows.Count > 0 Then
            Dim ln As Integer
            ln = -1
            If dgnatpooldet.Rows.Count = 0 Then
                MsgBox("No rows to delete", MsgBoxStyle.OkOnly, "CYDEVEX")
                Exit Sub
            End If
            ' Exit For stops after the first selected row, so a multi-row selection deletes one
            ' row per click.
            For r = 0 To dgnatpooldet.Rows.Count - 1
                If dgnatpooldet.Rows(r).Selected = True Then
                    a = r
                    ln = r
                    pn = dgnatpooldet.Rows(a).Cells(0).Value
                    straddressrange = dgnatpooldet.Rows(a).Cells(1).Value
                    ar = Split(straddressrange, "-")
                    aip = ar(0)
                    aip = Trim(aip)
                    anm = ar(1)
                    anm = Trim(anm)
                    nm = dgnatpooldet.Rows(a).Cells(2).Value
                    ' multicmdlevelcheck2 takes no arguments, so the prompt level and command text
                    ' reach it through these shared values, assigned just before the call.
                    prompt = "(config)#"
                    query_rec = "no ip nat pool " + pn + " " + aip + " " + anm + " netmask " + nm
                    multicmdlevelcheck2()
                    dgnatpooldet.Rows.RemoveAt(a)
                    Exit For
                End If
            Next
            If ln = -1 Then
                MsgBox("Please select a row to delete")
                Exit Sub
            End If
        Else
            MsgBox("NAT pool is not configured , or there is no rows to delete", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
    End Sub
    Private Sub butedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butedit.Click
        Dim r, p As Integer
        Dim pn, ip, nm, devname As String
        Dim rowstring As String = ""
        pn = "" : ip = "" : nm = "" : devname = ""
        If dgnatpooldet.Rows.Count = 0 Then
            MsgBox("Nat pool details not selected", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        p = -1
        For r = 0 To dgnatpooldet.Rows.Count - 1
            If dgnatpooldet.Rows(r).Selected = True Then
                p = r
                Exit For
            End If
        Next
        If p = -1 Then
            MsgBox("Please select a row for edit a NAT pool", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        ' Setting blnbutendis stops Activated from re-enabling the buttons and makes FormClosing
        ' refuse a user close while the edit form is open.
        blnbutendis = True
        butedit.Enabled = False : butcancel.Enabled = False : butadd.Enabled = False : butdelete.Enabled = False
        pn = dgnatpooldet.Rows(p).Cells(0).Value
        ip = dgnatpooldet.Rows(p).Cells(1).Value
        nm = dgnatpooldet.Rows(p).Cells(2).Value
        ' The row string joins the name, the range text and the netmask with "#"; mode "e" marks
        ' an edit, while butadd passes an empty string with "a".
        rowstring = pn + "#" + ip + "#" + nm
        Dim neweth As New frmnataddaddresspool(rowstring, "e")
        neweth.Show()
    End Sub
    ''' <summary>
    ''' Runs on every activation, including the return from the add/edit form, so the grid shows the
    ''' latest saved pools.
    ''' </summary>
    Private Sub frmnataddresspools_Activated(sender As System.Object, e As System.EventArgs) Handles MyBase.Activated
        fetch_natpooldetails()
        If blnbutendis = False Then
            butedit.Enabled = True
            butadd.Enabled = True
            butdelete.Enabled = True
            butcancel.Enabled = True
        End If
    End Sub
    Private Sub fetch_natpooldetails()
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim p As Integer
        Dim pn, ip, nm As String
        Dim di As Integer
        di = functoret_devindex()
        ' Clearing first keeps repeated activations from duplicating rows.
        dgnatpooldet.Rows.Clear()
        cmd = New OleDbCommand("select * from nat_pool where dev_ref=" & di, con)
        dr = cmd.ExecuteReader
        Do While dr.Read
            ' p starts at 0 and counts the rows added, so each record fills the row that was just
            ' appended.
            dgnatpooldet.Rows.Add()
            pn = dr(0)
            ip = dr(1)
            nm = dr(2)
            ' Record columns 1 and 2 are merged into one "start - end" cell, and column 3 becomes
            ' the netmask cell.
            ip = ip + " - " + nm
            nm = dr(3)
            dgnatpooldet.Rows(p).Cells(0).Value = pn
            dgnatpooldet.Rows(p).Cells(1).Value = ip
            dgnatpooldet.Rows(p).Cells(2).Value = nm
            p = p + 1
        Loop
        dr.Close()
    End Sub
    Private Function functoret_devindex() As Integer
        'Subroutine is used to retrieve devindex
        Dim cmd As OleDbCommand
        Dim dr As OleDbDataReader
        Dim devindex As Integer
        cmd = New OleDbCommand("SELECT * from " + rdevtble + " where dev_name = ? ", con)
        ' A Nothing deviceused is sent as an empty string.
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        dr = cmd.ExecuteReader
        ' If no device matches, devindex stays 0 and the pool query then runs with dev_ref=0.
        If dr.HasRows Then
            dr.Read()
            devindex = dr(0)
        End If
        dr.Close()
        Return devindex
    End Function
    Private Sub frmnataddresspools_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Dim cancel As Boolean = e.Cancel
        Dim reason As CloseReason = e.CloseReason
        ' Only user closes are handled: with the flag clear, the close goes ahead and
        ' frmNATConfiguration opens; with it set, the close is cancelled.
        If reason = CloseReason.UserClosing Then
            If blnbutendis = False Then
                Dim form As New frmNATConfiguration
                form.Show()
                cancel = False
            Else
                cancel = True
                e.Cancel = cancel
                Exit Sub
            End If
        End If
    End Sub

    Private Sub butadd_Click(sender As Object, e As EventArgs) Handles butadd.Click
        ' Uses the same locking as butedit, then opens the add form in mode "a" with an empty row
        ' string.
        blnbutendis = True
        butedit.Enabled = False : butcancel.Enabled = False : butadd.Enabled = False : butdelete.Enabled = False
        Dim newaddadr As frmnataddaddresspool
        Dim rowstring As String = ""
        newaddadr = New frmnataddaddresspool(rowstring, "a")
        newaddadr.Show()
    End Sub

End Class
