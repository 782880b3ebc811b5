' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which throws on every call under Mono:
' a reader over rows already read, typed as Jet types them (Text, Long Integer, Yes/No, Double).
Imports System.Data.Common

Namespace Global.System.Data.OleDb
    Public Class OleDbDataReader
        Private ReadOnly names As String()
        Private ReadOnly types As Type()
        Private ReadOnly rows As New Collections.Generic.List(Of Object())
        Private row As Integer = -1

        Friend Sub New(rdr As DbDataReader)
            ReDim names(rdr.FieldCount - 1)
            ReDim types(rdr.FieldCount - 1)
            For i = 0 To rdr.FieldCount - 1
                names(i) = rdr.GetName(i)
                Select Case rdr.GetDataTypeName(i).ToUpperInvariant()
                    Case "YESNO" : types(i) = GetType(Boolean)
                    Case "LONG" : types(i) = GetType(Integer)
                    Case "DOUBLE" : types(i) = GetType(Double)
                    Case "" : types(i) = Nothing
                    Case Else : types(i) = GetType(String)
                End Select
            Next
            While rdr.Read()
                Dim values(rdr.FieldCount - 1) As Object
                For i = 0 To rdr.FieldCount - 1
                    values(i) = rdr.GetValue(i)
                    If TypeOf values(i) Is Long AndAlso (types(i) Is Nothing OrElse types(i) Is GetType(Integer)) Then values(i) = CInt(values(i))
                    If types(i) Is Nothing AndAlso Not IsDBNull(values(i)) Then types(i) = values(i).GetType()
                Next
                rows.Add(values)
            End While
            For i = 0 To types.Length - 1
                If types(i) Is Nothing Then types(i) = GetType(String)
            Next
        End Sub

        Public Function Read() As Boolean
            row += 1
            Return row < rows.Count
        End Function

        Public ReadOnly Property HasRows As Boolean
            Get
                Return rows.Count > 0
            End Get
        End Property

        Default Public ReadOnly Property Item(ordinal As Integer) As Object
            Get
                ' Reading a column before the first Read fails here with
                ' ArgumentOutOfRangeException, unlike System.Data.OleDb, which throws
                ' InvalidOperationException.
                Return rows(row)(ordinal)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As Object
            Get
                Dim ordinal = Array.FindIndex(names, Function(n) n.Equals(name, StringComparison.OrdinalIgnoreCase))
                If ordinal < 0 Then Throw New IndexOutOfRangeException(name)
                Return rows(row)(ordinal)
            End Get
        End Property

        Public Function GetValue(ordinal As Integer) As Object
            Return Item(ordinal)
        End Function

        Public ReadOnly Property FieldCount As Integer
            Get
                Return names.Length
            End Get
        End Property

        Public Function GetName(ordinal As Integer) As String
            Return names(ordinal)
        End Function

        Public Function GetFieldType(ordinal As Integer) As Type
            Return types(ordinal)
        End Function

        ''' <summary>
        ''' Close does nothing in this stub, so Read and Item still work afterwards, unlike
        ''' System.Data.OleDb, where reading a closed reader throws InvalidOperationException.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class
End Namespace
