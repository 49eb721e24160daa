' Grades a batch of scanned mark sheets against the registered answer rows and group points.
' saiten_2 takes image files from a dialog and expands multi-page TIFF, ZIP and PDF files into
' page paths. For each page it straightens the image, reads each group's rows through chk_gyou,
' turns them into ○/× strings, applies alternative answers and conditional groups, and draws marks
' and the score onto a copy of the page. Each page appends a line to a results CSV and an analysis
' CSV and adds a row to both grids on Form5, sharing form-level state such as groupe, kekka_su,
' sekisann_maisu, grid_flg and groupe_cng; set_groupe_default fills groupe when no points are
' registered.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Imaging

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' When annotate is True, the page also gets the score, the foot note, a blue band under each
    ''' group and highlights on the registered mark cells. When it is False, RadioButton6 is cleared
    ''' for the run, so no ○/× symbols are drawn either. A stop request and the page cap leave
    ''' through quit_de_yo, which restores the cursor, title and display options; a cancelled dialog
    ''' restores the options itself.
    ''' </summary>
    Private Sub saiten_2(ByVal annotate As Boolean)
        Dim gr, i, k, sno As Integer
        Dim setti As Boolean
        Dim j, Ln, LL, MM, LLL, LLLL, GG, HH As Integer
        Dim ta, att As Integer
        ' The two grids and both CSVs share one row layout: index 0 holds the grid row number, 1
        ' the sheet id, 2 to groupe_count+1 the group results, groupe_count+3 the file name, and
        ' in ans_deta only, groupe_count+4 the score. With 501 slots, groupe_count must stay at or
        ' below 496.
        Dim ans_deta(500), ten_deta(500), hyou_deta(500), ann, ak, ss, s2, s3 As String
        Dim atai, chk_ann As String
        Dim ftai As Single
        Dim gg2, gg1 As Single
        Dim ret As MsgBoxResult
        Dim cell_w, cell_h As Integer
        Dim yohaku_y As Integer
        ' mac holds the three registered values of a three-answer group and mac2 the three read
        ' values; only indices 0 to 2 are used.
        Dim mac(3), mac2(3) As Double
        Dim tmp_v As Double
        Dim iii As Integer
        Dim line_setti As String
        Dim atai3, atai4 As Single
        Dim max_2x, max_y As Integer
        Dim result_dir As String
        Dim bun_maisu As Boolean
        Dim k2 As Integer
        Dim ten_str As String
        Dim ans_deta2 As String
        Dim px2, py2 As Integer
        Dim ii As Integer
        Dim nkx, fnt_sz As Integer
        Dim x_jk2, y_jk2, x_jk3, y_jk3 As Double
        Dim g_cnt As Integer = 0

        Dim gr2 As Graphics
        Dim fnt80 As New System.Drawing.Font("ＭＳ ゴシック", 75, FontStyle.Regular)
        Dim fnt40 As New System.Drawing.Font("ＭＳ ゴシック", 50, FontStyle.Regular)
        Dim fnt48 As New System.Drawing.Font("ＭＳ ゴシック", 50, FontStyle.Regular)
        Dim fnt6 As New System.Drawing.Font("ＭＳ ゴシック", 20, FontStyle.Regular)
        Dim fnt7 As New System.Drawing.Font("ＭＳ ゴシック", 16, FontStyle.Regular)

        Dim ans_chk5 As String
        Dim File_Name, f_path, rls_fn, nwfn, File_Name2, f_path2, nwfile_name, nwfile_name2 As String
        Dim k_ten As Integer
        ' Indexed by row number, not by group: a True entry marks a row inside a zero-point group,
        ' and those rows are left out of the mark highlighting at the end of each page.
        Dim ChkMarkList(Max_groupe_count) As Boolean
        Dim ncx, ncy As Double
        Dim g_cnt2 As Integer = 0
        Dim q As Integer

        Dim tyu As Integer
        Dim end_msg As String
        Dim mark_labels As String
        ' The note is printed at the foot of each annotated page only when conditional groups
        ' exist (jouken_kosu above zero), since rid_msg stays empty otherwise.
        Dim org_msg As String = "（注)『▶』マークのついた箇所は、当該の問題およびその前の指定された問題が正解の場合のみ○と判定されます。"
        org_msg = org_msg & vbCrLf & "　　『別』と記されている箇所は、その解答欄に別解があることを示しています。"
        Dim rid_msg As String = ""

        ' all_count starts at one less than the grid's row count and grows by the number of chosen
        ' files; it is what the ten-sheet cap checks when Label21 is visible.
        all_count = Form5.DataGridView1.Rows.Count - 1
        ' Thirty single-character labels. A group whose header cell in DataGridView2 is empty uses
        ' them to name its mark positions, and the mark-string header row shows a prefix of them.
        mark_labels = "123456789ABCDEFGHIJKLMNOPQRSTU"

        File_Name2 = "分析データ.csv"

        setti = RadioButton5.Checked
        ' Unless annotate is set, the first display option is forced on. The user's choice saved in
        ' setti is restored on cancel and at the end.
        If Not annotate Then
            RadioButton5.Checked = True
            RadioButton6.Checked = False
        End If

        f_path2 = ""
        File_Name = "採点結果.csv"

        ' The loop body runs before the test, so index 1 is cleared even when Max_groupe_count is
        ' below 1; indices 1 to Max_groupe_count end False.
        k = 1
        Do
            ChkMarkList(k) = False
            k = k + 1
        Loop While k <= Max_groupe_count

        ' Every row from a group's first row to its last row is flagged when the group's points
        ' are zero.
        For k = 1 To groupe_count
            k_ten = groupe(k, 3)
            For j = groupe(k, 1) To groupe(k, 2)
                If k_ten = 0 Then ChkMarkList(j) = True
            Next j
        Next k

        ' Picks a results file name that does not yet exist by adding "N_" in front until Dir
        ' finds nothing. If 採点結果.csv exists, N_採点結果.csv is tried, then N_N_採点結果.csv. The
        ' trailing-backslash test keeps the separator from being doubled.
        Do
            If Microsoft.VisualBasic.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                f_path = Form3.Label1.Text & File_Name
            Else
                f_path = Form3.Label1.Text & "\" & File_Name
            End If
            rls_fn = Dir(f_path)
            If rls_fn <> File_Name Then Exit Do
            File_Name = "N_" & File_Name
        Loop While 1 <> 0

        ' The analysis file gets its own free name the same way, so each run starts fresh files;
        ' the point header written later goes only into the results file.
        Do
            If Microsoft.VisualBasic.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                f_path2 = Form3.Label1.Text & File_Name2
            Else
                f_path2 = Form3.Label1.Text & "\" & File_Name2
            End If
            rls_fn = Dir(f_path2)
            If rls_fn <> File_Name2 Then Exit Do
            File_Name2 = "N_" & File_Name2
        Loop While 1 <> 0

        Dim ext As String

        ' The dialog's filter and starting names come from form-level settings, and several files
        ' may be picked at once.
        dlgOpen.Filter = sheet_filter
        dlgOpen.FileName = sheet_file_names
        dlgOpen.Multiselect = True
        dlgOpen.Title = "登録済みの配点データに従って採点するマークシート画像ファイル(BMP,JPG,GIF,PNG,PDF,ZIP,TIF)を指定してください" & vbCrLf
        ' On cancel nothing has been processed, so the answer display is turned off and the saved
        ' option is put back before leaving.
        If dlgOpen.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
            disp_seikai_set(False)
            RadioButton5.Checked = setti
            RadioButton6.Checked = Not setti
            Exit Sub
        End If

        LinkLabel15.LinkColor = LinkLabel15.VisitedLinkColor
        ProgressBar1.Minimum = 0
        ProgressBar1.Maximum = groupe_count


        Form5.DataGridView1.ColumnHeadersHeight = 20
        ' Default groups are built when none exist or points were not registered, so the group
        ' loops below have rows to read.
        If groupe_count <= 0 Or Not haiten_ok Then set_groupe_default()

        ' The window stays enabled, since a disabled window takes no click and Button10 must stop
        ' the grading: disp_seikai_set(True) locks the menu for each file.

        ProgressBar1.Maximum = groupe_count + 1
        ProgressBar1.Minimum = 0
        ' k2 counts chosen files, not pages; a multi-page file still counts once here.
        k2 = dlgOpen.FileNames.Length
        ' With Label21 visible, the total is held to ten. For example, 7 graded sheets and 5
        ' chosen files give k2 = 3, and 10 or more graded sheets give k2 = 0, so no file is read.
        If Label21.Visible And (all_count + k2 > 10) Then
            MsgBox("試用版なので合計１０枚以下の答案を指定してください。")
            k2 = 10 - all_count
            If k2 < 1 Then k2 = 0
        End If

        all_count = all_count + k2
        Me.Cursor = Cursors.WaitCursor

        g_cnt = 0
        ext = ""
        ' In the Win32 SetWindowPos convention, -1 puts the window above all others and -2 then
        ' drops the always-on-top state, so the form comes to the front without staying pinned
        ' there; the flag values leave its size unchanged.
        SetWindowPos(Me.Handle.ToInt32, -1, 0, 0, 0, 0, 1)
        SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 67)

        ' skip_idx maps a group number to the condition that applies to it, or to 0. For example,
        ' jouken_tuki_mondai_groupe(1) = 7 gives skip_idx(7) = 1. If two conditions name one
        ' group, the later one wins.
        Dim skip_idx() As Integer
        ReDim skip_idx(groupe_count)
        If jouken_kosu > 0 Then rid_msg = org_msg
        ' Only the first 20 conditions are applied, and the form-level count itself is cut to 20.
        If jouken_kosu > 20 Then jouken_kosu = 20
        For k = 1 To groupe_count
            skip_idx(k) = 0
        Next k
        For k = 1 To jouken_kosu
            skip_idx(jouken_tuki_mondai_groupe(k)) = k
        Next k
        Dim line_etc As String
        ' Each chosen file is one pass, and a multi-page file is graded page by page in the inner
        ' loop. A failed read or an unstraightenable page skips the rest of that file.
        For q = 0 To k2 - 1

            ' Slot 1 is the file itself, so a plain image is graded as a single page (g_cnt = 1).
            ' For TIFF, ZIP and PDF, multiimage_to_img returns the page count, and the page paths
            ' are read below as multi_file_names(g_cnt2).
            ReDim multi_file_names(2)
            get_angle_flg = False
            draw_lbl_flg = False
            ak = dlgOpen.FileNames(q)
            multi_file_names(1) = dlgOpen.FileNames(q)
            g_cnt = 1
            line_etc = ""
            ' Lower-casing lets ".TIF" and ".PDF" match the tests below.
            ext = System.IO.Path.GetExtension(ak).ToLower
            If ext = ".tif" Or ext = ".tiff" Then
                ' line_etc tags the output names with the container: scan.tif gives "(scan_tif)",
                ' a PDF gives "(name_pdf)" and a ZIP gives just "(name)".
                line_etc = "(" & System.IO.Path.GetFileNameWithoutExtension(ak) & "_tif)"
                g_cnt = multiimage_to_img(ak, False, "tiff")
                ' A container that yields no page is skipped without any log entry.
                If g_cnt < 1 Then GoTo next_ak
                ' Past ten sheets in total, the page count is cut and a message is shown; with
                ' Label21 hidden, no limit applies.
                If Label21.Visible And (all_count + g_cnt > 10) Then
                    g_cnt = 11 - all_count
                    MsgBox("試用版なので合計１０枚以下の答案を指定してください。")
                    k2 = 10 - all_count - g_cnt
                    If k2 < q Then Exit For
                End If
            End If
            If ext = ".zip" Then
                g_cnt = multiimage_to_img(ak, False, "zip")
                line_etc = "(" & System.IO.Path.GetFileNameWithoutExtension(ak) & ")"
                If g_cnt < 1 Then GoTo next_ak
                If Label21.Visible And (all_count + g_cnt > 10) Then
                    g_cnt = 11 - all_count
                    MsgBox("試用版なので合計１０枚以下の答案を指定してください。")
                    k2 = 10 - all_count - g_cnt
                    If k2 < q Then Exit For
                End If
            End If
            If ext = ".pdf" Then
                line_etc = "(" & System.IO.Path.GetFileNameWithoutExtension(ak) & "_pdf)"
                g_cnt = multiimage_to_img(ak, False, "pdf")
                If g_cnt < 1 Then GoTo next_ak
                If Label21.Visible And (all_count + g_cnt > 10) Then
                    g_cnt = 11 - all_count
                    MsgBox("試用版なので合計１０枚以下の答案を指定してください。")
                    k2 = 10 - all_count - g_cnt
                    If k2 < q Then Exit For
                End If
            End If


            ' Button10 is shown so the user can ask to stop; the request arrives as tyudan_flg and
            ' is checked at the start of each page.
            disp_seikai_set(True)
            Button10.Show()

            For g_cnt2 = 1 To g_cnt

                ' Collection is forced before each page, so the previous page's bitmaps are
                ' reclaimed before the next image is loaded.
                System.GC.Collect()

                ' Yes ends the whole run at quit_de_yo; No clears the flag, and grading goes on
                ' with this page.
                If tyudan_flg Then
                    ret = MsgBox("採点を中止しますか？", MsgBoxStyle.YesNo)
                    If ret = MsgBoxResult.Yes Then GoTo quit_de_yo
                    tyudan_flg = False
                End If

                ak = multi_file_names(g_cnt2)

                ' sekisann_maisu is not reset here, so it counts pages over every run. It is also
                ' the sequence number that starts each results line. With Label21 visible, the
                ' eleventh page ends the run.
                sekisann_maisu = sekisann_maisu + 1
                If Label21.Visible And sekisann_maisu > 10 Then
                    MsgBox("試用版なので合計１０枚までで採点終了します。")
                    GoTo quit_de_yo
                End If
                ' The title names the file being graded; it is set back to tit at the end.
                Me.Text = tit & "          ★★★答案画像ファイル[" & ak & "]処理中（他のプログラムを操作しないでください。)★★★　　　　　　　　　　　　　　　　　　　　　　　　　　　　　"
                ' bmp first refers to the loaded image. It is replaced by a copy after
                ' straightening, and the marks are drawn on that copy.
                pctSource.Image = CreateImage(ak)
                bmp = pctSource.Image
                index_to_bmp()
                shrink_image()

                index_to_bmp()


                ProgressBar1.Value = 0
                ' The previous page's drawing surface is released before this page gets one.
                If gr2 IsNot Nothing Then gr2.Dispose()
                gr2 = Graphics.FromImage(bmp)
                get_def_black()

                pctSource.Refresh()
                ProgressBar1.Value = 0

                ' gr counts straightening tries. get_angle_new measures first; while seichi_flg
                ' stays False, the page is rotated and measured again. After the fifth rotation
                ' without success, the file is logged and skipped. tyu keeps the last
                ' measurement's return value, which is checked later for 9898.
                gr = 1
                tyu = get_angle_new(False)
                Do Until seichi_flg
                    rotate_()
                    tyu = get_angle_new(False)
                    System.GC.Collect()
                    System.Windows.Forms.Application.DoEvents()
                    pctSource.Refresh()
                    pctSource.Enabled = True
                    If gr >= 5 Then
                        err_log_flg = True
                        ListBox3.Items.Add(ak)
                        LinkLabel8.Visible = True
                        LinkLabel8.Enabled = True
                        ' The warning naming the selected sheet type is skipped when RadioButton17
                        ' is checked; the log entry is written either way.
                        If Not RadioButton17.Checked Then
                            MsgBox("用紙の情報が正しく得られません。" & Chr(13) & Chr(10) & "マークシートタイプは" + ComboBox2.Items.Item(ComboBox2.SelectedIndex) & " ですか?")
                        End If

                        ' The log sits in the results folder, and appending keeps entries from
                        ' earlier runs.
                        If VB.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                            nwfn = Form3.Label1.Text & "err_log.csv"
                        Else
                            nwfn = Form3.Label1.Text & "\" & "err_log.csv"
                        End If
                        err_log_flg = True
                        ' File number 2 is closed right after, since the analysis CSV reuses that
                        ' number later.
                        FileOpen(2, nwfn, OpenMode.Append)
                        PrintLine(2, ak & " が読み取れません")
                        FileClose(2)
                        ' next_ak also skips the remaining pages of this file.
                        GoTo next_ak
                    End If
                    gr = gr + 1
                Loop
                ' A tilt still above 0.12 after straightening marks the page unreadable, and Exit
                ' For leaves the page loop, so the rest of this file is dropped. Smaller tilts of
                ' at least 0.0174532888… are corrected by correct_arg unless RadioButton1 is
                ' checked, and then the angle is measured again.
                If Math.Abs(angle) > 0.12 Then
                    If VB.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                        nwfn = Form3.Label1.Text & "err_log.csv"
                    Else
                        nwfn = Form3.Label1.Text & "\" & "err_log.csv"
                    End If
                    err_log_flg = True
                    FileOpen(2, nwfn, OpenMode.Append)
                    PrintLine(2, ak & " が読み取れません")
                    FileClose(2)
                    ListBox3.Items.Add(ak)
                    Exit For
                Else
                    If Not RadioButton1.Checked Then
                        If Math.Abs(angle) >= 0.01745328888888889 Then
                            correct_arg(angle, RadioButton12.Checked)
                            tyu = get_angle_new(False)
                        End If
                    End If
                End If
                ' Cell size is the table span between the corners divided by its column and row
                ' counts, rounded to Integer. For example, a 1200-pixel width over 40 columns
                ' gives cell_w = 30.
                cell_w = ((corner_x(4) - corner_x(1)) / hyou_yoko_su)
                cell_h = ((corner_y(2) - corner_y(1)) / hyou_tate_su)

                ' Fonts are resized on every page to fit the cell height. The bold font gets 1.3
                ' cell heights through the current size-to-height ratio, fnt48 gets 1.6 times that
                ' and fnt80 gets 1.5 times fnt48. For example, Size 50, Height 70 and cell_h 28
                ' give 26, then 41, then 61.5, stored as 62.
                fnt_sz = Int(1.3 * fnt40.Size * cell_h / fnt40.Height + 0.5)
                fnt40.Dispose()
                fnt40 = New System.Drawing.Font("ＭＳ ゴシック", fnt_sz, FontStyle.Bold)
                fnt_sz = Int(1.6 * fnt_sz)
                fnt48.Dispose()
                fnt48 = New System.Drawing.Font("ＭＳ ゴシック", fnt_sz, FontStyle.Bold)
                fnt80.Dispose()
                fnt_sz = 1.5 * fnt_sz
                fnt80 = New System.Drawing.Font("ＭＳ ゴシック", fnt_sz, FontStyle.Bold)

                ann = ""
                ' The page is copied and the drawing surface is rebuilt on the copy, so all marks
                ' below land on the copy that is shown and saved at the end.
                bmp = New System.Drawing.Bitmap(pctSource.Image)
                flg = True

                gr2.Dispose()
                gr2 = Graphics.FromImage(bmp)

                ' kekka_su counts graded pages and sets the row count when the grids are first
                ' built.
                kekka_su = kekka_su + 1
                ' The first pass judges every group and stores its result and answer text. Scoring
                ' and drawing happen in a second pass, once every group's result is known.
                For LLL = 1 To groupe_count

                    ProgressBar1.Value = LLL

                    ' A group with zero or negative points gets an empty result and text, so it is
                    ' neither judged nor scored.
                    If groupe(LLL, 3) > 0 Then
                        ann = ""
                        ten_str = ""
                        For LL = groupe(LLL, 1) To groupe(LLL, 2)
                            ' A registered row whose value is 0 is copied as the read answer, so
                            ' it matches itself and never turns the group to ×. Other rows are
                            ' read by chk_gyou, and "err_999" abandons this file.
                            If Val(ListBox1.Items.Item(LL - 1)) = 0 Then
                                chk_ann = ListBox1.Items.Item(LL - 1)
                            Else
                                bun_maisu = RadioButton13.Checked
                                chk_ann = chk_gyou(LL, bun_maisu)
                                If chk_ann = "err_999" Then GoTo next_ak
                            End If
                            ' Once a row fails, the group stays ×: rows that match, fail and match
                            ' give ○, ×, ×.
                            If ListBox1.Items.Item(LL - 1) = chk_ann And ann <> "×" Then
                                ann = "○"
                            Else
                                ann = "×"
                            End If

                            atai = ""
                            ' The label text for the group comes from DataGridView2's first row
                            ' when that column exists. It is trimmed, then padded or cut to 20
                            ' characters. An empty cell falls back to mark_labels, and text of 20
                            ' or more characters is kept whole.
                            If LLL < Form5.DataGridView2.ColumnCount - 1 Then
                                atai = Form5.DataGridView2.Item(LLL + 1, 0).Value
                                atai = RTrim(LTrim(atai))
                            End If

                            If Len(atai) < 20 Then
                                If Len(atai) = 0 Then
                                    atai = mark_labels
                                Else
                                    atai = atai & "                   "
                                    atai = atai.Substring(0, 20)
                                End If
                            End If

                            ' ten_str holds the group's read answer as text: the first row alone,
                            ' with each later row joined by "･" only when its registered string
                            ' contains a "1".
                            If LL > groupe(LLL, 1) Then
                                If InStr(ListBox1.Items.Item(LL - 1), "1") > 0 Then
                                    ten_str = ten_str & "･" & dmcnv(chk_ann, atai)
                                End If
                            Else
                                ten_str = dmcnv(chk_ann, atai)
                            End If

                        Next LL

                        ' The point code picks the judging rule. Under 10000, every row must
                        ' match. From 10000 to 19999 it is a pair scored per answer, and from
                        ' 20000 to 21999 a pair needing both answers in either order. From 22000
                        ' to 23999 it is three answers in any order scored per answer, and from
                        ' 24000 up three answers that are all needed.
                        If groupe(LLL, 3) >= 10000 Then
                            If groupe(LLL, 3) < 20000 Then
                                LL = groupe(LLL, 1)
                                s2 = chk_gyou(LL, False)
                                s3 = chk_gyou(groupe(LLL, 2), False)
                                ' Either order counts, so the first and last rows may hold the two
                                ' read answers swapped. ○× is given when any one registered row
                                ' equals either read answer.
                                If (ListBox1.Items.Item(LL - 1) = s2 And ListBox1.Items.Item(groupe(LLL, 2) - 1) = s3) Or (ListBox1.Items.Item(LL - 1) = s3 And ListBox1.Items.Item(groupe(LLL, 2) - 1) = s2) Then
                                    ann = "○○"
                                Else
                                    If ListBox1.Items.Item(LL - 1) = s2 Or ListBox1.Items.Item(LL - 1) = s3 Or ListBox1.Items.Item(groupe(LLL, 2) - 1) = s3 Or ListBox1.Items.Item(groupe(LLL, 2) - 1) = s2 Then
                                        ann = "○×"
                                    Else
                                        ann = "××"
                                    End If
                                End If


                            Else
                                If groupe(LLL, 3) >= 22000 Then

                                    ' A column block holds hyou_tate_su - 3 rows. When the first
                                    ' and last rows share a block, the three rows are consecutive.
                                    ' Otherwise the group wraps to the next column, and the middle
                                    ' value comes from the row after the first or, when that row's
                                    ' registered value is 0, from the row before the last. With 20
                                    ' rows per block, rows 19 to 21 fall in blocks 0 and 1.
                                    If Int((groupe(LLL, 1) - 1) / (hyou_tate_su - 3)) = Int((groupe(LLL, 2) - 1) / (hyou_tate_su - 3)) Then
                                        For LLLL = 0 To 2
                                            mac(LLLL) = Val(ListBox1.Items.Item(groupe(LLL, 1) + LLLL - 1))
                                            mac2(LLLL) = Val(chk_gyou(groupe(LLL, 1) + LLLL, False))
                                        Next LLLL
                                    Else
                                        mac(0) = Val(ListBox1.Items.Item(groupe(LLL, 1) - 1))
                                        mac2(0) = Val(chk_gyou(groupe(LLL, 1), False))
                                        GG = 1
                                        If Val(ListBox1.Items.Item(groupe(LLL, 1))) = 0 Then
                                            mac(1) = Val(ListBox1.Items.Item(groupe(LLL, 2) - 2))
                                            mac2(1) = Val(chk_gyou(groupe(LLL, 2) - 1, False))
                                        Else
                                            mac(1) = Val(ListBox1.Items.Item(groupe(LLL, 1)))
                                            mac2(1) = Val(chk_gyou(groupe(LLL, 1) + 1, False))
                                        End If
                                        mac(2) = Val(ListBox1.Items.Item(groupe(LLL, 2) - 1))
                                        mac2(2) = Val(chk_gyou(groupe(LLL, 2), False))
                                    End If

                                    ' Both triples are sorted from high to low with pairwise swaps
                                    ' before matching.
                                    For LLLL = 0 To 1
                                        For GG = LLLL + 1 To 2
                                            If mac(LLLL) < mac(GG) Then
                                                tmp_v = mac(GG)
                                                mac(GG) = mac(LLLL)
                                                mac(LLLL) = tmp_v
                                            End If
                                            If mac2(LLLL) < mac2(GG) Then
                                                tmp_v = mac2(GG)
                                                mac2(GG) = mac2(LLLL)
                                                mac2(LLLL) = tmp_v
                                            End If
                                        Next GG
                                    Next LLLL
                                    ' Each registered value claims one equal read value, which is
                                    ' then set to -999 so it cannot match twice. Registered 5, 3,
                                    ' 3 against read 3, 3, 2 gives GG = 2, so ○○×, or × for the
                                    ' all-needed code.
                                    GG = 0
                                    For LLLL = 0 To 2
                                        For HH = 0 To 2
                                            If mac(LLLL) = mac2(HH) Then
                                                mac2(HH) = -999
                                                GG = GG + 1
                                                Exit For
                                            End If
                                        Next HH
                                    Next LLLL

                                    If groupe(LLL, 3) < 24000 Then
                                        If GG = 3 Then ann = "○○○"
                                        If GG = 2 Then ann = "○○×"
                                        If GG = 1 Then ann = "○××"
                                        If GG = 0 Then ann = "×××"
                                    Else
                                        If GG = 3 Then
                                            ann = "○"
                                        Else
                                            ann = "×"
                                        End If
                                    End If
                                Else

                                    ' For codes from 20000 to 21999, both answers must match, in
                                    ' either order.
                                    LL = groupe(LLL, 1)
                                    GG = groupe(LLL, 2)
                                    s2 = chk_gyou(LL, False)
                                    s3 = chk_gyou(GG, False)
                                    If (ListBox1.Items.Item(LL - 1) = s2 And ListBox1.Items.Item(GG - 1) = s3) Or (ListBox1.Items.Item(LL - 1) = s3 And ListBox1.Items.Item(GG - 1) = s2) Then
                                        ann = "○"
                                    Else
                                        ann = "×"
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ann = ""
                        ten_str = ""
                    End If

                    ' The main answer's result is kept so it can be weighed against the
                    ' alternative answer.
                    ans_deta2 = ann

                    ' With an alternative answer, the group is judged again the same way against
                    ' ListBox9's rows. ten_str is rebuilt from ListBox9, so the analysis text then
                    ' follows the alternative rows.
                    If bekkai_ari(LLL) Then

                        ann = ""
                        ten_str = ""
                        For LL = groupe(LLL, 1) To groupe(LLL, 2)
                            If Val(ListBox9.Items.Item(LL - 1)) = 0 Then
                                chk_ann = ListBox9.Items.Item(LL - 1)
                            Else
                                bun_maisu = RadioButton13.Checked
                                chk_ann = chk_gyou(LL, bun_maisu)
                                If chk_ann = "err_999" Then GoTo next_ak
                            End If
                            If ListBox9.Items.Item(LL - 1) = chk_ann And ann <> "×" Then
                                ann = "○"
                            Else
                                ann = "×"
                            End If

                            atai = ""
                            If LLL < Form5.DataGridView2.ColumnCount - 1 Then
                                atai = Form5.DataGridView2.Item(LLL + 1, 0).Value
                                atai = RTrim(LTrim(atai))
                            End If

                            If Len(atai) < 20 Then
                                If Len(atai) = 0 Then
                                    atai = mark_labels
                                Else
                                    atai = atai & "                   "
                                    atai = atai.Substring(0, 20)
                                End If
                            End If

                            If LL > groupe(LLL, 1) Then
                                If InStr(ListBox9.Items.Item(LL - 1), "1") > 0 Then
                                    ten_str = ten_str & "･" & dmcnv(chk_ann, atai)
                                End If
                            Else
                                ten_str = dmcnv(chk_ann, atai)
                            End If

                        Next LL

                        If groupe(LLL, 3) >= 10000 Then
                            If groupe(LLL, 3) < 20000 Then
                                LL = groupe(LLL, 1)
                                s2 = chk_gyou(LL, False)
                                s3 = chk_gyou(groupe(LLL, 2), False)
                                If (ListBox9.Items.Item(LL - 1) = s2 And ListBox9.Items.Item(groupe(LLL, 2) - 1) = s3) Or (ListBox9.Items.Item(LL - 1) = s3 And ListBox9.Items.Item(groupe(LLL, 2) - 1) = s2) Then
                                    ann = "○○"
                                Else
                                    If ListBox9.Items.Item(LL - 1) = s2 Or ListBox9.Items.Item(LL - 1) = s3 Or ListBox9.Items.Item(groupe(LLL, 2) - 1) = s3 Or ListBox9.Items.Item(groupe(LLL, 2) - 1) = s2 Then
                                        ann = "○×"
                                    Else
                                        ann = "××"
                                    End If
                                End If


                            Else
                                If groupe(LLL, 3) >= 22000 Then

                                    If Int((groupe(LLL, 1) - 1) / (hyou_tate_su - 3)) = Int((groupe(LLL, 2) - 1) / (hyou_tate_su - 3)) Then
                                        For LLLL = 0 To 2
                                            mac(LLLL) = Val(ListBox9.Items.Item(groupe(LLL, 1) + LLLL - 1))
                                            mac2(LLLL) = Val(chk_gyou(groupe(LLL, 1) + LLLL, False))
                                        Next LLLL
                                    Else
                                        mac(0) = Val(ListBox9.Items.Item(groupe(LLL, 1) - 1))
                                        mac2(0) = Val(chk_gyou(groupe(LLL, 1), False))
                                        GG = 1
                                        If Val(ListBox9.Items.Item(groupe(LLL, 1))) = 0 Then
                                            mac(1) = Val(ListBox9.Items.Item(groupe(LLL, 2) - 2))
                                            mac2(1) = Val(chk_gyou(groupe(LLL, 2) - 1, False))
                                        Else
                                            mac(1) = Val(ListBox9.Items.Item(groupe(LLL, 1)))
                                            mac2(1) = Val(chk_gyou(groupe(LLL, 1) + 1, False))
                                        End If
                                        mac(2) = Val(ListBox9.Items.Item(groupe(LLL, 2) - 1))
                                        mac2(2) = Val(chk_gyou(groupe(LLL, 2), False))
                                    End If

                                    For LLLL = 0 To 1
                                        For GG = LLLL + 1 To 2
                                            If mac(LLLL) < mac(GG) Then
                                                tmp_v = mac(GG)
                                                mac(GG) = mac(LLLL)
                                                mac(LLLL) = tmp_v
                                            End If
                                            If mac2(LLLL) < mac2(GG) Then
                                                tmp_v = mac2(GG)
                                                mac2(GG) = mac2(LLLL)
                                                mac2(LLLL) = tmp_v
                                            End If
                                        Next GG
                                    Next LLLL
                                    GG = 0
                                    For LLLL = 0 To 2
                                        For HH = 0 To 2
                                            If mac(LLLL) = mac2(HH) Then
                                                mac2(HH) = -999
                                                GG = GG + 1
                                                Exit For
                                            End If
                                        Next HH
                                    Next LLLL

                                    If groupe(LLL, 3) < 24000 Then
                                        If GG = 3 Then ann = "○○○"
                                        If GG = 2 Then ann = "○○×"
                                        If GG = 1 Then ann = "○××"
                                        If GG = 0 Then ann = "×××"
                                    Else
                                        If GG = 3 Then
                                            ann = "○"
                                        Else
                                            ann = "×"
                                        End If
                                    End If

                                Else

                                    LL = groupe(LLL, 1)
                                    GG = groupe(LLL, 2)
                                    s2 = chk_gyou(LL, False)
                                    s3 = chk_gyou(GG, False)
                                    If (ListBox9.Items.Item(LL - 1) = s2 And ListBox9.Items.Item(GG - 1) = s3) Or (ListBox9.Items.Item(LL - 1) = s3 And ListBox9.Items.Item(GG - 1) = s2) Then
                                        ann = "○"
                                    Else
                                        ann = "×"
                                    End If

                                End If
                            End If
                        End If
                    End If

                    ' The result with more ○ wins, and a tie keeps the alternative; ○× against ××
                    ' keeps ○×. For groups without an alternative, ann and ans_deta2 are equal.
                    If CountChar(ans_deta2, "○"c) > CountChar(ann, "○"c) Then ann = ans_deta2
                    ans_deta(LLL + 1) = ann
                    ten_deta(LLL + 1) = ten_str
                    ' A conditional group counts only when it and every prerequisite group are
                    ' right. The prerequisite results are appended, and any × turns every symbol
                    ' to ×: ○ with prerequisites ○ and × becomes ×, and ○× becomes ××.
                    ' Prerequisite groups must come earlier in the order, since only those have
                    ' been judged for this page.
                    If skip_idx(LLL) > 0 Then
                        line_setti = ann
                        For j = jouken_mondai_groupe(skip_idx(LLL), 1) To jouken_mondai_groupe(skip_idx(LLL), 2)
                            line_setti = line_setti & ans_deta(j + 1)
                        Next j
                        If InStr(line_setti, "×") > 0 Then
                            ans_deta(LLL + 1) = StrDup(Len(ann), "×")
                        Else
                            ans_deta(LLL + 1) = StrDup(Len(ann), "○")
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()
                Next LLL


                ' After the loop, LLL equals groupe_count + 1, so the file name lands at index
                ' groupe_count + 3, the file-name column.
                ans_deta(LLL + 2) = line_etc & "__" & System.IO.Path.GetFileNameWithoutExtension(ak) & ".jpg"

                ten_deta(LLL + 2) = line_etc & "__" & System.IO.Path.GetFileNameWithoutExtension(ak) & ".jpg"

                ProgressBar1.Value = ProgressBar1.Maximum
                gg1 = 0 '得点
                gg2 = 0 '満点
                HH = 0
                On Error GoTo 0
                ' The second pass scores each group, draws its symbols and frames, and totals the
                ' full marks in gg2.
                For LLL = 1 To groupe_count

                    sno = 1
                    ' HH becomes the points per ○ and sno the number of answers that can earn
                    ' them. 12003 gives 3 points twice, 22002 gives 2 points three times, and
                    ' 24005 or 20005 gives 5 points once.
                    HH = groupe(LLL, 3)
                    ' Zero-point groups are skipped, so they add nothing to the full marks and get
                    ' no symbol.
                    If HH <= 0 Then Continue For
                    If HH < 10000 Then
                    Else
                        If HH >= 24000 Then
                            HH = HH - 24000
                        Else
                            If HH >= 22000 Then
                                HH = HH - 22000
                                sno = 3
                            Else
                                If HH >= 20000 Then
                                    HH = HH - 20000
                                Else

                                    HH = HH - 10000
                                    sno = 2
                                End If

                            End If

                        End If

                    End If




                    ' Full marks add HH times sno, so 12003 adds 6 and 22002 adds 6.
                    gg2 = gg2 + HH * sno

                    ' The group's first row is turned into a block and a row inside it, offset by
                    ' 2. The symbol goes two columns left of the block's first border and is
                    ' nudged left and up. With 20 rows per block, row 25 gives block index 1 and
                    ' row 7.
                    LL = groupe(LLL, 1)
                    MM = Int((LL - 1) / (hyou_tate_su - 3))
                    LLLL = LL - (hyou_tate_su - 3) * MM + 2
                    MM = MM + 1
                    MM = border_x(MM, 1)
                    ftai = MM - 2
                    get_zahyou(ftai, LLLL)
                    x_zahyou = x_zahyou - cell_w * 0.4
                    y_zahyou = y_zahyou - cell_h * 0.1

                    ann = RTrim(LTrim(ans_deta(LLL + 1)))
                    s2 = ""

                    ' A conditional group gets a blue bar with down arrows at its first
                    ' prerequisite group's first row, and a bar with up arrows one cell below its
                    ' last prerequisite group's last row. The symbol's coordinates are then
                    ' restored, and "▶" is put in front of it.
                    If skip_idx(LLL) > 0 Then
                        ncx = x_zahyou
                        ncy = y_zahyou

                        ta = groupe(jouken_mondai_groupe(skip_idx(LLL), 1), 1)
                        att = groupe(jouken_mondai_groupe(skip_idx(LLL), 1), 1)
                        ' gr is no longer needed as a try counter and is reused for the last
                        ' prerequisite group's block.
                        gr = groupe(jouken_mondai_groupe(skip_idx(LLL), 2), 1)
                        Ln = groupe(jouken_mondai_groupe(skip_idx(LLL), 2), 2)

                        ta = Int((ta - 1) / (hyou_tate_su - 3))
                        att = att - (hyou_tate_su - 3) * ta + 2
                        ta = ta + 1
                        ta = border_x(ta, 1)
                        ftai = ta - 2

                        get_zahyou(ftai, att)
                        x_jk2 = x_zahyou - cell_w * 0.4
                        y_jk2 = y_zahyou


                        gr = Int((gr - 1) / (hyou_tate_su - 3))
                        Ln = Ln - (hyou_tate_su - 3) * gr + 2
                        gr = gr + 1
                        gr = border_x(gr, 1)
                        ftai = gr - 2

                        get_zahyou(ftai, Ln)

                        x_jk3 = x_zahyou - cell_w * 0.4
                        y_jk3 = y_zahyou + cell_h

                        px2 = x_jk2
                        py2 = y_jk2

                        ' Five one-pixel lines make a bar five pixels thick and one cell wide.
                        For ii = 0 To 4
                            gr2.DrawLine(Pens.Blue, px2, py2 + ii, px2 + cell_w, py2 + ii)
                        Next ii

                        px2 = px2 - cell_w * 0.8
                        gr2.DrawString("↓", fnt6, Brushes.Cyan, px2, py2)
                        px2 = px2 - cell_w * 0.2
                        gr2.DrawString("↓", fnt6, Brushes.Blue, px2, py2)

                        px2 = x_jk3
                        py2 = y_jk3

                        For ii = 0 To 4
                            gr2.DrawLine(Pens.Blue, px2, py2 + ii, px2 + cell_w, py2 + ii)
                        Next ii

                        px2 = px2 - cell_w * 0.8
                        ' The up arrows are lifted by one font height, so they sit above the lower
                        ' bar.
                        gr2.DrawString("↑", fnt6, Brushes.Cyan, px2, py2 - fnt6.GetHeight())
                        px2 = px2 - cell_w * 0.2
                        gr2.DrawString("↑", fnt6, Brushes.Blue, px2, py2 - fnt6.GetHeight())

                        x_zahyou = ncx
                        y_zahyou = ncy
                        s2 = "▶"

                    End If

                    ' A single ○ earns HH, a single × earns nothing, and two- or three-symbol
                    ' results earn HH per ○. Symbols are drawn only when RadioButton6 is checked,
                    ' shifted one cell left for each character of the "▶" prefix.
                    If ann = "○" Then
                        gg1 = gg1 + HH
                        If RadioButton6.Checked Then gr2.DrawString(s2 & ann, fnt40, Brushes.Red, (-Len(s2)) * cell_w + x_zahyou, y_zahyou)
                    Else
                        If ann = "×" Then
                            If RadioButton6.Checked Then gr2.DrawString(s2 & ann, fnt40, Brushes.Red, (-Len(s2)) * cell_w + x_zahyou, y_zahyou)
                        Else
                            If Len(ann) = 2 Then
                                If RadioButton6.Checked Then
                                    gr2.DrawString(s2 & ann.Substring(0, 1), fnt40, Brushes.Red, (-Len(s2)) * cell_w + x_zahyou, y_zahyou)
                                    gr2.DrawString(ann.Substring(1, 1), fnt40, Brushes.Red, x_zahyou, y_zahyou + cell_h)
                                End If

                                gg1 = gg1 + HH * CountChar(ann, "○"c)
                            Else
                                If RadioButton6.Checked And Len(ann) = 3 Then
                                    gr2.DrawString(s2 & ann.Substring(0, 1), fnt40, Brushes.Red, (-Len(s2)) * cell_w + x_zahyou, y_zahyou)
                                    gr2.DrawString(ann.Substring(1, 1), fnt40, Brushes.Red, x_zahyou, y_zahyou + cell_h)
                                    gr2.DrawString(ann.Substring(2, 1), fnt40, Brushes.Red, x_zahyou, y_zahyou + cell_h + cell_h)
                                End If

                                gg1 = gg1 + HH * CountChar(ann, "○"c)

                            End If
                        End If
                    End If

                    ' Pair and triple groups get a large blue mark beside them: triples use three
                    ' cell heights placed 2.5 cells left, and pairs use two heights placed 1.7
                    ' cells left.
                    If groupe(LLL, 3) >= 10000 Then
                        fnt80.Dispose()

                        If groupe(LLL, 3) >= 22000 Then
                            fnt_sz = Int(3 * fnt40.Size * cell_h / fnt40.Height + 0.5)
                            nkx = x_zahyou - 2.5 * cell_w
                            fnt80 = New System.Drawing.Font("ＭＳ ゴシック", fnt_sz, FontStyle.Bold)
                        Else
                            fnt_sz = Int(2 * fnt40.Size * cell_h / fnt40.Height + 0.5)
                            nkx = x_zahyou - 1.7 * cell_w
                            fnt80 = New System.Drawing.Font("ＭＳ ゴシック", fnt_sz, FontStyle.Bold)
                        End If
                        If groupe(LLL, 3) >= 2500 Then
                            gr2.DrawString("↓", fnt80, Brushes.Blue, nkx, y_zahyou + 1)
                        Else
                            gr2.DrawString("{", fnt48, Brushes.Blue, nkx, y_zahyou + 1)
                        End If
                        fnt80.Dispose()

                    End If
                    ' "別" in magenta marks groups that have an alternative answer.
                    If bekkai_ari(LLL) Then
                        nkx = x_zahyou - 0.5 * cell_w
                        gr2.DrawString("別", fnt6, Brushes.Magenta, nkx, y_zahyou + 3)
                    End If

                    ' The band runs along the row after the group's last row, from 0.2 cell past
                    ' the block's left border to 90% of the way to its right border, and is 2 *
                    ' yohaku_y + 1 pixels thick.
                    If annotate Then

                        ' Using LL - 2 keeps the last row's block even when the next row would
                        ' start a new one. With 20 rows per block and a last row of 20, LL = 21
                        ' gives block 0 and row 23.
                        LL = groupe(LLL, 2) + 1
                        MM = Int((LL - 2) / (hyou_tate_su - 3))
                        LLLL = LL - (hyou_tate_su - 3) * MM + 2
                        MM = MM + 1
                        MM = border_x(MM, 1)
                        ftai = MM - 1
                        get_zahyou(ftai, LLLL)

                        atai3 = x_zahyou + cell_w * 0.2
                        atai4 = y_zahyou

                        LL = groupe(LLL, 2)
                        MM = Int((LL - 1) / (hyou_tate_su - 3))
                        LLLL = LL - (hyou_tate_su - 3) * MM + 2
                        MM = MM + 1
                        MM = border_x(MM, 2)
                        ftai = MM
                        get_zahyou(ftai, LLLL)
                        max_2x = atai3 + (x_zahyou - atai3) * 0.9
                        ' A cell_h of 30 gives yohaku_y = 2, so five lines are drawn.
                        yohaku_y = Int(cell_h / 12)


                        For iii = -yohaku_y To yohaku_y
                            max_y = atai4 + iii
                            gr2.DrawLine(Pens.Blue, atai3, max_y, max_2x, max_y)
                        Next iii

                    End If

                Next LLL

                ' The score text sits near the top left, two font heights in and half a height
                ' down, and the foot note reuses this x.
                x_zahyou = 2 * fnt40.Height
                y_zahyou = fnt40.Height / 2

                ' Str adds a leading space for non-negative numbers, and only the full-marks part
                ' is trimmed, so 7 out of 10 reads " 7/10".
                ans_chk5 = Str(gg1) & "/" & RTrim(LTrim(Str(gg2)))

                ans_deta(groupe_count + 4) = Str(gg1)
                ans_deta(1) = get_id()
                ten_deta(1) = ans_deta(1)
                ans_deta(0) = ""
                ten_deta(0) = ""
                FileClose(1)

                ' The results folder is made first when it is gone, so the CSV can be opened in it.
                result_dir = Form3.Label1.Text
                If Dir(result_dir, FileAttribute.Directory) = "" Then
                    MkDir(result_dir)
                End If

                ' Results are appended one page at a time; on the first page of the first file, a
                ' header line of raw point codes is written first.
                FileOpen(1, f_path, OpenMode.Append)

                If q = 0 And g_cnt2 = 1 Then
                    Print(1, " ,配点→,")
                    For LL = 1 To groupe_count
                        Print(1, Str(groupe(LL, 3)) & ",")
                    Next LL
                    Print(1, vbCrLf)
                End If
                ' Each line holds the page sequence number, the id, one result per group, an empty
                ' column, the file name and the score. With two groups this gives "
                ' 3,id,○,×,,(scan_tif)__p1.jpg, 5".
                Print(1, Str(sekisann_maisu) & ",")
                For LL = 1 To groupe_count + 3
                    Print(1, ans_deta(LL) & ",")
                Next LL
                PrintLine(1, Str(gg1))
                FileClose(1)
                ' The analysis line holds the same columns, with answer text instead of results
                ' and no score; it has no sequence number and no header.
                FileClose(2)
                FileOpen(2, f_path2, OpenMode.Append)
                For LL = 1 To groupe_count + 3
                    Print(2, ten_deta(LL) & ",")
                Next LL
                PrintLine(2, "")

                FileClose(2)

                If annotate Then
                    ' When the last measurement returned 9898, the bottom-noise warning is drawn
                    ' below corner 2 and the code is reset.
                    If tyu = 9898 Then
                        gr2.DrawString("下端のノイズのために、正確に読み取れなかった可能性があります。", fnt6, Brushes.Red, corner_x(2), corner_y(2) + 10)
                        tyu = 0
                    End If
                    ' RadioButton20 hides the score on the page; the CSV and the grid still get
                    ' it.
                    If Not RadioButton20.Checked Then
                        gr2.DrawString(ans_chk5, fnt48, Brushes.Red, x_zahyou, y_zahyou)
                    End If

                    rid_msg = LTrim(RTrim(rid_msg))
                    gr2.DrawString(rid_msg, fnt7, Brushes.Black, x_zahyou, corner_y(2) + cell_h / 2)

                    ' Every "1" in each registered row is highlighted through mark_cell, skipping
                    ' rows of zero-point groups and stopping at "[終端]". Here LL is zero-based, so
                    ' the row offset is 3 instead of 2. With 20 rows per block, LL = 21 and "0010"
                    ' give block 1, row 4 and column border_x(2, 1) + 2.
                    For LL = 0 To ListBox1.Items.Count - 1

                        ann = ListBox1.Items.Item(LL)
                        If ann = "[終端]" Then Exit For
                        If ChkMarkList(LL + 1) = False Then
                            For MM = 1 To Len(ann)

                                If Val(Mid(ann, MM, 1)) = 1 Then
                                    j = Int(LL / (hyou_tate_su - 3))
                                    ta = LL - (hyou_tate_su - 3) * j + 3
                                    j = j + 1
                                    j = border_x(j, 1) + MM - 1

                                    mark_cell(j, ta)

                                End If
                            Next MM
                        End If
                    Next LL
                End If

                ' The grids are built only while neither flag is set. They get columns for the row
                ' number and id, one per group, a blank column, the file name and the score, plus
                ' a header row of points in DataGridView1 and of mark labels in DataGridView2.
                If Not groupe_cng And Not grid_flg Then

                    Form5.DataGridView1.ColumnCount = groupe_count + 5
                    Form5.DataGridView1.RowCount = kekka_su

                    Form5.DataGridView2.ColumnCount = groupe_count + 5
                    Form5.DataGridView2.RowCount = kekka_su

                    For LL = 1 To groupe_count
                        ss = RTrim(LTrim(Str(groupe(LL, 3))))
                        HH = groupe(LL, 3)
                        ' Plain point codes are shown as they are. Codes of 20000 and above show
                        ' their last three digits, and codes from 10000 to 19999 show double, so
                        ' 10003 shows 6 and 22003 shows 3.
                        If HH < 10000 Then
                        Else
                            If HH >= 20000 Then
                                ss = Str(HH - Int(HH / 1000) * 1000)
                            Else
                                ss = RTrim(LTrim(Str((HH - 10000) * 2)))
                            End If
                        End If
                        hyou_deta(LL + 1) = ss
                    Next LL

                    hyou_deta(1) = "配点→"
                    hyou_deta(0) = ""

                    j = 0
                    For LL = 1 To groupe_count
                        Form5.DataGridView1.Columns(LL + 1).HeaderText = RTrim(LTrim(Str(LL)))
                        Form5.DataGridView2.Columns(LL + 1).HeaderText = RTrim(LTrim(Str(LL)))
                    Next LL
                    Form5.DataGridView1.Rows.Add(hyou_deta)

                    Form5.DataGridView1.Columns(groupe_count + 3).HeaderText = "ファイル名"

                    Form5.DataGridView1.Columns(groupe_count + 4).HeaderText = "得点"

                    hyou_deta(1) = "ﾏｰｸ文字列→"
                    hyou_deta(0) = ""

                    For LL = 1 To groupe_count
                        ' The header shows the first N characters of mark_labels, where N is the
                        ' length of the group's first registered row. For example, a length of 4
                        ' gives "1234".
                        hyou_deta(LL + 1) = mark_labels.Substring(0, Len(ListBox1.Items.Item(groupe(LL, 1) - 1)))
                    Next LL


                    Form5.DataGridView2.Rows.Add(hyou_deta)

                    Form5.DataGridView2.Columns(groupe_count + 3).HeaderText = "ファイル名"
                    Form5.DataGridView2.Columns(groupe_count + 4).HeaderText = "得点"
                    ' Setting grid_flg keeps later pages and runs from rebuilding the header rows.
                    grid_flg = True
                    groupe_cng = False

                End If

                LL = Form5.DataGridView1.ColumnCount
                ' After a change of points, a "/" separator row, a row of group numbers and a
                ' "(配点変更)" row of the new points are added to both grids, which are widened first
                ' if there are now more groups.
                If groupe_cng Then
                    If LL < groupe_count + 5 Then

                        Form5.DataGridView1.ColumnCount = groupe_count + 5

                        Form5.DataGridView2.ColumnCount = groupe_count + 5

                    End If

                    ' The separator fills every cell from 0 to groupe_count + 4.
                    For LL = 0 To groupe_count + 4
                        hyou_deta(LL) = "/"
                    Next LL
                    Form5.DataGridView1.Rows.Add(hyou_deta)

                    Form5.DataGridView2.Rows.Add(hyou_deta)

                    For LL = 1 To groupe_count
                        hyou_deta(LL + 1) = RTrim(LTrim(Str(LL)))
                    Next LL
                    hyou_deta(groupe_count + 3) = "ファイル名"
                    hyou_deta(groupe_count + 4) = "得点"

                    hyou_deta(1) = "(配点変更)"
                    hyou_deta(0) = ""
                    Form5.DataGridView1.Rows.Add(hyou_deta)

                    Form5.DataGridView2.Rows.Add(hyou_deta)

                    For LL = 1 To groupe_count
                        ss = RTrim(LTrim(Str(groupe(LL, 3))))
                        HH = groupe(LL, 3)
                        If HH < 10000 Then
                        Else
                            If HH >= 20000 Then
                                ' Assigning the number straight to the string converts it without
                                ' Str's leading space, so 22003 shows "3" here.
                                ss = HH - Int(HH / 1000) * 1000
                            Else
                                ss = RTrim(LTrim(Str((HH - 10000) * 2)))
                            End If
                        End If
                        hyou_deta(LL + 1) = ss
                    Next LL

                    ' The cells after the points (file name and score in the header row) stay empty.
                    hyou_deta(groupe_count + 2) = ""
                    hyou_deta(groupe_count + 3) = ""
                    hyou_deta(groupe_count + 4) = ""

                    Form5.DataGridView1.Rows.Add(hyou_deta)
                    Form5.DataGridView2.Rows.Add(hyou_deta)

                End If

                groupe_cng = False

                ans_deta(0) = Form5.DataGridView1.RowCount - 1
                Form5.DataGridView1.Rows.Add(ans_deta)
                ten_deta(0) = Form5.DataGridView2.RowCount - 1
                Form5.DataGridView2.Rows.Add(ten_deta)
                grid_flg = True

                ' The annotated copy replaces the shown image, and it is what gets saved below.
                pctSource.Image = bmp
                pctSource.Refresh()

                ' With RadioButton18 checked, the annotated page is saved as JPEG, with "N_" added
                ' until the name is free. For example, page p1.png from scan.tif becomes
                ' a_result_of_(scan_tif)__p1.jpg.
                If RadioButton18.Checked Then
                    ss = System.IO.Path.GetFileName(ak)
                    ta = Len(ss)
                    ' Anything up to the last "\" or ":" is cut off.
                    For i = ta To 1 Step -1
                        If Mid(ss, i, 1) = "\" Or Mid(ss, i, 1) = ":" Then
                            ss = VB.Right(ss, (ta - i))
                            Exit For
                        End If
                    Next i

                    ta = Len(ss)

                    ' Only the last extension is removed, so "a.b.png" gives "a.b".
                    For i = ta To 1 Step -1
                        If Mid(ss, i, 1) = "." Then
                            ss = VB.Left(ss, i - 1)
                            Exit For
                        End If
                    Next i

                    nwfile_name = "a_result_of_" & line_etc & "__" & ss & ".jpg"

                    Do
                        If Microsoft.VisualBasic.Right(RTrim(LTrim(Form3.Label1.Text)), 1) = "\" Then
                            nwfile_name2 = Form3.Label1.Text & nwfile_name
                        Else
                            nwfile_name2 = Form3.Label1.Text & "\" & nwfile_name
                        End If

                        rls_fn = Dir(nwfile_name2)
                        If rls_fn <> nwfile_name Then Exit Do
                        nwfile_name = "N_" & nwfile_name
                    Loop While True
                    ' Backslashes are turned into the platform's directory separator before
                    ' saving.
                    pctSource.Image.Save(nwfile_name2.Replace("\"c, System.IO.Path.DirectorySeparatorChar), Imaging.ImageFormat.Jpeg)
                End If
            Next g_cnt2

' Reached after a failed read, an empty container or an unstraightenable page; the next chosen
' file follows.
next_ak:
        Next q
' Reached on a stop, at the page cap or when all files are done; the stop flag is cleared so the
' next run starts without it.
quit_de_yo:
        tyudan_flg = False
        Button10.Hide()
        Label28.Visible = True
        ' The second SetWindowPos call is repeated so the window does not stay on top.
        SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 67)
        Me.Cursor = Cursors.Default
        Label28.Visible = False
        end_msg = "指定した答案の採点が終了しました。"
        end_msg = end_msg & vbCrLf & vbCrLf & "採点/分析結果は、" & f_path & " および " & f_path2 & " に保存されました."
        ' ListBox3 holds every unreadable file, so a non-empty list adds the err_log.csv notice.
        If ListBox3.Items.Count > 0 Then
            end_msg = end_msg & vbCrLf & vbCrLf & " ※※読み取れない用紙がありました。ファイル名を err_log.csv に記録しました。"

        End If

        Label28.Visible = False
        MsgBox(end_msg, MsgBoxStyle.OkOnly, "採点終了")
        Me.Text = tit
        disp_seikai_set(False)

        Me.Enabled = True
        fnt40.Dispose()
        fnt48.Dispose()
        gr2 = Graphics.FromImage(bmp)
        gr2.Dispose()

        ' The display option saved at the start is restored.
        RadioButton5.Checked = setti
        RadioButton6.Checked = Not setti

    End Sub
    ''' <summary>
    ''' One group of 1 point for each row of ListBox1 that holds a mark; grading is enabled.
    ''' </summary>
    Private Sub set_groupe_default()
        Dim k As Integer
        Dim s5 As String
        ' 配点を求めていないときは、ここの配点登録処理を実行する
        groupe_count = 0
        ' Rows 1 to Count - 1 are scanned, so the last list item never becomes a group; a row
        ' counts when it holds a "1".
        For k = 1 To ListBox1.Items.Count - 1
            s5 = ListBox1.Items.Item(k - 1)
            s5 = RTrim(LTrim(s5))
            If InStr(s5, "1") > 0 Then
                If s5 = "終端" Then Exit For
                groupe_count = groupe_count + 1
                ' More than 300 groups closes the form and ends the program.
                If groupe_count > 300 Then
                    MsgBox("採点対象行が大きすぎます、続行不可能です。")
                    Close()
                    End
                End If
                ' Each group covers only row k and is worth 1 point.
                groupe(groupe_count, 1) = k
                groupe(groupe_count, 2) = k
                groupe(groupe_count, 3) = 1
            End If
        Next k
        ' With haiten_ok set and at least one group found, saiten_2 does not call this again.
        haiten_ok = True
        LinkLabel15.Enabled = True
    End Sub
End Class
