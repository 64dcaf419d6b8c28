' The start, the settings written back at F1, the error log and the SNAME cache.
Public Class CommonTests

    <Fact>
    Public Sub Start_ReadsSettingsSystmAndFillsHeader()
        ' With no bookings, Seed leaves only the masters, including SYSTM (1, 20, 4) and the TANTO
        ' row for operator 1.
        Seed()
        Dim strToday As String = ""
        Run(Sub(frm)
                ' The text is copied out and checked after Run returns; a failed Assert inside act
                ' is also caught and rethrown by Run once the program has ended.
                strToday = frm.txt日付From.Text
                Assert.Equal(1, gintIni会社)
                Assert.Equal(1, gintIni店舗)
                Assert.Equal(1L, glngIni担当者)
                Assert.Equal(1, gintIniCSV_WRITE_Last)
                ' These are the last two values of the SYSTM row that Seed inserts.
                Assert.Equal(4, gint期首)
                Assert.Equal(20, gint締日)
                Assert.Equal(CInt(Today.ToString("yyyyMMdd")), gintSTART_Date)
                ' Slot 9 of the header is expected to hold the TANTO name of the operator read
                ' from the settings.
                Assert.Equal("山田花子", frm.CntHP.mcntHP_NAME(9))
                Assert.Equal("1", frm.txt店舗From.Text)
            End Sub)
        Assert.Equal(Today.ToString("yyyy/MM/dd"), strToday)
    End Sub

    <Fact>
    Public Sub Close_WritesOperatorBackIntoSettings()
        Seed()
        Run(Sub(frm)
                ' Run presses F1 after act, and the test expects these changed globals to be found
                ' in the settings file afterwards.
                glngIni担当者 = 42
                gintIni担当Level = 3
            End Sub)
        Dim strIni As String = IO.File.ReadAllText(IniFile)
        ' The operator is expected zero-padded to five digits, so 42 becomes 00042.
        Assert.Contains("<Xml担当者>00042</Xml担当者>", strIni)
        Assert.Contains("<Xml担当Level>3</Xml担当Level>", strIni)
    End Sub

    <Fact>
    Public Sub FailingSearch_WritesOneLogLineWithTheSql()
        Seed({100, 1, 90000})
        Dim strLog As String = "/tmp/ERR.LOG"
        ' The log may already hold lines from earlier runs, so only the lines appended after this
        ' count are checked.
        Dim intBefore As Integer = If(IO.File.Exists(strLog), IO.File.ReadAllLines(strLog).Length, 0)
        DbExec("RENAME TABLE YOYASUB TO YOYASUB_OFF")
        Try
            Run(Sub(frm)
                    frm.subFkey_Go(5)
                    Assert.Equal(0, gdtbMain.Rows.Count)
                End Sub)
        Finally
            ' The table is restored even when Run throws, because later tests share the same
            ' database and run one at a time.
            DbExec("RENAME TABLE YOYASUB_OFF TO YOYASUB")
        End Try
        Dim strNew() As String = IO.File.ReadAllLines(strLog).Skip(intBefore).ToArray()
        Assert.Single(strNew)
        Assert.Contains(",H7816RS,", strNew(0))
        Assert.Contains("FROM YOYAMAIN A,YOYASUB B", strNew(0))
    End Sub

    <Fact>
    Public Sub SnameName_IsReadOnceAndEmptyWhenMissing()
        Seed()
        Run(Sub(frm)
                Assert.Equal("新規", gFncSname_NM_Get(505, 1))
                DbExec("UPDATE SNAME SET NM = '変えた' WHERE MAIN = 505 AND SUB = 1")
                ' The value from the first read is still expected after the UPDATE, and a missing
                ' key stays "" even after its row is inserted.
                Assert.Equal("新規", gFncSname_NM_Get(505, 1))
                Assert.Equal("", gFncSname_NM_Get(505, 99))
                DbExec("INSERT INTO SNAME VALUES (1, 505, 99, '後から')")
                Assert.Equal("", gFncSname_NM_Get(505, 99))
            End Sub)
    End Sub
End Class
