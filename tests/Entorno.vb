''' <summary>
''' Set-up shared by the tests that run CtrlHecRas: fresh copies of the sample HEC-RAS projects, and
''' the test domain's base folder, from which CtrlHecRas starts MonitorSOLRIDOR.exe by plain
''' concatenation. Under Mono, xunit's test domain gives that folder without its closing separator,
''' which the program's own domain always has.
''' </summary>
Module Entorno

    Sub PreparaDominio()
        If AppDomain.CurrentDomain.BaseDirectory.EndsWith(Path.DirectorySeparatorChar) Then Exit Sub
        Dim Setup As AppDomainSetup = CType(GetType(AppDomain).GetProperty("SetupInformationNoCopy", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(AppDomain.CurrentDomain), AppDomainSetup)
        Setup.ApplicationBase &= Path.DirectorySeparatorChar
    End Sub

    ''' <summary>Copies sample project folder Carpeta (Permanente or NoPermanente) to a new temporary folder; returns its .prj.</summary>
    Function CopiaProyecto(ByVal Carpeta As String) As String
        Dim Origen As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Datos", Carpeta)
        Dim Destino As String = Path.Combine(Path.GetTempPath(), "hecras_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Destino)
        For Each Archivo As String In Directory.GetFiles(Origen)
            File.Copy(Archivo, Path.Combine(Destino, Path.GetFileName(Archivo)))
        Next
        Return Path.Combine(Destino, "Ejemplo.prj")
    End Function

    ''' <summary>Metadata with the given intensities, in the order 003's CreaMetadatos gives them.</summary>
    Function Metadatos(ParamArray Descripciones() As String) As WELTEZO.MetadatosCAPRA.MetaDatosCAPRA
        Dim Md As New WELTEZO.MetadatosCAPRA.MetaDatosCAPRA
        Md.NumInt = Descripciones.Length
        ReDim Md.mvarIntensidades(Descripciones.Length - 1)
        For k As Integer = 0 To Descripciones.Length - 1
            Md.mvarIntensidades(k).Descripcion = Descripciones(k)
            Md.mvarIntensidades(k).id = k + 1
        Next
        Return Md
    End Function

End Module
