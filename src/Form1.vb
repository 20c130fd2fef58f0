' Demonstrates a native imaging and scanning library from a Windows form: loading and showing a
' TIF image, copying it to the clipboard, scanning pages, and writing TIF, PDF and searchable PDF
' files. The session handle created in Form1_Load is passed to every library call and ended in
' Form1_closing, so every button depends on the form having loaded. Scans that use the registered
' callback save each page as a numbered PDF through MyCallback, which shares the ScannedImages
' counter.
Imports System.IO
Imports System.Xml
Imports System.Drawing.Imaging
Imports WindowsApplication1.RecoIO.RecoIO
Imports WindowsApplication1.RecoIO.IO
Imports WindowsApplication1.RecoIO.Clipbrd


Public Class Form1

    Dim IOSession As Integer
    Private Property vbCFDIB As Integer
    Public ScannedImages As Integer
    Public Delegate Sub ScannerCallback(ByVal DIBHandle As Integer)
    ''' <summary>
    ''' Held in a field so the delegate handed to the native library stays referenced, and is not
    ''' collected, while scans may still call back into it.
    ''' </summary>
    Dim ScanCallback As New ScannerCallback(AddressOf MyCallback)

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim TIFH, BHnd As Long
        Dim PictBoxH1, PictBoxH2, hWndForm As Integer

        Dim G1 As Graphics = PictureBox1.CreateGraphics, G2 As Graphics = PictureBox2.CreateGraphics
        ' These device contexts must be released with ReleaseHdc; that happens once both images
        ' are drawn.
        PictBoxH1 = G1.GetHdc.ToInt32()
        PictBoxH2 = G2.GetHdc.ToInt32()
        hWndForm = Me.Handle.ToInt32()

        ' 8 is the standard Windows CF_DIB clipboard format.
        vbCFDIB = 8

        TIFH = IO_LoadTIFImage(IOSession, ".\test.tif", 0)

        IO_ShowImage(IOSession, TIFH, PictBoxH1, 0, 0)

        Dim W2, H2, Z2, ZB2, P2 As Long
        IO_GetImageInfo(IOSession, TIFH, W2, H2, Z2, ZB2, P2)
        BHnd = IO_GetScaleToGrayImage(IOSession, TIFH, 25)
        IO_ShowImage(IOSession, BHnd, PictBoxH2, 0, 0)
        G1.ReleaseHdc() : G2.ReleaseHdc()
        ' The scaled copy is only needed for display, so it is freed at once, while TIFH is kept
        ' for the clipboard.
        IO_FreeImage(IOSession, BHnd)

        If OpenClipboard(hWndForm) <> 0 Then

            EmptyClipboard()
            ' Once SetClipboardData accepts the handle, Windows owns it, which is why TIFH is
            ' freed only when the clipboard could not be opened.
            SetClipboardData(vbCFDIB, TIFH)
            CloseClipboard()
            MsgBox("Image copied to clipboard !")
        Else
            IO_FreeImage(IOSession, TIFH)
            MsgBox("Could not open clipboard")
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' in .NET the WINAPI handle has to be passed as integer (4 bytes) and not System.IntPtr
        Dim hWndForm As Integer
        hWndForm = Me.Handle.ToInt32()
        IO_SelectScanner(IOSession, hWndForm)
    End Sub

    Private Sub MyCallback(ByVal DIBHandle As Integer)
        ' Called from within the scanning methods, once for each page scanned
        ScannedImages = ScannedImages + 1
        IO_SavePDFImage(IOSession, DIBHandle, ".\scan" & ScannedImages & ".pdf", 80)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' acquire using UI and defaults
        Dim hWndForm As Integer

        ' in .NET the WINAPI handle has to be passed as integer (4 bytes) and not System.IntPtr
        hWndForm = Me.Handle.ToInt32()
        ' The callback must be registered before scanning, because each page is delivered through
        ' it.
        IO_SetScannerCallback(IOSession, ScanCallback)
        IO_ScanImage(IOSession, hWndForm) ' displays ScannerUI and saves each image with calls to MyCallback

        MsgBox("Scanned ")

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim BHnd As Integer
        'acquire no UI and specified parameters

        BHnd = IO_ScanImageWithParameters(IOSession, 1, 200, 0, 0, 612, 810, 0, 0)
        ' A zero handle means no image was returned, so nothing is saved or freed.
        If BHnd <> 0 Then
            ' save the result in tif file
            IO_SaveTIFImage(IOSession, BHnd, ".\scan.tif", 0)
            IO_FreeImage(IOSession, BHnd)
            MsgBox("Scanned a 612 x 810 point image at 200 DPI in black&white with default contrast and brightness, from flatbed: saved in scan.tif file !")
        End If

    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        IOSession = IO_Init("demo", "demo")

        ScannedImages = 0

    End Sub

    Private Sub Form1_closing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        IO_Done(IOSession)
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        IO_MakeSearchablePDF(IOSession, ".\test.tif", ".\test.xml", ".\test.pdf", "Test")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        IO_SetScannerCallback(IOSession, ScanCallback)
        ' Uses the same callback as Button3, so pages are saved as numbered PDFs rather than
        ' returned here.
        IO_ScanImageTSPFile(IOSession, ".\test.tsp")
        MsgBox("Images scanned as files .\scanXX.pdf")
    End Sub
End Class
