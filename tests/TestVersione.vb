''' <summary>
''' Checks the version notice. Avviso puts versione.txt and ComunicatoParcelle.rtf on the server and
''' launches with "mario &lt;version&gt;,&lt;prog&gt;/&lt;name&gt;.exe". The tests then read windows
''' through xdotool, flag files, the server's request queue and the browser log. versione.txt holds
''' a marker number, then one line per program as "code version ;marker". A newer listed version
''' opens the notice, an equal one ends the run quietly, and an unusable file ends it with flag
''' 123455.
''' </summary>
Public Class TestVersione
    ''' <summary>
    ''' Marker 0 and a 5.3.1 line, one step past the 5.3.0 the tests launch with, so the notice
    ''' opens.
    ''' </summary>
    Private Const NuovaParcelleS12 As String = "0" & vbLf & "parc2 5.3.1 ;0" & vbLf

    ' Avvia il controllo di versione di Programma (cartella "prog" della prova) sul versione.txt dato.
    Private Shared Function Avviso(ByVal P As Prova, ByVal VersioneTxt As String, ByVal Programma As String, ByVal Versione As String) As String
        P.Scrive(P.Sito, "software-ingegneri/versione.txt", VersioneTxt)
        P.Scrive(P.Sito, "software-ingegneri/ComunicatoParcelle.rtf", "{\rtf1 Note di rilascio\par}")
        Dim Prog As String = Path.Combine(P.Lavoro, "prog")
        Directory.CreateDirectory(Prog)
        P.Avvia("mario " & Versione & "," & Path.Combine(Prog, Programma & ".exe"))
        Return Prog
    End Function

    <Fact>
    Public Sub AggiornamentoDisponibileMostraLAvvisoEIComunicati()
        Using P As New Prova
            P.Scrive(P.Sito, "software-ingegneri/comunicato.rtf", "{\rtf1 7 Comunicato per tutti\par}")
            P.Scrive(P.Sito, "software-ingegneri/ParcelleS12.rtf", "{\rtf1 3 Comunicato ParcelleS12\par}")
            Dim VersioneTxt As String = "7" & vbLf & "parc2 5.3.1 ;3" & vbLf
            Dim Prog As String = Avviso(P, VersioneTxt, "ParcelleS12", "5.3.0")
            ' Each dot matches one character on either side of the name.
            Assert.NotEqual("", P.Finestra("^Nuova Versione del Programma .ParcelleS12.$"))
            Assert.NotEqual("", P.Finestra("^CHIUDE QUESTO AVVISO e ritorna a ParcelleS12 SENZA"))
            Assert.Equal("", P.Xdotool("search --onlyvisible --name ^JalreNex$"))
            Assert.Contains("software-ingegneri/ComunicatoParcelle.rtf", P.Server.Richieste)
            ' Markers 7 and 3 in versione.txt match the first characters of the downloaded copies
            ' InfoTutti.Rtf and InfoProg.Rtf.
            Assert.Contains("7 Comunicato per tutti", File.ReadAllText(Path.Combine(Prog, "InfoTutti.Rtf")))
            Assert.Contains("3 Comunicato ParcelleS12", File.ReadAllText(Path.Combine(Prog, "InfoProg.Rtf")))
            P.Clicca("^CHIUDE QUESTO")
            Assert.True(P.Terminato())

            ' Le copie cominciano con i loro marcatori: non si scaricano di nuovo.
            While P.Server.Richieste.TryDequeue(Nothing) : End While
            Avviso(P, VersioneTxt, "ParcelleS12", "5.3.0")
            Assert.NotEqual("", P.Finestra("^Nuova Versione del Programma"))
            ' The order matters: versione.txt comes first, then the release notes, which are
            ' fetched on every run.
            Assert.Equal({"software-ingegneri/versione.txt", "software-ingegneri/ComunicatoParcelle.rtf"}, P.Server.Richieste.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AggiornatoSiChiudeESegnalaLaVersioneS12()
        Using P As New Prova
            Dim VersioneTxt As String = "0" & vbLf & "parc2 5.3.1 ;0" & vbLf & "parc3 6.0.0 ;0" & vbLf
            ' ParcelleS14 at 6.0.0 equals the parc3 line, so the run ends without a notice and
            ' leaves flag VersioneS12.
            Avviso(P, VersioneTxt, "ParcelleS14", "6.0.0")
            Assert.True(P.Terminato())
            Assert.True(P.Flag("VersioneS12"))

            File.Delete(Path.Combine(P.Lavoro, "C:\CodiciProgrammiObneNix\VersioneS12"))
            ' MONO_REGISTRY_PATH points at the registro folder, so this file gives the registry a
            ' Version of 5.3.1. With that value present, the flag no longer appears.
            P.Scrive(P.Lavoro, "registro/LocalMachine/software/wellenex/parcelles12/values.xml",
                     "<values><value name=""Version"" type=""string"">5.3.1</value></values>")
            Avviso(P, VersioneTxt, "ParcelleS14", "6.0.0")
            Assert.True(P.Terminato())
            Assert.False(P.Flag("VersioneS12"))

            ' Un versione.txt senza la riga del programma, o con una riga senza ";", non dice che è aggiornato.
            For Each Sbagliato As String In {VersioneTxt, "0" & vbLf & "comp 6.0.1" & vbLf}
                ' The first case lacks any comp line, and the second has comp 6.0.1 with no
                ' marker. Both exit with code 0 and leave flag 123455, which is deleted each time.
                Avviso(P, Sbagliato, "CompWord", "6.0.0")
                Assert.True(P.Terminato())
                Assert.True(P.Flag("123455"))
                File.Delete(Path.Combine(P.Lavoro, "C:\CodiciProgrammiObneNix\123455"))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ApreIlSitoPerScaricare()
        Using P As New Prova
            Avviso(P, NuovaParcelleS12, "ParcelleS12", "5.3.0")
            ' This button sets flag 123456 and sends the browser the update site's download page.
            P.Clicca("^APRE il sito")
            Assert.True(P.Terminato())
            Assert.True(P.Flag("123456"))
            Assert.Equal("http://www.softwareupdates.example/software-ingegneri/download.asp", P.Browser().Trim())
        End Using
    End Sub

    <Fact>
    Public Sub ChiudeLAvvisoSenzaAggiornare()
        Using P As New Prova
            ' The pre-made flag 12345 must be gone once the notice closes.
            P.Scrive(P.Lavoro, "C:\CodiciProgrammiObneNix\12345", "")
            Avviso(P, NuovaParcelleS12, "ParcelleS12", "5.3.0")
            P.Clicca("^CHIUDE QUESTO")
            Assert.True(P.Terminato())
            Assert.False(P.Flag("12345"))
        End Using
    End Sub

    <Fact>
    Public Sub StoricoAggiornamentiApreIComunicatiERestaAperto()
        Using P As New Prova
            Avviso(P, NuovaParcelleS12, "ParcelleS12", "5.3.0")
            Dim Modulo As String = P.Finestra("^AVVISO da")
            ' Clicks inside the details control. Shift+Tab then moves focus back one control, and
            ' Return presses it.
            P.Xdotool("mousemove --window " & P.Finestra("^Dettagli ultimo") & " 20 60 click 1")
            P.Xdotool("key --window " & Modulo & " shift+Tab Return")
            Assert.Equal("http://www.softwareupdates.example/software-ingegneri/ComunicatiParcelle.pdf", P.Browser().Trim())
            ' The process is still running after 2 s, so this button keeps the notice open;
            ' Dispose kills it.
            Assert.False(P.Processo.WaitForExit(2000))
        End Using
    End Sub

    <Fact>
    Public Sub NoteDiRilascioPerNomeDelProgrammaEErroreDiConnessione()
        Using P As New Prova
            ' The notes are requested by program name as ComunicatoCompWord.rtf. That file is
            ' absent, so the 404 ends in the message window.
            Avviso(P, "0" & vbLf & "comp 2.0.1 ;0" & vbLf, "CompWord", "2.0.0")
            Assert.NotEqual("", P.Finestra("^JalreNex$"))
            Assert.Contains("software-ingegneri/ComunicatoCompWord.rtf", P.Server.Richieste)
        End Using
    End Sub
End Class
