''' <summary>
''' Starts MonitorSOLRIDOR.exe with a one-second timer and a log path, waits up to 20 s for three
''' log lines, then kills it. Each line should hold an OLE Automation date and a tab-separated
''' elapsed time that grows by one second per line.
''' </summary>
Public Class MonitorTests

    ' Starts the monitor as CtrlHecRas.Ejecutar does (own process, /TMR, /LOG, then Kill) and
    ' reads back the elapsed-time lines it wrote.
    <Fact>
    Public Sub MonitorWritesElapsedTimeEveryInterval()
        Dim Log As String = Path.Combine(Path.GetTempPath(), "monitor_" & Guid.NewGuid().ToString("N") & ".log")
        Dim Monitor As Process = Process.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MonitorSOLRIDOR.exe"), "/TMR 1 /LOG " & Chr(34) & Log & Chr(34))
        Dim Limite As DateTime = Now.AddSeconds(20)
        ' Polls every 200 ms. The log may not exist yet when the monitor has just started.
        While (Not File.Exists(Log) OrElse File.ReadAllLines(Log).Length < 3) AndAlso Now < Limite
            Threading.Thread.Sleep(200)
        End While
        Monitor.Kill()
        Monitor.WaitForExit()

        Dim Lineas() As String = File.ReadAllLines(Log)
        File.Delete(Log)
        Assert.True(Lineas.Length >= 3, "lines written: " & Lineas.Length)
        For k As Integer = 0 To 2
            Dim Campos() As String = Lineas(k).Split(ControlChars.Tab)
            Assert.Matches("^\d+\.\d+$", Campos(0))
            ' The timestamp must fall within the last minute, compared as OLE Automation dates.
            Assert.InRange(Double.Parse(Campos(0), Globalization.CultureInfo.InvariantCulture), Now.AddMinutes(-1).ToOADate(), Now.ToOADate())
            ' Line k shows k+1 seconds: "0:00:01" to "0:00:03".
            Assert.Equal("0:00:0" & (k + 1), Campos(1))
        Next
    End Sub

End Class
