''' <summary>
''' Lets the user mark each of a device's interfaces as NAT inside, outside or both, then grades
''' those choices against stored correct answers. Load fills the grid from the interface table,
''' using the device index returned by functoret_devindex. The OK handler walks the grid rows and
''' sends the interface and "ip nat" commands through multicmdlevelcheck2, setting prompt and
''' query_rec first. For each ticked box, checkfor_userans marks a matching answer row,
''' checkfor_corans compares the totals, and update_labanswerstable records lab success. All queries
''' share the open connection con and the globals deviceused and gintlabind.
''' </summary>
Public Class frmnatinterfacesetting
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        Dim tmpinterface As String = ""
        Dim tmpstring As String
        Dim tmpinside As Boolean
        Dim tmpoutside As Boolean
        Dim gintcnt1 As Integer = 0
        gblnlabsuccess = False
        ' Rows are handled in grid order; a row with both boxes ticked sends the interface command
        ' twice, once before each nat command.
        For gintcnt1 = 0 To dgnatinterface.Rows.Count - 1
            tmpinterface = dgnatinterface.Rows(gintcnt1).Cells(0).Value()
            ' An unticked checkbox cell may hold Nothing, which Convert.ToBoolean turns into
            ' False, so the row is skipped.
            tmpinside = Convert.ToBoolean(dgnatinterface.Rows(gintcnt1).Cells(1).Value())
            tmpoutside = Convert.ToBoolean(dgnatinterface.Rows(gintcnt1).Cells(2).Value())
            If tmpinside = True Then
                ' Each command is paired with the prompt of the mode it is typed at: global config
                ' to enter the interface, then interface config for the nat line.
                prompt = "(config)#"
                query_rec = "interface " & tmpinterface
                multicmdlevelcheck2()
                prompt = "(config-if)#"
                query_rec = "ip nat inside"
                multicmdlevelcheck2()
                ' The key is the displayed interface name, "#", then the command; e.g. Serial0/0
                ' ticked inside gives "Serial0/0#ip nat inside", compared case-insensitively with
                ' column 3 of the answer rows.
                tmpstring = tmpinterface & "#ip nat inside"
                checkfor_userans(tmpstring)
            End If
            If tmpoutside = True Then
                prompt = "(config)#"
                query_rec = "interface " & tmpinterface
                multicmdlevelcheck2()
                prompt = "(config-if)#"
                query_rec = "ip nat outside"
                multicmdlevelcheck2()
                tmpstring = tmpinterface & "#ip nat outside"
                checkfor_userans(tmpstring)
            End If
        Next
        Me.Close()
    End Sub
    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        ' gblnlabsuccess is reset once per OK click, so it is True afterwards if any call in that
        ' click completed the lab.
        Dim OleAdp As OleDb.OleDbDataAdapter
        Dim OleDbCmd As OleDb.OleDbCommand
        Dim OleDbRdr As OleDb.OleDbDataReader
        Dim qurescm As String
        Dim tmpdevuesd As String
        Dim tmpanswe As String
        Dim tmpencanswe As String
        Dim tmpgencans As String
        Dim tmpqueso As String
        ' labind is concatenated into the text while devname is bound; OleDb binds ? markers by
        ' position, so the parameter name is not used for matching.
        OleDbCmd = New OleDb.OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        OleDbCmd.Parameters.AddWithValue("@devname", deviceused)
        OleDbRdr = OleDbCmd.ExecuteReader
        Do While OleDbRdr.Read
            tmpdevuesd = OleDbRdr.Item(1)
            tmpanswe = OleDbRdr.Item(2)
            tmpencanswe = OleDbRdr.Item(3)
            tmpgencans = OleDbRdr.Item(5)
            ' This test repeats the query's devname filter, so it holds for every row read.
            If tmpdevuesd = deviceused Then
                If UCase(tmpuservalue) = UCase(tmpencanswe) Then
                    ' The update runs while the reader is still open on the same connection and
                    ' marks every row with that answer text, so duplicate rows are all set at
                    ' once.
                    qurescm = "update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?"
                    OleDbCmd = New OleDb.OleDbCommand(qurescm, con)
                    OleDbCmd.Parameters.AddWithValue("@devname", deviceused)
                    OleDbCmd.Parameters.AddWithValue("@corans", tmpencanswe)
                    OleDbCmd.ExecuteNonQuery()
                    ' Completion is rechecked after each match, so update_labanswerstable may run
                    ' several times in one click.
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        Loop
        OleDbRdr.Close()
    End Sub
    Private Function checkfor_corans() As Boolean
        Dim OleDbRdr As OleDb.OleDbDataReader
        Dim OleDbCmd As OleDb.OleDbCommand
        Dim tblcou As Integer
        Dim useranscount As Integer
        OleDbCmd = New OleDb.OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        OleDbCmd.Parameters.AddWithValue("@devname", deviceused)
        OleDbRdr = OleDbCmd.ExecuteReader
        OleDbRdr.Read()
        tblcou = OleDbRdr.Item(0)
        OleDbRdr.Close()
        OleDbCmd = New OleDb.OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        OleDbCmd.Parameters.AddWithValue("@devname", deviceused)
        OleDbRdr = OleDbCmd.ExecuteReader
        OleDbRdr.Read()
        useranscount = OleDbRdr.Item(0)
        OleDbRdr.Close()
        ' True only when every answer row for this lab and device has userans set; e.g. 3 rows
        ' with 2 marked gives False.
        If tblcou = useranscount Then
            checkfor_corans = True
        Else
            checkfor_corans = False
        End If
    End Function
    Private Sub update_labanswerstable()
        Dim OleDbCmd As OleDb.OleDbCommand
        Dim OleDbRdr As OleDb.OleDbDataReader
        Dim tmpsetanswres As Boolean
        Dim ti As Integer
        OleDbCmd = New OleDb.OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        OleDbCmd.Parameters.AddWithValue("@devname", deviceused)
        OleDbRdr = OleDbCmd.ExecuteReader
        If OleDbRdr.HasRows Then
            OleDbRdr.Read()
            tmpsetanswres = OleDbRdr.Item(0)
        End If
        OleDbRdr.Close()
        ' If no Lab_GUIAnswers row exists, tmpsetanswres keeps its default False, so
        ' gblnlabsuccess becomes True even though the update matches no row.
        If tmpsetanswres = False Then 
            gblnlabsuccess = True
            OleDbCmd = New OleDb.OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            OleDbCmd.Parameters.AddWithValue("@devname", deviceused)
            OleDbCmd.ExecuteNonQuery()
        End If
    End Sub

    Private Sub frmnatinterfacesetting_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        With e
            ' Only UserClosing clears blnbutendis; other close reasons leave it unchanged.
            Select Case .CloseReason
                Case CloseReason.UserClosing
                    blnbutendis = False
            End Select
        End With
    End Sub

    Private Sub frmnatinterfacesetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim OleDbCmd As OleDb.OleDbCommand
        Dim OleDbRdr As OleDb.OleDbDataReader
        Dim gintcnt1 As Integer = 0
        Dim tmpinterface As String = "0"
        Dim intdevindex As Integer
        dgnatinterface.Rows.Clear()           'Clears all the rows from the data grid before filling interfaces into the data grid.
        intdevindex = functoret_devindex()
        ' Interfaces are the rows whose ref equals the device index; if no device was found, that
        ' index is 0.
        OleDbCmd = New OleDb.OleDbCommand("select * from " & riptbl & " where ref=" & intdevindex, con)
        OleDbRdr = OleDbCmd.ExecuteReader
        Do While OleDbRdr.Read = True
            dgnatinterface.Rows.Add()
            tmpinterface = OleDbRdr.Item(2)
            tmpinterface = functocheck_waninterfaces(tmpinterface)
            ' Tag keeps the raw name from column 2, while Value shows the name returned by
            ' functocheck_waninterfaces; the OK handler reads Value.
            dgnatinterface.Rows.Item(gintcnt1).Cells(0).Tag = OleDbRdr.Item(2)
            dgnatinterface.Rows.Item(gintcnt1).Cells(0).Value = tmpinterface
            ' The grid was cleared first, so this counter always equals the index of the row just
            ' added.
            gintcnt1 = gintcnt1 + 1
        Loop
        OleDbRdr.Close()
    End Sub
    Private Function functoret_devindex() As Integer
        Dim OleDbRdr As OleDb.OleDbDataReader
        Dim OleDbCmd As OleDb.OleDbCommand
        Dim tmrdev As Integer
        Dim devquerstr As String
        devquerstr = "SELECT * from " & rdevtble & " where dev_name = ? "
        OleDbCmd = New OleDb.OleDbCommand(devquerstr, con)
        OleDbCmd.Parameters.AddWithValue("@dev_name", deviceused)
        OleDbRdr = OleDbCmd.ExecuteReader
        If OleDbRdr.HasRows = True Then
            OleDbRdr.Read()
            ' Column 0 of the first matching device row is taken as the index; with no match, the
            ' function returns 0.
            tmrdev = OleDbRdr.Item(0)
        End If
        OleDbRdr.Close()
        functoret_devindex = tmrdev
    End Function
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
End Class
