''' <summary>
''' Renders each frame of a multi-page image into numbered PNG files in a working folder and reports
''' them to the calling process. The comma-split command line supplies the source file, a selection
''' flag and that folder. Once the frames are extracted, add_list writes dest_files.txt listing
''' every page. It then either exits at once with the page count as exit code, or shows the pages so
''' the user can pick one. The pick is reported by Button2 through the same file and the exit code,
''' and a cancel by Button4.
''' </summary>
Public Class Form1
    Dim source_file As String

    Dim seikai_or_not As Boolean = False
    Private tmp_out_folder As String

    ''' <summary>
    ''' Deletes only the files directly in the folder, not its subfolders. It stops at the first
    ''' failure and returns False, and the caller ignores the result.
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
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' When only this process runs, the array has one entry and UBound is 0, so a value above 0
        ' means another instance is already running.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Or copy_under_mono() Then
            Environment.ExitCode = 0
            Me.Close()
            Exit Sub
        End If
        Me.Width = 300
        Me.Height = 80
        ' The command line still holds the program path, so three comma-separated values give four
        ' pieces. For example, "app.exe,a.tif,true,C:\w" gives args(1)="a.tif" and args(3)="C:\w".
        Dim args As String() = Environment.CommandLine.Split(","c)
        If args.Length <> 4 Then
            Environment.ExitCode = 0
            Me.Close()
            Exit Sub
        End If
        source_file = args(1).Trim()
        tmp_out_folder = args(3)
        ' Any value other than "false", case-insensitive, turns on the page-selection view.
        If args(2).Trim().ToLower() = "false" Then
            seikai_or_not = False
        Else
            seikai_or_not = True
        End If
        DeleteFiles(tmp_out_folder)

        get_png()

    End Sub
    Private Sub get_png()
        Me.ListBox1.Items.Clear()
        Me.Button1.Enabled = False
#If PDF Then
        ' work001, built from these files: poppler's pdftoppm renders the pages.
        add_list(pdf_to_png())
#Else
        Dim img As Image = Image.FromFile(source_file)
        ' 総ページ数の取得
        Dim dim1 As New System.Drawing.Imaging.FrameDimension(img.FrameDimensionsList(0))
        Dim maxPage As Integer = img.GetFrameCount(dim1)

        Dim pno As Integer
        Dim c As Integer = 0
        For pno = 0 To maxPage - 1
            '画像の枚数を選択
            img.SelectActiveFrame(dim1, pno)
            ' Str returns a leading space for positive numbers, so Str(3).Trim gives "3.png". The
            ' backslash is swapped for the platform separator only in the saved path.
            img.Save((tmp_out_folder + "\" + Str(pno + 1).Trim + ".png").Replace("\"c, IO.Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Png)
            Me.ListBox1.Items.Add(tmp_out_folder + "\" + Str(pno + 1).Trim + ".png")
            Me.Label2.Text = Str(pno + 1) + "枚目/" + Str(maxPage).Trim
            ' Lets the label repaint during a long extraction.
            Application.DoEvents()
        Next
        '画像の破棄
        img.Dispose()
        add_list(maxPage)
#End If

    End Sub
    ''' <summary>
    ''' The caller owns the returned image and must dispose it, as the list handler does before
    ''' loading the next page.
    ''' </summary>
    Public Shared Function CreateImage(ByVal filename As String) As _
        System.Drawing.Image

        ' The image reads its stream for as long as it lives, so the stream stays open: a
        ' MemoryStream of the file's bytes, which holds no file.
        Dim fs As New System.IO.MemoryStream( _
          System.IO.File.ReadAllBytes(filename))


        Dim img As System.Drawing.Image = _
          System.Drawing.Image.FromStream(fs)


        Return img
    End Function


    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        ' The selected index plus one gives the file name, so the list order must match the page
        ' numbers. The page shown before is released.
        If Me.PictureBox1.Image IsNot Nothing Then Me.PictureBox1.Image.Dispose()
        Me.PictureBox1.Image = CreateImage(tmp_out_folder + "\" + Str(Me.ListBox1.SelectedIndex + 1).Trim + ".png")

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim dest_files As String = tmp_out_folder + "\" + "dest_files.txt"

        ' FileClose with no argument closes every FileOpen file, so number 1 is free to reuse.
        FileClose()
        FileOpen(1, dest_files, OpenMode.Output)
        ' add_list filled the list with bare names such as "2.png", so this writes the full path
        ' of the chosen page.
        Print(1, tmp_out_folder + "\" + Me.ListBox1.SelectedItem)
        FileClose(1)
        Environment.ExitCode = Me.ListBox1.SelectedIndex + 1
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If MsgBox("作業をキャンセルしますか？" + vbCrLf + vbCrLf +
               "「はい」をクリックすると抽出した画像を破棄して、" +
               "マーくんのメニューに戻ります。" + vbCrLf +
               "「いいえ」で継続します。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Dim dest_files As String = tmp_out_folder + "\" + "dest_files.txt"

            FileClose()
            FileOpen(1, dest_files, OpenMode.Output)
            ' This marker is written in place of a path to signal a cancel.
            Print(1, "9999999999")
            FileClose(1)
            Environment.ExitCode = 0
            Me.Close()

        End If
    End Sub
    Private Sub add_list(ByVal page_su As Integer)
        FileClose()
        ' Close does not leave the method, so a single page still gets its list written and then
        ' closes at the check further down.
        If page_su = 1 Then
            Environment.ExitCode = 1
            Me.Close()
        End If

        If page_su > 0 Then
            Dim dest_files As String = tmp_out_folder + "\" + "dest_files.txt"
            FileOpen(1, dest_files, OpenMode.Output)
            Me.ListBox1.Items.Clear()
            For i As Integer = 1 To page_su
                Me.ListBox1.Items.Add(Str(i).Trim + ".png")
                Print(1, tmp_out_folder + "\" + Str(i).Trim + ".png" + vbCrLf)
            Next i
            FileClose()
            If seikai_or_not = False Or page_su = 1 Then
                Environment.ExitCode = page_su
                Me.Close()
                Exit Sub
            End If
            Me.Width = 850
            Me.Height = 620
            Me.Panel1.Show()
            ' Setting the index raises SelectedIndexChanged, which loads page 1 into the picture
            ' box.
            Me.ListBox1.SelectedIndex = 0
        Else
            ' Reached when the image had no frames.
            MsgBox("抽出した画像はありません。")
            Environment.ExitCode = 0
            Me.Close()
        End If

    End Sub
End Class
