Imports System.Windows.Forms
Imports Draw3d_Net9
Imports TORSALIN.ModFileDB

''' <summary>
''' Ambiente comune dei test: un progetto nuovo in una cartella temporanea, la finestra principale
''' aperta come la apre il programma, l'attesa degli eventi e la risposta ai dialoghi modali.
''' </summary>
Public Module Ambiente

    Sub New()
        AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf SenzaFinalizzatoriDelleBarre
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf SenzaFinalizzatoriDelleBarre
    End Sub

    ''' <summary>
    ''' La finestra principale resta aperta fino alla fine delle prove (FinestraConProgetto): sotto Mono,
    ''' allo scaricamento, il finalizzatore di una ToolStripTextBox rifà il layout della sua barra già
    ''' finalizzata e l'eccezione chiude il runner prima del riepilogo. Le caselle delle barre dei form
    ''' aperti non vanno finalizzate.
    ''' </summary>
    Private Sub SenzaFinalizzatoriDelleBarre(sender As Object, e As EventArgs)
        Dim conFigli As Func(Of Control, IEnumerable(Of Control)) = Nothing
        conFigli = Function(c) {c}.Concat(c.Controls.Cast(Of Control)().SelectMany(Function(x) conFigli(x)))
        For Each f In Application.OpenForms.Cast(Of Form)().ToArray()
            For Each ospite In conFigli(f).OfType(Of ToolStrip)().SelectMany(Function(t) t.Items.OfType(Of ToolStripControlHost)())
                GC.SuppressFinalize(ospite)
                GC.SuppressFinalize(ospite.Control)
            Next
        Next
    End Sub

    ''' <summary>Crea e apre un progetto vuoto con lo schema del programma; ne restituisce il percorso.</summary>
    Public Function NuovoProgetto() As String
        If cnn IsNot Nothing AndAlso cnn.State <> ConnectionState.Closed Then cnn.Close()
        Dim percorso = IO.Path.Combine(IO.Path.GetTempPath(), "d3d_" & Guid.NewGuid().ToString("N") & ".d3d")
        NomeProgetto = percorso
        CreaDatabaseProgetto()
        LeggiFile()
        Return percorso
    End Function

    ''' <summary>Un file PNG di 8×8 pixel tutti del colore dato, nella cartella temporanea; ne restituisce il percorso.</summary>
    Public Function FileImmagine(colore As Color) As String
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "d3d_" & Guid.NewGuid().ToString("N") & ".png")
        Using b As New Bitmap(8, 8)
            Using g = Graphics.FromImage(b)
                g.Clear(colore)
            End Using
            b.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    ''' <summary>Impostazioni che tengono le prove lontane dalla rete: il controllo aggiornamenti va su una porta chiusa.</summary>
    Public Sub ImpostazioniDiProva()
        With Global.Draw3d_Net9.My.MySettings.Default
            .PrimoAvvio = False
            .URL_Aggiornamenti = "http://127.0.0.1:9/update.php"
            .URL_Licenza = "http://127.0.0.1:9/licenza"
        End With
    End Sub

    ''' <summary>La finestra principale (istanza predefinita) mostrata, con un progetto nuovo aperto.</summary>
    Public Function FinestraConProgetto() As FrmDraw
        ImpostazioniDiProva()
        Dim f = Global.Draw3d_Net9.My.MyProject.Forms.FrmDraw
        If Not f.Visible Then f.Show()
        Attendi(Function() f.Visible)
        NuovoProgetto()
        f.ImpostaMenu()
        ModDraw3D.refreshDraw()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Elabora gli eventi finché la condizione vale o scade il tempo.</summary>
    Public Function Attendi(condizione As Func(Of Boolean), Optional ms As Integer = 5000) As Boolean
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do
            Application.DoEvents()
            If condizione() Then Return True
            Threading.Thread.Sleep(20)
        Loop While sw.ElapsedMilliseconds < ms
        Return False
    End Function

    ''' <summary>
    ''' Esegue azione sul primo form di tipo T (e col titolo dato, se c'è: così anche un MsgBox o un
    ''' InputBox, che non hanno classe propria) che si apre, anche modale, mentre gira codice; il form
    ''' resta aperto se azione non lo chiude.
    ''' </summary>
    Public Sub AlProssimoForm(Of T As Form)(azione As Action(Of T), Optional titolo As String = Nothing)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(x) x.Visible AndAlso (titolo Is Nothing OrElse x.Text = titolo))
                If f Is Nothing Then Return
                timer.Stop()
                timer.Dispose()
                azione(f)
            End Sub
        timer.Start()
    End Sub
End Module
