''' <summary>
''' Checks installing a municipality's data package. Installa zips an entry "comune" naming the
''' municipality, plus roma.txt and logo.txt, into download/Roma-mario/roma.zip on the server. It
''' then launches with the data folder, the user "Roma mario" and the zip name. Success fills
''' Comuni/&lt;name&gt;, and failure ends on an OK dialog.
''' </summary>
Public Class TestComuni
    ' Mette sul server download/Roma-mario/roma.zip con il file comune che dà NomeComune; avvia l'installazione.
    Private Shared Function Installa(ByVal P As Prova, ByVal NomeComune As String) As String
        Dim Cartella As String = Path.Combine(P.Sito, "download", "Roma-mario")
        Directory.CreateDirectory(Cartella)
        Using Z As New Ionic.Zip.ZipFile
            Z.AddEntry("comune", NomeComune & vbCrLf)
            Z.AddEntry("roma.txt", "dati del comune")
            Z.AddEntry("logo.txt", "logo")
            Z.Save(Path.Combine(Cartella, "roma.zip"))
        End Using
        Dim Dati As String = Path.Combine(P.Lavoro, "dati")
        P.Avvia(Dati & ",Roma mario,roma.zip")
        Return Dati
    End Function

    <Fact>
    Public Sub InstallaIDatiDelComune()
        Using P As New Prova
            Dim Dati As String = Installa(P, "Roma")
            Assert.True(P.Terminato())
            ' With the name Roma, roma.txt becomes Comuni/Roma/00.txt, while logo.txt keeps its
            ' name.
            Assert.Equal("dati del comune", File.ReadAllText(Path.Combine(Dati, "Comuni", "Roma", "00.txt")))
            Assert.Equal("logo", File.ReadAllText(Path.Combine(Dati, "Comuni", "Roma", "logo.txt")))
            Assert.False(P.Flag("roma.zip"))
        End Using
    End Sub

    <Fact>
    Public Sub ZipMancanteOComuneFuoriCartellaNonRiescono()
        Using P As New Prova
            P.Avvia(Path.Combine(P.Lavoro, "dati") & ",Roma mario,roma.zip")
            P.Clicca("^OK$")
            Assert.True(P.Terminato())
            ' A missing zip leaves an empty roma.zip flag file.
            Assert.Equal(0, New FileInfo(Path.Combine(P.Lavoro, "C:\CodiciProgrammiObneNix\roma.zip")).Length)

            Dim Dati As String = Installa(P, "../Fuori")
            P.Clicca("^OK$")
            Assert.True(P.Terminato())
            ' Comuni/../Fuori is Dati/Fuori, so this checks that the name stayed inside Comuni.
            Assert.False(Directory.Exists(Path.Combine(Dati, "Fuori")))
        End Using
    End Sub
End Class
