' Stand-in for System.Data.OracleClient: no Oracle server or client can be had here. It hands every
' statement on to MariaDB (in its Oracle mode) through MySqlConnector, with only the members that
' clsSNAME calls.
Imports System.Data
Imports System.Data.Common
Imports MySqlConnector

Namespace System.Data.OracleClient

    Public Class OracleConnection
        Friend ReadOnly mcnn As New MySqlConnection

        Public Property ConnectionString As String

        Public Sub Open()
            ' A command may still carry a finished transaction, which OracleClient tolerates.
            Dim csb As New MySqlConnectionStringBuilder(ConnectionString)
            csb.IgnoreCommandTransaction = True
            mcnn.ConnectionString = csb.ConnectionString
            mcnn.Open()
            ' Unlike System.Data.OracleClient, whose Open sends no such statement, every
            ' connection opened here also switches the session to Oracle parsing, with '' read as
            ' NULL the way Oracle itself reads it.
            Using cmd As New MySqlCommand("SET sql_mode='ORACLE,EMPTY_STRING_IS_NULL'", mcnn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            mcnn.Close()
        End Sub

        Public Function BeginTransaction() As OracleTransaction
            Return New OracleTransaction(mcnn.BeginTransaction())
        End Function
    End Class

    Public Class OracleTransaction
        Private ReadOnly mtrn As MySqlTransaction

        Friend Sub New(ByVal trn As MySqlTransaction)
            mtrn = trn
        End Sub

        Public Sub Commit()
            mtrn.Commit()
        End Sub

        Public Sub Rollback()
            mtrn.Rollback()
        End Sub
    End Class

    Public Class OracleCommand
        Public Property CommandText As String
        Public Property CommandType As CommandType = CommandType.Text
        Public Property Connection As OracleConnection
        ' MariaDB runs every statement in the connection's current transaction, so this is kept
        ' for the callers only.
        Public Property Transaction As OracleTransaction

        Public Function ExecuteNonQuery() As Integer
            Using cmd As MySqlCommand = fncCommand()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ' Oracle keeps a reader open while other statements run on the connection; MariaDB does
        ' not, so the whole result is read at once and the reader serves the buffered rows.
        Public Function ExecuteReader() As OracleDataReader
            Dim dtb As New DataTable
            Using cmd As MySqlCommand = fncCommand(), adp As New MySqlDataAdapter(cmd)
                adp.Fill(dtb)
            End Using
            Return New OracleDataReader(dtb)
        End Function

        ' A data adapter would open a closed connection by itself; OracleClient refuses instead.
        Private Function fncCommand() As MySqlCommand
            If Connection.mcnn.State <> ConnectionState.Open Then Throw New InvalidOperationException("The connection is closed.")
            ' The text is rewritten by fncOracleText before it runs, so the SQL the server
            ' receives can differ from CommandText. The real OracleCommand sends CommandText
            ' unchanged.
            Dim cmd As New MySqlCommand(fncOracleText(CommandText), Connection.mcnn)
            cmd.CommandType = CommandType
            Return cmd
        End Function

        ' Two rules of Oracle's lexer that MariaDB lacks, applied outside quoted literals: U+3000 is
        ' white space, and a number ends where a letter follows it ("0UNION" is "0 UNION").
        Private Shared Function fncOracleText(ByVal strSQL As String) As String
            Dim sb As New Text.StringBuilder
            Dim blnQuote As Boolean = False
            Dim blnNumber As Boolean = False
            Dim chrPrev As Char = " "c

            For Each chr As Char In strSQL
                If chr = "'"c Then blnQuote = Not blnQuote
                If blnQuote Then
                    sb.Append(chr)
                    Continue For
                End If
                If chr = ChrW(&H3000) Then chr = " "c
                ' In "SUB=1AND" the 1 starts a number because it follows "=", so a space is
                ' inserted before the A, giving "SUB=1 AND". In "T1X" the 1 follows a letter and
                ' is part of a name, so nothing is inserted.
                If blnNumber AndAlso Char.IsLetter(chr) Then sb.Append(" "c)
                If blnNumber Then
                    blnNumber = Char.IsDigit(chr) OrElse chr = "."c
                Else
                    blnNumber = Char.IsDigit(chr) AndAlso Not (Char.IsLetterOrDigit(chrPrev) OrElse chrPrev = "_"c OrElse chrPrev = "$"c OrElse chrPrev = "#"c)
                End If
                sb.Append(chr)
                chrPrev = chr
            Next
            Return sb.ToString()
        End Function
    End Class

    Public Class OracleDataReader
        Inherits DbDataReader

        Private ReadOnly mrdr As DataTableReader

        Friend Sub New(ByVal dtb As DataTable)
            ' The reader serves rows already copied from the server, so closing it or reading it
            ' never touches the connection.
            mrdr = dtb.CreateDataReader()
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return mrdr.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mrdr.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mrdr.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mrdr.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mrdr.RecordsAffected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal ordinal As Integer) As Object
            Get
                Return mrdr(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return mrdr(name)
            End Get
        End Property

        Public Overrides Sub Close()
            mrdr.Close()
        End Sub

        Public Overrides Function GetSchemaTable() As DataTable
            Return mrdr.GetSchemaTable()
        End Function

        Public Overrides Function Read() As Boolean
            Return mrdr.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return mrdr.NextResult()
        End Function

        Public Overrides Function GetBoolean(ByVal ordinal As Integer) As Boolean
            Return mrdr.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ByVal ordinal As Integer) As Byte
            Return mrdr.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Byte, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mrdr.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ByVal ordinal As Integer) As Char
            Return mrdr.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ByVal ordinal As Integer, ByVal dataOffset As Long, ByVal buffer() As Char, ByVal bufferOffset As Integer, ByVal length As Integer) As Long
            Return mrdr.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDataTypeName(ByVal ordinal As Integer) As String
            Return mrdr.GetDataTypeName(ordinal)
        End Function

        Public Overrides Function GetDateTime(ByVal ordinal As Integer) As DateTime
            Return mrdr.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ByVal ordinal As Integer) As Decimal
            Return mrdr.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ByVal ordinal As Integer) As Double
            Return mrdr.GetDouble(ordinal)
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mrdr.GetEnumerator()
        End Function

        Public Overrides Function GetFieldType(ByVal ordinal As Integer) As Type
            Return mrdr.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetFloat(ByVal ordinal As Integer) As Single
            Return mrdr.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ByVal ordinal As Integer) As Guid
            Return mrdr.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ByVal ordinal As Integer) As Short
            Return mrdr.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ByVal ordinal As Integer) As Integer
            Return mrdr.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ByVal ordinal As Integer) As Long
            Return mrdr.GetInt64(ordinal)
        End Function

        Public Overrides Function GetName(ByVal ordinal As Integer) As String
            Return mrdr.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return mrdr.GetOrdinal(name)
        End Function

        Public Overrides Function GetString(ByVal ordinal As Integer) As String
            Return mrdr.GetString(ordinal)
        End Function

        Public Overrides Function GetValue(ByVal ordinal As Integer) As Object
            Return mrdr.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(ByVal values() As Object) As Integer
            Return mrdr.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ByVal ordinal As Integer) As Boolean
            Return mrdr.IsDBNull(ordinal)
        End Function
    End Class

End Namespace
