' Stand-in for Oracle's ODP.NET (Oracle.DataAccess) over MariaDB via MySqlConnector.
' OracleCommand, OracleParameter and OracleParameterCollection: bind variables written :NAME
' (Oracle style) are handed on to MySqlConnector as @NAME.

Namespace Oracle.DataAccess.Client

    Public Class OracleParameter

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Property ParameterName As String
        Public Property Value As Object

    End Class

    Public Class OracleParameterCollection

        Friend ReadOnly mlstItems As New List(Of OracleParameter)

        Friend Sub New()
        End Sub

        Public Function Add(p As OracleParameter) As OracleParameter
            mlstItems.Add(p)
            Return p
        End Function

    End Class

    Public Class OracleCommand

        Private ReadOnly mobjParameters As New OracleParameterCollection()

        Public Sub New()
        End Sub

        Public Property CommandText As String
        Public Property Connection As OracleConnection

        Public ReadOnly Property Parameters As OracleParameterCollection
            Get
                Return mobjParameters
            End Get
        End Property

        Public Function ExecuteReader() As OracleDataReader
            Dim cmd As New MySqlCommand(FncBindToAt(CommandText), Connection.mcnnMy)
            ' Parameters are bound by name here, while ODP.NET's OracleCommand binds them by
            ' position unless BindByName is set to True.
            For Each p As OracleParameter In mobjParameters.mlstItems
                Dim strName As String = If(p.ParameterName, "").TrimStart(":"c)
                Dim objValue As Object = If(p.Value Is Nothing, DBNull.Value, p.Value)
                cmd.Parameters.Add(New MySqlParameter("@" & strName, objValue))
            Next
            Return New OracleDataReader(cmd.ExecuteReader())
        End Function

        ' :NAME (a colon, a letter, then letters, digits or _) outside '...' literals becomes @NAME.
        Friend Shared Function FncBindToAt(strSql As String) As String
            If strSql Is Nothing Then Return Nothing
            Dim sb As New StringBuilder(strSql.Length)
            Dim blnQuote As Boolean = False
            For i As Integer = 0 To strSql.Length - 1
                Dim c As Char = strSql(i)
                If c = "'"c Then
                    blnQuote = Not blnQuote
                ElseIf c = ":"c AndAlso Not blnQuote AndAlso i + 1 < strSql.Length AndAlso Char.IsLetter(strSql(i + 1)) Then
                    c = "@"c
                End If
                sb.Append(c)
            Next
            Return sb.ToString()
        End Function

    End Class

End Namespace
