' Shows the static routes of the current device in a grid, reading them from an OLE DB database,
' and opens frmipstaticroute to add or edit one. Every query first turns the name in deviceused
' into a device index through functoret_devindex. The shared flag blnbutendis links the buttons to
' the form's events: add and edit set it and disable buttons, Activated reloads the grid and
' re-enables them once it is False again, and FormClosing refuses a user close while it is True.
' Three helpers build newline-separated network address lists for RIP, EIGRP and OSPF rows by
' masking each IP address with its mask.
Imports System.Data.OleDb
Public Class frmrouting

    Dim strprotsel As String = ""
    Private Sub butadd_Click(sender As Object, e As EventArgs) Handles butadd.Click
        ' Setting the flag before the child form opens keeps this form from closing by the user
        ' and keeps its buttons disabled on reactivation until the flag is cleared again.
        blnbutendis = True
        butadd.Enabled = False
        Me.butedit.Enabled = False
        Me.butclose.Enabled = False
        ' The first argument "a" differs from the "e" passed by butedit_Click, which also passes
        ' real grid values.
        Dim st As New frmipstaticroute("a", "b", "c", "d")
        st.Show()
    End Sub


    Private Sub frmrouting_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' The grid is re-read on every activation, so a route saved in the child form shows up as
        ' soon as focus returns here.
        fetch_staticroutedetails()
        If blnbutendis = False Then
            butadd.Enabled = True

            Me.butedit.Enabled = True
            Me.butclose.Enabled = True
            
        End If

    End Sub

    Private Sub fetch_staticroutedetails()
        '' PURPOSE = FETCH STATIC ROUTE DETAILS FROM DB
        dgstaticrouting.Rows.Clear()
        Dim estatroutecmd As OleDbCommand
        ' If no device matches deviceused, the index is 0, and the query returns only rows with
        ' refdev 0.
        Dim returndevindex As Integer = functoret_devindex()
        estatroutecmd = New OleDbCommand("select * from staticroutedet where refdev=" & returndevindex, con)
        Dim estatrouteres As OleDbDataReader = estatroutecmd.ExecuteReader
        Dim intstatroutecount As Integer
        While estatrouteres.Read = True
            dgstaticrouting.Rows.Add()
            ' intstatroutecount is the index of the row just added, because the grid was cleared
            ' first. Only the first three columns of each database row are copied.
            dgstaticrouting.Rows(intstatroutecount).Cells(0).Value = estatrouteres.Item(0)
            dgstaticrouting.Rows(intstatroutecount).Cells(1).Value = estatrouteres.Item(1)
            dgstaticrouting.Rows(intstatroutecount).Cells(2).Value = estatrouteres.Item(2)
            intstatroutecount = intstatroutecount + 1
        End While
        estatrouteres.Close()

    End Sub

    Private Sub frmrouting_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim str1code As Boolean = e.Cancel
        Dim str1closestate As CloseReason = e.CloseReason
        ' Only a user-started close is examined. Other close reasons never touch e.Cancel.
        Select Case str1closestate
            Case CloseReason.UserClosing

                ' With the flag clear, the close goes ahead and blnisfrunning is reset. str1code
                ' is a local copy, so setting it here leaves e.Cancel unchanged.
                If blnbutendis = False Then
                    blnisfrunning = False
                    str1code = False
                Else
                    ' Cancelling stops the user from closing this form while the add or edit form
                    ' it opened is still marked as in use.
                    str1code = True
                    e.Cancel = str1code
                    Exit Sub
                End If
        End Select

    End Sub

    Private Sub frmrouting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        fetch_staticroutedetails()
    End Sub

    Private Function fetch_ripprotocolsdet() As String
        ''PURPOSE : FETCHES NW ADDRESS FOR ALL RIP PROTOCOLS CONFIGURED

        Dim ripcmd As OleDbCommand
        Dim returndevindex As Integer
        Dim riprouteres As OleDbDataReader
        Dim netaddstr, temp As String
        Dim networkadd As String = ""
        temp = ""
        returndevindex = functoret_devindex()
        ' Columns 3 and 4 of each row hold the IP address and mask that are passed to
        ' functoret_netnum.
        ripcmd = New OleDbCommand("select * from " & riptbl & " where ref=" & returndevindex & " and nw_protocol='r'", con)
        riprouteres = ripcmd.ExecuteReader
        While riprouteres.Read = True
            netaddstr = functoret_netnum(riprouteres.Item(3), riprouteres.Item(4))
            If netaddstr <> temp Then
                networkadd = networkadd & netaddstr & vbNewLine
            End If
            temp = netaddstr

        End While

        riprouteres.Close()
        fetch_ripprotocolsdet = networkadd
    End Function

    Private Function functoret_netnum(stripadd As String, strmaskadd As String) As String
        '' PURPOSE:= RETURN NETWORK ADDRESS OF A IP WITH GIVEN MASK
        Dim strsplit1(), strmask() As String
        Dim strmaskadddotit As String = ""
        Dim i As Integer
        Dim k(3) As String
        strsplit1 = Split(stripadd, ".")
        strmask = Split(strmaskadd, ".")
        If UBound(strsplit1) = 3 Then
            For i = 0 To UBound(strsplit1)
                k(i) = CLng(strsplit1(i)) And CLng(strmask(i))
            Next

            strmaskadddotit = k(0) & "." & k(1) & "." & k(2) & "." & k(3)
        End If
        functoret_netnum = strmaskadddotit
    End Function


    Private Function functoret_devindex() As Integer

        '' PURPOSE = TO FETCH THE INDEX OF CURRENTLY USED DEVICE FROM DB
        Dim ecom As OleDbCommand
        Dim rer As OleDbDataReader
        Dim index As Integer

        ecom = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        ' A Nothing device name is sent as an empty string, so the parameter always has a value.
        ecom.Parameters.AddWithValue("@dev_name", If(deviceused, ""))
        rer = ecom.ExecuteReader()
        If rer.HasRows = True Then
            rer.Read()

            ' Only the first matching row is read, and its first column is taken as the device
            ' index. With no match, index keeps its default of 0.
            index = rer.Item(0)
        End If
        rer.Close()
        functoret_devindex = index
    End Function

    Private Function fetch_networklist_foreigrp() As String
        Dim ospfcmd As OleDbCommand
        Dim returndevindex As Integer
        Dim riprouteres As OleDbDataReader
        Dim netaddstr, temp As String
        Dim networkadd As String = ""
        temp = ""
        returndevindex = functoret_devindex()
        ' This query selects only the ip and mask columns, so items 0 and 1 are the address and
        ' the mask.
        ospfcmd = New OleDbCommand("select ip,mask from " & eiiptbl & " where ref=" & returndevindex & " and nw_protocol='e'", con)
        riprouteres = ospfcmd.ExecuteReader
        While riprouteres.Read = True
            netaddstr = functoret_netnum(riprouteres.Item(0), riprouteres.Item(1))
            If netaddstr <> temp Then
                networkadd = networkadd & netaddstr & vbNewLine
            End If
            temp = netaddstr
        End While
        riprouteres.Close()
        fetch_networklist_foreigrp = networkadd
    End Function

    Private Function fetch_networklist_forospf() As String
        Dim ospfcmd As OleDbCommand
        Dim returndevindex As Integer
        Dim ospfrouteres As OleDbDataReader
        Dim netaddstr As String
        Dim temp As String = ""
        Dim networkadd As String = ""
        returndevindex = functoret_devindex()
        ospfcmd = New OleDbCommand("select ip,mask from " & osiptbl & " where ref=" & returndevindex & " and nw_protocol='o'", con)
        ospfrouteres = ospfcmd.ExecuteReader
        While ospfrouteres.Read = True
            netaddstr = functoret_netnum(ospfrouteres.Item(0), ospfrouteres.Item(1))
            If netaddstr <> temp Then
                networkadd = networkadd & netaddstr & vbNewLine

            End If
            temp = netaddstr
        End While
        ospfrouteres.Close()
        fetch_networklist_forospf = networkadd

    End Function

    Private Sub buteditdynamic_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub butclose_Click(sender As Object, e As EventArgs) Handles butclose.Click
        Me.Close()
    End Sub

    Private Sub butedit_Click(sender As Object, e As EventArgs) Handles butedit.Click
        If dgstaticrouting.Rows.Count = 0 Then
            MsgBox("Static route details not found")
            Exit Sub
        End If
        Dim str1in, str2in, countrows As Integer
        Dim prefaddr As String
        Dim indexselected As Integer = -1
        Dim instr1 As String
        Dim st As frmipstaticroute
        ' The scan stops at the first selected row, so only one route is edited even if several
        ' rows are selected.
        For countrows = 0 To dgstaticrouting.Rows.Count - 1
            If dgstaticrouting.Rows(countrows).Selected = True Then
                indexselected = countrows

                Exit For
            End If
        Next

        If indexselected = -1 Then
            MsgBox("Please select a row for edit an interface")
            Exit Sub
        End If
        blnbutendis = True
        butadd.Enabled = False

        Me.butedit.Enabled = False
        prefaddr = dgstaticrouting.Rows(indexselected).Cells(0).Value
        instr1 = dgstaticrouting.Rows(indexselected).Cells(0).Value
        ' InStr returns the 1-based position of the character, or 0 if it is absent.
        str1in = InStr(instr1, ".")
        str2in = InStr(instr1, ":")


        ' Only an address containing a dot opens the editor, in mode "e", with the three grid
        ' cells. Any other value clears the flag and re-enables the buttons without opening a
        ' form.
        If str1in > 0 Then
            st = New frmipstaticroute("e", dgstaticrouting.Rows(indexselected).Cells(0).Value, dgstaticrouting.Rows(indexselected).Cells(1).Value, dgstaticrouting.Rows(indexselected).Cells(2).Value)
            st.Show()
        Else
            blnbutendis = False
            butadd.Enabled = True
            Me.butedit.Enabled = True
        End If


    End Sub
End Class
