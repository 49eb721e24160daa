Imports System.IO
Imports System.Text

Partial Friend Class Form1
    Inherits System.Windows.Forms.Form

    Private Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer,
    ByVal hWndInsertAfter As Integer, ByVal X As Integer,
    ByVal Y As Integer, ByVal cx As Integer,
    ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ' chk_pass: the list index left as a name, and the checksum weights (1 to 6) with the base of
    ' the two targets (7). No six-digit input reaches either target: the largest sum, 9 * 21 = 189,
    ' stays under 200 and 240.
    Private Const CodeIndex As Integer = 255
    Private ReadOnly CodeValue() As Integer = {0, 1, 2, 3, 4, 5, 6, 200}

    Private tit As String
    Private groupe_count As Integer
    Private haiten_ok As Boolean
    Private kekka_su As Integer
    Private groupe_cng As Boolean
    Private grid_flg As Boolean
    Private id_keta As Integer = 5
    Private seikai_saikadan_mark_or_not() As Boolean
    Private seikai_saikadan_no_ue_hidarihasi As Boolean
    Private dj As Double
    Private chk_flg As Boolean
    Private paper_size_index As Integer
    Private multi_file_names() As String

    ''' <summary>
    ''' The first line of an answer data file written by set_groupe_data.
    ''' </summary>
    Private Const seikai_data_mark As String = "[正解データ]"

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        tit = Me.Text
    End Sub

    ''' <summary>
    ''' Deletes only the files directly in the folder, not subfolders or the folder itself. Any
    ''' error returns False, possibly after some files are already gone.
    ''' </summary>
    Public Function DeleteFiles(ByVal astrDesFolderName As String) As Boolean
        Dim blnRtn As Boolean = False
        Try
            For Each strFile As String In System.IO.Directory.GetFiles(astrDesFolderName)
                System.IO.File.Delete(strFile)
            Next
            blnRtn = True
        Catch ex As Exception

        End Try
        Return blnRtn
    End Function

    Public Shared Function CreateImage(ByVal filename As String) As System.Drawing.Image
        ' The image reads its stream for as long as it lives, so the stream stays open: a
        ' MemoryStream of the file's bytes, which holds no file.
        Dim fs As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filename))
        Dim img As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
        Return img
    End Function

    ''' <summary>
    ''' The licence log that Form1_Shown reads: eight lines, the eighth "[認証番号]" and the key.
    ''' </summary>
    Private Sub Set_infofile(ByVal key As String)
        Dim lines() As String = {"[マークシート採点]", "[日時]" & Format(Now, "yyyy/MM/dd HH:mm:ss"),
            "[ユーザー]" & Environment.UserName, "[コンピューター]" & Environment.MachineName,
            "[作業フォルダー]" & CurDir(), "[情報フォルダー]" & doc_folder & "\markuninfo",
            "[保存場所]" & Form3.TextBox2.Text, "[認証番号]" & key}
        File.WriteAllLines(def_drv & "\markuninfo\markunlog.txt", lines, Encoding.Default)
    End Sub

    ''' <summary>
    ''' Saves what the next start restores: the saving place, then whether Form3 stays hidden.
    ''' </summary>
    Private Sub markuninfo_file_set()
        Dim saving As String = RTrim(LTrim(Form3.TextBox2.Text))
        If saving = "" Then saving = "未設定"
        File.WriteAllLines(doc_folder & "\markuninfo\markuninfo.txt", {saving, CStr(Form3.CheckBox2.Checked)}, Encoding.Default)
    End Sub

    Private Sub folder_set()
        Directory.CreateDirectory(doc_folder & "\markuninfo\workspace")
        If Not File.Exists(doc_folder & "\markuninfo\markuninfo.txt") Then markuninfo_file_set()
        Dim lines() As String = File.ReadAllLines(doc_folder & "\markuninfo\markuninfo.txt", Encoding.Default)
        If lines.Length > 0 Then Form3.TextBox2.Text = lines(0)
        If lines.Length > 1 Then CheckBox2.Checked = (lines(1) = "True")
    End Sub

    ''' <summary>
    ''' Puts the reading state back to its start: nothing read, nothing to register or grade.
    ''' </summary>
    Private Sub Set_ini()
        unmarked_char = "0"
        read_end = False
        get_angle_flg = False
        border_count = 0
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ListBox9.Items.Clear()
        LinkLabel13.Enabled = False
        LinkLabel5.Enabled = False
        LinkLabel15.Enabled = False
        ProgressBar1.Value = 0
    End Sub

    ''' <summary>
    ''' This run's results folder: the saving place and the start time, e.g. "...\20261215_093000".
    ''' </summary>
    Private Sub make_saving_folder()
        Dim dir As String = RTrim(LTrim(Form3.TextBox2.Text)) & "\" & Format(Now, "yyyyMMdd_HHmmss")
        Do While Directory.Exists(dir)
            dir = dir & "_"
        Loop
        Directory.CreateDirectory(dir)
        Form3.Label1.Text = dir
    End Sub

    Private Sub del_result_dir()
        If IsEmptyDirectory(Form3.Label1.Text) Then Directory.Delete(Form3.Label1.Text)
    End Sub

    ''' <summary>
    ''' True locks the menu while a sheet is read or graded; False gives it back.
    ''' </summary>
    Private Sub disp_seikai_set(ByVal flg As Boolean)
        TabControl1.Enabled = Not flg
    End Sub

    Private Sub load_seikai()
        If dlgOpen.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim fn As String = dlgOpen.FileName
        Dim kind As String = ""
        Select Case Path.GetExtension(fn).ToLower
            Case ".tif", ".tiff"
                kind = "tiff"
            Case ".zip"
                kind = "zip"
            Case ".pdf"
                kind = "pdf"
        End Select
        ' The helper's window lets the user pick the one page that holds the model answers.
        If kind <> "" Then
            If multiimage_to_img(fn, True, kind) < 1 Then Exit Sub
            fn = multi_file_names(1)
        End If
        seikaifilenam = fn
        pctSource.Image = CreateImage(seikaifilenam)
        Call index_to_bmp()
        Call get_def_black()
    End Sub

    ''' <summary>
    ''' Readies the loaded model sheet for reading: nothing of an earlier reading is kept.
    ''' </summary>
    Private Sub set_seikai_id()
        read_end = False
        get_angle_flg = False
        Button1.Enabled = True
    End Sub

    Private Sub all_clear()
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ListBox9.Items.Clear()
        cler_groupe()
    End Sub

    Private Sub cler_groupe()
        Array.Clear(groupe, 0, groupe.Length)
        Array.Clear(bekkai_ari, 0, bekkai_ari.Length)
        groupe_count = 0
        jouken_kosu = 0
        haiten_ok = False
    End Sub

    ''' <summary>
    ''' Registers a group of 1 point for each answer row that holds a mark, enables grading and
    ''' saves the answer data to "(正解データ)NAME.txt" in the results folder: the mark line, the
    ''' paper type, border_count, a "start,end" line per block, the model sheet's path, then the
    ''' rows of ListBox1.
    ''' </summary>
    Private Sub set_groupe_data()
        cler_groupe()
        set_groupe_default()
        If Form5.DataGridView1.Rows.Count > 1 Then groupe_cng = True
        Dim lines As New List(Of String) From {seikai_data_mark, CStr(paper_size_index), CStr(border_count)}
        For b As Integer = 1 To border_count
            lines.Add(border_x(b, 1) & "," & border_x(b, 2))
        Next
        lines.Add(seikaifilenam)
        For Each row As Object In ListBox1.Items
            lines.Add(CStr(row))
        Next
        File.WriteAllLines(Form3.Label1.Text & "\(正解データ)" & Path.GetFileNameWithoutExtension(seikaifilenam) & ".txt", lines, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The user picks a file that set_groupe_data wrote. False on Cancel or on any other file.
    ''' </summary>
    Private Function read_seikai_data_file() As Boolean
        dlgOpen.Multiselect = False
        dlgOpen.Filter = "正解データ(*.txt)|*.txt"
        dlgOpen.FileName = ""
        dlgOpen.Title = "保存した正解データのファイルを指定してください。"
        If dlgOpen.ShowDialog() <> DialogResult.OK Then Return False
        Dim lines() As String = File.ReadAllLines(dlgOpen.FileName, Encoding.UTF8)
        If lines.Length < 4 OrElse lines(0) <> seikai_data_mark Then
            MsgBox("正解データのファイルではありません。")
            Return False
        End If
        ' paper_size_index is set first, so the paper type changes without asking.
        paper_size_index = Val(lines(1))
        ComboBox2.SelectedIndex = paper_size_index
        border_count = Val(lines(2))
        For b As Integer = 1 To border_count
            Dim cols() As String = lines(2 + b).Split(","c)
            border_x(b, 1) = Val(cols(0))
            border_x(b, 2) = Val(cols(1))
        Next
        seikaifilenam = lines(3 + border_count)
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ListBox9.Items.Clear()
        For i As Integer = 4 + border_count To lines.Length - 1
            ListBox1.Items.Add(lines(i))
            ListBox2.Items.Add(lines(i))
            ListBox9.Items.Add(lines(i))
        Next
        read_end = True
        Return True
    End Function

    ''' <summary>
    ''' The student number: columns 1 to id_keta, rows 3 to 12 for the digits 0 to 9. A column
    ''' without exactly one mark gives "*".
    ''' </summary>
    Private Function get_id() As String
        Dim id As String = ""
        For col As Integer = 1 To id_keta
            Dim digit As String = "*"
            Dim marks As Integer = 0
            For row As Integer = 3 To 12
                If cell_chk(col, row, False) = -1 Then
                    marks = marks + 1
                    digit = CStr(row - 3)
                End If
            Next
            If marks <> 1 Then digit = "*"
            id = id & digit
        Next
        Return id
    End Function

    Private Sub LinkLabel13_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel13.LinkClicked
        set_groupe_data()
    End Sub

    Private Sub LinkLabel5_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel5.LinkClicked
        read_seikai()
        Me.Enabled = True
    End Sub

    Private Sub LinkLabel15_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel15.LinkClicked
        saiten_2(True)
        Form5.Show()
    End Sub

    Private Sub LinkLabel8_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel8.LinkClicked
        ListBox3.Visible = True
    End Sub

    Private Sub LinkLabel4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        end_()
    End Sub

    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        tyudan_flg = True
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        paper_chosen(ComboBox1.SelectedIndex)
    End Sub

    ''' <summary>
    ''' A user's choice in ComboBox1 or Form3.ComboBox3 goes to ComboBox2; a change that
    ''' ComboBox2's handler made is skipped.
    ''' </summary>
    Friend Sub paper_chosen(ByVal index As Integer)
        If cmbo_path Then
            cmbo_path = False
            Exit Sub
        End If
        ComboBox2.SelectedIndex = index
        cmbo_path = False
    End Sub
End Class
