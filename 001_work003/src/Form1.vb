' Extracts the image entries of a zip archive named on the command line into a work folder, and
' lists each extracted path in dest_files.txt there. Form1_Shown parses the arguments, empties the
' folder and calls get_png, which fills ListBox1 and the list file. In one mode the form then
' closes with the image count as exit code. In the other, the user previews images and either
' picks one, whose path replaces the list, or cancels. The loop and buttons share cancel_flg and
' VB file number 1.
Imports System.IO
Imports System.IO.Compression

Public Class Form1
    Private source_file As String
    ''' <summary>
    ''' True when the third argument is anything but "false"; it switches the form to the preview
    ''' mode that waits for a choice.
    ''' </summary>
    Private seikai_or_not As Boolean = False
    ''' <summary>
    ''' Set by the stop, pick and cancel buttons; the extraction loop checks it before each entry,
    ''' and Button5 clears it.
    ''' </summary>
    Private cancel_flg As Boolean = False
    ''' <summary>
    ''' Only a default: Form1_Shown replaces it with the fourth command-line argument before any
    ''' extraction.
    ''' </summary>
    Private tmp_out_folder As String = System.IO.Directory.GetCurrentDirectory & "\workspace"

    ''' <summary>
    ''' Deletes only the files directly inside the folder, not subfolders. Any failure, such as a
    ''' missing folder, returns False, possibly after some files are already gone; the caller
    ''' ignores the result.
    ''' </summary>
    Public Function DeleteFiles(ByVal astrDesFolderName As String) As Boolean

        Dim blnResult As Boolean = False

        Try
            Dim strDesFile As String
            Dim strFiles As String()

            'ファイルの削除
            strFiles = IO.Directory.GetFiles(astrDesFolderName)
            For Each strDesFile In strFiles
                IO.File.Delete(strDesFile)
            Next

            blnResult = True

        Catch ex As Exception

        End Try

        Return blnResult

    End Function
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim prsAry() As Diagnostics.Process =
        Diagnostics.Process.GetProcessesByName(
            Diagnostics.Process.GetCurrentProcess.ProcessName)
        ' UBound > 0 means at least two processes with this name exist, so a second instance
        ' closes with exit code 0 without touching the folder.
        If UBound(prsAry) > 0 Or copy_under_mono() Then
            System.Environment.ExitCode = 0
            Me.Close()
            Exit Sub
        End If
        Me.Width = 300
        Me.Height = 80

        ' The whole command line, program part included, is split on commas:
        ' "prog.exe,a.zip,true,C:\w" gives the four pieces needed. A path containing a comma
        ' changes the count and ends the program.
        Dim cmds() As String = System.Environment.CommandLine.Split(",")
        If cmds.Length <> 4 Then
            System.Environment.ExitCode = 0
            Me.Close()
            End
        End If
        source_file = cmds(1).Trim
        tmp_out_folder = cmds(3)
        If cmds(2).Trim.ToLower = "false" Then
            seikai_or_not = False
        Else
            seikai_or_not = True
        End If

        DeleteFiles(tmp_out_folder)
        Call get_png()
    End Sub

    Private Sub get_png()
        Dim tgt_file As String
        Dim i_dest As String = tmp_out_folder & "\"
        Dim myEntry As ZipArchiveEntry
        Dim im_cnt As Integer = 0
        ' OpenMode.Output truncates, so each run, including a restart from Button5, rewrites the
        ' list from scratch.
        Dim out_file As String = tmp_out_folder & "\dest_files.txt"

        FileOpen(1, out_file, OpenMode.Output)
        ListBox1.Items.Clear()

        If seikai_or_not Then
            Me.Width = 996
            Me.Height = 633
            Panel1.Show()
        End If

        ' An archive that can't be opened or read ends the extraction like an empty one.
        On Error GoTo zip_end
        Using archive As ZipArchive = ZipFile.OpenRead(source_file)
            For Each entry As ZipArchiveEntry In archive.Entries
                If cancel_flg Then
                    Exit For
                End If
                If Len(entry.Name) > 0 Then
                    ' Takes the last four characters (the whole name when shorter), which is why
                    ' "jpeg" and "tiff" appear without a dot.
                    Dim extension As String = entry.Name.Substring(Math.Max(0, Len(entry.Name) - 4)).ToLower.Trim
                    ' 画像ファイル以外は解凍しない
                    If extension <> ".jpg" And extension <> "jpeg" And extension <> ".png" And
                            extension <> ".tif" And extension <> "tiff" And extension <> ".gif" And extension <> ".bmp" Then
                        Continue For
                    End If
                    ' Flattens the archive path into one name, e.g. "img/a.png" becomes
                    ' "img-a.png". Entries that flatten to the same name are both listed, but the
                    ' later one overwrites the file.
                    tgt_file = (entry.FullName).Replace("/", "-")
                    Dim destPath As String = Path.GetFullPath(i_dest & tgt_file)
                    ' Entries whose resolved path lands outside the work folder are neither listed
                    ' nor extracted.
                    If Not destPath.StartsWith(Path.GetFullPath(i_dest), StringComparison.OrdinalIgnoreCase) Then
                        Continue For
                    End If
                    ListBox1.Items.Add(tgt_file)
                    ' Print adds no line break, hence the explicit vbCrLf, giving one path per
                    ' line.
                    Print(1, i_dest & tgt_file & vbCrLf)
                    Dim zipName As String = entry.FullName
                    myEntry = archive.GetEntry(zipName)

                    If myEntry Is Nothing Then
                        Continue For
                    Else
                        myEntry.ExtractToFile(destPath, True)
                    End If
                    im_cnt += 1
                    Label2.Text = im_cnt
                End If
                ' Lets the buttons run between entries, which is how they can set cancel_flg
                ' mid-loop.
                Windows.Forms.Application.DoEvents()
            Next
        End Using

zip_end:
        FileClose()
        ' 決定 or キャンセル closed the window while the loop ran: the program ends here, with the
        ' exit code they set (under Mono, a window closed inside DoEvents leaves its loop running).
        If Me.IsDisposed Then Environment.Exit(Environment.ExitCode)
        On Error Resume Next
        ' With nothing extracted the list file is removed rather than left empty.
        If ListBox1.Items.Count = 0 Then
            IO.File.Delete(out_file)
            MsgBox("抽出した画像はありません。")
        End If
        If Not seikai_or_not Then
            System.Environment.ExitCode = ListBox1.Items.Count
            Me.Close()
        End If
    End Sub
    Public Shared Function CreateImage(ByVal filename As String) As System.Drawing.Image
        ' The image reads its stream for as long as it lives, so the stream stays open: a
        ' MemoryStream of the file's bytes, which holds no file.
        Dim fs As New System.IO.MemoryStream(System.IO.File.ReadAllBytes(filename))
        Dim img As System.Drawing.Image = System.Drawing.Image.FromStream(fs)
        Return img
    End Function

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListBox1.SelectedIndexChanged
        Dim tgt_file As String = ListBox1.SelectedItem.Trim.Replace("\", "-")
        ' The old image is disposed first, so its bytes are released before the next one loads.
        If Me.PictureBox1.Image IsNot Nothing Then Me.PictureBox1.Image.Dispose()
        Me.PictureBox1.Image = CreateImage(tmp_out_folder & "\" & tgt_file)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim out_file As String = tmp_out_folder & "\dest_files.txt"
        ' With no image chosen there is nothing to hand back yet.
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        ' A running extraction stops at its next entry, before it writes to the list again.
        cancel_flg = True

        FileClose()
        ' 選択したファイルを書き込む
        FileOpen(1, out_file, OpenMode.Output)
        ' The list file now holds just this one path.
        Print(1, tmp_out_folder + "\" + ListBox1.SelectedItem)
        FileClose(1)
        ' 1-based, so exit code 0 stays free for cancel; the first item gives 1.
        System.Environment.ExitCode = ListBox1.SelectedIndex + 1
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        If MsgBox("作業をキャンセルしますか？" & vbCrLf & vbCrLf &
                  "「はい」をクリックすると抽出した画像を破棄して、マーくんのメニューに戻ります。" & vbCrLf &
                  "「いいえ」で継続します。", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Dim out_file As String = tmp_out_folder & "\dest_files.txt"
            cancel_flg = True

            FileClose()
            FileOpen(1, out_file, OpenMode.Output)
            ' A fixed marker replaces the list, so the caller can tell a cancel from a choice.
            Print(1, "9999999999")
            FileClose(1)
            System.Environment.ExitCode = 0
            Me.Close()
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        cancel_flg = True
        Me.Button3.Enabled = False
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        cancel_flg = False
        Me.Button3.Enabled = True
        ' Runs the extraction again from the first entry. Files already in the folder are
        ' overwritten, not removed.
        get_png()
    End Sub
End Class
