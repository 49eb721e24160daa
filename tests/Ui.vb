Imports System.IO.Compression
Imports System.Reflection
Imports System.Drawing.Imaging

''' <summary>
''' What the tests share: the build folder, the helpers started as the main program starts them,
''' xdotool for windows of other processes, the modal dialogs of the main window answered from a
''' timer on its own thread, and drawn mark sheets.
''' </summary>
Public Module Ui
    Public ReadOnly Build As String = Path.GetFullPath(Path.Combine(TestContext.CurrentContext.TestDirectory, "..", "..", "..", "..", "build"))

    Public Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "calvorio-tests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ''' <summary>As multiimage_to_img starts a helper: the .exe itself, with ",FILE,FLAG,FOLDER".</summary>
    Public ReadOnly Started As New List(Of Process)
    Public Function StartHelper(exe As String, args As String) As Process
        Dim p As New Process()
        Started.Add(p)
        p.StartInfo.FileName = Path.Combine(Build, exe)
        p.StartInfo.Arguments = args
        p.StartInfo.WorkingDirectory = Build
        p.Start()
        Return p
    End Function

    ''' <summary>Ends what a failed test left running.</summary>
    Public Sub EndStarted()
        For Each p As Process In Started
            If Not p.HasExited Then p.Kill()
        Next
        Started.Clear()
    End Sub

    Public Function Finish(p As Process, Optional seconds As Integer = 60) As Integer
        If Not p.WaitForExit(seconds * 1000) Then
            p.Kill()
            Assert.Fail("the program did not end")
        End If
        Return p.ExitCode
    End Function

    Public Function Xdo(args As String) As String
        Dim p As New Process()
        p.StartInfo.FileName = "xdotool"
        p.StartInfo.Arguments = args
        p.StartInfo.UseShellExecute = False
        p.StartInfo.RedirectStandardOutput = True
        p.Start()
        Dim out As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Threading.Thread.Sleep(300)
        Return out.Trim()
    End Function

    ''' <summary>
    ''' The first window named so ("*END": whose name ends so), waited for (Nothing when not required). xdotool's own search matches no name beyond ASCII,
    ''' so the names are compared here.
    ''' </summary>
    Public Function WaitWindow(name As String, Optional seconds As Integer = 30, Optional required As Boolean = True) As String
        Dim until As Date = Now.AddSeconds(seconds)
        Do
            Dim ids() As String = Xdo("search --name .").Split(ControlChars.Lf)
            Dim names() As String = Xdo("search --name . getwindowname %@").Split(ControlChars.Lf)
            If ids.Length = names.Length Then
                For i As Integer = 0 To ids.Length - 1
                    Dim n As String = names(i).Trim()
                    If n = name OrElse (name.StartsWith("*") AndAlso n.EndsWith(name.Substring(1))) Then Return ids(i).Trim()
                Next
            End If
            Threading.Thread.Sleep(300)
        Loop While Now < until
        If required Then Assert.Fail("no window " & name)
        Return Nothing
    End Function

    Public Sub ClickIn(win As String, x As Integer, y As Integer)
        Xdo("mousemove --window " & win & " " & x & " " & y & " click 1")
    End Sub

    Public Sub Keys(win As String, keys As String)
        Xdo("windowfocus " & win)
        Xdo("key " & keys)
    End Sub

    ''' <summary>A pixel of a window as the screen shows it.</summary>
    Public Function PixelOf(win As String, x As Integer, y As Integer) As Color
        Dim shot As String = Path.Combine(NewFolder(), "shot.png")
        Process.Start("import", "-window " & win & " " & shot).WaitForExit()
        Using bmp As New Bitmap(shot)
            Return bmp.GetPixel(x, y)
        End Using
    End Function

    ' The review window of work002 and work003 (client coordinates): the list's first item, its
    ' preview's middle, 決定 and キャンセル.
    Public Const HelperTitle As String = "*から画像を抽出"
    Public Function ReviewWindow(folder As String) As String
        Dim win As String = WaitWindow(HelperTitle)
        Dim until As Date = Now.AddSeconds(30)
        Do Until File.Exists(Path.Combine(folder, "dest_files.txt")) OrElse Now > until
            Threading.Thread.Sleep(200)
        Loop
        Threading.Thread.Sleep(1500)
        Return win
    End Function

    Public Sub ChooseInHelper(folder As String, key As String, list As Point, preview As Point, Optional seenColor As Color = Nothing)
        Dim win As String = ReviewWindow(folder)
        ClickIn(win, list.X, list.Y)
        If key <> "" Then Xdo("key " & key)
        If seenColor <> Nothing Then
            Dim shown As Color = PixelOf(win, preview.X, preview.Y)
            Assert.That(Math.Abs(CInt(shown.B) - seenColor.B) + Math.Abs(CInt(shown.R) - seenColor.R), Iz.LessThan(60), "preview")
        End If
        ClickIn(win, 676, 568)
    End Sub
    Public ReadOnly ZipList As New Point(40, 50)
    Public ReadOnly ZipPreview As New Point(610, 290)
    Public ReadOnly TifList As New Point(40, 62)
    Public ReadOnly TifPreview As New Point(460, 300)

    Public Function Solid(w As Integer, h As Integer, c As Color) As Bitmap
        Dim bmp As New Bitmap(w, h)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(c)
        End Using
        Return bmp
    End Function

    ''' <summary>A multi-page TIF, made by ImageMagick (libgdiplus writes one page only).</summary>
    Public Sub SaveTif(file As String, ParamArray pages() As Bitmap)
        Dim names As New List(Of String)
        For i As Integer = 0 To pages.Length - 1
            names.Add(SavePng(pages(i), Path.GetDirectoryName(file), "page" & i & ".png"))
        Next
        Dim p As Process = Process.Start("convert", String.Join(" ", names) & " " & file)
        p.WaitForExit()
        Assert.That(p.ExitCode, Iz.EqualTo(0), "convert")
    End Sub

    ''' <summary>A PDF of 300 x 200 pt pages, each drawn by its content stream.</summary>
    Public Sub SavePdf(file As String, ParamArray contents() As String)
        Dim objs As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>", ""}
        Dim kids As New List(Of String)
        For Each c As String In contents
            kids.Add((objs.Count + 1) & " 0 R")
            objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 300 200] /Contents " & (objs.Count + 2) & " 0 R >>")
            objs.Add("<< /Length " & c.Length & " >>" & vbLf & "stream" & vbLf & c & vbLf & "endstream")
        Next
        objs(1) = "<< /Type /Pages /Kids [" & String.Join(" ", kids) & "] /Count " & contents.Length & " >>"
        Dim pdf As New Text.StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i As Integer = 0 To objs.Count - 1
            offsets.Add(pdf.Length)
            pdf.Append((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
        Next
        Dim xref As Integer = pdf.Length
        pdf.Append("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
        For Each o As Integer In offsets
            pdf.Append(o.ToString("0000000000") & " 00000 n " & vbLf)
        Next
        pdf.Append("trailer << /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
        IO.File.WriteAllText(file, pdf.ToString(), Text.Encoding.ASCII)
    End Sub

    Public Sub SaveZip(file As String, ParamArray entries() As KeyValuePair(Of String, Bitmap))
        Using zip As ZipArchive = ZipFile.Open(file, ZipArchiveMode.Create)
            For Each e As KeyValuePair(Of String, Bitmap) In entries
                Using s As Stream = zip.CreateEntry(e.Key).Open()
                    If e.Value Is Nothing Then
                        s.WriteByte(65)
                    Else
                        e.Value.Save(s, ImageFormat.Png)
                    End If
                End Using
            Next
        End Using
    End Sub

    Public Function Entry(name As String, bmp As Bitmap) As KeyValuePair(Of String, Bitmap)
        Return New KeyValuePair(Of String, Bitmap)(name, bmp)
    End Function

    ' A type 0 sheet (74 columns x 33 rows) as the reader expects it: cells of 20 x 30 pixels in a
    ' 3-pixel frame, 60 pixels of white around. Bottom row: the upright marks (columns 1, 3, 4),
    ' the end of the ID columns (6) and one answer block from column 8 to column 20.
    Public Const BlockStart As Integer = 8
    Public Const BlockEnd As Integer = 20

    ''' <summary>answers: a marked column for each answer row from row 3 on (0: none); id: digits for columns 1 to 5.</summary>
    Public Function Sheet(answers() As Integer, Optional id As String = "") As Bitmap
        Dim bmp As Bitmap = Solid(60 * 2 + 74 * 20, 60 * 2 + 33 * 30, Color.White)
        Using g As Graphics = Graphics.FromImage(bmp)
            Dim fill = Sub(col As Integer, row As Integer) g.FillRectangle(Brushes.Black, 60 + (col - 1) * 20, 60 + (row - 1) * 30, 20, 30)
            g.FillRectangle(Brushes.Black, 60, 60, 74 * 20, 3)
            g.FillRectangle(Brushes.Black, 60, 60 + 33 * 30 - 3, 74 * 20, 3)
            g.FillRectangle(Brushes.Black, 60, 60, 3, 33 * 30)
            g.FillRectangle(Brushes.Black, 60 + 74 * 20 - 3, 60, 3, 33 * 30)
            For Each col As Integer In {1, 3, 4, 6, BlockStart, BlockEnd}
                fill(col, 33)
            Next
            For i As Integer = 0 To answers.Length - 1
                If answers(i) > 0 Then fill(answers(i), i + 3)
            Next
            For i As Integer = 0 To id.Length - 1
                fill(i + 1, 3 + Val(id(i)))
            Next
        End Using
        Return bmp
    End Function

    ''' <summary>A picture that is not a sheet: a grey disc on white.</summary>
    Public Function NotASheet() As Bitmap
        Dim photo As Bitmap = Solid(800, 600, Color.White)
        Using g As Graphics = Graphics.FromImage(photo)
            g.FillEllipse(Brushes.DarkGray, 250, 150, 300, 300)
        End Using
        Return photo
    End Function

    ''' <summary>The ListBox1 row that Sheet's answer column gives: one character a block column.</summary>
    Public Function Row(col As Integer) As String
        Dim s As New String("0"c, BlockEnd - BlockStart + 1)
        If col = 0 Then Return s
        Return s.Remove(col - BlockStart, 1).Insert(col - BlockStart, "1")
    End Function

    Public Function SavePng(bmp As Bitmap, dir As String, name As String) As String
        Dim file As String = Path.Combine(dir, name)
        bmp.Save(file, ImageFormat.Png)
        Return file
    End Function
End Module

''' <summary>
''' Answers the main window's modal dialogs in the order given, from a timer that ticks inside
''' their message loops, as a user would: a message box's button, the file dialog's names and
''' Open button, or a button of one of the program's dialogs.
''' </summary>
Public Class Answers
    Implements IDisposable

    Private ReadOnly steps As New Queue(Of KeyValuePair(Of Func(Of Form, String, Boolean), Action(Of Form)))
    Private WithEvents timer As New System.Windows.Forms.Timer With {.Interval = 20}
    Private last As Form
    ''' <summary>Each message box's text, in order.</summary>
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Unexpected As New List(Of String)
    ''' <summary>Run on every tick (a click during grading).</summary>
    Public Idle As Action

    Public Sub New()
        timer.Start()
    End Sub

    Public Function Message(containing As String, button As String) As Answers
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, String, Boolean), Action(Of Form))(
            Function(f, t) f.GetType().Name = "MessageBoxForm" AndAlso t.Contains(containing),
            Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()))
        Return Me
    End Function

    ''' <summary>The file dialog of dlg: these files chosen, or Cancel when none is given.</summary>
    Public Function Files(dlg As FileDialog, ParamArray names() As String) As Answers
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, String, Boolean), Action(Of Form))(
            Function(f, t) f.GetType().Name = "DialogForm",
            Sub(f)
                Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
                If names.Length = 0 Then
                    CType(GetType(FileDialog).GetField("cancelButton", flags).GetValue(dlg), Button).PerformClick()
                    Return
                End If
                CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dlg), ComboBox).Text =
                    If(names.Length = 1, names(0), String.Join(" ", names.Select(Function(n) """" & n & """")))
                CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dlg), Button).PerformClick()
            End Sub))
        Return Me
    End Function

    Public Function Dialog(Of T As Form)(act As Action(Of T)) As Answers
        steps.Enqueue(New KeyValuePair(Of Func(Of Form, String, Boolean), Action(Of Form))(
            Function(f, s) TypeOf f Is T, Sub(f) act(CType(f, T))))
        Return Me
    End Function

    Private Sub Tick(sender As Object, e As EventArgs) Handles timer.Tick
        If Idle IsNot Nothing Then Idle()
        Dim open As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If open Is Nothing Then
            last = Nothing
            Return
        End If
        If open Is last Then Return
        Dim text As String = open.Text
        If open.GetType().Name = "MessageBoxForm" Then
            text = CStr(open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(open))
            Messages.Add(text)
        End If
        last = open
        If steps.Count > 0 AndAlso steps.Peek().Key.Invoke(open, text) Then
            steps.Dequeue().Value.Invoke(open)
        Else
            Unexpected.Add(open.GetType().Name & ": " & text)
            open.Close()
        End If
    End Sub

    ''' <summary>Every answer was given and no other dialog came.</summary>
    Public Sub Check()
        Assert.That(Unexpected, Iz.Empty, "dialogs nobody expected")
        Assert.That(steps.Count, Iz.EqualTo(0), "answers never asked for; messages: " & String.Join(" | ", Messages))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Stop()
        timer.Dispose()
    End Sub
End Class
