' Reads a scanned model-answer sheet held in bmp/pctSource and turns its marks into per-row
' strings, then shows a gray-level histogram of the image. get_def_black samples the image to set
' the shared def_white and def_black thresholds and fills col_balance, which DrawPage paints when
' PictureBox1 repaints. chk_seikai uses border_count and hyou_tate_su to count rows, calls
' chk_gyou for each row and fills the list boxes. It also saves a copy of the image before and
' after reading. LinkLabel1 and Button1 start the chain through read_sheet/open_seikai;
' correct_arg and shrink_image replace pctSource.Image, so bmp must be reassigned after them.
Imports System.IO

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the "(読取り済みの正解)" copy saved by chk_seikai; the same value is copied into parameter.
    ''' </summary>
    Dim fnam As String
    Dim const_borderflg As Boolean
    ''' <summary>
    ''' Average gray of the 80 brightest border samples; set only in get_def_black's automatic mode.
    ''' </summary>
    Public def_white As Integer

    Dim auto_black_ok As Boolean

    ''' <summary>
    ''' Number of column blocks on the sheet: chk_seikai refuses to run when it is 0 or less, and
    ''' chk_gyou returns "[終端]" past it.
    ''' </summary>
    Public border_count As Integer

    ''' <summary>
    ''' Saved image path; read_kaitou_data deletes the file it names before loading new data.
    ''' </summary>
    Public parameter As String

    ''' <summary>
    ''' Filter and default file name put into dlgOpen by open_seikai.
    ''' </summary>
    Dim org_f_0 As String, org_f_1 As String

    ''' <summary>
    ''' Highest gray level; the histogram and threshold loops run from 0 to this value, so
    ''' col_balance needs 256 slots.
    ''' </summary>
    Private Const max_col_val As Integer = 255
    ''' <summary>
    ''' Appended by chk_gyou for every cell that cell_chk does not report as marked.
    ''' </summary>
    Dim unmarked_char As String
    ''' <summary>
    ''' Set by chk_line when GetPixel fails, so a False result can be told apart from a light pixel.
    ''' </summary>
    Dim chk_line_err_flg As Boolean
    ''' <summary>
    ''' read_sheet stops when open_seikai leaves this False.
    ''' </summary>
    Dim open_seika_flg As Boolean

    Friend WithEvents dlgOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel
    Friend WithEvents HScrollBar1 As System.Windows.Forms.HScrollBar
    Friend WithEvents VScrollBar1 As System.Windows.Forms.VScrollBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents ListBox9 As System.Windows.Forms.ListBox

    ''' <summary>
    ''' Returns def_black, or 0 when no file is loaded. Any runtime error jumps to ERR1 and returns
    ''' whatever the function value held, which is 0 unless the assignment near the end ran. In both
    ''' modes it rebuilds col_balance from a diagonal scan and repaints PictureBox1.
    ''' </summary>
    Private Function get_def_black() As Integer

        Dim col(200) As Integer

        If seikaifilenam = "" Then
            Exit Function
        End If

        On Error GoTo ERR1

        If CheckBox1.Checked = True Then
            auto_black_ok = True
        Else
            auto_black_ok = False
        End If

        ' Clears every histogram bin, 0..255, before the diagonal scan refills it.
        For i As Integer = 0 To max_col_val
            col_balance(i) = 0
        Next

        If auto_black_ok = True Then

            For i As Integer = 1 To 200
                col(i) = 0
            Next


            Dim x As Integer, y As Integer

            ' Horizontal scan: x = (i+2)*Width/108, so at width 1080, i=1 gives 30 and i=100 gives
            ' 1020. y is TextBox1 percent of the height plus 0.8%; TextBox1 "2" at height 1000
            ' gives Int(0.5+28) = 28.
            For i As Integer = 1 To 100

                x = (i + 2) * (bmp.Width) / 108
                y = Int(0.5 + bmp.Height * (0.008 + 0.01 * Val(TextBox1.Text)))

                '画素を取得	    
                Dim pixel As Color = bmp.GetPixel(x, y)

                Dim rr As Double = Int(pixel.R)
                Dim b As Double = Int(pixel.B)
                Dim g As Double = Int(pixel.G)

                ' Gray is the integer mean of R, G and B.
                Dim gray As Integer = Int((rr + g + b) / 3)
                col(i) = gray
            Next


            For i As Integer = 1 To 100

                ' Vertical scan near the left edge: x comes from pctSource's control width, not
                ' the bitmap width. y steps like x above, plus the TextBox1 offset.
                x = Int(0.5 + 0.009 * pctSource.Width)
                y = (i + 2) * bmp.Height / 108 + bmp.Height * 0.01 * Val(TextBox1.Text)

                '画素を取得	    
                Dim pixel As Color = bmp.GetPixel(x, y)

                Dim rr As Double = Int(pixel.R)
                Dim b As Double = Int(pixel.B)
                Dim g As Double = Int(pixel.G)

                Dim gray As Integer = Int((rr + g + b) / 3)
                col(100 + i) = gray
            Next

            ' Sorts all 200 samples descending, so the average below reads col(1..80), the 80
            ' brightest of both scans.
            For i As Integer = 1 To 200
                For j As Integer = i + 1 To 200
                    Dim c As Integer = col(i)
                    If c < col(j) Then
                        col(i) = col(j)
                        col(j) = c
                    End If
                Next
            Next

            ' Summing the 80 brightest samples and dividing by 80; assigning the quotient to an
            ' Integer rounds it.
            Dim total As Integer = 0
            For i As Integer = 1 To 80
                total = total + col(i)
            Next
            total = total / 80
            def_white = total


            ' Ten columns at 25% + i*4.8% of the width (29.8%..73%; 298..730 at width 1000) are
            ' scanned from the TextBox1 offset down to a quarter of the height. mx_hei keeps the
            ' darkest gray, starting at 255.
            Dim wid As Integer = bmp.Width * 0.25
            Dim wid_gap As Integer = bmp.Width * 0.048
            Dim top As Integer = bmp.Height * 0.25


            Dim mx_hei As Double = max_col_val

            For i As Integer = 1 To 10
                For y = bmp.Height * 0.01 * Val(TextBox1.Text) To top
                    '画素を取得	    
                    Dim pixel As Color = bmp.GetPixel(wid + i * wid_gap, y)

                    Dim rr As Double = Int(pixel.R)
                    Dim b As Double = Int(pixel.B)
                    Dim g As Double = Int(pixel.G)

                    Dim gray As Integer = Int((rr + g + b) / 3)
                    If gray < mx_hei Then mx_hei = gray

                Next
            Next

            ' Interpolates between darkest and white by TrackBar1 percent: white 240, darkest 40,
            ' TrackBar 50 gives 200*50/100+40 = 140.
            def_black = ((def_white - mx_hei) * TrackBar1.Value / 100) + mx_hei

            Label39.Text = def_white
            Label40.Text = def_black

            Dim b_per As Integer
            ' Expresses the threshold as a darkness percentage: 140 gives Int(0.5+100*115/255) =
            ' 45. The manual branch reads this back as 255*55/100 = 140.25.
            b_per = Int(0.5 + (100 * (max_col_val - (def_black)) / max_col_val))
            If b_per > 100 Then b_per = 100
            TextBox6.Text = b_per

            Dim hp As Integer = bmp.Width
            Dim vp As Integer = bmp.Height
            Dim nc As Double = Math.Sqrt(hp * hp + vp * vp)

            Dim tmp_x As Integer
            ' Derived from the diagonal and the contrast, then clamped to 50..62. At nc=1000 and
            ' contrast 210 it gives Int(0.5+1.2*75)+5 = 95, clamped to 62.
            tmp_x = Int(0.5 + (1.2 - 0.000175 * (nc - 1000)) * (75 - 3 * ((def_white - mx_hei - 210) / 8))) + 5
            If tmp_x < 50 Then tmp_x = 50
            If tmp_x >= 62 Then tmp_x = 62
            TextBox5.Text = tmp_x

            ' A diagonal of 2000 gives Int(0.5+100*0.9) = 90.
            TextBox7.Text = Int(0.5 + 100 * (1 - 0.0001 * (nc - 1000)))

        Else

            ' Manual mode: TextBox6 "45" gives 255*55/100 = 140.25 for def_black.
            Dim bp As Double = max_col_val * (100 - Val(TextBox6.Text)) / 100
            def_black = bp

        End If


        ' Samples one pixel per unit along the main diagonal: for 1200x900, nc=1500, yy=0.8 and
        ' yu=0.6. The last step, i=1499, reads (1199,899), which stays inside the bitmap.
        Dim hp1 As Integer = bmp.Width
        Dim vp1 As Integer = bmp.Height
        Dim nc1 As Double = Math.Sqrt(hp1 * hp1 + vp1 * vp1)

        Dim yu As Double = vp1 / nc1  'y座標位置計算用
        Dim yy As Double = hp1 / nc1  'x座標位置計算用

        Dim yuu As Integer
        Dim tmpx As Integer
        Dim tmpy As Integer
        Dim pix_bal As Integer

        yuu = Int(nc1) - 1

        For i As Integer = 0 To yuu

            tmpx = i * yy
            tmpy = i * yu

            '画素を取得	    
            Dim pixel As Color = bmp.GetPixel(tmpx, tmpy)

            Dim r As Double = Int(pixel.R)
            Dim b As Double = Int(pixel.B)
            Dim g As Double = Int(pixel.G)

            pix_bal = Int((r + g + b) / 3)
            col_balance(pix_bal) = col_balance(pix_bal) + 1
        Next

        get_def_black = def_black

        ' The flag is set and PictureBox1 refreshed so DrawPage paints the new histogram.
        draw_lbl_flg = True
        PictureBox1.Refresh()


ERR1:
        On Error GoTo 0

        Return get_def_black


    End Function

    ''' <summary>
    ''' On a runtime error, control goes to rw, which reports the failure, re-enables the form and
    ''' resumes at rw1, the exit. GoTo pass skips that block on the normal path.
    ''' </summary>
    Private Sub chk_seikai()
        On Error GoTo rw

        Dim e As DialogResult

        GoTo pass
rw:

        MsgBox("認識できない画像です。001")
        TabControl1.Enabled = True
        Me.Enabled = True
        Resume rw1

pass:

        If border_count <= 0 Then
            MsgBox("認識できない画像です。002")
            TabControl1.Enabled = True
            Me.Enabled = True
            Exit Sub
        End If

        Dim yy As Integer
        ' One entry per row: hyou_tate_su 30 and two blocks give 27*2 = 54, matching chk_gyou's
        ' tate-3 rows per block.
        yy = (hyou_tate_su - 3) * (border_count)

        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ProgressBar1.Maximum = yy

        Dim b As String, wrk As String
        Dim i As Integer

        wrk = ""
        b = Path.GetFileName(seikaifilenam)
        ' Adds leading underscores until no file with that name exists, so "_(読取り前の正解)a.jpg"
        ' follows "(読取り前の正解)a.jpg". The test uses the saved copy's extension, .jpg.
        Do
            If File.Exists(Path.ChangeExtension(Form3.Label1.Text + "\" + wrk + "(読取り前の正解)" + b, "jpg")) = False Then
                Exit Do
            End If
            wrk = wrk + "_"
        Loop

        If Directory.Exists(Form3.Label1.Text) = False Then
            Directory.CreateDirectory(Form3.Label1.Text)
        End If

        b = Form3.Label1.Text + "\" + wrk + "(読取り前の正解)" + b
        b = Path.ChangeExtension(b, "jpg")
        ' Backslashes are turned into the platform separator before JPEG saving.
        pctSource.Image.Save(b.Replace("\"c, Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Jpeg)

        ' Kept so later code can find the copy saved before reading.
        seikai_blank_filenam = b

        ' Each row string goes to three list boxes. "[終端]" ends the loop early and fills the
        ' progress bar. The form is disabled while DoEvents keeps it repainting.
        For i = 1 To yy
            b = chk_gyou(i, True)
            ListBox1.Items.Add(b)
            ListBox9.Items.Add(b)
            ListBox2.Items.Add(b)
            ProgressBar1.Value = i
            If b = "[終端]" Then
                ProgressBar1.Value = yy
                Exit For
            End If
            Me.Enabled = False
            Application.DoEvents()
        Next

        fnam = Path.GetFileName(seikaifilenam)

        ' Keeps only the text after the last backslash.
        Do
            i = InStr(fnam, "\")
            If i > 0 Then
                fnam = Mid(fnam, i + 1)
            Else
                Exit Do
            End If
        Loop

        wrk = ""

        ' Same underscore-prefix search as above, for the "(読取り済みの正解)" copy.
        Do
            If File.Exists(Path.ChangeExtension(Form3.Label1.Text + "\" + wrk + "(読取り済みの正解)" + fnam, "jpg")) = False Then
                Exit Do
            End If
            wrk = wrk + "_"
        Loop

        fnam = Form3.Label1.Text + "\" + wrk + "(読取り済みの正解)" + fnam

        If Dir(Form3.Label1.Text, FileAttribute.Directory) = "" Then
            Directory.CreateDirectory(Form3.Label1.Text)
        End If

        fnam = Path.ChangeExtension(fnam, "jpg")
        pctSource.Image.Save(fnam.Replace("\"c, Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Jpeg)
        parameter = fnam

        Dim a_info As String

        a_info = "模範解答(正解)の画像を読み取りました。" + vbCrLf

        a_info = a_info + vbCrLf + "引き続き配点を入力する場合は「配点」" + vbCrLf + vbCrLf
        a_info = vbCrLf + a_info + "読み取り設定を変更し再読み取りする場合「設定」" + vbCrLf + vbCrLf

        Dialog3.OK_Button.Text = "配点"
        Dialog3.Text = "正解画像読取終了"

        a_info = vbCrLf + a_info + "読取った画像が不要なら「破棄」をクリックしてください。"

        Dialog3.Label1.Text = a_info
        LinkLabel13.Enabled = True

        SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 3 Or &H40)

        ' bmp is pointed at the current image so later pixel reads see what was saved.
        bmp = pctSource.Image
        pctSource.Refresh()

        ' Cancel re-enables the form and stops. Retry returns to the first settings tab. Any other
        ' result goes on to set_groupe_data.
        e = Dialog3.ShowDialog()
        If e = Windows.Forms.DialogResult.Cancel Then
            Me.Enabled = True
            disp_seikai_set(False)
            Exit Sub
        End If

        If e = Windows.Forms.DialogResult.Retry Then

            Me.Enabled = True
            LinkLabel13.Enabled = True
            LinkLabel5.Enabled = True

            disp_seikai_set(False)

        End If

        parameter = fnam
        TabControl1.Enabled = True

        Me.Enabled = True
        If e = Windows.Forms.DialogResult.Retry Then
            TabControl1.SelectedIndex = 0
            TabControl1.Show()
            TabControl1.Enabled = True
        Else
            set_groupe_data()
        End If
rw1:
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Returns True only when the pixel's gray is strictly below def_black. With def_black 140,
    ''' gray 139 is True and 140 is False. A GetPixel failure, such as an out-of-range point,
    ''' returns False with chk_line_err_flg set.
    ''' </summary>
    Private Function chk_line(ByVal x As Integer, ByVal y As Integer) As Boolean

        chk_line_err_flg = False

        On Error GoTo ERR_
        chk_line = False

        Dim pixel As Color = bmp.GetPixel(x, y)

        Dim gray As Integer = (Int(pixel.R) + Int(pixel.G) + Int(pixel.B)) / 3
        If gray >= def_black Then
            Exit Function
        End If

        Return True

ERR_:
        On Error GoTo 0

        chk_line = False
        chk_line_err_flg = True

    End Function

    ''' <summary>
    ''' Sets open_seika_flg to True first. If nothing is loaded it just loads. Otherwise the user
    ''' must confirm discarding the current model image: No clears the flag and returns. Yes resets
    ''' settings and groups before loading, and clears the flag if no file results.
    ''' </summary>
    Private Sub open_seikai()

        Dim a As Integer
        dlgOpen.Multiselect = False
        dlgOpen.Filter = org_f_0
        dlgOpen.FileName = org_f_1
        open_seika_flg = True

        If seikaifilenam = "" Then

            load_seikai()
            If seikaifilenam = "" Then disp_seikai_set(False)

        Else
            a = MsgBox("読み取り済みの正解画像情報を破棄します。", MsgBoxStyle.YesNo)
            If a = MsgBoxResult.No Then

                open_seika_flg = False
                TabControl1.Enabled = True
                disp_seikai_set(False)
                Exit Sub

            End If

            Set_ini()
            const_borderflg = False
            seikaifilenam = ""
            cler_groupe()
            load_seikai()
            If seikaifilenam = "" Then
                disp_seikai_set(False)
                LinkLabel15.Enabled = False
                open_seika_flg = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' read_sheet must run open_seikai first and stop when open_seika_flg is False, so
    ''' set_seikai_id only runs after a confirmed load.
    ''' </summary>
    Private Sub read_sheet()
        open_seikai()
        seichi_flg = False

        If open_seika_flg = False Then Exit Sub

        set_seikai_id()
        If seikaifilenam = "" Then TabControl1.Enabled = True
        disp_seikai_set(False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        ' Sheet size comes from TextBox9 (columns) and TextBox8 (rows); chk_gyou checks these
        ' ranges.
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)

        dlgOpen.Title = "正解をマークした答案画像ファイル(BMP,JPEG,JPG,PNG,GIF,TIF)・PDF・ZIP・マルチファイルTIFのいずれかを指定してください。"

        read_sheet()

    End Sub
    ''' <summary>
    ''' Maps running row number tosi_no to block a and sheet row b, with tate-3 rows per block. With
    ''' tate 30, tosi_no 1 gives block 1, row 3, and tosi_no 28 gives block 2, row 3. Returns the
    ''' row's mark string or a bracketed status.
    ''' </summary>
    Private Function chk_gyou(ByVal tosi_no As Integer, ByVal dip_flg As Boolean) As String

        Dim a, b, i, j As Integer
        Dim res As String
        res = ""

        i = hyou_tate_su
        j = hyou_yoko_su

        ' Accepts rows 20..35 and columns 13..74; TextBox8_TextChanged allows 14..41 and 14..81,
        ' so rows 36..41, for example, still fail here.
        If (i < 20 Or i > 35) Or (j < 13 Or j > 74) Then
            MsgBox("マークシートの設定が異常です。")
            Return "[初期設定異常]"
        End If
        i = i - 3
        j = j - 6

        a = Int((tosi_no - 1) / i)
        b = tosi_no - (i * a) + 2
        a = a + 1

        If a > border_count Then
            Return "[終端]"
        End If

        Dim x1 As Integer
        Dim x2 As Integer

        ' border_x holds the first and last column of each block.
        x1 = border_x(a, 1)
        x2 = border_x(a, 2)

        res = ""

        ' A start column beyond the column count or a row beyond the row count gives "[枠外指定]".
        If x1 > Val(TextBox9.Text) Or b > Val(TextBox8.Text) Then
            MsgBox(Str(b) + "   " + TextBox8.Text + " のエラーです")
            Return "[枠外指定]"
        End If

        Dim c_res As Integer
        ' Each cell from x1 to x2 adds one entry: "1" when cell_chk returns -1, otherwise
        ' unmarked_char.
        For c As Integer = x1 To x2
            ' A -999 from cell_chk discards the whole row and returns "err_999".
            c_res = cell_chk(c, b, dip_flg)
            If c_res = -1 Then
                res = res + "1"
            ElseIf c_res = -999 Then
                Return "err_999"
            Else
                res = res + unmarked_char
            End If
        Next

        Return res

    End Function
    ''' <summary>
    ''' Draws the threshold marker at TextBox6 percent of the width; 45% of 300 px gives 135. Then
    ''' draws one bar per gray level at x = 255-i+2, so level 255 sits at x=2 and level 0 at x=257.
    ''' Bar height is the bin count, capped at Height-22.
    ''' </summary>
    Public Sub DrawPage(ByVal g As Graphics)
        Dim res As String = "↓"
        Dim res_1 As String = "｢黒｣判定境界"
        Dim f As New Font("Arial", 10)
        Dim f1 As New Font("Arial", 7.5)
        Dim br As New SolidBrush(Color.Red)

        Dim h As Integer

        Dim ratio As Double = Val(TextBox6.Text) / 100
        h = ratio * PictureBox1.Width
        g.DrawString(res, f, br, h - 5, 24)
        g.DrawString(res_1, f1, Brushes.Chocolate, h, 20)

        Dim i As Integer

        Dim hei As Integer, b As Integer
        hei = PictureBox1.Height - 15
        b = hei + 3

        h = ratio * PictureBox1.Width
        g.DrawString("|", f1, br, h - 3, hei)
        ' Fonts and brush are released before the loop, which uses only the stock Pens.Black.
        f.Dispose()
        f1.Dispose()
        br.Dispose()

        For i = 0 To max_col_val

            h = col_balance(i)
            If h > PictureBox1.Height - 22 Then h = PictureBox1.Height - 22
            h = PictureBox1.Height - h - 22
            Dim k As Integer

            k = max_col_val - i + 2
            g.DrawLine(Pens.Black, k, h, k, hei) 'カンバスに描画

        Next
    End Sub
    ''' <summary>
    ''' Panel1 fills the left area below the progress bar, and the picture boxes fill it minus the
    ''' scroll bars.
    ''' </summary>
    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        Panel1.Top = ProgressBar1.Top + 1.2 * (ProgressBar1.Height)
        Panel1.Left = 5
        Panel1.Width = Me.Width - TabControl1.Width * 1.1 - 5
        Panel1.Height = Me.Height - ProgressBar1.Top - ProgressBar1.Height * 8

        pctSource.Top = 0
        pctSource.Left = 0
        pctSource.Width = Panel1.Width - VScrollBar1.Width
        pctSource.Height = Panel1.Height - HScrollBar1.Height
        VScrollBar1.Top = 0
        VScrollBar1.Left = Panel1.Width - VScrollBar1.Width
        HScrollBar1.Top = Panel1.Top + Panel1.Height - HScrollBar1.Height
        PictureBox2.Width = pctSource.Width
        PictureBox2.Height = pctSource.Height

        ' The tab control sits near the right edge but never left of PictureBox6's right edge.
        If Me.Width - TabControl1.Width * 1.1 - 5 <= PictureBox6.Left + PictureBox6.Width Then
            TabControl1.Left = PictureBox6.Left + PictureBox6.Width
        Else
            TabControl1.Left = Me.Width - TabControl1.Width * 1.1 - 5
        End If
        TabControl1.Height = Me.Height - 50
        TabControl1.Top = 0
        ProgressBar1.Width = pctSource.Width - 1
        ProgressBar1.Left = 5
        Label21.Top = Label21.Height
        Label21.Left = TabControl1.Left
        LinkLabel2.Top = Label21.Top + Label21.Height + 10
        LinkLabel2.Left = Label21.Left

        Label25.Left = Label21.Left
        Label25.Top = LinkLabel2.Top + LinkLabel2.Height + 10

    End Sub
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        If PictureBox1.Visible = True Then DrawPage(e.Graphics)
    End Sub

    ''' <summary>
    ''' Saves mark data, asks for confirmation, removes the result directory, then closes and ends
    ''' the process. On Error Resume Next lets a failure in the save or delete still reach the exit.
    ''' </summary>
    Private Sub end_()
        On Error Resume Next

        Dim a As Integer

        Call markuninfo_file_set()

        a = MsgBox("プログラムを終了します。", MsgBoxStyle.OkCancel)
        If a = MsgBoxResult.Cancel Then Exit Sub


        del_result_dir()

        On Error GoTo ern_
        GoTo pass_
' GoTo pass_ skips this block; it runs only when an error occurs after the handler is installed.
ern_:
        On Error GoTo 0
        Resume pass_
pass_:
        Me.Close()
        End
    End Sub

    ''' <summary>
    ''' On each TextBox8 change, clamps TextBox8 to 14..41 and TextBox9 to 14..81. Writing a clamped
    ''' value raises the event again, but the value is then in range, so it stops. TextBox9 is
    ''' clamped only from here.
    ''' </summary>
    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged
        If Val(TextBox8.Text) < 14 Then
            TextBox8.Text = 14
        End If
        If Val(TextBox8.Text) > 41 Then
            TextBox8.Text = 41
        End If

        If Val(TextBox9.Text) < 14 Then
            TextBox9.Text = 14
        End If
        If Val(TextBox9.Text) > 81 Then
            TextBox9.Text = 81
        End If
    End Sub

    ''' <summary>
    ''' Opens a model image when none is loaded, otherwise reads the loaded one again.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        disp_seikai_set(False)
        If seikaifilenam = "" Then

            open_seikai()
        Else
            read_seikai()
            Me.Enabled = True
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TabControl1.Hide()
    End Sub

    Private Sub LinkLabel3_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        read_kaitou_data()
    End Sub

    ''' <summary>
    ''' After a finished read, asks before discarding it, clears groups, deletes the file named by
    ''' parameter (errors ignored) and resets settings. Groups are rebuilt only if
    ''' read_seikai_data_file returns True.
    ''' </summary>
    Private Sub read_kaitou_data()

        Dim ret As Integer

        If read_end = True Then
            ret = MsgBox("現在処理中の正解データを破棄し、新たなデータを読み込みます。よろしいですか。...Y/N", MsgBoxStyle.YesNo)
            If ret = MsgBoxResult.No Then
                Me.Enabled = True
                Exit Sub
            End If
            cler_groupe()
            If parameter <> "" Then
                On Error Resume Next
                Kill(parameter)
                On Error GoTo 0
            End If
            Set_ini()

        End If

        If read_seikai_data_file() = False Then
            Exit Sub
        End If

        set_groupe_data()
    End Sub
    ''' <summary>
    ''' Rotates pctSource.Image by -angle radians about its centre. When msg_flg is True, the
    ''' confirmation is skipped.
    ''' </summary>
    Private Sub correct_arg(ByVal arg As Double, ByVal msg_flg As Boolean)
        Dim ret As MsgBoxResult

        Label25.Show()
        Application.DoEvents()

        Dim ret_str As String

        ret_str = "読み込んだ画像が1度以上傾いています。角度補正をすると誤読は少なくなります。" + vbCrLf + vbCrLf + "この作業には少し時間がかかります。よろしいですか？"

        ret_str = ret_str + vbCrLf + vbCrLf + "キャンセル　を選択すると角度の補正は行わず、作業は継続します。"

        If msg_flg = False Then
            ret = MsgBox(ret_str, MsgBoxStyle.OkCancel)
            If ret = MsgBoxResult.Cancel Then
                Label25.Hide()
                Exit Sub
            End If
        End If

        Dim rot As Double = -angle

        Dim wid As Integer = pctSource.Width
        Dim Hei As Integer = pctSource.Height
        Dim soubm As Bitmap = pctSource.Image

        ' The control is set to the image size so the new bitmap is full size; the old size is
        ' restored afterwards.
        pctSource.Width = pctSource.Image.Width
        pctSource.Height = pctSource.Image.Height

        Dim newbmp As New Bitmap(pctSource.Width, pctSource.Height)
        '描画先とするImageオブジェクトを作成する
        Dim g As Graphics = Graphics.FromImage(newbmp)

        ''imageオブジェクトに対して座標を指定し、傾ける角度をを指定
        Dim x, y As Double
        x = pctSource.Width / 2
        y = pctSource.Height / 2

        '左上。
        Dim x1 As Double = x + (-x * Math.Cos(rot)) - (-y * Math.Sin(rot))
        Dim y1 As Double = y + (-x * Math.Sin(rot)) + (-y * Math.Cos(rot))
        '右上(+X)。
        Dim x2 As Double = x + (pctSource.Width - x) * Math.Cos(rot) - (-y) * Math.Sin(rot)
        Dim y2 As Double = y + (pctSource.Width - x) * Math.Sin(rot) + (-y) * Math.Cos(rot)
        '左下(+Y) 。
        Dim x3 As Double = x + (-x) * Math.Cos(rot) - (pctSource.Height - y) * Math.Sin(rot)
        Dim y3 As Double = y + (-x) * Math.Sin(rot) + (pctSource.Height - y) * Math.Cos(rot)

        Dim points() As Point =
                              {
                              New Point(CType(x1, Integer), CType(y1, Integer)),
                              New Point(CType(x2, Integer), CType(y2, Integer)),
                              New Point(CType(x3, Integer), CType(y3, Integer)) _
                              }

        g.DrawImage(soubm, points) 'カンバスに描画
        pctSource.Image = newbmp
        pctSource.Width = wid
        pctSource.Height = Hei
        g.Dispose()

        soubm.Dispose()

        bmp = pctSource.Image
        ' Corners left empty by the rotation stay fully transparent with zero colour. They would
        ' average to gray 0 and read as black, so they are painted white.
        For i As Double = 0 To bmp.Width - 1
            For j As Double = 0 To bmp.Height - 1
                Dim tcol As Color = bmp.GetPixel(i, j)
                If tcol.A = 0 Then bmp.SetPixel(i, j, Color.White)
            Next
        Next

        pctSource.Image = bmp
        Label25.Hide()

    End Sub

    ''' <summary>
    ''' Joins the ttle_ characters at every "1" position of dm, with "･" between them: "0101" with
    ''' "ABCD" gives "B･D". An empty dm gives "". ttle_ must reach the last "1" index.
    ''' </summary>
    Private Function dmcnv(ByVal dm As String, ByVal ttle_ As String) As String

        Dim str As String = ""
        Dim a As Integer

        Dim kaburi As Integer = Len(dm) - 1
        If kaburi < 0 Then
            Return str
        End If

        Dim g_cnt As Integer = 0
        Dim x_ As String
        Dim s_x As String = ""

        For a = 0 To kaburi

            x_ = dm.Substring(a, 1)
            If x_ = "1" Then
                g_cnt = g_cnt + 1
                If g_cnt > 1 Then
                    s_x = "･"
                End If
                str = str + s_x + ttle_.Substring(a, 1)
            End If
        Next

        Return str

    End Function
    ''' <summary>
    ''' Returns 0 unless RadioButton8 is checked; otherwise returns the original width. Images wider
    ''' than 2000 px are scaled to width 2000, keeping pixel format and aspect: 4000x3000 becomes
    ''' 2000x1500.
    ''' </summary>
    Private Function shrink_image() As Long

        If RadioButton8.Checked = False Then Return 0


        Dim max_bmp_w As Integer = 2000

        Dim width As Long = pctSource.Image.Width
        If width <= max_bmp_w Then
            Return width
        End If

        Dim ratio As Double

        ratio = max_bmp_w / width

        Dim dstImg As Bitmap
        Dim destG As Graphics
        Dim srcImg As Bitmap

        srcImg = pctSource.Image

        dstImg = New Bitmap(max_bmp_w, ratio * srcImg.Height, srcImg.PixelFormat)
        destG = Graphics.FromImage(dstImg)

        Dim dest_rect As New RectangleF(0, 0, ratio * srcImg.Width, ratio * srcImg.Height)
        destG.DrawImage(srcImg, dest_rect)
        destG.Dispose()

        pctSource.Image = dstImg

        srcImg.Dispose()

        Return width

    End Function

    ''' <summary>
    ''' Counts occurrences by the length lost when removing them: "a,b,,c" with ',' gives 6-3 = 3.
    ''' </summary>
    Public Shared Function CountChar(ByVal s As String, ByVal c As Char) As Integer
        Return s.Length - s.Replace(c.ToString(), "").Length
    End Function
End Class
