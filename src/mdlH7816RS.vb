'***********************************************************************************
'　H7816RS 旅行手配別予約実績一覧　共通宣言
'　グローバル変数・構造体・名称取得
'***********************************************************************************
Public Module mdlH7816RS

    Public gstrPGMID As String = "H7816RS"
    Public gstrVER As String
    Public gstrAPL_PATH As String
    ''' <summary>
    ''' Serves as the report title on the form caption, the print document name, the PDF title and
    ''' the top of each page.
    ''' </summary>
    Public gHeaderTitle As String
    ''' <summary>
    ''' An empty value leaves the report on the system default printer.
    ''' </summary>
    Public gstrPrinterNm As String

    '初期設定(INI\初期設定.xml)
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintInt複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer

    '名称取得の結果
    Public gstrRYOKOU_NM As String
    Public gstrSITEN_NM As String
    Public gstrRYOKOU_TEL As String
    Public gstrTEHAI_NM As String
    Public gstrTEHAI_SITEN As String
    Public gstrTEHAI_TEL As String
    Public gstrMENU_NM As String
    Public gstrTEN_NM As String
    Public gstrTEN_TEL As String

    'ラジオボックス・チェックボックス
    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer
    Public gblnChk1_Flag1 As Boolean
    Public gblnChk1_Flag2 As Boolean
    Public gblnChk1_Flag3 As Boolean
    Public gblnChk1_Flag4 As Boolean
    Public gblnChk1_Flag5 As Boolean
    Public gblnChk1_Flag6 As Boolean
    Public gblnChk1_Flag7 As Boolean
    Public gblnChk1_Flag8 As Boolean
    Public gblnChk2_Flag1 As Boolean
    Public gblnChk2_Flag2 As Boolean
    Public gblnChk2_Flag3 As Boolean
    Public gblnChk2_Flag4 As Boolean
    Public gblnChk2_Flag5 As Boolean
    Public gblnChk2_Flag6 As Boolean
    Public gblnChk2_Flag7 As Boolean
    Public gblnChk2_Flag8 As Boolean
    '1:表示 2:即印字 3:ＰＤＦ
    Public gintPrintType As Integer

    'ステータス選択(コード)
    Public mintSTATUS_Free_MAX As Integer
    Public mintSTATUS_SET() As Integer

    'ファンクションキーの色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.Plum
    Public gcolFＣＳＶ As Color = Color.Black

    ''' <summary>
    ''' The report reads its rows in their existing order; FncPage_Draw needs TENPO, R_DATE, YOUBI,
    ''' RS_TIME, DANNAME1, RYOKOU_NM, SITEN_NM, KYAKU, TEN_TEL, TEN_NM, SYO1_NM, BUS_NM, TYPE_NM,
    ''' PAT_NM, STATUS_NM and KUBN_NM.
    ''' </summary>
    Public gdtbMain As New DataTable
    ''' <summary>
    ''' Cache for gFncSname_NM_Get; Rows.Find there needs MAIN and SUB as the primary key, in that
    ''' order, and an NM column before the first lookup.
    ''' </summary>
    Public gdtbSNAME As New DataTable

    ''' <summary>
    ''' This connection is separate from gobjCommDB.mcnnMate, which is the one the master lookups
    ''' below use.
    ''' </summary>
    Public mcnnMate As New Oracle.DataAccess.Client.OracleConnection
    ''' <summary>
    ''' Shared database helper; the report form also takes its PDF output path from this object's
    ''' mstrCSV_Write_File_Name.
    ''' </summary>
    Public gobjCommDB As New CommDB
    ''' <summary>
    ''' Used by gFncSname_NM_Get; its connection and helper fields must be set before the first
    ''' cache miss.
    ''' </summary>
    Public gobjSname As New Sname
    Public gFrmMs_Get As New FrmMs_Get
    Public gFrmプリント範囲 As New Frmプリント範囲

    ''' <summary>
    ''' VB bounds are upper indexes, so (11) holds 12 entries, numbered 0 to 11.
    ''' </summary>
    Public gudt項目Data(11) As udt項目Data
    Public gudtCommandData(5) As udtCommandData
    Public gudtチェックボックス項目Data(2) As udtボックス項目Data
    Public gudtラジオボックス項目Data(3) As udtボックス項目Data
    ''' <summary>
    ''' Five entries, 0 to 4; the printed report reads entry 1.
    ''' </summary>
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data

    '入力項目の定義(Xml画面定義の一行)
    Public Structure udt項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    '起動引数
    Public Structure udtCommandData
        ''' <summary>
        ''' Holds one startup argument per element, indexes 0 to 5.
        ''' </summary>
        Public mstrCommand As String
    End Structure

    'チェックボックス・ラジオボックスのグループ定義
    Public Structure udtボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        ''' <summary>
        ''' Each of the eight boxes repeats the same group of a flag, an X and Y position and a
        ''' caption.
        ''' </summary>
        Public mblnchkNm1_Chk As Boolean
        Public mblnchkNm1Flag As Boolean
        Public mintchkNm1_X As Integer
        Public mintchkNm1_Y As Integer
        Public mstrchkNm1 As String
        Public mblnchkNm2Flag As Boolean
        Public mintchkNm2_X As Integer
        Public mintchkNm2_Y As Integer
        Public mstrchkNm2 As String
        Public mblnchkNm3Flag As Boolean
        Public mintchkNm3_X As Integer
        Public mintchkNm3_Y As Integer
        Public mstrchkNm3 As String
        Public mblnchkNm4Flag As Boolean
        Public mintchkNm4_X As Integer
        Public mintchkNm4_Y As Integer
        Public mstrchkNm4 As String
        Public mblnchkNm5Flag As Boolean
        Public mintchkNm5_X As Integer
        Public mintchkNm5_Y As Integer
        Public mstrchkNm5 As String
        Public mblnchkNm6Flag As Boolean
        Public mintchkNm6_X As Integer
        Public mintchkNm6_Y As Integer
        Public mstrchkNm6 As String
        Public mblnchkNm7Flag As Boolean
        Public mintchkNm7_X As Integer
        Public mintchkNm7_Y As Integer
        Public mstrchkNm7 As String
        Public mblnchkNm8Flag As Boolean
        Public mintchkNm8_X As Integer
        Public mintchkNm8_Y As Integer
        Public mstrchkNm8 As String
    End Structure

    '帳票・ＣＳＶの見出し
    Public Structure udt帳票ヘッダー項目Data
        ''' <summary>
        ''' The printed report reads only mstrHeaderNm1 to mstrHeaderNm15, one for each of its
        ''' columns.
        ''' </summary>
        Public mstrHeaderNm1 As String
        Public mstrHeaderNm2 As String
        Public mstrHeaderNm3 As String
        Public mstrHeaderNm4 As String
        Public mstrHeaderNm5 As String
        Public mstrHeaderNm6 As String
        Public mstrHeaderNm7 As String
        Public mstrHeaderNm8 As String
        Public mstrHeaderNm9 As String
        Public mstrHeaderNm10 As String
        Public mstrHeaderNm11 As String
        Public mstrHeaderNm12 As String
        Public mstrHeaderNm13 As String
        Public mstrHeaderNm14 As String
        Public mstrHeaderNm15 As String
        Public mstrHeaderNm16 As String
        Public mstrHeaderNm17 As String
        Public mstrHeaderNm18 As String
        Public mstrHeaderNm19 As String
        Public mstrHeaderNm20 As String
        Public mstrHeaderNm21 As String
        Public mstrHeaderNm22 As String
        Public mstrHeaderNm23 As String
        Public mstrHeaderNm24 As String
        Public mstrHeaderNm25 As String
        Public mstrHeaderNm26 As String
        Public mstrHeaderNm27 As String
        Public mstrHeaderNm28 As String
        Public mstrHeaderNm29 As String
        Public mstrHeaderNm30 As String
        Public mstrHeaderNm31 As String
        Public mstrHeaderNm32 As String
        Public mstrHeaderNm33 As String
        Public mstrHeaderNm34 As String
        Public mstrHeaderNm35 As String
        Public mstrHeaderNm36 As String
        Public mstrHeaderNm37 As String
        Public mstrHeaderNm38 As String
        Public mstrHeaderNm39 As String
        Public mstrHeaderNm40 As String
        Public mstrHeaderNm41 As String
        Public mstrHeaderNm42 As String
        Public mstrHeaderNm43 As String
        Public mstrHeaderNm44 As String
        Public mstrHeaderNm45 As String
        Public mstrHeaderNm46 As String
        Public mstrHeaderNm47 As String
        Public mstrHeaderNm48 As String
        Public mstrHeaderNm49 As String
        Public mstrHeaderNm50 As String
        Public mstrHeaderNm51 As String
        Public mstrHeaderNm52 As String
        Public mstrHeaderNm53 As String
        Public mstrHeaderNm54 As String
        Public mstrHeaderNm55 As String
        Public mstrHeaderNm56 As String
        Public mstrHeaderNm57 As String
        Public mstrHeaderNm58 As String
        Public mstrHeaderNm59 As String
        Public mstrHeaderNm60 As String
        Public mstrHeaderNm61 As String
        Public mstrHeaderNm62 As String
        Public mstrHeaderNm63 As String
        Public mstrHeaderNm64 As String
        Public mstrHeaderNm65 As String
        Public mstrHeaderNm66 As String
        Public mstrHeaderNm67 As String
        Public mstrHeaderNm68 As String
        Public mstrHeaderNm69 As String
        Public mstrHeaderNm70 As String
        Public mstrHeaderNm71 As String
        Public mstrHeaderNm72 As String
        Public mstrHeaderNm73 As String
        Public mstrHeaderNm74 As String
        Public mstrHeaderNm75 As String
        Public mstrHeaderNm76 As String
        Public mstrHeaderNm77 As String
        Public mstrHeaderNm78 As String
        Public mstrHeaderNm79 As String
        Public mstrHeaderNm80 As String
        Public mstrHeaderNm81 As String
        Public mstrHeaderNm82 As String
        Public mstrHeaderNm83 As String
        Public mstrHeaderNm84 As String
        Public mstrHeaderNm85 As String
        Public mstrHeaderNm86 As String
        Public mstrHeaderNm87 As String
        Public mstrHeaderNm88 As String
        Public mstrHeaderNm89 As String
        Public mstrHeaderNm90 As String
        Public mstrHeaderNm91 As String
        Public mstrHeaderNm92 As String
        Public mstrHeaderNm93 As String
        Public mstrHeaderNm94 As String
        Public mstrHeaderNm95 As String
        Public mstrHeaderNm96 As String
        Public mstrHeaderNm97 As String
        Public mstrHeaderNm98 As String
        Public mstrHeaderNm99 As String
        Public mstrHeaderNm100 As String
        Public mstrHeaderNm101 As String
        Public mstrHeaderNm102 As String
        Public mstrHeaderNm103 As String
        Public mstrHeaderNm104 As String
        Public mstrHeaderNm105 As String
        Public mstrHeaderNm106 As String
        Public mstrHeaderNm107 As String
        Public mstrHeaderNm108 As String
        Public mstrHeaderNm109 As String
        Public mstrHeaderNm110 As String
        Public mstrHeaderNm111 As String
        Public mstrHeaderNm112 As String
        Public mstrHeaderNm113 As String
        Public mstrHeaderNm114 As String
        Public mstrHeaderNm115 As String
    End Structure

    '**********************************************************************************
    '　機能：汎用名称(SNAME)の名称取得。一度読んだ組は gdtbSNAME から返す。無ければ ""
    '**********************************************************************************
    Public Function gFncSname_NM_Get(ByVal intMAIN As Integer, ByVal lngSUB As Long) As String
        ' The key array follows the table's primary key order: MAIN first, then SUB.
        Dim Findrow As DataRow = gdtbSNAME.Rows.Find(New Object() {intMAIN, lngSUB})
        ' On a cache miss the database is read once and the result is stored, so later calls for
        ' the same pair skip the query.
        If Findrow Is Nothing Then
            Findrow = gdtbSNAME.NewRow()
            Findrow.Item("MAIN") = intMAIN
            Findrow.Item("SUB") = lngSUB
            ' An empty name from a missing SNAME row is cached too, so a missing code is not
            ' queried again.
            Findrow.Item("NM") = gobjSname.pfcSname_NM_Read(intMAIN, lngSUB)
            gdtbSNAME.Rows.Add(Findrow)
        End If
        ' Every cached NM is a string set here, so CStr only converts the stored object back.
        Return CStr(Findrow.Item("NM"))
    End Function
    '**********************************************************************************
    '　機能：店舗名
    '**********************************************************************************
    Public Function gFncTenpo_NM_Get(ByVal lngCD As Long) As String
        ' Uses the connection held by gobjCommDB, not the module's mcnnMate.
        Return gFncMaster_NM_Get(gobjCommDB.mcnnMate, "TENPO", lngCD)
    End Function
    '**********************************************************************************
    '　機能：バス名
    '**********************************************************************************
    Public Function gFncBUS_NM_Get(ByVal lngCD As Long) As String
        ' Same lookup as the store name, against the BUS table.
        Return gFncMaster_NM_Get(gobjCommDB.mcnnMate, "BUS", lngCD)
    End Function
    '**********************************************************************************
    '　機能：マスタ(KAISYA,CD)の NM。無ければ ""
    '**********************************************************************************
    Public Function gFncMaster_NM_Get(ByVal cnnMate As Oracle.DataAccess.Client.OracleConnection, ByVal strTable As String, ByVal lngCD As Long) As String
        ' Asks for the NM column alone, so the name is element 0 of the returned row.
        Dim objRow() As Object = gFncMaster_Row_Get(cnnMate, "NM", strTable, lngCD)
        ' No matching row gives Nothing, which becomes an empty name.
        If objRow Is Nothing Then
            Return ""
        End If
        Return objRow(0)
    End Function
    '**********************************************************************************
    '　機能：マスタ(KAISYA,CD)の一行の列 strCols。無ければ Nothing
    '**********************************************************************************
    Public Function gFncMaster_Row_Get(ByVal cnnMate As Oracle.DataAccess.Client.OracleConnection, ByVal strCols As String, ByVal strTable As String, ByVal lngCD As Long) As Object()
        ' The column and table names become part of the SQL text, while the company (from
        ' gintIni会社) and the code are bind parameters; "NM" and "TENPO" give SELECT NM FROM TENPO
        ' WHERE KAISYA = :KAISYA AND CD = :CD.
        Return gobjCommDB.pfcSQL_Row_Get(cnnMate, _
            "SELECT " & strCols & " FROM " & strTable & " WHERE KAISYA = :KAISYA AND CD = :CD", "KAISYA", gintIni会社, "CD", lngCD)
    End Function
End Module
