' Loads a scanned grid sheet into pctSource, turns it upright and classes its grid cells as marked
' or blank by counting pixels darker than def_black. read_seikai drives the work: it can reload
' the image through index_to_bmp, uses dark-pixel windows at the corners to pick a turn, and uses
' the width of a dark run near corner 2 to pick a paper size. It then loops on get_angle_new and
' quarter turns until seichi_flg is True. Cell positions come from pos_x, corner_y and
' per-quadrant step vectors, with the same quadrant rule repeated in get_zahyou, mark_cell and
' cell_chk. After any replacement of pctSource.Image, bmp must be reassigned so that reads and
' drawing act on the shown picture.
Option Strict Off
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Color


Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Skew in radians; read_seikai corrects it only when its magnitude exceeds one degree
    ''' (pi/180).
    ''' </summary>
    Private angle As Double
    ''' <summary>
    ''' Upper bound of cell_x; the cell at (hyou_yoko_su, hyou_tate_su) is never sampled by
    ''' cell_chk.
    ''' </summary>
    Private hyou_yoko_su As Integer
    Private hyou_tate_su As Integer
    ''' <summary>
    ''' Brightness threshold on the 0 to 255 average of R, G and B; a pixel strictly below it counts
    ''' as dark everywhere in this file.
    ''' </summary>
    Private def_black As Double
    Private x_zahyou As Double
    Private y_zahyou As Double
    ''' <summary>
    ''' ux and uy come from the place-1 fit in kaiki_line, and vx and vy from the place-2 fit; the
    ''' sums (ux + vx, uy + vy) set the size and offset of each cell box.
    ''' </summary>
    Public ux As Double
    Public vx As Double
    Public uy As Double
    Public vy As Double
    Private draw_lbl_flg As Boolean
    Private di As Double
    ''' <summary>
    ''' While False, cell_chk returns -999 and get_zahyou returns (0, 0), so it must be set before
    ''' cells are read; rotate_ clears it.
    ''' </summary>
    Private get_angle_flg As Boolean
    ''' <summary>
    ''' Set at the end of a full read so that the next read_seikai asks before reloading
    ''' seikaifilenam.
    ''' </summary>
    Private read_end As Boolean
    Private seikaifilenam As String
    Private kinji_flg As Boolean
    Private err_log_flg As Boolean
    ''' <summary>
    ''' Written by seichi_hantei and read by the orientation loop in read_seikai.
    ''' </summary>
    Private seichi_flg As Boolean
    ''' <summary>
    ''' Base x for each cell column, indexed by cell_x.
    ''' </summary>
    Private pos_x() As Double

    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents pctSource As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel13 As System.Windows.Forms.LinkLabel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel15 As System.Windows.Forms.LinkLabel
    Friend WithEvents ListBox5 As System.Windows.Forms.ListBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Reads the sheet end to end: optional reload, orientation by corner darkness, paper-size
    ''' guess, upright check, skew correction, then chk_seikai. The form is disabled for the run and
    ''' re-enabled only on the early exits.
    ''' </summary>
    Private Sub read_seikai()
        Dim cnt As Integer
        Dim state As Integer
        Dim LCB() As Integer
        Dim i, j, d, k As Double
        Dim xa As Double
        Dim ya As Integer
        Dim pix, legal_w As Double
        Dim pix4 As System.Drawing.Color
        Enabled = False
        draw_lbl_flg = False
        pctSource.Visible = True
        Call disp_seikai_set(True)
        cnt = 0
        ' A second read discards the current edits; answering No restores the display and leaves
        ' everything unchanged.
        If read_end = True Then
            cnt = MsgBox("読み取った正解画像の編集を中断し,同じ画像を再読み込みします。よろしいですか。" _
                                         & "...Y/N", MsgBoxStyle.YesNo)
            If cnt = DialogResult.No Then
                Me.Enabled = True
                Call disp_seikai_set(False)
                Exit Sub
            End If
            Call all_clear()
            cnt = 0
            LinkLabel13.Enabled = False
            LinkLabel5.Enabled = False
            LinkLabel15.Enabled = False
            ListBox5.Items.Clear()
            get_angle_flg = False
            draw_lbl_flg = False
            ' Reloads from the file and forces 24bpp before bmp is taken, so that the later
            ' GetPixel, SetPixel and RotateFlip work on the new picture.
            pctSource.Image = CreateImage(seikaifilenam)

            Call index_to_bmp()
            pctSource.Enabled = True
            bmp = CType(pctSource.Image, Bitmap)
            Call get_def_black()
        End If
        ProgressBar1.Value = 0

        ' The paper-type pass runs only when CheckBox4 is ticked; otherwise the flow goes straight
        ' to the upright loop.
        If CheckBox4.Checked = True Then

            If (get_corner() <> -1) Then

            Else
                err_log_flg = True
                cnt = 5
                GoTo no_corner
            End If


            ' Window size: a hundredth of the corner span across, and 1/74 of the span down. For
            ' example, spans of 2000 and 2960 give a 20 by 40 pixel window, and both loops run
            ' inclusively, giving 21 by 41 samples.
            legal_w = (corner_x(4) - corner_x(1)) / 100
            d = (corner_y(2) - corner_y(1)) / (37 * 2)
            Dim legal_cnt, legal_cnt_max As Integer
            legal_cnt_max = 0
            xa = corner_x(1)
            ya = (corner_y(1))
            ' Corner 1 window grows right and down from the corner; the next three grow right-up,
            ' left-up and left-down, so each window lies on the inner side of its corner.
            For i = 0 To legal_w Step 1
                For j = 0 To d Step 1
                    pix4 = bmp.GetPixel(i + xa, j + ya)   '補正する点の色を得る
                    pix = (Int(pix4.R) + Int(pix4.G) + Int(pix4.B)) / 3
                    If pix < def_black Then
                        legal_cnt_max = legal_cnt_max + 1
                    End If
                Next
            Next

            state = 1
            xa = corner_x(2)
            ya = corner_y(2)
            legal_cnt = 0
            For i = 0 To legal_w Step 1
                For j = 0 To d Step 1
                    pix4 = bmp.GetPixel(i + xa, (-j + ya))   '補正する点の色を得る
                    pix = (Int(pix4.R) + Int(pix4.G) + Int(pix4.B)) / 3
                    If pix < def_black Then
                        legal_cnt = legal_cnt + 1
                    End If
                Next
            Next
            ' A strict > means that on a tie the earlier corner keeps the lead, so corner 1 wins
            ' any all-equal case.
            If legal_cnt > legal_cnt_max Then
                legal_cnt_max = legal_cnt
                state = 2
            End If
            xa = corner_x(3)
            ya = corner_y(3)
            legal_cnt = 0
            For i = 0 To legal_w Step 1
                For j = 0 To d Step 1
                    pix4 = bmp.GetPixel(-i + xa, (-j + ya))   '補正する点の色を得る
                    pix = (Int(pix4.R) + Int(pix4.G) + Int(pix4.B)) / 3
                    If pix < def_black Then
                        legal_cnt = legal_cnt + 1
                    End If
                Next
            Next
            If legal_cnt > legal_cnt_max Then
                legal_cnt_max = legal_cnt
                state = 3
            End If
            xa = corner_x(4)
            ya = corner_y(4)
            legal_cnt = 0
            For i = 0 To legal_w Step 1
                For j = 0 To d Step 1
                    pix4 = bmp.GetPixel(-i + xa, (j + ya))   '補正する点の色を得る
                    pix = (Int(pix4.R) + Int(pix4.G) + Int(pix4.B)) / 3
                    If pix < def_black Then
                        legal_cnt = legal_cnt + 1
                    End If
                Next
            Next
            If legal_cnt > legal_cnt_max Then
                legal_cnt_max = legal_cnt
                state = 4
            End If

            ' The darkest corner picks the turn: corner 2 needs none, 1 gets 270 degrees, 3 gets
            ' 90 and 4 gets 180, all clockwise as RotateFlip defines.
            Select Case state
                Case 1
                    bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)

                Case 2


                Case 3
                    bmp.RotateFlip(RotateFlipType.Rotate90FlipNone)

                Case 4

                    bmp.RotateFlip(RotateFlipType.Rotate180FlipNone)
            End Select

            pctSource.Image = bmp
            ' Corners are found again because the turn moves them; everything after this uses the
            ' new positions.
            If (get_corner() <> -1) Then

            Else
                err_log_flg = True
                cnt = 5
                GoTo no_corner

            End If

            d = (corner_y(2) - corner_y(1)) / (37 * 2)
            ' The scan width is ten steps of the corner span divided by 74. A span of 740 gives
            ' 100 columns.
            legal_w = 10 * (corner_x(3) - corner_x(2)) / (37 * 2)

            legal_cnt = 9999 : legal_cnt_max = 0
            xa = -10
            ' Walks right from ten pixels left of corner 2, on a row half a step above it, until a
            ' pixel darker than def_black appears or the width runs out. xa then steps back to the
            ' first dark column.
            Do While legal_cnt >= def_black And xa <= legal_w
                pix4 = bmp.GetPixel(xa + corner_x(2), (-d / 2) + corner_y(2))   '補正する点の色を得る
                legal_cnt = (Int(pix4.R) + Int(pix4.G) + Int(pix4.B))
                legal_cnt = legal_cnt / 3
                xa = xa + 1
            Loop
            xa = xa - 1
            If xa < 0 Then
                ' LCB is sized from the width plus the absolute start offset, so that the
                ' look-ahead LCB(cnt + 1) below stays in range.
                ReDim LCB(Int(legal_w) + 1 - xa)
            Else
                ReDim LCB(Int(legal_w) + 1 + xa)
            End If
            ' Each column becomes 1 when more than 40% of its pixels, going up from corner 2, are
            ' dark, and 0 otherwise. With d = 30, 13 dark pixels give 1 and 12 give 0.
            For i = xa To Int(legal_w)
                legal_cnt_max = 0
                For j = 0 To Int(d)
                    pix4 = bmp.GetPixel(i + corner_x(2), (-j + corner_y(2)))   '補正する点の色を得る
                    pix = (Int(pix4.R) + Int(pix4.G) + Int(pix4.B)) / 3
                    If pix < def_black Then
                        legal_cnt_max = legal_cnt_max + 1
                    End If
                Next
                If legal_cnt_max > 0.4 * d Then
                    legal_cnt_max = 1
                Else
                    legal_cnt_max = 0
                End If

                LCB(i - xa) = legal_cnt_max
            Next

            If CheckBox4.Checked = True Then
                legal_cnt = 0 : legal_cnt_max = 0
                k = 0
                For cnt = 0 To Int(legal_w)
                    ' The first two 0/1 changes bound one run of dark or light columns, and k
                    ' becomes its width. For example, changes at 10 and 30 give k = 20. A span of
                    ' 1480 then gives 1480 / 20 = 74, so index 0 is chosen.
                    If Math.Abs(LCB(cnt + 1) - LCB(cnt)) = 1 Then
                        legal_cnt = legal_cnt + 1
                        If legal_cnt = 1 Then k = cnt
                        If legal_cnt = 2 Then
                            k = cnt - k
                            If k > 0 Then
                                k = (corner_x(3) - corner_x(2)) / k
                                Dim size_tbl() As Integer = {74, 59, 50, 36}
                                Dim idx As Integer
                                Dim best_idx As Integer = 0
                                ' The start value is the corner x, which serves as a large first
                                ' difference; the nearest table entry wins, and the earlier index
                                ' wins a tie.
                                Dim min_diff As Double = corner_x(3)
                                For idx = 0 To 3
                                    If min_diff > Math.Abs(k - size_tbl(idx)) Then
                                        min_diff = Math.Abs(k - size_tbl(idx))
                                        best_idx = idx
                                    End If
                                Next
                                ComboBox2.SelectedIndex = best_idx
                            Else
                                MsgBox("用紙サイズの自動検出検出不可")
                                Exit For
                            End If
                        End If

                    End If
                Next
            End If
            Erase LCB
        End If
        ' Without corners the paper type is not sampled: the loop below finds no corners either.
no_corner:
        Dim bb As Boolean
        bb = False : cnt = 0
        ' cnt counts attempts. A failed get_angle_new (-1) sets it to 5 so the message path runs at
        ' once. Otherwise each non-upright result turns the image a quarter, and the loop gives up
        ' after six turns, which is more than the four orientations.
        Do While bb = False
            ' A negative result marks failure and jumps to the message path. Otherwise a sheet
            ' that is not upright is turned by 270 degrees, and the threshold and bmp are
            ' refreshed before the next try.
            If (get_angle_new(True) >= 0) Then
                bb = seichi_flg
                If bb Then Exit Do

                bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                pctSource.Image = bmp

                Call get_def_black()
                ' DoEvents lets the turned picture repaint before the next measurement, since the
                ' form stays disabled through the loop.
                GC.Collect()
                System.Windows.Forms.Application.DoEvents()
                bmp = CType(pctSource.Image, Bitmap)
                pctSource.Enabled = True

            Else
                err_log_flg = True
                cnt = 5
            End If
            If cnt = 5 Then
                ' The failure message shows the currently selected sheet type, so ComboBox2 must
                ' have a selection here.
                MsgBox("用紙の情報が正しく得られません。" + vbCrLf + _
                      "マークシートタイプは" + ComboBox2.Items(ComboBox2.SelectedIndex) + " ですか?")
                Call disp_seikai_set(False)

                TabControl1.Enabled = True
                Me.Enabled = True
                Exit Sub
            End If
            cnt = cnt + 1
        Loop
        cnt = 1
        ' Skews of one degree or less are left alone; a larger one is corrected and then measured
        ' again so that the cell geometry matches the corrected image.
        If Math.Abs(angle) > 3.141592 / 180 Then
            Call correct_arg(angle, True)
            Call get_angle_new(True)
        End If


        pctSource.Image = bmp

        ' chk_seikai runs on the displayed image, and bmp is then taken back from pctSource in
        ' case the image was replaced.
        Call chk_seikai()
        bmp = CType(pctSource.Image, Bitmap)



        Button1.Enabled = True
        ' From here, read_seikai asks for confirmation before it reloads.
        read_end = True
        pctSource.Enabled = True


    End Sub

    ''' <summary>
    ''' Puts the pixel position of a cell's reference corner into x_zahyou and y_zahyou, using the
    ''' same quadrant formulas as mark_cell.
    ''' </summary>
    Private Sub get_zahyou(ByVal cell_x As Integer, ByVal cell_y As Integer)
        Dim x_pos, y_pos, area As Double
        Dim size_rate As Double = Val(CDbl(TextBox7.Text) / 3) + 1
        If size_rate < 1 Then
            size_rate = 1
            TextBox7.Text = "1"
        End If
        If size_rate > 33 Then
            size_rate = 33
            TextBox7.Text = "100"
        End If
        If get_angle_flg = False Then
            x_zahyou = 0
            y_zahyou = 0
        Else
            area = 1
            ' Quadrants: the left half (cell_x < hyou_yoko_su/2) is area 1, or area 2 when cell_y
            ' is past the middle; the right half is area 4 above the middle and area 3 otherwise.
            ' With 20 by 10 cells, cell (10, 5) lands in area 3, because neither halfway test is
            ' strict-less.
            If cell_x < hyou_yoko_su / 2 Then
                If cell_y > hyou_tate_su / 2 Then area = 2
            Else
                If cell_y < hyou_tate_su / 2 Then
                    area = 4
                Else
                    area = 3
                End If
            End If
            ' Each quadrant counts rows and columns from its own corner, using that corner's uuy,
            ' vvx and vvy steps; x always starts at pos_x(cell_x).
            Select Case area
                Case 1
                    x_pos = pos_x(cell_x) - (hyou_tate_su - cell_y) * vvx(1)
                    y_pos = corner_y(1) + (cell_x - 1) * uuy(1) + (cell_y - 1) * vvy(1)
                Case 2
                    x_pos = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(2)
                    y_pos = corner_y(2) + (cell_x - 1) * uuy(2) + (hyou_tate_su - cell_y + 1) * vvy(2)
                Case 4
                    x_pos = pos_x(cell_x) - (hyou_tate_su - cell_y + 1) * vvx(4)
                    y_pos = corner_y(4) + (hyou_yoko_su - cell_x + 1) * uuy(4) + (cell_y - 1) * vvy(4)
                Case 3
                    x_pos = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(3)
                    y_pos = corner_y(3) + (hyou_yoko_su - cell_x + 1) * uuy(3) + (hyou_tate_su - cell_y + 1) * vvy(3)
            End Select
            x_zahyou = x_pos
            y_zahyou = y_pos
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the pixel at (x, y) is darker than def_black. The average of R, G and B is
    ''' rounded by CInt before the comparison.
    ''' </summary>
    Private Function chk_cell_point(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Any error, including the GetPixel exception for a point outside the bitmap, resumes at
        ' L0 and returns the default False, so off-image samples count as light.
        On Error GoTo L1
        Dim pix As Integer
        Dim pix_color As System.Drawing.Color = bmp.GetPixel(x, y)
        pix = CInt((Int(pix_color.R) + Int(pix_color.G) + Int(pix_color.B)) / 3)
        If kinji_flg Then
            pctSource.Visible = True
        End If
        If pix < def_black Then
            Return True
        End If
L0:
        Exit Function
L1:
        On Error GoTo 0
        If y < 0 Or y >= bmp.Height Or x < 0 Or x >= bmp.Width Then
            Resume L0
        End If
        Resume L0
    End Function

    ''' <summary>
    ''' Draws a 4-pixel green rectangle on bmp around a cell. It does nothing when RadioButton10 is
    ''' checked.
    ''' </summary>
    Private Sub mark_cell(ByVal cell_x As Integer, ByVal cell_y As Integer)
        Dim x_pos, y_pos As Double
        If RadioButton10.Checked Then
            Exit Sub
        End If
        Dim rate, rate2 As Double
        Dim area, rect_x, rect_y, rect_w, rect_h As Integer
        Dim g As Graphics
        Dim mark_pen As New Pen(Color.Green)
        On Error GoTo L0
        g = Graphics.FromImage(bmp)
        rate = 0.9
        rate2 = 1 - rate
        If get_angle_flg = False Then End
        area = 1
        ' Same quadrant rule and formulas as get_zahyou, so both give the same corner for a cell.
        If cell_x < hyou_yoko_su / 2 Then
            If cell_y > hyou_tate_su / 2 Then
                area = 2
            End If
        Else
            If cell_y < hyou_tate_su / 2 Then
                area = 4
            Else
                area = 3
            End If
        End If
        Select Case area
            Case 1
                x_pos = pos_x(cell_x) - (hyou_tate_su - cell_y) * vvx(1)
                y_pos = corner_y(1) + (cell_x - 1) * uuy(1) + (cell_y - 1) * vvy(1)
            Case 2
                x_pos = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(2)
                y_pos = corner_y(2) + (cell_x - 1) * uuy(2) + (hyou_tate_su - cell_y + 1) * vvy(2)
            Case 4
                x_pos = pos_x(cell_x) - (hyou_tate_su - cell_y + 1) * vvx(4)
                y_pos = corner_y(4) + (hyou_yoko_su - cell_x + 1) * uuy(4) + (cell_y - 1) * vvy(4)
            Case 3
                x_pos = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(3)
                y_pos = corner_y(3) + (hyou_yoko_su - cell_x + 1) * uuy(3) + (hyou_tate_su - cell_y + 1) * vvy(3)
        End Select
        pctSource.Image = bmp
        ' The box starts one tenth of the way along the diagonal ux+vx, uy+vy, is nudged right by
        ' 12% of its width, and spans 0.9 of the diagonal. For ux+vx = 40 and uy+vy = 30, the box
        ' is 36 by 27, offset by (4, 3) plus a shift of 4.32.
        x_pos = x_pos + rate2 * (ux + vx)
        y_pos = y_pos + rate2 * (uy + vy)
        Dim shift As Double = rate * (ux + vx) * 0.12
        rect_x = CInt(Int(0.5 + x_pos + shift))
        rect_y = CInt(Int(0.5 + y_pos))
        rect_w = CInt(Int(rate * (ux + vx)))
        rect_h = CInt(Int(rate * (uy + vy)))
        mark_pen.Width = 4
        g.DrawRectangle(mark_pen, rect_x, rect_y, rect_w, rect_h)
        mark_pen.Dispose()
        g.Dispose()
        Exit Sub
' Any drawing error shows a message naming the method, and End then stops the program.
L0:
        MsgBox("mark_cell でエラーです")
        End
    End Sub

    ''' <summary>
    ''' Fits the edge line y = slope*x + intercept for one side (place 1 to 4) from kaiki_x and
    ''' kaiki_y, and stores the slope in aa(place) and the intercept in bb(place).
    ''' </summary>
    Private Sub kaiki_line(ByVal place As Integer)
        Dim sum_x, sum_y, sum_xx, sum_yy, sum_xy, tmp, slope, intercept As Double
        Dim ii, jj As Integer
        sum_x = 0
        sum_y = 0
        sum_xx = 0
        sum_yy = 0
        sum_xy = 0
        Select Case place
            Case 1
                ' An exchange sort orders all 101 points (indices 0 to 100) by descending y,
                ' moving each x with its y. The arrays are left in this sorted order.
                For ii = 0 To 99
                    For jj = ii + 1 To 100
                        If kaiki_y(jj) > kaiki_y(ii) Then
                            tmp = kaiki_y(jj)
                            kaiki_y(jj) = kaiki_y(ii)
                            kaiki_y(ii) = tmp
                            tmp = kaiki_x(jj)
                            kaiki_x(jj) = kaiki_x(ii)
                            kaiki_x(ii) = tmp
                        End If
                    Next
                Next
                ' Only the middle 61 points (20 to 80) are used, so the 20 highest-y and 20
                ' lowest-y samples never affect the fit.
                For ii = 20 To 80
                    sum_x = kaiki_x(ii) + sum_x
                    sum_y = kaiki_y(ii) + sum_y
                    sum_xx = kaiki_x(ii) * kaiki_x(ii) + sum_xx
                    sum_yy = kaiki_y(ii) * kaiki_y(ii) + sum_yy
                    sum_xy = sum_xy + kaiki_x(ii) * kaiki_y(ii)
                Next
                sum_x = sum_x / 61
                sum_y = sum_y / 61
                sum_xx = sum_xx / 61
                sum_yy = sum_yy / 61
                sum_xy = sum_xy / 61
                ' This is the least-squares fit from means: slope = (mean xy - mean x * mean y) /
                ' (mean xx - mean x squared). Points on y = 2x + 3 give slope 2 and intercept 3.
                ' If all 61 x values are equal, the denominator is zero and the Double results
                ' become infinite or NaN.
                intercept = (sum_xx * sum_y - sum_x * sum_xy) / (sum_xx - sum_x * sum_x)
                slope = (sum_xy - sum_x * sum_y) / (sum_xx - sum_x * sum_x)
                aa(1) = slope
                bb(1) = intercept
                ' u is the unit vector (1, slope)/sqrt(slope^2+1).
                ux = 1 / Math.Sqrt(slope * slope + 1)
                uy = slope / Math.Sqrt(slope * slope + 1)
            Case 2
                For ii = 0 To 99
                    For jj = ii + 1 To 100
                        If kaiki_y(jj) > kaiki_y(ii) Then
                            tmp = kaiki_y(jj)
                            kaiki_y(jj) = kaiki_y(ii)
                            kaiki_y(ii) = tmp
                            tmp = kaiki_x(jj)
                            kaiki_x(jj) = kaiki_x(ii)
                            kaiki_x(ii) = tmp
                        End If
                    Next
                Next
                For ii = 20 To 80
                    sum_x = kaiki_x(ii) + sum_x
                    sum_y = kaiki_y(ii) + sum_y
                    sum_xx = kaiki_x(ii) * kaiki_x(ii) + sum_xx
                    sum_yy = kaiki_y(ii) * kaiki_y(ii) + sum_yy
                    sum_xy = sum_xy + kaiki_x(ii) * kaiki_y(ii)
                Next
                sum_x = sum_x / 61
                sum_y = sum_y / 61
                sum_xx = sum_xx / 61
                sum_yy = sum_yy / 61
                sum_xy = sum_xy / 61
                intercept = (sum_xx * sum_y - sum_x * sum_xy) / (sum_xx - sum_x * sum_x)
                slope = (sum_xy - sum_x * sum_y) / (sum_xx - sum_x * sum_x)
                aa(2) = slope
                bb(2) = intercept
                ' v is (slope, 1)/sqrt(slope^2 + 1), with the slope as its x component; a slope of
                ' 0 gives v = (0, 1).
                vx = slope / Math.Sqrt(slope * slope + 1)
                vy = 1 / Math.Sqrt(slope * slope + 1)
            Case 3
                For ii = 0 To 99
                    For jj = ii + 1 To 100
                        If kaiki_y(jj) > kaiki_y(ii) Then
                            tmp = kaiki_y(jj)
                            kaiki_y(jj) = kaiki_y(ii)
                            kaiki_y(ii) = tmp
                            tmp = kaiki_x(jj)
                            kaiki_x(jj) = kaiki_x(ii)
                            kaiki_x(ii) = tmp
                        End If
                    Next
                Next
                For ii = 20 To 80
                    sum_x = kaiki_x(ii) + sum_x
                    sum_y = kaiki_y(ii) + sum_y
                    sum_xx = kaiki_x(ii) * kaiki_x(ii) + sum_xx
                    sum_yy = kaiki_y(ii) * kaiki_y(ii) + sum_yy
                    sum_xy = sum_xy + kaiki_x(ii) * kaiki_y(ii)
                Next
                sum_x = sum_x / 61
                sum_y = sum_y / 61
                sum_xx = sum_xx / 61
                sum_yy = sum_yy / 61
                sum_xy = sum_xy / 61
                intercept = (sum_xx * sum_y - sum_x * sum_xy) / (sum_xx - sum_x * sum_x)
                slope = (sum_xy - sum_x * sum_y) / (sum_xx - sum_x * sum_x)
                ' Sides 3 and 4 store only the line and leave u and v unchanged.
                aa(3) = slope
                bb(3) = intercept
            Case 4
                For ii = 0 To 99
                    For jj = ii + 1 To 100
                        If kaiki_y(jj) > kaiki_y(ii) Then
                            tmp = kaiki_y(jj)
                            kaiki_y(jj) = kaiki_y(ii)
                            kaiki_y(ii) = tmp
                            tmp = kaiki_x(jj)
                            kaiki_x(jj) = kaiki_x(ii)
                            kaiki_x(ii) = tmp
                        End If
                    Next
                Next
                For ii = 20 To 80
                    sum_x = kaiki_x(ii) + sum_x
                    sum_y = kaiki_y(ii) + sum_y
                    sum_xx = kaiki_x(ii) * kaiki_x(ii) + sum_xx
                    sum_yy = kaiki_y(ii) * kaiki_y(ii) + sum_yy
                    sum_xy = sum_xy + kaiki_x(ii) * kaiki_y(ii)
                Next
                sum_x = sum_x / 61
                sum_y = sum_y / 61
                sum_xx = sum_xx / 61
                sum_yy = sum_yy / 61
                sum_xy = sum_xy / 61
                intercept = (sum_xx * sum_y - sum_x * sum_xy) / (sum_xx - sum_x * sum_x)
                slope = (sum_xy - sum_x * sum_y) / (sum_xx - sum_x * sum_x)
                aa(4) = slope
                bb(4) = intercept
        End Select
    End Sub

    ''' <summary>
    ''' The sheet counts as upright when the first four cells of row hyou_tate_su read marked,
    ''' blank, marked, marked. Because And does not short-circuit, all four cells are checked and
    ''' outlined each time.
    ''' </summary>
    Private Function seichi_hantei() As Boolean
        If cell_chk(1, hyou_tate_su, True) = -1 And cell_chk(2, hyou_tate_su, True) = 0 And cell_chk(3, hyou_tate_su, True) = -1 And cell_chk(4, hyou_tate_su, True) = -1 Then
            seichi_flg = True
        Else
            seichi_flg = False
        End If
        Return seichi_flg
    End Function

    ''' <summary>
    ''' Returns -1 when the sampled box of a cell has at least TextBox5 percent dark samples, 0 when
    ''' it has fewer, and -999 while get_angle_flg is False. When mark_flg is set, marked cells are
    ''' outlined in orange.
    ''' </summary>
    Private Function cell_chk(ByVal cell_x As Integer, ByVal cell_y As Integer, ByVal mark_flg As Boolean) As Integer
        Dim x1, y1, x2, y2, th, area_sz, black_cnt, area, px, py, rate, rate2, step_x, step_y, size_rate As Double
        If cell_x = hyou_yoko_su And cell_y = hyou_tate_su Then
            Return -1
        End If
        ' size_rate caps the number of sample steps per axis, clamped to 10 to 30. A text of 60
        ' gives 60/3 + 1 = 21.
        size_rate = Val(CDbl(TextBox7.Text) / 3) + 1
        If size_rate < 10 Then
            size_rate = 10
            TextBox7.Text = "10"
        End If
        If size_rate > 30 Then
            size_rate = 30
            TextBox7.Text = "100"
        End If
        rate = 0.75
        rate2 = 1 - rate
        cell_chk = 0
        If get_angle_flg = False Then
        Else
            area = 1
            If cell_x < hyou_yoko_su / 2 Then
                If cell_y > hyou_tate_su / 2 Then
                    area = 2
                End If
            Else
                If cell_y < hyou_tate_su / 2 Then
                    area = 4
                Else
                    area = 3
                End If
            End If
            Select Case area
                Case 1
                    ' Unlike get_zahyou, area 1 here uses the area-2 steps and subtracts the row
                    ' offset in y.
                    x1 = pos_x(cell_x) + (hyou_tate_su - cell_y) * vvx(2)
                    y1 = corner_y(1) + (cell_x - 1) * uuy(2) - (cell_y - 1) * vvy(2)
                Case 2
                    x1 = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(2)
                    y1 = corner_y(2) + (cell_x - 1) * uuy(2) + (hyou_tate_su - cell_y + 1) * vvy(2)
                Case 4
                    x1 = pos_x(cell_x) - (hyou_tate_su - cell_y + 1) * vvx(4)
                    y1 = corner_y(4) + (hyou_yoko_su - cell_x + 1) * uuy(4) + (cell_y - 1) * vvy(4)
                Case 3
                    x1 = pos_x(cell_x) + (hyou_tate_su - cell_y + 1) * vvx(3)
                    y1 = corner_y(3) + (hyou_yoko_su - cell_x + 1) * uuy(3) + (hyou_tate_su - cell_y + 1) * vvy(3)
            End Select
            ' Samples only the inner half of the cell diagonal, from 0.25 to 0.75, which keeps
            ' border lines out of the count.
            x2 = x1 + rate * (ux + vx)
            y2 = y1 + rate * (uy + vy)
            x1 = x1 + rate2 * (ux + vx)
            y1 = y1 + rate2 * (uy + vy)
            black_cnt = 0
            step_x = 1
            ' Boxes wider than size_rate are sampled at a coarser step; smaller boxes are sampled
            ' at every pixel.
            If x2 - x1 > size_rate Then
                step_x = (x2 - x1) / size_rate
            End If
            step_y = 1
            If y2 - y1 > size_rate Then
                step_y = (y2 - y1) / size_rate
            End If
            x1 = Int(0.5 + x1)
            x2 = Int(0.5 + x2)
            y1 = Int(0.5 + y1)
            y2 = Int(0.5 + y2)
            For px = x1 To x2 Step step_x
                For py = y1 To y2 Step step_y
                    If chk_cell_point(CInt(px), CInt(py)) Then
                        black_cnt = black_cnt + 1
                    End If
                Next
            Next
            th = Val(TextBox5.Text)
            ' The area is the number of steps per axis over the rounded box. For a 20 by 20 box
            ' with size_rate 10, the step is 2, 121 points are sampled, and area_sz is 100, so a
            ' threshold of 50 needs 50 dark samples.
            step_x = (x2 - x1) / step_x
            step_y = (y2 - y1) / step_y
            area_sz = step_x * step_y
            If 100 * black_cnt >= area_sz * th Then
                cell_chk = -1
                If mark_flg Then
                    ' The outline thickness grows with the shrink factor of the picture box, so a
                    ' 2480-pixel image in a 620-pixel box gets 5-pixel lines.
                    di = 1 + Int(bmp.Width / pctSource.Width)
                    For px = x1 - 1 To x2 + 1
                        For py = 1 To di
                            bmp.SetPixel(CInt(px + 1), CInt(y1 + py - 1), Color.Orange)
                            bmp.SetPixel(CInt(px + 1), CInt(y2 + py - 1), Color.Orange)
                        Next
                    Next
                    For px = y1 - 1 To y2 + 1
                        For py = 1 To di
                            bmp.SetPixel(CInt(x2 + py - 1), CInt(px), Color.Orange)
                            bmp.SetPixel(CInt(x1 + py - 1), CInt(px), Color.Orange)
                        Next
                    Next
                End If
            Else
                Return 0
            End If
            Exit Function
        End If
        On Error GoTo 0
        Return -999
    End Function

    ''' <summary>
    ''' Replaces pctSource.Image with a 24bppRgb copy unless it is already in that format, then
    ''' points bmp at it. GDI+ rejects SetPixel and Graphics.FromImage on indexed formats.
    ''' </summary>
    Private Sub index_to_bmp()
        Dim img As Image
        Dim src As Bitmap = CType(pctSource.Image, Bitmap)
        Dim conv_flg As Boolean
        Dim g As Graphics
        Dim fmt As System.Drawing.Imaging.PixelFormat = src.PixelFormat
        conv_flg = True
        If fmt = System.Drawing.Imaging.PixelFormat.Format24bppRgb Then conv_flg = False
        If conv_flg Then
            img = pctSource.Image
            Dim rect As New RectangleF(0, 0, img.Width, img.Height)
            Dim new_bmp As New Bitmap(img.Width, img.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            g = Graphics.FromImage(new_bmp)
            ' Drawing into an explicit rectangle keeps the copy at the source pixel size whatever
            ' its DPI.
            g.DrawImage(img, rect)
            g.Dispose()
            pctSource.Image = new_bmp
            pctSource.Refresh()
        Else
            pctSource.Image = src
        End If
        bmp = CType(pctSource.Image, Bitmap)
    End Sub

    ''' <summary>
    ''' Turns bmp 270 degrees clockwise and clears get_angle_flg, so cells cannot be read until the
    ''' angle is measured again; it always returns False.
    ''' </summary>
    Private Function rotate_() As Boolean
        get_angle_flg = False
        draw_lbl_flg = False
        bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
        pctSource.Image = bmp
        Return False
    End Function

    End Class
