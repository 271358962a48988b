Imports Microsoft.Win32
Imports Ionic.Zip

Public Class frmAggiorna
    Dim proc As System.Diagnostics.Process
    ''' <summary>
    ''' Working folder for downloaded version files, marker files and the Temp extraction folder;
    ''' every path is built by plain concatenation, so the trailing backslash is required.
    ''' </summary>
    Friend Const IngObneNix = "C:\CodiciProgrammiObneNix\"
    ''' <summary>
    ''' Set in Load to the folder of the second comma-separated argument; LeggeComunicati stores the
    ''' downloaded notice files there.
    ''' </summary>
    Public CartellaProg As String
    ''' <summary>
    ''' Name without extension of the second argument; IndiceNomeProgramma maps it to the code
    ''' searched in versione.txt, and it also names the program's notice RTF on the server.
    ''' </summary>
    Public NomeProgetto As String

    Public Sub New()
        InitializeComponent()
        CenterToScreen()
    End Sub

    Private Sub frmAggiorna_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Any close goes through ChiudeApplicazione with NonConnesso False, so this path never
        ' writes the not-connected marker.
        ChiudeApplicazione(False)
    End Sub

    Private Sub frmAggiorna_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Dim Cmd As String = Command()
        Dim Parametri As String
        Dim C() As String
        Dim Chiave As String
        Dim Versione As String = ""
        Dim NonConnesso As Boolean = False
        Dim FileDbVersioni As String = ""
        ' With no arguments the process ends inside ChiudeApplicazione, so the parsing below is
        ' never reached.
        If Cmd = "" Then
            MsgBox("Questo Programma non assolve ad alcuna funzione se utilizzato autonomamente.")
            ChiudeApplicazione(False)
        End If

        ' Collapsing whitespace runs to one space keeps the later Split(" ") indices stable, e.g.
        ' "a   b" becomes "a b".
        Parametri = System.Text.RegularExpressions.Regex.Replace(Cmd, "\s+", " ")
        C = Parametri.Split(","c)

        ' Requires at least two comma-separated fields; C(1) is treated as a file path and only
        ' its folder is kept.
        CartellaProg = IO.Path.GetDirectoryName(C(1))

        ' A command line ending in .zip selects data-download mode: C(1) names the remote folder,
        ' with spaces turned into hyphens, and C(2) the zip file, which is fetched into IngObneNix
        ' and unpacked by EsplodeFileZip, after which the app closes without any version check.
        If Cmd.ToLower.EndsWith(".zip") Then
            FileDbVersioni = IngObneNix + C(2)
            If IO.File.Exists(FileDbVersioni) Then IO.File.Delete(FileDbVersioni)
            Try
                Dim PercorsoVersioniDb As String = "http://www.softwareupdates.example/download/" & C(1).Replace(" ", "-") & "/"
                ' The old copy is deleted first, so any file present afterwards comes from this
                ' attempt; the timeout is 5000 ms.
                My.Computer.Network.DownloadFile(PercorsoVersioniDb & C(2), FileDbVersioni, "", "", False, 5000, True)
            Catch ex As Exception
                If Not IO.File.Exists(FileDbVersioni) Then
                    IO.File.Create(FileDbVersioni)
                End If
                MsgBox("Operazione non riuscita." & vbCrLf & vbCrLf & _
                       "Cause possibili:" & vbCrLf & _
                       "1) Comune e/o Utente non esistono o non sono stati digitati correttamente." & vbCrLf & _
                       "2) Si è verificato un errore di Connessione.")
                GoTo Conclude
            End Try

            Try
                EsplodeFileZip(FileDbVersioni, C)
            Catch ex As Exception
                MsgBox("Operazione non riuscita." & vbCrLf & vbCrLf & _
                       "Cause possibili:" & vbCrLf & _
                       "1) Comune e/o Utente non esistono o non sono stati digitati correttamente." & vbCrLf & _
                       "2) Si è verificato un errore di Connessione.")
            End Try
            ' Both a successful unpack and an unpack failure end at Conclude with NonConnesso
            ' False.
            GoTo Conclude
        End If

        ' The installed version is read from HKLM, trying the plain key first and then the
        ' Wow6432Node path; the loop stops at the first key that opens.
        Chiave = "SOFTWARE\WelleNex\ParcelleS12"
        Dim regKey As Microsoft.Win32.RegistryKey = Nothing
        For ic As Int16 = 0 To 1
            If ic = 1 Then
                Chiave = "SOFTWARE\Wow6432Node\WelleNex\ParcelleS12"
            End If

            regKey = Registry.LocalMachine.OpenSubKey(Chiave)
            If regKey IsNot Nothing Then Exit For
        Next

        If regKey IsNot Nothing Then
            ' If neither key exists, Versione stays "", so the parc3 comparison later treats any
            ' server value as different.
            Versione = CStr(regKey.GetValue("Version"))
        End If
        NomeProgetto = IO.Path.GetFileNameWithoutExtension(C(1))
        Label1.Text = "Nuova Versione del Programma """ & _
                      NomeProgetto & _
                      """"
        ' C(0) must contain a space; this second word is the value compared with the server
        ' version at the end of Load.
        Parametri = C(0).Split(" "c)(1) 'PRENDE L'UTENTE X TROVARE LA SOTTOCHIAVE
        If Not My.Computer.Network.IsAvailable Then
            NonConnesso = True
        Else
            FileDbVersioni = IngObneNix & "versione.txt"
            If IO.File.Exists(FileDbVersioni) Then IO.File.Delete(FileDbVersioni)
            Try
                My.Computer.Network.DownloadFile("http://www.softwareupdates.example/software-ingegneri/versione.txt", FileDbVersioni, "", "", False, 5000, True)
            Catch ex As Exception
                NonConnesso = True
                GoTo Conclude
            End Try
            Try
                'Verifica se CI SONO COMUNICATI DA VISUALIZZARE
                Dim Comando As String = ""
                ' Comando stays "" for unlisted program names, and since every string contains "",
                ' the first data line then matches.
                IndiceNomeProgramma(Comando) 'PROGRAMMA IN ESAME
                Dim SR As New System.IO.StreamReader(FileDbVersioni)
                Dim VersioniServer(1) As String
                Dim Risposta As String = ""
                Dim RispostaCorr As String = ""
                Dim Comunicati As String = ""
                ' The first line is kept as the general notice stamp; in each later line the
                ' second space-separated word is the version and the text after the first ";" is
                ' the program notice stamp.
                RispostaCorr = SR.ReadLine()
                Do Until SR.EndOfStream
                    Risposta = SR.ReadLine()
                    Risposta = System.Text.RegularExpressions.Regex.Replace(Risposta, "\s+", " ")

                    ' Contains is a substring test and the loop exits at the first match, so the
                    ' parc2 version is only seen if its line comes no later than the program's own
                    ' line, and a "fatt" search also matches an earlier "fattpa" line.
                    If Risposta.Contains("parc2") Then
                        VersioniServer(1) = Risposta.Split(" "c)(1)
                    End If
                    If Risposta.Contains(Comando) Then
                        VersioniServer(0) = Risposta.Split(" "c)(1)
                        Exit Do
                    End If
                Loop
                SR.Close()
                ' Without a match Risposta would hold the last line, so stopping here keeps the
                ' Split(";") below on the matched line only.
                If VersioniServer(0) Is Nothing Then NonConnesso = True : GoTo Conclude
                ' The matched line must contain ";" or this index throws and the Catch marks the
                ' run as not connected.
                Comunicati = Risposta.Split(";"c)(1)
                LeggeComunicati(RispostaCorr, Comunicati)

                ' For parc3 programs a VersioneS12 marker is created when the server's parc2
                ' version differs from the registry version; Close releases the handle at once.
                If Comando = "parc3" And VersioniServer(1) <> Versione Then IO.File.Create(IngObneNix & "VersioneS12").Close()

                ' Plain string comparison, so "1.0" and "1.00" differ and any difference shows the
                ' update form; Exit Sub skips Conclude so the form stays open, and the Nothing
                ' sender makes the link handler load the notice RTF into RichTextBox1.
                If Parametri <> VersioniServer(0) Then
                    Button1.Text = Button1.Text.Replace("al programma", "a " & NomeProgetto)
                    LinkLabel2_LinkClicked(Nothing, Nothing)
                    Exit Sub
                End If
            Catch ex As Exception
                NonConnesso = True
            End Try
        End If
Conclude:
        ChiudeApplicazione(NonConnesso)
    End Sub

    ''' <summary>
    ''' Each notice, general then program-specific, is refreshed only when needed: stamp "0" skips
    ''' it, a local file whose text starts with the stamp is kept, otherwise it is deleted and
    ''' downloaded again, with download errors ignored.
    ''' </summary>
    Private Sub LeggeComunicati(Com1 As String, Com2 As String)
        ' Richiede notizie da scaricare
        If Com1 = "0" Then GoTo Secondo
        Dim CmFile As String = IO.Path.Combine(CartellaProg, "InfoTutti.Rtf")
        If IO.File.Exists(CmFile) Then
            Dim objReader As New System.IO.StreamReader(CmFile)
            Dim SChk As String = objReader.ReadToEnd
            objReader.Close()

            ' Loading the RTF into frmRTF's box turns it into plain text, so the stamp is compared
            ' with visible text and not RTF markup.
            frmRTF.Rtf1.Rtf = SChk
            SChk = frmRTF.Rtf1.Text

            ' StartsWith means stamp "12" also keeps a file whose text begins "120".
            If SChk.StartsWith(Com1) Then
                GoTo Secondo
            Else
                IO.File.Delete(CmFile)
            End If
        End If
        Try
            My.Computer.Network.DownloadFile("http://www.softwareupdates.example/software-ingegneri/comunicato.rtf", CmFile, "", "", False, 5000, True)
        Catch ex As Exception
            ' Andrà avanti con la messaggistica ridotta
        End Try

Secondo:
        If Com2 = "0" Then Exit Sub
        CmFile = IO.Path.Combine(CartellaProg, "InfoProg.Rtf")
        If IO.File.Exists(CmFile) Then
            Dim objReader As New System.IO.StreamReader(CmFile)
            Dim SChk As String = objReader.ReadToEnd
            objReader.Close()

            frmRTF.Rtf1.Rtf = SChk
            SChk = frmRTF.Rtf1.Text

            If SChk.StartsWith(Com2) Then
                Exit Sub
            Else
                IO.File.Delete(CmFile)
            End If
        End If
        Try
            ' The server file must be named exactly like NomeProgetto.
            My.Computer.Network.DownloadFile("http://www.softwareupdates.example/software-ingegneri/" & NomeProgetto & ".rtf", CmFile, "", "", False, 5000, True)
        Catch ex As Exception
            ' Andrà avanti con la messaggistica ridotta
        End Try

    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' An empty marker file is created before the download page opens in the default browser
        ' and the app closes.
        Dim F As IO.FileStream = IO.File.Create(IngObneNix & "123456")
        F.Close()
        System.Diagnostics.Process.Start("http://www.softwareupdates.example/software-ingegneri/download.asp")
        ChiudeApplicazione(False)
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ChiudeApplicazione(False)
    End Sub

    Private Sub ChiudeApplicazione(ByVal NonConnesso As Boolean)
        Static InChiusura As Boolean ' Application.Exit rilancia FormClosing: la chiamata annidata non fa nulla
        If InChiusura Then Exit Sub Else InChiusura = True
        ' Each exit deletes the 12345 file, and a not-connected run also leaves an empty 123455
        ' marker.
        If NonConnesso Then IO.File.Create(IngObneNix & "123455")
        Dim NomeFile As String = IngObneNix & "12345"
        If IO.File.Exists(NomeFile) Then IO.File.Delete(NomeFile)
        ' The End statement stops the process, so nothing after any call to this method runs.
        Application.Exit()
        End
    End Sub

    ''' <summary>
    ''' Maps the project name, ignoring case, to the short code used in versione.txt and LinkLabel2;
    ''' unlisted names leave P unchanged, so callers pass "".
    ''' </summary>
    Private Sub IndiceNomeProgramma(ByRef P As String)
        'compword
        'usicivici
        'parcelles12 
        'parcelles14
        'Melviza_fatture
        'Melviza_FatturePa
        ' compensidm140
        Select Case NomeProgetto.ToLower
            Case "compword"
                P = "comp"
            Case "parcelles12"
                P = "parc2"
            Case "parcelles14", "compensidm140"
                P = "parc3"
            Case "melviza_fatture"
                P = "fatt"
            Case "usicivici"
                P = "uciv"
            Case "melviza_fatturepa"
                P = "fattpa"
        End Select
    End Sub
    ''' <summary>
    ''' A Nothing sender means a call from Load: the program's notice RTF is downloaded and shown in
    ''' RichTextBox1; a real click opens the matching PDF, e.g. ComunicatoParcelle becomes
    ''' ComunicatiParcelle.pdf, with TopMost cleared so the browser can come forward.
    ''' </summary>
    Private Sub LinkLabel2_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Dim FlgCaricaNote As String = IngObneNix & "comunicato"
        ' Deleting the old copy first ensures LoadFile never shows an earlier download.
        If IO.File.Exists(FlgCaricaNote) Then IO.File.Delete(FlgCaricaNote)
        Try
            Dim Comando As String = ""
            IndiceNomeProgramma(Comando)
            Select Case Comando
                Case "comp"
                    Comando = "ComunicatoCompWord"
                Case "parc2", "parc3"
                    Comando = "ComunicatoParcelle"
                Case "fatt"
                    Comando = "ComunicatoFatture"
                Case "uciv"
                    Comando = "ComunicatoUsiCivici"
                Case "fattpa"
                    Comando = "ComunicatoFatturePA"
            End Select
            If sender Is Nothing Then
                My.Computer.Network.DownloadFile("http://www.softwareupdates.example/software-ingegneri/" & Comando & ".rtf", FlgCaricaNote, "", "", False, 5000, True)
                RichTextBox1.LoadFile(FlgCaricaNote)
            Else
                TopMost = False
                System.Diagnostics.Process.Start("http://www.softwareupdates.example/software-ingegneri/" & Comando.Replace("Comunicato", "Comunicati") & ".pdf")
            End If
        Catch ex As Exception
            MsgBox("Errore di connessione.")
        End Try

    End Sub

    ''' <summary>
    ''' Unpacks into IngObneNix\Temp, reads the target folder name from the extracted "comune" file,
    ''' then moves the text file named after C(2) and logo.txt into C(0)\Comuni\&lt;name&gt; as
    ''' 00.txt and logo.txt, replacing existing copies; C(2) is changed in the caller's array too.
    ''' </summary>
    Public Sub EsplodeFileZip(ByVal FileZip As String, ByVal C() As String)
        Dim NomeFileComune As String = ""
        Dim NomeDbCorretto As String = ""
        Dim DirTemp As String = IngObneNix & "Temp"

        If FileZip.ToLower.EndsWith(".zip") Then
            Using ZipFileObj As New ZipFile(FileZip)
                For Each e As ZipEntry In ZipFileObj
                    ' Entries whose resolved path falls outside Temp, such as names with "..\",
                    ' are skipped.
                    If Not PercorsoInterno(DirTemp, IO.Path.Combine(DirTemp, e.FileName)) Then Continue For
                    NomeFileComune = e.FileName
                    e.Extract(DirTemp, True)
                Next
                ZipFileObj.Dispose()
            End Using

            'Leggere la versione del file txt e correggerla e mostro il file note
            Dim SR As System.IO.StreamReader = IO.File.OpenText(IO.Path.Combine(DirTemp, "comune"))
            Dim Comune As String = SR.ReadLine
            SR.Close()
            IO.File.Delete(IO.Path.Combine(DirTemp, "comune"))
            NomeDbCorretto = IO.Path.Combine(C(0), "Comuni", Comune)
            ' A name like "..\x" resolves outside Comuni and is rejected; the exception reaches
            ' Load's Catch, which shows the generic failure message.
            If Not PercorsoInterno(IO.Path.Combine(C(0), "Comuni"), NomeDbCorretto) Then
                Throw New IO.IOException("Nome del comune non valido: " & Comune)
            End If
            If Not IO.Directory.Exists(NomeDbCorretto) Then IO.Directory.CreateDirectory(NomeDbCorretto)
            NomeFileComune = C(2)
            ' E.g. "Roma.ZIP" becomes "roma.txt", the extracted file that becomes 00.txt.
            C(2) = C(2).ToLower.Replace(".zip", ".txt")

            If IO.File.Exists(IO.Path.Combine(NomeDbCorretto, "00.txt")) Then IO.File.Delete(IO.Path.Combine(NomeDbCorretto, "00.txt"))
            IO.File.Move(IO.Path.Combine(DirTemp, C(2)), IO.Path.Combine(NomeDbCorretto, "00.txt"))
            If IO.File.Exists(IO.Path.Combine(NomeDbCorretto, "logo.txt")) Then IO.File.Delete(IO.Path.Combine(NomeDbCorretto, "logo.txt"))
            IO.File.Move(IO.Path.Combine(DirTemp, "logo.txt"), IO.Path.Combine(NomeDbCorretto, "logo.txt"))

            ' NomeFileComune was reset to the original C(2), so this removes the downloaded zip
            ' from IngObneNix.
            IO.File.Delete(IngObneNix & NomeFileComune)
        End If
    End Sub

    ''' <summary>
    ''' Both paths go through GetFullPath and lose trailing separators; a match is equality or the
    ''' base followed by a separator, so C:\A\Temp2 is not inside C:\A\Temp, and case is ignored.
    ''' </summary>
    Private Function PercorsoInterno(ByVal Base As String, ByVal Percorso As String) As Boolean
        Dim B As String = IO.Path.GetFullPath(Base).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
        Dim P As String = IO.Path.GetFullPath(Percorso).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
        Return P.Equals(B, StringComparison.OrdinalIgnoreCase) OrElse _
               P.StartsWith(B & IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Reads Directory from the UsiCivici subkey in the 32-bit view of HKLM\Software\WelleNex; D is
    ''' unchanged when that subkey is absent and "" when the value is missing.
    ''' </summary>
    Private Sub GetVersionFromRegistry(ByRef D As String)
        Dim KeyName As String = "Software\WelleNex\"
        Using RKey As RegistryKey = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32).OpenSubKey(KeyName)
            For Each Key As String In RKey.GetSubKeyNames
                If Key = "UsiCivici" Then
                    Dim RSubKey As RegistryKey = RKey.OpenSubKey(Key)
                    D = DirectCast(RSubKey.GetValue("Directory", ""), String)
                    Exit Sub
                End If
            Next
        End Using
    End Sub

    Private Function CreaCartellaFTPServer(ByVal Folder_Name As String, ByVal ServerFTP As String, ByVal UserNameFTP As String, ByVal PasswordFTP As String) As Boolean
        ' Returns False without contacting any server.
        Return False
    End Function

    Public Class Program
        ''' <summary>
        ''' Writes the names of the top-level folders of C:\ to CDriveDirs.txt in the working
        ''' directory, then reads that file back and prints each line to the console.
        ''' </summary>
        Public Shared Sub Main()
            Dim directoryNames() As IO.DirectoryInfo = New IO.DirectoryInfo("c:\").GetDirectories
            Using outfile As New IO.StreamWriter("CDriveDirs.txt")
                For Each directoryName As IO.DirectoryInfo In directoryNames
                    outfile.WriteLine(directoryName.Name)
                Next
            End Using

            Dim result As String = ""
            Using inFile As New IO.StreamReader("CDriveDirs.txt")
                Do
                    result = inFile.ReadLine
                    Console.WriteLine(result)
                Loop Until result Is Nothing
            End Using
        End Sub
    End Class
End Class
