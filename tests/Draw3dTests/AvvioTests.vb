Imports System.Windows.Forms
Imports Draw3d_Net9

''' <summary>L'avvio del programma: la finestra principale si apre con le sue barre e le impostazioni salvate.</summary>
Public Class AvvioTests

    ''' <summary>Avvia il programma come fa Main; a finestra aperta (splash chiuso) legge ciò che serve e la chiude.</summary>
    Private Shared Function Avvia(argomenti As String(), leggi As Func(Of FrmDraw, Object), Optional primoAvvio As Boolean = False) As Object
        ' Settings are set before Run, so the startup reads them: update and licence checks go to
        ' a closed local port, and PrimoAvvio decides the first-start path.
        ImpostazioniDiProva()
        Global.Draw3d_Net9.My.MySettings.Default.PrimoAvvio = primoAvvio
        ' una finestra lasciata da altre prove non rifarebbe l'avvio: si parte da una nuova, con una
        ' scheda comandi nuova (quella vecchia è chiusa con la sua finestra)
        Global.Draw3d_Net9.My.MyProject.Forms.FrmDraw = Nothing
        Global.Draw3d_Net9.My.MyProject.Forms.SplashScreen1 = Nothing ' usato come finestra Info: timer spento
        ModDraw3D.CardCmd = New CardComandi
        Dim visto As Object = Nothing
        ' Polls every 500 ms until the main form is visible and is the only open form (splash
        ' closed), so leggi sees the finished startup.
        Dim timer As New Timer With {.Interval = 500}
        AddHandler timer.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of FrmDraw)().FirstOrDefault()
                If f Is Nothing OrElse Not f.Visible OrElse Application.OpenForms.Count > 1 Then Return
                timer.Stop()
                ' An exception here would be raised inside Run's message loop, so it is kept in
                ' visto and rethrown only after Run returns.
                Try
                    visto = leggi(f)
                Catch ex As Exception
                    visto = ex
                End Try
                ' Closing the main form ends Run, which is what lets the blocking call below
                ' return.
                f.Close()
            End Sub
        timer.Start()
        ' Blocks until the main form closes; everything read happens in the timer handler above.
        Call New Global.Draw3d_Net9.My.MyApplication().Run(argomenti)
        ' The window closed with its command card, so later tests get a new one.
        ModDraw3D.CardCmd = New CardComandi
        If TypeOf visto Is Exception Then Throw New Exception("lettura fallita", CType(visto, Exception))
        Return visto
    End Function

    <Fact>
    Public Sub LaFinestraPrincipaleSiApreConBarreAreaDiDisegnoERigaComandi()
        Dim impostazioni = Global.Draw3d_Net9.My.MySettings.Default
        ' The three settings are saved so Finally can restore them even when Avvia throws.
        Dim prima = (impostazioni.passoGrid, impostazioni.DisCubi, impostazioni.HeightBarraSup)
        impostazioni.passoGrid = 2.5F
        impostazioni.DisCubi = False
        impostazioni.HeightBarraSup = 70
        Dim v As Object()
        Try
            v = CType(Avvia(New String() {},
            Function(f) New Object() {
                f.TSdraw.Items.Count > 0 AndAlso f.TSedita.Items.Count > 0 AndAlso f.TSfile.Items.Count > 0,
                f.PictureBox1.Width > 0 AndAlso f.PictureBoxOverlay.Parent Is f.PictureBox1,
                f.TxtComando.Visible AndAlso f.LblComando.Text = "Comando:",
                f.TSpassoGrid.Text, f.FlowLayoutPanel1.Height, TORSALIN.ModD3d25.DCglobale.DisCubi, f.Text}), Object())
        Finally
            impostazioni.passoGrid = prima.Item1
            impostazioni.DisCubi = prima.Item2
            impostazioni.HeightBarraSup = prima.Item3
            ' The startup copied the settings into DCglobale, so those copies are reset too.
            TORSALIN.ModD3d25.DCglobale.passoGrid = prima.Item1
            TORSALIN.ModD3d25.DCglobale.DisCubi = prima.Item2
        End Try

        Assert.True(CBool(v(0)), "barre")
        Assert.True(CBool(v(1)), "area di disegno")
        Assert.True(CBool(v(2)), "riga di comando")
        ' Format follows the current culture, so 2.5 is expected as "2.50" or "2,50", whichever
        ' the form itself produces.
        Assert.Equal(Format(2.5, "0.00"), v(3))
        Assert.Equal(70, v(4))
        Assert.False(CBool(v(5)))
        Assert.Contains("Dimostrativa", CStr(v(6)))
    End Sub

    <Fact>
    Public Sub UnProgettoSullaRigaDiComandoSiApreAllAvvio()
        ' The cube is written to the file, then the connection, the name and the in-memory objects
        ' are cleared, so the count of 1 checked below can only come from the startup reading the
        ' file.
        Dim percorso = NuovoProgetto()
        TORSALIN.ModD3d25.Cubi.Add(New TORSALIN.Cubo With {.Lato = 2})
        TORSALIN.ModFileDB.DB_AggiungiOggetto(TORSALIN.ModD3d25.Cubi(0))
        TORSALIN.ModFileDB.cnn.Close()
        TORSALIN.ModFileDB.NomeProgetto = ""
        TORSALIN.ModD3d25.SvuotaOggetti()

        Dim v = CType(Avvia({percorso}, Function(f) New Object() {TORSALIN.ModFileDB.NomeProgetto, TORSALIN.ModD3d25.Cubi.Count, f.Text}), Object())

        Assert.Equal(percorso, v(0))
        Assert.Equal(1, v(1))
        Assert.Contains(percorso, CStr(v(2)))
    End Sub

    <Fact>
    Public Sub AlPrimoAvvioLoStoricoSottoIlDisegnoScriveIComandi()
        TORSALIN.ModD3d25.DCglobale.RichText = Nothing   ' come all'avvio, senza lo storico di altre prove
        Dim storico = CStr(Avvia(New String() {},
            Function(f)
                f.TxtComando.Text = "?"
                ' OnKeyPress is protected, so it is called through reflection; character 13
                ' (Enter) submits the "?" typed above.
                GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                    Invoke(f.TxtComando, {New KeyPressEventArgs(ChrW(13))})
                Return f.RichTextComandi.Text
            End Function, primoAvvio:=True))

        Assert.Contains("Comandi disponibili:", storico)
    End Sub
End Class
