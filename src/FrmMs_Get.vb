'***********************************************************************************
'　マスタ検索画面。このプログラムでは接続を受け取るだけ
'***********************************************************************************
Public Class FrmMs_Get
    Inherits Form

    ''' <summary>
    ''' Only holds a connection handed in by the caller; nothing here opens it.
    ''' </summary>
    Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
End Class
