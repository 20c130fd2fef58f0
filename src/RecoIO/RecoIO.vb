' Declares managed entry points into the native recoio.dll through platform invoke, so the rest of
' the program can call each of its IO_ exports as ordinary Shared methods. Every declaration
' except IO_Init takes an Integer Session first. Images, device contexts and windows all travel as
' plain Integer values that only the native side interprets. No state is kept on the managed side.
' The runtime loads the DLL on the first call to any of these methods, so a missing DLL or export
' shows up then, as DllNotFoundException or EntryPointNotFoundException, rather than at startup.
Imports System.Runtime.InteropServices
Imports System.Text
Namespace RecoIO
''' <summary>
''' Holds only Shared extern declarations, so callers never create an instance. The empty bodies are
''' required by Visual Basic syntax and never run, because DllImport makes the runtime forward each
''' call to the named export.
''' </summary>
Public Class RecoIO

    ''' <summary>
    ''' With CharSet.Ansi each String argument is copied into a null-terminated ANSI buffer in the
    ''' system code page for the call, so characters outside that code page do not reach the native
    ''' side unchanged. Because ExactSpelling is left False, the runtime also tries the export name
    ''' with an "A" suffix if the exact name is not found. The same marshaling applies to every
    ''' String parameter below.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_Init", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_Init(ByVal Name As String, ByVal Key As String) As Integer
    End Function

    ''' <summary>
    ''' IO_Done is a Sub, so nothing the native code reports on closing reaches the caller.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_Done", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_Done(ByVal Session As Integer)
    End Sub


    ''' <summary>
    ''' No managed code inspects the Integer results of these loaders. Whatever value the export
    ''' returns, including any failure value, goes straight to the caller, which must check it
    ''' before passing it on.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_LoadBMPImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_LoadBMPImage(ByVal Session As Integer, ByVal FileName As String) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_LoadJPGImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_LoadJPGImage(ByVal Session As Integer, ByVal FileName As String) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_LoadTIFImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_LoadTIFImage(ByVal Session As Integer, ByVal FileName As String, ByVal Page As Integer) As Integer
    End Function

    ''' <summary>
    ''' DPIRendering is passed only to the PDF loaders, here and in IO_LoadPDFImageFromBuffer. The
    ''' TIF and PDF loaders take a page or image index that the BMP and JPG loaders lack.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_LoadPDFImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_LoadPDFImage(ByVal Session As Integer, ByVal FileName As String, ByVal Page As Integer, ByVal DPIRendering As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_CountTIFImages", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_CountTIFImages(ByVal Session As Integer, ByVal FileName As String) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_CountPDFImages", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_CountPDFImages(ByVal Session As Integer, ByVal FileName As String) As Integer
    End Function

    ''' <summary>
    ''' The Save declarations are Subs, so no result from the native write comes back to managed
    ''' code. Quality and Compression are passed through as raw Integers with no range check here.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_SaveBMPImage", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_SaveBMPImage(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal FileName As String)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_SaveJPGImage", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_SaveJPGImage(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal FileName As String, ByVal Quality As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_SaveTIFImage", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_SaveTIFImage(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal FileName As String, ByVal Compression As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_SavePDFImage", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_SavePDFImage(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal FileName As String, ByVal Quality As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_GetSubImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_GetSubImage(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal Left As Integer, ByVal Top As Integer, ByVal Right As Integer, ByVal Bottom As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_Duplicate", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_Duplicate(ByVal Session As Integer, ByVal BMPHandle As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_Rotate", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_Rotate(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal Angle As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_Flip", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_Flip(ByVal Session As Integer, ByVal BMPHandle As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_Mirror", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_Mirror(ByVal Session As Integer, ByVal BMPHandle As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_Invert", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_Invert(ByVal Session As Integer, ByVal BMPHandle As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_AcquireDC", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_AcquireDC(ByVal Session As Integer, ByVal BMPHandle As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_ReleaseDC", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_ReleaseDC(ByVal Session As Integer, ByVal BMPHandle As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_GetScaleToGrayImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_GetScaleToGrayImage(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal Zoom As Integer) As Integer
    End Function

    ''' <summary>
    ''' Each ByRef Integer is marshaled as a pointer to a 32-bit slot, and the values the export
    ''' writes there land in the caller's five variables. Any slot the export leaves unwritten keeps
    ''' whatever the caller set beforehand.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_GetImageInfo", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_GetImageInfo(ByVal Session As Integer, ByVal BMPHandle As Integer, ByRef Width As Integer, ByRef Height As Integer, ByRef XRes As Integer, ByRef YRes As Integer, ByRef Bits As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_ShowImage", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_ShowImage(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal DC As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_ShowStretchedImage", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_ShowStretchedImage(ByVal Session As Integer, ByVal BMPHandle As Integer, ByVal DC As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_FreeImage", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_FreeImage(ByVal Session As Integer, ByVal BMPHandle As Integer)
    End Sub

    ''' <summary>
    ''' WinHandle, like the DC parameters, is declared as a 32-bit Integer, so a window handle held
    ''' as IntPtr must be converted with ToInt32 before the call.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_SelectScanner", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_SelectScanner(ByVal Session As Integer, ByVal WinHandle As Integer)
    End Sub

    ''' <summary>
    ''' The delegate is marshaled as a native function pointer that stays valid only while the
    ''' delegate object is alive. The marshaler keeps no reference after the call returns, so the
    ''' caller must hold the delegate, for example in a field, for as long as the native side may
    ''' invoke it; otherwise the garbage collector can reclaim it. Declaring it as [Delegate] means
    ''' no signature is checked at compile time, so the delegate's parameters must match what the
    ''' export calls with.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_SetScannerCallback", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_SetScannerCallback(ByVal Session As Integer, ByVal CallbackProc As [Delegate])
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_ScanImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ScanImage(ByVal Session As Integer, ByVal WinHandle As Integer) As Integer
    End Function

    ''' <summary>
    ''' Width and Height travel as 64-bit Double while every other argument is a 32-bit Integer. The
    ''' argument order must match the export exactly, since platform invoke binds by position, not
    ''' by name.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_ScanImageWithParameters", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ScanImageWithParameters(ByVal Session As Integer, ByVal BitsPerPixel As Integer, ByVal Resolution As Integer, ByVal Contrast As Integer, ByVal Brightness As Integer, ByVal Width As Double, ByVal Height As Double, ByVal ADF As Integer, ByVal Duplex As Integer) As Integer
    End Function

    ''' <summary>
    ''' DDBHandle and Palette are ByRef, so they act as outputs written by the export and copied
    ''' back to the caller. IO_ImportDDB takes the same pair by value.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_ExportDDB", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_ExportDDB(ByVal Session As Integer, ByVal DIBHandle As Integer, ByRef DDBHandle As Integer, ByRef Palette As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_ImportDDB", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ImportDDB(ByVal Session As Integer, ByVal DDBHandle As Integer, ByVal Palette As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_ScanImageAsync", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ScanImageAsync(ByVal Session As Integer, ByVal WinHandle As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_ScanImageAsyncWithParameters", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ScanImageAsyncWithParameters(ByVal Session As Integer, ByVal BitsPerPixel As Integer, ByVal Resolution As Integer, ByVal Contrast As Integer, ByVal Brightness As Integer, ByVal Width As Double, ByVal Height As Double, ByVal ADF As Integer, ByVal Duplex As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_GetNextAsyncScannedImage", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_GetNextAsyncScannedImage(ByVal Session As Integer) As Integer
    End Function

    ''' <summary>
    ''' Buffer is passed as a raw address with no copying, so the bytes it points to must stay
    ''' allocated and unmoved for the whole call, for example through Marshal.AllocHGlobal or a
    ''' pinned GCHandle. BufferSize is passed separately because the export gets no length from the
    ''' IntPtr itself. The same holds for the other FromBuffer methods and IO_DebugBuffer.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_LoadTIFImageFromBuffer", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_LoadTIFImageFromBuffer(ByVal Session As Integer, ByVal Buffer As IntPtr, ByVal BufferSize As Integer, ByVal ImageIndex As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_LoadBMPImageFromBuffer", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_LoadBMPImageFromBuffer(ByVal Session As Integer, ByVal Buffer As IntPtr, ByVal BufferSize As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_LoadJPGImageFromBuffer", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_LoadJPGImageFromBuffer(ByVal Session As Integer, ByVal Buffer As IntPtr, ByVal BufferSize As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_LoadPDFImageFromBuffer", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_LoadPDFImageFromBuffer(ByVal Session As Integer, ByVal Buffer As IntPtr, ByVal BufferSize As Integer, ByVal ImageIndex As Integer, ByVal DPIRendering As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_CountTIFImagesFromBuffer", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_CountTIFImagesFromBuffer(ByVal Session As Integer, ByVal Buffer As IntPtr, ByVal BufferSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' X and Y go through unchanged; no managed bounds check is made against the size reported by
    ''' IO_GetImageInfo.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_GetPixel", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_GetPixel(ByVal Session As Integer, ByVal DIBHandle As Integer, ByVal X As Integer, ByVal Y As Integer) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_SetPixel", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_SetPixel(ByVal Session As Integer, ByVal DIBHandle As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal C As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_DebugBuffer", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_DebugBuffer(ByVal Session As Integer, ByVal Buffer As IntPtr, ByVal BufferSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' ParameterIndex and ParameterValue are plain Integers passed straight through, so what each
    ''' index means is decided entirely inside recoio.dll.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_SetParameter", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_SetParameter(ByVal Session As Integer, ByVal ParameterIndex As Integer, ByVal ParameterValue As Integer)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_ScanImageTSPFile", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ScanImageTSPFile(ByVal Session As Integer, ByVal TSPFile As String) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_ScanImageTSPRaw", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ScanImageTSPRaw(ByVal Session As Integer, ByVal TSPRaw As String) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_ScanImageAsyncTSPFile", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ScanImageAsyncTSPFile(ByVal Session As Integer, ByVal TSPFile As String) As Integer
    End Function

    <DllImport("recoio.dll", EntryPoint:="IO_ScanImageAsyncTSPRaw", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_ScanImageAsyncTSPRaw(ByVal Session As Integer, ByVal TSPRaw As String) As Integer
    End Function

    ''' <summary>
    ''' Each of the four strings is marshaled as its own ANSI copy, and a Nothing argument is passed
    ''' as a null pointer.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_MakeSearchablePDF", CharSet:=CharSet.Ansi)> _
    Public Shared Sub IO_MakeSearchablePDF(ByVal Session As Integer, ByVal TifFileIn As String, ByVal XMLFileIn As String, ByVal PDFFileOut As String, ByVal PDFInfo As String)
    End Sub

    <DllImport("recoio.dll", EntryPoint:="IO_GetScannerStatus", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_GetScannerStatus(ByVal Session As Integer) As Integer
    End Function

    ''' <summary>
    ''' The StringBuilder is marshaled as an in/out ANSI buffer sized by its Capacity, and the text
    ''' the export writes is copied back into it. The caller should set Capacity large enough before
    ''' the call, since the export receives no separate buffer length.
    ''' </summary>
    <DllImport("recoio.dll", EntryPoint:="IO_GetScannerName", CharSet:=CharSet.Ansi)> _
    Public Shared Function IO_GetScannerName(ByVal Session As Integer, ByVal ScannerName As StringBuilder) As Integer
    End Function

End Class
End Namespace
