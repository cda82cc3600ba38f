Public Class ProgramaTests

    ' The program as the user starts it: /PR loads the project, whose log starts beside the result,
    ' and File > Exit, chosen with the keyboard, ends it.
    <Fact>
    Public Sub StartsWithAProjectAndEndsFromTheMenu()
        Dim Carpeta As String = Temporal("")
        Directory.CreateDirectory(Carpeta)
        Dim Resultado As String = Path.Combine(Carpeta, "Resultado.ame")
        File.WriteAllText(Resultado, "")
        Dim Proyecto As String = Path.Combine(Carpeta, "Proyecto.dat")
        File.WriteAllLines(Proyecto, {"", "", Resultado, "14", "North", "WGS84", "40", "30", "Detallada", "Hidrometrico", "5", ""})
        Dim Programa As Process = Process.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication1.exe"), "/PR """ & Proyecto & """")
        Dim Log As String = Path.Combine(Carpeta, "LogCom.log")
        Dim Limite As DateTime = Now.AddSeconds(60)
        While Not File.Exists(Log) AndAlso Now < Limite
            Threading.Thread.Sleep(200)
        End While
        Assert.Contains("INICIO DE LA APLICACIÓN", File.ReadAllText(Log))

        Process.Start("xdotool", "search --sync --name ""IT-Inund"" windowfocus --sync sleep 1 key alt+f sleep 1 key x").WaitForExit(30000)
        Dim Termino As Boolean = Programa.WaitForExit(30000)
        If Not Termino Then Programa.Kill()
        Assert.True(Termino)
        Directory.Delete(Carpeta, True)
    End Sub

End Class
