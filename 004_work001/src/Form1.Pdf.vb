Partial Class Form1

    ''' <summary>
    ''' Renders every page of the PDF with poppler's pdftoppm into tmp_out_folder as 1.png to
    ''' N.png, the names work002 gives its pages, and returns N (0 when nothing was rendered).
    ''' </summary>
    Private Function pdf_to_png() As Integer
        Me.Text = "pdf から画像を抽出"
        Dim folder As String = tmp_out_folder.Replace("\"c, IO.Path.DirectorySeparatorChar)
        Dim render As New ProcessStartInfo("pdftoppm", "-png -r 150 """ & source_file & """ """ & IO.Path.Combine(folder, "page") & """")
        render.UseShellExecute = False
        Using p As Process = Process.Start(render)
            p.WaitForExit()
        End Using
        ' pdftoppm numbers the pages page-1.png or page-01.png and so on, by the page count.
        Dim pages = IO.Directory.GetFiles(folder, "page-*.png").OrderBy(Function(f) Val(IO.Path.GetFileNameWithoutExtension(f).Substring(5)))
        Dim n As Integer = 0
        For Each page As String In pages
            n = n + 1
            IO.File.Move(page, IO.Path.Combine(folder, n & ".png"))
            Me.Label2.Text = Str(n) + "枚目"
        Next
        Return n
    End Function
End Class
