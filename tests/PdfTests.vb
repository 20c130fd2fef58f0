Public Class PdfTests

    <Fact>
    Sub Button5MakesASearchablePdfOfEachPage()
        NewFolder()
        SaveTiff("test.tif", 100, Sheet(200, 100, Color.White), Sheet(200, 100, Color.White))
        File.WriteAllText("test.xml", "<document><page><word left=""10"" top=""10"" right=""90"" bottom=""30"">alpha</word>" &
                          "<word left=""100"" top=""10"" right=""190"" bottom=""30"">(one)</word></page>" &
                          "<page><word left=""10"" top=""50"" right=""60"" bottom=""70"">beta</word></page></document>")
        Run({"Button5"})
        Assert.Matches("Title: +Test\n(.|\n)*Pages: +2\n", Tool("pdfinfo", "test.pdf"))
        Assert.Equal("alpha (one)", Tool("pdftotext", "-f 1 -l 1 test.pdf -").Trim())
        Assert.Equal("beta", Tool("pdftotext", "-f 2 -l 2 test.pdf -").Trim())
    End Sub

    <Fact>
    Sub WithoutTestXmlButton5WritesNoPdf()
        NewFolder()
        SaveTiff("test.tif", 100, Sheet(20, 20, Color.White))
        Run({"Button5"})
        Assert.False(File.Exists("test.pdf"))
    End Sub

End Class
