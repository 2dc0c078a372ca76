''' <summary>
''' Finestra iniziale del programma. All'avvio è mostrata con Show() (FrmDraw.ImpostaDatiAvvio) e si
''' chiude da sola al primo Tick di Timer1. Il menu Info la riusa come finestra "Informazioni su":
''' il chiamante ferma Timer1, mostra PicEsci e la apre con ShowDialog; si chiude con PicEsci.
''' A destra (FlpCard) mostra i progetti recenti e i video tutorial.
''' </summary>
Public Class SplashScreen1

    Private Sub SplashScreen1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Nome e versione del programma (Major.Minor.Build, come nel titolo di FrmDraw)
        With My.Application.Info
            LblNome.Text = .Title
            LblVersione.Text = "Versione " & .Version.Major & "." & .Version.Minor & "." & .Version.Build
        End With
        CaricaCard()
    End Sub

    ''' <summary>
    ''' Una RecentFileCard per ogni progetto di My.Settings.UltimiFile (il più recente, l'ultimo
    ''' dell'elenco, per primo) e una TutorialCard per ogni riga di My.Settings.Tutorial.
    ''' Forma di Tutorial: un video per riga, "Titolo|Info|Url" (es. "Primi passi|3 min|https://youtu.be/ID");
    ''' le righe senza i tre campi si saltano. Alla consegna è vuota: nessuna card, nessun download.
    ''' Load torna a ogni ShowDialog della stessa istanza: le card di prima si scartano.
    ''' </summary>
    Private Sub CaricaCard()
        Do While FlpCard.Controls.Count > 0
            FlpCard.Controls(0).Dispose()
        Loop
        If My.Settings.UltimiFile IsNot Nothing Then
            For i As Integer = My.Settings.UltimiFile.Count - 1 To 0 Step -1
                ' un nome vuoto, scritto da versioni precedenti di AggiornaUltimiFile, non è un progetto
                If My.Settings.UltimiFile(i) = "" Then Continue For
                Dim Card As New RecentFileCard With {.FilePath = My.Settings.UltimiFile(i)}
                AddHandler Card.OpenRequested, Sub(Percorso) Card_OpenRequested(Card, Percorso)
                FlpCard.Controls.Add(Card)
            Next
        End If
        For Each Riga As String In My.Settings.Tutorial.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim Campi() As String = Riga.Split("|"c)
            If Campi.Length < 3 Then Continue For
            FlpCard.Controls.Add(New TutorialCard With {.Title = Campi(0), .Info = Campi(1), .Url = Campi(2)})
        Next
    End Sub

    ''' <summary>
    ''' Apre il progetto della card come uno passato sulla riga di comando e chiude la finestra;
    ''' con "#REMOVE#" davanti al percorso lo toglie invece dai recenti (impostazione e schermo).
    ''' </summary>
    Private Sub Card_OpenRequested(Card As RecentFileCard, Percorso As String)
        If Percorso.StartsWith("#REMOVE#") Then
            My.Settings.UltimiFile.Remove(Percorso.Substring("#REMOVE#".Length))
            My.Settings.Save()
            Card.Dispose()
        Else
            ' Come Apri: prima l'anteprima del progetto che si lascia
            If ModFileDB.NomeProgetto <> "" Then SalvaPreviewProgetto(My.Forms.FrmDraw.PictureBox1)
            My.Forms.FrmDraw.ApriFileDaCommandLine(Percorso)
            Me.Close()
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Il Tick arriva solo quando il ciclo dei messaggi gira, cioè a caricamento di FrmDraw
        ' terminato: la finestra resta visibile almeno per tutto l'avvio. Finché un dialogo modale la
        ' disabilita, Close non avrebbe effetto: si riprova al Tick successivo.
        If Not Me.Enabled Then Return
        Timer1.Enabled = False
        Me.Close()
    End Sub

    Private Sub PicEsci_Click(sender As Object, e As EventArgs) Handles PicEsci.Click
        Me.Close()
    End Sub

End Class
