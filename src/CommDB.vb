'***********************************************************************************
'　共通ＤＢ処理：初期設定の読み書き、ＤＢ接続、システム日付、メッセージ、ログ、ＣＳＶ書出し
'***********************************************************************************
Public Class CommDB

    ''' <summary>
    ''' Must be set before pfc共通開始 or psb共通終了, because the settings file path is built from it.
    ''' </summary>
    Public mstrPATH As String                 'プログラムのフォルダ
    Public mcnnMate As New Oracle.DataAccess.Client.OracleConnection
    Public Xml初期設定 As New Xml初期設定Data

    Public mintSYSDATE As Integer             'yyyyMMdd
    Public mintSYSDATE_Time As Integer        'HHmmss
    Public mstrMsg_1 As String

    'ＣＳＶ(ＰＤＦ)書出し
    Public mstrCSV_Write_Title As String
    Public mstrCSV_Write_Path As String
    Public mstrCSV_Write_Name As String
    Public mstrCSV_Write_Filter As String
    Public mstrCSV_Write_Filter_Chk As String
    Public mstrCSV_Write_File_Name As String
    Public mintCSV_Write_Status As Integer    '0:選択 1:上書きしない 2:選択なし 9:エラー

    Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Built once and reused both to read and to write the settings file.
    ''' </summary>
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(Xml初期設定Data))

    Private ReadOnly Property pstr初期設定_File() As String
        Get
            ' The settings file always sits in an INI subfolder of mstrPATH.
            Return mstrPATH & "\INI\初期設定.xml"
        End Get
    End Property

    '**********************************************************************************
    '　機能：初期設定を読む
    '**********************************************************************************
    Public Function pfc共通開始(ByVal obj As Object) As Boolean
        ' The obj argument is not read. Any failure, such as a missing file or malformed XML,
        ' returns False and keeps the previous Xml初期設定, because the assignment only runs after
        ' Deserialize succeeds.
        Try
            Using sr As New System.IO.StreamReader(pstr初期設定_File)
                Xml初期設定 = CType(serializer.Deserialize(sr), Xml初期設定Data)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '**********************************************************************************
    '　機能：初期設定を書き戻す
    '**********************************************************************************
    Public Sub psb共通終了()
        ' Replaces the whole file (append is False) and writes UTF-8 without a byte order mark;
        ' unlike the reader, errors here are not caught and reach the caller.
        Using sw As New System.IO.StreamWriter(pstr初期設定_File, False, New System.Text.UTF8Encoding(False))
            serializer.Serialize(sw, Xml初期設定)
        End Using
    End Sub
    '**********************************************************************************
    '　機能：ＤＢオープン
    '**********************************************************************************
    Public Function pfcDBOpen() As Boolean
        Try
            ' Needs pfc共通開始 to have loaded the settings first; the connection string comes
            ' straight from the Xmlオラクル setting, and any open failure becomes False.
            mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
            mcnnMate.Open()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    '**********************************************************************************
    '　機能：ＤＢの日付と時刻
    '**********************************************************************************
    Public Function pfcGetSysdate() As Boolean
        ' Date and time come from the database server clock, not the local PC, as two formatted
        ' strings converted to integers.
        Dim objRow() As Object = pfcSQL_Row_Get(mcnnMate, _
            "SELECT TO_CHAR(SYSDATE,'YYYYMMDD') AS YMD, TO_CHAR(SYSDATE,'HH24MISS') AS HMS FROM DUAL")
        ' A failed query also ends here, because pfcSQL_Table_Get logs errors and returns an empty
        ' table, which pfcSQL_Row_Get turns into Nothing.
        If objRow Is Nothing Then
            Return False
        End If
        mintSYSDATE = CInt(objRow(0))
        mintSYSDATE_Time = CInt(objRow(1))
        Return True
    End Function
    '**********************************************************************************
    '　機能：メッセージ取得(MSG)。最初の番号の文を mstrMsg_1 へ
    '**********************************************************************************
    Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
        ' Only the first row, the lowest MSG_NO in the range, is kept; later messages in the range
        ' are read but not used.
        Dim objRow() As Object = pfcSQL_Row_Get(mcnnMate, _
            "SELECT MSG FROM MSG WHERE MSG_NO BETWEEN :MSG_FROM AND :MSG_TO ORDER BY MSG_NO", _
            "MSG_FROM", intFrom, "MSG_TO", intTo)
        ' Cleared before the check so a failed lookup never leaves an earlier message behind.
        mstrMsg_1 = ""
        If objRow Is Nothing Then
            Return False
        End If
        mstrMsg_1 = objRow(0)
        Return True
    End Function
    '**********************************************************************************
    '　機能：一行読み。引数は名前と値の組。無い時・エラーの時は Nothing。NULL は ""
    '**********************************************************************************
    Public Function pfcSQL_Row_Get(ByVal cnnMate As Oracle.DataAccess.Client.OracleConnection, ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As Object()
        Dim dtbTable As DataTable = pfcSQL_Table_Get(cnnMate, strSQL, objPrm)
        Dim intI As Integer

        ' No rows and a query error both come out as Nothing, so callers cannot tell them apart.
        If dtbTable.Rows.Count = 0 Then
            Return Nothing
        End If
        Dim objRow() As Object = dtbTable.Rows(0).ItemArray
        For intI = 0 To objRow.Length - 1
            ' Replacing DBNull with an empty string lets callers assign columns to String
            ' variables without null checks.
            If IsDBNull(objRow(intI)) Then
                objRow(intI) = ""
            End If
        Next
        Return objRow
    End Function
    '**********************************************************************************
    '　機能：読込み。引数は名前と値の組。エラーはログへ書き、空の表を返す
    '**********************************************************************************
    Public Function pfcSQL_Table_Get(ByVal cnnMate As Oracle.DataAccess.Client.OracleConnection, ByVal strSQL As String, ByVal ParamArray objPrm() As Object) As DataTable
        Dim cmdMate As New Oracle.DataAccess.Client.OracleCommand
        Dim dtbTable As New DataTable
        Dim intI As Integer

        cmdMate.CommandText = strSQL
        cmdMate.Connection = cnnMate
        ' Parameters are read as name/value pairs; with an odd count the last element is dropped,
        ' e.g. five elements give pairs (0,1) and (2,3) and element 4 is ignored.
        For intI = 0 To objPrm.Length - 2 Step 2
            cmdMate.Parameters.Add(New Oracle.DataAccess.Client.OracleParameter(objPrm(intI), objPrm(intI + 1)))
        Next
        ' Only execution and loading are guarded. On a query error the log gets gstrPGMID and the
        ' SQL text, not the exception message, and the caller still receives a table.
        Try
            Using drdMate As Oracle.DataAccess.Client.OracleDataReader = cmdMate.ExecuteReader()
                dtbTable.Load(drdMate)
            End Using
        Catch ex As Exception
            psbログ出力ERR(gstrPGMID, strSQL)
        End Try
        Return dtbTable
    End Function
    '**********************************************************************************
    '　機能：エラーログ。日時、プログラムＩＤ、ＳＱＬを一行で追記
    '**********************************************************************************
    Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strSQL As String)
        ' CR and LF are each replaced by a space so a multi-line statement stays on one log line;
        ' a CRLF pair therefore becomes two spaces.
        Dim strLine As String = Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strPGMID & "," & _
            Replace(Replace(strSQL, vbCr, " "), vbLf, " ")
        ' AppendAllText creates ERR.LOG when it is missing and adds to it otherwise; the folder
        ' comes from the XmlLOG_PATH setting.
        System.IO.File.AppendAllText(Xml初期設定.XmlLOG_PATH & "\ERR.LOG", strLine & vbCrLf)
    End Sub
    '**********************************************************************************
    '　機能：書出しファイル名の選択。結果は mintCSV_Write_Status と mstrCSV_Write_File_Name
    '**********************************************************************************
    Public Overridable Function pfcCSV_Write_Main() As Integer
        Dim strFile As String
        Try
            Using dlgSave As New SaveFileDialog
                dlgSave.Title = mstrCSV_Write_Title
                dlgSave.InitialDirectory = mstrCSV_Write_Path
                dlgSave.FileName = mstrCSV_Write_Name
                dlgSave.Filter = mstrCSV_Write_Filter
                ' The dialog's own overwrite prompt is off because the extension may still be
                ' appended below, which changes the name that has to be checked.
                dlgSave.OverwritePrompt = False
                ' Status 2 means the dialog was closed without choosing a file.
                If dlgSave.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 2
                    Return mintCSV_Write_Status
                End If
                strFile = dlgSave.FileName
            End Using
            ' The check ignores case: with .csv as the extension, a name ending in .CSV is kept as
            ' it is, while a bare name gets .csv added.
            If strFile.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) = False Then
                strFile = strFile & mstrCSV_Write_Filter_Chk
            End If
            ' Status 1 when the file exists and the answer is No; mstrCSV_Write_File_Name then
            ' keeps its earlier value.
            If System.IO.File.Exists(strFile) AndAlso _
                MsgBox(strFile & " は既にあります。上書きしますか？", MsgBoxStyle.YesNo, mstrCSV_Write_Title) = MsgBoxResult.No Then
                mintCSV_Write_Status = 1
                Return mintCSV_Write_Status
            End If
            mstrCSV_Write_File_Name = strFile
            ' Remembers the chosen folder so the next dialog opens there.
            mstrCSV_Write_Path = System.IO.Path.GetDirectoryName(strFile)
            mintCSV_Write_Status = 0
        Catch ex As Exception
            ' Any exception, including one from the dialog itself, is reported as status 9.
            mintCSV_Write_Status = 9
        End Try
        Return mintCSV_Write_Status
    End Function
    '**********************************************************************************
    '　機能：ＣＳＶ書込み。False:新規に作り文をそのまま書く True:一行追記(Shift_JIS)
    '**********************************************************************************
    Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
        Try
            ' Writes to the file chosen by pfcCSV_Write_Main, so that call should have returned 0
            ' first. With blnAppend False the file is replaced and the text is written without a
            ' newline, so it can hold a whole block; with True one line plus CRLF is added at the
            ' end.
            Using sw As New System.IO.StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                sw.Write(strData & IIf(blnAppend, vbCrLf, ""))
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

'***********************************************************************************
'　初期設定(INI\初期設定.xml)の内容
'***********************************************************************************
Public Class Xml初期設定Data
    ''' <summary>
    ''' XmlSerializer maps each public field to an XML element of the same name, so renaming a field
    ''' stops its value being read from existing files.
    ''' </summary>
    Public Xml会社 As String
    Public Xml店舗 As String
    Public Xml名称 As String
    Public Xml端末 As String
    Public Xml端末名称 As String
    Public Xml担当者 As String
    Public Xml複数起動 As String
    Public Xmlオラクル As String
    Public XmlCSV_READ_PATH As String
    Public XmlCSV_READ_PATHLast As String
    Public XmlCSV_READ_Last As String
    Public XmlCSV_WRITE_PATH As String
    Public XmlCSV_WRITE_PATHLast As String
    Public XmlCSV_WRITE_Last As String
    Public XmlEXCEL_PATH As String
    Public XmlPDF_PATH As String
    Public XmlLOG_PATH As String
    Public XmlLOG As String
    Public Xml端末Level As String
    Public Xml担当Level As String
    Public XmlメンテMode As String
    Public Xml実行チェック As String
    Public XmlSuperPassWord As String
    Public XmlPrintNo As String
    Public Xml検索 As String
    Public Xml処理店舗 As String
    Public Xmlプリンター As String
    Public Xml週開始曜日 As String
    Public Xml下代表示 As String
    Public XmlTotalPage As String
End Class
