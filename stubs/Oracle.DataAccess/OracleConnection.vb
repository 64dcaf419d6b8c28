' Stand-in for Oracle's ODP.NET (Oracle.DataAccess) over MariaDB via MySqlConnector.
' OracleConnection hands its connection string on as is (Data Source, Database, User Id, Password).

Namespace Oracle.DataAccess.Client

    Public Class OracleConnection

        Friend ReadOnly mcnnMy As New MySqlConnection()

        Public Sub New()
        End Sub

        Public Property ConnectionString As String
            Get
                Return mcnnMy.ConnectionString
            End Get
            Set(value As String)
                mcnnMy.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As System.Data.ConnectionState
            Get
                Return mcnnMy.State
            End Get
        End Property

        Public Sub Open()
            mcnnMy.Open()
        End Sub

        Public Sub Close()
            mcnnMy.Close()
        End Sub

    End Class

End Namespace
