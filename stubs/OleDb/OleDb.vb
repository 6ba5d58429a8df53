' Stand-in for System.Data.OleDb with the Jet 4.0 provider: the program's UAM.mdb is an SQLite file here, opened through Mono.Data.Sqlite.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    ''' <summary>
    ''' Opens the file named by Data Source in a Jet connection string; the other keys (Provider,
    ''' User Id, Password, Persist Security Info) have no meaning for SQLite and are left out.
    ''' </summary>
    Public Class OleDbConnection
        Implements IDisposable

        Friend ReadOnly Sqlite As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            Dim strSource As String = ""
            For Each strPart As String In connectionString.Split(";"c)
                Dim iEquals As Integer = strPart.IndexOf("="c)
                If iEquals > 0 AndAlso strPart.Substring(0, iEquals).Trim.ToUpperInvariant = "DATA SOURCE" Then strSource = strPart.Substring(iEquals + 1).Trim
            Next
            ' SQLite opens the file itself, where Mono's path mapping does not reach, so a Windows
            ' separator is turned into this system's. A missing file fails as it does with Jet.
            ' Write-ahead logging lets one connection write while another still reads, as Jet
            ' allows (frmTemplate.Paste inserts rows while its reader is open).
            strSource = strSource.Replace("\"c, IO.Path.DirectorySeparatorChar)
            Sqlite = New SqliteConnection("Data Source=" & strSource & ";FailIfMissing=True;Journal Mode=WAL")
        End Sub

        Public Sub Open()
            Sqlite.Open()
        End Sub

        Public Sub Close()
            Sqlite.Close()
        End Sub

        ''' <summary>A transaction on this connection; closing the connection rolls back one still open.</summary>
        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Sqlite.BeginTransaction())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Sqlite.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Runs Jet SQL on the connection. The ? markers are bound by position, in the order the
    ''' parameters were added; their names are only labels, as with OLE DB.
    ''' </summary>
    Public Class OleDbCommand
        Private ReadOnly strSQL As String
        Private ReadOnly conn As OleDbConnection
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection)
            ' Jet's "DELETE * FROM" is SQLite's "DELETE FROM".
            strSQL = Regex.Replace(cmdText, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            conn = connection
        End Sub

        ''' <summary>SQLite runs every command of the connection in its open transaction.</summary>
        Public Sub New(ByVal cmdText As String, ByVal connection As OleDbConnection, ByVal transaction As OleDbTransaction)
            Me.New(cmdText, connection)
        End Sub

        Private Function Build() As SqliteCommand
            Dim cmd As New SqliteCommand(strSQL, conn.Sqlite)
            For Each objValue As Object In Parameters.Values
                cmd.Parameters.Add(New SqliteParameter With {.Value = objValue})
            Next
            Return cmd
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using cmd As SqliteCommand = Build()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Build().ExecuteReader())
        End Function

        Public Sub Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The connection's SQLite transaction; Commit keeps its changes.
    ''' </summary>
    Public Class OleDbTransaction
        Private ReadOnly Sqlite As SqliteTransaction

        Friend Sub New(ByVal transaction As SqliteTransaction)
            Sqlite = transaction
        End Sub

        Public Sub Commit()
            Sqlite.Commit()
        End Sub
    End Class

    ''' <summary>
    ''' Holds the values in the order they were added.
    ''' </summary>
    Public Class OleDbParameterCollection
        Friend ReadOnly Values As New List(Of Object)

        Public Sub AddWithValue(ByVal parameterName As String, ByVal value As Object)
            Values.Add(value)
        End Sub
    End Class

    ''' <summary>
    ''' Reads the rows of a query. Jet's Yes/No columns are integers in SQLite, read back as
    ''' Boolean by GetBoolean.
    ''' </summary>
    Public Class OleDbDataReader
        Private ReadOnly rdr As SqliteDataReader

        Friend Sub New(ByVal reader As SqliteDataReader)
            rdr = reader
        End Sub

        Public Function Read() As Boolean
            Return rdr.Read()
        End Function

        Public Sub Close()
            rdr.Close()
        End Sub

        Public Function GetOrdinal(ByVal name As String) As Integer
            Return rdr.GetOrdinal(name)
        End Function

        Public Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return rdr.IsDBNull(ordinal)
        End Function

        Public Function GetString(ByVal ordinal As Integer) As String
            Return rdr.GetString(ordinal)
        End Function

        Public Function GetInt32(ByVal ordinal As Integer) As Integer
            Return rdr.GetInt32(ordinal)
        End Function

        Public Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return rdr.GetBoolean(ordinal)
        End Function
    End Class

End Namespace
