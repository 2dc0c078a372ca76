''' <summary>
''' Messaggio modale riusato tramite l'istanza predefinita (FrmMsg.ShowDialog): Label1 titolo, Label2
''' testo, Label3 domanda, PictureBox2 immagine, CheckBox1 "Controlla all'Avvio"
''' (My.Settings.ControllaAggiornamenti), Button1 scarica la nuova versione, Button2 chiude.
''' I chiamanti impostano i controlli prima di ShowDialog e non leggono il DialogResult.
''' </summary>
Public Class FrmMsg

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'Apre la pagina del prodotto da cui scaricare la nuova versione
        Dim url As String = "https://www.draw3d-vendor.example/prodotti/software-tecnico/draw3d"
        Try
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show("Impossibile aprire il browser: " & ex.Message)
        End Try
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        ' Scatta anche quando il chiamante imposta Checked dall'impostazione: riscrive lo stesso valore.
        My.Settings.ControllaAggiornamenti = CheckBox1.Checked
        My.Settings.Save()
    End Sub

    Private Sub FrmMsg_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' L'istanza predefinita resta in vita dopo ShowDialog: i controlli che non tutti i chiamanti
        ' impostano tornano come da progetto, così il messaggio "Taglia" (senza Button1) non toglie il
        ' tasto di download al successivo messaggio degli aggiornamenti.
        Button1.Visible = True
        Button2.Text = "Esci"
        PictureBox2.BackgroundImage = My.Resources.Aggiorna
    End Sub

End Class
