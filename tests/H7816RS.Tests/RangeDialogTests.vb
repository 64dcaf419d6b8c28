' The range dialog: the search through its keys, the input check, F3 and the check's rules.
Public Class RangeDialogTests

    <Fact>
    Public Sub F5_ListsAgencyRangeAndChosenStatusesWithNamesInTimeOrder()
        ' Agency 100 has three bookings with statuses 1, 2 and 3; the agency 200 booking falls
        ' outside the range set below.
        Seed({100, 1, 123000}, {100, 2, 90000}, {100, 3, 80000}, {200, 1, 100000})
        Run(Sub(frm)
                frm.txt旅行From.Text = "100"
                frm.txt旅行To.Text = "100"
                ' Index 2 is status 3, so the 08:00 booking drops out and two rows remain, sorted
                ' as 09:00 and then 12:30.
                frm.gFrmステータス選択.mudtStatus_SET(2).blnSEL = False   'ステータス 3 を外す
                frm.subFkey_Go(5)
            End Sub)
        Assert.NotNull(LastReport)
        Assert.Equal(2, gdtbMain.Rows.Count)
        Dim dtrFirst As DataRow = gdtbMain.Rows(0)
        Assert.Equal(90000, dtrFirst.Item("RS_TIME"))
        Assert.Equal(123000, gdtbMain.Rows(1).Item("RS_TIME"))
        Assert.Equal(WeekdayName(Weekday(Today), True), dtrFirst.Item("YOUBI"))
        ' The first row is the status 2 booking: guide 7, dish 3 and bus 2 come from their
        ' masters, and type, pattern, status and kind come from SNAME 501/1, 502/1, 505/2 and
        ' 508/1.
        Assert.Equal({"ＡＢＣ旅行", "東京支店", "添乗太郎", "懐石料理", "大型バス", "団体", "昼食", "変更", "通常"},
                     {"RYOKOU_NM", "SITEN_NM", "TEN_NM", "SYO1_NM", "BUS_NM", "TYPE_NM", "PAT_NM", "STATUS_NM", "KUBN_NM"}.Select(Function(c) CStr(dtrFirst.Item(c))))
    End Sub

    <Fact>
    Public Sub EmptyStore_RefusesOutputWithMessage17()
        Seed({100, 1, 90000})
        Run(Sub(frm)
                ' An empty store fails the check, so no search runs; LastReport stays Nothing
                ' because Run clears it and no preview opens.
                frm.txt店舗From.Text = ""
                frm.subFkey_Go(5)
                Assert.True(frm.mblnERR_On)
                Assert.Equal("入力エラーがあります。確認してください。", frm.CntFP.mcntFPstrMsg)
            End Sub)
        Assert.Null(LastReport)
        Assert.Equal(0, gdtbMain.Rows.Count)
    End Sub

    <Fact>
    Public Sub F3_PutsEveryInputBack()
        Seed()
        Run(Sub(frm)
                frm.txt店舗From.Text = ""
                frm.txt日付From.Text = "2020/01/01"
                frm.txt旅行To.Text = "5"
                frm.gFrmステータス選択.mudtStatus_SET(0).blnSEL = False
                ' The check is run first so that the error flag and message are set, which lets F3
                ' be seen clearing them.
                frm.Fnc入力チェック()
                frm.subFkey_Go(3)
                ' F3 is expected to give store 1, today's date, and the agency range 0 to
                ' 9999999999999999, whatever the inputs were.
                Assert.Equal({"1", Today.ToString("yyyy/MM/dd"), "0", "9999999999999999"},
                             {frm.txt店舗From.Text, frm.txt日付From.Text, frm.txt旅行From.Text, frm.txt旅行To.Text})
                Assert.True(frm.gFrmステータス選択.mudtStatus_SET(0).blnSEL)
                Assert.False(frm.mblnERR_On)
                Assert.Equal("", frm.CntFP.mcntFPstrMsg)
            End Sub)
    End Sub

    <Fact>
    Public Sub InputCheck_RefusesBadDateNonNumberAndFromAboveTo()
        Seed()
        Run(Sub(frm)
                ' A date without slashes is accepted, while 2026/02/30, which isn't a real day, is
                ' refused with the date message.
                frm.txt日付From.Text = "20261201"
                Assert.True(frm.Fnc入力チェック())
                frm.txt日付From.Text = "2026/02/30"
                Assert.False(frm.Fnc入力チェック())
                Assert.Equal("利用日を設定してください。", frm.CntFP.mcntFPstrMsg)
                frm.txt日付From.Text = "2026/12/01"
                frm.txt手配From.Text = "1a"
                Assert.False(frm.Fnc入力チェック())
                ' The arrangement code is set back to a valid value so that only the reversed
                ' agency range, 200 to 100, can fail.
                frm.txt手配From.Text = "0"
                frm.txt旅行From.Text = "200"
                frm.txt旅行To.Text = "100"
                Assert.False(frm.Fnc入力チェック())
                Assert.Equal("旅行会社コードを設定してください。", frm.CntFP.mcntFPstrMsg)
                Assert.True(frm.mblnERR_On)
            End Sub)
    End Sub
End Class
