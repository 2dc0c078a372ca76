Imports System.Reflection
Imports System.Windows.Forms
Imports Draw3d_Net9
Imports TORSALIN.ModFileDB

''' <summary>
''' I lavori della finestra principale come li fa l'utente: un comando avviato dal suo pulsante e
''' completato con i punti scritti nella riga di comando, viste e visibilità dai menu, annulla/ripeti,
''' una proprietà scritta nella barra laterale, Sposta/Copia/Estrudi dalla scheda comandi.
''' </summary>
Public Class FinestraTests
    Implements IDisposable

    Private ReadOnly f As FrmDraw
    ''' <summary>Messaggi o dialoghi comparsi durante la prova: chiusi e riportati come errore.</summary>
    Private ReadOnly dialoghi As New List(Of String)
    Private ReadOnly guardia As New Timer With {.Interval = 300}

    ''' <summary>
    ''' xUnit builds a new instance of this class for every test and calls Dispose after it, so the
    ''' window set-up, the guard timer and the dialog list are per test.
    ''' </summary>
    Public Sub New()
        f = FinestraConProgetto()
        ModDraw3D.CancellaComando()     ' nessun comando lasciato da altre prove (es. "Evidenzia" dal Database)
        ' The handler is attached before Start, so the first tick already closes dialogs.
        AddHandler guardia.Tick, AddressOf ChiudiDialoghi
        guardia.Start()
    End Sub

    ''' <summary>
    ''' Stops and disposes the timer before asserting, so no dialog can be added or closed after the
    ''' check. It cancels any pending command so the next test starts from none.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        guardia.Stop()
        guardia.Dispose()
        ModDraw3D.CancellaComando()
        ' Any dialog that the guard caught during the test fails it, and the message lists the
        ' recorded descriptions one per line. A test that expects a dialog must clear the list
        ' itself, as the Properties Enter test does.
        Assert.True(dialoghi.Count = 0, String.Join(vbLf, dialoghi))
    End Sub

    Private Sub ChiudiDialoghi(sender As Object, e As EventArgs)
        ' ToList takes a snapshot because Close changes Application.OpenForms while it is being
        ' enumerated. Hidden forms, the main window and the splash screen are left alone.
        For Each d In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso Not TypeOf x Is FrmDraw AndAlso Not TypeOf x Is SplashScreen1).ToList()
            ' The description starts with the form's type name followed by a space, which lets a
            ' test take it back with Split(" "c)(0).
            dialoghi.Add(d.GetType().Name & " " & d.Text & ": " & String.Join(" ", d.Controls.Cast(Of Control).Select(Function(c) c.Text)))
            d.Close()
        Next
    End Sub

    ''' <summary>Scrive il testo nella riga di comando e preme Invio (evento KeyPress).</summary>
    Private Sub Scrivi(testo As String)
        ' Setting Text alone does not run the command. The KeyPress with character 13 (Enter) is
        ' what makes the window read the line.
        f.TxtComando.Text = testo
        Evento(f.TxtComando, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Solleva l'evento del controllo come farebbe Windows Forms (metodo On...).</summary>
    Private Shared Sub Evento(c As Control, metodo As String, e As EventArgs)
        ' The On... handlers are protected, hence NonPublic. The overload is matched on the exact
        ' runtime type of e, for example KeyPressEventArgs for OnKeyPress. If no method matches,
        ' GetMethod returns Nothing and Invoke throws, which fails the test.
        c.GetType().GetMethod(metodo, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public,
                              Nothing, {e.GetType()}, Nothing).Invoke(c, {e})
    End Sub

    Private Sub ClicDestro()
        ' The pixel (10,10) is arbitrary. The tests use this right click to close a selection
        ' step, for example after picking the boundary edges in Extend and Trim.
        Evento(f.PictureBoxOverlay, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 10, 10, 0))
    End Sub

    ''' <summary>Finestra di selezione scritta: due angoli attorno all'origine.</summary>
    Private Sub Seleziona()
        ' The corners (-5,-5,0) and (15,15,0) enclose the 10-unit cube from AggiungiCubo, and also
        ' a line from (0,0,0) to (10,0,0).
        Scrivi("-5;-5;0")
        Scrivi("15;15;0")
    End Sub

    ''' <summary>Muove il mouse sul punto del disegno (spostato di d pixel) e fa clic sinistro.</summary>
    Private Sub Clic(x As Double, y As Double, z As Double, Optional d As Integer = 0)
        Dim p = DCglobale.WorldToScreen(New Point3D(x, y, z))
        ' Rounds to whole pixels, then moves d pixels right and d pixels up, because screen Y
        ' grows downward. With d = 3 the cursor is 3 px off the target, so only a snap can land
        ' the point exactly on it.
        Dim px = CInt(Math.Round(p.X)) + d, py = CInt(Math.Round(p.Y)) - d
        ' The move comes before the button events so the overlay already holds the cursor position
        ' when the press arrives. All three events use the same pixel.
        Evento(f.PictureBoxOverlay, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, px, py, 0))
        Evento(f.PictureBoxOverlay, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, px, py, 0))
        Evento(f.PictureBoxOverlay, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, px, py, 0))
        ' Pumps pending messages, which also gives the guard timer a chance to tick.
        Application.DoEvents()
    End Sub

    ''' <summary>Una linea dal pulsante, coi due punti scritti.</summary>
    Private Function Linea(p1 As String, p2 As String) As Linea
        ' Starts the line command from its toolbar button and types both ends. The command is then
        ' cancelled so the next step starts with no command active.
        f.TSlinea.PerformClick()
        Scrivi(p1)
        Scrivi(p2)
        ModDraw3D.CancellaComando()
        ' Assumes the new line was appended at the end of Linee.
        Return Linee.Last()
    End Function

    ''' <summary>Tutto il disegno nella finestra e le facce visibili ricalcolate dal disegno.</summary>
    Private Sub ZoomTutto()
        f.TSzoomTutto.PerformClick()
        ' After the zoom the drawing is refreshed and messages are pumped, so that FacceVisibili
        ' reflects the new view before a test inspects it.
        ModDraw3D.refreshDraw()
        Application.DoEvents()
    End Sub

    ''' <summary>Un cubo di lato 10 nell'origine, già nel progetto.</summary>
    Private Shared Function AggiungiCubo() As Cubo
        Dim c As New Cubo With {.Lato = 10}
        ' Adds the cube to the module list and to the project file, as the dialogs do. The refresh
        ' then puts it in the drawing.
        Cubi.Add(c)
        DB_AggiungiOggetto(c)
        ModDraw3D.refreshDraw()
        Return c
    End Function

    <Fact>
    Public Sub UnCuboDalPulsanteConIPuntiScrittiEntraNellaListaENelFile()
        f.TScubo.PerformClick()
        ' The button alone only arms the command. Its description shows it is waiting for points.
        Assert.Equal("Disegna Cubo", ComandoDisegno.Descr)
        ' The points (1;2;0) and (11;2;0) are 10 apart, so the side is 10 and the position X is 1.
        Scrivi("1;2;0")
        Scrivi("11;2;0")

        Dim c = Assert.Single(Cubi)
        Assert.Equal(10, c.Lato, 4)
        Assert.Equal(1, c.Posizione.X, 4)
        Assert.Equal(10, DB_LeggiCubo(c.ID).Lato, 4)
        ' An empty description without any CancellaComando means the command ended by itself after
        ' the second point.
        Assert.Equal("", ComandoDisegno.Descr)
    End Sub

    <Fact>
    Public Sub LineePolilineeCerchiEArchiScrittiSiVedonoNellaVistaPredefinitaEDallAlto()
        Linea("0;0;0", "10;0;0")
        ' The polyline keeps asking for points, so it is cancelled after the third one.
        f.TSpolilinea.PerformClick() : Scrivi("0;5;0") : Scrivi("5;8;0") : Scrivi("10;5;0") : ModDraw3D.CancellaComando()
        f.TScerchio.PerformClick() : Scrivi("20;0;0") : Scrivi("3")
        f.TSarco.PerformClick() : Scrivi("30;0;0") : Scrivi("33;0;0") : Scrivi("30;3;0")
        Try
            ' In both the SW view and the top view, each of the four objects must own at least one
            ' visible face.
            For Each vista In {f.SWToolStripMenuItem, f.AltoToolStripMenuItem}
                vista.PerformClick()
                ZoomTutto()
                For Each o As IOggettoDraw In {Linee(0), Polilinee(0), Cerchi(0), Archi(0)}
                    Assert.Contains(FacceVisibili, Function(x) x.OggettoOrigine Is o)
                Next
            Next
        Finally
            ' DCglobale is shared between tests, so Home restores the view even when an assertion
            ' fails.
            f.TShome.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub GliSnapMettonoLInizioDellaLineaSuEstremoMedioCentroEIncrocio()
        Linea("0;0;0", "10;0;0")
        Linea("3;-4;0", "6;8;0")                    ' incrocia la prima in (4;0;0)
        f.TScerchio.PerformClick() : Scrivi("20;0;0") : Scrivi("5")
        ' At y = 2 this line meets the radius-5 circle at x = 20 ± √21, about 15.42 and 24.58.
        Linea("12;2;0", "28;2;0")                   ' attraversa il cerchio
        ZoomTutto()
        Dim snap = {f.TSosnapEnd, f.TSosnapMid, f.TSosnapCenter, f.TSosnapInters}
        ' PerformClick toggles a snap button, so only the unchecked ones are clicked to switch
        ' them on.
        For Each b In snap.Where(Function(x) Not x.Checked)
            b.PerformClick()
        Next
        Try
            ' Starts a line, clicks 3 px away from (x,y), types a far end, cancels, and returns
            ' the start point that the snap produced.
            Dim inizio = Function(x As Double, y As Double) As Point3D
                             f.TSlinea.PerformClick()
                             Clic(x, y, 0, 3)       ' 3 pixel accanto al punto
                             Scrivi("50;50;0")
                             ModDraw3D.CancellaComando()
                             Return Linee.Last().Punto1
                         End Function
            ' The expected points are the end of the first line (10,0,0), its midpoint (5,0,0),
            ' the circle centre (20,0,0) and the crossing (4,0,0).
            For Each atteso In {New Point3D(10, 0, 0), New Point3D(5, 0, 0), New Point3D(20, 0, 0), New Point3D(4, 0, 0)}
                Dim p = inizio(atteso.X, atteso.Y)
                Assert.True(DoubNear(atteso, p), $"atteso {atteso.X};{atteso.Y}, trovato {p.X};{p.Y};{p.Z}")
            Next
            ' l'incrocio col contorno del cerchio così com'è disegnato
            Dim q = inizio(20 + Math.Sqrt(21), 2)
            ' The precision is one decimal for the radius because the point must only lie on the
            ' circle within 0.05 after rounding.
            Assert.Equal(2, q.Y, 6)
            Assert.Equal(5, Distanza(q, Cerchi(0).Centro), 1)
        Finally
            ' Clicks each of the four snap buttons once more, toggling its state after the test.
            For Each b In snap
                b.PerformClick()
            Next
        End Try
    End Sub

    <Fact>
    Public Sub EstendiETagliaPortanoLEstremoDellaLineaSulBordoEIlFileLoRegistra()
        Dim a = Linea("0;0;0", "5;0;0")
        Linea("10;-5;0", "10;5;0")
        Linea("8;-5;0", "8;5;0")
        ' At y between 2 and 3 this diagonal lies at x ≈ 11.45–12, outside the boundary window
        ' 9–11 used next.
        Linea("8,7;-3;0", "12;3;0")                 ' un'altra linea nella finestra del taglio
        f.AltoToolStripMenuItem.PerformClick()
        Try
            ZoomTutto()
            f.TSestendi.PerformClick()
            ' The window x 9–11, y 2–6 crosses only the vertical line at x = 10. The line at x = 8
            ' and the diagonal stay outside.
            Clic(9, 2, 0) : Clic(11, 6, 0)          ' il bordo in x = 10
            ClicDestro()
            ' The window around (5,0) catches only the end of a at x = 5, so Punto2 moves to the
            ' boundary and Punto1 stays where it is.
            Clic(4, -1, 0) : Clic(6, 1, 0)          ' finestra sull'estremo da allungare
            Assert.Equal(10, a.Punto2.X, 4)
            Assert.Equal(10, DB_LeggiLinea(a.ID).Punto2.X, 4)

            ModDraw3D.CancellaComando()
            f.TStaglia.PerformClick()
            ' The window x 7–8.5 now picks the vertical line at x = 8 as the cutting edge.
            Clic(7, 2, 0) : Clic(8.5, 6, 0)         ' il bordo in x = 8
            ClicDestro()
            Clic(8.8, -1, 0) : Clic(9.6, 1, 0)      ' finestra sul tratto da togliere
            Assert.Equal(8, a.Punto2.X, 4)
            Assert.Equal(8, DB_LeggiLinea(a.ID).Punto2.X, 4)
            Assert.Equal(0, DB_LeggiLinea(a.ID).Punto1.X, 4)
            ' Trimming shortens a in place. The count of 4 shows no piece was added or split off.
            Assert.Equal(4, Linee.Count)
        Finally
            f.TShome.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub MostraIntersezioniTrovaLIncrocioDiDueLinee()
        Linea("0;0;0", "10;0;0")
        Linea("3;-4;0", "6;8;0")
        ZoomTutto()
        f.TSshowInters.PerformClick()
        ' The window from (-1,-5) to (11,9) encloses both lines. Their single crossing is at x = 3
        ' + 4/4 = 4, y = 0.
        Clic(-1, -5, 0) : Clic(11, 9, 0)

        Dim s = Assert.Single(ModIntersect.SegmentiIntersezione)
        Assert.True(DoubNear(New Point3D(4, 0, 0), s.A))
    End Sub

    <Fact>
    Public Sub UnaVistaGiraIlDisegnoAttornoAlCentroEUnaVoceVisibilitaToglieIlTipo()
        Dim c = AggiungiCubo()
        Try
            f.SEToolStripMenuItem.PerformClick()
            ' The SE view gives both angles 300. NE then changes only Z, to 210.
            Assert.Equal(300, DCglobale.angRotX, 3)
            Assert.Equal(300, DCglobale.angRotZ, 3)
            ' il punto al centro dell'area resta al centro nella vista nuova
            Dim P = InvertiCoordinate(f.PictureBox1.Width / 2, f.PictureBox1.Height / 2)
            f.NEToolStripMenuItem.PerformClick()
            Assert.Equal(210, DCglobale.angRotZ, 3)
            Dim q = DCglobale.WorldToScreen(P)
            Assert.Equal(f.PictureBox1.Width / 2, q.X, 1)
            Assert.Equal(f.PictureBox1.Height / 2, q.Y, 1)

            f.TSzoomTutto.PerformClick()
            AggiornaFacceVisibili(DCglobale)
            Assert.Contains(FacceVisibili, Function(x) x.OggettoOrigine Is c)
            ' The menu item clears DisCubi, and the recomputed faces then no longer include the
            ' cube.
            f.ViewCubi.PerformClick()
            Assert.False(DCglobale.DisCubi)
            AggiornaFacceVisibili(DCglobale)
            Assert.DoesNotContain(FacceVisibili, Function(x) x.OggettoOrigine Is c)
        Finally
            ' Restores cube visibility and closes the Visibility drop-down so later tests see the
            ' default state.
            If Not f.ViewCubi.Checked Then f.ViewCubi.PerformClick()
            f.TSvisibilita.HideDropDown()
            f.TShome.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub ConMoltiOggettiLeFacceVisibiliSiAggiornanoSenzaErrori()
        For i = 0 To 9
            ' Cubes of side 2 spaced 3 apart (x 0–2, 3–5, …, 27–29) do not touch. All ten must
            ' contribute at least one face.
            Dim c As New Cubo With {.Lato = 2, .Posizione = New Point3D(i * 3, 0, 0)}
            Cubi.Add(c)
            DB_AggiungiOggetto(c)
        Next
        f.TSzoomTutto.PerformClick()
        AggiornaFacceVisibili(DCglobale)
        Assert.Equal(10, FacceVisibili.Select(Function(x) x.OggettoOrigine).Distinct().Count())
    End Sub

    <Fact>
    Public Sub AnnullaERipetiTolgonoERimettonoLOggettoNellaListaENelFile()
        f.TScubo.PerformClick()
        Scrivi("0;0;0")
        Scrivi("10;0;0")
        Dim id = Assert.Single(Cubi).ID

        f.TSundo.PerformClick()
        ' Undo removes the cube both from the list and from the file.
        Assert.Empty(Cubi)
        Assert.Null(DB_LeggiCubo(id))

        f.TSredo.PerformClick()
        Assert.Equal(10, Assert.Single(Cubi).Lato, 4)
        Assert.NotNull(DB_LeggiCubo(Cubi(0).ID))

        ' annullato tutto, un'azione nuova toglie la storia da ripetere: il cubo non torna più
        f.TSundo.PerformClick()
        Linea("0;0;0", "5;5;0")
        ' After the new line, the history holds only that line. The first Undo removes it and the
        ' second finds nothing. The two Redos bring back just the line, never the cube.
        f.TSundo.PerformClick() : f.TSundo.PerformClick()
        f.TSredo.PerformClick() : f.TSredo.PerformClick()
        Assert.Empty(Cubi)
        Assert.Null(DB_LeggiCubo(id))
        Assert.Single(Linee)
    End Sub

    <Fact>
    Public Sub UnaProprietaScrittaNellaBarraLateraleArrivaAllOggettoEAlFile()
        Dim c = AggiungiCubo()
        f.TSproprieta.PerformClick()
        Seleziona()
        ClicDestro()
        ' Selection plus right click fills the properties tree. The node is found by its text
        ' prefix.
        Dim nodo = f.TreeViewProprieta.Nodes.Cast(Of TreeNode).First(Function(n) n.Text.StartsWith("Lato ="))

        Evento(f.TreeViewProprieta, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(nodo, MouseButtons.Left, 1, 5, 5))
        Assert.True(Attendi(Function() f.TextBoxEditNodo.Visible), "editor del nodo")
        ' The new value takes effect only on Enter in the editor, which updates the cube, the file
        ' and the node text.
        f.TextBoxEditNodo.Text = "15"
        Evento(f.TextBoxEditNodo, "OnKeyDown", New KeyEventArgs(Keys.Enter))

        Assert.Equal(15, c.Lato)
        Assert.Equal(15, DB_LeggiCubo(c.ID).Lato)
        Assert.Equal("Lato = 15", nodo.Text)
    End Sub

    <Fact>
    Public Sub SpostaDallaSchedaComandiMuoveLOggettoSelezionatoELAnnullaLoRiporta()
        Dim c = AggiungiCubo()
        f.TSsposta.PerformClick()
        ' The command card is visible as soon as Move starts, before anything is selected.
        Assert.True(ModDraw3D.CardCmd.Visible)
        Seleziona()
        Assert.Contains(c, OggettiSelezionati)
        ClicDestro()          ' scheda sul tab Punti: si chiede il Punto Base
        Scrivi("0;0;0")
        ' From base point (0;0;0) to (5;0;0) the cube moves +5 in X. The command then closes its
        ' card and ends.
        Scrivi("5;0;0")

        Assert.Equal(5, c.Posizione.X, 4)
        Assert.Equal(5, DB_LeggiCubo(c.ID).Posizione.X, 4)
        Assert.False(ModDraw3D.CardCmd.Visible)
        Assert.Equal("", ComandoDisegno.Descr)

        f.TSundo.PerformClick()
        ' Single also proves that Undo did not leave a copy behind.
        Assert.Equal(0, Assert.Single(Cubi).Posizione.X, 4)
        Assert.Equal(0, DB_LeggiCubo(c.ID).Posizione.X, 4)
    End Sub

    <Fact>
    Public Sub CopiaEdEstrudiDallaSchedaCreanoOggettiNuoviELascianoLOriginale()
        Dim c = AggiungiCubo()
        Dim l As New Linea With {.Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(10, 0, 0)}
        Linee.Add(l)
        DB_AggiungiOggetto(l)

        ' Copia del solo cubo con lo spostamento del tab Delta e il pulsante Applica
        f.TScopia.PerformClick()
        Seleziona()
        ' The selection window also catches the line, so it is removed to copy only the cube.
        OggettiSelezionati.Remove(l)
        With ModDraw3D.CardCmd
            .TabControl1.SelectedIndex = 0
            .TxtDx.Text = "20"
            ' Tab 0 is the Delta tab. Dx = 20 puts the copy at X 20 while the original stays at 0,
            ' and the copy is read as Cubi(1).
            .BtnApplica.PerformClick()
        End With
        Assert.Equal(2, Cubi.Count)
        Assert.Equal(0, c.Posizione.X, 4)
        Assert.Equal(20, Cubi(1).Posizione.X, 4)
        Assert.Equal(20, DB_LeggiCubo(Cubi(1).ID).Posizione.X, 4)

        ' Estrudi prende solo la linea e ne fa una superficie alta 5
        f.TSestrudi.PerformClick()
        Seleziona()
        ' The same window that caught the cube now yields only the line.
        Assert.Equal({l}, OggettiSelezionati.ToArray())
        With ModDraw3D.CardCmd
            .TabControl1.SelectedIndex = 0
            .TxtDx.Text = "0"           ' il tab Delta tiene i valori dell'ultima volta
            .TxtDz.Text = "5"
            .BtnApplica.PerformClick()
        End With
        Dim s = Assert.Single(Superfici)
        ' The line's end (10,0,0) raised by Dz = 5 gives a vertex at X 10, Z 5. The line itself is
        ' kept as the same object.
        Assert.Contains(s.Vertici, Function(p) p.X = 10 AndAlso p.Z = 5)
        Assert.NotNull(DB_LeggiSuperficie(s.ID))
        Assert.Same(l, Assert.Single(Linee))

        f.TSundo.PerformClick()
        Assert.Empty(Superfici)
    End Sub

    <Fact>
    Public Sub NellaRigaDiComandoInvioVuotoConfermaLaSelezioneEdEscRichiedeIlPuntoBase()
        AggiungiCubo()
        f.TSsposta.PerformClick()
        Seleziona()
        ' An empty Enter confirms the selection, and the card moves to step "1".
        Scrivi("")
        Assert.Equal("1", ModDraw3D.SetPointCardCmd)

        Scrivi("2;2;0")
        Assert.Equal("2", ModDraw3D.SetPointCardCmd)
        ' Character 27 is Esc. It goes back to step 1 and clears X1, but Move stays the active
        ' command.
        Evento(f.TxtComando, "OnKeyPress", New KeyPressEventArgs(ChrW(27)))
        Assert.Equal("1", ModDraw3D.SetPointCardCmd)
        Assert.Equal("Sposta", ComandoDisegno.Descr)
        Assert.Equal("", ModDraw3D.CardCmd.TxtX1.Text)
    End Sub

    <Fact>
    Public Sub UnTrascinamentoSenzaComandoOConUnOggettoEvidenziatoSpostaIlDisegnoELasciaGliAngoli()
        Dim x0 = DCglobale.X0, y0 = DCglobale.Y0
        Dim angoli = (DCglobale.angRotX, DCglobale.angRotY, DCglobale.angRotZ)
        Dim caselle = (f.TxtAngX.Text, f.TxtAngY.Text, f.TxtAngZ.Text)
        Evento(f.PictureBoxOverlay, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
        Evento(f.PictureBoxOverlay, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 130, 80, 0))
        Evento(f.PictureBoxOverlay, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 130, 80, 0))

        ' Dragging from (100,100) to (130,80) shifts the origin by +30 in X and −20 in Y. The
        ' angles and their text boxes are unchanged.
        Assert.Equal(x0 + 30, DCglobale.X0, 2)
        Assert.Equal(y0 - 20, DCglobale.Y0, 2)
        Assert.Equal(angoli, (DCglobale.angRotX, DCglobale.angRotY, DCglobale.angRotZ))
        Assert.Equal(caselle, (f.TxtAngX.Text, f.TxtAngY.Text, f.TxtAngZ.Text))

        ' Con un oggetto evidenziato dal Database ("Evidenzia") il trascinamento sposta ancora
        ModDraw3D.AggiornaOggettoAttivo(AggiungiCubo().ID, "Cubi")
        Assert.Equal("Evidenzia", ComandoDisegno.Descr)
        Evento(f.PictureBoxOverlay, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
        Evento(f.PictureBoxOverlay, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 90, 100, 0))
        Evento(f.PictureBoxOverlay, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 90, 100, 0))
        ' The second drag goes 10 px left, so X0 ends at x0 + 30 − 10 = x0 + 20.
        Assert.Equal(x0 + 20, DCglobale.X0, 2)
    End Sub

    <Fact>
    Public Sub UnaRotazioneColMouseSiLeggeNelleCaselleEHomeRiportaLaVistaIniziale()
        f.TShome.PerformClick()
        Dim cx = f.PictureBox1.Width \ 2, cy = f.PictureBox1.Height \ 2
        ' Ctrl is held through the form's KeyDown for the whole drag and released only after
        ' MouseUp.
        Evento(f, "OnKeyDown", New KeyEventArgs(Keys.ControlKey))
        Evento(f.PictureBoxOverlay, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, cx + 100, cy, 0))
        Evento(f.PictureBoxOverlay, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, cx, cy + 100, 0))
        Evento(f.PictureBoxOverlay, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, cx, cy + 100, 0))
        Evento(f, "OnKeyUp", New KeyEventArgs(Keys.ControlKey))

        Assert.NotEqual(30, DCglobale.angRotZ, 1)
        ' The Z box shows the new angle formatted with "0.##".
        Assert.Equal(Format(DCglobale.angRotZ, "0.##"), f.TxtAngZ.Text)
        f.TShome.PerformClick()
        Assert.Equal(30, DCglobale.angRotZ, 3)
        Assert.Equal("30", f.TxtAngZ.Text)
    End Sub

    <Fact>
    Public Sub UnAngoloScrittoNellaCasellaGiraIlDisegnoAttornoAlCentroDellaVista()
        f.TShome.PerformClick()
        Try
            ' The origin is moved off-centre so that the rotation centre can be told apart from
            ' the origin.
            DCglobale.X0 += 120 : DCglobale.Y0 += 60       ' dopo uno spostamento l'origine non è al centro
            Dim centro = InvertiCoordinate(f.PictureBox1.Width / 2, f.PictureBox1.Height / 2)
            ' Setting Text alone applies the angle. The world point under the screen centre must
            ' stay there afterwards.
            f.TxtAngZ.Text = "45"
            Assert.Equal(45, DCglobale.angRotZ, 3)
            Dim q = DCglobale.WorldToScreen(centro)
            Assert.Equal(f.PictureBox1.Width / 2, q.X, 1)
            Assert.Equal(f.PictureBox1.Height / 2, q.Y, 1)
        Finally
            f.TShome.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub InvioAlSecondoPassoDelleProprietaApreLaSchedaSenzaAltriMessaggi()
        AggiungiCubo()
        f.TSproprieta.PerformClick()
        Seleziona()
        ClicDestro()
        Scrivi("")          ' Invio: si apre la scheda del cubo, che la guardia chiude
        Attendi(Function() False, 1000)
        ' Exactly one dialog must have been caught, and its first token is its type name. The list
        ' is cleared so Dispose does not fail the test.
        Assert.Equal("FrmCuboP", Assert.Single(dialoghi).Split(" "c)(0))
        dialoghi.Clear()
    End Sub

    <Fact>
    Public Sub EstendiVersoUnaLineaSghembaNonAllungaLaLinea()
        Dim a = Linea("0;0;0", "5;0;0")
        ' The second line lies at z = 3, above a's line, so the boundary window is clicked at z =
        ' 3 as well.
        Linea("10;-5;3", "10;5;3")                  ' passa sopra la retta di a, senza incontrarla
        f.AltoToolStripMenuItem.PerformClick()
        Try
            ZoomTutto()
            f.TSestendi.PerformClick()
            Clic(9, 2, 3) : Clic(11, 6, 3)
            ClicDestro()
            Clic(4, -1, 0) : Clic(6, 1, 0)
            ' Since the skew boundary never meets a's line, a keeps its end at x = 5.
            Assert.Equal(5, a.Punto2.X, 4)
        Finally
            f.TShome.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub TagliaConUnCuboOltreLaFineDellaLineaNonLaAllunga()
        Dim a = Linea("0;0;0", "5;0;0")
        ' Lato 4 from position (10,-2,-2) gives a cube from x = 10 to 14, entirely past the line's
        ' end at x = 5.
        Dim c As New Cubo With {.Posizione = New Point3D(10, -2, -2), .Lato = 4}
        Cubi.Add(c) : DB_AggiungiOggetto(c) : ModDraw3D.refreshDraw()
        f.AltoToolStripMenuItem.PerformClick()
        Try
            ZoomTutto()
            f.TStaglia.PerformClick()
            Clic(9, -3, 0) : Clic(15, 3, 0)         ' il cubo, da x = 10 a 14
            ClicDestro()
            Clic(3.8, -1, 0) : Clic(4.6, 1, 0)
            ' Trimming may shorten a, but neither end may go past x = 5.
            Assert.True(a.Punto1.X <= 5 AndAlso a.Punto2.X <= 5, $"{a.Punto1.X} → {a.Punto2.X}")
        Finally
            f.TShome.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub UnaSuperficieDalComandoSiAnnullaDallaListaEDalFile()
        f.TSsuperficie.PerformClick()
        Scrivi("0;0;0")
        Scrivi("10;0;0")
        Scrivi("10;10;0")
        ' The surface takes the three typed vertices. Cancelling the command ends it, leaving a
        ' single surface.
        ModDraw3D.CancellaComando()
        Dim id = Assert.Single(Superfici).ID

        f.TSundo.PerformClick()
        Assert.Empty(Superfici)
        ' Undo removes the surface both from memory and from the file.
        Assert.Null(DB_LeggiSuperficie(id))
    End Sub
End Class
