''' <summary>
''' Checks program start-up inside a Prova's temporary working folder: with no arguments a message
''' window appears and OK closes it with exit code 0; without a proxy server the run still ends with
''' exit code 0 but leaves the flag file 123455; Program.Main, run in-process, writes the names of
''' the folders under c:\ to CDriveDirs.txt.
''' </summary>
Public Class TestAvvio
    <Fact>
    Public Sub SenzaArgomentiAvvisaEChiude()
        Using P As New Prova
            P.Avvia("", False)
            Assert.NotEqual("", P.Finestra("^JalreNex$"))
            P.Clicca("^OK$")
            Assert.True(P.Terminato())
        End Using
    End Sub

    <Fact>
    Public Sub ServerNonRaggiungibileLasciaIlFlag123455()
        Using P As New Prova
            P.Avvia("mario 5.3.0," & Path.Combine(P.Lavoro, "ParcelleS12.exe"), False)
            Assert.True(P.Terminato())
            Assert.True(P.Flag("123455"))
        End Using
    End Sub

    <Fact>
    Public Sub ProgramMainElencaLeCartelleDiC()
        Using P As New Prova
            ' On mono "c:\" is a plain folder name, so this builds c:\/Alfa inside the working
            ' folder.
            Directory.CreateDirectory(Path.Combine(P.Lavoro, "c:\", "Alfa"))
            Directory.CreateDirectory(Path.Combine(P.Lavoro, "c:\", "Beta"))
            Dim Corrente As String = Environment.CurrentDirectory
            Try
                Environment.CurrentDirectory = P.Lavoro
                frmAggiorna.Program.Main()
            Finally
                Environment.CurrentDirectory = Corrente
            End Try
            Dim Nomi() As String = File.ReadAllLines(Path.Combine(P.Lavoro, "CDriveDirs.txt"))
            Array.Sort(Nomi)
            Assert.Equal({"Alfa", "Beta"}, Nomi)
        End Using
    End Sub
End Class
