' Shows the NAT translation rules and the inside and outside NAT interfaces stored for the current
' device, and opens child forms to add, edit or designate them. Each button that opens a child
' form disables the buttons and sets the shared blnbutendis flag. On Activated the buttons come
' back only while that flag is false, and the grid and labels are reloaded from the database on
' every activation. While the flag is true, a user close is refused. Every NAT query is limited to
' the device index that functoret_devindex looks up from deviceused.
Imports System.Data.OleDb

Public Class frmNATConfiguration

    Private Sub butdesnatinterface_Click(sender As Object, e As EventArgs) Handles butdesnatinterface.Click
        butaddresspool.Enabled = False
        butdesnatinterface.Enabled = False
        butadd.Enabled = False
        butedit.Enabled = False
        butdelete.Enabled = False
        butcancel.Enabled = False
        'To restrict user from clicking multiple buttons
        blnbutendis = True
        ' The child form is shown modeless, so this form regains focus later, and its buttons are
        ' re-enabled only once blnbutendis is false again.
        Dim frmnatinterface As New frmnatinterfacesetting
        frmnatinterface.Show()
    End Sub

    Private Sub butcancel_Click(sender As Object, e As EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub frmNATConfiguration_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        'To restrict user from clicking multiple buttons
        If blnbutendis = False Then
            butadd.Enabled = True
            butedit.Enabled = True
            butdelete.Enabled = True
            butcancel.Enabled = True
            butaddresspool.Enabled = True
            butdesnatinterface.Enabled = True
        Else
            'do nothing  
        End If
        ' Reloading here picks up any rows written while another form had focus.
        Call fetch_natconfdetails()
        Call fetch_natinterface_details()
    End Sub

    Private Sub frmNATConfiguration_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' forcclose only mirrors e.Cancel; assigning e.Cancel is what actually blocks the close.
        Dim forcclose As Boolean = e.Cancel
        Dim closingreason As CloseReason = e.CloseReason
        ' Only UserClosing is checked, so other close reasons pass through. When the flag is
        ' clear, blnisfrunning is reset and the close goes ahead; otherwise the close is
        ' cancelled.
        If closingreason = CloseReason.UserClosing Then
            If blnbutendis = False Then
                blnisfrunning = False
                forcclose = False
            Else
                forcclose = True
                e.Cancel = forcclose
                Exit Sub
            End If
        End If
    End Sub


    Private Sub butedit_Click(sender As Object, e As EventArgs) Handles butedit.Click
        butaddresspool.Enabled = False
        butdesnatinterface.Enabled = False
        butadd.Enabled = False
        butedit.Enabled = False
        butdelete.Enabled = False
        butcancel.Enabled = False
        'To restrict user from clicking multiple buttons
        blnbutendis = True
        Dim frmedituser As New frmeditaddresstranslationrule
        frmedituser.Show()
    End Sub

    Private Sub butadd_Click(sender As Object, e As EventArgs) Handles butadd.Click
        butaddresspool.Enabled = False
        butdesnatinterface.Enabled = False
        butadd.Enabled = False
        butedit.Enabled = False
        butdelete.Enabled = False
        butcancel.Enabled = False
        'To restrict user from clicking multiple buttons
        blnbutendis = True
        Dim frmaddtr As New frmAddAddressTranslationrule
        frmaddtr.Show()
    End Sub

    Private Sub butdelete_Click(sender As Object, e As EventArgs) Handles butdelete.Click
        Dim rowsel As Integer
        Dim i As Integer
        Dim notselected As Integer
        Dim stripinside, stripoutside As String
        Dim strnotice As String = ""
        'To check whether any row is selected in datagridview
        If dgnatdet.Rows.Count > 0 Then
            notselected = -1
        Else

            MsgBox("NAT pool is not configured , or there is no rows to delete", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        'To check any rows exists in the datagridview to remove
        If dgnatdet.Rows.Count = 0 Then
            MsgBox("No rows to delete", MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If

        ' The loop stops at the first selected row, but the values sent and the row removed are
        ' taken from CurrentRow, while i only marks that a selection exists.
        For i = 0 To dgnatdet.Rows.Count - 1
            If dgnatdet.Rows(i).Selected Then
                rowsel = dgnatdet.CurrentRow.Index
                'To mark row is selected
                notselected = i
                stripinside = dgnatdet.Rows(rowsel).Cells(0).Value
                stripoutside = dgnatdet.Rows(rowsel).Cells(1).Value
                ' prompt and query_rec are shared variables that multicmdlevelcheck2 uses, so both
                ' must be set before the call.
                prompt = "(config)#"
                query_rec = "no ip nat inside source static " & stripinside & " " & stripoutside
                multicmdlevelcheck2()
                'To delete from outside local when selected type is UA 
                strnotice = dgnatdet.Rows(rowsel).Cells(2).Value
                deleteoutsidelocal(strnotice)
                dgnatdet.Rows.Remove(dgnatdet.CurrentRow)
                Exit For
            End If
        Next
        'To check user has selected a row to delete
        If notselected = -1 Then
            MsgBox("Please select a row to delete")
        Else
            'do nothing 
        End If
    End Sub
    ''' <summary>
    ''' Deletes only rows of the current device whose inside_local is 'UA' and whose outside_local
    ''' equals the argument. If nothing matches, no row is removed.
    ''' </summary>
    Private Sub deleteoutsidelocal(ByVal stripoutside As String)
        Dim cmd As OleDbCommand
        Dim refindex As Integer
        refindex = functoret_devindex()
        cmd = New OleDbCommand("delete from " & tbl_nat_inout & " where outside_local = ? and ref = " & refindex & " and inside_local='UA'", con)
        ' OleDb binds parameters by position, so the name is ignored and the value fills the
        ' single ?. Nothing becomes an empty string.
        cmd.Parameters.AddWithValue("@outside_local", If(stripoutside, ""))
        cmd.ExecuteNonQuery()
    End Sub

    Private Sub butaddresspool_Click(sender As Object, e As EventArgs) Handles butaddresspool.Click
        butaddresspool.Enabled = False
        butdesnatinterface.Enabled = False
        butadd.Enabled = False
        butedit.Enabled = False
        butdelete.Enabled = False
        butcancel.Enabled = False
        Dim frmNATPool As New frmnataddresspools
        frmNATPool.Show()
        ' This form is disposed right after the pool form opens, so blnbutendis is not set here
        ' and no Activated reload follows.
        Me.Dispose()
    End Sub

    Private Sub frmNATConfiguration_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.lblinsideinterface.Text = ""
        Me.lbloutsideinterface.Text = ""
        Call fetch_natconfdetails()
        Call fetch_natinterface_details()
    End Sub
    'To fetch the nat interfaces designated 
    Private Sub fetch_natinterface_details()
        Dim bnat_inside_int As Boolean
        Dim bnat_outside_int As Boolean
        Dim cmd As OleDbCommand
        Dim strfetchinterface, strwaninterface As String
        Dim natdr As OleDbDataReader
        Dim devindex As Integer
        devindex = functoret_devindex()
        ' devindex is concatenated into the SQL, and each interface name goes through
        ' functocheck_waninterfaces before it is shown.
        cmd = New OleDbCommand("select int_name,nat_inside_int,nat_outside_int from " & riptbl & " where ref=" & devindex, con)
        natdr = cmd.ExecuteReader
        ' Each row overwrites a label, so only the last inside and the last outside interface are
        ' shown. A row flagged as both counts as inside. The labels are cleared first, so with
        ' no rows they stay empty.
        lblinsideinterface.Text = ""
        lbloutsideinterface.Text = ""
        If natdr.HasRows Then
            Do While natdr.Read
                strwaninterface = natdr(0)
                ' The flag columns are converted implicitly to Boolean, so a null value here
                ' raises an error.
                bnat_inside_int = natdr(1)
                bnat_outside_int = natdr(2)
                strfetchinterface = strwaninterface
                strfetchinterface = functocheck_waninterfaces(strfetchinterface)
                If bnat_inside_int = True Then
                    lblinsideinterface.Text = strfetchinterface
                ElseIf bnat_outside_int = True Then
                    lbloutsideinterface.Text = strfetchinterface
                End If
            Loop
        End If
        natdr.Close()
    End Sub
    Private Sub fetch_natconfdetails()
        ' Clearing first keeps repeated activations from duplicating rows.
        dgnatdet.Rows.Clear()
        Dim rowcount As Integer
        Dim cmd As OleDbCommand
        Dim natdr As OleDbDataReader
        Dim refindex As Integer
        Dim strip_inside_local, strip_inside_global, strip_outside_local, strip_outside_global As String
        refindex = functoret_devindex()
        cmd = New OleDbCommand("select * from " & tbl_nat_inout & " where ref=" & refindex, con)
        natdr = cmd.ExecuteReader
        Do While natdr.Read()
            ' rowcount starts at 0 and always equals the index of the row just added, so the cells
            ' written are those of the new row.
            dgnatdet.Rows.Add()
            strip_inside_local = natdr(0)
            strip_inside_global = natdr(1)
            ' Reader fields 2 and 3 fill grid cells 2 and 3 in the order given by the table's
            ' columns, since the query uses select *.
            strip_outside_global = natdr(2)
            strip_outside_local = natdr(3)
            dgnatdet.Rows(rowcount).Cells(0).Value = strip_inside_local
            dgnatdet.Rows(rowcount).Cells(1).Value = strip_inside_global
            dgnatdet.Rows(rowcount).Cells(2).Value = strip_outside_global
            dgnatdet.Rows(rowcount).Cells(3).Value = strip_outside_local
            rowcount = rowcount + 1
        Loop
        natdr.Close()
    End Sub
    'To fetch the index of the device in use
    Private Function functoret_devindex() As Integer
        Dim cmd As OleDbCommand
        Dim devdr As OleDbDataReader
        Dim devindex As Integer
        cmd = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' A deviceused of Nothing is sent as an empty string.
        cmd.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        devdr = cmd.ExecuteReader
        If devdr.HasRows Then
            devdr.Read()
            devindex = devdr(0)
        End If
        devdr.Close()
        Return devindex
    End Function

End Class
