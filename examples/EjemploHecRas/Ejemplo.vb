''' <summary>
''' Example of the CtrlHecRas library: it opens a HEC-RAS project (by default the sample steady
''' project copied beside the program), writes two flow profiles, runs the steady flow and writes
''' the depth and velocity grids of each profile to an .ame file, then prints what the file holds.
''' Arguments, both optional: the project (.prj) and the result (.ame).
''' </summary>
Module Ejemplo

    Sub Main(ByVal Args() As String)
        Dim Proyecto As String = If(Args.Length > 0, Path.GetFullPath(Args(0)), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Datos", "Permanente", "Ejemplo.prj"))
        Dim Resultado As String = If(Args.Length > 1, Path.GetFullPath(Args(1)), Path.Combine(Path.GetDirectoryName(Proyecto), "Resultado.ame"))

        Dim Hec As New CtrlHecRas
        Dim Errores As ArrayList = Hec.Inicializa(Proyecto, 40, 30, "WGS84", "North", 14, "Hidrometrico", 0)
        If Errores.Count = 0 Then
            Dim Escenarios(2) As DatosEscenario
            Escenarios(1) = New DatosEscenario With {.Nombre = "Q 50", .Frec = 0.1, .Gasto = 50}
            Escenarios(2) = New DatosEscenario With {.Nombre = "Q 250", .Frec = 0.01, .Gasto = 250}
            Hec.ArmaArchivoPerfiles(Escenarios)

            Dim Md As New MetaDatosCAPRA With {.Title = "Example flood from the sample HEC-RAS project"}
            Md.NumInt = 2
            Md.mvarIntensidades = {New Intensidad With {.id = 1, .Descripcion = "Flood depth", .Unidades = "m"},
                                   New Intensidad With {.id = 2, .Descripcion = "Flow mean velocity", .Unidades = "m/s"}}
            Errores = Hec.EjecutarSteadyFlow(Md, Resultado, Path.Combine(Path.GetDirectoryName(Resultado), "LogCom.log"))
        End If
        Hec.CerrarHECRAS()

        For Each Mensaje As Object In Errores
            Console.WriteLine(Mensaje)
        Next
        If Errores.Count = 0 Then
            Dim Ame As New AMENormal
            Ame.OpenRead(Resultado)
            For i As Integer = 1 To Ame.NumScenarios
                Dim Tirante As WELTEZO.FileTypes.ModGRN = Ame.GetIntensityGRN(i, 1, 1)
                Dim Velocidad As WELTEZO.FileTypes.ModGRN = Ame.GetIntensityGRN(i, 2, 1)
                Dim Mojadas As Integer = 0
                For x As Integer = 1 To Tirante.Nx
                    For y As Integer = 1 To Tirante.Ny
                        If Tirante.GetZ(x, y) > 0 Then Mojadas += 1
                    Next
                Next
                Console.WriteLine("{0}: frequency {1}, {2} wet cells of {3}, depth up to {4:0.00} m, velocity up to {5:0.00} m/s",
                                  Ame.ScenarioName(i), Ame.Frequency(i), Mojadas, Tirante.Nx * Tirante.Ny, Tirante.Zhi, Velocidad.Zhi)
            Next
            Ame.Close()
            Console.WriteLine("Written: " & Resultado)
        End If
        Environment.ExitCode = Errores.Count
    End Sub

End Module
