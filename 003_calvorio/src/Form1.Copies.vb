' The "copy already running" check of calvorio and of the helpers, which link this file.
Partial Class Form1

    ''' <summary>
    ''' Mono names every other process that it runs after itself (mono-sgen), not after the
    ''' program: there a copy of this program is a process whose command line names its file.
    ''' </summary>
    Private Shared Function copy_under_mono() As Boolean
        Dim me_ As Process = Process.GetCurrentProcess
        Dim exe As String = IO.Path.GetFileName(Application.ExecutablePath)
        For Each p As Process In Process.GetProcessesByName(IO.Path.GetFileNameWithoutExtension(me_.MainModule.FileName))
            Try
                If p.Id <> me_.Id AndAlso IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(exe) Then Return True
            Catch ex As Exception
            End Try
        Next
        Return False
    End Function
End Class
