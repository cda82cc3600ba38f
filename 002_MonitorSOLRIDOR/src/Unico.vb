''' <summary>
''' Appends the time elapsed since start to two log files at a fixed interval, until the process is
''' stopped. Main reads the interval and log path from the command line, then loops forever: Retardo
''' waits, FormatoHora turns the elapsed seconds into h:mm:ss, and AgregarDatoLog writes the line.
''' Inicio is set once when the module loads and is the shared zero point for every entry.
''' </summary>
Module Unico

    Public NomFileLog As String = My.Computer.FileSystem.GetParentPath(Application.ExecutablePath) & "\LogCom.log"
    Public Inicio As DateTime = Now
    Public DirAplicacion As String = My.Computer.FileSystem.GetParentPath(Application.ExecutablePath)
    Public Sub Retardo(ByVal Segundos As Single, Optional ByVal AceptaDo As Boolean = False)
        Dim Inicio As DateTime = Now
        ' ToOADate counts days, so the wait is converted to a fraction of a day; 30 s becomes
        ' about 0.000347.
        Segundos = Segundos / 86400
        ' Busy-waits; with AceptaDo set, DoEvents keeps the message queue serviced during the
        ' wait.
        While (Math.Abs(Now.ToOADate() - Inicio.ToOADate()) < Segundos)
            If AceptaDo Then
                Application.DoEvents()
            End If
        End While
    End Sub

    Public Function BuscaReemplaza(ByVal Cadena As String, Optional ByVal Key As String = ",", Optional ByVal Sal As String = ".") As String
        Dim Pos As Integer
        Pos = InStr(1, Cadena, Key)
        While Pos > 0
            Cadena = Mid(Cadena, 1, Pos - 1) & Sal & _
                     Mid(Cadena, Pos + Len(Key))
            Pos = InStr(1, Cadena, Key)
        End While
        BuscaReemplaza = Cadena
    End Function

    Public Sub AgregarDatoLog(ByVal Mensaje As String)
        Dim NumArc As Integer
        NumArc = FreeFile()
        Try
            ' Each write is wrapped separately and errors are swallowed, so a failure on one file
            ' still lets the other be written.
            FileOpen(NumArc, DirAplicacion & "\TmpDat.txt", OpenMode.Append, OpenAccess.ReadWrite, OpenShare.Shared)
            PrintLine(NumArc, Format(Now, "HH:mm:ss dd/MM/yy") & vbTab & Mensaje)
            FileClose(NumArc)
        Catch
        End Try
        Try
            NumArc = FreeFile()
            FileOpen(NumArc, NomFileLog, OpenMode.Append, OpenAccess.ReadWrite, OpenShare.Shared)
            ' The date number's commas become dots, so the decimal separator is a dot whatever the
            ' locale.
            PrintLine(NumArc, BuscaReemplaza(Now.ToOADate()) & vbTab & Mensaje)
            FileClose(NumArc)
        Catch
        End Try
    End Sub

    Public Function FormatoHora(ByVal Segundos As Single) As String
        Dim Horas As Integer
        Dim Minutos As Integer
        ' Rounding can overshoot, so a negative remainder steps the unit back; 5399 s gives 1,
        ' then 30 minutes stepped to 29, then 59, shown as "1:29:59".
        Horas = CInt(Math.Round(Segundos / 3600))
        If Segundos - Horas * 3600 < 0 Then
            Horas = Horas - 1
        End If
        Segundos = Segundos - Horas * 3600
        Minutos = CInt(Math.Round(Segundos / 60))
        If Segundos - Minutos * 60 < 0 Then
            Minutos = Minutos - 1
        End If
        Segundos = Segundos - Minutos * 60
        ' The seconds left are below 60 and are cut to whole seconds, so 59.7 shows as 59.
        FormatoHora = Horas & ":" & Format(Minutos, "00") & ":" & Format(Int(Segundos), "00")
    End Function

    ''' <summary>
    ''' Start: MonitorSOLRIDOR.exe /TMR <seconds> /LOG <file>. Every /TMR seconds it appends the time
    ''' elapsed since Inicio to the log, until the caller kills it.
    ''' </summary>
    Public Sub Main()
        Dim Args = My.Application.CommandLineArgs
        Dim Intervalo As Single = 30
        ' Stops one before the last argument, so each switch has a value after it.
        For i As Integer = 0 To Args.Count - 2
            Select Case UCase(Args(i))
                Case "/TMR"
                    Intervalo = Val(Args(i + 1))
                Case "/LOG"
                    NomFileLog = Args(i + 1)
            End Select
        Next
        Do
            Retardo(Intervalo, True)
            AgregarDatoLog(FormatoHora(Now.Subtract(Inicio).TotalSeconds))
        Loop
    End Sub

End Module
