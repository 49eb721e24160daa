''' <summary>
''' calvorio.exe run as a user runs it, clicked through with xdotool: the jobs that end the
''' program or need a second one.
''' </summary>
<TestFixture>
Public Class ProcessTests

    <TearDown>
    Public Sub EndLeft()
        EndStarted()
    End Sub

    Private Function StartMain(config As String) As Process
        Dim p As New Process()
        p.StartInfo.FileName = "mono"
        p.StartInfo.Arguments = "calvorio.exe"
        p.StartInfo.WorkingDirectory = Build
        p.StartInfo.UseShellExecute = False
        p.StartInfo.EnvironmentVariables("XDG_CONFIG_HOME") = config
        p.Start()
        Started.Add(p)
        Return p
    End Function

    <Test>
    Public Sub C1_C11_ASecondCopyIsRefused_ExitSavesTheSettings_TheNextStartRestoresThem()
        Dim config As String = NewFolder()
        Dim results As String = Path.Combine(config, "markunresults")
        Dim first As Process = StartMain(config)
        Keys(WaitWindow("ライセンスキー"), "Return")
        ClickIn(WaitWindow("OK"), 5, 5)
        ClickIn(WaitWindow("次回から起動時にこの画面を表示しない"), 5, 5)
        ClickIn(WaitWindow("閉じる"), 5, 5)
        Assert.That(Directory.GetDirectories(results).Length, Iz.EqualTo(1))
        ' The second copy says that it can't run twice, and ends.
        Dim second As Process = StartMain(config)
        ClickIn(WaitWindow("OK"), 5, 5)
        ' The exit code is left alone: Mono at times crashes finalizing the forms after End (255).
        Finish(second, 30)
        Assert.That(Directory.GetDirectories(results).Length, Iz.EqualTo(1), "the second copy made no folder")
        Assert.That(first.HasExited, Iz.False)
        ' 終了, then OK in "プログラムを終了します。"
        ClickIn(WaitWindow("終了"), 5, 5)
        ClickIn(WaitWindow("OK"), 5, 5)
        Finish(first, 30)
        Assert.That(Directory.GetDirectories(results), Iz.Empty, "this run's empty folder")
        Assert.That(File.ReadAllLines(Path.Combine(config, "markuninfo", "markuninfo.txt")), Iz.EqualTo({config & "\markunresults", "True"}))
        ' Started again: the saved "don't show" keeps the settings window away, so the main window
        ' takes the click on 終了 at once.
        Dim again As Process = StartMain(config)
        Keys(WaitWindow("ライセンスキー"), "Return")
        ClickIn(WaitWindow("終了"), 5, 5)
        ClickIn(WaitWindow("OK"), 5, 5)
        Finish(again, 30)
    End Sub

    <Test>
    Public Sub C1_TheSavedPlaceHoldsThisRunsResults()
        Dim config As String = NewFolder()
        Dim place As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(config, "markuninfo"))
        File.WriteAllLines(Path.Combine(config, "markuninfo", "markuninfo.txt"), {place, "False"})
        StartMain(config)
        Keys(WaitWindow("ライセンスキー"), "Return")
        ' Form3 comes after the message "…を保存場所に設定しました。" would have, and nothing answers it.
        WaitWindow("閉じる")
        Dim runs() As String = Directory.GetDirectories(place)
        Assert.That(runs.Length, Iz.EqualTo(1))
        Assert.That(Path.GetFileName(runs(0)), Does.StartWith(Format(Now, "yyyyMMdd_")))
        Assert.That(Directory.Exists(Path.Combine(config, "markunresults")), Iz.False)
    End Sub
End Class
