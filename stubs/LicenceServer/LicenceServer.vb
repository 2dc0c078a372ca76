' Stand-in for the vendor's licence server (the address in My.Settings.URL_Licenza that Draw3D's
' "Attiva Software" asks, ModDraw3D.AttivaSoftware / VerificaLicenza): the real server cannot be had
' here. It holds no keys and ALWAYS REFUSES: whatever code it is sent, the answer is
'     |Esito=KO|Messaggio=Codice di Licenza non valido.|
' (the program stores the code only on "|Esito=OK|", which this server never sends).
' It listens on http://127.0.0.1:<port>/ only; the program's request is
'     GET /<any path>?CodSoftware=Draw3D&Licenza=<code>
'
' Usage: LicenceServer.exe [port] [--stdin]     (port 8766 when not given)
' It writes one line "LicenceServer listening on http://127.0.0.1:<port>/" once it is ready.
' It stops on a GET /stop, or, with --stdin, when its standard input is closed.

Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Module Programma

    Private Const Rifiuto As String = "|Esito=KO|Messaggio=Codice di Licenza non valido.|"

    Function Main(args As String()) As Integer
        Dim porta As Integer = 8766
        Dim osservaStdin As Boolean = False

        For Each a In args
            If a = "--stdin" Then
                osservaStdin = True
            ElseIf Not Integer.TryParse(a, porta) Then
                Console.Error.WriteLine("Usage: LicenceServer.exe [port] [--stdin]")
                Return 2
            End If
        Next

        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{porta}/")
        Try
            listener.Start()
        Catch ex As Exception
            Console.Error.WriteLine($"LicenceServer: cannot listen on port {porta}: {ex.Message}")
            Return 1
        End Try

        If osservaStdin Then
            Dim t As New Thread(Sub()
                                    Try
                                        Do While Console.In.ReadLine() IsNot Nothing
                                        Loop
                                    Catch
                                    End Try
                                    Console.WriteLine("LicenceServer: standard input closed, stopping")
                                    listener.Close()
                                    Environment.Exit(0)
                                End Sub)
            t.IsBackground = True
            t.Start()
        End If

        Console.WriteLine($"LicenceServer listening on http://127.0.0.1:{porta}/ (refuses every code)")
        Console.Out.Flush()

        Do
            Dim ctx As HttpListenerContext
            Try
                ctx = listener.GetContext()
            Catch
                Exit Do
            End Try
            Try
                If ctx.Request.Url.AbsolutePath = "/stop" Then
                    Scrivi(ctx, "stopping")
                    Exit Do
                End If
                ' The code is not logged nor looked at: every request is refused.
                Console.WriteLine($"{ctx.Request.HttpMethod} {ctx.Request.Url.AbsolutePath} -> refused")
                Console.Out.Flush()
                Scrivi(ctx, Rifiuto)
            Catch ex As Exception
                Console.WriteLine("LicenceServer: " & ex.Message)
            End Try
        Loop

        listener.Close()
        Console.WriteLine("LicenceServer stopped")
        Return 0
    End Function

    Private Sub Scrivi(ctx As HttpListenerContext, testo As String)
        Dim dati = Encoding.UTF8.GetBytes(testo)
        ctx.Response.StatusCode = 200
        ctx.Response.ContentType = "text/plain; charset=utf-8"
        ctx.Response.ContentLength64 = dati.Length
        ctx.Response.OutputStream.Write(dati, 0, dati.Length)
        ctx.Response.OutputStream.Close()
    End Sub

End Module
