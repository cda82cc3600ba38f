''' <summary>
''' Runs WindowsApplication1.exe as its own process, as a user would, then waits on the files it
''' writes. Answers to its windows are sent as keystrokes through xdotool, with Teclea and directly.
''' Each wait has a time limit, and the process is killed afterwards so no program stays open.
''' </summary>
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
        ' The third line names the result; the log LogCom.log is expected in that result's folder.
        File.WriteAllLines(Proyecto, {"", "", Resultado, "14", "North", "WGS84", "40", "30", "Detallada", "Hidrometrico", "5", ""})
        Dim Programa As Process = Process.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication1.exe"), "/PR """ & Proyecto & """")
        Dim Log As String = Path.Combine(Carpeta, "LogCom.log")
        Dim Limite As DateTime = Now.AddSeconds(60)
        While Not File.Exists(Log) AndAlso Now < Limite
            Threading.Thread.Sleep(200)
        End While
        Assert.Contains("INICIO DE LA APLICACIÓN", File.ReadAllText(Log))

        ' Alt+F then X chooses File > Exit. Termino tells whether the program ended within the
        ' wait.
        Dim Termino As Boolean = Teclea("IT-Inund", "alt+f sleep 1 key x", Function() Programa.HasExited)
        If Not Termino Then Programa.Kill()
        Assert.True(Termino)
        Directory.Delete(Carpeta, True)
    End Sub

    ' /PR /ESCINI /ESCFIN /RUN with a hydrometric project: the coefficient-of-variation box is the
    ' only question (Enter keeps 0.4); the result and the log are written beside each other.
    <Fact>
    Public Sub CommandLineRunWritesTheResultAndTheLog()
        PreparaDominio()
        Dim Prj As String = CopiaProyecto("Permanente")
        Dim Carpeta As String = Path.GetDirectoryName(Prj)
        Dim Resultado As String = Path.Combine(Carpeta, "Resultado.ame")
        Dim Proyecto As String = Path.Combine(Carpeta, "Proyecto.dat")
        ' Hydrometric method, with the two values its boxes save: 2 scenarios and the rating
        ' curve.
        File.WriteAllLines(Proyecto, {Prj, "", Resultado, "14", "North", "WGS84", "40", "30", "Detallada", "Hidrometrico", "2", CurvaDeGastos()})
        Dim Programa As Process = Process.Start(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication1.exe"), "/PR """ & Proyecto & """ /ESCINI 1 /ESCFIN 2 /RUN")
        ' Waits for the coefficient-of-variation window, focuses it and presses Return to keep
        ' 0.4, for at most 60 s.
        Process.Start("xdotool", "search --sync --name ""Coefficient of variation"" windowfocus --sync sleep 1 key Return").WaitForExit(60000)
        Dim Log As String = Path.Combine(Carpeta, "LogCom.log")
        Dim Limite As DateTime = Now.AddSeconds(60)
        ' The run is over for this test once the log records the result file.
        While Not (File.Exists(Log) AndAlso File.ReadAllText(Log).Contains("ARCHIVO RESULTADO")) AndAlso Now < Limite
            Threading.Thread.Sleep(500)
        End While
        Programa.Kill()
        Dim Texto As String = File.ReadAllText(Log)
        Assert.Contains("[" & WindowsApplication1.My.Resources.processOK & "][0]", Texto)
        Assert.Contains("ARCHIVO RESULTADO: " & Resultado, Texto)
        Dim Ame As New AMENormal
        Assert.True(Ame.OpenRead(Resultado))
        ' /ESCINI 1 /ESCFIN 2 gives scenarios 1 and 2, so the result holds two.
        Assert.Equal(2, Ame.NumScenarios)
        Ame.Close()
    End Sub

    ' Help > Help contents hands the viewer named in MONO_HELP_VIEWER the help file shipped in Ayuda beside the program.
    <Fact>
    Public Sub HelpOpensTheShippedHelpFile()
        Dim Registro As String = Temporal(".txt")
        Dim Visor As String = Temporal(".sh")
        File.WriteAllText(Visor, "#!/bin/sh" & vbLf & "echo ""$1"" > " & Registro & vbLf)
        Process.Start("chmod", "+x " & Visor).WaitForExit()
        ' UseShellExecute must be False for EnvironmentVariables to reach the child process.
        Dim Inicio As New ProcessStartInfo(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WindowsApplication1.exe")) With {.UseShellExecute = False}
        Inicio.EnvironmentVariables("MONO_HELP_VIEWER") = Visor
        Dim Programa As Process = Process.Start(Inicio)
        ' Alt+H then H chooses Help contents. The wait ends when Registro exists.
        Teclea("IT-Inund.*[|]", "alt+h sleep 1 key h", Function() File.Exists(Registro))
        Programa.Kill()
        Dim Ayuda As String = File.ReadAllText(Registro).Trim()
        Assert.Equal(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Ayuda", "Ayuda_IT-Inundacion.chm"), Ayuda)
        Assert.True(File.Exists(Ayuda))
    End Sub

End Class
