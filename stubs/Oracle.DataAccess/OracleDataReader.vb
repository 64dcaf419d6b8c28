' Stand-in for Oracle's ODP.NET (Oracle.DataAccess) over MariaDB via MySqlConnector.
' OracleDataReader hands every DbDataReader member on to the wrapped MySqlDataReader,
' so that DataTable.Load(reader, ...) works.

Namespace Oracle.DataAccess.Client

    Public Class OracleDataReader
        Inherits DbDataReader

        Private ReadOnly mrdrMy As MySqlDataReader

        Friend Sub New(rdr As MySqlDataReader)
            mrdrMy = rdr
        End Sub

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return mrdrMy.Depth
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return mrdrMy.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return mrdrMy.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return mrdrMy.IsClosed
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return mrdrMy.RecordsAffected
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return mrdrMy(ordinal)
            End Get
        End Property

        Default Public Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return mrdrMy(name)
            End Get
        End Property

        Public Overrides Sub Close()
            mrdrMy.Close()
        End Sub

        Public Overrides Function Read() As Boolean
            Return mrdrMy.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return mrdrMy.NextResult()
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return mrdrMy.GetSchemaTable()
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return mrdrMy.GetEnumerator()
        End Function

        Public Overrides Function GetName(ordinal As Integer) As String
            Return mrdrMy.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return mrdrMy.GetOrdinal(name)
        End Function

        ''' <summary>
        ''' Gives the MariaDB type name that MySqlConnector reports, not an Oracle type name as
        ''' ODP.NET does.
        ''' </summary>
        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return mrdrMy.GetDataTypeName(ordinal)
        End Function

        ''' <summary>
        ''' Field types follow the MariaDB columns, so an integer column gives an integer type here,
        ''' whereas ODP.NET gives Decimal for an Oracle NUMBER column.
        ''' </summary>
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Return mrdrMy.GetFieldType(ordinal)
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Return mrdrMy.GetValue(ordinal)
        End Function

        Public Overrides Function GetValues(values As Object()) As Integer
            Return mrdrMy.GetValues(values)
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return mrdrMy.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return mrdrMy.GetBoolean(ordinal)
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return mrdrMy.GetByte(ordinal)
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer As Byte(), bufferOffset As Integer, length As Integer) As Long
            Return mrdrMy.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return mrdrMy.GetChar(ordinal)
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer As Char(), bufferOffset As Integer, length As Integer) As Long
            Return mrdrMy.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As DateTime
            Return mrdrMy.GetDateTime(ordinal)
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return mrdrMy.GetDecimal(ordinal)
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return mrdrMy.GetDouble(ordinal)
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return mrdrMy.GetFloat(ordinal)
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return mrdrMy.GetGuid(ordinal)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return mrdrMy.GetInt16(ordinal)
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return mrdrMy.GetInt32(ordinal)
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return mrdrMy.GetInt64(ordinal)
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return mrdrMy.GetString(ordinal)
        End Function

    End Class

End Namespace
