<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Una prova: cartella di lavoro temporanea, cartella del server di aggiornamento (stubs/) e JalreNex.exe avviato
' con mono come lo avvia un programma della suite, sotto lo Xvfb di .ci/run.
Public Class Prova
    Implements IDisposable
    Public ReadOnly Lavoro As String = Path.Combine(Path.GetTempPath(), "JalreNexProva" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Sito As String = Path.Combine(Lavoro, "sito")
    Public ReadOnly Server As ServerAggiornamenti
    Public Processo As Process

    Public Sub New()
        Directory.CreateDirectory(Sito)
        Server = New ServerAggiornamenti(Sito, 0)
    End Sub

    ' Scrive un file del sito (percorso URL) o della cartella di lavoro.
    Public Sub Scrive(ByVal Cartella As String, ByVal Percorso As String, ByVal Testo As String)
        Dim NomeFile As String = Path.Combine(Cartella, Percorso)
        Directory.CreateDirectory(Path.GetDirectoryName(NomeFile))
        File.WriteAllText(NomeFile, Testo)
    End Sub

    Public Sub Avvia(ByVal Argomenti As String, Optional ByVal ConServer As Boolean = True)
        Dim Base As String = AppDomain.CurrentDomain.BaseDirectory
        Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(Base, "JalreNex.exe") & """ " & Argomenti)
        Info.UseShellExecute = False
        Info.WorkingDirectory = Lavoro
        Info.EnvironmentVariables.Remove("http_proxy")
        If ConServer Then Info.EnvironmentVariables("http_proxy") = "http://127.0.0.1:" & Server.Porta
        Info.EnvironmentVariables("PATH") = Path.GetFullPath(Path.Combine(Base, "../../../../stubs/browser")) & ":" & Info.EnvironmentVariables("PATH")
        Info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Lavoro, "registro")
        Processo = Process.Start(Info)
    End Sub

    Public Function Xdotool(ByVal Argomenti As String) As String
        Dim P As Process = Process.Start(New ProcessStartInfo("xdotool", Argomenti) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Uscita As String = P.StandardOutput.ReadToEnd()
        P.WaitForExit()
        Return Uscita.Trim()
    End Function

    ' Id della finestra X il cui nome risponde all'espressione, atteso fino a 30 s; "" se non compare.
    Public Function Finestra(ByVal Nome As String) As String
        For i As Integer = 1 To 60
            Dim Id As String = Xdotool("search --onlyvisible --name """ & Nome & """").Split(ControlChars.Lf)(0)
            If Id <> "" Then Return Id
            Threading.Thread.Sleep(500)
        Next
        Return ""
    End Function

    Public Sub Clicca(ByVal Nome As String)
        Dim Id As String = Finestra(Nome)
        Assert.NotEqual("", Id)
        Xdotool("mousemove --window " & Id & " 20 8 click 1")
    End Sub

    ' Il programma è terminato da sé, senza errori.
    Public Function Terminato() As Boolean
        Return Processo.WaitForExit(30000) AndAlso Processo.ExitCode = 0
    End Function

    ' Gli URL che lo stand-in del browser ha ricevuto, attesi fino a 30 s.
    Public Function Browser() As String
        Dim Registro As String = Path.Combine(Lavoro, "browser.log")
        For i As Integer = 1 To 60
            If File.Exists(Registro) Then Return File.ReadAllText(Registro)
            Threading.Thread.Sleep(500)
        Next
        Return ""
    End Function

    Public Function Flag(ByVal Nome As String) As Boolean
        Return File.Exists(Path.Combine(Lavoro, "C:\CodiciProgrammiObneNix\" & Nome))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Processo IsNot Nothing AndAlso Not Processo.HasExited Then Processo.Kill()
        Directory.Delete(Lavoro, True)
    End Sub
End Class
