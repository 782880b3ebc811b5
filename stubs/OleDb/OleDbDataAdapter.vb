' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which throws on every call under Mono:
' an adapter that fills a DataTable from its select command.
Imports System.Data.Common

Namespace Global.System.Data.OleDb
    Public Class OleDbDataAdapter
        Public Property SelectCommand As OleDbCommand

        Public Sub New(selectCommandText As String, selectConnection As DbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        ' Columns are matched by name, added when the table lacks them; a repeated name gets a number.
        Public Function Fill(dataTable As DataTable) As Integer
            Dim dr = SelectCommand.ExecuteReader()
            Dim columns(dr.FieldCount - 1) As DataColumn
            Dim names As New Collections.Generic.List(Of String)
            For i = 0 To dr.FieldCount - 1
                Dim name = dr.GetName(i)
                Dim k = 0
                While names.Contains(name.ToLowerInvariant())
                    k += 1
                    name = dr.GetName(i) & k
                End While
                names.Add(name.ToLowerInvariant())
                columns(i) = If(dataTable.Columns(name), dataTable.Columns.Add(name, dr.GetFieldType(i)))
            Next
            Dim count = 0
            While dr.Read()
                Dim newrow = dataTable.NewRow()
                For i = 0 To columns.Length - 1
                    newrow(columns(i)) = dr(i)
                Next
                dataTable.Rows.Add(newrow)
                count += 1
            End While
            Return count
        End Function

        Public Sub Dispose()
        End Sub
    End Class
End Namespace
