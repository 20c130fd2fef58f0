Imports WindowsApplication1.RecoIO.Clipbrd

Public Class FormTests

    <Fact>
    Sub Form1StartsItsSessionAndCloses()
        NewFolder()
        Assert.Empty(Run({}))
    End Sub

    <Fact>
    Sub Button1ShowsTheImageAndItsGrayQuarterAndCopiesIt()
        NewFolder()
        SaveTiff("test.tif", 100, Sheet(200, 40, Color.Blue))
        Dim shown As New List(Of Color)
        Dim texts = Run({"Button1"},
            Sub(form)
                shown.AddRange({ScreenPixel(form, "PictureBox1", 10, 5), ScreenPixel(form, "PictureBox1", 150, 30),
                                ScreenPixel(form, "PictureBox2", 5, 2), ScreenPixel(form, "PictureBox2", 40, 8)})
            End Sub)
        Assert.Equal({"Image copied to clipboard !"}, texts)
        Assert.Equal({Color.Red.ToArgb(), Color.Blue.ToArgb()}, {shown(0).ToArgb(), shown(1).ToArgb()})
        ' the 50 x 10 copy is gray: the mean gray of red, then of blue
        Assert.Equal({76, 76, 76, 29, 29, 29}, {shown(2).R, shown(2).G, shown(2).B, shown(3).R, shown(3).G, shown(3).B}.Select(Function(v) CInt(v)))
    End Sub

    <Fact>
    Sub Button1SaysSoWhenAnotherWindowHoldsTheClipboard()
        NewFolder()
        SaveTiff("test.tif", 100, Sheet(20, 20, Color.White))
        Using other As New Form
            Assert.NotEqual(0, OpenClipboard(other.Handle.ToInt32()))
            Try
                Assert.Equal({"Could not open clipboard"}, Run({"Button1"}))
            Finally
                CloseClipboard()
            End Try
        End Using
    End Sub

End Class
