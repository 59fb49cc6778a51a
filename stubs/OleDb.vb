' Stand-in for the Access database engine (the Jet OLE DB provider, a Windows DLL that cannot be
' had here, and Mono's System.Data.OleDb is not implemented). It holds the OleDb members talneRex
' calls, backed by SQLite through Mono.Data.Sqlite, so ReportsFsutil.mdb is an SQLite file.
' SQL goes through as written, but for Access's crosstab (TRANSFORM ... PIVOT), which SQLite has
' not: it is computed here from a grouped query.
Imports System.Data
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace OleDb

    Public Class OleDbConnection
        Friend ReadOnly Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Sqlite = New SqliteConnection("Data Source=" & Regex.Match(connectionString, "Data Source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value)
        End Sub

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return Sqlite.State
            End Get
        End Property
    End Class

    ''' <summary>OLE DB parameters are positional ("?"), so only their values are kept, in order.</summary>
    Public Class OleDbParameterCollection
        Inherits List(Of Object)

        Public Sub AddWithValue(ByVal name As String, ByVal value As Object)
            Add(value)
        End Sub
    End Class

    Public Class OleDbCommand
        Public Property Connection As OleDbConnection
        Public Property CommandText As String
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Private Shared ReadOnly Crosstab As New Regex("^\s*TRANSFORM\s+(?<value>.+?)(?:\s+AS\s+\S+)?\s+(?<select>SELECT\s.+?)\s+(?<from>FROM\s.+?\sGROUP\s+BY\s+(?<keys>.+?))\s+PIVOT\s+(?<pivot>.+?)\s*$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)

        Private Function Prepare(ByVal sql As String) As SqliteCommand
            Dim cmd As SqliteCommand = Connection.Sqlite.CreateCommand()
            cmd.CommandText = sql
            For Each value As Object In Parameters
                cmd.Parameters.Add(New SqliteParameter With {.Value = value})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Prepare(CommandText)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim m As Match = Crosstab.Match(CommandText)
            Dim result As New OleDbDataReader()
            If Not m.Success Then
                Using cmd As SqliteCommand = Prepare(CommandText), sdr As SqliteDataReader = cmd.ExecuteReader()
                    result.Load(sdr)
                End Using
                Return result
            End If

            ' One row per GROUP BY key with the key columns, then the pivot value and the TRANSFORM
            ' aggregate; ordered by the key so that each key's rows come together.
            Dim grouped As New OleDbDataReader()
            Dim sql As String = m.Groups("select").Value & ", " & m.Groups("pivot").Value & ", " & m.Groups("value").Value & " " &
                                m.Groups("from").Value & ", " & m.Groups("pivot").Value & " ORDER BY " & m.Groups("keys").Value
            Using cmd As SqliteCommand = Prepare(sql), sdr As SqliteDataReader = cmd.ExecuteReader()
                grouped.Load(sdr)
            End Using

            Dim keyCount As Integer = grouped.FieldCount - 2
            Dim pivots As List(Of Object) = grouped.Rows.Select(Function(r) r(keyCount)).Where(Function(v) Not IsDBNull(v)).Distinct().OrderBy(Function(v) v).ToList()
            result.Names.AddRange(grouped.Names.Take(keyCount))
            result.Names.AddRange(pivots.Select(Function(v) v.ToString()))
            Dim row As Object() = Nothing
            For Each source As Object() In grouped.Rows
                If row Is Nothing OrElse Not row.Take(keyCount).SequenceEqual(source.Take(keyCount)) Then
                    row = Enumerable.Repeat(CObj(DBNull.Value), keyCount + pivots.Count).ToArray()
                    Array.Copy(source, row, keyCount)
                    result.Rows.Add(row)
                End If
                If Not IsDBNull(source(keyCount)) Then row(keyCount + pivots.IndexOf(source(keyCount))) = source(keyCount + 1)
            Next
            Return result
        End Function
    End Class

    ''' <summary>The rows of one query, read at once. Dates come back as dates, as Access gives them.</summary>
    Public Class OleDbDataReader
        Friend ReadOnly Names As New List(Of String)
        Friend ReadOnly Rows As New List(Of Object())
        Private mRow As Integer = -1

        Friend Sub Load(ByVal sdr As SqliteDataReader)
            Dim i As Integer
            For i = 0 To sdr.FieldCount - 1
                Names.Add(sdr.GetName(i))
            Next
            Do While sdr.Read()
                Dim row(sdr.FieldCount - 1) As Object
                For i = 0 To sdr.FieldCount - 1
                    If sdr.IsDBNull(i) Then
                        row(i) = DBNull.Value
                    ElseIf sdr.GetDataTypeName(i).ToUpper() = "DATETIME" Then
                        row(i) = Date.Parse(sdr.GetString(i))
                    Else
                        row(i) = sdr.GetValue(i)
                    End If
                Next
                Rows.Add(row)
            Loop
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return Rows.Count > 0
            End Get
        End Property

        Public ReadOnly Property FieldCount As Integer
            Get
                Return Names.Count
            End Get
        End Property

        Public Function GetName(ByVal ordinal As Integer) As String
            Return Names(ordinal)
        End Function

        Default Public ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return Rows(mRow)(ordinal)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return Item(Names.FindIndex(Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase)))
            End Get
        End Property

        Public Function Read() As Boolean
            mRow += 1
            Return mRow < Rows.Count
        End Function

        Public Sub Close()
        End Sub
    End Class

End Namespace
