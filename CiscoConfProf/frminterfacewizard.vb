''' <summary>
''' Wizard step that offers an interface of the current wizard type, turns the chosen name into an
''' IOS-style "interface" command in the shared query_rec, and passes it to multicmdlevelcheck2 with
''' the prompt set to "(config)#". It then records the selection in strcmddeldet and moves on to the
''' encapsulation form, or goes back to the interface configuration form. It relies on module-level
''' state (con, rdevtble, deviceused, interfacetype_wizard, blnisfrunning) set by other forms before
''' this one loads.
''' </summary>
Public Class frminterfacewizard
    Private Sub fetchthe_interfaceavailable()
        cboavailableinterface.Items.Clear()

        Dim selcmd1 As OleDb.OleDbCommand
        ' The "?" placeholder is bound by position, so the single AddWithValue fills it; a Nothing
        ' device name is sent as an empty string.
        selcmd1 = New OleDb.OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        selcmd1.Parameters.AddWithValue("?", If(deviceused, ""))
        Dim selrec1 As OleDb.OleDbDataReader
        selrec1 = selcmd1.ExecuteReader()
        Dim qw As Integer
        ' Only the first matching row is read.
        If selrec1.HasRows = True Then
            selrec1.Read()
            qw = selrec1.Item(0)
        End If
        selrec1.Close()
        ' The list ends up with exactly one entry, the wizard's interface type, whatever the query
        ' returned.
        cboavailableinterface.Items.Add(interfacetype_wizard)

    End Sub

    Private Sub frminterfacewizard_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim reason As CloseReason = e.CloseReason
        Select Case reason
            ' Any other close reason leaves blnisfrunning as it was.
            Case CloseReason.UserClosing

                blnisfrunning = False

        End Select
    End Sub

    Private Sub frminterfacewizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = interfacetype_wizard & " Wizard"
        fetchthe_interfaceavailable()
        ' Preselecting the single entry means Next works without the user touching the list.
        If cboavailableinterface.Items.Count > 0 Then
            cboavailableinterface.SelectedIndex = 0
        End If

    End Sub

    Private Sub butnext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butnext.Click
        If cboavailableinterface.Text = "" Then
            MsgBox("Select any one interface from drop down box", MsgBoxStyle.OkOnly + MsgBoxStyle.OkOnly, "CYDEVEX")
            Exit Sub
        End If
        prompt = "(config)#"

        Dim interfacetosel As String
        Dim nextnumb As Integer
        Dim wd As String
        Dim tx_bk As String
        Dim tx_al As String
        Dim st As String
        Dim st_r As String
        Dim new_str As String
        interfacetosel = cboavailableinterface.Text

        ' A dot marks a subinterface, which gets the "point-to-point" suffix.
        nextnumb = InStr(interfacetosel, ".")
        If nextnumb > 0 Then
            query_rec = "interface " & interfacetosel & " point-to-point"
            Call multicmdlevelcheck2()
        Else
            Dim str() As String
            str = Split(interfacetosel, "/")
            If UBound(str) > 0 Then

                ' The slot digit moves after the interface name, e.g. "WAN Slot 1/Serial0" gives
                ' wd "1", tx_al "Serial", st_r "0", so "Serial1/0"; str(1) must be non-empty or
                ' Left gets length -1 and throws.
                If InStr(UCase(interfacetosel), "WAN SLOT") > 0 Then
                    st = str(0)
                    wd = Strings.Right(st, 1)
                    tx_bk = str(1)
                    tx_al = Strings.Left(tx_bk, Len(tx_bk) - 1)
                    st_r = Strings.Right(tx_bk, 1)
                    new_str = tx_al & wd & "/" & st_r
                    interfacetosel = new_str
                    query_rec = "interface " & interfacetosel
                    Call multicmdlevelcheck2()
                Else
                    query_rec = "interface " & interfacetosel
                    Call multicmdlevelcheck2()
                End If
            Else

                query_rec = "interface " & interfacetosel
                Call multicmdlevelcheck2()

            End If

        End If
        strcmddeldet = ""
        ' This stores the rewritten name, not the combo text, for the WAN slot case.
        strcmddeldet = "Selected Interface" & " : " & interfacetosel
        Me.Dispose()
        Dim obj As New frmencapsulation
        obj.Show()

    End Sub

    Private Sub cboavailableinterface_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboavailableinterface.KeyPress
        ' Swallowing every key stops typed text, so only list items can be chosen.
        e.Handled = True
    End Sub

    Private Sub cboavailableinterface_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboavailableinterface.SelectedIndexChanged


    End Sub

    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub

    Private Sub butback_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butback.Click
        Me.Dispose()
        Dim obj As New frminterfaceconfwizard
        obj.Show()

    End Sub
End Class
