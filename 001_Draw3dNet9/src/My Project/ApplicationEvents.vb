Namespace My
    ' Per MyApplication sono disponibili gli eventi seguenti:
    ' Startup: generato all'avvio dell'applicazione, prima della creazione del form di avvio.
    ' Shutdown: generato dopo la chiusura di tutti i form dell'applicazione.
    ' UnhandledException: generato se nell'applicazione si verifica un'eccezione non gestita.
    ' StartupNextInstance: generato all'avvio di un'applicazione a istanza singola già attiva.
    ' NetworkAvailabilityChanged: generato quando la connessione di rete viene connessa o disconnessa.
    Partial Friend Class MyApplication

        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' File progetto passato sulla riga di comando: si apre a form caricata (dopo Form1_Load,
            ' che imposta i dati di avvio) e prima di Shown, che così non mostra la vista iniziale.
            If e.CommandLine.Count > 0 Then
                Dim NomeFile As String = e.CommandLine(0)
                AddHandler My.Forms.FrmDraw.Load, Sub(s, a) My.Forms.FrmDraw.ApriFileDaCommandLine(NomeFile)
            End If
        End Sub

    End Class
End Namespace
