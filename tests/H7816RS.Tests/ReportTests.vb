' The report: preview (F5), print (F6) and PDF (F7) of 36 bookings, one page more than a page holds.
Public Class ReportTests

    Private Shared Sub Seed36()
        ' All 36 bookings are agency 100 with status 1, timed 08:00, 08:01 and so on up to 08:35,
        ' so every one passes the default range.
        Seed(Enumerable.Range(0, 36).Select(Function(i) New Integer() {100, 1, 80000 + i * 100}).ToArray())
    End Sub

    <Fact>
    Public Sub F5_PreviewShowsTwoPages()
        Seed36()
        Run(Sub(frm) frm.subFkey_Go(5))
        ' Run closes the preview once pages are drawn, which leaves their count readable
        ' afterwards.
        Assert.Equal(2, LastReport.mintPageCnt)
    End Sub

    <Fact>
    Public Sub F6_PrintsTwoPages()
        Seed36()
        Run(Sub(frm)
                frm.subFkey_Go(6)
                Assert.Equal("印刷しました。", frm.CntFP.mcntFPstrMsg)
            End Sub)
        Assert.Equal(2, LastReport.mintPageCnt)
    End Sub

    <Fact>
    Public Sub F7_WritesTheChosenPdfWithTwoPages()
        Seed36()
        Dim strFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "h7816rs_test.pdf")
        ' An older file is removed first, so only a PDF written by this run can pass the page
        ' count check.
        IO.File.Delete(strFile)
        Run(Sub(frm) frm.subFkey_Go(7), New FileChosen With {.mstrChosen = strFile})
        Assert.Equal(2, PdfSharp.Pdf.IO.PdfReader.Open(strFile, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import).PageCount)
    End Sub
End Class
