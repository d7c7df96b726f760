' SQL Server stand-in (not Microsoft SQL Server): what one statement of a batch gives back.
' The TDS front end (Tds*.vb) writes these as tokens; the SQLite engine (Engine*.vb) makes them.

''' <summary>A column of a result set, named and typed as SQL Server would report it.</summary>
Public Class ResultColumn
    Public Name As String
    ''' <summary>Lower-case T-SQL type name: int, bigint, smallint, tinyint, bit, float, real, money,
    ''' decimal, numeric, datetime, nvarchar, varchar, nchar, char, ntext, text, varbinary, binary, image.</summary>
    Public TypeName As String
    ''' <summary>Maximum length in characters (character types) or bytes (binary types); -1 for max.</summary>
    Public Length As Integer
    Public Precision As Integer
    Public Scale As Integer

    Public Sub New(ByVal name As String, ByVal typeName As String, Optional ByVal length As Integer = 0)
        Me.Name = name
        Me.TypeName = typeName
        Me.Length = length
    End Sub
End Class

''' <summary>One statement's outcome: a result set, a row count, or SQL Server's error.</summary>
Public Class StatementResult
    ''' <summary>Nothing when the statement gives no result set.</summary>
    Public Columns As List(Of ResultColumn)
    ''' <summary>DBNull.Value for NULL; otherwise Integer/Long, Boolean, Double, Decimal, DateTime, String or Byte().</summary>
    Public Rows As New List(Of Object())
    ''' <summary>Rows affected or returned; -1 when the statement counts none.</summary>
    Public RowCount As Integer = -1
    ''' <summary>0 on success; otherwise SQL Server's error number.</summary>
    Public ErrorNumber As Integer
    Public ErrorMessage As String
    Public ErrorSeverity As Integer = 16
End Class

''' <summary>A SQL Server error raised by the engine (number, severity and SQL Server's message text).</summary>
Public Class SqlServerError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public ReadOnly Severity As Integer

    Public Sub New(ByVal number As Integer, ByVal message As String, Optional ByVal severity As Integer = 16)
        MyBase.New(message)
        Me.Number = number
        Me.Severity = severity
    End Sub
End Class
