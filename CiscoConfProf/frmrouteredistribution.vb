' Collects a routing protocol, a route source to redistribute and metric values, checks each value
' against a numeric range, and builds router configuration commands from them. Each command goes
' out by setting the shared prompt and query_rec values and then calling multicmdlevelcheck2. The
' router-level command comes first at "(config)#", and the redistribute command follows at
' "(config-router)#". Each accepted entry also yields a '#'-joined answer key, which
' checkfor_userans matches against LabGUI_CorAnswers rows for the current gintlabind and
' deviceused over con. When every row for that device is answered, Lab_GUIAnswers is marked
' successful and gblnlabsuccess is raised.
Imports System.Data.OleDb
Public Class frmrouteredistribution

    '\\\Redistribute Dialog Box\\\
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        ' Closes without validating or sending anything, and it does not undo any command that an
        ' earlier OK attempt already passed to multicmdlevelcheck2.
        Me.Close()
    End Sub
    'This sub gives a way to exit the configuration by clicking on cancel button.

    Private Sub frmrouteredistribution_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a UserClosing reason clears blnisfrunning; closes for any other reason leave it as
        ' it was.
        Select Case e.CloseReason
            Case CloseReason.UserClosing
                blnisfrunning = False
        End Select
    End Sub

    ''' <summary>
    ''' Each protocol helper returns False after showing a message and focusing the field at fault,
    ''' which keeps the dialog open for correction. An empty protocol choice or a True result falls
    ''' through to Me.Close.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        'Calling  according to protocol select to configure the router
        If cboselprotocol.Text = "" Then
        Else
            ' The comparisons are exact and case-sensitive, so they rely on the combo text coming
            ' from its own item list.
            If cboselprotocol.Text = "RIP" Then
                If condfor_rip_protocol() = False Then
                    Exit Sub
                End If
            ElseIf cboselprotocol.Text = "EIGRP" Then
                If condfor_eigrp_protocol() = False Then
                    Exit Sub
                End If
            ElseIf cboselprotocol.Text = "OSPF" Then
                If condfor_ospf_protocol() = False Then
                    Exit Sub
                End If
            End If
        End If
        Me.Close()
    End Sub
    'This Sub is used to perform various validation on before configuration and call the sub to configuration the router

    Private Function condfor_rip_protocol() As Boolean
        ' The RIP path passes "router rip" first, whatever the redistribution fields hold, and
        ' then at most one redistribute command. An empty redistribution choice returns True after
        ' only entering router mode. flag starts True, and each failed check clears it, shows a
        ' message and focuses the field; the nested Else chain means only the first failure is
        ' reported.
        Dim flag As Boolean = True
        Dim cmnds As String

        ' multicmdlevelcheck2 reads the shared prompt and query_rec pair, so both must be set
        ' before each call, and each call uses the pair set last.
        prompt = "(config)#"
        query_rec = "router rip"

        Call multicmdlevelcheck2()

        If cboredistroute.Text = "" Then
        Else
            If cboredistroute.Text = "EIGRP" Then
                If txtasprid.Text = "" Then
                    flag = False
                    MsgBox("Enter eigrp autonomous system number", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtasprid.Focus()
                Else

                    ' The EIGRP source's AS number must fall in 0 to 65535 before the metric is
                    ' looked at.
                    If checkfor_ASnumber1(txtasprid.Text) = False Then
                        flag = False
                        MsgBox("Invalid Autonomous System Number", MsgBoxStyle.OkOnly, "CYDEVEX")
                        txtasprid.Text = ""
                        txtasprid.Focus()
                    Else
                        If txtmetric.Text = "" Then
                            MsgBox("Enter metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                            flag = False
                            txtmetric.Focus()
                        Else
                            If check_metric(txtmetric.Text) = False Then
                                flag = False
                                MsgBox("Invalid metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtmetric.Text = ""
                                txtmetric.Focus()
                            Else
                                prompt = "(config-router)#"
                                ' Example: AS 100 and metric 5 give "redistribute eigrp 100 metric
                                ' 5" and the key "eigrp#100#metric#5". In the RIP path the literal
                                ' word "metric" is part of the key, which the EIGRP and OSPF paths
                                ' do not do.
                                query_rec = "redistribute eigrp " & txtasprid.Text & " metric " & txtmetric.Text
                                Call multicmdlevelcheck2()

                                cmnds = "eigrp#" & txtasprid.Text & "#metric#" & txtmetric.Text
                                Call checkfor_userans(cmnds)
                            End If
                        End If
                    End If

                End If
            ElseIf cboredistroute.Text = "OSPF" Then
                If txtasprid.Text = "" Then
                    flag = False
                    MsgBox("Enter OSPF process id", MsgBoxStyle.OkOnly, "CYDEVEX")
                    txtasprid.Focus()
                Else

                    ' The process id here may be anything from 0 to 65535, while the OSPF router
                    ' path accepts only 1.
                    If checkfor_processid1(txtasprid.Text) = False Then
                        flag = False
                        MsgBox("Invalid OSPF process id", MsgBoxStyle.OkOnly, "CYDEVEX")
                        txtasprid.Text = ""
                        txtasprid.Focus()
                    Else
                        If txtmetric.Text = "" Then
                            MsgBox("Enter metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                            flag = False
                            txtmetric.Focus()
                        Else
                            If check_metric(txtmetric.Text) = False Then
                                flag = False
                                MsgBox("Invalid metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtmetric.Text = ""
                                txtmetric.Focus()
                            Else
                                prompt = "(config-router)#"
                                ' Example: process 10 and metric 20 give "redistribute ospf 10
                                ' metric 20" and the key "ospf#10#metric#20".
                                query_rec = "redistribute ospf " & txtasprid.Text & " metric " & txtmetric.Text
                                Call multicmdlevelcheck2()

                                cmnds = "ospf#" & txtasprid.Text & "#metric#" & txtmetric.Text
                                Call checkfor_userans(cmnds)
                            End If
                        End If
                    End If
                End If
            ElseIf cboredistroute.Text = "static" Then
                ' A static source needs only the metric; txtasprid is not read.
                If txtmetric.Text = "" Then
                    MsgBox("Enter metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                    flag = False
                    txtmetric.Focus()
                Else
                    If check_metric(txtmetric.Text) = False Then
                        flag = False
                        MsgBox("Invalid metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                        txtmetric.Text = ""
                        txtmetric.Focus()
                    Else
                        prompt = "(config-router)#"
                        query_rec = "redistribute static metric " & txtmetric.Text
                        Call multicmdlevelcheck2()

                        ' Example: metric 20 gives "redistribute static metric 20" and the key
                        ' "static#metric#20".
                        cmnds = "static#metric#" & txtmetric.Text
                        Call checkfor_userans(cmnds)
                    End If
                End If
            End If
        End If

        Return flag
    End Function
    'Thiss function is used the configure rip protocol

    Private Function condfor_eigrp_protocol() As Boolean
        ' The EIGRP path validates the AS number before sending "router eigrp". It then checks the
        ' redistribution fields in a fixed order: OSPF process id, metric, delay, reliability,
        ' load and MTU, stopping at the first failure. Exit Function returns the function's
        ' implicit result, which is never assigned and so is False, so these early exits report
        ' failure just as returning flag would.
        Dim flag As Boolean = True
        Dim cmnds As String

        If txtasnumber.Text = "" Then
            MsgBox("Enter Autonomous System Number", MsgBoxStyle.OkOnly, "CYDEVEX")
            flag = False
            txtasnumber.Focus()
        Else

            If checkfor_ASnumber1(txtasnumber.Text) = False Then
                MsgBox("Invalid Autonomous System Number", MsgBoxStyle.OkOnly, "CYDEVEX")
                flag = False
                txtasnumber.Text = ""
                txtasnumber.Focus()
            Else

                prompt = "(config)#"
                query_rec = "router eigrp " & txtasnumber.Text
                ' The router command is passed before the redistribution fields are validated, so
                ' a later validation failure still leaves it issued.
                Call multicmdlevelcheck2()

                If cboredistroute.Text = "" Then
                Else
                    ' The source combo offers only RIP, OSPF and static for EIGRP; any other text
                    ' skips both validation and the redistribute command.
                    If cboredistroute.Text = "RIP" Or cboredistroute.Text = "OSPF" Or cboredistroute.Text = "static" Then
                        If cboredistroute.Text = "OSPF" Then
                            If txtasprid.Text = "" Then
                                flag = False
                                MsgBox("Enter OSPF process id", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtasprid.Focus()
                                Exit Function
                            End If
                            ' The OSPF source's process id is checked against 0 to 65535 and, when
                            ' it is present, before any metric field.
                            If checkfor_processid1(txtasprid.Text) = False Then
                                flag = False
                                MsgBox("Invalid OSPF process id", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtasprid.Text = ""
                                txtasprid.Focus()
                                Exit Function
                            End If
                        End If

                        ' The metric is checked against 0 to 4294967295.
                        If txtmetric.Text = "" Then
                            MsgBox("Enter metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                            flag = False
                            txtmetric.Focus()
                            Exit Function
                        Else
                            If check_metric(txtmetric.Text) = False Then
                                flag = False
                                MsgBox("Invalid metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtmetric.Text = ""
                                txtmetric.Focus()
                                Exit Function
                            End If
                        End If

                        ' The delay is checked against 0 to 4294967295.
                        If txtdelay.Text = "" Then
                            MsgBox("Enter delay value", MsgBoxStyle.OkOnly, "CYDEVEX")
                            flag = False
                            txtdelay.Focus()
                            Exit Function
                        Else
                            If check_delay(txtdelay.Text) = False Then
                                flag = False
                                MsgBox("Invalid delay value", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtdelay.Text = ""
                                txtdelay.Focus()
                                Exit Function
                            End If
                        End If

                        ' Reliability must be 0 to 255.
                        If txtreliability.Text = "" Then
                            MsgBox("Enter reliability value", MsgBoxStyle.OkOnly, "CYDEVEX")
                            flag = False
                            txtreliability.Focus()
                            Exit Function
                        Else
                            If check_reliability(txtreliability.Text) = False Then
                                flag = False
                                MsgBox("Invalid reliability value", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtreliability.Text = ""
                                txtreliability.Focus()
                                Exit Function
                            End If
                        End If

                        ' Load must be 1 to 255, so "0" is rejected.
                        If txtload.Text = "" Then
                            MsgBox("Enter load value", MsgBoxStyle.OkOnly, "CYDEVEX")
                            flag = False
                            txtload.Focus()
                            Exit Function
                        Else
                            If check_load(txtload.Text) = False Then
                                flag = False
                                MsgBox("Invalid load value", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtload.Text = ""
                                txtload.Focus()
                                Exit Function
                            End If
                        End If

                        ' MTU must be 1 to 4294967295.
                        If txtmtu.Text = "" Then
                            MsgBox("Enter MTU value", MsgBoxStyle.OkOnly, "CYDEVEX")
                            flag = False
                            txtmtu.Focus()
                            Exit Function
                        Else
                            If check_mtu(txtmtu.Text) = False Then
                                flag = False
                                MsgBox("Invalid MTU value", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtmtu.Text = ""
                                txtmtu.Focus()
                                Exit Function
                            End If
                        End If


                    End If

                    ' The five metric components are appended in order, separated by spaces:
                    ' metric, delay, reliability, load, MTU. Unlike the RIP path, the EIGRP keys
                    ' start with the router's own AS number after the source name.
                    If cboredistroute.Text = "static" Then
                        prompt = "(config-router)#"
                        query_rec = "redistribute static metric " & txtmetric.Text & " " & txtdelay.Text & " " & txtreliability.Text & " " & txtload.Text & " " & txtmtu.Text
                        Call multicmdlevelcheck2()

                        cmnds = "static#" & txtasnumber.Text & "#" & txtmetric.Text & "#" & txtdelay.Text & "#" & txtreliability.Text & "#" & txtload.Text & "#" & txtmtu.Text
                        Call checkfor_userans(cmnds)
                    ElseIf cboredistroute.Text = "RIP" Then
                        prompt = "(config-router)#"
                        ' Example: AS 100 with values 10000, 100, 255, 1 and 1500 gives
                        ' "redistribute rip metric 10000 100 255 1 1500" and the key
                        ' "rip#100#10000#100#255#1#1500".
                        query_rec = "redistribute rip metric " & txtmetric.Text & " " & txtdelay.Text & " " & txtreliability.Text & " " & txtload.Text & " " & txtmtu.Text
                        Call multicmdlevelcheck2()

                        cmnds = "rip#" & txtasnumber.Text & "#" & txtmetric.Text & "#" & txtdelay.Text & "#" & txtreliability.Text & "#" & txtload.Text & "#" & txtmtu.Text
                        Call checkfor_userans(cmnds)

                    ElseIf cboredistroute.Text = "OSPF" Then
                        prompt = "(config-router)#"
                        query_rec = "redistribute ospf " & txtasprid.Text & " metric " & txtmetric.Text & " " & txtdelay.Text & " " & txtreliability.Text & " " & txtload.Text & " " & txtmtu.Text
                        Call multicmdlevelcheck2()

                        ' The key puts the router's AS number before the OSPF process id: AS 100
                        ' and process 1 give "ospf#100#1#" followed by the five values.
                        cmnds = "ospf#" & txtasnumber.Text & "#" & txtasprid.Text & "#" & txtmetric.Text & "#" & txtdelay.Text & "#" & txtreliability.Text & "#" & txtload.Text & "#" & txtmtu.Text
                        Call checkfor_userans(cmnds)
                    End If
                End If
            End If
        End If

        Return flag
    End Function
    'Thiss function is used the configure eigrp protocol

    Private Function condfor_ospf_protocol() As Boolean
        ' The OSPF path accepts a process id only if it equals 1. It checks the metric before any
        ' source-specific field, so for an EIGRP source the AS number in txtasprid is validated
        ' only after the metric passes. Every redistribute command built here ends in "subnets".
        Dim flag As Boolean = True
        Dim metric_value As Long
        Dim cmnds As String

        If txtasnumber.Text = "" Then
            MsgBox("Enter OSPF Process id", MsgBoxStyle.OkOnly, "CYDEVEX")
            flag = False
            txtasnumber.Focus()
        Else

            ' The comparison in checkfor_processid is numeric, so "1" and "01" pass and "2" fails.
            If checkfor_processid(txtasnumber.Text) = False Then
                flag = False
                MsgBox("Invalid Process ID", MsgBoxStyle.OkOnly, "CYDEVEX")
                txtasnumber.Text = ""
                txtasnumber.Focus()
            Else

                prompt = "(config)#"
                query_rec = "router ospf " & txtasnumber.Text
                Call multicmdlevelcheck2()


                If cboredistroute.Text = "" Then
                Else
                    If cboredistroute.Text = "RIP" Or cboredistroute.Text = "EIGRP" Or cboredistroute.Text = "static" Then
                        If txtmetric.Text = "" Then
                            MsgBox("Enter metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                            flag = False
                            txtmetric.Focus()
                            Exit Function
                        Else
                            If check_metric(txtmetric.Text) = False Then
                                flag = False
                                MsgBox("Invalid metric value", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtmetric.Text = ""
                                txtmetric.Focus()
                                Exit Function
                            Else
                                ' The text is converted to Long here, so the command and the
                                ' answer key carry the numeric form: "0050" becomes 50 and the key
                                ' reads "rip#1#50#subnets". The RIP and EIGRP paths use the raw
                                ' text instead.
                                metric_value = txtmetric.Text
                            End If
                        End If
                    End If

                    If cboredistroute.Text = "RIP" Then
                        prompt = "(config-router)#"
                        ' Example: metric 50 gives "redistribute rip metric 50 subnets".
                        query_rec = "redistribute rip metric " & metric_value & " subnets"
                        Call multicmdlevelcheck2()

                        cmnds = "rip#" & txtasnumber.Text & "#" & metric_value & "#subnets"
                        Call checkfor_userans(cmnds)
                    ElseIf cboredistroute.Text = "EIGRP" Then
                        ' This failure comes after "router ospf" has already been passed, so only
                        ' the redistribute step is skipped.
                        If txtasprid.Text = "" Then
                            flag = False
                            MsgBox("Enter eigrp autonomous system number", MsgBoxStyle.OkOnly, "CYDEVEX")
                            txtasprid.Focus()
                        Else

                            If checkfor_ASnumber1(txtasprid.Text) = False Then
                                flag = False
                                MsgBox("Invalid Autonomous System Number", MsgBoxStyle.OkOnly, "CYDEVEX")
                                txtasprid.Text = ""
                                txtasprid.Focus()
                            Else
                                prompt = "(config-router)#"
                                query_rec = "redistribute eigrp " & txtasprid.Text & " metric " & metric_value & " subnets"
                                Call multicmdlevelcheck2()

                                ' Example: process 1, AS 100 and metric 50 give
                                ' "eigrp#1#100#50#subnets", with the OSPF process id first and the
                                ' EIGRP AS second.
                                cmnds = "eigrp#" & txtasnumber.Text & "#" & txtasprid.Text & "#" & metric_value & "#subnets"
                                Call checkfor_userans(cmnds)
                            End If
                        End If
                    ElseIf cboredistroute.Text = "static" Then

                        prompt = "(config-router)#"
                        query_rec = "redistribute static metric " & metric_value & " subnets"
                        Call multicmdlevelcheck2()

                        cmnds = "static#" & txtasnumber.Text & "#" & metric_value & "#subnets"
                        ' Example: process 1 and metric 50 give "redistribute static metric 50
                        ' subnets" and the key "static#1#50#subnets".
                        Call checkfor_userans(cmnds)
                    End If
                End If
            End If
        End If

        Return flag
    End Function
    'Thiss function is used the configure ospf protocol

    Private Sub checkfor_userans(ByVal tmpuservalue As String)
        ' gblnlabsuccess is reset first, so it can only end True when this call completes the lab.
        ' Every stored row for the current lab and device is read, and the given key is compared
        ' with each row's fourth column. Each matching row triggers an update and a completion
        ' check, so duplicate matching rows each run both.
        Dim ocmd1, ocmd2 As OleDbCommand
        Dim oreader As OleDbDataReader
        Dim tmpno, tmpdevname, tmpcorans, tmpcmndvalue As String

        gblnlabsuccess = False

        ' OleDb binds "?" placeholders by the order the parameters are added, not by their names.
        ' A Nothing deviceused is sent as an empty string.
        ocmd1 = New OleDbCommand("select * from LabGUI_CorAnswers where labind=? and devname=?", con)
        ocmd1.Parameters.AddWithValue("@labind", gintlabind)
        ocmd1.Parameters.AddWithValue("@devname", If(deviceused, ""))
        oreader = ocmd1.ExecuteReader()
        Do While oreader.Read = True
            ' Columns are read by ordinal position, so this depends on the column order of
            ' LabGUI_CorAnswers.
            tmpdevname = oreader(1)
            tmpcorans = oreader(2)
            tmpcmndvalue = oreader(3)
            tmpno = oreader(5)

            ' The query already filters by device, so this check repeats that filter in code. VB's
            ' string "=" treats Nothing as equal to "".
            If tmpdevname = deviceused Then
                ' UCase on both sides makes the match case-insensitive, so "EIGRP#100#metric#5"
                ' matches a stored "eigrp#100#metric#5".
                If UCase(tmpuservalue) = UCase(tmpcmndvalue) Then
                    ' The update selects rows by lab, by device, and by comparing the corans
                    ' column with the value just matched.
                    ocmd2 = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=? and devname=? and corans=?", con)
                    ocmd2.Parameters.AddWithValue("@labind", gintlabind)
                    ocmd2.Parameters.AddWithValue("@devname", If(deviceused, ""))
                    ocmd2.Parameters.AddWithValue("@corans", If(tmpcmndvalue, ""))
                    ocmd2.ExecuteNonQuery()
                    'checking for the all correct answers and update it to answers table.
                    If checkfor_corans() = True Then
                        Call update_labanswerstable()
                    End If
                End If
            End If
        Loop
        oreader.Close()
    End Sub
    'This Sub is used to compare the userenterd value with correct answer

    Private Function checkfor_corans() As Boolean
        ' Compares two counts for the current lab and device: all rows, and rows whose userans is
        ' yes. Equal counts return True. Example: 3 rows with 2 answered give False, and after the
        ' third match they give True. No rows would give 0 = 0 and True, but this is only called
        ' after a matching row was updated.
        Dim tmptblcount, tmpuserenteredcount As Integer
        Dim ocmd As OleDbCommand
        Dim oreader As OleDbDataReader
        Dim flag As Boolean

        ocmd = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=? and devname=?", con)
        ocmd.Parameters.AddWithValue("@labind", gintlabind)
        ocmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        oreader = ocmd.ExecuteReader()
        oreader.Read()
        tmptblcount = oreader(0)
        oreader.Close()

        ocmd = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=? and userans = yes and devname=?", con)
        ocmd.Parameters.AddWithValue("@labind", gintlabind)
        ocmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        oreader = ocmd.ExecuteReader()
        oreader.Read()
        tmpuserenteredcount = oreader(0)
        oreader.Close()

        If tmptblcount = tmpuserenteredcount Then
            flag = True
        Else
            flag = False
        End If

        Return flag
    End Function
    'This Function is used on userans is equal to yes to count the answered question for making lab sucess on GUI get validated.

    Private Sub update_labanswerstable()
        ' Writes labsuccess = yes and raises gblnlabsuccess only when the stored value is False or
        ' no row exists, so gblnlabsuccess signals the first completion only. A repeat completion
        ' leaves it False because checkfor_userans reset it.
        Dim ocmd As OleDbCommand
        Dim oreader As OleDbDataReader
        Dim tmpsucesscheck As Boolean

        ocmd = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=? and devname=?", con)
        ocmd.Parameters.AddWithValue("@labind", gintlabind)
        ocmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
        oreader = ocmd.ExecuteReader()

        ' When there is no row, tmpsucesscheck keeps its default of False, so the flag is still
        ' raised and the update matches no rows.
        If oreader.HasRows Then
            oreader.Read()
            tmpsucesscheck = oreader(0)
        End If
        oreader.Close()

        If tmpsucesscheck = False Then
            gblnlabsuccess = True
            ocmd = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=? and devname=?", con)
            ocmd.Parameters.AddWithValue("@labind", gintlabind)
            ocmd.Parameters.AddWithValue("@devname", If(deviceused, ""))
            ocmd.ExecuteNonQuery()
        End If
    End Sub
    'This Sub is used to mark the lab as successful in the answers table

    '\\\Redistribution Dialog Box\\\
    Private Function check_metric(ByVal cmndvalue As String) As Boolean
        'Default metric value 0 to 4294967295
        Dim chk As Boolean = False

        ' Comparing a String with numbers makes VB convert it to a number, so leading zeros are
        ' ignored: "0050" passes as 50, and "4294967296" fails. Callers reject "" before calling.
        If cmndvalue >= 0 And cmndvalue <= 4294967295 Then
            chk = True
        End If

        Return chk
    End Function
    'This Function is to compare the user entered value and the minimum and maximum the metric weights 

    Private Function check_delay(ByVal cmndvalue As String) As Boolean
        'Default delay value 0 to 4294967295
        Dim chk As Boolean = False

        If cmndvalue >= 0 And cmndvalue <= 4294967295 Then
            chk = True
        End If

        Return chk
    End Function
    'This Function is to compare the user entered value and the minimum and maximum the delay weights 

    Private Function check_reliability(ByVal cmndvalue As String) As Boolean
        'Default reliability value 0 to 255
        Dim chk As Boolean = False

        ' Example: "255" passes and "256" fails.
        If cmndvalue >= 0 And cmndvalue <= 255 Then
            chk = True
        End If

        Return chk
    End Function
    'This Function is to compare the user entered value and the minimum and maximum the reliability weights 

    Private Function check_load(ByVal cmndvalue As String) As Boolean
        'Default load value 1 to 255
        Dim chk As Boolean = False

        ' Unlike reliability, load starts at 1, so "0" fails.
        If cmndvalue >= 1 And cmndvalue <= 255 Then
            chk = True
        End If

        Return chk
    End Function
    'This Function is to compare the user entered value and the minimum and maximum the load weights 

    Private Function check_mtu(ByVal cmndvalue As String) As Boolean
        'Default MTU value 1 to 4294967295
        Dim chk As Boolean = False

        ' MTU starts at 1, so "0" fails, while metric and delay accept 0.
        If cmndvalue >= 1 And cmndvalue <= 4294967295 Then
            chk = True
        End If

        Return chk
    End Function
    'This Function is to compare the user entered value and the minimum and maximum the MTU weights 

    Private Sub cboselprotocol_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboselprotocol.KeyPress
        ' Swallowing every key stops typing into the combo, so its Text holds only an item picked
        ' from the list, which the exact string comparisons rely on.
        e.Handled = True
    End Sub
    Private Sub cboredistroute_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboredistroute.KeyPress
        e.Handled = True
    End Sub
    Private Function checkfor_processid1(ByVal cmndvalue As String) As Boolean
        'Default process id 0 to 65535
        Dim chk As Boolean = False
        ' Used for an OSPF source's process id in the RIP and EIGRP paths; the bounds are
        ' inclusive.
        If cmndvalue >= 0 And cmndvalue <= 65535 Then
            chk = True
        End If

        Return chk
    End Function
    'This Function gives the option to enter the Process Id ranging from 0 to 65535

    Private Function checkfor_processid(ByVal cmndvalue As String) As Boolean
        'Only process id 1 is accepted
        Dim chk As Boolean = False
        ' The numeric comparison accepts any text that converts to 1.
        If cmndvalue = 1 Then
            chk = True
        End If

        Return chk
    End Function
    'This Function gives the option to enter the Process Id 1

    Private Function checkfor_ASnumber1(ByVal cmndvalue As String) As Boolean
        'Default AS number 0 to 65535
        Dim chk As Boolean = False
        ' Used for the EIGRP router's own AS number and for an EIGRP source in the RIP and OSPF
        ' paths; the bounds are inclusive.
        If cmndvalue >= 0 And cmndvalue <= 65535 Then
            chk = True
        End If

        Return chk
    End Function
    'This Function gives the option to enter the Autonomous system number ranging from 0 to 65535

    Private Sub cboselprotocol_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboselprotocol.SelectedIndexChanged
        'Giving the option to select the protocol for configration
        cboredistroute.Items.Clear()

        ' Each protocol lists the other two as sources, and "static" is always added last, so a
        ' protocol is never offered as its own source. RIP hides the AS box because "router rip"
        ' takes no number. EIGRP and OSPF show the box, labelled to match what their helpers
        ' validate.
        If cboselprotocol.Text = "" Then

        Else
            If cboselprotocol.Text = "RIP" Then
                cboredistroute.Items.Add("OSPF")
                cboredistroute.Items.Add("EIGRP")
                lblasnumber.Visible = False
                txtasnumber.Visible = False


            ElseIf cboselprotocol.Text = "EIGRP" Then
                cboredistroute.Items.Add("RIP")
                cboredistroute.Items.Add("OSPF")

                lblasnumber.Visible = True
                txtasnumber.Visible = True
                lblasnumber.Text = "Autonomous System Number :"

            ElseIf cboselprotocol.Text = "OSPF" Then
                cboredistroute.Items.Add("RIP")
                cboredistroute.Items.Add("EIGRP")


                lblasnumber.Visible = True
                txtasnumber.Visible = True
                lblasnumber.Text = "Process Id :"
            End If
        End If
        'Giving the option to select static routing
        cboredistroute.Items.Add("static")
    End Sub

    ''' <summary>
    ''' For a static source neither branch runs, so txtasprid keeps whatever visibility an earlier
    ''' choice gave it; the static paths never read it.
    ''' </summary>
    Private Sub cboredistroute_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboredistroute.SelectedIndexChanged
        'Showing the AS number or process id field for the chosen route
        If cboredistroute.Text = "" Then
        Else
            If cboredistroute.Text = "EIGRP" Then
                lblasprid.Text = "Autonomous System Number :"
                lblasprid.Visible = True
                txtasprid.Visible = True
            ElseIf cboredistroute.Text = "OSPF" Then
                lblasprid.Text = "Process Id :"
                lblasprid.Visible = True
                txtasprid.Visible = True
            End If
        End If
    End Sub

    Private Sub txtasnumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtasnumber.KeyPress
        ' Digits and control keys such as Backspace pass and all other keys are dropped. Only
        ' keystrokes are filtered, so the range checks still convert and test the final text.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
    'This sub is used to given only integer value on the text box

    Private Sub txtdelay_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtdelay.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
    'This sub is used to given only integer value on the text box

    Private Sub txtload_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtload.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
    'This sub is used to given only integer value on the text box

    Private Sub txtmetric_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtmetric.KeyPress
        ' The OSPF path later converts this text to Long, so it must stay numeric for that
        ' conversion to succeed.
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
    'This sub is used to given only integer value on the text box

    Private Sub txtmtu_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtmtu.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
    'This sub is used to given only integer value on the text box

    Private Sub txtreliability_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtreliability.KeyPress
        If Char.IsDigit(e.KeyChar) = False And Char.IsControl(e.KeyChar) = False Then
            e.Handled = True
        End If
    End Sub
    'This sub is used to given only integer value on the text box

    Private Sub frmrouteredistribution_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both id fields start hidden, and only the protocol and route selections reveal them.
        lblasnumber.Visible = False
        txtasnumber.Visible = False
        lblasprid.Visible = False
        txtasprid.Visible = False
    End Sub
End Class
