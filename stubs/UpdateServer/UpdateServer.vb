' Stand-in for the vendor's update server (the update.php that Draw3D's "Controlla Aggiornamenti" asks,
' ModDraw3D.ControllaAggiornamenti): the real server cannot be had here. It listens on
' http://127.0.0.1:<port>/ only, and answers the request the program sends:
'     GET /<any path>?strQuery=SELECT * FROM mz_LastVersion WHERE CodSoftware='Draw3D'
' The query is not executed: a regex takes the table name and the CodSoftware value from it, and the
' row comes from a small version table, the text file versioni.csv beside the program (or the file
' given with --dati), read again at each request:
'     CodSoftware;Major;Minor;Revision;Data;Aggiornamenti
' The answer is the text the program reads with Estrai_Valore:
'     |Major=1|Minor=1|Revision=0|Data=15/03/2025|Aggiornamenti=...|
' No row for that CodSoftware: an empty answer (the program then says "Non individuata").
' A query it does not understand, or another table: 400.
'
' Usage: UpdateServer.exe [port] [--dati file.csv] [--stdin]     (port 8765 when not given)
' It writes one line "UpdateServer listening on http://127.0.0.1:<port>/" once it is ready.
' It stops on a GET /stop, or, with --stdin, when its standard input is closed.

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Module Programma

    Private ReadOnly QuerySelect As New Regex(
        "^\s*SELECT\s+\*\s+FROM\s+(?<tabella>\w+)\s+WHERE\s+CodSoftware\s*=\s*'(?<cod>[^']*)'\s*;?\s*$",
        RegexOptions.IgnoreCase)

    Private FileDati As String

    Function Main(args As String()) As Integer
        Dim porta As Integer = 8765
        Dim osservaStdin As Boolean = False
        FileDati = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "versioni.csv")

        Dim i As Integer = 0
        Do While i < args.Length
            Select Case args(i)
                Case "--dati"
                    i += 1
                    If i < args.Length Then FileDati = Path.GetFullPath(args(i))
                Case "--stdin"
                    osservaStdin = True
                Case Else
                    If Not Integer.TryParse(args(i), porta) Then
                        Console.Error.WriteLine("Usage: UpdateServer.exe [port] [--dati file.csv] [--stdin]")
                        Return 2
                    End If
            End Select
            i += 1
        Loop

        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{porta}/")
        Try
            listener.Start()
        Catch ex As Exception
            Console.Error.WriteLine($"UpdateServer: cannot listen on port {porta}: {ex.Message}")
            Return 1
        End Try

        If osservaStdin Then
            Dim t As New Thread(Sub()
                                    Try
                                        Do While Console.In.ReadLine() IsNot Nothing
                                        Loop
                                    Catch
                                    End Try
                                    Console.WriteLine("UpdateServer: standard input closed, stopping")
                                    listener.Close()
                                    Environment.Exit(0)
                                End Sub)
            t.IsBackground = True
            t.Start()
        End If

        Console.WriteLine($"UpdateServer listening on http://127.0.0.1:{porta}/ (table {FileDati})")
        Console.Out.Flush()

        Dim fermati As Boolean = False
        Do Until fermati
            Dim ctx As HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch
                Exit Do
            End Try
            Try
                fermati = Rispondi(ctx)
            Catch ex As Exception
                Console.WriteLine("UpdateServer: " & ex.Message)
            End Try
        Loop

        listener.Close()
        Console.WriteLine("UpdateServer stopped")
        Return 0
    End Function

    ' Answers one request; True when it asked the server to stop.
    Private Function Rispondi(ctx As HttpListenerContext) As Boolean
        Dim percorso As String = ctx.Request.Url.AbsolutePath
        If percorso = "/stop" Then
            Scrivi(ctx, 200, "stopping")
            Return True
        End If

        Dim strQuery As String = Parametro(ctx.Request.RawUrl, "strQuery")
        Console.WriteLine($"{ctx.Request.HttpMethod} {percorso} strQuery={strQuery}")
        Console.Out.Flush()

        Dim m = QuerySelect.Match(If(strQuery, ""))
        If Not m.Success OrElse Not String.Equals(m.Groups("tabella").Value, "mz_LastVersion", StringComparison.OrdinalIgnoreCase) Then
            Scrivi(ctx, 400, "Query not supported by the stand-in: SELECT * FROM mz_LastVersion WHERE CodSoftware='...'")
            Return False
        End If

        Dim riga = CercaVersione(m.Groups("cod").Value)
        If riga Is Nothing Then
            Scrivi(ctx, 200, "")
        Else
            Scrivi(ctx, 200, $"|Major={riga(1)}|Minor={riga(2)}|Revision={riga(3)}|Data={riga(4)}|Aggiornamenti={riga(5)}|")
        End If
        Return False
    End Function

    ' The row of the version table for this CodSoftware (6 fields), or Nothing.
    Private Function CercaVersione(codSoftware As String) As String()
        If Not File.Exists(FileDati) Then Return Nothing
        For Each linea In File.ReadAllLines(FileDati, Encoding.UTF8)
            If linea.Trim() = "" OrElse linea.StartsWith("#") Then Continue For
            Dim campi = linea.Split(New Char() {";"c}, 6)
            If campi.Length < 6 Then Continue For
            If campi(0).Trim() = "CodSoftware" Then Continue For
            If String.Equals(campi(0).Trim(), codSoftware, StringComparison.OrdinalIgnoreCase) Then
                Return campi.Select(Function(c) c.Trim()).ToArray()
            End If
        Next
        Return Nothing
    End Function

    ' Value of a query-string parameter of the raw URL, unescaped, or Nothing.
    Private Function Parametro(rawUrl As String, nome As String) As String
        Dim q = rawUrl.IndexOf("?"c)
        If q < 0 Then Return Nothing
        For Each coppia In rawUrl.Substring(q + 1).Split("&"c)
            Dim u = coppia.IndexOf("="c)
            Dim chiave = If(u < 0, coppia, coppia.Substring(0, u))
            If String.Equals(Uri.UnescapeDataString(chiave.Replace("+", " ")), nome, StringComparison.OrdinalIgnoreCase) Then
                Return If(u < 0, "", Uri.UnescapeDataString(coppia.Substring(u + 1).Replace("+", " ")))
            End If
        Next
        Return Nothing
    End Function

    Private Sub Scrivi(ctx As HttpListenerContext, stato As Integer, testo As String)
        Dim dati = Encoding.UTF8.GetBytes(testo)
        ctx.Response.StatusCode = stato
        ctx.Response.ContentType = "text/plain; charset=utf-8"
        ctx.Response.ContentLength64 = dati.Length
        ctx.Response.OutputStream.Write(dati, 0, dati.Length)
        ctx.Response.OutputStream.Close()
    End Sub

End Module
