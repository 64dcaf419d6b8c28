' F8: the CSV written through the form's own steps, and the two modes of pfcCSV_Write_Item.
Public Class CsvTests

    Private ReadOnly Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    <Fact>
    Public Sub F8_WritesTitleHeaderAndRowsInShiftJis_AndRemembersTheFolder()
        ' Booking 1 is agency 100 with status 1 at 12:30; booking 2 is agency 200 with status 2 at
        ' 09:00.
        Seed({100, 1, 123000}, {200, 2, 90000})
        Dim strDir As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "h7816rs_csv")).FullName
        Dim strFile As String = IO.Path.Combine(strDir, "out.csv")
        ' FileChosen takes the place of the save dialog and sets the file name and folder.
        Run(Sub(frm) frm.subFkey_Go(8), New FileChosen With {.mstrChosen = strFile})
        Dim strLine() As String = IO.File.ReadAllLines(strFile, Shift_JIS)
        ' Four lines are expected: the title, the header, and one line per booking, with the 09:00
        ' booking first.
        Assert.Equal(4, strLine.Length)
        Assert.Equal("旅行手配別予約実績一覧(H7816RS)", strLine(0))
        Assert.StartsWith("店舗,利用日,曜日,時間,団体名１,旅行会社名,支店名,人数,添乗員携帯,添乗名,料理１名,ﾊﾞｽ名,ﾀｲﾌﾟ,ﾊﾟﾀｰﾝ,ｽﾃｰﾀｽ,予約区分,", strLine(1))
        Assert.Equal("本店," & Today.ToString("yyyy年MM月dd日") & "," & WeekdayName(Weekday(Today), True) &
                     ",09:00,団体2,ＸＹＺツアー,大阪支店,20,090-1234-5678,添乗太郎,懐石料理,大型バス,団体,昼食,変更,通常,", strLine(2))
        Assert.Contains(",12:30,団体1,", strLine(3))
        ' The chosen folder is expected in the settings file after F1 ends the program.
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & strDir & "</XmlCSV_WRITE_PATHLast>", IO.File.ReadAllText(IniFile))
    End Sub

    <Fact>
    Public Sub WriteItem_FalseMakesTheFileAnew_TrueAppendsOneLine()
        Dim strFile As String = IO.Path.GetTempFileName()
        Dim objCommDB As New CommDB With {.mstrCSV_Write_File_Name = strFile}
        Assert.True(objCommDB.pfcCSV_Write_Item("H7816RS", False, "表題" & vbCrLf))
        Assert.True(objCommDB.pfcCSV_Write_Item("H7816RS", True, "行,"))
        ' False writes the text exactly as given, while True appends the text followed by a CRLF.
        Assert.Equal(Shift_JIS.GetBytes("表題" & vbCrLf & "行," & vbCrLf), IO.File.ReadAllBytes(strFile))
        ' The path lies under an existing file, so it can't be created, and the write is expected
        ' to return False rather than throw.
        objCommDB.mstrCSV_Write_File_Name = strFile & "/no/such"
        Assert.False(objCommDB.pfcCSV_Write_Item("H7816RS", True, "行,"))
    End Sub
End Class
