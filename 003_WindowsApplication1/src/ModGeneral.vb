''' <summary>
''' Keeps shared state and helper routines for the application. AgregarDatoLog appends timestamped
''' lines to a log file and, once the file exists, moves it beside the path shown in the main form's
''' txtAMEResDet box. asignarRutasArchivoDat builds a .dat file from a template by inserting the
''' application directory. Logging does nothing until WinPrincipal is assigned. RunCom chooses
''' whether asignarRutasArchivoDat reports errors through the main form's PescaEventoHec or through
''' a message box.
''' </summary>
Module ModGeneral
    Public NomFileLog As String = ""
    Public RunCom As Boolean = False
    Public ArchivoDirecto As String = ""
    Public WinPrincipal As Form1
    Public DirAplicacion As String = My.Computer.FileSystem.GetParentPath(Application.ExecutablePath)
    Public Sub AgregarDatoLog(ByVal Mensaje As String)
        Dim Arch As Integer = FreeFile()

        If IsNothing(WinPrincipal) Then Exit Sub

        ' An empty name skips this branch, because "" never counts as an existing file, so it gets
        ' the default name below. A named file that is missing is created empty here and is not
        ' moved on this call.
        If Not My.Computer.FileSystem.FileExists(NomFileLog) And NomFileLog <> "" Then
            Try
                FileOpen(Arch, NomFileLog, OpenMode.Output, OpenAccess.Write, OpenShare.Shared)
                FileClose(Arch)
            Catch ex As Exception
                Exit Sub
            End Try
        Else
            If NomFileLog = "" Then NomFileLog = My.Computer.FileSystem.GetParentPath(WinPrincipal.txtAMEResDet.Text) & "\LogCom.log"
            ' A log at any other path is moved to LogCom.log beside the results file, replacing
            ' any file already there. The comparison ignores case.
            If UCase(NomFileLog) <> UCase(My.Computer.FileSystem.GetParentPath(WinPrincipal.txtAMEResDet.Text) & "\LogCom.log") Then

                If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.GetParentPath(WinPrincipal.txtAMEResDet.Text) & "\LogCom.log") Then My.Computer.FileSystem.DeleteFile(My.Computer.FileSystem.GetParentPath(WinPrincipal.txtAMEResDet.Text) & "\LogCom.log")
                My.Computer.FileSystem.MoveFile(NomFileLog, My.Computer.FileSystem.GetParentPath(WinPrincipal.txtAMEResDet.Text) & "\LogCom.log")

                NomFileLog = My.Computer.FileSystem.GetParentPath(WinPrincipal.txtAMEResDet.Text) & "\LogCom.log"

            End If
        End If

        FileOpen(Arch, NomFileLog, OpenMode.Append, OpenAccess.ReadWrite, OpenShare.Shared)
        ' The timestamp is an OLE Automation date, a count of days. Its comma is replaced by a
        ' dot, so a decimal-comma locale writes 45123.5 rather than 45123,5.
        PrintLine(Arch, BuscaReemplaza(CStr(Now.ToOADate), ",", ".") & vbTab & Mensaje)
        FileClose(Arch)
    End Sub
    Public Sub Retardo(ByVal Segundos As Single, Optional ByVal AceptaDo As Boolean = False)
        Dim ahora As DateTime
        ahora = Now()
        ' The delay is converted to days to match ToOADate. For example, 2 seconds becomes 2/86400
        ' ≈ 0.0000231. The loop then spins until that much time has passed, and AceptaDo lets it
        ' pump UI messages meanwhile.
        Segundos = Segundos / 86400.0!
        Do While Math.Abs(Now.ToOADate - ahora.ToOADate) < Segundos
            If AceptaDo Then Application.DoEvents()
        Loop
    End Sub
    Public Function BuscaReemplaza(ByVal Cadena As String, Optional ByVal Key As String = ",", Optional ByVal Sal As String = ".") As String
        Dim PosComa As Integer
        PosComa = InStr(1, Cadena, Key)
        ' Each pass searches again from the start, so every occurrence is replaced. For example,
        ' "1,2,3" becomes "1.2.3".
        While PosComa > 0
            Cadena = Mid(Cadena, 1, PosComa - 1) & Sal & Mid(Cadena, PosComa + Len(Key))
            PosComa = InStr(1, Cadena, Key)
        End While
        BuscaReemplaza = Cadena
    End Function
    Public Sub asignarRutasArchivoDat()
        Dim ArchOrigen As String
        Dim resul As String = Nothing
        Dim lector As IO.StreamReader = Nothing
        Dim escribir As IO.StreamWriter = Nothing
        Dim RutaApp As String
        Dim ArchDat As String

        Try

            RutaApp = My.Application.Info.DirectoryPath
            ArchOrigen = My.Application.Info.DirectoryPath & "\System\MDF_CA_Gral.origen"
            ArchDat = My.Application.Info.DirectoryPath & "\System\MDF_CA_Gral.dat"

            ' When there is no template, any existing .dat file is left untouched.
            If Not My.Computer.FileSystem.FileExists(ArchOrigen) Then
                Exit Sub
            End If

            If My.Computer.FileSystem.FileExists(ArchDat) Then My.Computer.FileSystem.DeleteFile(ArchDat)
            Try
                lector = New IO.StreamReader(ArchOrigen)
                escribir = New IO.StreamWriter(ArchDat)
            Catch ex As Exception
                Throw
            End Try

            Do
                resul = lector.ReadLine
                If resul Is Nothing Then Exit Do
                ' Each "~$~" placeholder in the template line becomes the application directory.
                resul = resul.Replace("~$~", RutaApp)
                escribir.WriteLine(resul)

            Loop

        Catch ex As Exception
            If RunCom Then
                WinPrincipal.PescaEventoHec(0.0, ("Error, Función: asignarRutasArchivoDat " & Environment.NewLine & ex.Message))
            Else
                MessageBox.Show("Error, Función: asignarRutasArchivoDat " & Environment.NewLine & ex.Message, "Aviso", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Finally
            ' Closing the writer here also flushes the .dat file, even after an error.
            If lector IsNot Nothing Then
                lector.Close()
            End If
            If escribir IsNot Nothing Then
                escribir.Close()
            End If
        End Try
    End Sub
End Module
