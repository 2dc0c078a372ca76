Imports System.Windows.Forms
Imports Draw3d_Net9

''' <summary>L'avvio del programma: la finestra principale si apre con le sue barre e le impostazioni salvate.</summary>
Public Class AvvioTests

    <Fact>
    Public Sub LaFinestraPrincipaleSiApreConBarreAreaDiDisegnoERigaComandi()
        With Global.Draw3d_Net9.My.MySettings.Default
            .PrimoAvvio = False
            .passoGrid = 2.5F
            .DisCubi = False
            .HeightBarraSup = 70
            .URL_Aggiornamenti = "http://127.0.0.1:9/update.php"
        End With

        Dim visto As New Dictionary(Of String, Object)
        Dim timer As New Timer With {.Interval = 500}
        AddHandler timer.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of FrmDraw)().FirstOrDefault()
                If f Is Nothing OrElse Not f.Visible OrElse Application.OpenForms.Count > 1 Then Return
                timer.Stop()
                Try
                visto("barre") = f.TSdraw.Items.Count > 0 AndAlso f.TSedita.Items.Count > 0 AndAlso f.TSfile.Items.Count > 0
                visto("disegno") = f.PictureBox1.Width > 0 AndAlso f.PictureBoxOverlay.Parent Is f.PictureBox1
                visto("comando") = f.TxtComando.Visible AndAlso f.LblComando.Text = "Comando:"
                visto("passo") = f.TSpassoGrid.Text
                visto("altezzaBarra") = f.FlowLayoutPanel1.Height
                visto("cubi") = TORSALIN.ModD3d25.DCglobale.DisCubi
                visto("titolo") = f.Text
                Catch ex As Exception
                    visto("errore") = ex.ToString()
                End Try
                f.Close()
            End Sub
        timer.Start()

        Dim app As New Global.Draw3d_Net9.My.MyApplication
        app.Run(New String() {})

        Assert.False(visto.ContainsKey("errore"), CStr(If(visto.ContainsKey("errore"), visto("errore"), "")))
        Assert.True(CBool(visto("barre")))
        Assert.True(CBool(visto("disegno")))
        Assert.True(CBool(visto("comando")))
        Assert.Equal(Format(2.5, "0.00"), visto("passo"))
        Assert.Equal(70, visto("altezzaBarra"))
        Assert.False(CBool(visto("cubi")))
        Assert.Contains("Dimostrativa", CStr(visto("titolo")))
    End Sub
End Class
