' Finds a printed grid in the image shown in pctSource, checks a fixed mark pattern in its bottom
' row, and turns the dark runs along that row into per-column pixel positions. get_angle_new
' drives this path: it calls get_corner, which fills corner_x/corner_y, the step arrays uux..vvy
' and the shared bitmap bmp, then probes the row and calls get_pos_x, which reads those same
' fields and leaves pos_x, id_keta and border_x. get_corner must therefore run before get_pos_x.
' The paper-size handler sets hyou_yoko_su and hyou_tate_su, the cell counts that both divide the
' edges by. multiimage_to_img runs an external helper and collects the image paths it lists into
' multi_file_names.
Imports System.IO
Imports System.Drawing.Imaging
Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox2.CheckedChanged
        Form3.CheckBox2.Checked = CheckBox2.Checked
    End Sub


    ''' <summary>
    ''' Fits each of the four edges from 101 sample scans and intersects them into corners 1 to 4,
    ''' then derives one-cell step vectors. Returns -1 only when the first scan sets
    ''' chk_line_err_flg, and 0 otherwise.
    ''' </summary>
    Private Function get_corner() As Integer

        ux = 0.0 : uy = 0.0 : vx = 0.0 : vy = 0.0
        ' Works on a copy of the displayed image; the copy is put back into pctSource at the end,
        ' so later drawing on bmp can be shown.
        bmp = New Bitmap(pctSource.Image)
        flg = True : chk_flg = True
        Dim i, j, k As Integer
        Dim kaisi_x, owari_x, kaisi_y, owari_y As Integer
        ' Sample columns span the middle half of the width in about 100 steps; e.g. width 800
        ' gives columns 200, 204, …, 600. Assigning a Double to an Integer rounds, while Int
        ' truncates.
        kaisi_x = bmp.Width / 4.0
        owari_x = bmp.Width * 3 / 4
        di = Int((owari_x - kaisi_x) / 100)
        ' With a step forced up to 1 on narrow images, the 101 columns can run past three quarters
        ' of the width.
        If di <= 1 Then di = 1
        k = 0
        Do
            i = k * di + kaisi_x

            ' Scans downward from TextBox1 percent of the height to one third of it. When chk_line
            ' never succeeds, j leaves the loop as owari_y + 1, and that value is still stored as
            ' the sample.
            kaisi_y = Int(Val(TextBox1.Text) * bmp.Height / 100)
            owari_y = Int(bmp.Height / 3)
            For j = kaisi_y To owari_y
                If chk_line(i, j) Then Exit For
                ' Only this first scan checks chk_line_err_flg; the other three scans ignore it.
                If chk_line_err_flg = True Then 'ノイズ検出によりやりなおし
                    Return -1
                End If
            Next
            kaiki_x(k) = i : kaiki_y(k) = j
            k = k + 1
            ' k runs from 0 to 100, so kaiki_line receives 101 sample points.
            If k > 100 Then Exit Do
        Loop
        ' chk_flg is True only while the top scan runs.
        chk_flg = False
        kaiki_line(1)

        kaisi_x = bmp.Width / 4
        owari_x = bmp.Width * 3 / 4
        di = Int((owari_x - kaisi_x) / 100)
        If di <= 1 Then di = 1
        k = 0
        Do
            i = k * di + kaisi_x

            ' Bottom edge: scans upward from (100 − TextBox2) percent of the height to two thirds
            ' of it.
            kaisi_y = Int((100 - Val(TextBox2.Text)) * bmp.Height / 100)
            owari_y = Int(2 * bmp.Height / 3)
            For j = kaisi_y To owari_y Step -1
                If chk_line(i, j) Then Exit For
            Next
            kaiki_x(k) = i : kaiki_y(k) = j
            k = k + 1
            If k > 100 Then Exit Do
        Loop
        kaiki_line(3)
        kaisi_x = bmp.Height / 4.0
        owari_x = bmp.Height * 3 / 4
        dj = Int((owari_x - kaisi_x) / 100)
        If dj <= 1 Then dj = 1
        k = 0
        Do
            ' Left edge: the rows sample the middle half of the height, and the scan runs
            ' rightward from TextBox3 percent of the width.
            j = k * dj + kaisi_x
            kaisi_y = Int(Val(TextBox3.Text) * bmp.Width / 100)
            owari_y = Int(bmp.Width / 3)
            For i = kaisi_y To owari_y
                If chk_line(i, j) Then Exit For
            Next
            ' The coordinates are stored swapped (kaiki_x gets the row), so fits 2 and 4 are taken
            ' in terms of y.
            kaiki_y(k) = i : kaiki_x(k) = j
            k = k + 1
            If k > 100 Then Exit Do
        Loop
        kaiki_line(2)
        owari_x = 3 * bmp.Height / 4
        kaisi_x = bmp.Height / 4
        dj = Int((owari_x - kaisi_x) / 100)
        If dj <= 1 Then dj = 1
        k = 0
        Do
            j = k * dj + kaisi_x
            ' Right edge: scans leftward from (100 − TextBox4) percent of the width to two thirds
            ' of it.
            kaisi_y = Int((100 - Val(TextBox4.Text)) * bmp.Width / 100)
            owari_y = Int(2 * bmp.Width / 3)
            For i = kaisi_y To owari_y Step -1
                If chk_line(i, j) Then Exit For
            Next
            kaiki_y(k) = i : kaiki_x(k) = j
            k = k + 1
            If k > 100 Then Exit Do
        Loop
        kaiki_line(4)
        corner_x(1) = (aa(2) * bb(1) + bb(2)) / (1 - aa(1) * aa(2))
        corner_y(1) = aa(1) * corner_x(1) + bb(1)

        corner_x(2) = (aa(2) * bb(3) + bb(2)) / (1 - aa(3) * aa(2))
        corner_y(2) = aa(3) * corner_x(2) + bb(3)

        corner_x(3) = (aa(4) * bb(3) + bb(4)) / (1 - aa(3) * aa(4))
        corner_y(3) = aa(3) * corner_x(3) + bb(3)

        corner_x(4) = (aa(4) * bb(1) + bb(4)) / (1 - aa(1) * aa(4))
        corner_y(4) = aa(1) * corner_x(4) + bb(1)

        ' Each corner gets a one-cell step toward its two neighbours, with hyou_yoko_su cells
        ' along the horizontal edges and hyou_tate_su along the vertical ones. E.g. corners 1
        ' (100,100) and 4 (700,106) with hyou_yoko_su 60 give uux(1) = 10 and uuy(1) = 0.1.
        uux(1) = (corner_x(4) - corner_x(1)) / hyou_yoko_su
        uuy(1) = (corner_y(4) - corner_y(1)) / hyou_yoko_su
        vvx(1) = (corner_x(2) - corner_x(1)) / hyou_tate_su
        vvy(1) = (corner_y(2) - corner_y(1)) / hyou_tate_su

        uux(2) = (corner_x(3) - corner_x(2)) / hyou_yoko_su
        uuy(2) = (corner_y(3) - corner_y(2)) / hyou_yoko_su
        vvx(2) = (corner_x(1) - corner_x(2)) / hyou_tate_su
        vvy(2) = (corner_y(1) - corner_y(2)) / hyou_tate_su

        uux(3) = (corner_x(2) - corner_x(3)) / hyou_yoko_su
        uuy(3) = (corner_y(2) - corner_y(3)) / hyou_yoko_su
        vvx(3) = (corner_x(4) - corner_x(3)) / hyou_tate_su
        vvy(3) = (corner_y(4) - corner_y(3)) / hyou_tate_su

        uux(4) = (corner_x(1) - corner_x(4)) / hyou_yoko_su
        uuy(4) = (corner_y(1) - corner_y(4)) / hyou_yoko_su
        vvx(4) = (corner_x(3) - corner_x(4)) / hyou_tate_su
        vvy(4) = (corner_y(3) - corner_y(4)) / hyou_tate_su

        ' These are the same steps as uux(1)..vvy(1), but divided by the numbers currently in
        ' TextBox9 and TextBox8, the boxes the paper-size handler copies into hyou_yoko_su and
        ' hyou_tate_su.
        ux = (corner_x(4) - corner_x(1)) / Val(TextBox9.Text)
        uy = (corner_y(4) - corner_y(1)) / Val(TextBox9.Text)
        vx = (corner_x(2) - corner_x(1)) / Val(TextBox8.Text)
        vy = (corner_y(2) - corner_y(1)) / Val(TextBox8.Text)
        pctSource.Image = bmp
        Return 0
    End Function
    ''' <summary>
    ''' With seikai_gazou_or_not True, returns 1 when bottom-row columns 1 to 4 read marked, blank,
    ''' marked, marked; returns 0 when that test fails, and -1 on a corner failure or run-time
    ''' error. With False, it skips the test and maps get_pos_x's result: 9898 stays 9898, a
    ''' negative result gives -999, and anything else gives 999.
    ''' </summary>
    Private Function get_angle_new(seikai_gazou_or_not As Boolean) As Integer
        Dim i, j As Integer
        Dim mx, my_ As Integer
        Dim x_, y_ As Double
        On Error GoTo err_rtn
        If get_corner() = -1 Then
            GoTo err_rtn
        End If 'ノイズ検出によてやり直し
        ' This is the sine of the top edge's tilt, from corners 1 and 4. E.g. (100,100) to
        ' (700,106) gives 6 / 600.03 ≈ 0.01, so angle ≈ 0.01 radians, positive when the right end
        ' lies lower in the image.
        angle = (corner_y(4) - corner_y(1)) / Math.Sqrt((corner_x(4) - corner_x(1)) ^ 2 + (corner_y(4) - corner_y(1)) ^ 2)
        angle = Math.Asin(angle)
        disp_seikai_set(True)
        Dim mark_disp_or_not As Boolean = False

        ' When enabled, paints a 9 × 17 green block to the right of each corner that lies inside
        ' the image.
        If mark_disp_or_not Then
            For i = 1 To 4
                For mx = 0 To 8
                    For my_ = -8 To 8
                        If corner_x(i) > 0 And corner_y(i) > 0 And corner_x(i) < bmp.Width And corner_y(i) < bmp.Height Then
                            bmp.SetPixel(corner_x(i) + mx, corner_y(i) + my_, Color.Green)
                        End If
                    Next
                Next
            Next
            pctSource.Image = bmp
        End If
        If seikai_gazou_or_not = False Then
            i = get_pos_x(False)
            If i = 9898 Then '正解マークカード
                get_angle_flg = True
                seichi_flg = True
                Return 9898
            End If
            If i < 0 Then
                seichi_flg = False
                get_angle_flg = False
                Return -999
            End If
            get_angle_flg = True
            seichi_flg = True
            Return 999
        Else
            ReDim seikai_saikadan_mark_or_not(hyou_yoko_su + 1)
        End If
        Dim dx, dy As Double
        Dim x1, x2, x3 As Double
        ' dy is one row height along the left edge and dx one column width along the bottom edge;
        ' every probe below is measured from corner 2.
        dy = (corner_y(2) - corner_y(1)) / hyou_tate_su
        dx = (corner_x(3) - corner_x(2)) / hyou_yoko_su

        For j = 1 To hyou_yoko_su + 1
            seikai_saikadan_mark_or_not(j) = False
        Next
        For i = 1 To hyou_yoko_su
            For j = 1 To 2
                border_x(i, j) = 0.0
            Next
        Next
        border_count = 0
        'まず、正解がどうかを判断する
        j = 1
        x3 = 0
        ' For column j, probes four lines parallel to the bottom edge at 0.25, 0.45, 0.65 and 0.85
        ' of a row height above it, counting every pixel step where chk_cell_point succeeds.
        ' uuy(2)/dx is the bottom edge's slope.
        For i = 0 To 3
            x1 = corner_x(2) + (j - 1) * dx
            x2 = x1 + dx
            For x_ = x1 To x2
                y_ = corner_y(2) + (x_ - corner_x(2)) * uuy(2) / dx - dy * ((i + 1.25) / 5)
                If chk_cell_point(x_, y_) Then x3 = x3 + 1
            Next
        Next

        ' A column counts as marked when its hits reach 70 % of three probe lines' length; e.g. dx
        ' 20 gives a threshold of 42 out of about 84 probe points.
        If x3 >= 0.7 * dx * 3 Then
            seikai_saikadan_mark_or_not(j) = True
        Else
            get_angle_flg = False
            ' Leaving here keeps the function's return value at 0.
            Exit Function
        End If

        j = 2
        x3 = 0
        For i = 0 To 3
            x1 = corner_x(2) + (j - 1) * dx
            x2 = x1 + dx
            For x_ = x1 To x2
                y_ = corner_y(2) + (x_ - corner_x(2)) * uuy(2) / dx - dy * ((i + 1.25) / 5)
                If chk_cell_point(x_, y_) Then x3 = x3 + 1
            Next
        Next
        ' Column 2 must stay unmarked; a marked column 2 also ends with 0.
        If x3 >= 0.7 * dx * 3 Then
            get_angle_flg = False
            Exit Function
        End If
        For j = 3 To 4
            x3 = 0
            For i = 0 To 3
                x1 = corner_x(2) + (j - 1) * dx
                x2 = x1 + dx
                For x_ = x1 To x2
                    y_ = corner_y(2) + (x_ - corner_x(2)) * uuy(2) / dx - dy * ((i + 1.25) / 5)
                    If chk_cell_point(x_, y_) Then x3 = x3 + 1
                Next
            Next
            pctSource.Image = bmp
            If x3 >= 0.7 * dx * 3 Then
                seikai_saikadan_mark_or_not(j) = True
            Else
                get_angle_flg = False
                Exit Function
            End If
        Next
        seichi_flg = True
        seikai_saikadan_no_ue_hidarihasi = False
        x3 = 0
        ' Repeats the column-1 test one row higher. The result decides whether get_pos_x moves
        ' id_keta.
        For i = 0 To 3
            x1 = corner_x(2)
            x2 = x1 + dx
            For x_ = x1 To x2
                y_ = corner_y(2) + (x_ - corner_x(2)) * uuy(2) / dx - dy * ((i + 1.25) / 5) - dy
                If chk_cell_point(x_, y_) Then x3 = x3 + 1
            Next
        Next
        If x3 >= 0.7 * dx * 3 Then
            seikai_saikadan_no_ue_hidarihasi = True
        End If
        ' Passing True makes get_pos_x rebuild border_x and border_count; its return value is not
        ' used here.
        get_pos_x(True)
        get_angle_flg = True
        If mark_disp_or_not Then
            For i = 1 To 4
                For mx = 0 To 8
                    For my_ = -8 To 8
                        If corner_x(i) > 0 And corner_y(i) > 0 And corner_x(i) < bmp.Width And corner_y(i) < bmp.Height Then
                            bmp.SetPixel(corner_x(i) + mx, corner_y(i) + my_, Color.Green)
                        End If
                    Next
                Next
            Next
            pctSource.Image = bmp
        End If
        pctSource.Image = bmp
        get_angle_new = 1
        get_angle_flg = True
rtn:
        Exit Function
err_rtn:
        ' A failure (no corners, or an error while measuring) returns -1: read_seikai's "not a sheet".
        get_angle_new = -1
        get_angle_flg = False
        Resume rtn
    End Function
    ''' <summary>
    ''' Walks a one-row-high strip along the bottom row one pixel at a time. Each dark run of at
    ''' least half a column goes into ListBox5 as start/end column pairs, into ListBox8 as its start
    ''' and into ListBox6 as pixel x. Returns 1 only when run 1 covers column 1 alone and run 2
    ''' starts at 3 and covers at least 4. Fewer than four entries or any other pattern gives -9898;
    ''' noise left of the grid or an error gives -1.
    ''' </summary>
    Private Function get_pos_x(seikai_or_not As Boolean) As Integer
        Dim pos_x2(hyou_yoko_su + 1) As Integer
        Dim tmp_pos_x(hyou_yoko_su + 1) As Integer
        Dim x_, y_, pix_y As Double
        Dim chk_pos As Integer = 0 'chk_pos=0:塗られた,1:塗られていないで連続,9898:正解マークカード
        Dim j As Integer
        Dim col As Color
        Dim r, g, b As Integer
        Dim dy As Double
        Dim dx As Double
        Dim syoki_x As Double
        Dim x1, x2, x3, x4 As Double
        Dim syoki_y_sa As Integer
        Dim syoki_miss_limit As Double

        dy = (corner_y(2) - corner_y(1)) / hyou_tate_su
        dx = (corner_x(3) - corner_x(2)) / hyou_yoko_su
        ' A pixel's darkness is max_col_val·3 minus r+g+b, so this limit means an average of a
        ' third of full black. E.g. max_col_val 255 and dy 20 give a limit of 5100, against 15300
        ' for an all-black strip.
        syoki_miss_limit = dy * max_col_val
        On Error GoTo err_rtn

        get_pos_x = 0
        ListBox6.Items.Clear()
        ListBox5.Items.Clear()
        ListBox8.Items.Clear()
        get_pos_cnt = get_pos_cnt + 1
        ' Starts 0.3 column left of corner 2; a dark strip there aborts with -1.
        syoki_x = corner_x(2) - 0.3 * dx
        y_ = (syoki_x - corner_x(2)) * uuy(2) / dx + corner_y(2) + 1
        syoki_y_sa = 0
        ' Since vvy(2) = −dy, each step moves one pixel up from the bottom edge line, covering
        ' about one row height.
        For x_ = 1 To dy
            pix_y = y_ + x_ * vvy(2) / dy
            col = bmp.GetPixel(syoki_x, pix_y)
            r = col.R : g = col.G : b = col.B
            syoki_y_sa = syoki_y_sa + (max_col_val * 3 - (r + g + b))
        Next
        If syoki_y_sa > syoki_miss_limit Then
            MsgBox("左下欄外にノイズがあります。")
            Return -1
        End If
        syoki_y_sa = 0
        ' Each pass skips light strips until it reaches a dark one, then follows that dark run.
        ' Both inner loops stop a third of a column past corner 3.
        Do
            Do While syoki_y_sa <= syoki_miss_limit And syoki_x < (corner_x(3) + dx / 3)
                syoki_x = syoki_x + 1
                y_ = (syoki_x - corner_x(2)) * uuy(2) / dx + corner_y(2) + 1
                syoki_y_sa = 0
                For x_ = 1 To dy
                    pix_y = y_ + x_ * vvy(2) / dy
                    col = bmp.GetPixel(syoki_x, pix_y)
                    r = col.R : g = col.G : b = col.B
                    syoki_y_sa = syoki_y_sa + (max_col_val * 3 - (r + g + b))
                Next
            Loop
            ' Finding no further dark run before corner 3 ends the scan.
            If syoki_x >= corner_x(3) Then
                Exit Do
            End If
            x1 = syoki_x
            Do While syoki_y_sa > syoki_miss_limit And syoki_x < (corner_x(3) + dx / 3)
                syoki_x = syoki_x + 1
                y_ = (syoki_x - corner_x(2)) * uuy(2) / dx + corner_y(2) + 1
                syoki_y_sa = 0
                For x_ = 1 To dy
                    pix_y = y_ + x_ * vvy(2) / dy
                    col = bmp.GetPixel(syoki_x, pix_y)
                    r = col.R : g = col.G : b = col.B
                    syoki_y_sa = syoki_y_sa + (max_col_val * 3 - (r + g + b))
                Next
            Loop
            If syoki_x >= corner_x(3) And syoki_y_sa > syoki_miss_limit Then
                MsgBox("左下欄外にノイズがあります。")
                Exit Do
            End If
            x2 = syoki_x

            ' Runs narrower than half a column are dropped, and scanning resumes from the current
            ' pixel.
            If (x2 - x1) < dx * 0.5 Then
                Continue Do
            End If
            ' Column numbers are 1-based and rounded. With corner_x(2) 100 and dx 20, a run from
            ' 141 to 181 records 3 and 5: its start column and the first column after it.
            ListBox5.Items.Add(Int(0.5 + (x1 - corner_x(2)) / dx) + 1)
            ListBox8.Items.Add(Int(0.5 + (x1 - corner_x(2)) / dx) + 1)

            ListBox5.Items.Add(Int(0.5 + (x2 - corner_x(2)) / dx) + 1)

            ListBox6.Items.Add(x1)
            ListBox6.Items.Add(x2 - 1)

        Loop
        If ListBox5.Items.Count < 2 Then GoTo rtn

        Dim i As Integer
        'マークの存在を検査する。
        For i = 0 To hyou_yoko_su + 1
            tmp_pos_x(i) = 0
        Next
        ' Puts +1 at each run's start column and −1 at its end, so the running sum below is 1
        ' inside runs; e.g. runs (1,2) and (3,5) mark columns 1, 3 and 4.
        For i = 0 To ListBox5.Items.Count - 2 Step 2
            tmp_pos_x(Val(ListBox5.Items.Item(i))) = 1
            tmp_pos_x(Val(ListBox5.Items.Item(i + 1))) = -1
        Next
        Dim sum_x As Integer = 0
        For i = 0 To hyou_yoko_su + 1
            sum_x = sum_x + tmp_pos_x(i)
            pos_x2(i) = sum_x
        Next
        Dim kosu As Integer
        id_keta = 5
        ' Only when the higher probe succeeded does id_keta become one less than the first marked
        ' column between 5 and 15.
        If seikai_saikadan_no_ue_hidarihasi Then
            For i = 5 To 15
                If pos_x2(i) = 1 Then
                    id_keta = i - 1
                    Exit For
                End If
            Next
        End If
        ' Column id_keta + 1 counts as marked from here on, whether or not a run covered it.
        pos_x2(id_keta + 1) = 1
        kosu = 0
        For i = 1 To hyou_yoko_su
            If pos_x2(i) = 1 Then kosu = kosu + 1

        Next
        ' An odd number of marked columns gets two closing entries appended: column hyou_yoko_su
        ' with pixel corner_x(3).
        If kosu Mod 2 = 1 Then '奇数なら？
            ListBox5.Items.Add(hyou_yoko_su)
            ListBox6.Items.Add(corner_x(3))

            ListBox5.Items.Add(hyou_yoko_su)
            ListBox6.Items.Add(corner_x(3))
        End If
        If seikai_or_not Then '正解カードであればborder_countをカウントする

            For i = 1 To hyou_yoko_su
                border_x(i, 1) = 0.0 : border_x(i, 2) = 0.0
            Next
            border_count = 0
            Dim flg As Integer = 0
            ' Marked columns after id_keta + 1 alternately open and close a border pair; e.g.
            ' marked columns 8, 12 and 15 give (8,12) and a second pair opened at 15.
            For i = id_keta + 2 To hyou_yoko_su
                If pos_x2(i) = 1 Then
                    border_count = border_count + (1 - flg)
                    border_x(border_count, flg + 1) = i
                    flg = 1 - flg
                End If
            Next
        End If

        ' An unclosed last pair ends at hyou_yoko_su. This step runs for either value of
        ' seikai_or_not, using whatever border_count already holds.
        If border_x(border_count, 2) = 0 Then
            border_x(border_count, 2) = hyou_yoko_su
        End If
        ReDim pos_x(hyou_yoko_su + 1)
        For i = 0 To hyou_yoko_su + 1
            pos_x(i) = 0
        Next
        If ListBox6.Items.Count > 4 Then
            pos_x(Val(ListBox5.Items.Item(4))) = Val(ListBox6.Items.Item(4))
        End If

        ' Interpolates a pixel x for every column between neighbouring list entries; entries 3 and
        ' 5 at pixels 141 and 180 give 141 for column 3 and 160.5 for column 4. Equal neighbouring
        ' columns run no iterations, so x2 − x1 is never zero in the division.
        For i = 0 To ListBox5.Items.Count - 2
            x1 = Val(ListBox5.Items.Item(i))
            x2 = Val(ListBox5.Items.Item(i + 1))
            x3 = Val(ListBox6.Items.Item(i))
            x4 = Val(ListBox6.Items.Item(i + 1))
            For j = x1 To x2 - 1
                pos_x(j) = (x4 - x3) / (x2 - x1) * (j - x1) + x3
            Next
        Next
        ' x2 still holds the last column number that the loop read.
        If x2 = hyou_yoko_su Then
            pos_x(hyou_yoko_su) = corner_x(3) - dx
        End If

        ' Columns after the last recorded column get position 0.
        If ListBox5.Items.Item(ListBox5.Items.Count - 1) < hyou_yoko_su Then
            For i = ListBox5.Items.Item(ListBox5.Items.Count - 1) + 1 To hyou_yoko_su
                pos_x(i) = 0

            Next
        End If
        If Not seikai_saikadan_no_ue_hidarihasi Then
            id_keta = 5
        End If
rtn:
        If ListBox5.Items.Count < 4 Then
            Return -9898
        End If

        If ListBox5.Items(0) = 1 And ListBox5.Items(1) = 2 And ListBox5.Items(2) = 3 And ListBox5.Items(3) > 4 Then
            Return 1
        End If
        Return -9898

err_rtn:
        ' Any run-time error, such as GetPixel outside the bitmap, shows its message and returns
        ' -1.
        MsgBox(ErrorToString())
        get_pos_x = -1

    End Function
    ''' <summary>
    ''' Copies one of four preset size pairs into TextBox9/8 and TextBox12/13 and mirrors the index
    ''' to ComboBox1 and Form3.ComboBox3. Every path ends by reloading hyou_yoko_su and hyou_tate_su
    ''' from TextBox9 and TextBox8.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim c_size_x() = {74, 59, 50, 36}
        Dim c_size_y() = {33, 30, 23, 33}
        Dim result As Integer
        ' A set cmbo_path makes exactly one call return at once, clearing the flag.
        If cmbo_path Then
            cmbo_path = False
            Exit Sub
        End If
        ' Asks for confirmation only when the index really changed and Form5.DataGridView1 has
        ' more than one row.
        If paper_size_index = ComboBox2.SelectedIndex Or Form5.DataGridView1.Rows.Count <= 1 Then
        Else
            result = MsgBox("読み取る用紙のサイズが変更されました。" & vbCrLf & "[はい]をクリックすると、これまでのすべての情報は破棄されます。よろしいですか？", MsgBoxStyle.YesNo)
            If result = MsgBoxResult.No Then
                ' Restoring the old index raises this event again. That nested call sees an
                ' unchanged index and rewrites the boxes with the old preset before this call
                ' jumps to set_size.
                ComboBox2.SelectedIndex = paper_size_index


                GoTo set_size
            End If

        End If
        paper_size_index = ComboBox2.SelectedIndex
        TextBox9.Text = c_size_x(paper_size_index) : TextBox8.Text = c_size_y(paper_size_index)
        TextBox12.Text = c_size_x(paper_size_index) : TextBox13.Text = c_size_y(paper_size_index)
        cmbo_path = True : ComboBox1.SelectedIndex = ComboBox2.SelectedIndex
        cmbo_path = True : Form3.ComboBox3.SelectedIndex = ComboBox2.SelectedIndex

set_size:
        hyou_yoko_su = Val(TextBox9.Text)
        hyou_tate_su = Val(TextBox8.Text)
    End Sub
    ''' <summary>
    ''' Runs a helper executable on file_path that writes into a free tmpN folder under out_folder,
    ''' then reads the paths listed in its dest_files.txt into multi_file_names from index 1.
    ''' Returns the number of listed paths that exist; returns 0 when the list is missing or holds
    ''' 9999999999, and -1 when a PDF is requested on Windows below 10.
    ''' </summary>
    Private Function multiimage_to_img(file_path As String, seikai_or_not As Boolean, ByVal file_syu As String) As Integer
        Dim proc As New System.Diagnostics.Process()
        Dim lret, i As Integer
        lret = 0
        Dim cur As Integer = 0
        Dim review_arg As String = "false"
        Dim fn As String
        If seikai_or_not Then
            review_arg = "true"
        End If
        Dim exe_ As String = ""

        ' Str gives non-negative numbers a leading space, which Trim removes, so the folders are
        ' named tmp0, tmp1, and so on.
        i = 0
        Do
            ' This picks the first tmpN folder that was absent, and is then created, or for which
            ' DeleteFiles returns True.
            If Directory.Exists(out_folder & "\tmp" & Str(i).Trim()) = False Then
                Directory.CreateDirectory(out_folder & "\tmp" & Str(i).Trim())
                Exit Do
            Else
                If DeleteFiles(out_folder & "\tmp" & Str(i).Trim()) Then
                    Exit Do
                End If
            End If
            i = i + 1
        Loop
        If System.IO.File.Exists(out_folder & "\tmp" & Str(i).Trim() & "\" & "dest_files.txt") Then
            ' FileClose without arguments releases every file opened with FileOpen before the
            ' delete.
            FileClose()
            System.IO.File.Delete(out_folder & "\tmp" & Str(i).Trim() & "\" & "dest_files.txt")
        End If

        SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 67)

        If file_syu = "pdf" Then
            Dim strS As String = My.Computer.Info.OSFullName '"Microsoft Windows 7 ultimate"
            If strS.StartsWith("Microsoft Windows") Then
                ' Reads the three characters after "Microsoft Windows ": "7 U" gives 7 and stops,
                ' while "10 " and "11 " pass. OS names with another prefix skip the check.
                If Val(strS.Substring(18, 3)) < 10 Then
                    MsgBox("この手続き(PDFから画像を抽出)は Windows 10 以上以外では行えません。")
                    Return -1
                End If
            End If


            ' pdf selects work001.exe, zip selects work003.exe, and any other type selects
            ' work002.exe, all taken from the current directory.
            exe_ = Directory.GetCurrentDirectory & "\" & "work001.exe"
        Else
            If file_syu = "zip" Then
                exe_ = Directory.GetCurrentDirectory & "\" & "work003.exe"
            Else
                exe_ = Directory.GetCurrentDirectory & "\" & "work002.exe"
            End If
        End If

        lret = 0
        fn = file_path.Trim()
        With proc
            .StartInfo.FileName = exe_
            ' The format is a leading comma, then file, "true" for a reference card, and folder.
            ' Mono splits the arguments as a shell does, where a backslash only escapes.
            .StartInfo.Arguments = ("," & fn & "," & review_arg & "," & out_folder & "\tmp" & Str(i).Trim()).Replace("\"c, Path.DirectorySeparatorChar)
            SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 67)
            .Start()
            ' Blocks the UI thread until the helper exits.
            .WaitForExit()
            lret = .ExitCode

            Me.Enabled = True
            .Dispose()
        End With
        SetWindowPos(Me.Handle.ToInt32, -1, 0, 0, 0, 0, 1)

        FileClose()
        Dim tmp As String = ""
        If System.IO.File.Exists(out_folder & "\tmp" & Str(i).Trim() & "\" & "dest_files.txt") Then
            FileOpen(1, out_folder & "\tmp" & Str(i).Trim() & "\" & "dest_files.txt", OpenMode.Input)
            cur = 0
            Do While Not EOF(1)
                Input(1, tmp)
                tmp = tmp.Trim()
                ' Reading 9999999999 ends at once with result 0, even if paths before it were
                ' already stored.
                If tmp = "9999999999" Then
                    FileClose(1)
                    Return 0
                End If
                ' Listed paths that do not exist are skipped without counting; kept ones fill
                ' indices 1 upward, leaving index 0 of multi_file_names unused.
                If System.IO.File.Exists(tmp) Then

                    cur = cur + 1
                    ReDim Preserve multi_file_names(cur)
                    multi_file_names(cur) = tmp.Replace("\"c, Path.DirectorySeparatorChar)
                End If
            Loop
            lret = cur
            FileClose()
            SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 67)
            Return lret

        Else
            ' Without a list file, the helper's result is treated as no images and 0 is returned.
            MsgBox("pdfを画像に変換できませんでした。001")
            SetWindowPos(Me.Handle.ToInt32, -2, 0, 0, 0, 0, 67)
            Return 0
        End If
    End Function


End Class
