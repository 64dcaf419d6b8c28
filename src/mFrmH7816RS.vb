''' <summary>
''' Builds a one-screen report that lists rows joined from YOYAMAIN and YOYASUB for a store, a 利用日
''' range, agency and arrangement-company ranges and an optional status set, then shows, prints,
''' writes a PDF or writes a CSV of them. Load starts the shared gobjCommDB layer, opens or reuses
''' the Oracle connection, copies the initial settings into globals and parses hard-coded
''' comma-separated definitions into the global item, checkbox, radio and header arrays. Shown hands
''' those arrays to the gFrmプリント範囲 dialog, subscribes to its events, builds the gdtbMain and
''' gdtbSNAME schemas and opens the dialog modally, so function keys arrive in gFrmプリント範囲_Out. Each
''' output path runs fnc実行条件チェック and then Fncデーター取得, which refills gdtbMain sorted by date and time,
''' before mFrmRptPrint is shown with gintPrintType set or the CSV writer runs. When the dialog
''' closes, this form closes too, and FormClosed writes settings back and closes the connection if
''' this form opened it.
''' </summary>
Public Class mFrmH7816RS
    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the UI thread; Application.Run pumps
    ''' messages until this form closes, which happens after the dialog opened in Shown returns.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New mFrmH7816RS())
    End Sub

    ''' <summary>
    ''' True only when Load opened the connection itself through pfcDBOpen; FormClosed closes the
    ''' connection only in that case, so a connection that was already open is left for its owner.
    ''' </summary>
    Dim mblnDBOpen As Boolean             'ＤＢのオープン

    ''' <summary>
    ''' Relative definition-file path that Shown passes to the dialog; the definitions actually
    ''' parsed on this form come from the literals in subXML_NoFile.
    ''' </summary>
    Dim mstr画面定義_File As String = "\INI\H7816RS_旅行手配別予約実績一覧.xml"
    Dim mstrXml画面定義_File As String

    Dim Shift_JIS As System.Text.Encoding = _
                System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Holds one comma-separated definition string per screen element; subXML_NoFile fills it and
    ''' subXml_to_項目Data splits each string into the global item, checkbox, radio and header arrays.
    ''' </summary>
    Public mXml画面定義 As New XmlData  '画面data格納
    Dim serializer As New  _
                    System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Row count of gdtbMain after the last search; Fncデーター取得 sets it and treats zero as a failed
    ''' search.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0    'レコード数ｶｳﾝﾄ

    Dim mdecRec_Cnt_M As Decimal = 0  'レコード数カウント
    Dim mdecRec_Cnt_T As Decimal = 0  'レコード数カウント

    Dim mTxtBox As NnsTextBox.NnsTextBox
    Dim mintTag As Integer
    ''' <summary>
    ''' Raw command line captured in Load; it is split on commas into at most five gudtCommandData
    ''' entries after the definitions are parsed.
    ''' </summary>
    Dim mstrCommand As String
    ''' <summary>
    ''' Event id from the previous gFrmプリント範囲_Got call, so focus landing on the same item twice runs
    ''' the Select only once; it starts at 0.
    ''' </summary>
    Dim mintBakGot_e As Integer

    ''' <summary>
    ''' One command object shared by every query on this form; each query sets CommandText and
    ''' Connection again before executing.
    ''' </summary>
    Dim mcmdMate As New Oracle.DataAccess.Client.OracleCommand
    ''' <summary>
    ''' Reader from the most recent query; each query overwrites it, and the callers close it once
    ''' they have read what they need.
    ''' </summary>
    Dim drdMate As Oracle.DataAccess.Client.OracleDataReader

    ''' <summary>
    ''' Copies the operator number, operator level and last CSV write path back into Xml初期設定 before
    ''' calling psb共通終了. Format pads the operator number to five digits, so 42 is stored as 00042,
    ''' and the level as one digit. The CSV path is the one subＣＳＶ書出処理 stored after its last
    ''' successful write.
    ''' </summary>
    Private Sub mFrmH7816RS_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        'Xml 復帰更新記録
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        ' Only a connection this form opened in Load is closed here; a connection that was reused
        ' stays open.
        If mblnDBOpen Then
            gobjCommDB.mcnnMate.Close()
        End If
        ' The shared objects are released after the connection is closed; gFrmプリント範囲_Lost checks
        ' the dialog global for Nothing and returns early in that case.
        gobjCommDB = Nothing
        gobjSname = Nothing
        gFrmMs_Get = Nothing
        gFrmプリント範囲 = Nothing

    End Sub
    ''' <summary>
    ''' Prepares everything the dialog needs before Shown runs: common start, the database
    ''' connection, copies of the initial settings, the parsed definitions and the SYSTM values.
    ''' When common start or the database open fails, a message is shown and End terminates the
    ''' process at once, so no later step runs without them.
    ''' </summary>
    Private Sub mFrmH7816RS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '＊＊＊情報取得＊＊＊
        '業務関連グローバル宣言の初期セットです。
        gstrVER = "Ver " & Me.ProductVersion
        ' The startup folder reaches gobjCommDB before pfc共通開始 runs, which comes next.
        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH
        '＊＊＊ＤＢ接続＊＊＊
        'ＤＢオープン
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            ' End stops the whole process immediately rather than closing this form normally.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If
        ' With no open connection this form opens one through gobjCommDB and owns it; otherwise
        ' the existing connection is pushed into gobjCommDB and mblnDBOpen stays False.
        If mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            ' The connection opened by pfcDBOpen becomes this form's own, and FormClosed will
            ' close it.
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            ' The already open connection is handed to gobjCommDB instead of opening a second one.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If
        ' Every helper object receives the same connection, so the name lookups and the report
        ' queries all run on one session.
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate


        gobjSname.mobjcommDB = gobjCommDB
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        '＊＊＊対象会社他、必要な情報は記録＊＊＊
        gobjCommDB.pfcGetSysdate()
        ' Start date and time come from gobjCommDB after pfcGetSysdate, that is from the database
        ' clock, not from the local machine.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time
        ' CInt turns the configured company and store text into numbers; a setting that is not
        ' numeric raises a conversion error during Load.
        gintIni会社 = CInt(gobjCommDB.Xml初期設定.Xml会社)
        gintIni店舗 = CInt(gobjCommDB.Xml初期設定.Xml店舗)
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        ' Command() returns all command-line arguments as one string, empty when there are none;
        ' subXml_to_項目Data splits it after the definitions are parsed.
        mstrCommand = Command()
        subXml_画面定義_Read()

        ' Must follow subXml_画面定義_Read: the parse sets item 1's InitFrom from its definition (0),
        ' and this line replaces it with the configured store number.
        gudt項目Data(1).mlngInitFrom = gintIni店舗

        ' Reads the fiscal start and closing day for the configured company; both stay 0 when
        ' SYSTM has no matching row.
        SubSystem_MF_Get()

    End Sub
    ''' <summary>
    ''' Hands the dialog the definition arrays, the header texts and the function-key layout, wires
    ''' its events to the handlers below, sets default choices and the table schemas, then opens it
    ''' modally. Everything the user does happens inside that dialog, and its events call back into
    ''' the Public handlers and gFrmプリント範囲_Out.
    ''' </summary>
    Private Sub FrmH7816RS_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim intI As Integer

        With gFrmプリント範囲
            ' Handlers are attached before ShowDialog, so the ShownGo event raised when the dialog
            ' appears already reaches gFrmプリント範囲_ShownGo.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf Me.gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf Me.gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf Me.gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf Me.gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf Me.gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf Me.gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf Me.gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf Me.gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf Me.gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf Me.gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf Me.gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf Me.gFrmプリント範囲_Chk2Chg

            '項目の設定相互に渡す
            .mstr画面定義_File = mstr画面定義_File
            ReDim .gudtCommandData(gudtCommandData.Length)
            ' Assigning an array shares it rather than copying it, so the dialog and this form
            ' read and write the same entries. The defaults set through the dialog under 初期値セット
            ' below are therefore seen here too.
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data
            ' The title is Memo1 of item 0, the 旅行手配別予約実績一覧 text from Xmlタイトル, with its trailing
            ' padding removed; it is reused for the header, the file names and the CSV title.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
            .Text = " "

            'ヘッダーメニュアル
            .CntHP.mcntHP_Init()
            ' Header slots 0 to 8 hold the title, program id, version and the store, terminal and
            ' operator labels with their numbers; Format "####0" prints a value such as 7 as 7
            ' with no padding. Slot 9 is filled with the operator name in ShownGo.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrPGMID
            .CntHP.mcntHP_NAME(2) = gstrVER

            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            'Printer指定 Ｓta
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            'プリンター指定 End
            .CntHP.mcntHP_Disp()

            '       ﾌｧﾝｸｼｮﾝPｱﾙ表示

            .CntFP.mcntFP_Init()
            '   F1:終了
            .CntFP.mcntFPintF_FUNC(0) = True
            ' Each key entry has an enable flag, a label, a caption and back and fore colours; F9
            ' reuses the CSV colours, and F3 is defined with its panel flag False.
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black

            '   F3中止
            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Black
            '   F5表示
            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示
            '   F6:即印字
            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字
            '   F7:PDF
            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ
            '   F8:CSV
            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ
            '   F9:再表示
            .CntFP.mcntFPintF_FUNC(9) = True
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再表示"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ
            'ファンクションキーのセット


            For intI = 1 To 24
                ' Copies the panel's enable flags for keys 1 to 24 into Fkey; the assignments that
                ' follow override single keys, so F3 ends enabled and F9 disabled in Fkey although
                ' their panel flags say the opposite.
                .Fkey(intI) = .CntFP.mcntFPintF_FUNC(intI)
            Next
            'F1
            .Fkey(1) = True
            'F3
            .Fkey(3) = True
            'F5
            .Fkey(5) = True
            'F6
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            ' F12 is also switched off here; subFkey_Function below works from these final Fkey
            ' values.
            .Fkey(9) = False
            .Fkey(12) = False

            ' subFkey_Function applies the Fkey array, so it has to run after every override
            ' above.
            .subFkey_Function()

            '       界メッセージ表示

            .CntFP.mcntFPstrMsg = ""
            ' Following the labels used in this form, display mode 5 redraws the message line, 6
            ' the progress bar and 1 the whole panel.
            .CntFP.cntsubFP_Disp(5)

            '       界進行ﾊﾞｰ消し
            .CntFP.mcntFPintPbar(0) = 0
            ' Both progress values at 0 clear the bar; Fncデーター取得 drives the same pair to show
            ' search progress.
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)
            '   画面表示
            .CntFP.cntsubFP_Disp(1)
            ''項目の設定相互に渡す　END
            .mblnChk_Cancel = False

            '初期値セット Start
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            ' Radio groups 1 and 3 start with their first option checked; SubRBox_CBox_Set reads
            ' the buttons when a search runs.
            .gudtラジオボックス項目Data(3).mblnchkNm1_Chk = True
            ' Item 3 (利用日) gets today as a yyyyMMdd integer for both ends of its range; ShownGo
            ' later writes the same date into the boxes with slashes.
            .gudt項目Data(3).mlngInitFrom = CInt(Format(Now, "yyyyMMdd"))
            .gudt項目Data(3).mlngInitTo = CInt(Format(Now, "yyyyMMdd"))
            '初期値セット End

            'データーテーブルフォーマット作成
            Call subMainDataTable_Set()
            ' Both schemas are built once, before ShowDialog; searches only clear rows, and adding
            ' the same column names a second time would raise a duplicate-name exception.
            Call subSNAMEDataTable_Set()
            .ShowDialog()

            ' The dialog is modal, so this runs only after it closes. Closing this hidden form
            ' then ends the program. Mono ignores Close on a disabled form, so it is enabled first.
            Me.Enabled = True
            Me.Close()

        End With 'プリント範囲予約 表示
    End Sub

    Private Sub subCommand_処理()

    End Sub

    Public Sub New()

        '       この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

#Region " Xml画面定義の処理 "
    '**********************************************************************************
    '　機能：Xml画面定義の処理 
    '**********************************************************************************
    Private Sub subXml_画面定義_Read()
        ' subXML_NoFile has to run first because it fills mXml画面定義, which subXml_to_項目Data then
        ' splits.
        subXML_NoFile()

        subXml_to_項目Data()

    End Sub

    ''' <summary>
    ''' Fills every definition string from literals. After a leading Dummy field, an item string
    ''' holds name, flag, key, X, Y, index, tab stop, home, order, note flag, note text, to-text
    ''' flag, InitFrom, InitTo, max bytes, copy flag, Memo1 and Memo2, matching the column names
    ''' listed in Xml名称. Padding spaces belong to the fields; numeric fields are converted later, so
    ''' "0001" reads as 1.
    ''' </summary>
    Private Sub subXML_NoFile()

        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        mXml画面定義.Xmlタイトル = "Dummy,           ,0001,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,旅行手配別予約実績一覧                                         ,                  ,"

        ' Store item: flag 1, range 0 to 99999 taken from InitFrom and InitTo, at most 5 bytes;
        ' Load afterwards replaces the From value with the configured store.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:   ,0001,003,0220,0120,0001,0001,0003,00001,0000,店舗                  ,000000000,0000000000000,0000000099999,0000000005,00000000,店舗を設定してください。　０－９９９９９                   ,                  ,"

        mXml画面定義.Xml年月 = "Dummy,対象年月*:     ,0000,000,0220,0160,0002,0001,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000007,00000000,年月を設定してください。                                   ,                  ,"

        ' 利用日 has flag 1, so its to-text flag (1) is kept by the converter; Shown and ShownGo
        ' overwrite both date ends with today.
        mXml画面定義.Xml日付 = "Dummy,利用日*:       ,0001,001,0220,0200,0003,0001,0900,00000,0002,利用日                ,000000001,0000000000000,0000088888888,0000000010,00000001,利用日を設定してください。                                   ,                  ,"

        mXml画面定義.Xml旅行 = "Dummy,旅行会社*:     ,0001,003,0220,0250,0004,0001,00201,00001,0000,旅行会社              ,000000001,0000000000000000,9999999999999999,0000000016,00000001,旅行会社コードを設定してください。　                   ,                  ,"

        mXml画面定義.Xml数字1 = "Dummy,数字１ :      ,0000,003,0220,0300,0005,0001,00999,00001,0000,数字１　　            ,000000001,0000000000000000,0000009999999999,0000000010,00000000,数字１を設定してください。　                   ,                  ,"

        ' 文字１ ends up as item 6, the only item whose InitFrom and InitTo are kept as text, here a
        ' blank and a run of z, instead of being converted to numbers.
        mXml画面定義.Xml文字1 = "Dummy,文字１ :      ,0000,003,0220,0325,0006,0001,00999,00001,0000,文字１　              ,000000001, ,zzzzzzzzzzzzz   ,0000000010,00000000,文字１を設定してください                   ,                  ,"

        mXml画面定義.Xmlパターン = "Dummy,パターン*: ,0000,003,0220,0300,0005,0001,13502,00001,0000,パターン             ,000000001,0000000000000000,0000000000009999,0000000004,00000000,パターンを設定してください。　                   ,                  ,"

        mXml画面定義.Xmlタイプ = "Dummy,タイプ*:     ,0000,003,0220,0350,0006,0001,13501,00001,0000,タイプ               ,000000001,0000000000000000,0000000000009999,0000000004,00000000,タイプを設定してください。　                   ,                  ,"

        ' The flag field 0010 converts to 10, and FncYOYAKU_Data_Get tests item 9 for exactly that
        ' value before adding the status list to the query.
        mXml画面定義.Xmlステータス = "Dummy,ステータス*:,0010,003,0220,0400,0007,0001,13505,00001,0000,ステータス           ,000000001,0000000000000000,0000000000009999,0000000004,00000000,ステータスを設定してください。　                   ,                  ,"

        mXml画面定義.Xml手配 = "Dummy,手配会社*:     ,0001,003,0220,0300,0005,0001,00202,00001,0000,手配会社           ,000000001,0000000000000000,9999999999999999,0000000016,00000000,手配会社コードを設定してください。　                   ,                  ,"


        ' Checkbox and radio strings hold, after field 0, a group flag, a caption, X, Y, width and
        ' height, then eight groups of enable flag, X, Y and caption; with the trailing comma the
        ' split yields 40 parts and the converters read indices 1 to 38.
        mXml画面定義.Xmlチェック1 = "Dummy,0,ステータス　,50,520,900,055,1,70,024,新規,1,160,024,変更,1,250,024,確認済,1,340,024,実績,1,430,024,取消,1,520,024,シリーズ,1,610,024,実績２,1,700,024,取消２,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,区分１  　　,220,300,600,062,1,100,024,全取引区分,1,300,024,相殺のみ,0,260,024,電話,0,340,024,カタログ,0,0460,024,ネット　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        ' Field 0 differs from the other strings but does not matter, since the converters start
        ' reading at index 1.
        mXml画面定義.Xmlラジオ2 = "使用禁止,0,期間指定   ,010,100,200,300,1,040,040,日 次   ,1,040,080,週      ,1,040,120,月　次  ,1,040,160,４半期  ,1,040,200,年　次  ,1,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,0,区分２　　　,220,355,600,055,1,100,024,全件      ,1,300,024,日付登録分,0,040,080,合計型,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"

        ' Each header string starts with a label in field 0 followed by column names: set A lists
        ' 15 names and set C 16 (it adds 店舗 first). sub帳票ヘッダー項目定義変換処理 reads indices 1 to 115, and
        ' the trailing commas give the empty columns.
        mXml画面定義.Xml帳票ヘッダーA = "帳表用   ,利用日,（曜日）,時間,団体名１,旅行会社名,支店名,人数,添乗員携帯,添乗名,料理１名,ﾊﾞｽ名,ﾀｲﾌﾟ,ﾊﾟﾀｰﾝ,ｽﾃｰﾀｽ,予約区分,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "帳票１用 ,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "CSV用    ,店舗,利用日,曜日,時間,団体名１,旅行会社名,支店名,人数,添乗員携帯,添乗名,料理１名,ﾊﾞｽ名,ﾀｲﾌﾟ,ﾊﾟﾀｰﾝ,ｽﾃｰﾀｽ,予約区分,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "CSV1用   ,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        ''プリンター指定
        mXml画面定義.Xmlプリンター = ""
        'プリンター指定 End

    End Sub
    '**********************************************************************************
    '　機能：項目データー設定する処理 
    '**********************************************************************************
    Private Sub subXml_to_項目Data()
        ' Splits each definition string on commas and passes it to the converter for its slot:
        ' items 0 to 10, checkbox groups 1 and 2, radio groups 1 to 3 and header sets 1 to 4 in
        ' the order A to D, then the command line. Items 4 to 10 are skipped when their string is
        ' empty; the others are split without a check.
        Dim strData() As String

        gudt項目Data(0).mintHome = 14
        ' ﾀｲﾄﾙ
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        sub各項目定義変換処理(strData, 0)

        ' 店舗
        strData = Split(mXml画面定義.Xml店舗, ",")
        sub各項目定義変換処理(strData, 1)

        ' 年月
        strData = Split(mXml画面定義.Xml年月, ",")
        sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml日付, ",")
        sub各項目定義変換処理(strData, 3)

        ' Comparing a String with Nothing in VB is also true for an empty string, so an empty
        ' definition is skipped the same way as a missing one.
        If mXml画面定義.Xml旅行 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml旅行, ",")
            sub各項目定義変換処理(strData, 4)
        End If

        If mXml画面定義.Xml数字1 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml数字1, ",")
            sub各項目定義変換処理(strData, 5)
        End If

        If mXml画面定義.Xml文字1 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml文字1, ",")
            sub各項目定義変換処理(strData, 6)
        End If

        If mXml画面定義.Xmlパターン = Nothing Then
        Else
            strData = Split(mXml画面定義.Xmlパターン, ",")
            sub各項目定義変換処理(strData, 7)
        End If


        If mXml画面定義.Xmlタイプ = Nothing Then
        Else
            strData = Split(mXml画面定義.Xmlタイプ, ",")
            sub各項目定義変換処理(strData, 8)
        End If

        If mXml画面定義.Xmlステータス = Nothing Then
        Else
            strData = Split(mXml画面定義.Xmlステータス, ",")
            sub各項目定義変換処理(strData, 9)
        End If

        If mXml画面定義.Xml手配 = Nothing Then
        Else
            strData = Split(mXml画面定義.Xml手配, ",")
            sub各項目定義変換処理(strData, 10)
        End If


        strData = Split(mXml画面定義.Xmlチェック1, ",")
        subチェックボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlチェック2, ",")
        subチェックボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        subラジオボックス定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        subラジオボックス定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        subラジオボックス定義変換処理(strData, 3)

        ' ﾀｲﾄﾙ
        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Header sets are stored in slots 1 to 4 in the order A, B, C, D.
        sub帳票ヘッダー項目定義変換処理(strData, 1)
        ' ﾀｲﾄﾙ
        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 2)
        ' ﾀｲﾄﾙ
        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 3)
        ' ﾀｲﾄﾙ
        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        sub帳票ヘッダー項目定義変換処理(strData, 4)

        'プリンター指定 ***** srart
        gstrPrinterNm = mXml画面定義.Xmlプリンター
        'プリンター指定 ***** End

        strData = Split(mstrCommand, ",")
        ' An empty command line splits into one empty part, so gudtCommandData(1) gets an empty
        ' string; any parts after the fifth are ignored.
        subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub
    '**********************************************************************************
    '　引数：strData    :XMLデーター 
    '**********************************************************************************
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Copies parts 1 to 38 into checkbox group intI. Conversions are implicit, so "055"
        ' becomes 55 and "1" becomes True; captions of the eight boxes are trimmed, the group
        ' caption keeps its padding. A string with fewer than 39 parts raises
        ' IndexOutOfRangeException.
        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim()
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim

            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim

            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim

            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim

            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim

        End With
    End Sub
    '**********************************************************************************
    '　引数：strData    :XMLデーター 
    '**********************************************************************************
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Same layout and implicit conversions as the checkbox converter, written into
        ' gudtラジオボックス項目Data(intI); a short string fails the same way.
        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)
            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = strData(10).Trim()
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = strData(22).Trim

            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = strData(26).Trim

            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = strData(30).Trim

            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = strData(34).Trim

            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = strData(38).Trim

        End With
    End Sub
    '**********************************************************************************
    '　機能：各項目データーを設定する処理 
    '　引数：strData    :XMLデーター 
    '**********************************************************************************
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Maps parts 1 to 18 onto item intI with implicit conversion, so "0000000099999" becomes
        ' 99999. The to-text flag is kept only when the item's flag is 1 and is zeroed otherwise:
        ' 年月 has flag 0000, so its 000000001 is discarded.
        With gudt項目Data(intI)
            .mstrName = strData(1)
            .mintFlag = strData(2)
            .mintKey = strData(3)
            .mintPosX = strData(4)
            .mintPosY = strData(5)
            .mintIndex = strData(6)
            .mintTabStop = strData(7)
            .mintHome = strData(8)
            .mintOrder = strData(9)
            .mintNoteFlag = strData(10)
            .mstrNoteContents = strData(11)
            If .mintFlag = 1 Then
                .mintToTxtFlag = strData(12)
            Else
                .mintToTxtFlag = 0
            End If
            ' Index 6 keeps its range as text because 文字１'s bounds are letters; every other index
            ' converts its bounds to Long, so a non-numeric bound there raises a conversion error.
            Select Case intI
                Case 6
                    .mstrInitFrom = strData(13)
                    .mstrInitTo = strData(14)
                Case Else
                    .mlngInitFrom = strData(13)
                    .mlngInitTo = strData(14)
            End Select
            .mintNnsMaxByte = strData(15)
            .mintCopyFlag = strData(16)
            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)
        End With
    End Sub
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim intI As Integer

        ' The first five parts go to gudtCommandData(1) to (5), one slot higher than their index;
        ' the Select has no case for later parts.
        For intI = 0 To strData.GetUpperBound(0)

            Select Case intI

                Case 0

                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1

                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2

                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)

                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)

            End Select
        Next
    End Sub

#End Region

    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        ' Copies parts 1 to 115 untrimmed into the 115 header-name fields of set intI; a string
        ' with fewer than 116 parts raises IndexOutOfRangeException.
        With gudt帳票ヘッダー項目Data(intI)

            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)

            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
            .mstrHeaderNm31 = strData(31)
            .mstrHeaderNm32 = strData(32)
            .mstrHeaderNm33 = strData(33)
            .mstrHeaderNm34 = strData(34)
            .mstrHeaderNm35 = strData(35)
            .mstrHeaderNm36 = strData(36)
            .mstrHeaderNm37 = strData(37)
            .mstrHeaderNm38 = strData(38)
            .mstrHeaderNm39 = strData(39)

            .mstrHeaderNm40 = strData(40)
            .mstrHeaderNm41 = strData(41)
            .mstrHeaderNm42 = strData(42)
            .mstrHeaderNm43 = strData(43)
            .mstrHeaderNm44 = strData(44)
            .mstrHeaderNm45 = strData(45)
            .mstrHeaderNm46 = strData(46)
            .mstrHeaderNm47 = strData(47)
            .mstrHeaderNm48 = strData(48)
            .mstrHeaderNm49 = strData(49)
            .mstrHeaderNm50 = strData(50)
            .mstrHeaderNm51 = strData(51)
            .mstrHeaderNm52 = strData(52)
            .mstrHeaderNm53 = strData(53)
            .mstrHeaderNm54 = strData(54)
            .mstrHeaderNm55 = strData(55)
            .mstrHeaderNm56 = strData(56)
            .mstrHeaderNm57 = strData(57)
            .mstrHeaderNm58 = strData(58)
            .mstrHeaderNm59 = strData(59)

            .mstrHeaderNm60 = strData(60)
            .mstrHeaderNm61 = strData(61)
            .mstrHeaderNm62 = strData(62)
            .mstrHeaderNm63 = strData(63)
            .mstrHeaderNm64 = strData(64)
            .mstrHeaderNm65 = strData(65)
            .mstrHeaderNm66 = strData(66)
            .mstrHeaderNm67 = strData(67)
            .mstrHeaderNm68 = strData(68)
            .mstrHeaderNm69 = strData(69)
            .mstrHeaderNm70 = strData(70)
            .mstrHeaderNm71 = strData(71)
            .mstrHeaderNm72 = strData(72)
            .mstrHeaderNm73 = strData(73)
            .mstrHeaderNm74 = strData(74)
            .mstrHeaderNm75 = strData(75)
            .mstrHeaderNm76 = strData(76)
            .mstrHeaderNm77 = strData(77)
            .mstrHeaderNm78 = strData(78)
            .mstrHeaderNm79 = strData(79)

            .mstrHeaderNm80 = strData(80)
            .mstrHeaderNm81 = strData(81)
            .mstrHeaderNm82 = strData(82)
            .mstrHeaderNm83 = strData(83)
            .mstrHeaderNm84 = strData(84)
            .mstrHeaderNm85 = strData(85)
            .mstrHeaderNm86 = strData(86)
            .mstrHeaderNm87 = strData(87)
            .mstrHeaderNm88 = strData(88)
            .mstrHeaderNm89 = strData(89)
            .mstrHeaderNm90 = strData(90)
            .mstrHeaderNm91 = strData(91)
            .mstrHeaderNm92 = strData(92)
            .mstrHeaderNm93 = strData(93)
            .mstrHeaderNm94 = strData(94)
            .mstrHeaderNm95 = strData(95)
            .mstrHeaderNm96 = strData(96)
            .mstrHeaderNm97 = strData(97)
            .mstrHeaderNm98 = strData(98)
            .mstrHeaderNm99 = strData(99)

            .mstrHeaderNm100 = strData(100)
            .mstrHeaderNm101 = strData(101)
            .mstrHeaderNm102 = strData(102)
            .mstrHeaderNm103 = strData(103)
            .mstrHeaderNm104 = strData(104)
            .mstrHeaderNm105 = strData(105)
            .mstrHeaderNm106 = strData(106)
            .mstrHeaderNm107 = strData(107)
            .mstrHeaderNm108 = strData(108)
            .mstrHeaderNm109 = strData(109)
            .mstrHeaderNm110 = strData(110)
            .mstrHeaderNm111 = strData(111)
            .mstrHeaderNm112 = strData(112)
            .mstrHeaderNm113 = strData(113)
            .mstrHeaderNm114 = strData(114)
            .mstrHeaderNm115 = strData(115)

        End With
    End Sub
    ''' <summary>
    ''' Loads HAJIME into gint期首 and SIME into gint締日 for the configured company. Both are reset to
    ''' 0 first and NVL maps nulls to 0, so a missing row or null columns leave 0.
    ''' </summary>
    Private Sub SubSystem_MF_Get()
        Dim strSQL As String = ""

        gint期首 = 0
        gint締日 = 0

        strSQL = " SELECT "
        strSQL = strSQL & "  NVL(SIME       ,0   ) AS SIME "
        strSQL = strSQL & " ,NVL(HAJIME     ,0   ) AS HAJIME "

        strSQL = strSQL & " FROM SYSTM "
        strSQL = strSQL & " WHERE "
        strSQL = strSQL & "       KAISYA = " & gintIni会社
        If fncSQL_Read_Exec(strSQL) Then
            With drdMate
                If .Read Then
                    gint期首 = .Item("HAJIME")
                    gint締日 = .Item("SIME")
                End If
            End With
        End If
        ' Closed outside the If, so the reader from a query that returned no rows is released as
        ' well.
        drdMate.Close()

    End Sub
    ''' <summary>
    ''' Clears the three agency globals and asks the dialog's lookup to fill them for LngCD;
    ''' SubYOYAKU_Syori_Update reads the globals right after, and clearing first keeps a previous
    ''' row's names from remaining when the lookup does not set them.
    ''' </summary>
    Private Sub SubRYOKOU_Get(ByVal LngCD As Long)
        gstrRYOKOU_NM = ""
        gstrSITEN_NM = ""
        gstrRYOKOU_TEL = ""
        With gFrmプリント範囲
            If .FncRyokou_NST_Get(LngCD, gstrRYOKOU_NM, gstrSITEN_NM, gstrRYOKOU_TEL) Then
            Else
            End If
        End With
    End Sub
    ''' <summary>
    ''' Same pattern for the arrangement company: the name, branch and phone globals are cleared,
    ''' then passed to FncTehai_NST_Get.
    ''' </summary>
    Private Sub SubTEHAI_Get(ByVal lngCD As Long)
        gstrTEHAI_NM = ""
        gstrTEHAI_SITEN = ""
        gstrTEHAI_TEL = ""
        With gFrmプリント範囲
            If .FncTehai_NST_Get(lngCD, gstrTEHAI_NM, gstrTEHAI_SITEN, gstrTEHAI_TEL) Then
            Else
            End If
        End With
    End Sub
    ''' <summary>
    ''' Unlike the other lookups, the name comes back as the function's result and replaces the
    ''' cleared global.
    ''' </summary>
    Private Sub SubMENU_Get(ByVal intCD As Integer)
        gstrMENU_NM = ""

        With gFrmプリント範囲
            gstrMENU_NM = .FncRyouri_Nm_Get(intCD)
        End With
    End Sub
    ''' <summary>
    ''' Clears the escort name and phone globals, then passes them to FncTenjyo_NT_Get for
    ''' SubYOYAKU_Syori_Update to read.
    ''' </summary>
    Private Sub SubTENJYO_Get(ByVal LngCD As Long)
        gstrTEN_NM = ""
        gstrTEN_TEL = ""
        With gFrmプリント範囲
            If .FncTenjyo_NT_Get(LngCD, gstrTEN_NM, gstrTEN_TEL) Then
            Else
            End If
        End With
    End Sub
    ''' <summary>
    ''' Runs a query on the shared command and leaves its reader in drdMate for the caller. Returns
    ''' False when the query throws, after logging the SQL text, or when it returns no rows; in the
    ''' no-rows case the reader is still open, so callers close it.
    ''' </summary>
    Private Function fncSQL_Read_Exec(ByVal strSQL As String) As Boolean
        fncSQL_Read_Exec = True

        Try
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With
            drdMate = mcmdMate.ExecuteReader()

            ' HasRows does not consume a row, so the caller's first Read still returns the first
            ' record.
            If drdMate.HasRows = False Then
                fncSQL_Read_Exec = False
            End If

        Catch ex As Exception
            'エラーログ書込み
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL)
            fncSQL_Read_Exec = False
        End Try

    End Function
    ''' <summary>
    ''' Fills dtbTable from a query: clears it, loads every row, and returns False after logging the
    ''' SQL if executing or loading throws. The reader is closed afterwards when Load left it open,
    ''' which frees drdMate for the next query.
    ''' </summary>
    Private Function FncSQL_Read_DataTable_Exec(ByRef dtbTable As DataTable, ByVal strSQL As String) As Boolean

        FncSQL_Read_DataTable_Exec = True
        ' Cleared before the Try, so a failed query leaves an empty table instead of rows from an
        ' earlier call.
        dtbTable.Clear()
        Try
            With mcmdMate
                .CommandText = strSQL
                .Connection = mcnnMate
            End With
            drdMate = mcmdMate.ExecuteReader()

            ' OverwriteChanges loads each row as unchanged data; Load also creates the columns,
            ' since the table passed from Fncデーター取得 starts with none.
            dtbTable.Load(drdMate, LoadOption.OverwriteChanges)

        Catch ex As Exception
            'エラーログ書込み
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL)
            FncSQL_Read_DataTable_Exec = False
        End Try
        If drdMate.IsClosed = False Then
            drdMate.Close()
        End If

    End Function
    ''' <summary>
    ''' Builds the main search SQL from the dialog's boxes and runs it into dtbTable. It filters by
    ''' company, the store box, the 利用日 range, the RYOKOU and TEHAI ranges and, when item 9's flag
    ''' is 10, the statuses chosen in the status-selection dialog.
    ''' </summary>
    Private Function FncYOYAKU_Data_Get(ByRef dtbTable As DataTable) As Boolean
        Dim strSQL As String = ""
        Dim intI As Integer

        With gFrmプリント範囲
            FncYOYAKU_Data_Get = True
            dtbTable.Clear()

            strSQL = ""

            strSQL = strSQL & " SELECT " & vbCrLf
            ' NVL turns nulls into 0 or a single blank, so the loaded columns carry no DBNull for
            ' the CInt, CLng and CStr calls in SubYOYAKU_Syori and SubYOYAKU_Syori_Update.
            strSQL = strSQL & "  NVL(A.TENPO    ,0 )      AS TENPO, " & vbCrLf
            strSQL = strSQL & "  NVL(A.RYOKOU   ,0 )      AS RYOKOU, " & vbCrLf
            strSQL = strSQL & "  NVL(A.R_DATE   ,0 )      AS R_DATE, " & vbCrLf
            strSQL = strSQL & "  NVL(A.RS_TIME  ,0 )      AS RS_TIME, " & vbCrLf
            strSQL = strSQL & "  NVL(A.DANNAME1 ,' ' )    AS DANNAME1, " & vbCrLf
            strSQL = strSQL & "  NVL(A.KYAKU    ,0 )      AS KYAKU, " & vbCrLf
            strSQL = strSQL & "  NVL(B.TEN_CD   ,0 )      AS TEN_CD, " & vbCrLf
            strSQL = strSQL & "  NVL(B.KYA1_SYO_CD   ,0 ) AS KYA1_SYO_CD, " & vbCrLf
            strSQL = strSQL & "  NVL(B.BUS_CD   ,0 )      AS BUS_CD, " & vbCrLf
            strSQL = strSQL & "  NVL(A.TYPE_CD   ,0 )     AS TYPE_CD, " & vbCrLf
            strSQL = strSQL & "  NVL(A.PAT_CD   ,0 )      AS PAT_CD, " & vbCrLf
            strSQL = strSQL & "  NVL(A.STATUS   ,0 )      AS STATUS, " & vbCrLf
            strSQL = strSQL & "  NVL(A.KUBN   ,0 )        AS KUBN " & vbCrLf

            ' Comma join: the join conditions are in the WHERE clause below, so removing one of
            ' them would pair every A row with every B row.
            strSQL = strSQL & " FROM YOYAMAIN A,YOYASUB B " & vbCrLf
            strSQL = strSQL & " WHERE A.KAISYA  = " & gintIni会社 & vbCrLf
            ' Store, date, agency and arrangement values go through CInt or CLng before they are
            ' concatenated, so the boxes must hold numeric text by now; a blank box raises a
            ' conversion error before any SQL is sent.
            strSQL = strSQL & "   AND A.TENPO = " & CInt(.txt店舗From.Text) & vbCrLf
            strSQL = strSQL & "   AND A.DELDATE = 0 " & vbCrLf
            strSQL = strSQL & "   AND B.DELDATE = 0 " & vbCrLf
            strSQL = strSQL & "   AND A.KAISYA  =  B.KAISYA " & vbCrLf
            strSQL = strSQL & "   AND A.SEQ     =  B.SEQ  " & vbCrLf
            ' Restricting A.SUBNO to 1 and matching B on the same SUBNO, SEQ and company limits
            ' the join to sub-number 1 of each main record; DELDATE 0 on both sides excludes rows
            ' with a deletion date.
            strSQL = strSQL & "   AND A.SUBNO   =  1      " & vbCrLf
            strSQL = strSQL & "   AND A.SUBNO   =  B.SUBNO" & vbCrLf

            ' Removing the slashes turns the dialog's yyyy/MM/dd text into the 8-digit integer
            ' compared with R_DATE; both ends are inclusive because of BETWEEN.
            strSQL = strSQL & "   AND A.R_DATE BETWEEN " & CInt(Replace(.txt日付From.Text, "/", "")) & " AND "
            strSQL = strSQL & CInt(Replace(.txt日付To.Text, "/", "")) & vbCrLf

            strSQL = strSQL & "   AND A.RYOKOU BETWEEN " & CLng(.txt旅行From.Text) & " AND "
            strSQL = strSQL & CLng(.txt旅行To.Text) & vbCrLf

            ' The list begins with 0, which keeps IN ( ) valid when nothing is selected and also
            ' matches STATUS 0; with codes 3 and 5 selected the clause reads AND A.STATUS IN (
            ' 0,3,5 ).
            If gudt項目Data(9).mintFlag = 10 Then
                'DBで範囲指定ができないので一度配列に収める。
                subステータス_範囲()
                intI = 0
                strSQL = strSQL & " AND A.STATUS IN ( 0"
                For intI = 0 To mintSTATUS_Free_MAX - 1
                    ' Format "####0" writes each code without padding or separators, so 12 is
                    ' written as 12.
                    strSQL = strSQL & "," & Format(mintSTATUS_SET(intI), "####0")
                Next
                strSQL = strSQL & " ) " & vbCrLf
            End If

            ' TEHAI is a column of A, so the arrangement-company range filters the main record,
            ' not the sub record.
            strSQL = strSQL & "   AND A.TEHAI BETWEEN " & CLng(.txt手配From.Text) & " AND "
            strSQL = strSQL & CLng(.txt手配To.Text) & vbCrLf

        End With

        FncYOYAKU_Data_Get = FncSQL_Read_DataTable_Exec(dtbTable, strSQL)
    End Function
    ''' <summary>
    ''' Collects the codes of the checked entries in the status-selection dialog into
    ''' mintSTATUS_SET, in the dialog's order, growing the array by one slot per hit with ReDim
    ''' Preserve.
    ''' </summary>
    Private Sub subステータス_範囲()
        Dim intI As Integer
        Dim i_Mem As Integer
        Dim intCount As Integer

        ' mintStatus_Max bounds the scan of the dialog's entries; a value of 0 leaves the list
        ' empty.
        intCount = gFrmプリント範囲.gFrmステータス選択.mintStatus_Max
        i_Mem = -1

        ' ReDim to -1 leaves an empty array, so a run with nothing selected adds no codes after
        ' the leading 0 in FncYOYAKU_Data_Get.
        ReDim mintSTATUS_SET(-1)
        mintSTATUS_Free_MAX = 0
        For intI = 0 To intCount - 1
            If gFrmプリント範囲.gFrmステータス選択.mudtStatus_SET(intI).blnSEL = True Then
                i_Mem += 1
                ' mintSTATUS_Free_MAX always equals the number of selected codes, which is the
                ' loop bound used in FncYOYAKU_Data_Get.
                mintSTATUS_Free_MAX = i_Mem + 1
                ReDim Preserve mintSTATUS_SET(i_Mem)
                ' The stored value is the entry's intCd, so the SQL list carries status codes, not
                ' positions in the dialog.
                mintSTATUS_SET(i_Mem) = gFrmプリント範囲.gFrmステータス選択.mudtStatus_SET(intI).intCd
            End If
        Next intI
    End Sub
    ''' <summary>
    ''' Feeds each fetched row to SubYOYAKU_Syori together with its zero-based index; the function's
    ''' result is set to True and not changed afterwards.
    ''' </summary>
    Private Function FncdtbTable_To_dtbMain(ByVal dtbTable As DataTable) As Boolean
        Dim intI As Integer

        FncdtbTable_To_dtbMain = True

        For intI = 0 To dtbTable.Rows.Count - 1
            Call SubYOYAKU_Syori(dtbTable.Rows(intI), intI)
        Next
    End Function
    ''' <summary>
    ''' Merges one fetched row into gdtbMain through the five-column key built in
    ''' subMainDataTable_Set. SEQ is the row index plus one (index 0 gives SEQ 1), so within one
    ''' search every key differs and each fetched row becomes its own row; a key that already
    ''' existed would only have its display columns rewritten.
    ''' </summary>
    Private Sub SubYOYAKU_Syori(ByVal dRow As DataRow, ByVal intSeq As Integer)
        Dim Findrow As DataRow
        Dim objKey(4) As Object

        intSeq += 1
        objKey(0) = intSeq
        objKey(1) = CInt(dRow.Item("TENPO"))
        objKey(2) = CLng(dRow.Item("RYOKOU"))
        objKey(3) = CInt(dRow.Item("R_DATE"))
        objKey(4) = CInt(dRow.Item("RS_TIME"))
        Findrow = gdtbMain.Rows.Find(objKey)

        ' A new row gets its key columns first, then its display columns from
        ' SubYOYAKU_Syori_Update, and is added to the table only after that.
        If Findrow Is Nothing Then  '該当が無ければ、追加
            Findrow = gdtbMain.NewRow()
            Findrow.Item("SEQ") = intSeq
            Findrow.Item("TENPO") = CInt(dRow.Item("TENPO"))
            Findrow.Item("RYOKOU") = CLng(dRow.Item("RYOKOU"))
            Findrow.Item("R_DATE") = CInt(dRow.Item("R_DATE"))
            Findrow.Item("RS_TIME") = CInt(dRow.Item("RS_TIME"))

            Call SubYOYAKU_Syori_Update(dRow, Findrow)

            gdtbMain.Rows.Add(Findrow)
        Else
            Call SubYOYAKU_Syori_Update(dRow, Findrow)
        End If
    End Sub
    ''' <summary>
    ''' Fills the display columns of Findrow. R_DATE is formatted with 0000/00/00 and parsed back to
    ''' a Date, so an 8-digit value becomes yyyy/MM/dd text; Weekday and WeekdayName with True then
    ''' give the abbreviated day name in the current culture. An R_DATE of 0, which NVL gives for
    ''' null, does not form a valid date, and Date.Parse throws.
    ''' </summary>
    Private Sub SubYOYAKU_Syori_Update(ByVal dRow As DataRow, ByRef Findrow As DataRow)
        Findrow.Item("YOUBI") = WeekdayName(Weekday(Date.Parse(Format(CInt(dRow.Item("R_DATE")), "0000/00/00"))), True)

        Findrow.Item("DANNAME1") = CStr(dRow.Item("DANNAME1"))

        ' Each lookup helper writes shared globals, so a column has to be read right after its own
        ' helper runs and before the next helper overwrites anything.
        Call SubRYOKOU_Get(dRow.Item("RYOKOU"))
        Findrow.Item("RYOKOU_NM") = gstrRYOKOU_NM
        Findrow.Item("SITEN_NM") = gstrSITEN_NM

        Findrow.Item("KYAKU") = CInt(dRow.Item("KYAKU"))
        Call SubTENJYO_Get(dRow.Item("TEN_CD"))
        Findrow.Item("TEN_TEL") = gstrTEN_TEL
        Findrow.Item("TEN_NM") = gstrTEN_NM

        Call SubMENU_Get(dRow.Item("KYA1_SYO_CD"))
        Findrow.Item("SYO1_NM") = gstrMENU_NM


        Findrow.Item("BUS_NM") = gFncBUS_NM_Get(dRow.Item("BUS_CD"))

        ' Type, pattern, status and 区分 names come from gFncSname_NM_Get, each column with its own
        ' fixed first argument and the row's code as the second.
        Findrow.Item("TYPE_NM") = gFncSname_NM_Get(501, dRow.Item("TYPE_CD"))
        Findrow.Item("PAT_NM") = gFncSname_NM_Get(502, dRow.Item("PAT_CD"))
        Findrow.Item("STATUS_NM") = gFncSname_NM_Get(505, dRow.Item("STATUS"))
        Findrow.Item("KUBN_NM") = gFncSname_NM_Get(508, dRow.Item("KUBN"))

    End Sub
    ''' <summary>
    ''' Runs one full search: shows progress and message 37, snapshots the radio and checkbox
    ''' choices, clears gdtbMain, fills it from FncYOYAKU_Data_Get, then rebuilds it sorted by
    ''' R_DATE and RS_TIME. The function's own result serves as the stage flag, so a failed stage
    ''' skips the rest and returns False. It also returns False, with message 15, when the search
    ''' gives no rows, which keeps callers from printing or writing files.
    ''' </summary>
    Private Function Fncデーター取得() As Boolean
        Dim dtbTable As DataTable
        Dim dtbMain As DataTable
        Dim strSort As String
        Dim dtvView As DataView
        Dim dtrtarget As DataRowView

        Fncデーター取得 = True
        strSort = "R_DATE , RS_TIME "
        dtbTable = New DataTable

        With gFrmプリント範囲

            ' Progress sets Pbar(0) to 6 and steps Pbar(1) through 1, 3 and 5 as stages finish;
            ' the bar is cleared again at the end or when there are no rows.
            .CntFP.mcntFPintPbar(0) = 6
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            With gobjCommDB
                ' When FncGET_MSG fails the message line is still redrawn, showing the empty text
                ' left by gFrmプリント範囲_Out.
                If .FncGET_MSG(37, 37) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            End With
            ' The snapshot is taken before every search, so the radio and checkbox globals reflect
            ' the dialog at the moment the key was pressed.
            Call SubRBox_CBox_Set()
            'データーテーブルの初期化　＆　元データーテーブルのクリア
            Call gdtbMain.Clear()


            '検索 主処理
            If Fncデーター取得 Then
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
                dtbTable.Clear()
                ' A failed query returns False and skips the merge; a query with no rows still
                ' returns True here, and the empty case is caught afterwards through the row
                ' count.
                Fncデーター取得 = FncYOYAKU_Data_Get(dtbTable)
                If Fncデーター取得 Then
                    Fncデーター取得 = FncdtbTable_To_dtbMain(dtbTable)
                End If
            End If

            If Fncデーター取得 Then
                .CntFP.mcntFPintPbar(1) = 5
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
                ' Sorting goes through DefaultView and ImportRow into a schema clone, which also
                ' carries the primary key; once the clone replaces gdtbMain, its Rows are in
                ' R_DATE, RS_TIME order, and fncCSV_Write_Item writes them in that order.
                dtvView = gdtbMain.DefaultView
                dtbMain = gdtbMain.Clone

                dtvView.Sort = strSort

                For Each dtrtarget In dtvView
                    dtbMain.ImportRow(dtrtarget.Row)
                Next

                'データーテーブルの初期化　＆　元データーテーブルのクリア
                Call gdtbMain.Clear()
                ' gdtbMain now refers to the new table object, and the table built in Shown is
                ' left cleared.
                gdtbMain = dtbMain
            End If

            If Fncデーター取得 Then
                .CntFP.mcntFPintPbar(0) = 0
                .CntFP.cntsubFP_Disp(6)
                .CntFP.mcntFPstrMsg = ""
                .CntFP.cntsubFP_Disp(5)
                mdecRec_Cnt = gdtbMain.Rows.Count
                ' An empty result becomes a failure after the bar and message are reset; message
                ' 15 is shown and focus returns to the store box so the conditions can be changed.
                If mdecRec_Cnt = 0 Then
                    Fncデーター取得 = False
                    With gobjCommDB
                        If .FncGET_MSG(15, 15) Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    .txt店舗From.Focus()
                    .CntFP.mcntFPintPbar(1) = 0
                    .CntFP.cntsubFP_Disp(6)
                End If
            End If

        End With
    End Function
    ''' <summary>
    ''' Copies the dialog's radio and checkbox state into globals before each search. Types start at
    ''' 0 and flags at False, and a group is read only when its definition flag (field 1) is 1. With
    ''' the literal definitions every group flag is 0, so all the globals keep these reset values.
    ''' </summary>
    Private Sub SubRBox_CBox_Set()
        gintRbn1_Type = 0
        gintRbn2_Type = 0
        gintRbn3_Type = 0
        gblnChk1_Flag1 = False
        gblnChk1_Flag2 = False
        gblnChk1_Flag3 = False
        gblnChk1_Flag4 = False
        gblnChk1_Flag5 = False
        gblnChk1_Flag6 = False
        gblnChk1_Flag7 = False
        gblnChk1_Flag8 = False

        gblnChk2_Flag1 = False
        gblnChk2_Flag2 = False
        gblnChk2_Flag3 = False
        gblnChk2_Flag4 = False
        gblnChk2_Flag5 = False
        gblnChk2_Flag6 = False
        gblnChk2_Flag7 = False
        gblnChk2_Flag8 = False
        With gFrmプリント範囲
            If .gudtラジオボックス項目Data(1).mintFlag = 1 Then
                ' Radio buttons in one group are exclusive, so the first checked one gives a type
                ' from 1 to 8, and none checked leaves 0.
                If .rbn1_1.Checked = True Then
                    gintRbn1_Type = 1
                ElseIf .rbn1_2.Checked = True Then
                    gintRbn1_Type = 2
                ElseIf .rbn1_3.Checked = True Then
                    gintRbn1_Type = 3
                ElseIf .rbn1_4.Checked = True Then
                    gintRbn1_Type = 4
                ElseIf .rbn1_5.Checked = True Then
                    gintRbn1_Type = 5
                ElseIf .rbn1_6.Checked = True Then
                    gintRbn1_Type = 6
                ElseIf .rbn1_7.Checked = True Then
                    gintRbn1_Type = 7
                ElseIf .rbn1_8.Checked = True Then
                    gintRbn1_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(2).mintFlag = 1 Then
                If .rbn2_1.Checked = True Then
                    gintRbn2_Type = 1
                ElseIf .rbn2_2.Checked = True Then
                    gintRbn2_Type = 2
                ElseIf .rbn2_3.Checked = True Then
                    gintRbn2_Type = 3
                ElseIf .rbn2_4.Checked = True Then
                    gintRbn2_Type = 4
                ElseIf .rbn2_5.Checked = True Then
                    gintRbn2_Type = 5
                ElseIf .rbn2_6.Checked = True Then
                    gintRbn2_Type = 6
                ElseIf .rbn2_7.Checked = True Then
                    gintRbn2_Type = 7
                ElseIf .rbn2_8.Checked = True Then
                    gintRbn2_Type = 8
                End If
            End If
            If .gudtラジオボックス項目Data(3).mintFlag = 1 Then
                If .rbn3_1.Checked = True Then
                    gintRbn3_Type = 1
                ElseIf .rbn3_2.Checked = True Then
                    gintRbn3_Type = 2
                ElseIf .rbn3_3.Checked = True Then
                    gintRbn3_Type = 3
                ElseIf .rbn3_4.Checked = True Then
                    gintRbn3_Type = 4
                ElseIf .rbn3_5.Checked = True Then
                    gintRbn3_Type = 5
                ElseIf .rbn3_6.Checked = True Then
                    gintRbn3_Type = 6
                ElseIf .rbn3_7.Checked = True Then
                    gintRbn3_Type = 7
                ElseIf .rbn3_8.Checked = True Then
                    gintRbn3_Type = 8
                End If
            End If


            If .gudtチェックボックス項目Data(1).mintFlag = 1 Then
                ' Because the group is tested as an ElseIf chain, the first checked box stops the
                ' tests, so at most one flag per checkbox group becomes True.
                If .chk1_1.Checked = True Then
                    gblnChk1_Flag1 = True
                ElseIf .chk1_2.Checked = True Then
                    gblnChk1_Flag2 = True
                ElseIf .chk1_3.Checked = True Then
                    gblnChk1_Flag3 = True
                ElseIf .chk1_4.Checked = True Then
                    gblnChk1_Flag4 = True
                ElseIf .chk1_5.Checked = True Then
                    gblnChk1_Flag5 = True
                ElseIf .chk1_6.Checked = True Then
                    gblnChk1_Flag6 = True
                ElseIf .chk1_7.Checked = True Then
                    gblnChk1_Flag7 = True
                ElseIf .chk1_8.Checked = True Then
                    gblnChk1_Flag8 = True
                End If
            End If

            If .gudtチェックボックス項目Data(2).mintFlag = 1 Then
                If .chk2_1.Checked = True Then
                    gblnChk2_Flag1 = True
                ElseIf .chk2_2.Checked = True Then
                    gblnChk2_Flag2 = True
                ElseIf .chk2_3.Checked = True Then
                    gblnChk2_Flag3 = True
                ElseIf .chk2_4.Checked = True Then
                    gblnChk2_Flag4 = True
                ElseIf .chk2_5.Checked = True Then
                    gblnChk2_Flag5 = True
                ElseIf .chk2_6.Checked = True Then
                    gblnChk2_Flag6 = True
                ElseIf .chk2_7.Checked = True Then
                    gblnChk2_Flag7 = True
                ElseIf .chk2_8.Checked = True Then
                    gblnChk2_Flag8 = True
                End If
            End If

        End With
    End Sub

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)
        Select Case e
        End Select
    End Sub

    ''' <summary>
    ''' Raised by the dialog when it appears: shows the operator name in header slot 9, restores the
    ''' title in slot 0, writes today into both 利用日 boxes and puts focus on the store box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()
        Dim intCRT_Date As Integer
        ' Today is taken from the local clock as a yyyyMMdd integer, unlike the start date in
        ' Load, which comes from the database.
        intCRT_Date = CInt(Format(Now, "yyyyMMdd"))

        With gFrmプリント範囲
            ' Item 11's flag is set to 1 around the name lookup, then put back to its first value.
            Dim intFlag As Integer = .gudt項目Data(11).mintFlag
            .gudt項目Data(11).mintFlag = 1              '担当者　
            .CntHP.mcntHP_NAME(9) = .fncTanto_Nm_Get(glngIni担当者)          '担当者名
            .gudt項目Data(11).mintFlag = intFlag

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            'フォーカス
            .txt日付From.Text = Format(intCRT_Date, "0000/00/00")
            .txt日付To.Text = Format(intCRT_Date, "0000/00/00")

            Call .txt店舗From.Focus()
        End With 'プリント範囲予約
    End Sub
    Public Sub gFrmプリント範囲_Disp_New_Go()

    End Sub
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲
            Select Case e
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Returns early once FormClosed has set the dialog global to Nothing; otherwise the cancel
    ''' flag decides whether the per-item checks run.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)

        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If

        With gFrmプリント範囲

            If .mblnChk_Cancel = True Then
            Else
                Select Case e

                End Select
            End If
            ' The cancel flag is reset after every lost-focus event, whatever its value was, so a
            ' cancel affects only the next one.
            .mblnChk_Cancel = False

        End With   'プリント範囲予約
    End Sub
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1
            Case 2
            Case 3
            Case 4
            Case 5

        End Select
    End Sub
    ''' <summary>
    ''' A repeated event id is ignored, so only a change of focused item reaches the Select and
    ''' updates mintBakGot_e.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)
        If mintBakGot_e = e Then
        Else
            mintBakGot_e = e
            With gFrmプリント範囲
                Select Case e
                    Case 103
                End Select
            End With 'プリント範囲予約

        End If
    End Sub
    ''' <summary>
    ''' Sets the title, folder, file name and filter for the shared file chooser, runs
    ''' pfcCSV_Write_Main and acts on mintCSV_Write_Status, following the comments on each case: 0
    ''' writes the head and data lines with messages 26 and 27, while 1, 2 and any other value only
    ''' show message 21, 22 or 20.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()

        ' Full-width and half-width spaces are both removed, so the padded title yields a compact
        ' dialog title and a file name of the form 旅行手配別予約実績一覧_, the program id and .csv.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        ' A setting of 1 starts in the folder used last time; any other value uses the configured
        ' CSV folder.
        If gintIniCSV_WRITE_Last = 1 Then '=1  今回 =0初期設定
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        '２　作成ファイル(フルパス）ファイル名選択
        '４　ＣＳＶ書き込み処理(ファイル名選択 head＆項目・・・・ 
        gobjCommDB.pfcCSV_Write_Main()
        Select Case gobjCommDB.mintCSV_Write_Status
            Case 0  '「ＮＯ」以外が選択された。ファイル名を抽出した。
                With gobjCommDB
                    If .FncGET_MSG(26, 26) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                gFrmプリント範囲.CntFP.Refresh()

                ' The data lines are written only after a successful head, and message 27 and the
                ' path update need both parts to succeed.
                If fncCSV_Write_Head() Then
                    If fncCSV_Write_Item() Then

                        With gobjCommDB
                            If .FncGET_MSG(27, 27) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        ' Only a completely written file updates the last path, which FormClosed
                        ' then stores in Xml初期設定.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1  '「ＮＯ」が選択された。
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2 '選択していない。
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Writes the first line, the compact title with the program id in brackets and its own vbCrLf,
    ''' passing False as the second argument, then the column-name line through fncCSV_Write_Title;
    ''' returns True only when both writes succeed and shows message 20 when the first one fails.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strWork As String

        strWork = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strWork) Then
            ''２行目 項目
            If fncCSV_Write_Title() Then
                fncCSV_Write_Head = True
            Else
                fncCSV_Write_Head = False
            End If
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function
    ''' <summary>
    ''' Joins names 1 to 39 of the header set, each followed by a comma, so the line ends with a
    ''' comma; it is written with True and message 20 is shown on failure.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean

        Dim strWork As String = ""
        ' Index 3 is header set C (the CSV one loaded in subXml_to_項目Data). Its first 16 names
        ' match the 16 columns written per row in fncCSV_Write_Item, and names 17 to 39 produce
        ' empty trailing columns.
        Dim intCol As Integer = 3

        With gudt帳票ヘッダー項目Data(intCol)

            strWork = strWork & .mstrHeaderNm1 & "," '店舗
            strWork = strWork & .mstrHeaderNm2 & "," '利用日
            strWork = strWork & .mstrHeaderNm3 & "," '曜日
            strWork = strWork & .mstrHeaderNm4 & "," '時間
            strWork = strWork & .mstrHeaderNm5 & "," '団体名１
            strWork = strWork & .mstrHeaderNm6 & "," '旅行会社名
            strWork = strWork & .mstrHeaderNm7 & "," '支店名
            strWork = strWork & .mstrHeaderNm8 & "," '人数
            strWork = strWork & .mstrHeaderNm9 & "," '添乗員携帯
            strWork = strWork & .mstrHeaderNm10 & "," '添乗名
            strWork = strWork & .mstrHeaderNm11 & "," '料理１名
            strWork = strWork & .mstrHeaderNm12 & "," 'ﾊﾞｽ名
            strWork = strWork & .mstrHeaderNm13 & "," 'ﾀｲﾌﾟ
            strWork = strWork & .mstrHeaderNm14 & "," 'ﾊﾟﾀｰﾝ
            strWork = strWork & .mstrHeaderNm15 & "," 'ｽﾃｰﾀｽ
            strWork = strWork & .mstrHeaderNm16 & "," '予約区分
            strWork = strWork & .mstrHeaderNm17 & ","
            strWork = strWork & .mstrHeaderNm18 & ","
            strWork = strWork & .mstrHeaderNm19 & ","

            strWork = strWork & .mstrHeaderNm20 & ","
            strWork = strWork & .mstrHeaderNm21 & ","
            strWork = strWork & .mstrHeaderNm22 & ","
            strWork = strWork & .mstrHeaderNm23 & ","
            strWork = strWork & .mstrHeaderNm24 & ","
            strWork = strWork & .mstrHeaderNm25 & ","
            strWork = strWork & .mstrHeaderNm26 & ","
            strWork = strWork & .mstrHeaderNm27 & ","
            strWork = strWork & .mstrHeaderNm28 & ","
            strWork = strWork & .mstrHeaderNm29 & ","
            strWork = strWork & .mstrHeaderNm30 & ","
            strWork = strWork & .mstrHeaderNm31 & ","
            strWork = strWork & .mstrHeaderNm32 & ","
            strWork = strWork & .mstrHeaderNm33 & ","
            strWork = strWork & .mstrHeaderNm34 & ","
            strWork = strWork & .mstrHeaderNm35 & ","
            strWork = strWork & .mstrHeaderNm36 & ","
            strWork = strWork & .mstrHeaderNm37 & ","
            strWork = strWork & .mstrHeaderNm38 & ","
            strWork = strWork & .mstrHeaderNm39 & ","
        End With
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork) Then
            Return True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes one CSV line per gdtbMain row in its current sorted order, 16 values each followed by
    ''' a comma. It stops at the first failed write with message 20 and returns False; otherwise it
    ''' returns True, also for an empty table, though Fncデーター取得 already rejects empty results before
    ''' this runs.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        fncCSV_Write_Item = True
        Dim dtrTarget As DataRow
        Dim strWork As String
        Dim i_Cnt As Integer = 0
        Dim i_mem As Integer = gdtbMain.Rows.Count - 1

        With gFrmプリント範囲
            '変数設定
            For i_Cnt = 0 To i_mem
                dtrTarget = gdtbMain.Rows(i_Cnt)
                ' The date prints through 0000年00月00日, so an 8-digit R_DATE gets year, month and
                ' day suffixes; the time is RS_TIME \ 100 formatted 00:00, so 93000 becomes 930
                ' and prints as 09:30; the head count uses #0, so 0 still prints as 0.
                strWork = ""
                '店舗
                strWork = strWork & gFncTenpo_NM_Get(dtrTarget.Item("TENPO")) & ","
                '利用日
                strWork = strWork & Format(CInt(dtrTarget.Item("R_DATE")), "0000年00月00日") & ","
                '曜日
                strWork = strWork & CStr(dtrTarget.Item("YOUBI")) & ","
                '時間
                strWork = strWork & Format(CInt(dtrTarget.Item("RS_TIME")) \ 100, "00:00") & ","
                '団体名１
                strWork = strWork & CStr(dtrTarget.Item("DANNAME1")) & ","
                '旅行会社名
                strWork = strWork & CStr(dtrTarget.Item("RYOKOU_NM")) & ","
                '支店名
                strWork = strWork & CStr(dtrTarget.Item("SITEN_NM")) & ","
                '人数
                strWork = strWork & Format(CInt(dtrTarget.Item("KYAKU")), "#0") & ","

                '添乗員携帯
                strWork = strWork & CStr(dtrTarget.Item("TEN_TEL")) & ","
                '添乗人名
                strWork = strWork & CStr(dtrTarget.Item("TEN_NM")) & ","
                '料理名
                strWork = strWork & CStr(dtrTarget.Item("SYO1_NM")) & ","
                'ﾊﾞｽ区分名
                strWork = strWork & CStr(dtrTarget.Item("BUS_NM")) & ","

                'タイプ名
                strWork = strWork & CStr(dtrTarget.Item("TYPE_NM")) & ","
                'パターン名
                strWork = strWork & CStr(dtrTarget.Item("PAT_NM")) & ","
                'ステータス名
                strWork = strWork & CStr(dtrTarget.Item("STATUS_NM")) & ","
                '予約区分
                strWork = strWork & CStr(dtrTarget.Item("KUBN_NM")) & ","

                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWork) Then
                Else
                    With gobjCommDB
                        If .FncGET_MSG(20, 20) Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    Return False
                End If
            Next i_Cnt
        End With

    End Function
    ''' <summary>
    ''' Defines gdtbMain: a primary key over SEQ, TENPO, RYOKOU, R_DATE and RS_TIME used by
    ''' Rows.Find in SubYOYAKU_Syori, followed by the display columns. String columns default to one
    ''' space and numeric ones to 0, so a new row has a value in every column before
    ''' SubYOYAKU_Syori_Update fills it.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        Dim colKey(4) As DataColumn

        gdtbMain.Clear()
        colKey(0) = gdtbMain.Columns.Add("SEQ", GetType(System.Int32))
        gdtbMain.Columns.Item("SEQ").DefaultValue = 0

        colKey(1) = gdtbMain.Columns.Add("TENPO", GetType(System.Int32))
        gdtbMain.Columns.Item("TENPO").DefaultValue = 0

        colKey(2) = gdtbMain.Columns.Add("RYOKOU", GetType(System.Int64))
        gdtbMain.Columns.Item("RYOKOU").DefaultValue = 0

        colKey(3) = gdtbMain.Columns.Add("R_DATE", GetType(System.Int32))
        gdtbMain.Columns.Item("R_DATE").DefaultValue = 0

        colKey(4) = gdtbMain.Columns.Add("RS_TIME", GetType(System.Int32))
        gdtbMain.Columns.Item("RS_TIME").DefaultValue = 0

        ' PrimaryKey is assigned only after all five key columns exist; because SEQ is part of it,
        ' two fetched rows with the same store, agency, date and time still become separate rows.
        gdtbMain.PrimaryKey = colKey

        gdtbMain.Columns.Add("YOUBI", GetType(System.String))
        gdtbMain.Columns.Item("YOUBI").DefaultValue = " "

        gdtbMain.Columns.Add("DANNAME1", GetType(System.String))
        gdtbMain.Columns.Item("DANNAME1").DefaultValue = " "

        gdtbMain.Columns.Add("RYOKOU_NM", GetType(System.String))
        gdtbMain.Columns.Item("RYOKOU_NM").DefaultValue = " "

        gdtbMain.Columns.Add("SITEN_NM", GetType(System.String))
        gdtbMain.Columns.Item("SITEN_NM").DefaultValue = " "

        gdtbMain.Columns.Add("KYAKU", GetType(System.Int32))
        gdtbMain.Columns.Item("KYAKU").DefaultValue = 0

        gdtbMain.Columns.Add("TEN_TEL", GetType(System.String))
        gdtbMain.Columns.Item("TEN_TEL").DefaultValue = " "

        gdtbMain.Columns.Add("TEN_NM", GetType(System.String))
        gdtbMain.Columns.Item("TEN_NM").DefaultValue = " "

        gdtbMain.Columns.Add("SYO1_NM", GetType(System.String))
        gdtbMain.Columns.Item("SYO1_NM").DefaultValue = " "

        gdtbMain.Columns.Add("BUS_NM", GetType(System.String))
        gdtbMain.Columns.Item("BUS_NM").DefaultValue = " "

        gdtbMain.Columns.Add("TYPE_NM", GetType(System.String))
        gdtbMain.Columns.Item("TYPE_NM").DefaultValue = " "

        gdtbMain.Columns.Add("PAT_NM", GetType(System.String))
        gdtbMain.Columns.Item("PAT_NM").DefaultValue = " "

        gdtbMain.Columns.Add("STATUS_NM", GetType(System.String))
        gdtbMain.Columns.Item("STATUS_NM").DefaultValue = " "

        gdtbMain.Columns.Add("KUBN_NM", GetType(System.String))
        gdtbMain.Columns.Item("KUBN_NM").DefaultValue = " "

    End Sub
    ''' <summary>
    ''' Defines gdtbSNAME with a primary key of MAIN plus SUB and a name column that defaults to an
    ''' empty string; only the schema is built here.
    ''' </summary>
    Private Sub subSNAMEDataTable_Set()
        Dim colKey(1) As DataColumn

        gdtbSNAME.Clear()
        colKey(0) = gdtbSNAME.Columns.Add("MAIN", GetType(System.Int32))
        gdtbSNAME.Columns.Item("MAIN").DefaultValue = 0

        colKey(1) = gdtbSNAME.Columns.Add("SUB", GetType(System.Int64))
        gdtbSNAME.Columns.Item("SUB").DefaultValue = 0

        gdtbSNAME.PrimaryKey = colKey

        gdtbSNAME.Columns.Add("NM", GetType(System.String))
        gdtbSNAME.Columns.Item("NM").DefaultValue = ""

    End Sub
    ''' <summary>
    ''' Receives the function-key number from the dialog and first clears the progress bar and
    ''' message. Key 1 closes the dialog and this form; 5, 6 and 7 check conditions, search, set
    ''' gintPrintType to 1, 2 or 3 and show mFrmRptPrint modally; 8 searches and writes a CSV. Other
    ''' key numbers do nothing here.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        ' One report form is created per call; at most one branch shows and disposes it.
        Dim FrmRptPrint As New mFrmRptPrint
        Dim intRtn As Integer

        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(0) = 0
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e   '選択した情報をプリントする
                Case 1  '終　了
                    ' Closing the dialog ends its ShowDialog in Shown, where the code after the
                    ' call runs.
                    .Close()
                    Me.Close()              '現在のフォームを閉じる
                Case 5  '表　示
                    If fnc実行条件チェック() Then
                        If Fncデーター取得() Then
                            gintPrintType = 1
                            FrmRptPrint.ShowDialog()
                            FrmRptPrint.Dispose()
                            FrmRptPrint = Nothing
                        End If
                    End If
                Case 6  '即印字

                    If fnc実行条件チェック() Then
                        If Fncデーター取得() Then
                            gintPrintType = 2
                            With gobjCommDB
                                If .FncGET_MSG(24, 24) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()

                            FrmRptPrint.ShowDialog()
                            FrmRptPrint.Dispose()
                            FrmRptPrint = Nothing
                            'プリント終了メッセージの出力
                            With gobjCommDB
                                If .FncGET_MSG(25, 25) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                Case 7  'PDF

                    '５　実行可能なチェック
                    If fnc実行条件チェック() Then
                        If Fncデーター取得() Then
                            '２　作成ファイル(フルパス）ファイル名選択
                            intRtn = subPDFFile_Out()
                            ' Only status 0, a chosen file name, goes on to produce the PDF;
                            ' subPDFFile_Out has already shown the message for the other outcomes.
                            If intRtn = 0 Then
                                '        作成中メッセージの出力
                                With gobjCommDB
                                    If .FncGET_MSG(28, 28) Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If
                                End With
                                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                                gFrmプリント範囲.CntFP.Refresh()
                                ' gintPrintType is set before the report form opens: 3 for PDF
                                ' here, after 1 for display and 2 for direct print in the branches
                                ' above.
                                gintPrintType = 3

                                FrmRptPrint.ShowDialog()
                                FrmRptPrint.Dispose()
                                FrmRptPrint = Nothing

                                'プリント終了メッセージの出力
                                With gobjCommDB
                                    If .FncGET_MSG(29, 29) Then
                                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                    End If
                                End With
                                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                                gFrmプリント範囲.CntFP.Refresh()
                            End If
                        Else
                            'データ★なし
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
                Case 8  'CSV
                    '５　実行可能なチェック
                    If fnc実行条件チェック() Then
                        If Fncデーター取得() Then
                            '２　作成ファイル(フルパス）ファイル名選択
                            Call subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Blocks every output while the dialog reports an input error through mblnERR_On, showing
    ''' message 17 on the panel; otherwise it returns True.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲

            If .mblnERR_On Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

        End With
    End Function
    ''' <summary>
    ''' Reuses gobjCommDB's file-chooser fields and pfcCSV_Write_Main to pick a PDF name, starting
    ''' in the configured PDF folder, and shows a message for the outcome. Case 2 shows message 23
    ''' here where the CSV path shows 22, and case 0 shows message 29.
    ''' </summary>
    Private Function subPDFFile_Out() As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"
        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"
        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        '２　作成ファイル(フルパス）ファイル名選択
        gobjCommDB.pfcCSV_Write_Main()
        Select Case gobjCommDB.mintCSV_Write_Status
            Case 0  '「ＮＯ」以外が選択された。ファイル名を抽出した。
                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 1  '「ＮＯ」が選択された。
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2 '選択していない。
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select

        ' The raw status is returned after the messages, so gFrmプリント範囲_Out continues only on the
        ' same value 0 that the Select treated as a chosen file.
        subPDFFile_Out = gobjCommDB.mintCSV_Write_Status

    End Function


    ''' <summary>
    ''' Definition record: every field is one string, either a comma-separated definition for an
    ''' item, a checkbox or radio group or a header set, or the printer name. The layout of each
    ''' definition string is fixed by the converter that reads it, and index 0 of every split is
    ''' ignored.
    ''' </summary>
    Structure XmlData
        '初期処理　使用XML    帳票名H7816RS
        Public Xml名称 As String
        ' ---- タイトル
        Public Xmlタイトル As String
        ' ---- 店舗
        Public Xml店舗 As String
        ' ---- 年月
        Public Xml年月 As String
        ' ---- 日付
        Public Xml日付 As String
        ' ---- 範囲指定
        Public Xml旅行 As String

        ''' <summary>
        ''' 数字１ and 文字１ become items 5 and 6; only item 6 keeps its range bounds as text.
        ''' </summary>
        Public Xml数字1 As String
        Public Xml文字1 As String

        Public Xmlステータス As String
        Public Xmlタイプ As String
        Public Xmlパターン As String

        Public Xml手配 As String

        Public Xmlチェック1 As String
        Public Xmlチェック2 As String
        Public Xmlラジオ1 As String
        Public Xmlラジオ2 As String
        Public Xmlラジオ3 As String

        Public Xml帳票ヘッダーA As String
        Public Xml帳票ヘッダーB As String
        Public Xml帳票ヘッダーC As String
        Public Xml帳票ヘッダーD As String
        Public Xmlプリンター As String
    End Structure
End Class
