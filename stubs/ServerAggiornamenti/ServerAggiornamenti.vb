' Stand-in for the update server www.softwareupdates.example, which cannot be had here.
' It serves the files of the folder named on its command line by URL path (software-ingegneri/versione.txt,
' download/<Comune-Utente>/<file>.zip, ...), answers 404 for a missing file, listens on 127.0.0.1 only
' and prints each request's path. JalreNex reaches it as its proxy: http_proxy=http://127.0.0.1:PORT.
' Uso: ServerAggiornamenti.exe <cartella> [porta]   (porta 0 o assente: una libera, stampata all'avvio)
Public Class ServerAggiornamenti
    Public ReadOnly Cartella As String
    Public ReadOnly Richieste As New Concurrent.ConcurrentQueue(Of String)
    Private ReadOnly Ascolto As Net.Sockets.TcpListener

    Public Sub New(ByVal Cartella As String, ByVal Porta As Integer)
        Me.Cartella = Cartella
        Ascolto = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, Porta)
        Ascolto.Start()
        Dim T As New Threading.Thread(AddressOf Servi)
        T.IsBackground = True
        T.Start()
    End Sub

    Public ReadOnly Property Porta As Integer
        Get
            Return CType(Ascolto.LocalEndpoint, Net.IPEndPoint).Port
        End Get
    End Property

    Private Sub Servi()
        Do
            Using Client As Net.Sockets.TcpClient = Ascolto.AcceptTcpClient(), Flusso As Net.Sockets.NetworkStream = Client.GetStream()
                Dim Lettore As New IO.StreamReader(Flusso)
                Dim Riga As String = Lettore.ReadLine() ' GET http://www.softwareupdates.example/<percorso> HTTP/1.1
                Do While Lettore.ReadLine() <> ""
                Loop
                Dim Percorso As String = Uri.UnescapeDataString(New Uri(New Uri("http://localhost/"), Riga.Split(" "c)(1)).AbsolutePath.TrimStart("/"c))
                Richieste.Enqueue(Percorso)
                Console.WriteLine(Percorso)
                Dim NomeFile As String = IO.Path.Combine(Cartella, Percorso)
                Dim Stato As String = "404 Not Found"
                Dim Corpo() As Byte = {}
                If IO.File.Exists(NomeFile) Then
                    Stato = "200 OK"
                    Corpo = IO.File.ReadAllBytes(NomeFile)
                End If
                Dim Testata() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & Stato & vbCrLf & "Content-Length: " & Corpo.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                Flusso.Write(Testata, 0, Testata.Length)
                Flusso.Write(Corpo, 0, Corpo.Length)
            End Using
        Loop
    End Sub

    Public Shared Sub Main(ByVal Args() As String)
        Dim Server As New ServerAggiornamenti(Args(0), If(Args.Length > 1, CInt(Args(1)), 0))
        Console.WriteLine("Server aggiornamenti su 127.0.0.1:" & Server.Porta & ", cartella " & Server.Cartella)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Class
