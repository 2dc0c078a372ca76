''' <summary>
''' Finestra iniziale del programma. All'avvio è mostrata con Show() (FrmDraw.ImpostaDatiAvvio) e si
''' chiude da sola al primo Tick di Timer1. Il menu Info la riusa come finestra "Informazioni su":
''' il chiamante ferma Timer1, mostra PicEsci e la apre con ShowDialog; si chiude con PicEsci.
''' </summary>
Public Class SplashScreen1

    Private Sub SplashScreen1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Nome e versione del programma (Major.Minor.Build, come nel titolo di FrmDraw)
        With My.Application.Info
            LblNome.Text = .Title
            LblVersione.Text = "Versione " & .Version.Major & "." & .Version.Minor & "." & .Version.Build
        End With
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Il Tick arriva solo quando il ciclo dei messaggi gira, cioè a caricamento di FrmDraw
        ' terminato: la finestra resta visibile almeno per tutto l'avvio.
        Timer1.Enabled = False
        Me.Close()
    End Sub

    Private Sub PicEsci_Click(sender As Object, e As EventArgs) Handles PicEsci.Click
        Me.Close()
    End Sub

End Class
