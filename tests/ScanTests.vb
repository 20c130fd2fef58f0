Public Class ScanTests

    Private Sub SheetsOf(ParamArray pages As Bitmap())
        SaveTiff("sheets.tif", 100, pages)
        Environment.SetEnvironmentVariable("RECOIO_SCANNER", Path.GetFullPath("sheets.tif"))
    End Sub

    <Fact>
    Sub Button4ScansTheFlatbedIntoScanTif()
        NewFolder()
        SheetsOf(Sheet(300, 200, Color.White))
        Assert.Single(Run({"Button4"}))
        Dim tags = TiffTags("scan.tif")
        Assert.Equal({1700, 2250, 1, 200, 200}, {tags(256), tags(257), tags(258), tags(282), tags(283)})
        ' the red block, 1.5 x 1 inch, is black at 200 dpi; the rest of the sheet and past it white
        Using scan As New Bitmap("scan.tif")
            Assert.Equal({Color.Black.ToArgb(), Color.White.ToArgb(), Color.White.ToArgb(), Color.White.ToArgb()},
                         {scan.GetPixel(299, 199).ToArgb(), scan.GetPixel(301, 150).ToArgb(), scan.GetPixel(100, 201).ToArgb(), scan.GetPixel(1000, 1000).ToArgb()})
        End Using
    End Sub

    <Fact>
    Sub Button3SavesEachPageAndButton6GoesOnWithTheTspFile()
        NewFolder()
        SheetsOf(Sheet(100, 50, Color.White), Sheet(100, 50, Color.Blue))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "test.tsp"), "test.tsp")
        Assert.Equal({"Scanned ", "Images scanned as files .\scanXX.pdf"}, Run({"Button3", "Button6"}))
        Assert.Equal({True, True, True, True, False}, {1, 2, 3, 4, 5}.Select(Function(n) File.Exists("scan" & n & ".pdf")))
        Assert.Contains("Page size:       72 x 36 pts", Tool("pdfinfo", "scan2.pdf"))
        Assert.Contains("Page size:       612 x 792 pts", Tool("pdfinfo", "scan4.pdf"))
    End Sub

    <Fact>
    Sub Button6WithoutAdfScansTheFirstSheetAtItsOwnSize()
        NewFolder()
        SheetsOf(Sheet(100, 50, Color.White), Sheet(100, 50, Color.Blue))
        File.WriteAllText("test.tsp", "ADF=0" & vbCrLf)
        Run({"Button6"})
        Assert.Equal({True, False}, {File.Exists("scan1.pdf"), File.Exists("scan2.pdf")})
        Assert.Contains("Page size:       72 x 36 pts", Tool("pdfinfo", "scan1.pdf"))
    End Sub

    <Fact>
    Sub Button2ThenButton4StillScans()
        NewFolder()
        SheetsOf(Sheet(100, 50, Color.White))
        Assert.Single(Run({"Button2", "Button4"}))
        Assert.True(File.Exists("scan.tif"))
    End Sub

    <Fact>
    Sub WithNoSheetButton4WritesNothingAndSaysNothing()
        NewFolder()
        Environment.SetEnvironmentVariable("RECOIO_SCANNER", Nothing)
        Assert.Empty(Run({"Button4"}))
        Assert.False(File.Exists("scan.tif"))
    End Sub

End Class
