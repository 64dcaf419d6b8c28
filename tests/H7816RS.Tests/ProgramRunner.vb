' Test helpers: start the program the way Main does and drive its range dialog; seed the database.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module ProgramRunner

    ' The program reads its settings beside the running executable, which under the test host is
    ' the host's folder; each run starts from the settings file the build put beside H7816RS.exe.
    Public ReadOnly IniFile As String = Application.StartupPath & "/INI/初期設定.xml"
    Private ReadOnly IniOrg As String = IO.File.ReadAllText( _
        AppDomain.CurrentDomain.BaseDirectory & "/INI/初期設定.xml")

    ''' <summary>The last report form the program opened.</summary>
    Public LastReport As mFrmRptPrint

    ''' <summary>
    ''' Runs the program with fresh globals and the first settings file. act runs once the range
    ''' dialog is shown; F1 then ends the program. A preview is closed once it has drawn its pages.
    ''' </summary>
    Public Sub Run(ByVal act As Action(Of Frmプリント範囲), Optional ByVal objCommDB As CommDB = Nothing)
        Dim exErr As Exception = Nothing
        Dim tmrReport As New Timer With {.Interval = 100}
        Dim hdlReport As EventHandler = Sub()
                                            For Each frm As Form In Application.OpenForms
                                                If TypeOf frm Is mFrmRptPrint Then
                                                    LastReport = frm
                                                    If gintPrintType = 1 AndAlso LastReport.mintPageCnt > 0 Then frm.Close()
                                                    Exit For
                                                End If
                                            Next
                                        End Sub

        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(IniFile))
        IO.File.WriteAllText(IniFile, IniOrg)
        LastReport = Nothing
        gobjCommDB = If(objCommDB, New CommDB)
        gobjSname = New Sname
        gFrmMs_Get = New FrmMs_Get
        gFrmプリント範囲 = New Frmプリント範囲
        gdtbMain = New DataTable
        gdtbSNAME = New DataTable
        Dim frmDlg As Frmプリント範囲 = gFrmプリント範囲
        AddHandler frmDlg.Shown, Sub()
                                     Try
                                         act(frmDlg)
                                     Catch ex As Exception
                                         exErr = ex
                                     End Try
                                     frmDlg.subFkey_Go(1)
                                 End Sub
        AddHandler tmrReport.Tick, hdlReport
        AddHandler Application.Idle, hdlReport
        tmrReport.Start()
        Application.Run(New mFrmH7816RS())
        RemoveHandler Application.Idle, hdlReport
        tmrReport.Dispose()
        If exErr IsNot Nothing Then
            Throw New Exception(exErr.ToString())
        End If
    End Sub

    ''' <summary>The save dialog's outcome when a file is chosen, set as pfcCSV_Write_Main sets it.</summary>
    Friend Class FileChosen
        Inherits CommDB
        Public mstrChosen As String
        Public Overrides Function pfcCSV_Write_Main() As Integer
            mstrCSV_Write_File_Name = mstrChosen
            mstrCSV_Write_Path = IO.Path.GetDirectoryName(mstrChosen)
            mintCSV_Write_Status = 0
            Return 0
        End Function
    End Class

    ''' <summary>Runs each statement on its own connection to the test database.</summary>
    Public Sub DbExec(ByVal ParamArray strSQL() As String)
        Dim cnnTest As New Oracle.DataAccess.Client.OracleConnection
        cnnTest.ConnectionString = "Data Source=127.0.0.1;Database=h7816rs;User Id=h7816rs;Password=h7816rs"
        cnnTest.Open()
        For Each strOne As String In strSQL
            Dim cmdTest As New Oracle.DataAccess.Client.OracleCommand
            cmdTest.CommandText = strOne
            cmdTest.Connection = cnnTest
            cmdTest.ExecuteReader().Close()
        Next
        cnnTest.Close()
    End Sub

    ''' <summary>
    ''' Masters for company 1 and bookings on today's date: (agency, status, time) for each, all
    ''' with guide 7, dish 3, bus 2, type 1, pattern 1, kind 1.
    ''' </summary>
    Public Sub Seed(ByVal ParamArray intBooking()() As Integer)
        Dim lstSQL As New List(Of String)
        Dim intI As Integer
        For Each strTable As String In New String() {"SYSTM", "TENPO", "RYOKOU", "TEHAI", "TENJYO", "RYOURI", "BUS", "TANTO", "SNAME", "YOYAMAIN", "YOYASUB"}
            lstSQL.Add("DELETE FROM " & strTable)
        Next
        lstSQL.AddRange(New String() {
            "INSERT INTO SYSTM VALUES (1, 20, 4)",
            "INSERT INTO TENPO VALUES (1, 1, '本店')",
            "INSERT INTO RYOKOU VALUES (1, 100, 'ＡＢＣ旅行', '東京支店', '03-1111-2222')",
            "INSERT INTO RYOKOU VALUES (1, 200, 'ＸＹＺツアー', '大阪支店', '06-3333-4444')",
            "INSERT INTO TEHAI VALUES (1, 10, '手配センター', '本社', '03-5555-6666')",
            "INSERT INTO TENJYO VALUES (1, 7, '添乗太郎', '090-1234-5678')",
            "INSERT INTO RYOURI VALUES (1, 3, '懐石料理')",
            "INSERT INTO BUS VALUES (1, 2, '大型バス')",
            "INSERT INTO TANTO VALUES (1, 1, '山田花子')",
            "INSERT INTO SNAME VALUES (1, 501, 1, '団体')",
            "INSERT INTO SNAME VALUES (1, 502, 1, '昼食')",
            "INSERT INTO SNAME VALUES (1, 505, 1, '新規')",
            "INSERT INTO SNAME VALUES (1, 505, 2, '変更')",
            "INSERT INTO SNAME VALUES (1, 505, 3, '確認済')",
            "INSERT INTO SNAME VALUES (1, 508, 1, '通常')"})
        For intI = 0 To intBooking.Length - 1
            lstSQL.Add(String.Format("INSERT INTO YOYAMAIN VALUES (1, {0}, 1, 1, {1}, 10, {2}, {3}, '団体{0}', 20, 1, 1, {4}, 1, 0)",
                                     intI + 1, intBooking(intI)(0), Today.ToString("yyyyMMdd"), intBooking(intI)(2), intBooking(intI)(1)))
            lstSQL.Add(String.Format("INSERT INTO YOYASUB VALUES (1, {0}, 1, 7, 3, 2, 0)", intI + 1))
        Next
        DbExec(lstSQL.ToArray())
    End Sub
End Module
