Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Draw3d_Net9

''' <summary>
''' Controllo aggiornamenti e attivazione del software contro i server sostitutivi di stubs/
''' (UpdateServer, LicenceServer), avviati da ogni prova su una porta locale libera e fermati alla fine.
''' </summary>
Public Class ServerTests

    <Fact>
    Public Sub ControllaAggiornamentiSegnalaLaNuovaVersioneEIlCheckBoxScriveLImpostazione()
        ' The stub's rows are built from the running version, so the test does not depend on a
        ' fixed version number.
        Dim v = Global.Draw3d_Net9.My.MyProject.Application.Info.Version
        Dim testo As String = Nothing, domanda As String = Nothing
        ' Major + 1 makes the server version newer than the running one.
        Using srv As New ServerDiProva("UpdateServer", $"Draw3D;{v.Major + 1};0;0;01/02/2030;nuovi comandi")
            ImpostazioniDiProva()
            With Global.Draw3d_Net9.My.MySettings.Default
                ' The user setting is saved here and put back in Finally, because the dialog's
                ' checkbox writes to it.
                Dim controlla = .ControllaAggiornamenti
                .URL_Aggiornamenti = srv.Url & "update.php"
                .ControllaAggiornamenti = True
                Try
                    ' The handler must be registered before the check runs, because the dialog
                    ' appears while ControllaAggiornamenti is running.
                    AlProssimoForm(Of FrmMsg)(
                        Sub(f)
                            testo = f.Label2.Text
                            domanda = f.Label3.Text
                            ' Unticking the checkbox before closing is what must turn off the
                            ' ControllaAggiornamenti setting.
                            f.CheckBox1.Checked = False
                            f.Button2.PerformClick()
                        End Sub)
                    ModDraw3D.ControllaAggiornamenti(True)

                    Assert.Equal("Scaricare Nuova Versione?", domanda)
                    ' The new version is shown as Major.Minor.Revision from the stub's row.
                    Assert.Contains($"{v.Major + 1}.0.0", testo)
                    Assert.Contains("01/02/2030", testo)
                    Assert.False(.ControllaAggiornamenti)
                Finally
                    .ControllaAggiornamenti = controlla
                End Try
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ControllaAggiornamentiDiceAggiornataQuandoIlServerHaLaStessaVersione()
        Dim v = Global.Draw3d_Net9.My.MyProject.Application.Info.Version
        Dim testo As String = Nothing, domanda As String = Nothing, scarica As Boolean = True
        ' The row repeats the running Major.Minor.Build, so no update is due.
        Using srv As New ServerDiProva("UpdateServer", $"Draw3D;{v.Major};{v.Minor};{v.Build};01/02/2020;")
            ImpostazioniDiProva()
            Global.Draw3d_Net9.My.MySettings.Default.URL_Aggiornamenti = srv.Url & "update.php"
            AlProssimoForm(Of FrmMsg)(
                Sub(f)
                    testo = f.Label2.Text
                    domanda = f.Label3.Text
                    ' Button1's visibility shows whether a download is offered.
                    scarica = f.Button1.Visible
                    f.Button2.PerformClick()
                End Sub)
            ModDraw3D.ControllaAggiornamenti(True)
        End Using

        Assert.Equal("", domanda)
        Assert.False(scarica)
        Assert.Contains("è aggiornata", testo)
        Assert.Contains($"Versione disponibile online        {v.Major}.{v.Minor}.{v.Build}", testo)
    End Sub

    <Fact>
    Public Sub ControllaAggiornamentiSegnalaIlServerCheNonRisponde()
        Dim testo As String = Nothing
        ImpostazioniDiProva()
        ' A freshly freed port with nothing listening makes the connection fail.
        Global.Draw3d_Net9.My.MySettings.Default.URL_Aggiornamenti = $"http://127.0.0.1:{PortaLibera()}/update.php"
        AlProssimoForm(Of Form)(Sub(f)
                                    ' The text is read through reflection before the message box
                                    ' is closed.
                                    testo = TestoMessaggio(f)
                                    f.Close()
                                End Sub, "Controlla gli Aggiornamenti")
        ModDraw3D.ControllaAggiornamenti(True)

        Assert.StartsWith("Impossibile connettersi al Server.", testo)
    End Sub

    <Fact>
    Public Sub AttivaSoftwareConCodiceRifiutatoLasciaLicenzaVuotaETitoloDimostrativa()
        Dim testo As String = Nothing
        ' No data rows are passed, so the stub starts without a --dati file.
        Using srv As New ServerDiProva("LicenceServer")
            Dim f = FinestraConProgetto()
            With Global.Draw3d_Net9.My.MySettings.Default
                ' The stored licence is cleared for the test and restored in Finally.
                Dim licenza = .Licenza
                .Licenza = ""
                .URL_Licenza = srv.Url & "licenza"
                Try
                    ' The first form is the code entry box. The handler for the server's reply is
                    ' registered before the OK click, because the reply appears during that click.
                    AlProssimoForm(Of Form)(
                        Sub(ib)
                            ib.Controls.OfType(Of TextBox)().Single().Text = "PROVA-0000-0000"
                            ' poi il messaggio con la risposta del server, stesso titolo
                            AlProssimoForm(Of Form)(Sub(m)
                                                        testo = TestoMessaggio(m)
                                                        m.Close()
                                                    End Sub, "Attiva Software")
                            CType(ib.AcceptButton, Button).PerformClick()
                        End Sub, "Attiva Software")
                    f.AttivaSoftwareToolStripMenuItem.PerformClick()

                    Assert.Contains("non è stato accettato dal Server", testo)
                    Assert.Equal("", .Licenza)
                    ' A refused code keeps the demo wording in the main window's title.
                    Assert.Contains("Dimostrativa", f.Text)
                Finally
                    .Licenza = licenza
                End Try
            End With
        End Using
    End Sub




    ''' <summary>Il testo di un MsgBox: sotto Mono è il campo privato msgbox_text del suo form.</summary>
    Private Shared Function TestoMessaggio(f As Form) As String
        Dim campo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' When the field does not exist the result is Nothing, and the caller's text assertions
        ' then fail.
        Return If(campo Is Nothing, Nothing, CStr(campo.GetValue(f)))
    End Function

    Private Shared Function PortaLibera() As Integer
        ' Port 0 makes the OS choose a free loopback port, and the listener is stopped at once so
        ' that the stub can bind the port.
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim porta = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return porta
    End Function

    ''' <summary>
    ''' Un server sostitutivo di stubs/ avviato con mono su una porta libera, con --stdin (si ferma quando
    ''' gli si chiude lo standard input) e, se date, le righe della sua tabella in un file temporaneo.
    ''' </summary>
    Private NotInheritable Class ServerDiProva
        Implements IDisposable

        ''' <summary>
        ''' The stub process: closing its standard input stops it.
        ''' </summary>
        Private ReadOnly Proc As Process
        ''' <summary>
        ''' The temporary data file; it is Nothing when no rows were given, and Dispose deletes it
        ''' otherwise.
        ''' </summary>
        Private ReadOnly FileDati As String
        ''' <summary>
        ''' Ends with "/", so callers append the page name, such as "update.php".
        ''' </summary>
        Public ReadOnly Url As String

        Public Sub New(nome As String, ParamArray righe As String())
            Dim porta = PortaLibera()
            Dim argomenti = $"""{Eseguibile(nome)}"" {porta} --stdin"
            ' The data file gets a header line followed by the given rows, and is passed with
            ' --dati.
            If righe.Length > 0 Then
                FileDati = IO.Path.GetTempFileName()
                IO.File.WriteAllLines(FileDati, {"CodSoftware;Major;Minor;Revision;Data;Aggiornamenti"}.Concat(righe))
                argomenti &= $" --dati ""{FileDati}"""
            End If
            ' Standard input is redirected so that Dispose can stop the server by closing it;
            ' standard output is read for the startup line.
            Proc = Process.Start(New ProcessStartInfo("mono", argomenti) With {
                .UseShellExecute = False, .RedirectStandardInput = True,
                .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' The server counts as started only when its first output line, received within 15 s,
            ' contains " listening on ". If it exited, its error output goes into the exception.
            Dim riga = Proc.StandardOutput.ReadLineAsync()
            If Not riga.Wait(15000) OrElse riga.Result Is Nothing OrElse Not riga.Result.Contains(" listening on ") Then
                Dim errore = If(Proc.HasExited, Proc.StandardError.ReadToEnd(), "nessuna risposta")
                ' The caller's Using never gets the object when the constructor throws, so the
                ' process and the data file are cleaned up here first.
                Dispose()
                Throw New InvalidOperationException($"{nome} non partito: {errore}")
            End If
            Url = $"http://127.0.0.1:{porta}/"
        End Sub

        ''' <summary>L'eseguibile costruito con le prove (ProjectReference): accanto a esse o in stubs/nome/bin.</summary>
        Private Shared Function Eseguibile(nome As String) As String
            Dim dirProve = IO.Path.GetDirectoryName(GetType(ServerTests).Assembly.Location)
            Dim exe = IO.Path.Combine(dirProve, nome & ".exe")
            ' The executable is looked for first next to the test assembly.
            If IO.File.Exists(exe) Then Return exe
            ' tests/Draw3dTests/bin/<Configurazione>/net48 -> stubs/<nome>/bin/<Configurazione>/net48
            Dim d = New IO.DirectoryInfo(dirProve)
            ' The configuration name is the folder above the framework folder of the test output.
            Dim config = d.Parent.Name
            ' The search walks up from the test folder until a directory holds stubs/<nome>; it
            ' throws if the root is reached first.
            Do Until d Is Nothing OrElse IO.Directory.Exists(IO.Path.Combine(d.FullName, "stubs", nome))
                d = d.Parent
            Loop
            If d Is Nothing Then Throw New IO.FileNotFoundException(nome & ".exe non trovato")
            Return IO.Path.Combine(d.FullName, "stubs", nome, "bin", config, "net48", nome & ".exe")
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                ' A graceful stop by closing standard input, then a kill if the process is still
                ' running after 5 s.
                If Not Proc.HasExited Then
                    Proc.StandardInput.Close()
                    If Not Proc.WaitForExit(5000) Then Proc.Kill()
                End If
            Finally
                ' The process handle is released and the data file deleted even if stopping
                ' failed.
                Proc.Dispose()
                If FileDati IsNot Nothing Then IO.File.Delete(FileDati)
            End Try
        End Sub
    End Class
End Class
