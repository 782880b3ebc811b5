' Lists the IKE policies stored for the current device in a grid, and lets the user open
' Frmaddikepolicy to add or edit one, or step back or forward in the wizard. The grid is rebuilt
' on Load and again on every Activated, so the list is re-read whenever the form regains focus.
' Each rebuild first looks up the device index by the name in deviceused, then reads that device's
' policy rows from tbl_vpninfo over the shared connection con.
Imports System.Data.OleDb

Public Class frmvpnwizard3

    Private Sub butadd_Click(sender As Object, e As EventArgs) Handles butadd.Click
        ' Add mode is requested with "a"; the edit handler passes "e" with the chosen policy
        ' number instead.
        Dim frmadd As New Frmaddikepolicy("a", 1)
        frmadd.Show()
    End Sub

    Private Sub butedit_Click(sender As Object, e As EventArgs) Handles butedit.Click
        Dim selectt As Integer
        Dim seriall As String = ""

        If dgikepolicies.Rows.Count = 0 Then
            MsgBox("IKE policies are not found")
            Exit Sub
        End If

        ' Stays -1 if no row is selected; otherwise holds the first selected row in grid order, so
        ' with several selected only the lowest one is edited.
        selectt = -1
        '--check any row is selected
        For i As Integer = 0 To dgikepolicies.Rows.Count - 1
            If dgikepolicies.Rows(i).Selected = True Then
                selectt = i
                Exit For
            End If
        Next

        If selectt = -1 Then
            MsgBox("Please select a row for edit a policy")
            Exit Sub
        End If

        ' Column 0 holds the policy number that fetch_ikepolicydetails wrote as text, and CInt
        ' turns it back into the number passed to the edit form.
        seriall = dgikepolicies.Rows(selectt).Cells(0).Value
        Dim ikepolicyno As Integer = CInt(seriall)

        Dim frmadd As New Frmaddikepolicy("e", ikepolicyno)
        frmadd.Show()
    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butnext_Click(sender As Object, e As EventArgs) Handles butnext.Click
        Me.Dispose()
        Dim frmto As New frmvpnwizard4()
        frmto.Show()
    End Sub

    Private Sub butback_Click(sender As Object, e As EventArgs) Handles butback.Click
        Me.Dispose()
        Dim frmto As New frmvpnwizard2()
        frmto.Show()
    End Sub

    Private Sub frmvpnwizard3_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        fetch_ikepolicydetails()
    End Sub

    Private Sub frmvpnwizard3_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a user-initiated close clears blnisfrunning; other close reasons leave it as it is.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    Private Sub frmvpnwizard3_Load(sender As Object, e As EventArgs) Handles Me.Load
        fetch_ikepolicydetails()
    End Sub
    Private Sub fetch_ikepolicydetails()
        Dim strsql As String
        Dim itemvalue As String
        Dim ikepolicy As Integer
        Dim devindex As Integer
        Dim k As Integer
        Dim cmd As OleDbCommand
        Dim rd As OleDbDataReader
        Dim strencryption As String
        Dim strauthentication As String
        Dim strhash As String
        devindex = 0


        ' Returns 0 when no device row matches, so the query below then selects rows whose dev_ref
        ' is 0.
        devindex = functoret_devindex()


        '--clear all rows
        dgikepolicies.Rows.Clear()

        strsql = "select * from " & _
                  "tbl_vpninfo" & " where dev_ref=" & devindex & " and " & _
                  "crypto_policyno <> 0"

        cmd = New OleDbCommand(strsql, con)
        rd = cmd.ExecuteReader

        Dim ik As Integer
        ik = 0
        Do While rd.Read

            ' The grid was cleared above, so ik always equals the index of the row just added.
            ' Columns 2, 3 and 4 are read in a different order from the grid's column order.
            dgikepolicies.Rows.Add()
            ikepolicy = rd.Item(1)
            strencryption = rd.Item(3)
            strauthentication = rd.Item(2)
            strhash = rd.Item(4)

            itemvalue = rd.Item(5)
            dgikepolicies.Rows(ik).Cells(0).Value = CStr(ikepolicy)
            dgikepolicies.Rows(ik).Cells(1).Value = strencryption
            dgikepolicies.Rows(ik).Cells(2).Value = strhash
            dgikepolicies.Rows(ik).Cells(3).Value = itemvalue
            dgikepolicies.Rows(ik).Cells(4).Value = strauthentication
            ik = ik + 1

        Loop

        rd.Close()
    End Sub
    Private Function functoret_devindex() As Integer

        Dim sqli As String
        Dim devindex As Integer
        Dim cmd As OleDb.OleDbCommand
        Dim rd As OleDb.OleDbDataReader

        ' If deviceused is Nothing, an empty string is bound to the positional parameter. The
        ' first column of the matching row is taken as the device index, and devindex stays 0 when
        ' there is no match.
        sqli = "SELECT * from " & rdevtble & " where dev_name = ? "
        cmd = New OleDb.OleDbCommand(sqli, con)
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rd = cmd.ExecuteReader
        If rd.HasRows = True Then
            rd.Read()
            devindex = rd.Item(0)
        End If

        rd.Close()
        Return devindex
    End Function

End Class
