Imports System.Windows.Forms
Imports Draw3d_Net9
Imports TORSALIN.ModFileDB

''' <summary>
''' Le schede degli oggetti (linea, polilinea, cerchio, arco, cubo, parallelepipedo, sfera, cilindro,
''' cono, piramide) aperte come le apre il programma: dal menu Inserisci per un oggetto nuovo, da
''' ApriSchedaOggetto (barra delle proprietà, FrmDB) per uno esistente. Il pulsante di registrazione
''' porta l'oggetto nella lista del disegno e nel file di progetto.
''' </summary>
Public Class DialoghiATests
    Implements IDisposable

    ''' <summary>Eccezioni e finestre inattese (messaggi, schede rimaste aperte) durante la prova.</summary>
    Private ReadOnly errori As New List(Of String)
    Private ReadOnly guardia As New Timer With {.Interval = 500}
    Private ReadOnly aperteDa As New Dictionary(Of Form, Date)
    Private ReadOnly posizione As Point

    Public Sub New()
        With Global.Draw3d_Net9.My.MySettings.Default
            posizione = New Point(.FrmOggetti_Left, .FrmOggetti_Top)
        End With
        AddHandler Application.ThreadException, AddressOf RegistraEccezione
        AddHandler guardia.Tick, AddressOf ChiudiFinestreInattese
        guardia.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        guardia.Stop()
        guardia.Dispose()
        RemoveHandler Application.ThreadException, AddressOf RegistraEccezione
        ModDraw3D.CancellaComando()
        With Global.Draw3d_Net9.My.MySettings.Default
            .FrmOggetti_Left = posizione.X
            .FrmOggetti_Top = posizione.Y
        End With
    End Sub

    Private Sub RegistraEccezione(sender As Object, e As Threading.ThreadExceptionEventArgs)
        errori.Add(e.Exception.ToString())
    End Sub

    ''' <summary>
    ''' Un messaggio modale (conferma d'uscita, errore di disegno) o una scheda aperta da più di 10 s
    ''' fermerebbe la prova: si chiude e si annota.
    ''' </summary>
    Private Sub ChiudiFinestreInattese(sender As Object, e As EventArgs)
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is FrmDraw OrElse TypeOf f Is SplashScreen1 Then Continue For
            If Not aperteDa.ContainsKey(f) Then aperteDa(f) = Now
            If f.GetType().Assembly Is GetType(FrmDraw).Assembly AndAlso (Now - aperteDa(f)).TotalSeconds < 10 Then Continue For
            ' Il testo di un messaggio di Mono sta in un campo privato di MessageBoxForm
            Dim testo = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)
            errori.Add("finestra inattesa: " & f.GetType().Name & " '" & f.Text & "' " & CStr(testo))
            f.Close()
        Next
    End Sub

    ''' <summary>
    ''' Apre la scheda T con apri (voce di menu o ApriSchedaOggetto), vi esegue compila (campi,
    ''' anteprima, registrazione) mentre è modale e attende il ridisegno della finestra principale.
    ''' </summary>
    Private Sub Scheda(Of T As Form)(apri As Action, compila As Action(Of T))
        AlProssimoForm(Of T)(Sub(f)
                                 Try
                                     compila(f)
                                 Catch ex As Exception
                                     errori.Add(ex.ToString())
                                 End Try
                             End Sub)
        apri()
        Assert.True(Attendi(Function() Not ModDraw3D.Redraw), "la finestra principale non si è ridisegnata")
        Assert.True(errori.Count = 0, String.Join(vbLf, errori))
        Assert.False(Application.OpenForms.OfType(Of T)().Any(), GetType(T).Name & " è rimasta aperta")
    End Sub

    ''' <summary>Disegna l'anteprima come la disegna la sua Paint: un errore della libreria esce da qui.</summary>
    Private Shared Sub Anteprima(pic As PictureBox)
        Using bmp As New Bitmap(pic.Width, pic.Height)
            pic.DrawToBitmap(bmp, New Rectangle(Point.Empty, pic.Size))
        End Using
    End Sub

    <Fact>
    Public Sub LineaEPolilineaDalMenuInserisciVannoNelDisegnoENelFile()
        Dim frm = FinestraConProgetto()

        Scheda(Of FrmLinea)(AddressOf frm.LineaToolStripMenuItem.PerformClick,
            Sub(f)
                f.TextBox4.Text = "10" : f.TextBox5.Text = "5"
                Anteprima(f.PicLinea)
                f.Button1.PerformClick()
            End Sub)
        Dim linea = Assert.Single(Linee)
        Assert.Equal(5, linea.Punto2.Y)
        Assert.Equal(10, DB_LeggiLinea(linea.ID).Punto2.X)

        ' Tre punti dal pannello dei punti; "Chiudi" chiude il pannello, non la scheda
        Scheda(Of FrmPolilinea)(AddressOf frm.PolilineaToolStripMenuItem.PerformClick,
            Sub(f)
                For Each p In {"0;0;0", "4;0;0", "4;3;1"}
                    f.TSadd.PerformClick()
                    Dim xyz = p.Split(";"c)
                    f.TextBox1.Text = xyz(0) : f.TextBox2.Text = xyz(1) : f.TextBox3.Text = xyz(2)
                    f.BtnRegPunto.PerformClick()
                    f.BtnAnnullaPunto.PerformClick()
                Next
                f.Button1.PerformClick()
            End Sub)
        Dim polilinea = Assert.Single(Polilinee)
        Assert.Equal(3, polilinea.Punti.Count)
        Dim letta = DB_LeggiPolilinea(polilinea.ID)
        Assert.Equal(3, letta.Punti.Count)
        Assert.Equal(1, letta.Punti(2).Z)
    End Sub

    <Fact>
    Public Sub CerchioEArcoDalMenuInserisciVannoNelDisegnoENelFile()
        Dim frm = FinestraConProgetto()

        Scheda(Of FrmCerchio)(AddressOf frm.CerchioToolStripMenuItem.PerformClick,
            Sub(f)
                f.TextBox1.Text = "2" : f.TextBox4.Text = "3"
                Anteprima(f.PicCerchio)
                f.Button1.PerformClick()
            End Sub)
        Dim cerchio = Assert.Single(Cerchi)
        Assert.Equal(3, cerchio.Raggio)
        Assert.Equal(2, DB_LeggiCerchio(cerchio.ID).Centro.X)

        Scheda(Of FrmArco)(AddressOf frm.ArcoToolStripMenuItem.PerformClick,
            Sub(f)
                f.TextBox1.Text = "5" : f.TextBox5.Text = "5"
                Anteprima(f.PicArco)
                f.Button1.PerformClick()
            End Sub)
        Dim arco = Assert.Single(Archi)
        Assert.Equal(5, DB_LeggiArco(arco.ID).PuntoFine.Y)
    End Sub

    <Fact>
    Public Sub CuboParallelepipedoESferaDalMenuInserisciVannoNelDisegnoENelFile()
        Dim frm = FinestraConProgetto()

        Scheda(Of FrmCuboP)(AddressOf frm.CuboToolStripMenuItem.PerformClick,
            Sub(f)
                Assert.False(f.TextBox8.Visible)
                f.TextBox7.Text = "2"
                Anteprima(f.PicCuboP)
                f.Button1.PerformClick()
            End Sub)
        Assert.Equal(2, DB_LeggiCubo(Assert.Single(Cubi).ID).Lato)

        ' La stessa scheda, aperta come parallelepipedo, registra le tre dimensioni
        Scheda(Of FrmCuboP)(AddressOf frm.ParallelepipedoToolStripMenuItem.PerformClick,
            Sub(f)
                f.TextBox7.Text = "2" : f.TextBox8.Text = "3" : f.TextBox9.Text = "4"
                Anteprima(f.PicCuboP)
                f.Button1.PerformClick()
            End Sub)
        Dim par = DB_LeggiParallelepipedo(Assert.Single(Parallelepipedi).ID)
        Assert.Equal({2.0F, 3.0F, 4.0F}, {par.Lunghezza, par.Larghezza, par.Altezza})
        Assert.Single(Cubi)

        Scheda(Of FrmSfera)(AddressOf frm.SferaToolStripMenuItem.PerformClick,
            Sub(f)
                f.TextBox3.Text = "1" : f.TextBox4.Text = "2"
                Anteprima(f.PicSfera)
                f.Button1.PerformClick()
            End Sub)
        Dim sfera = DB_LeggiSfera(Assert.Single(Sfere).ID)
        Assert.Equal(2, sfera.Raggio)
        Assert.Equal(1, sfera.Centro.Z)
    End Sub

    <Fact>
    Public Sub CilindroConoEPiramideDalMenuInserisciVannoNelDisegnoENelFile()
        Dim frm = FinestraConProgetto()

        Scheda(Of FrmCilindro)(AddressOf frm.CilindroToolStripMenuItem.PerformClick,
            Sub(f)
                f.TextBox6.Text = "4" : f.TextBox7.Text = "1,5"
                Anteprima(f.PicCilindro)
                f.Button1.PerformClick()
            End Sub)
        Dim cilindro = DB_LeggiCilindro(Assert.Single(Cilindri).ID)
        Assert.Equal(1.5, cilindro.Raggio)
        Assert.Equal(4, cilindro.Punto2.Z)

        ' FrmConoP: il cono dal suo menu, la piramide (con l'angolo) dal suo
        Scheda(Of FrmConoP)(AddressOf frm.ConoToolStripMenuItem.PerformClick,
            Sub(f)
                f.TextBox6.Text = "4" : f.TextBox7.Text = "1"
                Anteprima(f.PicConoP)
                f.Button1.PerformClick()
            End Sub)
        Assert.Equal(4, DB_LeggiCono(Assert.Single(Coni).ID).Vertice.Z)

        Scheda(Of FrmConoP)(AddressOf frm.PiramideToolStripMenuItem.PerformClick,
            Sub(f)
                f.TextBox6.Text = "4" : f.TextBox7.Text = "2" : f.TextBox8.Text = "30"
                Anteprima(f.PicConoP)
                f.Button1.PerformClick()
            End Sub)
        Dim piramide = DB_LeggiPiramide(Assert.Single(Piramidi).ID)
        Assert.Equal(2, piramide.BaseLato)
        Assert.Equal(30, piramide.Angolo)
        Assert.Single(Coni)
    End Sub

    <Fact>
    Public Sub UnaSferaEsistenteModificataDallaSchedaCambiaNelDisegnoENelFile()
        FinestraConProgetto()
        Dim sfera As New Sfera With {.Raggio = 2}
        Sfere.Add(sfera)
        DB_AggiungiSfera(sfera, -1, Nothing)

        Dim risposta As DialogResult
        Scheda(Of FrmSfera)(Sub() risposta = ModDraw3D.ApriSchedaOggetto("Sfera", "Modifica", sfera.ID),
            Sub(f)
                Assert.Equal("2", f.TextBox4.Text)
                f.TextBox4.Text = "7"
                f.Button1.PerformClick()
            End Sub)

        Assert.Equal(DialogResult.OK, risposta)
        Assert.Equal(7, Assert.Single(Sfere).Raggio)
        Assert.Equal(7, DB_LeggiSfera(sfera.ID).Raggio)
    End Sub

    <Fact>
    Public Sub UnCerchioEliminatoDallaSchedaSparisceDalDisegnoEDalFile()
        FinestraConProgetto()
        Dim resta As New Cerchio With {.Raggio = 1}
        Dim via As New Cerchio With {.Raggio = 4}
        For Each c In {resta, via}
            Cerchi.Add(c)
            DB_AggiungiCerchio(c, -1, Nothing)
        Next

        ' Come FrmDB: il nome della tabella e l'azione "Elimina"
        Scheda(Of FrmCerchio)(Sub() ModDraw3D.ApriSchedaOggetto("Cerchi", "Elimina", via.ID),
            Sub(f) f.Button1.PerformClick())

        Assert.Same(resta, Assert.Single(Cerchi))
        Assert.Null(DB_LeggiCerchio(via.ID))
        Assert.NotNull(DB_LeggiCerchio(resta.ID))
    End Sub
End Class
