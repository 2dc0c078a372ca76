Imports System.Windows.Forms
Imports Draw3d_Net9
Imports TORSALIN.ModFileDB

''' <summary>
''' Le schede di curva, superficie, testo, immagine, quota, poliedro e oggetto composto aperte come
''' le apre il programma (menu Inserisci, ApriSchedaOggetto): registrare porta l'oggetto nella lista
''' e nel file di progetto. Le opzioni registrate in FrmDisplay si applicano alla finestra principale.
''' </summary>
Public Class DialoghiBTests
    Implements IDisposable

    ''' <summary>Eccezioni dei gestori di eventi mentre la scheda è aperta (anteprima compresa).</summary>
    Private ReadOnly errori As New List(Of String)
    ''' <summary>Messaggi (MsgBox) comparsi: chiusi con il primo pulsante (Sì/OK) e annotati.</summary>
    Private ReadOnly messaggi As New List(Of String)
    ''' <summary>
    ''' Polls every 200 ms on the UI thread. A Windows Forms timer ticks whenever the message loop
    ''' runs, and that includes the modal loops of ShowDialog and MsgBox. So it can answer a message
    ''' raised while a sheet is modal and code is blocked in that call.
    ''' </summary>
    Private ReadOnly guardia As New Timer With {.Interval = 200}

    ''' <summary>
    ''' xUnit builds one instance per test, so each test gets its own handler and timer. Dispose
    ''' removes both, so one test's exceptions never land in another test's list.
    ''' </summary>
    Public Sub New()
        AddHandler Application.ThreadException, AddressOf RegistraErrore
        AddHandler guardia.Tick, AddressOf RispondiAiMessaggi
        guardia.Start()
    End Sub

    ''' <summary>
    ''' The timer is stopped before it is disposed, so no tick runs on a timer that is already gone.
    ''' The handler is removed so that a later test's exceptions are not added to this instance's
    ''' list.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        guardia.Stop()
        guardia.Dispose()
        RemoveHandler Application.ThreadException, AddressOf RegistraErrore
        ModDraw3D.CancellaComando()
    End Sub

    ''' <summary>
    ''' ThreadException receives exceptions thrown by event handlers dispatched by the message loop,
    ''' including paint and click handlers of a modal sheet. They are collected here so that Scheda
    ''' can fail the test and show their full text.
    ''' </summary>
    Private Sub RegistraErrore(sender As Object, e As Threading.ThreadExceptionEventArgs)
        errori.Add(e.Exception.ToString())
    End Sub

    Private Sub RispondiAiMessaggi(sender As Object, e As EventArgs)
        ' ToList takes a snapshot first, because clicking a button closes the message box and
        ' changes OpenForms while the loop is still running. Only visible forms are answered, so a
        ' box that is already closing is not counted twice.
        For Each m In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso x.GetType().Name = "MessageBoxForm").ToList()
            ' il testo del messaggio Mono lo tiene in un campo privato
            messaggi.Add(m.Text & ": " & String.Join(" ", m.GetType().GetFields(Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                                     Where(Function(c) c.FieldType Is GetType(String)).Select(Function(c) CStr(c.GetValue(m)))))
            ' The first button in Controls order is clicked. That ends the MsgBox call, so the
            ' sheet code that raised the message goes on with that answer.
            m.Controls.OfType(Of Button)().First().PerformClick()
        Next
    End Sub

    ''' <summary>
    ''' La finestra principale con un progetto nuovo, a splash chiuso: sotto Mono una finestra non si
    ''' chiude mentre è aperta una scheda modale, e lo splash resterebbe aperto.
    ''' </summary>
    Private Shared Function Finestra() As FrmDraw
        Dim f = FinestraConProgetto()
        ' Attendi polls until no splash form is visible, and only then does the test open a sheet.
        Attendi(Function() Not Application.OpenForms.OfType(Of SplashScreen1)().Any(Function(s) s.Visible))
        Return f
    End Function

    ''' <summary>
    ''' Apre la scheda T con apri (voce di menu o ApriSchedaOggetto) e vi esegue compila mentre è
    ''' modale; alla chiusura la scheda non ha dato errori né messaggi e non resta aperta.
    ''' </summary>
    Private Sub Scheda(Of T As Form)(apri As Action, compila As Action(Of T))
        ' The handler must be registered before apri is called. apri shows the form modally and
        ' returns only after it closes, so compila can run only from inside the form's own
        ' display.
        AlProssimoForm(Of T)(Sub(f)
                                 Try
                                     compila(f)
                                 Catch ex As Exception
                                     errori.Add(ex.ToString())
                                     f.Close() : f.Hide()     ' Hide: una scheda che rifiuta la chiusura (pannello aperto) non resta modale
                                 End Try
                             End Sub)
        ' This call blocks until the modal sheet has closed, so the assertions below see the state
        ' after registration or after the failure handling.
        apri()
        Assert.True(errori.Count = 0, String.Join(vbLf, errori))
        Assert.True(messaggi.Count = 0, String.Join(vbLf, messaggi))
        ' Only visible instances count. A sheet hidden by the Catch branch can still be listed in
        ' OpenForms.
        Assert.False(Application.OpenForms.OfType(Of T)().Any(Function(x) x.Visible), GetType(T).Name & " è rimasta aperta")
    End Sub

    ''' <summary>Disegna l'anteprima come la disegna la sua Paint: un errore della libreria esce da qui.</summary>
    Private Shared Function Anteprima(pic As PictureBox) As Bitmap
        ' The bitmap goes back to the caller, who owns it. Every caller here either disposes it at
        ' once or wraps it in Using to read pixels first.
        Dim bmp As New Bitmap(pic.Width, pic.Height)
        pic.DrawToBitmap(bmp, New Rectangle(Point.Empty, pic.Size))
        Return bmp
    End Function

    ''' <summary>Scrive il testo nella riga di comando e preme Invio (evento KeyPress).</summary>
    Private Shared Sub Scrivi(f As FrmDraw, testo As String)
        f.TxtComando.Text = testo
        ' OnKeyPress is protected, so it is called through reflection with the Enter character
        ' (code 13). This is the same route as a real keystroke and raises the command line's
        ' KeyPress handlers. Passing the parameter types picks the overload that takes
        ' KeyPressEventArgs.
        f.TxtComando.GetType().GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic,
                                         Nothing, {GetType(KeyPressEventArgs)}, Nothing).Invoke(f.TxtComando, {New KeyPressEventArgs(ChrW(13))})
    End Sub

    <Fact>
    Public Sub UnaCurvaDalComandoPrendeIlPuntoScrittoELElicaDalleEquazioniTipo()
        Dim frm = Finestra()
        ' The toolbar button only starts the curve command. The sheet opens when a point is typed
        ' on the command line, which is why apri below is Scrivi. The point 1;2;3 must come back
        ' as Ancora (1,2,3).
        frm.TScurva.PerformClick()
        Scheda(Of FrmCurva)(Sub() Scrivi(frm, "1;2;3"),
            Sub(f)
                ' BtnEqTipo shows the preset equations, and BtnEqTipo1 applies the helix with
                ' radius 2 and pitch 1. The assertions expect an X expression containing "cos(s/"
                ' and parameters beginning with the helix type and R=2.
                f.BtnEqTipo.PerformClick()
                f.TxtRaggioElica1.Text = "2" : f.TxtPassoElica1.Text = "1"
                f.BtnEqTipo1.PerformClick()
                Anteprima(f.PicCurva).Dispose()
                f.Button1.PerformClick()
            End Sub)
        Dim c = DB_LeggiCurva(Assert.Single(Curve).ID)
        Assert.Equal(New Point3D(1, 2, 3), c.Ancora)
        Assert.Contains("cos(s/", c.ExprX)
        Assert.StartsWith("|EqTipo=Elica Cilindrica|R=2|", c.Parametri)
        ' After registration the command description must be empty, meaning no drawing command is
        ' left pending.
        Assert.Equal("", ComandoDisegno.Descr)
    End Sub

    <Fact>
    Public Sub UnaSuperficieDalMenuConTreVerticiEntraNelFile()
        Dim frm = Finestra()
        ' "Chiudi" chiude il pannello dei vertici, non la scheda
        Scheda(Of FrmSuperficie)(AddressOf frm.SuperficieToolStripMenuItem.PerformClick,
            Sub(f)
                ' The vertex panel is opened again for each point and closed after it, so exactly
                ' three vertices reach the file, all with Z = 0.
                For Each p In {"0;0", "4;0", "4;3"}
                    f.TSadd.PerformClick()
                    f.TextBox1.Text = p.Split(";"c)(0) : f.TextBox2.Text = p.Split(";"c)(1) : f.TextBox3.Text = "0"
                    f.BtnRegPunto.PerformClick()
                    f.BtnAnnullaPunto.PerformClick()
                Next
                Anteprima(f.PicSup).Dispose()
                f.Button1.PerformClick()
            End Sub)
        Dim s = Assert.Single(Superfici)
        Assert.Equal(3, DB_LeggiSuperficie(s.ID).Vertici.Count)
    End Sub

    <Fact>
    Public Sub UnTestoDalMenuEntraNelFileEAnnullaLoToglie()
        Dim frm = Finestra()
        Scheda(Of FrmTesto)(AddressOf frm.TestoToolStripMenuItem.PerformClick,
            Sub(f)
                ' TextBox1 sets the position X: the value 2 is read back as Posizione.X below.
                f.TextBox1.Text = "2" : f.TextBox9.Text = "Ciao"
                Anteprima(f.PicTesto).Dispose()
                f.Button1.PerformClick()
            End Sub)
        Dim t = Assert.Single(Testi)
        Assert.Equal("Ciao", DB_LeggiTesto(t.ID).Contenuto)
        Assert.Equal(2, DB_LeggiTesto(t.ID).Posizione.X)

        ' A single undo must remove the text from both the in-memory list and the project file.
        frm.TSundo.PerformClick()
        Assert.Empty(Testi)
        Assert.Null(DB_LeggiTesto(t.ID))
    End Sub

    <Fact>
    Public Sub UnImmagineDalMenuSiVedeNellAnteprimaEEntraNelFile()
        Dim frm = Finestra()
        ' The image file exists only for this test. It is deleted in Finally even when Scheda or
        ' an assertion throws.
        Dim file = FileImmagine(Color.Magenta)
        Dim magenta As Integer = 0
        Try
            Scheda(Of FrmImmagine)(AddressOf frm.ImmagineToolStripMenuItem.PerformClick,
                Sub(f)
                    f.TxtFileImmagine.Text = file : f.TxtL.Text = "4" : f.TxtH.Text = "3"
                    Using bmp = Anteprima(f.PicImmagine)
                        ' Only every second pixel in each direction is sampled, which is a quarter
                        ' of the preview. A pixel counts as magenta when R > 200, B > 200 and G <
                        ' 60, which allows for blending when the image is scaled. Pure magenta
                        ' (255,0,255) counts; gray (128,128,128) does not.
                        For x = 0 To bmp.Width - 1 Step 2
                            For y = 0 To bmp.Height - 1 Step 2
                                Dim c = bmp.GetPixel(x, y)
                                If c.R > 200 AndAlso c.B > 200 AndAlso c.G < 60 Then magenta += 1
                            Next
                        Next
                    End Using
                    ' This sheet registers with BtnRegistra, not Button1.
                    f.BtnRegistra.PerformClick()
                End Sub)
        Finally
            IO.File.Delete(file)
        End Try
        ' magenta is filled in inside the lambda and checked only after Scheda returns, so a
        ' missing image fails with its own message.
        Assert.True(magenta > 0, "l'immagine non è disegnata nell'anteprima")
        Dim i = Assert.Single(Immagini)
        ' The stored file name must be the same full path written into TxtFileImmagine.
        Assert.Equal(file, DB_LeggiImmagine(i.ID).NomeFile)
        Assert.Equal(4, DB_LeggiImmagine(i.ID).Larghezza)
    End Sub

    <Fact>
    Public Sub UnaQuotaDalMenuEntraNelFile()
        Dim frm = Finestra()
        Scheda(Of FrmQuota)(AddressOf frm.QuotaToolStripMenuItem.PerformClick,
            Sub(f)
                ' TextBox4 sets the second point's X and TextBox7 the dimension label; both are
                ' checked in the file below.
                f.TextBox4.Text = "5" : f.TextBox7.Text = "cinque"
                Anteprima(f.PictureBox1).Dispose()
                f.Button1.PerformClick()
            End Sub)
        Dim q = Assert.Single(Quote)
        Assert.Equal(5, DB_LeggiQuota(q.ID).Punto2.X)
        Assert.Equal("cinque", DB_LeggiQuota(q.ID).TestoQuota)
    End Sub

    <Fact>
    Public Sub UnPoliedroDalMenuConVerticiEFacceEntraNelFile()
        Dim frm = Finestra()
        Scheda(Of FrmPoliedro)(AddressOf frm.PoliedroToolStripMenuItem.PerformClick,
            Sub(f)
                f.TxtDescr.Text = "tetraedro"
                ' The vertex panel is opened once and kept open for all four vertices, then closed
                ' with BtnAnnullaVertice.
                f.TSaddVertice.PerformClick()
                For Each p In {"0;0;0", "1;0;0", "0;1;0", "0;0;1"}
                    Dim c = p.Split(";"c)
                    f.TxtX.Text = c(0) : f.TxtY.Text = c(1) : f.TxtZ.Text = c(2)
                    f.BtnRegVertice.PerformClick()
                Next
                f.BtnAnnullaVertice.PerformClick()
                f.TSaddFaccia.PerformClick()
                ' una parte vuota nel testo della faccia: un messaggio, e la scheda resta aperta
                f.TxtFaccia.Text = "1,2,"
                ' Clicking blocks until the timer answers the message. Exactly one message is
                ' expected, and the list is then cleared so that Scheda's final check on messages
                ' still passes.
                f.BtnRegFaccia.PerformClick()
                Assert.Single(messaggi) : messaggi.Clear()
                ' These are the four triangular faces of a tetrahedron over the four vertices
                ' entered above, so four faces are expected in the file.
                For Each fc In {"1,2,3", "1,2,4", "2,3,4", "1,3,4"}
                    f.TxtFaccia.Text = fc
                    f.BtnRegFaccia.PerformClick()
                Next
                f.BtnAnnullaFaccia.PerformClick()
                Anteprima(f.PicOggetto).Dispose()
                f.BtnRegistra.PerformClick()
            End Sub)
        Dim p0 = Assert.Single(Poliedri)
        Dim letto = DB_LeggiPoliedro(p0.ID)
        Assert.Equal(4, letto.Vertici.Count)
        Assert.Equal(4, letto.Facce.Count)
        Assert.Equal("tetraedro", letto.Descrizione)
    End Sub

    <Fact>
    Public Sub UnTestoModificatoEUnPoliedroEliminatoDallaSchedaDellOggetto()
        Finestra()
        ' The objects are added both to the in-memory list and to the file, so that
        ' ApriSchedaOggetto can find them by ID.
        Dim t As New Testo With {.Contenuto = "prima"}
        Testi.Add(t)
        DB_AggiungiTesto(t)
        Dim p As New Poliedro
        For Each v In {New Point3D(0, 0, 0), New Point3D(1, 0, 0), New Point3D(0, 1, 0)}
            p.Vertici.Add(v)
        Next
        p.Facce.Add({1, 2, 3})
        Poliedri.Add(p)
        DB_AggiungiPoliedro(p)

        Scheda(Of FrmTesto)(Sub() ApriSchedaOggetto("Testo", "Modifica", t.ID),
            Sub(f)
                f.TextBox9.Text = "dopo"
                f.Button1.PerformClick()
            End Sub)
        Assert.Equal("dopo", DB_LeggiTesto(t.ID).Contenuto)

        ' il poliedro si elimina col comando Cancella, che chiede se eliminarne anche le facce
        AlProssimoForm(Of FrmPoliedro)(Sub(f) f.BtnRegistra.PerformClick())
        ' Scheda is not used here because its check on messages would fail on the expected delete
        ' confirmation. The handler registered above registers the sheet, and the timer answers
        ' the confirmation with its first button.
        ApriSchedaOggetto("Poliedro", "Elimina", p.ID)
        Assert.Contains(messaggi, Function(m) m.Contains("Stai per eliminare 1 Poliedro"))
        Assert.Empty(Poliedri)
        Assert.Null(DB_LeggiPoliedro(p.ID))
    End Sub

    <Fact>
    Public Sub UnOggettoCompostoDiDueLineeLeHaPerFiglieNelFile()
        Finestra()
        ' Two lines from x = 0 to x = 5, at y = 1 and y = 2.
        For i = 1 To 2
            Dim l As New Linea With {.Punto1 = New Point3D(0, i, 0), .Punto2 = New Point3D(5, i, 0)}
            Linee.Add(l)
            DB_AggiungiLinea(l)
        Next
        ' "Registra" without an ID opens the sheet for a new composite object.
        Scheda(Of FrmOggettoComposto)(Sub() ApriSchedaOggetto("OggettoComposto", "Registra"),
            Sub(f)
                f.TxtDescr.Text = "coppia"
                f.TSaddOggettoFiglio.PerformClick()
                ' Choosing "Linee" fills ListViewTipiBase. Every item is selected and BtnSel adds
                ' them as children, so both lines must get the new object as their parent in the
                ' file.
                f.CmbTipiBase.SelectedItem = "Linee"
                For Each it As ListViewItem In f.ListViewTipiBase.Items
                    it.Selected = True
                Next
                f.BtnSel.PerformClick()
                Anteprima(f.PicOggetto).Dispose()
                f.BtnRegistra.PerformClick()
            End Sub)
        Dim oc = Assert.Single(OggettiComposti)
        Assert.Equal(2, oc.Figli.Count)
        Assert.All(Linee, Sub(l) Assert.Equal(oc.ID, DB_LeggiLinea(l.ID).IdOggettoPadre))
        Assert.Equal("coppia", DB_LeggiOggettoComposto(oc.ID).Descrizione)
    End Sub

    <Fact>
    Public Sub UnOggettoCompostoConImmagineEQuotaSiApreSiVedeERegistraLeModifiche()
        Finestra()
        Dim c As New Cubo With {.Lato = 2}
        Dim i As New Immagine With {.Posizione = New Point3D(3, 0, 0), .Larghezza = 2, .Altezza = 1}
        Dim q As New Quota With {.Punto1 = New Point3D(0, -2, 0), .Punto2 = New Point3D(4, -2, 0)}
        Cubi.Add(c) : Immagini.Add(i) : Quote.Add(q)
        Dim oc As New OggettoComposto With {.Descrizione = "con immagine"}
        oc.Figli.AddRange({c, i, q})
        OggettiComposti.Add(oc)
        ' Only the composite object is written here. The checks below expect the image and the
        ' dimension to be in the file with the composite as their parent after registration.
        DB_AggiungiOggetto(oc)
        Scheda(Of FrmOggettoComposto)(Sub() ApriSchedaOggetto("OggettoComposto", "Modifica", oc.ID),
            Sub(f)
                Anteprima(f.PicOggetto).Dispose()
                f.TxtDescr.Text = "modificato"
                f.BtnRegistra.PerformClick()
            End Sub)
        Assert.Equal("modificato", DB_LeggiOggettoComposto(oc.ID).Descrizione)
        Assert.Equal(oc.ID, DB_LeggiImmagine(i.ID).IdOggettoPadre)
        Assert.Equal(oc.ID, DB_LeggiQuota(q.ID).IdOggettoPadre)
    End Sub

    <Fact>
    Public Sub UnProgettoImportatoDiventaUnOggettoCompostoDelleSueLinee()
        ImpostazioniDiProva()
        ' A second project holding two lines is written first. Its path is later typed into the
        ' open dialog, and its name, without extension, becomes the composite object's
        ' description.
        Dim altro = NuovoProgetto()
        For i = 1 To 2
            DB_AggiungiLinea(New Linea With {.Punto1 = New Point3D(0, i, 0), .Punto2 = New Point3D(5, i, 0)})
        Next
        Dim frm = Finestra()
        ' il punto base scritto apre la scelta del file: si risponde col progetto appena scritto
        frm.ImportOggettoComposto.PerformClick()
        ' The timer stops itself as soon as the dialog shows, so it acts only once. The controls
        ' are searched breadth-first because the combo box and the button are nested inside
        ' containers of the dialog.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick,
            Sub()
                Dim d = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso x.Text = "Apri Progetto Draw3D")
                If d Is Nothing Then Return
                t.Stop()
                Dim controlli As New List(Of Control)
                Dim coda As New Queue(Of Control)(d.Controls.Cast(Of Control))
                While coda.Count > 0
                    Dim c = coda.Dequeue()
                    controlli.Add(c)
                    For Each figlio As Control In c.Controls : coda.Enqueue(figlio) : Next
                End While
                ' The editable combo (DropDown style) takes the path, and "Open" confirms it.
                controlli.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = altro
                controlli.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
            End Sub
        t.Start()
        ' Scrivi blocks while the file dialog is modal, and the timer ticks run inside that loop.
        ' The timer is disposed only after the import has returned.
        Scrivi(frm, "10;0;0")
        t.Dispose()

        Dim oc = Assert.Single(OggettiComposti)
        Assert.Equal(IO.Path.GetFileNameWithoutExtension(altro), oc.Descrizione)
        Assert.Equal(2, oc.Figli.Count)
        ' Each line is moved by the base point: a line that started at (0,1,0) must now have
        ' Punto1.X = 10.
        Assert.All(Linee, Sub(l)
                              Assert.Equal(10, l.Punto1.X)
                              Assert.Equal(oc.ID, DB_LeggiLinea(l.ID).IdOggettoPadre)
                          End Sub)
        Assert.True(messaggi.Count = 0, String.Join(vbLf, messaggi))
    End Sub

    <Fact>
    Public Sub UnaBarraNascostaInFrmDisplaySparisceDallaFinestraPrincipaleERiapertaSiRimostra()
        Dim frm = Finestra()
        ' This is the shared settings object, so the Finally block restores the view bar, saves it
        ' and calls ImpostaMenu. Later tests then start with the bar shown.
        Dim impostazioni = Global.Draw3d_Net9.My.MySettings.Default
        Try
            Scheda(Of FrmDisplay)(AddressOf frm.TSEntityDisplay.PerformClick,
                Sub(f)
                    f.ChkBarraVista.Checked = False
                    Anteprima(f.PictureBox1).Dispose()
                    f.Button1.PerformClick()
                End Sub)
            Assert.False(impostazioni.ShowBarraVista)
            ' Only the view panel must hide; the file panel stays visible.
            Assert.False(frm.PanelVista.Visible)
            Assert.True(frm.PanelFile.Visible)

            ' la stessa scheda riaperta riparte dalle impostazioni: una riga per tipo di linea
            Dim righe As Integer
            Scheda(Of FrmDisplay)(AddressOf frm.TSEntityDisplay.PerformClick,
                Sub(f)
                    ' Rows are counted while the sheet is open and checked after it closes,
                    ' against the expected six.
                    righe = f.DgvParam.Rows.Count
                    f.ChkBarraVista.Checked = True
                    f.Button1.PerformClick()
                End Sub)
            Assert.Equal(6, righe)
            Assert.True(frm.PanelVista.Visible)
        Finally
            impostazioni.ShowBarraVista = True
            impostazioni.Save()
            frm.ImpostaMenu()
        End Try
    End Sub
End Class
