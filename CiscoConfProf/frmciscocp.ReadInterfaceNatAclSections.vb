' Loads one exported text snapshot into database tables through the form's shared OleDb
' connection, with one method per section. The file is divided by header lines in a fixed
' sequence: intdevice, intdet, virtual link, nat device, nat mapping, Access list, Extended Access
' list, Named acl, Named acl det, MAC-Address Information, IPV6-Information. Each method opens the
' file afresh, skips to its own header and stops at the next one, so no method depends on
' another's reading position. Records are one value per line and end with a line beginning with
' EOR. Most sections become new rows whose values fieldvalue types from the target columns;
' virtual link and nat device update existing rows by device name, and nat mapping builds rows
' through a temporary index column.
Imports System.IO
Imports System.Data.OleDb
Imports System.Collections.Generic
Partial Public Class frmciscocp
   Inherits System.Windows.Forms.Form
#Region "PartforDevices"
   ''' <summary>
   ''' Replaces the contents of int_device with the records found between the intdevice and intdet
   ''' headers.
   ''' </summary>
   Private Sub intdev_fromfile(ByVal fname As String)
       Dim cmd As OleDbCommand
       Dim dr As OleDbDataReader
       Dim i, aa, j As Integer
       Dim tmp As String
       Dim pos As Integer
       Dim insrecord, fieldnames As String
       Dim str_array(), t_line As String
       t_line = "" : fieldnames = "" : insrecord = ""
       ' Runs before the file check, so int_device ends up empty even when fname does not exist;
       ' aa only receives the deleted row count.
       cmd = New OleDbCommand("delete * from int_device", con)
       aa = cmd.ExecuteNonQuery()
       If File.Exists(fname) Then
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               ' Trimming lets indented header lines still match the exact whole-line comparisons
               ' below.
               t_line = Trim(t_line)
               ' If the header is never found, this loop consumes the whole file and the record
               ' loop below reads nothing.
               If t_line = "intdevice" Then
                   Exit Do
               End If
           Loop
           Dim insvalues As New List(Of Object)
           ' The query is used only for its schema: column names and .NET types come from the
           ' reader whether or not a row exists, so the insert column list follows the table's own
           ' column order.
           cmd = New OleDbCommand("select * from int_device", con)
           dr = cmd.ExecuteReader
           dr.Read()
           aa = (dr.FieldCount - 1)
           ' str_array(i) holds the type name of column i, e.g. System.Int32, which fieldvalue
           ' later resolves back to a Type.
           ReDim str_array(aa)
           j = 0
           For i = 0 To aa
               tmp = dr.GetName(i)
               fieldnames = fieldnames & tmp & ","
               str_array(i) = dr.GetFieldType(i).ToString
           Next
           dr.Close()
           ' Drops the trailing comma, e.g. "a,b,c," becomes "a,b,c".
           fieldnames = Strings.Left(fieldnames, Len(fieldnames) - 1)
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' The next section's header ends this one; values read after the last EOR and
               ' before this header are never inserted.
               If t_line = "intdet" Then
                   Exit Do
               End If
               ' InStr is 1-based, so pos = 1 only when the line starts with EOR; a line
               ' containing EOR elsewhere is stored as an ordinary value.
               pos = InStr(t_line, "EOR")
               If pos = 1 Then
                   ' Turns the accumulated "?,?,?," into "?,?,?"; because the insert names every
                   ' column, a record must supply one value line per column, in column order.
                   insrecord = Strings.Left(insrecord, Len(insrecord) - 1)
                   cmd = New OleDbCommand("insert into int_device(" & fieldnames & ") values(" & insrecord & ")", con)
                   For Each v As Object In insvalues
                       ' OleDb binds ? placeholders by position rather than by name, so only the
                       ' order of AddWithValue calls matters; the names simply come out as @p0,
                       ' @p1 and so on.
                       cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
                   Next
                   i = cmd.ExecuteNonQuery
                   insrecord = ""
                   insvalues.Clear()
                   ' Resetting j realigns the next value line with the first column.
                   j = 0
               Else
                   insrecord = insrecord & "?,"
                   ' The line's position within the record, j, picks the type of the matching
                   ' column for conversion.
                   insvalues.Add(fieldvalue(t_line, str_array(j)))
                   j += 1
               End If
           Loop
           Finally
               sr.Close()
           End Try
       End If
   End Sub
   ''' <summary>
   ''' Same flow as intdev_fromfile applied to int_det: empties the table, then inserts the records
   ''' between the intdet and virtual link headers.
   ''' </summary>
   Private Sub intdet_fromfile(ByVal fname As String)
       Dim cmd As OleDbCommand
       Dim dr As OleDbDataReader
       Dim i, aa, j As Integer
       Dim tmp As String
       Dim pos As Integer
       Dim insrecord, fieldnames As String
       Dim str_array(), t_line As String
       t_line = "" : fieldnames = "" : insrecord = ""
       ' Cleared unconditionally, before the file is checked.
       cmd = New OleDbCommand("delete * from int_det", con)
       aa = cmd.ExecuteNonQuery
       If File.Exists(fname) Then
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "intdet" Then
                   Exit Do
               End If
           Loop
           Dim insvalues As New List(Of Object)
           ' Schema-only read; the column order here fixes both the insert list and the order
           ' value lines must follow.
           cmd = New OleDbCommand("select * from int_det", con)
           dr = cmd.ExecuteReader
           dr.Read()
           aa = (dr.FieldCount - 1)
           ReDim str_array(aa)
           j = 0
           For i = 0 To aa
               tmp = dr.GetName(i)
               fieldnames = fieldnames & tmp & ","
               str_array(i) = dr.GetFieldType(i).ToString
           Next
           dr.Close()
           fieldnames = Strings.Left(fieldnames, Len(fieldnames) - 1)
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' The virtual link header begins the following section and closes this one.
               If t_line = "virtual link" Then
                   Exit Do
               End If
               pos = InStr(t_line, "EOR")
               ' A line starting with EOR commits the values gathered since the previous EOR.
               If pos = 1 Then
                   insrecord = Strings.Left(insrecord, Len(insrecord) - 1)
                   cmd = New OleDbCommand("insert into int_det(" & fieldnames & ") values(" & insrecord & ")", con)
                   For Each v As Object In insvalues
                       cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
                   Next
                   i = cmd.ExecuteNonQuery
                   insrecord = ""
                   insvalues.Clear()
                   j = 0
               Else
                   insrecord = insrecord & "?,"
                   ' Typed by the column at index j.
                   insvalues.Add(fieldvalue(t_line, str_array(j)))
                   j += 1
               End If
           Loop
           Finally
               sr.Close()
           End Try
       End If
   End Sub
   ''' <summary>
   ''' Updates existing rows of the table named by osdevtble from the virtual link section and
   ''' inserts nothing, so a device not already in the table matches no row and is skipped. Each
   ''' record opens with two lines, a counter and a device name, then carries values for columns
   ''' from index 2 onward, and ends with EOR.
   ''' </summary>
   Private Sub vlink_fromfile(ByVal fname As String)
       If File.Exists(fname) Then
           Dim tmpdev As String
           Dim device_ctr As Integer
           Dim cmd As OleDbCommand
           Dim dr As OleDbDataReader
           Dim i, j As Integer
           Dim pos As Integer
           Dim t_line As String
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "virtual link" Then
                   Exit Do
               End If
           Loop
           t_line = sr.ReadLine
           t_line = Trim(t_line)
           ' When nat device follows the header immediately, the section is empty and the table is
           ' left untouched.
           If t_line = "nat device" Then
               sr.Close()
               Exit Sub
           Else
               ' Implicit string-to-Integer conversion: the first line of a record must be
               ' numeric, e.g. "3", or an InvalidCastException is thrown.
               device_ctr = t_line
           End If
           t_line = sr.ReadLine
           t_line = Trim(t_line)
           If t_line = "nat device" Then
               sr.Close()
               Exit Sub
           Else
               ' tmpdev is the dev_name key for every update in this record.
               tmpdev = t_line
           End If
           ' Columns 0 and 1 are never written from the file; the value lines of a record fill
           ' columns 2, 3, ... in table order.
           j = 2
           ' The reader stays open through the loop so dr.GetName can supply column names by
           ' index.
           cmd = New OleDbCommand("select * from " & osdevtble & " ", con)
           dr = cmd.ExecuteReader
           dr.Read()
           ' smax bounds j, so value lines beyond the last column are read and ignored.
           Dim smax As Integer = dr.FieldCount
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "nat device" Then
                   Exit Do
               End If
               pos = InStr(t_line, "EOR")
               If pos = 1 Then
                   pos = 0
                   ' After EOR the next record's counter and device name are read directly here,
                   ' so those two lines never reach the column-update branch.
                   j = 2
                   t_line = sr.ReadLine
                   t_line = Trim(t_line)
                   If t_line = "nat device" Then
                       Exit Do
                   Else
                       device_ctr = t_line
                   End If
                   t_line = sr.ReadLine
                   t_line = Trim(t_line)
                   If t_line = "nat device" Then
                       Exit Do
                   Else
                       tmpdev = t_line
                   End If
               Else
                   If j < smax Then
                       Dim vf As String
                       vf = dr.GetName(j)
                       ' Only these two exact spellings are spliced into the SQL as a Boolean
                       ' literal, e.g. SET flag = True; any other text is bound as a parameter.
                       If t_line = "True" Or t_line = "False" Then
                           ' The column name vf comes from the table schema, not from the file.
                           cmd = New OleDbCommand("UPDATE " & osdevtble & " SET " & vf & "  = " & t_line & " WHERE dev_name = ? ", con)
                           cmd.Parameters.AddWithValue("@dev", tmpdev)
                           i = cmd.ExecuteNonQuery
                       Else
                           ' The two ? placeholders are bound in order: the value first, then the
                           ' device name.
                           cmd = New OleDbCommand("UPDATE " & osdevtble & " SET " & vf & "  = ? WHERE dev_name = ? ", con)
                           cmd.Parameters.AddWithValue("@val", t_line)
                           cmd.Parameters.AddWithValue("@dev", tmpdev)
                           i = cmd.ExecuteNonQuery
                       End If
                       ' Advances to the next column for the next value line of this record.
                       j += 1
                   End If
               End If
           Loop
           dr.Close()
           Finally
               sr.Close()
           End Try
       End If
   End Sub
#End Region
#Region "Part for NAT"
   ''' <summary>
   ''' Same update-by-device flow as vlink_fromfile, applied to the table named by tbl_nat_dev for
   ''' the section between nat device and nat mapping.
   ''' </summary>
   Private Sub nat_device_fromfile(ByVal fname As String)
       If File.Exists(fname) Then
           Dim tmpdev As String
           Dim device_ctr As Integer
           Dim cmd As OleDbCommand
           Dim dr As OleDbDataReader
           Dim i, j As Integer
           Dim pos As Integer
           Dim t_line As String
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "nat device" Then
                   Exit Do
               End If
           Loop
           t_line = sr.ReadLine
           t_line = Trim(t_line)
           ' nat mapping right after the header means the section has no records.
           If t_line = "nat mapping" Then
               sr.Close()
               Exit Sub
           Else
               device_ctr = t_line
           End If
           t_line = sr.ReadLine
           t_line = Trim(t_line)
           If t_line = "nat mapping" Then
               sr.Close()
               Exit Sub
           Else
               tmpdev = t_line
           End If
           ' Value lines fill columns from index 2, after the counter and device name lines.
           j = 2
           cmd = New OleDbCommand("select * from " & tbl_nat_dev & " ", con)
           dr = cmd.ExecuteReader
           dr.Read()
           Dim smax As Integer = dr.FieldCount
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "nat mapping" Then
                   Exit Do
               End If
               pos = InStr(t_line, "EOR")
               If pos = 1 Then
                   pos = 0
                   j = 2
                   t_line = sr.ReadLine
                   t_line = Trim(t_line)
                   If t_line = "nat mapping" Then
                       Exit Do
                   Else
                       device_ctr = t_line
                   End If
                   t_line = sr.ReadLine
                   t_line = Trim(t_line)
                   If t_line = "nat mapping" Then
                       Exit Do
                   Else
                       tmpdev = t_line
                   End If
               Else
                   ' Value lines past the last column are dropped.
                   If j < smax Then
                       Dim vf As String
                       vf = dr.GetName(j)
                       ' True and False become SQL literals; any other text is bound as a
                       ' parameter.
                       If t_line = "True" Or t_line = "False" Then
                           cmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET " & vf & "  = " & t_line & " WHERE dev_name = ? ", con)
                           cmd.Parameters.AddWithValue("@dev", tmpdev)
                           i = cmd.ExecuteNonQuery
                       Else
                           cmd = New OleDbCommand("UPDATE " & tbl_nat_dev & " SET " & vf & "  = ? WHERE dev_name = ? ", con)
                           ' Positional binding: value first, then the dev_name key.
                           cmd.Parameters.AddWithValue("@val", t_line)
                           cmd.Parameters.AddWithValue("@dev", tmpdev)
                           i = cmd.ExecuteNonQuery
                       End If
                       j += 1
                   End If
               End If
           Loop
           dr.Close()
           Finally
               sr.Close()
           End Try
       End If
   End Sub
   ''' <summary>
   ''' Appends the nat mapping section to the table named by tbl_nat_inout. Because the records
   ''' carry no key, a temporary rec_index column is added so each record gets its own numbered row
   ''' (1, 2, ...) that later value lines can target with UPDATE; the column is dropped again at the
   ''' end.
   ''' </summary>
   Private Sub natmap_fromfile(ByVal fname As String)
       If File.Exists(fname) Then
           Dim cmd As OleDbCommand
           Dim dr As OleDbDataReader
           Dim i, j As Integer
           Dim pos As Integer
           Dim eor_pos As Integer
           Dim t_line As String
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "nat mapping" Then
                   Exit Do
               End If
           Loop
           j = 0
           pos = 0
           ' Rows already in the table get a NULL rec_index here, which keeps them out of both
           ' cleanup deletes below.
           cmd = New OleDbCommand("ALTER TABLE " & tbl_nat_inout & " ADD COLUMN rec_index NUMBER ", con)
           i = cmd.ExecuteNonQuery
           ' The inner Try covers everything after the column exists, so any failure can remove
           ' this run's rows and the column.
           Try
           pos = pos + 1
           ' Row 1 is created before any value is read; each value line then updates one column of
           ' the current row.
           cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (rec_index) VALUES (" & pos & ")", con)
           i = cmd.ExecuteNonQuery
           cmd = New OleDbCommand("select * from " & tbl_nat_inout & " ", con)
           dr = cmd.ExecuteReader
           dr.Read()
           ' j starts at 0 here, so value lines fill the table's columns from the first one.
           Dim smax As Integer = dr.FieldCount
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' Access list starts the next section.
               If t_line = "Access list" Then
                   Exit Do
               End If
               eor_pos = InStr(t_line, "EOR")
               If eor_pos = 1 Then
                   eor_pos = 0
                   j = 0
                   ' Each EOR opens a fresh row, so one empty trailing row always follows the last
                   ' EOR. Example: two records, each ending in EOR, produce rows 1 and 2 with data
                   ' and an empty row 3, and pos is 3 when the loop ends.
                   pos = pos + 1
                   cmd = New OleDbCommand("INSERT INTO " & tbl_nat_inout & " (rec_index) VALUES (" & pos & ")", con)
                   i = cmd.ExecuteNonQuery
               Else
                   If j < smax Then
                       Dim vf As String
                       vf = dr.GetName(j)
                       If t_line = "True" Or t_line = "False" Then
                           ' The current row is located by pos, concatenated into the SQL as a
                           ' number.
                           cmd = New OleDbCommand("UPDATE " & tbl_nat_inout & " SET " & vf & "  = " & t_line & " WHERE rec_index = " & pos, con)
                           i = cmd.ExecuteNonQuery
                       Else
                           cmd = New OleDbCommand("UPDATE " & tbl_nat_inout & " SET " & vf & "  = ? WHERE rec_index = " & pos, con)
                           cmd.Parameters.AddWithValue("@val", t_line)
                           i = cmd.ExecuteNonQuery
                       End If
                       j += 1
                   End If
               End If
           Loop
           Catch
               ' dr is still Nothing if the failure happened before ExecuteReader returned.
               If dr IsNot Nothing Then dr.Close()
               ' Only rows inserted by this run have a non-NULL rec_index, so this removes exactly
               ' those before dropping the column; Throw then rethrows the original exception.
               cmd = New OleDbCommand("DELETE * from " & tbl_nat_inout & " where rec_index IS NOT NULL", con)
               i = cmd.ExecuteNonQuery
               cmd = New OleDbCommand("ALTER TABLE " & tbl_nat_inout & " DROP COLUMN rec_index ", con)
               i = cmd.ExecuteNonQuery
               Throw
           End Try
           ' Closes the reader on the success path; the stream is closed by the Finally below.
           dr.Close()
           Finally
               sr.Close()
           End Try
           'end of insert on nat mapping
           cmd = New OleDbCommand("DELETE * from " & tbl_nat_inout & " where rec_index = " & pos, con)
           ' Removes only the row at the final pos; continuing the example, row 3 goes and rows 1
           ' and 2 stay. If the last record had no EOR, its data sits in that row and is removed
           ' as well.
           i = cmd.ExecuteNonQuery
           ' Dropping the column returns the table to its shape before the load.
           cmd = New OleDbCommand("ALTER TABLE " & tbl_nat_inout & " DROP COLUMN rec_index ", con)
           i = cmd.ExecuteNonQuery
       End If
   End Sub
#End Region
#Region "Part for Acc lists"
   ''' <summary>
   ''' Inserts the section between Access list and Extended Access list into access_list. Unlike
   ''' int_device, existing rows are not deleted first, so loading the same file twice adds its
   ''' records twice.
   ''' </summary>
   Private Sub acclist_fromfile(ByVal fname As String)
       Dim cmd As OleDbCommand
       Dim dr As OleDbDataReader
       Dim i, aa, j As Integer
       Dim pos As Integer
       Dim tmp, fieldnames, insrecord, t_line, str_array() As String
       t_line = "" : fieldnames = "" : insrecord = ""
       If File.Exists(fname) Then

           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "Access list" Then
                   Exit Do
               End If
           Loop
           Dim insvalues As New List(Of Object)
           ' Schema read: the column names and types fix the insert list and value order.
           cmd = New OleDbCommand("select * from access_list", con)
           dr = cmd.ExecuteReader
           dr.Read()
           aa = (dr.FieldCount - 1)
           ReDim str_array(aa)
           j = 0
           For i = 0 To aa
               tmp = dr.GetName(i)
               fieldnames = fieldnames & tmp & ","
               str_array(i) = dr.GetFieldType(i).ToString
           Next
           dr.Close()
           fieldnames = Strings.Left(fieldnames, Len(fieldnames) - 1)
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' Extended Access list starts the next section and ends this one.
               If t_line = "Extended Access list" Then
                   Exit Do
               End If

               pos = InStr(t_line, "EOR")
               If pos = 1 Then
                   insrecord = Strings.Left(insrecord, Len(insrecord) - 1)
                   cmd = New OleDbCommand("insert into access_list(" & fieldnames & ") values(" & insrecord & ")", con)
                   For Each v As Object In insvalues
                       cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
                   Next
                   i = cmd.ExecuteNonQuery
                   insrecord = ""
                   insvalues.Clear()
                   j = 0
               Else
                   insrecord = insrecord & "?,"
                   ' Converted according to the type of column j.
                   insvalues.Add(fieldvalue(t_line, str_array(j)))
                   j += 1
               End If
           Loop
           Finally
               sr.Close()
           End Try
       End If
   End Sub
   ''' <summary>
   ''' Appends the records between Extended Access list and Named acl to Ext_Aclist, using the same
   ''' placeholder-and-typed-value insert as acclist_fromfile; existing rows are kept.
   ''' </summary>
   Private Sub ExtAclistfromfile(ByVal fname As String)
       Dim cmd As OleDbCommand
       Dim dr As OleDbDataReader
       Dim i, aa, j As Integer
       Dim pos As Integer
       Dim tmp As String
       Dim str_array() As String
       Dim fieldnames As String = ""
       Dim insrecord As String = ""
       Dim t_line As String
       If File.Exists(fname) Then
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "Extended Access list" Then
                   Exit Do
               End If
           Loop
           Dim insvalues As New List(Of Object)
           ' Schema-only read for column names and types.
           cmd = New OleDbCommand("select * from Ext_Aclist", con)
           dr = cmd.ExecuteReader
           dr.Read()
           aa = (dr.FieldCount - 1)
           ReDim str_array(aa)
           j = 0
           For i = 0 To aa
               tmp = dr.GetName(i)
               fieldnames = fieldnames & tmp & ","
               str_array(i) = dr.GetFieldType(i).ToString
           Next
           dr.Close()
           fieldnames = Strings.Left(fieldnames, Len(fieldnames) - 1)
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' Named acl begins the next section.
               If t_line = "Named acl" Then
                   Exit Do
               End If
               pos = InStr(t_line, "EOR")
               If pos = 1 Then
                   insrecord = Strings.Left(insrecord, Len(insrecord) - 1)
                   cmd = New OleDbCommand("insert into Ext_Aclist(" & fieldnames & ") values(" & insrecord & ")", con)
                   For Each v As Object In insvalues
                       cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
                   Next
                   i = cmd.ExecuteNonQuery
                   insrecord = ""
                   insvalues.Clear()
                   j = 0
               Else
                   insrecord = insrecord & "?,"
                   insvalues.Add(fieldvalue(t_line, str_array(j)))
                   j += 1
               End If
           Loop
           Finally
               sr.Close()
           End Try
       End If
   End Sub
   ''' <summary>
   ''' Appends the records between Named acl and Named acl det to Namd_Aclist with the same
   ''' positional insert.
   ''' </summary>
   Private Sub named_acllist_fromfile(ByVal fname As String)
       Dim cmd As OleDbCommand
       Dim dr As OleDbDataReader
       Dim i, aa, j As Integer
       Dim pos As Integer
       Dim tmp As String
       Dim str_array() As String
       Dim fieldnames As String = ""
       Dim insrecord As String = ""
       Dim t_line As String
       If File.Exists(fname) Then
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' Compared as a whole trimmed line, so the later "Named acl det" header does not
               ' match here.
               If t_line = "Named acl" Then
                   Exit Do
               End If
           Loop
           Dim insvalues As New List(Of Object)
           cmd = New OleDbCommand("select * from Namd_Aclist", con)
           dr = cmd.ExecuteReader
           dr.Read()
           aa = (dr.FieldCount - 1)
           ReDim str_array(aa)
           j = 0
           For i = 0 To aa
               tmp = dr.GetName(i)
               fieldnames = fieldnames & tmp & ","
               str_array(i) = dr.GetFieldType(i).ToString
           Next
           dr.Close()
           fieldnames = Strings.Left(fieldnames, Len(fieldnames) - 1)
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' Named acl det ends this section and is where named_acllistdet_fromfile starts
               ' reading.
               If t_line = "Named acl det" Then
                   Exit Do
               End If
               pos = InStr(t_line, "EOR")
               If pos = 1 Then
                   insrecord = Strings.Left(insrecord, Len(insrecord) - 1)
                   cmd = New OleDbCommand("insert into Namd_Aclist(" & fieldnames & ") values(" & insrecord & ")", con)
                   For Each v As Object In insvalues
                       cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
                   Next
                   i = cmd.ExecuteNonQuery
                   insrecord = ""
                   insvalues.Clear()
                   j = 0
               Else
                   insrecord = insrecord & "?,"
                   insvalues.Add(fieldvalue(t_line, str_array(j)))
                   j += 1
               End If
           Loop
           Finally
               sr.Close()
           End Try
       End If
   End Sub
   ''' <summary>
   ''' Appends the records between Named acl det and MAC-Address Information to Namd_Aclist_Det with
   ''' the same positional insert.
   ''' </summary>
   Private Sub named_acllistdet_fromfile(ByVal fname As String)
       Dim cmd As OleDbCommand
       Dim dr As OleDbDataReader
       Dim i, aa, j As Integer
       Dim pos As Integer
       Dim tmp As String
       Dim str_array() As String
       Dim fieldnames As String = ""
       Dim insrecord As String = ""
       Dim t_line As String
       If File.Exists(fname) Then
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "Named acl det" Then
                   Exit Do
               End If
           Loop
           Dim insvalues As New List(Of Object)
           cmd = New OleDbCommand("select * from Namd_Aclist_Det", con)
           dr = cmd.ExecuteReader
           dr.Read()
           aa = (dr.FieldCount - 1)
           ReDim str_array(aa)
           j = 0
           For i = 0 To aa
               tmp = dr.GetName(i)
               fieldnames = fieldnames & tmp & ","
               str_array(i) = dr.GetFieldType(i).ToString
           Next
           dr.Close()
           fieldnames = Strings.Left(fieldnames, Len(fieldnames) - 1)
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' MAC-Address Information begins the following section.
               If t_line = "MAC-Address Information" Then
                   Exit Do
               End If
               pos = InStr(t_line, "EOR")
               If pos = 1 Then
                   insrecord = Strings.Left(insrecord, Len(insrecord) - 1)
                   cmd = New OleDbCommand("insert into Namd_Aclist_Det(" & fieldnames & ") values(" & insrecord & ")", con)
                   For Each v As Object In insvalues
                       cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
                   Next
                   i = cmd.ExecuteNonQuery
                   insrecord = ""
                   insvalues.Clear()
                   j = 0
               Else
                   insrecord = insrecord & "?,"
                   insvalues.Add(fieldvalue(t_line, str_array(j)))
                   j += 1
               End If
           Loop
           Finally
               sr.Close()
           End Try
       End If
   End Sub
#End Region
#Region "part for ip addresses in OSI"
   ''' <summary>
   ''' Appends the records between MAC-Address Information and IPV6-Information to ARP with the same
   ''' positional insert; existing rows are kept.
   ''' </summary>
   Private Sub mac_add_from_fileforrouter(ByVal fname As String)
       Dim cmd As OleDbCommand
       Dim dr As OleDbDataReader
       Dim i, aa, j As Integer
       Dim pos As Integer
       Dim tmp As String
       Dim fieldnames As String = ""
       Dim insrecord As String = ""
       Dim t_line, str_array() As String
       t_line = "" : fieldnames = "" : insrecord = ""
       If File.Exists(fname) Then
           Dim fs As New FileStream(fname, FileMode.Open, FileAccess.Read)
           Dim sr As New StreamReader(fs)
           Try
           ' Read lines from the file until the end of 
           ' the file is reached.
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               If t_line = "MAC-Address Information" Then
                   Exit Do
               End If
           Loop
           Dim insvalues As New List(Of Object)
           cmd = New OleDbCommand("select * from ARP", con)
           dr = cmd.ExecuteReader
           dr.Read()
           aa = (dr.FieldCount - 1)
           ReDim str_array(aa)
           j = 0
           For i = 0 To aa
               tmp = dr.GetName(i)
               fieldnames = fieldnames & tmp & ","
               str_array(i) = dr.GetFieldType(i).ToString
           Next
           dr.Close()
           fieldnames = Strings.Left(fieldnames, Len(fieldnames) - 1)
           Do While sr.Peek() <> -1
               t_line = sr.ReadLine
               t_line = Trim(t_line)
               ' Reading stops here; lines from IPV6-Information onward are not read by this
               ' method.
               If t_line = "IPV6-Information" Then
                   Exit Do
               End If
               pos = InStr(t_line, "EOR")
               If pos = 1 Then
                   insrecord = Strings.Left(insrecord, Len(insrecord) - 1)
                   cmd = New OleDbCommand("insert into ARP(" & fieldnames & ") values(" & insrecord & ")", con)
                   For Each v As Object In insvalues
                       cmd.Parameters.AddWithValue("@p" & cmd.Parameters.Count, v)
                   Next
                   i = cmd.ExecuteNonQuery
                   insrecord = ""
                   insvalues.Clear()
                   j = 0
               Else
                   insrecord = insrecord & "?,"
                   insvalues.Add(fieldvalue(t_line, str_array(j)))
                   j += 1
               End If
           Loop
           Finally
               sr.Close()
           End Try
       End If
   End Sub
   ''' <summary>
   ''' Converts one text line to the .NET type a column reported, so the parameter carries a typed
   ''' value rather than a string.
   ''' </summary>
   Private Function fieldvalue(ByVal t_line As String, ByVal typename As String) As Object
       ' Type.GetType resolves core names such as System.Int32 or System.DateTime; a name it
       ' cannot resolve yields Nothing.
       Dim ftype As Type = Type.GetType(typename)
       ' Text columns, unresolved types and types without IConvertible, such as System.Byte[],
       ' receive the raw text unchanged.
       If ftype Is Nothing OrElse ftype Is GetType(String) OrElse Not GetType(IConvertible).IsAssignableFrom(ftype) Then
           Return t_line
       End If
       ' For typed columns an empty line means no value and becomes a database NULL; text columns
       ' keep the empty string, since they returned above.
       If t_line = "" Then
           Return DBNull.Value
       End If
       ' Uses the current culture, e.g. "42" with System.Int32 gives 42, while "abc" throws
       ' FormatException and aborts the calling load method.
       Return Convert.ChangeType(t_line, ftype)
   End Function
#End Region
End Class
