' Keeps the network designer form's state across a session: on load it clears the working database
' tables, fills the device tree and restores the window geometry, and on close it can write the
' design to a .dgm file before clearing those tables again. Saving goes from FormClosing through
' proctoquitwith_saving to savenetmap, which reads the devicenames/ip join, sub_int_det and
' linestart_endx through the shared connection con, then writes counters, the description and
' connector coordinates. The tables must still hold data when savenetmap runs, so pgmexit is
' always called after writing. Dragging from the tree uses strico in two places: MouseDown sets it
' from the node text, and GiveFeedback builds the drag cursor from it. Export fills the
' configuration tables first and then calls a fixed sequence of writer routines on one .exp
' stream.
Imports Microsoft.VisualBasic.PowerPacks
Imports System.IO
Imports System.Data.OleDb
Partial Public Class frmdesmain
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Window geometry is stored before anything else, whatever the close reason. Only UserClosing
    ''' is examined, so other close reasons skip the save prompt, the table clearing and the
    ''' temporary file deletion.
    ''' </summary>
    Private Sub frmdesmain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Cursor = Cursors.WaitCursor
        saveform_settings()

        Select Case e.CloseReason
            Case CloseReason.UserClosing
                ' The prompt appears only when the diagram has been edited (picedit) and has not
                ' been saved from the menu (mnusave_file). In every other case the form only
                ' deletes the temporary text file and disposes.
                If picedit = True And mnusave_file = False Then

                    ' When blncancelclk is set, no prompt is shown and the work is discarded, just
                    ' as the No branch does.
                    If blncancelclk = False Then
                        Dim lngresponse As Integer
                        lngresponse = MsgBox("Do you want to save the network", MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Save the Network?")
                        If lngresponse = vbYes Then
                            ' proctoquitwith_saving calls pgmexit itself, so the working tables
                            ' are cleared even when the user cancels the file dialog.
                            proctoquitwith_saving()
                            checkfor_netdefileexists()
                            Me.Cursor = Cursors.Default
                            Me.Dispose()
                            e.Cancel = False

                        ElseIf lngresponse = vbNo Then
                            pgmexit()
                            checkfor_netdefileexists()
                            Me.Cursor = Cursors.Default
                            Me.Dispose()
                            e.Cancel = False

                        ElseIf lngresponse = vbCancel Then
                            ' Cancel keeps the form open and leaves the tables and the temporary
                            ' file as they are. The cursor is reset here because WaitCursor was
                            ' set when closing began.
                            e.Cancel = True

                            Me.Cursor = Cursors.Default
                            Exit Sub
                        End If

                    ElseIf blncancelclk = True Then
                        pgmexit()
                        checkfor_netdefileexists()
                        Me.Cursor = Cursors.Default
                        Me.Dispose()
                        e.Cancel = False
                    End If


                Else
                    ' There are no unsaved edits, so only the temporary file is removed and the
                    ' working tables are not cleared.
                    checkfor_netdefileexists()
                    Me.Dispose()
                    Me.Cursor = Cursors.Default
                End If

        End Select


    End Sub
    ''' <summary>
    ''' Deletes netwdes.txt under gstrpath/labs if it exists. A missing file causes no action.
    ''' </summary>
    Private Sub checkfor_netdefileexists()

        Dim strnetdesfile As String = gstrpath & "/labs/" & "netwdes.txt"
        If File.Exists(strnetdesfile) Then
            File.Delete(strnetdesfile)
        End If

    End Sub


    ''' <summary>
    ''' Asks for a .dgm target, starting in the user_conf folder. On OK, OpenFile creates or
    ''' truncates the file. The Using block disposes the writer, which closes the stream once
    ''' savenetmap returns.
    ''' </summary>
    Private Sub proctoquitwith_saving()
        Dim mystream As Stream
        Dim mvarftsave As New SaveFileDialog
        Dim strsavenetfilename As String = ""
        mvarftsave.Filter = "netmap(*.dgm)|*.dgm"
        mvarftsave.FilterIndex = 1
        mvarftsave.InitialDirectory = gstrpath & "/user_conf/"
        mvarftsave.Title = "Save Network as"

        If mvarftsave.ShowDialog = DialogResult.OK Then
            mystream = mvarftsave.OpenFile()
            strsavenetfilename = mvarftsave.FileName
            If mystream IsNot Nothing Then

                Using swnetmap As New StreamWriter(mystream)
                    savenetmap(swnetmap)

                End Using

            End If
        End If
        ' This runs only after savenetmap has read the tables. It also runs when the dialog is
        ' cancelled, so the design is discarded in that case too.
        pgmexit()
    End Sub

    ''' <summary>
    ''' Fixes the .dgm layout. The device/interface blocks come first with no leading tag, followed
    ''' by the &lt;sub_int_inforamtion&gt;, &lt;line_startendpoint_inforamtion&gt;,
    ''' &lt;deviceindex&gt;, &lt;description&gt; and &lt;connectors&gt; sections in that order. Any
    ''' reader of the file must expect the sections in this order and with the tags spelled exactly
    ''' as written.
    ''' </summary>
    Private Sub savenetmap(ByVal sw As StreamWriter)
        save_devcatdet(sw)
        add_subinterface_table_entries(sw)

        add_linestartandend_details(sw)

        ' Writes r, s and p on three separate lines after the tag.
        sw.WriteLine("<deviceindex>")
        sw.WriteLine(r)
        sw.WriteLine(s)
        sw.WriteLine(p)

        sw.WriteLine("<description>")

        ' A non-empty label is joined to the description with '#'. For example, description "Lab1"
        ' and label "A" give "Lab1#A", while an empty label gives just "Lab1".
        If txtnetlabel.Text <> "" Then
            sw.WriteLine(txtnetdes.Text & "#" & txtnetlabel.Text)
        Else
            sw.WriteLine(txtnetdes.Text)
        End If
        sw.WriteLine("<connectors>")
        Dim k As Integer
        ' Each Line1 entry from index 0 to ln - 1 produces five lines: X1, X2, Y1, Y2 and
        ' BorderColor. The colour is written through Color.ToString, giving text such as "Color
        ' [Black]". When ln is 0, only the tag is written.
        For k = 0 To ln - 1
            sw.WriteLine(Line1(k).X1)
            sw.WriteLine(Line1(k).X2)
            sw.WriteLine(Line1(k).Y1)
            sw.WriteLine(Line1(k).Y2)
            sw.WriteLine(Line1(k).BorderColor)
        Next


    End Sub

    ''' <summary>
    ''' Writes every column of every linestart_endx row, one value per line, and closes each row
    ''' with an "EOR" line. The column count comes from FieldCount, so a change to the table's
    ''' columns changes the file layout.
    ''' </summary>
    Private Sub add_linestartandend_details(ByVal sw As StreamWriter)
        sw.WriteLine("<line_startendpoint_inforamtion>")
        Dim cmd As New OleDbCommand("SELECT * FROM linestart_endx ", con)
        Dim datareader As OleDbDataReader = cmd.ExecuteReader
        Do While datareader.Read
            Dim fcount As Integer = datareader.FieldCount
            Dim strelement As String
            Dim j As Integer
            For j = 0 To fcount - 1
                strelement = ""
                ' The field value is converted to String implicitly when it is assigned.
                strelement = datareader.Item(j)
                sw.WriteLine(strelement)
            Next
            sw.WriteLine(("EOR"))

        Loop
        datareader.Close()

    End Sub
    ''' <summary>
    ''' Uses the same row-per-block layout with "EOR" terminators as the line section. Here, though,
    ''' DBNull fields become empty lines, and an empty interfacetype is written as "UA".
    ''' </summary>
    Private Sub add_subinterface_table_entries(ByVal sw As StreamWriter)
        Dim strint_type As String = ""
        sw.WriteLine("<sub_int_inforamtion>")
        Dim cmd As New OleDbCommand("SELECT * FROM sub_int_det ", con)
        Dim datareader As OleDbDataReader = cmd.ExecuteReader
        Do While datareader.Read
            Dim fcount As Integer = datareader.FieldCount
            Dim strelement As String
            Dim j As Integer
            For j = 0 To fcount - 1
                strelement = ""
                ' IIf evaluates both arguments. The null check only chooses which of the two
                ' results is kept.
                strelement = IIf(IsDBNull(datareader.Item(j)), "", datareader.Item(j))
                strint_type = datareader.GetName(j)
                ' For example, a row whose interfacetype is null or empty writes "UA" on that
                ' column's line, and the other columns are written unchanged.
                If strint_type = "interfacetype" And strelement = "" Then
                    strelement = "UA"
                End If

                sw.WriteLine(strelement)
            Next
            sw.WriteLine(("EOR"))

        Loop
        datareader.Close()


    End Sub

    ''' <summary>
    ''' Writes the joined device/host/interface rows as nested groups. A "&lt;device&gt;" line is
    ''' written when the device category changes, a "[hostname]" line followed by xpos and ypos when
    ''' the host changes, and eleven lines (columns 2 to 12) for each interface row. Grouping
    ''' compares each row only with the row before it, so it depends on the order the query returns;
    ''' the query has no ORDER BY.
    ''' </summary>
    Private Sub save_devcatdet(ByVal sw As StreamWriter)
        Dim cmd As New OleDbCommand("SELECT devicetemplate.device, devicenames.hostname, ip.interfacetype, ip.ipadd, ip.maskadd,ip.connected,ip.todevice,ip.tointerface,ip.lineno,ip.int_category,ip.label_x,ip.label_y,ip.ip_index, devicenames.xpos,devicenames.ypos FROM (devicetemplate INNER JOIN devicenames ON devicetemplate.device_index = devicenames.ref) INNER JOIN ip ON devicenames.hostname = ip.hostname", con)
        Dim datareader As OleDbDataReader = cmd.ExecuteReader
        ' With no rows at all, Item(0) raises an exception, so an empty design never reaches the
        ' later sections of the file.
        datareader.Read()  '-- done to assign values to strdevcat, strhostname to check for subsequent change in values 
        Dim strdevcat As String = datareader.Item(0)
        Dim strdevcat1 As String = "<" & strdevcat & ">"
        Dim strhostname As String = datareader.Item(1)
        Dim strhostname1 As String = "[" & strhostname & "]"
        sw.WriteLine(strdevcat1)
        sw.WriteLine(strhostname1)
        ' Columns 13 and 14 are devicenames.xpos and devicenames.ypos, in the order of the SELECT
        ' list.
        sw.WriteLine(datareader.Item(13))
        sw.WriteLine(datareader.Item(14))

        datareader.Close()

        ' The reader is forward-only, so the query is run again to read the first row a second
        ' time. That row matches the stored category and host, so it writes only its interface
        ' fields under the headers already written.
        cmd = New OleDbCommand("SELECT devicetemplate.device, devicenames.hostname, ip.interfacetype, ip.ipadd, ip.maskadd,ip.connected,ip.todevice,ip.tointerface,ip.lineno,ip.int_category,ip.label_x,ip.label_y,ip.ip_index, devicenames.xpos,devicenames.ypos FROM (devicetemplate INNER JOIN devicenames ON devicetemplate.device_index = devicenames.ref) INNER JOIN ip ON devicenames.hostname = ip.hostname", con)
        datareader = cmd.ExecuteReader

        Dim strelement As String

        Do While datareader.Read

            If strdevcat = datareader.Item(0) Then
                If strhostname = datareader.Item(1) Then
                    Dim z As Integer
                    For z = 2 To 12
                        ' Columns 6 and 7 (todevice and tointerface) carry values only when column
                        ' 5 (connected) is True. Otherwise they are written as blank lines, so
                        ' each interface block stays eleven lines long.
                        If z = 6 Or z = 7 Then
                            If datareader.Item(5) = True Then
                                strelement = datareader.Item(z)
                                sw.WriteLine(strelement)
                            Else
                                strelement = ""
                                sw.WriteLine(strelement)
                            End If
                        Else
                            strelement = datareader.Item(z)
                            sw.WriteLine(strelement)
                        End If

                    Next

                Else 'strhostname <> datareader.item(1)

                    ' The host changed but the device category did not. This writes the host
                    ' header and coordinates, then the interface fields of the current row.
                    strhostname = datareader.Item(1)
                    strhostname1 = "[" & strhostname & "]"
                    sw.WriteLine(strhostname1)
                    sw.WriteLine(datareader.Item(13))
                    sw.WriteLine(datareader.Item(14))

                    Dim i As Integer
                    For i = 2 To 12
                        If i = 6 Or i = 7 Then
                            If datareader.Item(5) = True Then
                                strelement = datareader.Item(i)
                                sw.WriteLine(strelement)
                            Else
                                strelement = ""
                                sw.WriteLine(strelement)
                            End If
                        Else
                            strelement = datareader.Item(i)
                            sw.WriteLine(strelement)
                        End If

                    Next

                End If
            Else
                'strdevcat <> datareader.item(0) 
                strdevcat = datareader.Item(0)
                ' When the device category changes, both headers are written, so a new category
                ' always starts a new host block, even if the hostname is the same as before.
                strdevcat1 = "<" & strdevcat & ">"
                strhostname = datareader.Item(1)
                strhostname1 = "[" & strhostname & "]"
                sw.WriteLine(strdevcat1)
                sw.WriteLine(strhostname1)
                sw.WriteLine(datareader.Item(13))
                sw.WriteLine(datareader.Item(14))

                Dim i As Integer
                For i = 2 To 12
                    If i = 6 Or i = 7 Then
                        If datareader.Item(5) = True Then
                            strelement = datareader.Item(i)
                            sw.WriteLine(strelement)
                        Else
                            strelement = ""
                            sw.WriteLine(strelement)
                        End If
                    Else
                        strelement = datareader.Item(i)
                        sw.WriteLine(strelement)
                    End If
                Next
            End If

        Loop

        datareader.Close()

    End Sub

    ''' <summary>
    ''' Empties the four tables that the .dgm save reads. switch_macaddr is not touched here, unlike
    ''' delete_tableentries. It requires con to be open.
    ''' </summary>
    Private Sub pgmexit()
        Dim cmd As New OleDbCommand("delete * from devicenames", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from ip", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from sub_int_det", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from linestart_endx", con)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Runs on form load so that each session starts with empty working tables, switch_macaddr
    ''' included.
    ''' </summary>
    Private Sub delete_tableentries()
        Dim cmd As New OleDbCommand("delete * from devicenames", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from ip", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from sub_int_det", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from switch_macaddr", con)
        cmd.ExecuteNonQuery()
        cmd = New OleDbCommand("delete * from linestart_endx", con)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes to the Visual Basic application settings area in the registry. When maximized, only
    ''' Max = "2" is stored and the earlier geometry is kept. When normal, the bounds are stored
    ''' with Max = "0". When minimized, nothing is written.
    ''' </summary>
    Private Sub saveform_settings()
        If Me.WindowState = FormWindowState.Maximized Then
            SaveSetting("CCNADSim", "frmdesmain", "Max", "2")
        ElseIf Me.WindowState = FormWindowState.Normal Then
            SaveSetting("CCNADSim", "frmdesmain", "Left", CStr(Me.Left))
            SaveSetting("CCNADSim", "frmdesmain", "Top", CStr(Me.Top))
            SaveSetting("CCNADSim", "frmdesmain", "Width", CStr(Me.Width))
            SaveSetting("CCNADSim", "frmdesmain", "Height", CStr(Me.Height))
            SaveSetting("CCNADSim", "frmdesmain", "Max", "0")
        End If

    End Sub

    ''' <summary>
    ''' Resets the shared flags and counters and clears the tables before the tree is built and the
    ''' window geometry restored.
    ''' </summary>
    Private Sub frmdesmain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        booldoinvoke = True

        blncancelclk = False
        endcon = False
        picedit = False
        init_txtclk = False
        init_txtclk1 = False
        r = 0
        delete_tableentries()
        dv = 0
        s = 0
        p = 0
        rec = 0
        ln = 0
        ' Because dv is 0, this makes useddev a 5 by 1 array (indices 0 to 4 by 0 to 0).
        ReDim useddev(4, dv)
        nodeclick = False
        adding_imageto_treeview()
        procto_restoreformsettings()

        mnusave_file = False
        ReDim Line1(0)
        picnetwork.AllowDrop = True

        ReDim strint_text(0)
        seldevcat = ""
        ''make the diagram label and picbox invisible
        lblnetworkdes.Visible = False
        picdevmodel.Visible = False
        ''make the row height as zero.

        TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
        ' Zero-height row three hides the device model panel until something resizes it.
        ' hide_devicemodel_image applies the same settings.
        TableLayoutPanel1.RowStyles(2).Height = 0


    End Sub

    Private Sub adding_picboxcontrol()
    End Sub

    ''' <summary>
    ''' The icons are added in a fixed order (router 0, switch 1, PC 2, connector 3), and the nodes
    ''' refer to them by those indexes. Image.FromFile raises an exception if any icon file is
    ''' missing under gstrpath.
    ''' </summary>
    Private Sub adding_imageto_treeview()
        Dim imagelist1 As New ImageList
        imagelist1.Images.Add(Image.FromFile(gstrpath & "/router.ico"))
        imagelist1.Images.Add(Image.FromFile(gstrpath & "/switch.ico"))
        imagelist1.Images.Add(Image.FromFile(gstrpath & "/Pc04.ico"))
        imagelist1.Images.Add(Image.FromFile(gstrpath & "/serial.ico"))
        treDevices.ImageList = imagelist1
        treDevices.ImageIndex = 0
        treDevices.SelectedImageIndex = 0

        Dim nodlvl1 As TreeNode
        Dim nodlvl2 As TreeNode
        Dim nodlvl3 As TreeNode

        nodlvl1 = New TreeNode("Routers")
        nodlvl1.ImageIndex = 0
        nodlvl1.SelectedImageIndex = 0

        treDevices.Nodes.Add(nodlvl1)
        ' Nodes.Add(key, text, image, selectedImage): the key is the category's image index as
        ' text, so every child of a category shares the same key.
        nodlvl1.Nodes.Add("0", "805", 0, 0)
        nodlvl1.Nodes.Add("0", "806", 0, 0)
        nodlvl1.Nodes.Add("0", "1710", 0, 0)
        nodlvl1.Nodes.Add("0", "1720", 0, 0)
        nodlvl1.Nodes.Add("0", "1905", 0, 0)
        nodlvl1.Nodes.Add("0", "1921", 0, 0)
        nodlvl1.Nodes.Add("0", "1941", 0, 0)
        nodlvl1.Nodes.Add("0", "2501", 0, 0)
        nodlvl1.Nodes.Add("0", "2503", 0, 0)
        nodlvl1.Nodes.Add("0", "2610XM", 0, 0)
        nodlvl1.Nodes.Add("0", "2611XM", 0, 0)
        nodlvl1.Nodes.Add("0", "2620XM", 0, 0)
        nodlvl1.Nodes.Add("0", "2621XM", 0, 0)
        nodlvl1.Nodes.Add("0", "3620", 0, 0)
        nodlvl1.Nodes.Add("0", "3640", 0, 0)


        nodlvl2 = New TreeNode("Switches")
        nodlvl2.ImageIndex = 1
        nodlvl2.SelectedImageIndex = 1

        treDevices.Nodes.Add(nodlvl2)
        nodlvl2.Nodes.Add("1", "1912", 1, 1)
        nodlvl2.Nodes.Add("1", "2950", 1, 1)
        nodlvl2.Nodes.Add("1", "2960-8TC-L", 1, 1)
        nodlvl2.Nodes.Add("1", "2960-24TT-L", 1, 1)
        nodlvl2.Nodes.Add("1", "2970G-24T", 1, 1)
        nodlvl2.Nodes.Add("1", "2960S-24PS-L", 1, 1)

        nodlvl3 = New TreeNode("Other devices")
        nodlvl3.ImageIndex = 2
        nodlvl3.SelectedImageIndex = 2

        treDevices.Nodes.Add(nodlvl3)
        nodlvl3.Nodes.Add("2", "PC", 2, 2)

        ' nodlvl1 is reused here. The Routers node has already been added to the tree, so it stays
        ' there.
        nodlvl1 = New TreeNode("Connectors")
        nodlvl1.ImageIndex = 3
        nodlvl1.SelectedImageIndex = 3

        treDevices.Nodes.Add(nodlvl1)
        nodlvl1.Nodes.Add("3", "Serial", 3, 3)
        nodlvl1.Nodes.Add("3", "Ethernet", 3, 3)
        nodlvl1.Nodes.Add("3", "IsdnBri", 3, 3)
        nodlvl1.Nodes.Add("3", "Frame Relay", 3, 3)
        nodlvl1.Nodes.Add("3", "Fast Ethernet", 3, 3)
        nodlvl1.Nodes.Add("3", "Gigabit Ethernet", 3, 3)

    End Sub
    ''' <summary>
    ''' Nothing is restored if Max was never stored. Max "2" maximizes the window. Max "1" and
    ''' all-empty geometry both keep the designer's defaults. Otherwise each of the four values goes
    ''' through CInt, so a partly stored set (for example an empty Width) raises an exception.
    ''' </summary>
    Private Sub procto_restoreformsettings()
        Dim strleft As String = GetSetting("CCNADSim", "frmdesmain", "Left", "")
        Dim strtop As String = GetSetting("CCNADSim", "frmdesmain", "Top", "")
        Dim strwidth As String = GetSetting("CCNADSim", "frmdesmain", "Width", "")
        Dim strheight As String = GetSetting("CCNADSim", "frmdesmain", "Height", "")
        Dim strmaxwind As String = GetSetting("CCNADSim", "frmdesmain", "Max", "")
        If strmaxwind = "" Then
            Exit Sub

        End If
        ' strmaxwind is a String compared with an Integer, so it is converted implicitly. For
        ' example, "2" equals 2.
        If strmaxwind = 2 Then
            Me.WindowState = FormWindowState.Maximized
        ElseIf strmaxwind = 1 Then

        ElseIf strleft = "" And strtop = "" And strwidth = "" And strheight = "" Then

        Else

            Me.Left = CInt((strleft))
            Me.Top = CInt((strtop))
            Me.Width = CInt((strwidth))
            Me.Height = CInt((strheight))

        End If
    End Sub


    ''' <summary>
    ''' nodeclick is True only after a node has expanded. It is False after a collapse and also
    ''' while an expansion is in progress.
    ''' </summary>
    Private Sub treDevices_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treDevices.AfterCollapse
        nodeclick = False

    End Sub

    Private Sub treDevices_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles treDevices.AfterExpand
        nodeclick = True

    End Sub

    Private Sub treDevices_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles treDevices.BeforeExpand
        nodeclick = False
    End Sub

    ''' <summary>
    ''' Built lazily from strico on the first feedback event of a drag. MouseDown disposes it and
    ''' sets it to Nothing after each drag, so the next drag builds a cursor from the newly chosen
    ''' icon.
    ''' </summary>
    Private dragfeedbackcursor As Cursor

    ''' <summary>
    ''' Both branches set the same cached cursor, so it is shown whatever the effect is. Any
    ''' failure, such as an unreadable icon file, is reported with a generic message box.
    ''' </summary>
    Private Sub treDevices_GiveFeedback(ByVal sender As Object, ByVal e As System.Windows.Forms.GiveFeedbackEventArgs) Handles treDevices.GiveFeedback
        Try
            Dim NdCurs As Cursor
            e.UseDefaultCursors = False
            If ((e.Effect And DragDropEffects.Move) = DragDropEffects.Move) Then
                If dragfeedbackcursor Is Nothing Then dragfeedbackcursor = New Cursor(strico)
                NdCurs = dragfeedbackcursor
                Cursor.Current = NdCurs

            Else
                If dragfeedbackcursor Is Nothing Then dragfeedbackcursor = New Cursor(strico)
                NdCurs = dragfeedbackcursor
                Cursor.Current = NdCurs

            End If

        Catch ex As Exception
            MessageBox.Show("Give feed back error")
        End Try

    End Sub

    ''' <summary>
    ''' Handles only the left button. Clicking empty space or a category node (one with no parent)
    ''' clears seldev and starts no drag. For a model or connector node, the node's text goes into
    ''' seldev and seldevcat and chooses the icon file.
    ''' </summary>
    Private Sub treDevices_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles treDevices.MouseDown
        Dim treForm As TreeView = CType(sender, TreeView)
        Try
            If e.Button = MouseButtons.Left Then
                Dim nd As TreeNode
                nd = treForm.GetNodeAt(e.X, e.Y)
                treForm.SelectedNode = nd
                If treForm.SelectedNode Is Nothing Then
                    seldev = ""
                    Exit Sub
                End If

                If treForm.SelectedNode.Parent Is Nothing Then
                    seldev = ""
                    Exit Sub
                End If

                seldev = treForm.SelectedNode.Text
                seldevcat = seldev

                ' If the text matches none of these lists, strico keeps the value from the
                ' previous drag.
                If seldev = "2501" Or seldev = "2503" Or seldev = "2610" Or seldev = "2620" Or seldev = "805" Or seldev = "806" Or seldev = "1710" Or seldev = "1720" Or seldev = "2621" Or seldev = "3620" Or seldev = "3640" Or seldev = "2610XM" Or seldev = "2620XM" Or seldev = "1905" Or seldev = "1921" Or seldev = "1941" Or seldev = "2611XM" Or seldev = "2621XM" Then

                    strico = gstrpath & "/router.ico"

                ElseIf seldev = "2950" Or seldev = "1912" Or seldev = "2960-24TT-L" Or seldev = "2960-8TC-L" Or seldev = "2970G-24T" Or seldev = "2960S-24PS-L" Then

                    strico = gstrpath & "/switch.ico"

                ElseIf seldev = "PC" Then

                    strico = gstrpath & "/Pc04.ico"

                ElseIf seldev = "Serial" Or seldev = "Ethernet" Or seldev = "IsdnBri" Or seldev = "Frame Relay" Or seldev = "Fast Ethernet" Or seldev = "Gigabit Ethernet" Then
                    strico = gstrpath & "/serial.ico"

                End If
                ' DoDragDrop blocks until the drop ends. Only then does the Using block dispose
                ' the bitmap, and the cached cursor is released after that.
                Using bmp1 As New Bitmap(strico)
                    treForm.DoDragDrop(bmp1, DragDropEffects.Copy)
                End Using
                If dragfeedbackcursor IsNot Nothing Then
                    Cursor.Current = Cursors.Default
                    dragfeedbackcursor.Dispose()
                    dragfeedbackcursor = Nothing
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' The six switch models listed open the switch properties dialog, and any other ipassign_dev
    ''' opens the general device dialog. Each dialog is modal and is disposed when it closes.
    ''' </summary>
    Private Sub showdevprop()

        If Not ipassign_dev = "2950" And Not ipassign_dev = "1912" And Not ipassign_dev = "2960-24TT-L" And Not ipassign_dev = "2960-8TC-L" And Not ipassign_dev = "2970G-24T" And Not ipassign_dev = "2960S-24PS-L" Then
            Dim frmdevprop As frmdevicestats = New frmdevicestats
            frmdevprop.ShowDialog()
            frmdevprop.Dispose()
        Else

            Dim frmSwdevprop As frmSwdevicestats = New frmSwdevicestats
            frmSwdevprop.ShowDialog()
            frmSwdevprop.Dispose()

        End If
    End Sub
    Private Sub cmdopenconffile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdopenconffile.Click
        procto_openconf()
    End Sub

    Private Sub mnuopenconfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuopenconfig.Click
        procto_openconf()
    End Sub
    Private Sub cmdexpfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdexpconf.Click
        procto_exportconf()
    End Sub
    ''' <summary>
    ''' Hides the model panel and clears booldoinvoke. Invalidate followed by Refresh repaints
    ''' picnetwork immediately rather than on the next paint cycle.
    ''' </summary>
    Private Sub hide_devicemodel_image()

        ''make the diagram label and picbox invisible
        lblnetworkdes.Visible = False
        picdevmodel.Visible = False
        ''make the row height as zero.

        TableLayoutPanel1.RowStyles(2).SizeType = SizeType.Absolute
        TableLayoutPanel1.RowStyles(2).Height = 0
        booldoinvoke = False
        picnetwork.Invalidate()
        picnetwork.Refresh()
    End Sub
    ''' <summary>
    ''' Export variant that writes through the dialog's OpenFile stream. It does not hide the model
    ''' panel or force the .exp extension.
    ''' </summary>
    Private Sub procto_exportconf1()
        Dim mvarftsave As New SaveFileDialog
        Dim mystream As Stream
        If picedit = False Then
            MsgBox("No Network has been designed to export", MsgBoxStyle.Critical)
            Exit Sub
        End If


        ' A False result from procto_savelabtitandlabdes stops the export before any dialog
        ' appears.
        If procto_savelabtitandlabdes() = False Then
            Exit Sub
        Else

            mvarftsave.Title = "Export As"
            mvarftsave.Filter = "export (*.exp)|*.exp"
            mvarftsave.FilterIndex = 1
            mvarftsave.InitialDirectory = gstrpath & "/user_conf/"
            If mvarftsave.ShowDialog = DialogResult.OK Then
                mystream = mvarftsave.OpenFile()
                Dim sgfilename As String = mvarftsave.FileName

                ' The configuration and subinterface tables are filled before the writers read
                ' them. The order of the writer calls sets the order of the sections in the file.
                procto_insertdata_toconfiptable()

                save_subintdettotbl()

                If mystream IsNot Nothing Then
                    Using swfwrite As New StreamWriter(mystream)

                        savedevinfo_tofile(swfwrite)
                        saveripinfo_tofile(swfwrite)
                        saveospfinfo_tofile(swfwrite)
                        saveeigrpinfo_tofile(swfwrite)
                        save_netdestofile(swfwrite)
                        savebgptbl_tofile(swfwrite)
                        saveswitchmacadd_tofile(swfwrite)
                        savedevcoord_tofile(swfwrite)
                        savedevconntype_tofile(swfwrite)
                        savesubintinfo_tofile(swfwrite)

                    End Using
                    ' Runs after the Using block has closed the export stream, and receives the
                    ' name chosen in the dialog.
                    savethenetdgm(sgfilename)

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Export path used by the command button. It hides the model panel first, requires an edited
    ''' design, and needs procto_savelabtitandlabdes to return True before the dialog is shown.
    ''' </summary>
    Private Sub procto_exportconf()
        Dim strsgfilename As String
        Dim mvarftsave As New SaveFileDialog
        Dim strsaveextension As String
        Dim swfwrite As StreamWriter

        hide_devicemodel_image()
        If picedit = False Then
            MsgBox("No Network has been designed to export", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If procto_savelabtitandlabdes() = False Then
            Exit Sub
        Else

            mvarftsave.Title = "Export As"
            mvarftsave.Filter = "export (*.exp)|*.exp"
            mvarftsave.FilterIndex = 1
            mvarftsave.InitialDirectory = gstrpath & "/user_conf/"

            If mvarftsave.ShowDialog = DialogResult.OK Then
                Dim sgfilename As String = mvarftsave.FileName
                procto_insertdata_toconfiptable()
                save_subintdettotbl()
                ' Forces the .exp extension. For example, "lab1.txt" is written as "lab1.exp", and
                ' "lab1.exp" is used as it is.
                strsaveextension = Path.GetExtension(sgfilename)
                If strsaveextension <> ".exp" Then
                    strsgfilename = Path.ChangeExtension(sgfilename, ".exp")
                Else
                    strsgfilename = sgfilename
                End If
                ' StreamWriter(path) creates the file or overwrites an existing one.
                swfwrite = New StreamWriter(strsgfilename)
                savedevinfo_tofile(swfwrite)
                saveripinfo_tofile(swfwrite)
                saveospfinfo_tofile(swfwrite)
                saveeigrpinfo_tofile(swfwrite)
                save_netdestofile(swfwrite)
                savebgptbl_tofile(swfwrite)
                saveswitchmacadd_tofile(swfwrite)
                savedevcoord_tofile(swfwrite)
                savedevconntype_tofile(swfwrite)
                savesubintinfo_tofile(swfwrite)
                ' savethenetdgm receives the name exactly as chosen in the dialog, not the name
                ' with the corrected extension. The export writer is closed only after
                ' savethenetdgm returns.
                savethenetdgm(sgfilename)
                swfwrite.Close()
            End If

        End If
    End Sub

End Class
