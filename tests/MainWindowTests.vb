Imports System.Reflection
Imports calvorio

''' <summary>
''' The main window in this process, started as the program starts it (its default instance,
''' behind the licence prompt answered with an empty key), then used through its links, buttons
''' and dialogs. The tests run in order: the trial's sheet count goes on from one to the next.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MainWindowTests
    ''' <summary>
    ''' One default instance of the main window is shared by all the ordered tests. Its state, such
    ''' as the read model and the trial's sheet count, carries from each test to the next.
    ''' </summary>
    Private main As Form1
    ''' <summary>
    ''' This folder becomes XDG_CONFIG_HOME. C1 then expects markuninfo/workspace and markunresults
    ''' to be made under it.
    ''' </summary>
    Private config As String
    Private dir As String
    ' The model sheet: a marked column for answer rows 1 to 6 (sheet rows 3 to 8).
    Private ReadOnly model() As Integer = {10, 12, 9, 0, 20, 15}

    ''' <summary>
    ''' Form3.Label1 holds this run's results folder, with any backslash turned to a slash.
    ''' </summary>
    Private ReadOnly Property Results As String
        Get
            Return Global.calvorio.My.MyProject.Forms.Form3.Label1.Text.Replace("\", "/")
        End Get
    End Property

    ''' <summary>
    ''' The helper's output folder during a load. C3 watches it from another thread to answer the
    ''' helper's review window.
    ''' </summary>
    Private ReadOnly Property Workspace As String
        Get
            Return Path.Combine(config, "markuninfo", "workspace", "tmp0")
        End Get
    End Property

    <OneTimeSetUp>
    Public Sub Start()
        config = NewFolder()
        dir = NewFolder()
        ' The variable and current directory must be set before the form's default instance is
        ' first touched, which happens on the next line. That first access is where the program
        ' starts.
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", config)
        Environment.CurrentDirectory = Build
        main = Global.calvorio.My.MyProject.Forms.Form1
        ' The licence prompt (Dialog4) is answered with an empty key, and the folder message that
        ' follows with OK. Start is done once Form3, the settings window, is shown.
        Using a As New Answers()
            a.Dialog(Of Dialog4)(Sub(d)
                                     d.TextBox1.Text = ""
                                     d.OK_Button.PerformClick()
                                 End Sub).Message("を保存場所に設定しました。", "OK")
            main.Show()
            Pump(Function() Global.calvorio.My.MyProject.Forms.Form3.Visible)
            a.Check()
        End Using
    End Sub

    <OneTimeTearDown>
    Public Sub EndHelpers()
        EndStarted()
    End Sub

    ''' <summary>
    ''' Pump runs the message loop every 20 ms until the condition holds or the time runs out. The
    ''' last assert makes a timeout fail the test with the waiting time in its message.
    ''' </summary>
    Private Shared Sub Pump(done As Func(Of Boolean), Optional seconds As Integer = 30)
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.That(done(), "waited " & seconds & " s")
    End Sub

    ''' <summary>A user's click on a link: its LinkClicked event.</summary>
    Private Shared Sub Click(link As LinkLabel)
        Assert.That(link.Enabled AndAlso link.Visible, link.Name & " can be clicked")
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
        Application.DoEvents()
    End Sub

    Private Function Rows(list As ListBox) As String()
        Return list.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    <Test, Order(1)>
    Public Sub C1_StartMakesTheFoldersAndShowsTheSettingsOverTheMainWindow()
        ' The workspace starts empty. Eight log lines end with the unauthenticated entry that the
        ' empty key produces.
        Assert.That(Directory.GetFileSystemEntries(Path.Combine(config, "markuninfo", "workspace")), Iz.Empty)
        Dim log() As String = File.ReadAllLines(Path.Combine(Build.Substring(0, 2), "markuninfo", "markunlog.txt"))
        Assert.That(log.Length, Iz.EqualTo(8))
        Assert.That(log(7), Iz.EqualTo("[認証番号]未認証"))
        Assert.That(Directory.Exists(Results), Results)
        Assert.That(Path.GetDirectoryName(Results), Iz.EqualTo(Path.Combine(config, "markunresults")))
        Assert.That(main.Label21.Visible, "the trial notice")
        Assert.That(main.Enabled, Iz.False)
        ' Button1 closes Form3. Its closing handler only hides it and enables the main window
        ' again, so the form must not be disposed and its results folder must still exist.
        Global.calvorio.My.MyProject.Forms.Form3.Button1.PerformClick()
        Pump(Function() main.Enabled)
        Assert.That(Global.calvorio.My.MyProject.Forms.Form3.Visible, Iz.False)
        Assert.That(Global.calvorio.My.MyProject.Forms.Form3.IsDisposed, Iz.False)
        Assert.That(Directory.Exists(Results), "Form3.Label1 keeps the results folder")
    End Sub

    <Test, Order(2)>
    Public Sub C2_PaperTypeFollowsEachComboBoxAndTheBoxesAreClamped()
        Dim form3 As Form3 = Global.calvorio.My.MyProject.Forms.Form3
        ' Any of the three paper-type boxes sets the other two. Index 2 puts 50 and 23 into both
        ' pairs of size boxes.
        main.ComboBox2.SelectedIndex = 2
        Assert.That({main.TextBox9.Text, main.TextBox8.Text, main.TextBox12.Text, main.TextBox13.Text}, Iz.EqualTo({"50", "23", "50", "23"}))
        Assert.That({main.ComboBox1.SelectedIndex, form3.ComboBox3.SelectedIndex}, Iz.EqualTo({2, 2}))
        main.ComboBox1.SelectedIndex = 1
        Assert.That({main.ComboBox2.SelectedIndex, form3.ComboBox3.SelectedIndex}, Iz.EqualTo({1, 1}))
        Assert.That(main.TextBox9.Text & "x" & main.TextBox8.Text, Iz.EqualTo("59x30"))
        ' A change made in Form3 goes back through Form1.paper_chosen to both of the main window's
        ' boxes.
        form3.ComboBox3.SelectedIndex = 3
        Assert.That({main.ComboBox2.SelectedIndex, main.ComboBox1.SelectedIndex}, Iz.EqualTo({3, 3}))
        main.ComboBox2.SelectedIndex = 0
        Assert.That(main.TextBox9.Text & "x" & main.TextBox8.Text, Iz.EqualTo("74x33"), "a user's change right after one in Form3")
        Assert.That({main.ComboBox1.SelectedIndex, form3.ComboBox3.SelectedIndex}, Iz.EqualTo({0, 0}))
        ' The boxes are clamped as they are set. For example, 200 and 5 become 81 and 14, and 99
        ' in TextBox8 becomes 41.
        main.TextBox9.Text = "200"
        main.TextBox8.Text = "5"
        Assert.That({main.TextBox8.Text, main.TextBox9.Text}, Iz.EqualTo({"14", "81"}))
        main.TextBox8.Text = "99"
        Assert.That(main.TextBox8.Text, Iz.EqualTo("41"))
        ' Setting an index the box already has raises no change event. Going through 1 back to 0
        ' therefore puts the 74x33 sizes back for later tests.
        main.ComboBox2.SelectedIndex = 1
        main.ComboBox2.SelectedIndex = 0
    End Sub

    ''' <summary>LinkLabel1 with the file dialog answered, after the answers given.</summary>
    Private Sub Load(file As String, Optional a As Answers = Nothing)
        ' A caller's Answers, holding messages queued before the file dialog, is disposed here
        ' along with the default one.
        If a Is Nothing Then a = New Answers()
        Using a
            a.Files(main.dlgOpen, file)
            Click(main.LinkLabel1)
            a.Check()
        End Using
    End Sub

    <Test, Order(3)>
    Public Sub C8_BlackLevelIsAutomaticByTheTrackBarOrSetByHand()
        Dim file As String = SavePng(Sheet(model), dir, "model.png")
        ' With CheckBox1 on, the black level is measured: the bar at 20 gives 20 % of the span
        ' from 0 to 255, which is 51 in Label40. TextBox6 shows 80.
        main.CheckBox1.Checked = True
        main.TrackBar1.Value = 20
        Load(file)
        Assert.That(Val(main.Label40.Text), Iz.EqualTo(51).Within(1), "darkest 0, white 255: 20 %")
        Assert.That(main.TextBox6.Text, Iz.EqualTo("80"))
        ' The histogram as PictureBox1 paints it on its tab.
        main.TabControl1.SelectedIndex = 1
        Dim hist As New Bitmap(main.PictureBox1.Width, main.PictureBox1.Height)
        Using g As Graphics = Graphics.FromImage(hist)
            g.Clear(Color.White)
            GetType(PictureBox).GetMethod("OnPaint", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(main.PictureBox1, {New PaintEventArgs(g, New Rectangle(0, 0, hist.Width, hist.Height))})
        End Using
        main.TabControl1.SelectedIndex = 0
        ' Dark pixels count as the histogram's bars and strong red ones as the threshold marker.
        Dim dark As Integer = 0, red As Integer = 0
        For x As Integer = 0 To hist.Width - 1
            For y As Integer = 0 To hist.Height - 1
                Dim c As Color = hist.GetPixel(x, y)
                If c.R < 60 AndAlso c.G < 60 Then dark += 1
                If c.R > 180 AndAlso c.G < 80 Then red += 1
            Next
        Next
        Assert.That(dark, Iz.GreaterThan(50), "the histogram's bars")
        Assert.That(red, Iz.GreaterThan(0), "the threshold marker")
        main.TrackBar1.Value = 50
        ' With CheckBox1 off, the typed 30 stays and Label40 is not measured again. The new load
        ' first asks to discard the read model, and the answer is Yes.
        main.CheckBox1.Checked = False
        main.TextBox6.Text = "30"
        Load(file, New Answers().Message("読み取り済みの正解画像情報を破棄します。", "Yes"))
        Assert.That(main.TextBox6.Text, Iz.EqualTo("30"), "by hand")
        Assert.That(Val(main.Label40.Text), Iz.EqualTo(51).Within(1), "not measured")
        main.CheckBox1.Checked = True
        ' A dark band in the top margin, across the first samples: white is the brightest ones.
        Dim banded As Bitmap = Sheet(model)
        Using g As Graphics = Graphics.FromImage(banded)
            g.FillRectangle(Brushes.Black, 0, 0, 600, 40)
        End Using
        ' With the top 40 rows painted black, white must still come out as 255. TextBox6 follows
        ' the bar's 50.
        Load(SavePng(banded, dir, "banded.png"), New Answers().Message("破棄します", "Yes"))
        Assert.That(main.Label39.Text, Iz.EqualTo("255"), "white")
        Assert.That(main.TextBox6.Text, Iz.EqualTo("50"))
    End Sub

    <Test, Order(4)>
    Public Sub C3_TifZipAndPdfGoThroughTheHelpersReviewWindow()
        Dim sheetBmp As Bitmap = Sheet(model)
        Dim tif As String = Path.Combine(dir, "pages.tif")
        SaveTif(tif, Solid(300, 200, Color.White), sheetBmp)
        ' Loading blocks this thread while the helper runs, so its review window is answered from
        ' another task. Down chooses page 2, the sheet, which is checked by the image size.
        Dim pick As Task = Task.Run(Sub() ChooseInHelper(Workspace, "Down", TifList, TifPreview))
        Load(tif, New Answers().Message("破棄します", "Yes"))
        pick.Wait()
        Assert.That(main.pctSource.Image.Size, Iz.EqualTo(sheetBmp.Size), "page 2 of the TIF")
        Dim zip As String = Path.Combine(dir, "model.zip")
        SaveZip(zip, Entry("model.png", sheetBmp), Entry("other.png", Solid(300, 200, Color.White)))
        ' No key keeps the first entry, model.png.
        pick = Task.Run(Sub() ChooseInHelper(Workspace, "", ZipList, ZipPreview))
        Load(zip, New Answers().Message("破棄します", "Yes"))
        pick.Wait()
        Assert.That(main.pctSource.Image.Size, Iz.EqualTo(sheetBmp.Size), "the ZIP's first image")
        Dim pdf As String = Path.Combine(dir, "pages.pdf")
        SavePdf(pdf, "0 0 0 rg 10 10 50 50 re f", "0 0 1 rg 0 0 300 200 re f")
        pick = Task.Run(Sub() ChooseInHelper(Workspace, "Down", TifList, TifPreview))
        Load(pdf, New Answers().Message("破棄します", "Yes"))
        pick.Wait()
        Dim page As Bitmap = CType(main.pctSource.Image, Bitmap)
        Assert.That(page.GetPixel(page.Width \ 2, page.Height \ 2).ToArgb(), Iz.EqualTo(Color.Blue.ToArgb()), "the PDF's page 2")
    End Sub

    <Test, Order(5)>
    Public Sub C4_ReadsTheModelSheetIntoRowsAndSavesBothImages()
        Load(SavePng(Sheet(model), dir, "model.png"), New Answers().Message("破棄します", "Yes"))
        Using a As New Answers()
            ' Button1 reads the loaded sheet. Dialog3 is accepted, which fills ListBox1 and saves
            ' both the unread and the read model images into the results folder.
            a.Dialog(Of Dialog3)(Sub(d) d.OK_Button.PerformClick())
            main.Button1.PerformClick()
            a.Check()
        End Using
        Assert.That(Rows(main.ListBox1), Iz.EqualTo(ModelRows()))
        Assert.That(File.Exists(Path.Combine(Results, "(読取り前の正解)model.jpg")))
        Assert.That(File.Exists(Path.Combine(Results, "(読取り済みの正解)model.jpg")))
    End Sub

    Private Function ModelRows() As String()
        ' Thirty rows, with rows beyond the six in model given 0.
        Return Enumerable.Range(0, 30).Select(Function(i) Row(If(i < model.Length, model(i), 0))).ToArray()
    End Function

    ''' <summary>The registered groups: first row, last row, points.</summary>
    Private Function Groups() As String
        ' Slots 1 to 500 of groupe are scanned, and a slot counts only when its points, column 3,
        ' are not 0. For example, one row 2 alone worth 1 point gives "2-2:1".
        Dim g As New List(Of String)
        For k As Integer = 1 To 500
            If main.groupe(k, 3) <> 0 Then g.Add(main.groupe(k, 1) & "-" & main.groupe(k, 2) & ":" & main.groupe(k, 3))
        Next
        Return String.Join(" ", g)
    End Function

    <Test, Order(6)>
    Public Sub C5_RegistersAPointForEachMarkedRowAndSavesTheAnswerData()
        ' Row 4 of the model is 0, so it gets no group. The five marked rows get one point each.
        Assert.That(Groups(), Iz.EqualTo("1-1:1 2-2:1 3-3:1 5-5:1 6-6:1"), "配点 in Dialog3")
        Assert.That(main.LinkLabel15.Enabled, "grading")
        Dim data As String = Path.Combine(Results, "(正解データ)model.txt")
        ' The answer data has five lines before the rows. It is deleted so that its reappearance
        ' shows LinkLabel13 saves it again.
        Assert.That(File.ReadAllLines(data).Skip(5), Iz.EqualTo(ModelRows()))
        File.Delete(data)
        ' 設定: the settings stay open, with 配点 (LinkLabel13) and re-reading (LinkLabel5).
        Using a As New Answers()
            ' Retry_Button in Dialog3 leaves the settings open instead of finishing them.
            a.Message("再読み込みします", "Yes").Dialog(Of Dialog3)(Sub(d) d.Retry_Button.PerformClick())
            main.Button1.PerformClick()
            a.Check()
        End Using
        Assert.That(main.LinkLabel5.Enabled AndAlso main.LinkLabel13.Enabled)
        Assert.That(File.Exists(data), Iz.False)
        Click(main.LinkLabel13)
        Assert.That(Groups(), Iz.EqualTo("1-1:1 2-2:1 3-3:1 5-5:1 6-6:1"))
        Assert.That(main.LinkLabel15.Enabled AndAlso File.Exists(data))
        Using a As New Answers()
            a.Message("再読み込みします", "Yes").Dialog(Of Dialog3)(Sub(d) d.OK_Button.PerformClick())
            Click(main.LinkLabel5)
            a.Check()
        End Using
        Assert.That(Rows(main.ListBox1), Iz.EqualTo(ModelRows()))
    End Sub

    <Test, Order(7)>
    Public Sub C4_APictureThatIsNotASheetGivesTheMessageAndTheMenuBack()
        ' A picture without a sheet ends in the paper message. The menu comes back and no row is
        ' read.
        Load(SavePng(NotASheet(), dir, "photo.png"), New Answers().Message("破棄します", "Yes"))
        Using a As New Answers()
            a.Message("用紙の情報が正しく得られません", "OK")
            main.Button1.PerformClick()
            a.Check()
        End Using
        Assert.That(main.TabControl1.Enabled AndAlso main.Enabled, "the menu")
        Assert.That(main.ListBox1.Items.Count, Iz.EqualTo(0))
    End Sub

    <Test, Order(8)>
    Public Sub C6_SavedAnswerDataLoadsBackWithoutASheet()
        Dim notData As String = Path.Combine(dir, "notes.txt")
        ' A four-line text file is refused as answer data, and grading stays disabled.
        File.WriteAllLines(notData, {"a", "b", "c", "d"})
        Using a As New Answers()
            a.Files(main.dlgOpen, notData).Message("正解データのファイルではありません。", "OK")
            Click(main.LinkLabel3)
            a.Check()
        End Using
        Assert.That(main.LinkLabel15.Enabled, Iz.False)
        Dim data As String = Path.Combine(dir, "saved.txt")
        ' A copy of the saved answer data restores both the rows and the groups without any sheet.
        File.Copy(Path.Combine(Results, "(正解データ)model.txt"), data)
        Using a As New Answers()
            a.Files(main.dlgOpen, data)
            Click(main.LinkLabel3)
            a.Check()
        End Using
        Assert.That(Rows(main.ListBox1), Iz.EqualTo(ModelRows()))
        Assert.That(Groups(), Iz.EqualTo("1-1:1 2-2:1 3-3:1 5-5:1 6-6:1"))
        Assert.That(main.LinkLabel15.Enabled, "grading")
    End Sub
    ' Answer sheets: A answers as the model, B misses rows 2 and 5 (groups 2 and 4).
    Private ReadOnly answersB() As Integer = {10, 13, 9, 0, 19, 15}

    ''' <summary>LinkLabel15 with these files chosen; the closing message answered.</summary>
    Private Function Grade(files() As String, Optional a As Answers = Nothing) As Answers
        ' Without a caller's Answers, the files are given to the open dialog and the closing
        ' message is answered. A caller's Answers must queue its own files and messages.
        If a Is Nothing Then a = New Answers().Files(main.dlgOpen, files).Message("採点が終了しました", "OK")
        Using a
            Click(main.LinkLabel15)
            a.Check()
        End Using
        Assert.That(main.Enabled AndAlso main.TabControl1.Enabled, "the menu back")
        Return a
    End Function

    Private Function ResultLines(name As String) As String()
        Return File.ReadAllLines(Path.Combine(Results, name))
    End Function

    <Test, Order(9)>
    Public Sub C7_GradesSheetsIntoTheCsvFilesTheMarkedImagesAndTheGrids()
        Dim a As String = SavePng(Sheet(model, "12345"), dir, "A.png")
        Dim b As String = SavePng(Sheet(answersB, "98760"), dir, "B.png")
        ' The results folder is made again when it is gone.
        Directory.Delete(Results, True)
        Dim done As Answers = Grade({a, b})
        Assert.That(done.Messages.Last(), Does.Contain("採点結果.csv").And.Contain("分析データ.csv"))
        ' Each line gives the number, the ID, one mark per group, the image name and the score. B
        ' misses rows 2 and 5, which are groups 2 and 4 because row 4 has no group, so it scores 5
        ' − 2 = 3.
        Assert.That(ResultLines("採点結果.csv"), Iz.EqualTo({" ,配点→, 1, 1, 1, 1, 1,",
            " 1,12345,○,○,○,○,○,,__A.jpg, 5", " 2,98760,○,×,○,×,○,,__B.jpg, 3"}))
        Assert.That(ResultLines("分析データ.csv"), Iz.EqualTo({"12345,3,5,2,D,8,,__A.jpg,", "98760,3,6,2,C,8,,__B.jpg,"}))
        Assert.That(File.Exists(Path.Combine(Results, "a_result_of___A.jpg")) AndAlso File.Exists(Path.Combine(Results, "a_result_of___B.jpg")))
        Dim grid As DataGridView = Global.calvorio.My.MyProject.Forms.Form5.DataGridView1
        Assert.That(Global.calvorio.My.MyProject.Forms.Form5.Visible)
        ' Column 1 of the grid holds the ID and column 9 the score, for rows 1 and 2.
        Assert.That(Enumerable.Range(1, 2).Select(Function(r) grid.Item(1, r).Value & " " & grid.Item(9, r).Value), Iz.EqualTo({"12345  5", "98760  3"}))
        ' A second grading: ZIP and TIF pages, into new files beside the first.
        Dim zip As String = Path.Combine(dir, "zsheets.zip")
        SaveZip(zip, Entry("A.png", Sheet(model, "12345")), Entry("B.png", Sheet(answersB, "98760")))
        Dim tif As String = Path.Combine(dir, "tsheets.tif")
        SaveTif(tif, Sheet(model, "12345"), Sheet(answersB, "98760"))
        ' A second run writes N_-prefixed files and numbers on from 3. Images from the archive are
        ' named after it, and TIF pages get names such as (tsheets_tif)__1.jpg.
        Grade({zip, tif})
        Assert.That(ResultLines("N_採点結果.csv").Skip(1), Iz.EqualTo({" 3,12345,○,○,○,○,○,,(zsheets)__A.jpg, 5",
            " 4,98760,○,×,○,×,○,,(zsheets)__B.jpg, 3", " 5,12345,○,○,○,○,○,,(tsheets_tif)__1.jpg, 5", " 6,98760,○,×,○,×,○,,(tsheets_tif)__2.jpg, 3"}))
        Assert.That(ResultLines("N_分析データ.csv").Length, Iz.EqualTo(4))
        Assert.That(ResultLines("採点結果.csv").Length, Iz.EqualTo(3), "the first file stays")
        Assert.That(File.Exists(Path.Combine(Results, "a_result_of_(tsheets_tif)__2.jpg")))
    End Sub

    <Test, Order(10)>
    Public Sub C7_AnUnreadableSheetGoesToTheErrorLogAndTheList()
        Dim file As String = SavePng(NotASheet(), dir, "photo.png")
        ' An unreadable sheet gives one line in err_log.csv and one entry in ListBox3, which
        ' LinkLabel8 shows.
        Dim done As Answers = Grade({file})
        Assert.That(done.Messages.Last(), Does.Contain("err_log.csv"))
        Assert.That(ResultLines("err_log.csv"), Iz.EqualTo({file & " が読み取れません"}))
        Assert.That(Rows(main.ListBox3), Iz.EqualTo({file}))
        Click(main.LinkLabel8)
        Assert.That(main.ListBox3.Visible)
    End Sub

    <Test, Order(11)>
    Public Sub C12_Button10StopsGradingAtTheNextSheet()
        Dim sheets() As String = {"C", "D", "E"}.Select(Function(n) SavePng(Sheet(model, "11111"), dir, n & ".png")).ToArray()
        Dim a As New Answers()
        a.Files(main.dlgOpen, sheets).Message("採点を中止しますか？", "Yes").Message("採点が終了しました", "OK")
        ' Whenever the message loop is idle and Button10 is visible, it is clicked. The stop
        ' question is answered Yes, so grading ends after one or two of the three sheets.
        a.Idle = Sub() If main.Button10.Visible Then main.Button10.PerformClick()
        Grade(Nothing, a)
        Dim graded() As String = ResultLines("N_N_採点結果.csv").Skip(1).ToArray()
        Assert.That(graded.Length, Iz.InRange(1, 2), "stopped before the last sheet")
        ' Numbering goes on from the earlier runs, so C is sheet 8.
        Assert.That(graded(0), Iz.EqualTo(" 8,11111,○,○,○,○,○,,__C.jpg, 5"))
        Assert.That(main.Button10.Visible, Iz.False)
    End Sub

    <Test, Order(12)>
    Public Sub C7_TheTrialStopsAtTenSheetsInAll()
        ' The trial allows ten sheets in all. Of these four, only the sheets up to the 10th are
        ' graded, after the limit message.
        Dim sheets() As String = Enumerable.Range(1, 4).Select(Function(i) SavePng(Sheet(model, "3333" & i), dir, "F" & i & ".png")).ToArray()
        Grade(Nothing, New Answers().Files(main.dlgOpen, sheets).Message("試用版なので合計１０枚以下", "OK").Message("採点が終了しました", "OK"))
        Assert.That(ResultLines("N_N_N_採点結果.csv").Last(), Does.StartWith(" 10,3333"), "sheets up to the 10th")
        ' Once ten sheets are reached, the next run gives only the message and writes no new
        ' results file.
        Grade(Nothing, New Answers().Files(main.dlgOpen, sheets(3)).Message("試用版なので合計１０枚以下", "OK").Message("採点が終了しました", "OK"))
        Assert.That(File.Exists(Path.Combine(Results, "N_N_N_N_採点結果.csv")), Iz.False, "the 11th sheet")
    End Sub

    <Test, Order(13)>
    Public Sub C2_WithGradedRowsAPaperTypeChangeAsksFirst()
        Using a As New Answers()
            ' With graded rows, a paper-type change asks first. Answering No keeps index 0 and the
            ' 74x33 sizes.
            a.Message("読み取る用紙のサイズが変更されました", "No")
            main.ComboBox2.SelectedIndex = 2
            a.Check()
        End Using
        Assert.That({main.ComboBox2.SelectedIndex, main.ComboBox1.SelectedIndex}, Iz.EqualTo({0, 0}))
        Assert.That(main.TextBox9.Text & "x" & main.TextBox8.Text, Iz.EqualTo("74x33"))
    End Sub

    <Test, Order(14)>
    Public Sub C9_C10_TheKeyBoxShowsOrHidesTheKeyAndCloses_Button2HidesTheMenu()
        ' On tab 4, Button6 switches TextBox14 between a shown key and '*'. Button7 hides
        ' GroupBox14.
        main.TabControl1.SelectedIndex = 4
        main.Button6.PerformClick()
        Assert.That(main.TextBox14.PasswordChar, Iz.EqualTo(ChrW(0)))
        main.Button6.PerformClick()
        Assert.That(main.TextBox14.PasswordChar, Iz.EqualTo("*"c))
        main.Button7.PerformClick()
        Assert.That(main.GroupBox14.Visible, Iz.False)
        main.TabControl1.SelectedIndex = 0
        ' Button2 hides the menu. It is shown again so the window is left usable.
        main.Button2.PerformClick()
        Assert.That(main.TabControl1.Visible, Iz.False)
        main.TabControl1.Show()
    End Sub
End Class
