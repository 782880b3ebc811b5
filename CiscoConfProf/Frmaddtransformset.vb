' Collects a transform set (name, encryption algorithm, integrity algorithm) for the current
' device. It stores the set in tbl_vpntranformset_info through the shared OleDb connection `con`,
' points the map1 crypto map row at it, and grades the entry against the lab's stored correct
' answers. The constructor's first argument selects the mode: with "a" the device's row is
' inserted or overwritten, and with "e" the row named by the second argument is loaded on Load and
' updated on OK. On OK the write runs first, then grading, then the crypto map update, then the
' form closes.
Imports System.Data.OleDb
Public Class Frmaddtransformset
    ''' <summary>
    ''' strtmptext is the mode flag compared with "a" and "e". strtmptext1 is the existing transform
    ''' set name used to find the row in "e" mode.
    ''' </summary>
    Dim strtmptext, strtmptext1 As String
    Public Sub New(ByVal strtemptext As String, ByVal strtemptext1 As String)
        ' This call is required by the designer.
        InitializeComponent()
        strtmptext = strtemptext
        strtmptext1 = strtemptext1
        ' Add any initialization after the InitializeComponent() call.
    End Sub
    ''' <summary>
    ''' Swallowing every keypress stops typed text, so Text can only hold an item picked from the
    ''' lists filled in Load.
    ''' </summary>
    Private Sub cbointegrityalgorithm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbointegrityalgorithm.KeyPress
        e.Handled = True
    End Sub
    Private Sub cboencryptionalgorithm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cboencryptionalgorithm.KeyPress
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Checks run in the order name, encryption, integrity, and each failure returns without
    ''' closing. If the name is empty and either combo is also empty, nothing is saved and the form
    ''' simply closes.
    ''' </summary>
    Private Sub butok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butok.Click
        If txttransformname.Text <> "" Then
            If validate_transforsetname(txttransformname.Text) = False Then
                MsgBox("Enter valid transform set name")
                txttransformname.Focus()
                Exit Sub
            End If
            If cboencryptionalgorithm.Text = "" Then
                MsgBox("Select encryption method from Encryption Algorithm drop down")
                Exit Sub
            End If
            If cbointegrityalgorithm.Text = "" Then
                MsgBox("Select authentication method from Integrity Algorithm drop down")
                Exit Sub
            End If
            Dim tmpuservalue As String
            ' With a mode other than "a" or "e", no transform set row is written or graded, but
            ' the crypto map is still updated below.
            If strtmptext = "a" Then
                update_vpntranformset_info()
                ' Builds e.g. "ts1#esp-aes#esp-sha-hmac", the format compared with the stored
                ' correct answer.
                tmpuservalue = txttransformname.Text & "#" & cboencryptionalgorithm.Text & "#" & cbointegrityalgorithm.Text
                checkforuserans(tmpuservalue)
            ElseIf strtmptext = "e" Then
                update_vpntranformset_info1()
                tmpuservalue = txttransformname.Text & "#" & cboencryptionalgorithm.Text & "#" & cbointegrityalgorithm.Text
                checkforuserans(tmpuservalue)
            End If
            ' Runs after the transform set write, so map1 names the set just saved.
            update_crpto_maptable()
        ElseIf (txttransformname.Text = "") And (cboencryptionalgorithm.Text <> "") And (cbointegrityalgorithm.Text <> "") Then
            MsgBox("Please enter transform set name")
            txttransformname.Focus()
            Exit Sub
        End If
        Me.Close()
    End Sub
    Private Sub update_crpto_maptable()
        Dim cmdcat As OleDb.OleDbCommand
        Dim devref As Integer
        ' Only the crypto map row named map1 for this device is changed.
        Dim map_name As String = "map1"
        cmdcat = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdcat.Parameters.AddWithValue("@dev_name", deviceused & "")
        Dim rdrcat As OleDbDataReader
        rdrcat = cmdcat.ExecuteReader
        ' The device reference is the first column of the device row. If no row matches, devref
        ' stays 0 and the update targets dev_ref 0.
        If rdrcat.HasRows Then
            rdrcat.Read()
            devref = rdrcat(0)
        End If
        rdrcat.Close()
        cmdcat = New OleDbCommand("update tbl_vpncryptomap_info set transformset_name =? where dev_ref=" & devref & " and map_name='" & map_name & "'", con)
        cmdcat.Parameters.AddWithValue("@transformset_name", txttransformname.Text)
        cmdcat.ExecuteNonQuery()
    End Sub
    Private Sub checkforuserans(ByVal tmpuservalue As String)
        ' Reset first, so the flag is True afterwards only if this call completes the lab.
        gblnlabsuccess = False
        Dim cmdcor, cmdup As OleDb.OleDbCommand
        Dim rdrcor As OleDbDataReader
        Dim tmpdevname, tmpuserans, tmpcorans, tmpblnans As String
        cmdcor = New OleDbCommand("select * from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdcor.Parameters.AddWithValue("@devname", deviceused & "")
        rdrcor = cmdcor.ExecuteReader
        ' Columns are read by position: 1 is the device name and 3 the correct answer, and these
        ' two drive the match.
        While rdrcor.Read
            tmpdevname = rdrcor(1)
            tmpuserans = rdrcor(2)
            tmpcorans = rdrcor(3)
            tmpblnans = rdrcor(5)
            If tmpdevname = deviceused Then
                ' Case-insensitive, so "TS1#ESP-AES#ESP-SHA-HMAC" matches
                ' "ts1#esp-aes#esp-sha-hmac".
                If UCase(tmpuservalue) = UCase(tmpcorans) Then
                    ' Marks every row for this lab and device whose answer equals this one, so
                    ' duplicate answers are marked together.
                    cmdup = New OleDbCommand("update LabGUI_CorAnswers set userans= true where labind=" & gintlabind & " and devname=? and corans=?", con)
                    cmdup.Parameters.AddWithValue("@devname", deviceused & "")
                    cmdup.Parameters.AddWithValue("@corans", tmpcorans & "")
                    cmdup.ExecuteNonQuery()
                    ' Re-counts after each match; once every row for the device is marked, the lab
                    ' answer row is updated.
                    If checkfor_corans() = True Then
                        update_labanswerstable()
                    End If
                End If
            End If
        End While
        rdrcor.Close()
    End Sub

    ''' <summary>
    ''' Compares the total rows for this lab and device with the rows whose userans is yes. For
    ''' example, 3 and 3 give True, while 3 and 2 give False. It is called only after a row was
    ''' matched, so the total is at least 1.
    ''' </summary>
    Private Function checkfor_corans() As Boolean
        Dim cmdcor As OleDb.OleDbCommand
        Dim rdrcor As OleDbDataReader
        Dim intcor1, intcor2 As Integer
        cmdcor = New OleDbCommand("select count(*) from LabGUI_CorAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdcor.Parameters.AddWithValue("@devname", deviceused & "")
        rdrcor = cmdcor.ExecuteReader
        rdrcor.Read()
        intcor1 = rdrcor(0)
        rdrcor.Close()
        cmdcor = New OleDbCommand("SELECT count(*) FROM LabGUI_CorAnswers where labind=" & gintlabind & " and userans = yes and devname=?", con)
        cmdcor.Parameters.AddWithValue("@devname", deviceused & "")
        rdrcor = cmdcor.ExecuteReader
        rdrcor.Read()
        intcor2 = rdrcor(0)
        rdrcor.Close()
        If intcor1 = intcor2 Then
            Return True
        End If
        Return False
    End Function
    '' function to update the labanswers table
    Private Sub update_labanswerstable()
        Dim tmpblnans As Boolean
        Dim cmdcor As OleDb.OleDbCommand
        Dim rdrcor As OleDbDataReader
        cmdcor = New OleDbCommand("select labsuccess from Lab_GUIAnswers where labind=" & gintlabind & " and devname=?", con)
        cmdcor.Parameters.AddWithValue("@devname", deviceused & "")
        rdrcor = cmdcor.ExecuteReader
        If rdrcor.HasRows Then
            rdrcor.Read()
            tmpblnans = rdrcor(0)
        End If
        rdrcor.Close()
        If tmpblnans = False Then
            gblnlabsuccess = True
            cmdcor = New OleDbCommand("update Lab_GUIAnswers set labsuccess=yes where labind=" & gintlabind & " and devname=?", con)
            cmdcor.Parameters.AddWithValue("@devname", deviceused & "")
            cmdcor.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' In "a" mode the device keeps one set of values. Any existing row for the device leads to an
    ''' update instead of an insert.
    ''' </summary>
    Private Sub update_vpntranformset_info()
        Dim cmdcat As OleDb.OleDbCommand
        Dim devref As Integer
        cmdcat = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdcat.Parameters.AddWithValue("@dev_name", deviceused & "")
        Dim rdrcat As OleDbDataReader
        rdrcat = cmdcat.ExecuteReader
        If rdrcat.HasRows Then
            rdrcat.Read()
            devref = rdrcat(0)
        End If
        rdrcat.Close()
        If crypto_transformset_dataexists(devref) = False Then
            cmdcat = New OleDbCommand("insert into tbl_vpntranformset_info(dev_ref,transformset_name,encry_method,authentication_method) values(" & devref & ",?,?,?)", con)
            cmdcat.Parameters.AddWithValue("@transformset_name", txttransformname.Text)
            cmdcat.Parameters.AddWithValue("@encry_method", cboencryptionalgorithm.Text)
            cmdcat.Parameters.AddWithValue("@authentication_method", cbointegrityalgorithm.Text)
            cmdcat.ExecuteNonQuery()
        Else
            ' This update has no name filter, so every row with this dev_ref receives the new name
            ' and methods.
            cmdcat = New OleDbCommand("update tbl_vpntranformset_info set transformset_name=?, encry_method=?, authentication_method=? where dev_ref=" & devref & "", con)
            cmdcat.Parameters.AddWithValue("@transformset_name", txttransformname.Text)
            cmdcat.Parameters.AddWithValue("@encry_method", cboencryptionalgorithm.Text)
            cmdcat.Parameters.AddWithValue("@authentication_method", cbointegrityalgorithm.Text)
            cmdcat.ExecuteNonQuery()
        End If
    End Sub
    ''' <summary>
    ''' In "e" mode only the row whose name equals the name passed to the constructor is changed,
    ''' which allows renaming it.
    ''' </summary>
    Private Sub update_vpntranformset_info1()
        Dim cmdcat As OleDb.OleDbCommand
        Dim devref As Integer
        cmdcat = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdcat.Parameters.AddWithValue("@dev_name", deviceused & "")
        Dim rdrcat As OleDbDataReader
        rdrcat = cmdcat.ExecuteReader
        If rdrcat.HasRows Then
            rdrcat.Read()
            devref = rdrcat(0)
        End If
        rdrcat.Close()
        ' OleDb binds ? markers by position, not by parameter name. The four AddWithValue calls
        ' must therefore stay in marker order, with the old name last.
        cmdcat = New OleDbCommand("update tbl_vpntranformset_info set transformset_name=?, encry_method=?, authentication_method=? where dev_ref=" & devref & " and transformset_name=?", con)
        cmdcat.Parameters.AddWithValue("@transformset_name", txttransformname.Text)
        cmdcat.Parameters.AddWithValue("@encry_method", cboencryptionalgorithm.Text)
        cmdcat.Parameters.AddWithValue("@authentication_method", cbointegrityalgorithm.Text)
        cmdcat.Parameters.AddWithValue("@old_transformset_name", strtmptext1 & "")
        cmdcat.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Returns True when at least one transform set row exists for the given device reference.
    ''' </summary>
    Private Function crypto_transformset_dataexists(ByVal intdevnum As Integer) As Boolean
        Dim cmdcat As OleDb.OleDbCommand
        cmdcat = New OleDbCommand("select * from tbl_vpntranformset_info where dev_ref=" & intdevnum, con)
        Dim blnexists As Boolean
        Dim rdrcat As OleDbDataReader
        rdrcat = cmdcat.ExecuteReader
        If rdrcat.HasRows Then
            blnexists = True
        Else
            blnexists = False
        End If
        rdrcat.Close()
        Return blnexists
    End Function
    ''' <summary>
    ''' Accepts only ASCII digits and letters (codes 48–57, 65–90, 97–122) and a length of at most
    ''' 40. It takes the first character and then drops it from strtmp on each pass. "ts-1" fails at
    ''' '-' (code 45). An empty string skips the loop and returns False.
    ''' </summary>
    Private Function validate_transforsetname(ByVal strtransformsetname As String) As Boolean
        Dim chkpsk As Boolean
        Dim itest, i, intlen As Integer
        Dim charvalue As String
        Dim retval As Boolean = False
        Dim strtmp As String
        intlen = Len(strtransformsetname)
        strtmp = strtransformsetname
        For i = 1 To Len(strtransformsetname)
            charvalue = Microsoft.VisualBasic.Left(strtmp, 1)
            itest = Asc(charvalue)
            If (itest >= 48 And itest <= 57) Or (itest >= 65 And itest <= 90) Or (itest >= 97 And itest <= 122) Then
                chkpsk = True
            Else
                chkpsk = False
                Exit For
            End If
            strtmp = Microsoft.VisualBasic.Right(strtmp, Len(strtmp) - 1)
        Next
        ' The length is checked only after the characters, so a 41-character alphanumeric name
        ' passes the loop but still fails here.
        If ((intlen <= 40) And chkpsk = True) Then
            retval = True
        End If
        Return retval
    End Function
    ''' <summary>
    ''' Returns True only if every character is a digit 0–9. "123" gives True, "12a" gives False,
    ''' and an empty string gives False because the loop never runs.
    ''' </summary>
    Private Function condtocheck_numeric(ByVal cmdval As String) As Boolean
        Dim cmdret As Boolean = False
        Dim i, iTest As Integer
        Dim sChar As String
        Dim strtmp As String
        strtmp = cmdval
        For i = 1 To Len(cmdval)
            sChar = Microsoft.VisualBasic.Left(strtmp, 1)
            iTest = Asc(sChar)
            If (iTest >= 48 And iTest <= 57) Then
                cmdret = True
            Else
                cmdret = False
                Exit For
            End If
            strtmp = Microsoft.VisualBasic.Right(strtmp, Len(strtmp) - 1)
        Next
        Return cmdret
    End Function
    ''' <summary>
    ''' Returns the first column of the device row whose dev_name equals deviceused, or 0 when there
    ''' is none.
    ''' </summary>
    Private Function functoret_devindex() As Integer
        Dim cmdcat As OleDb.OleDbCommand
        Dim rdrcat As OleDbDataReader
        Dim devref As Integer
        cmdcat = New OleDbCommand("SELECT * from " & rdevtble & " where dev_name = ? ", con)
        cmdcat.Parameters.AddWithValue("@dev_name", deviceused & "")
        rdrcat = cmdcat.ExecuteReader
        If rdrcat.HasRows Then
            rdrcat.Read()
            devref = rdrcat(0)
        End If
        rdrcat.Close()
        Return devref
    End Function
    ''' <summary>
    ''' Both lists are cleared and refilled on each load, so items never accumulate. In "e" mode the
    ''' stored values are selected after the lists exist.
    ''' </summary>
    Private Sub Frmaddtransformset_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cboencryptionalgorithm.Items.Clear()
        cbointegrityalgorithm.Items.Clear()
        cboencryptionalgorithm.Items.Add("esp-aes")
        cboencryptionalgorithm.Items.Add("esp-aes-192")
        cboencryptionalgorithm.Items.Add("esp-aes-256")
        cboencryptionalgorithm.Items.Add("esp-des")
        cboencryptionalgorithm.Items.Add("esp-3des")
        cbointegrityalgorithm.Items.Add("esp-md5-hmac")
        cbointegrityalgorithm.Items.Add("esp-sha-hmac")
        If strtmptext = "e" Then
            fet_transforset_details()
        End If
    End Sub
    ''' <summary>
    ''' Fills the fields from the row matching the constructor name and device. Columns 2 and 3 hold
    ''' the encryption and integrity methods. The name box takes the constructor value, not the
    ''' row's. If no row matches, the fields stay empty.
    ''' </summary>
    Private Sub fet_transforset_details()
        Dim devref As Integer = functoret_devindex()
        Dim cmdcat As OleDb.OleDbCommand = New OleDbCommand("select * from tbl_vpntranformset_info where transformset_name=? and dev_ref=" & devref, con)
        cmdcat.Parameters.AddWithValue("@transformset_name", strtmptext1 & "")
        Dim rdrcat As OleDbDataReader
        rdrcat = cmdcat.ExecuteReader
        If rdrcat.HasRows Then
            rdrcat.Read()
            txttransformname.Text = strtmptext1
            cboencryptionalgorithm.Text = rdrcat(2)
            cbointegrityalgorithm.Text = rdrcat(3)
        End If
        rdrcat.Close()
    End Sub
    Private Sub butcancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butcancel.Click
        Me.Close()
    End Sub
End Class
