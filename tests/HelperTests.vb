''' <summary>
''' work003 (images out of a ZIP), work002 (pages of a multi-page TIF/GIF) and work001 (pages of
''' a PDF, built from work002's files), started as the
''' main program starts them: ",FILE,FLAG,FOLDER".
''' </summary>
<TestFixture>
Public Class HelperTests
    Private dir As String
    Private outDir As String

    <SetUp>
    Public Sub MakeFolders()
        dir = NewFolder()
        outDir = Path.Combine(dir, "out")
        Directory.CreateDirectory(outDir)
    End Sub

    <TearDown>
    Public Sub EndHelpers()
        EndStarted()
    End Sub

    Private Function Listed() As String()
        Return File.ReadAllLines(Path.Combine(outDir, "dest_files.txt")).Where(Function(l) l.Trim() <> "").ToArray()
    End Function

    Private Function Zip(ParamArray entries() As KeyValuePair(Of String, Bitmap)) As String
        Dim file As String = Path.Combine(dir, "a.zip")
        SaveZip(file, entries)
        Return file
    End Function

    Private Function Tif() As String
        Dim file As String = Path.Combine(dir, "multi.tif")
        SaveTif(file, Solid(300, 200, Color.White), Solid(300, 200, Color.Blue))
        Return file
    End Function

    <Test>
    Public Sub W3_1_ExtractsEveryImageIntoTheFolderAndListsThem()
        ' The leftover file makes the listing check below a check that the helper empties its
        ' output folder before writing, because old.txt must not be among the files found
        ' afterwards.
        File.WriteAllText(Path.Combine(outDir, "old.txt"), "left over")
        ' Five entries go into the archive. Only the two images should come out, with the
        ' subfolder entry flattened to sub-b.png. The text entry, the extensionless "ab" entry and
        ' the entry whose name climbs out with "..\" must all be left behind.
        Dim zipFile As String = Zip(Entry("a.png", Solid(40, 30, Color.Red)), Entry("sub/b.png", Solid(40, 30, Color.Blue)),
                                    Entry("notes.txt", Nothing), Entry("..\evil.png", Solid(40, 30, Color.Red)), Entry("ab", Nothing))
        ' Arguments start with an empty field, then the input, the review flag and the output
        ' folder. A finished run without review is expected to exit with code 2.
        Dim code As Integer = Finish(StartHelper("work003.exe", "," & zipFile & ",false," & outDir))
        Assert.That(code, Iz.EqualTo(2))
        Assert.That(Directory.GetFiles(outDir).Select(Function(f) Path.GetFileName(f)), Iz.EquivalentTo({"a.png", "sub-b.png", "dest_files.txt"}))
        ' Separators are normalised before comparing, and the list must follow the archive's
        ' order: a.png, then sub-b.png.
        Assert.That(Listed().Select(Function(l) l.Replace("\", "/")), Iz.EqualTo({outDir & "/a.png", outDir & "/sub-b.png"}))
        Assert.That(File.Exists(Path.Combine(dir, "evil.png")), Iz.False, "an entry outside the folder")
    End Sub

    <Test>
    Public Sub W3_2_NoImageGivesTheMessageNoListAndZero()
        ' An archive holding no image makes the helper show a window that must be dismissed with
        ' Return. It then exits with 0 and writes no list file at all.
        Dim zipFile As String = Zip(Entry("notes.txt", Nothing))
        Dim p As Process = StartHelper("work003.exe", "," & zipFile & ",false," & outDir)
        Keys(WaitWindow("work003"), "Return")
        Assert.That(Finish(p), Iz.EqualTo(0))
        Assert.That(File.Exists(Path.Combine(outDir, "dest_files.txt")), Iz.False)
    End Sub

    <Test>
    Public Sub W3_3_ReviewPreviewsAndReturnsTheChosenImage()
        ' With the review flag true, the helper shows its review window instead of returning every
        ' image.
        Dim p As Process = StartHelper("work003.exe", "," & Input("work003.exe") & ",true," & outDir)
        ' 再実行 (Button5) extracts again: the list still holds each image once.
        ClickIn(ReviewWindow(outDir), 117, 576)
        ' End moves the selection to the last image, the blue b.png. The preview is checked for
        ' blue before it is chosen, so only b.png is listed.
        ChooseInHelper(outDir, "End", ZipList, ZipPreview, Color.Blue)
        Assert.That(Finish(p), Iz.EqualTo(2))
        Assert.That(Listed(), Iz.EqualTo({outDir & "\b.png"}))
        ' 決定 while a long extraction still runs ends it there.
        Dim many As String = Path.Combine(dir, "many.zip")
        Dim tiny As Bitmap = Solid(4, 4, Color.White)
        SaveZip(many, Enumerable.Range(1, 3000).Select(Function(i) Entry(i & ".png", tiny)).ToArray())
        p = StartHelper("work003.exe", "," & many & ",true," & outDir)
        ChooseInHelper(outDir, "", New Point(ZipList.X, ZipList.Y + 12), ZipPreview)
        Assert.That(Finish(p), Iz.EqualTo(2))
        Assert.That(Listed(), Iz.EqualTo({outDir & "\2.png"}))
        ' Finding fewer files than the 3000 images plus the list shows the choice stopped
        ' extraction early.
        Assert.That(Directory.GetFiles(outDir).Length, Iz.LessThan(3001), "stopped before the last image")
    End Sub

    <Test>
    Public Sub W3_5_W2_4_LeaveAtOnceOnWrongArgumentsOrASecondCopy()
        Dim zipFile As String = Zip(Entry("a.png", Solid(40, 30, Color.White)))
        ' Leaving out the folder argument, or giving work002 an extra fourth one, must end the
        ' helper with 0 within 20 seconds. Nothing may be written.
        Assert.That(Finish(StartHelper("work003.exe", "," & zipFile & ",false"), 20), Iz.EqualTo(0))
        Assert.That(Finish(StartHelper("work002.exe", "," & Tif() & ",false," & outDir & ",x"), 20), Iz.EqualTo(0))
        Assert.That(Directory.GetFiles(outDir), Iz.Empty)
        ' For each helper, a first copy is held open on its review window. A second copy with the
        ' same input must then exit with 0 and leave its own folder empty.
        For Each helper As String In {"work003.exe", "work002.exe"}
            Dim input As String = If(helper = "work003.exe", zipFile, Tif())
            Dim first As Process = StartHelper(helper, "," & input & ",true," & outDir)
            WaitWindow(HelperTitle)
            Dim second As String = Path.Combine(dir, "second")
            Directory.CreateDirectory(second)
            Assert.That(Finish(StartHelper(helper, "," & input & ",false," & second), 20), Iz.EqualTo(0), helper)
            Assert.That(Directory.GetFiles(second), Iz.Empty, helper)
            ' The first copy is killed and awaited so the next loop pass and the teardown start
            ' with no copy running.
            first.Kill()
            first.WaitForExit()
        Next
    End Sub

    Private Function Pdf() As String
        ' The space in the file name checks that a path with spaces reaches the PDF renderer
        ' whole. Page 2 is filled blue over 300 by 200.
        Dim file As String = Path.Combine(dir, "two pages.pdf")
        SavePdf(file, "0 0 0 rg 10 10 50 50 re f", "0 0 1 rg 0 0 300 200 re f")
        Return file
    End Function

    ''' <summary>Two images or pages, white then blue, in what the helper reads.</summary>
    Private Function Input(helper As String) As String
        ' Any name other than the two listed, which here means work001.exe, gets the two-page PDF.
        Select Case helper
            Case "work003.exe"
                Return Zip(Entry("a.png", Solid(40, 30, Color.White)), Entry("b.png", Solid(40, 30, Color.Blue)))
            Case "work002.exe"
                Return Tif()
            Case Else
                Return Pdf()
        End Select
    End Function

    ''' <summary>
    ''' work001 must give the same result as work002: 1.png and 2.png, listed in page order, with
    ''' the leftover file gone.
    ''' </summary>
    <TestCase("work002.exe"), TestCase("work001.exe")>
    Public Sub W2_1_W1_1_SaveEveryPageAsPngAndListThem(helper As String)
        File.WriteAllText(Path.Combine(outDir, "old.txt"), "left over")
        Dim code As Integer = Finish(StartHelper(helper, "," & Input(helper) & ",false," & outDir))
        Assert.That(code, Iz.EqualTo(2))
        Assert.That(Listed(), Iz.EqualTo({outDir & "\1.png", outDir & "\2.png"}))
        Assert.That(Directory.GetFiles(outDir).Select(Function(f) Path.GetFileName(f)), Iz.EquivalentTo({"1.png", "2.png", "dest_files.txt"}))
        ' Page 2's centre being blue shows the pages kept their order and were rendered.
        Using page2 As New Bitmap(Path.Combine(outDir, "2.png"))
            Assert.That(page2.GetPixel(page2.Width \ 2, page2.Height \ 2).ToArgb(), Iz.EqualTo(Color.Blue.ToArgb()))
        End Using
    End Sub

    <TestCase("work002.exe"), TestCase("work001.exe")>
    Public Sub W2_2_W1_2_ReviewPreviewsAndReturnsTheChosenPage(helper As String)
        Dim p As Process = StartHelper(helper, "," & Input(helper) & ",true," & outDir)
        ' Down moves from page 1 to page 2, so only 2.png comes back.
        ChooseInHelper(outDir, "Down", TifList, TifPreview, Color.Blue)
        Assert.That(Finish(p), Iz.EqualTo(2))
        Assert.That(Listed(), Iz.EqualTo({outDir & "\2.png"}))
    End Sub

    <TestCase("work003.exe"), TestCase("work002.exe"), TestCase("work001.exe")>
    Public Sub W3_4_W2_3_W1_3_CancelLeavesTheMarker(helper As String)
        Dim p As Process = StartHelper(helper, "," & Input(helper) & ",true," & outDir)
        ClickIn(ReviewWindow(outDir), 759, 568)
        Keys(WaitWindow(Path.GetFileNameWithoutExtension(helper)), "Return")
        Assert.That(Finish(p), Iz.EqualTo(0))
        Assert.That(Listed(), Iz.EqualTo({"9999999999"}))
    End Sub
End Class
