Imports System.Reflection
Imports WindowsApplication1

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Runs the program's own Form1 as a user would, in a folder of the test's own.</summary>
Friend Module Ui

    ''' <summary>A new empty folder becomes the current one, where Form1's .\ paths lead.</summary>
    Sub NewFolder()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(folder)
        Environment.CurrentDirectory = folder
    End Sub

    ''' <summary>
    ''' Shows Form1 at the screen's top-left corner, clicks the named buttons in turn and closes it.
    ''' Returns the text of each message box, read while the box is up. onBox is called as a box
    ''' comes up: Mono's ShowDialog disables Form1 and so repaints its picture boxes.
    ''' </summary>
    Function Run(buttons As String(), Optional onBox As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim form As New Form1 With {.StartPosition = FormStartPosition.Manual, .Location = Point.Empty}
        Dim boxes As New Timer With {.Interval = 50}
        AddHandler form.EnabledChanged, Sub() If Not form.Enabled AndAlso onBox IsNot Nothing Then onBox(form)
        AddHandler boxes.Tick,
            Sub()
                For Each box As Form In New ArrayList(Application.OpenForms)
                    If box IsNot form Then
                        texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                        box.Close()
                    End If
                Next
            End Sub
        AddHandler form.Shown,
            Sub()
                form.Refresh()
                boxes.Start()
                For Each name In buttons
                    CType(form.Controls.Find(name, True)(0), Button).PerformClick()
                Next
                boxes.Stop()
                form.Close()
            End Sub
        Application.Run(form)
        Return texts
    End Function

    ''' <summary>The colour on the screen at x, y of the named control.</summary>
    Function ScreenPixel(form As Form, control As String, x As Integer, y As Integer) As Color
        Using shot As New Bitmap(1, 1), g = Graphics.FromImage(shot)
            g.CopyFromScreen(form.Controls.Find(control, True)(0).PointToScreen(New Point(x, y)), Point.Empty, New Size(1, 1))
            Return shot.GetPixel(0, 0)
        End Using
    End Function

    ''' <summary>A bitmap in one colour but for a red block at its top-left corner.</summary>
    Function Sheet(width As Integer, height As Integer, background As Color) As Bitmap
        Dim page As New Bitmap(width, height)
        Using g = Graphics.FromImage(page)
            g.Clear(background)
            g.FillRectangle(Brushes.Red, 0, 0, width \ 2, height \ 2)
        End Using
        Return page
    End Function

    ''' <summary>The first page's tags of a little-endian TIFF, each with its value (a rational's quotient).</summary>
    Function TiffTags(file As String) As Dictionary(Of Integer, Integer)
        Dim tags As New Dictionary(Of Integer, Integer)
        Using r As New BinaryReader(IO.File.OpenRead(file))
            r.BaseStream.Position = 4
            r.BaseStream.Position = r.ReadInt32()
            For i = 1 To r.ReadInt16()
                Dim tag = r.ReadUInt16(), type = r.ReadInt16(), count = r.ReadInt32(), value = r.ReadInt32()
                If type = 3 Then value = value And &HFFFF
                If type = 5 Then
                    Dim at = r.BaseStream.Position
                    r.BaseStream.Position = value
                    value = r.ReadInt32() \ r.ReadInt32()
                    r.BaseStream.Position = at
                End If
                tags(tag) = value
            Next
        End Using
        Return tags
    End Function

    ''' <summary>What a command prints.</summary>
    Function Tool(name As String, arguments As String) As String
        Using p = Process.Start(New ProcessStartInfo(name, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Tool = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
    End Function

    ''' <summary>An uncompressed RGB TIFF with one page for each bitmap, at dpi.</summary>
    Sub SaveTiff(file As String, dpi As Integer, ParamArray pages As Bitmap())
        Using w As New BinaryWriter(IO.File.Create(file))
            w.Write(&H2A4949) : w.Write(8)
            For i = 0 To pages.Length - 1
                Dim page = pages(i), at = CInt(w.BaseStream.Position), size = page.Width * page.Height * 3
                w.Write(CShort(10))
                Dim entries = {{256, 3, 1, page.Width}, {257, 3, 1, page.Height}, {258, 3, 3, at + 126},
                               {262, 3, 1, 2}, {273, 4, 1, at + 148}, {277, 3, 1, 3}, {278, 3, 1, page.Height},
                               {279, 4, 1, size}, {282, 5, 1, at + 132}, {283, 5, 1, at + 140}}
                For e = 0 To 9
                    w.Write(CShort(entries(e, 0))) : w.Write(CShort(entries(e, 1))) : w.Write(entries(e, 2)) : w.Write(entries(e, 3))
                Next
                w.Write(If(i = pages.Length - 1, 0, at + 148 + size + (size And 1)))
                w.Write(CShort(8)) : w.Write(CShort(8)) : w.Write(CShort(8))
                w.Write(dpi) : w.Write(1) : w.Write(dpi) : w.Write(1)
                For y = 0 To page.Height - 1
                    For x = 0 To page.Width - 1
                        Dim c = page.GetPixel(x, y)
                        w.Write(c.R) : w.Write(c.G) : w.Write(c.B)
                    Next
                Next
                If (size And 1) = 1 Then w.Write(CByte(0))
            Next
        End Using
    End Sub

End Module
