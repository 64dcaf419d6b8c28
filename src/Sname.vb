'***********************************************************************************
'　汎用名称(SNAME)の読込み
'***********************************************************************************
Public Class Sname

    ''' <summary>
    ''' Connection passed to every lookup; it and mobjcommDB must be assigned before
    ''' pfcSname_NM_Read is called.
    ''' </summary>
    Public mcnnMate As Oracle.DataAccess.Client.OracleConnection
    Public mobjcommDB As CommDB

    '**********************************************************************************
    '　機能：MAIN・SUB の名称。無ければ ""
    '**********************************************************************************
    Public Function pfcSname_NM_Read(ByVal intMAIN As Integer, ByVal lngSUB As Long) As String
        ' Looks up the row by the company in gintIni会社 plus MAIN and SUB, with all three passed as
        ' bind parameters.
        Dim objRow() As Object = mobjcommDB.pfcSQL_Row_Get(mcnnMate, _
            "SELECT NM FROM SNAME WHERE KAISYA = :KAISYA AND MAIN = :MAIN AND SUB = :SUB", _
            "KAISYA", gintIni会社, "MAIN", intMAIN, "SUB", lngSUB)
        ' No matching row comes back as Nothing and becomes an empty name.
        If objRow Is Nothing Then
            Return ""
        End If
        Return objRow(0)
    End Function
End Class
