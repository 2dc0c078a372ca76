Imports TORSALIN.ModFileDB
Imports TORSALIN.ModUndoRedo

''' <summary>
''' I lavori della libreria sul file di progetto: lettura di ritorno, esportazione DXF ed Excel,
''' annulla/ripeti, e le regole su cui poggiano.
''' </summary>
Public Class LibreriaTests

    ''' <summary>Tutti gli oggetti in memoria, scritti con la serializzazione della libreria e ordinati.</summary>
    Private Shared Function Istantanea() As List(Of String)
        Dim righe As New List(Of String)
        For Each t In tipiBase.Concat({"OggettiComposti"})
            For Each o In GetCollezioneByTipo(t)
                righe.Add(OggettoToString(o))
            Next
        Next
        righe.Sort(StringComparer.Ordinal)
        Return righe
    End Function

    ''' <summary>Un piccolo disegno aggiunto come lo aggiungono i dialoghi: lista del modulo + DB_Aggiungi.</summary>
    Private Shared Sub DisegnoDiProva()
        Dim l As New Linea With {.Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(10, 5, 0), .Colore = Color.Red}
        Linee.Add(l) : DB_AggiungiLinea(l, -1, Nothing)

        Dim pl As New Polilinea With {.Punti = New List(Of Point3D) From {New Point3D(0, 0, 1), New Point3D(4, 0, 1), New Point3D(4, 3, 2)}}
        Polilinee.Add(pl) : DB_AggiungiPolilinea(pl, -1, Nothing)

        Dim s As New Superficie With {
            .Vertici = New List(Of Point3D) From {New Point3D(0, 0, 0), New Point3D(8, 0, 0), New Point3D(8, 8, 0), New Point3D(0, 8, 0)},
            .VerticiInt = New List(Of Point3D) From {New Point3D(2, 2, 0), New Point3D(4, 2, 0), New Point3D(4, 4, 0)}}
        Superfici.Add(s) : DB_AggiungiSuperficie(s, -1, Nothing)

        Dim pd As New Poliedro With {.Descrizione = "tetra",
            .Vertici = New List(Of Point3D) From {New Point3D(0, 0, 0), New Point3D(1, 0, 0), New Point3D(0, 1, 0), New Point3D(0, 0, 1)},
            .Facce = New List(Of Integer()) From {({1, 3, 2}), ({1, 2, 4}), ({2, 3, 4}), ({1, 4, 3})}}
        Poliedri.Add(pd) : DB_AggiungiPoliedro(pd, -1, Nothing)

        Dim figlio As New Cubo With {.Posizione = New Point3D(20, 0, 0), .Lato = 2}
        Cubi.Add(figlio) : DB_AggiungiCubo(figlio, -1, Nothing)
        Dim oc As New OggettoComposto With {.Descrizione = "gruppo", .Centro = New Point3D(20, 0, 0)}
        oc.Figli.Add(figlio)
        DB_AggiungiOggettoComposto(oc, -1, Nothing)
        figlio.IdOggettoPadre = oc.ID
        DB_ModificaOggetto(figlio)
        OggettiComposti.Add(oc)
    End Sub

    <Fact>
    Public Sub IlFileDiProgettoRileggeGliStessiOggetti()
        NuovoProgetto()
        DisegnoDiProva()
        Dim t As New Testo With {.Posizione = New Point3D(20, 3, 0), .Contenuto = "etichetta", .IdOggettoPadre = OggettiComposti.Single().ID}
        Testi.Add(t) : DB_AggiungiTesto(t)
        OggettiComposti.Single().Figli.Insert(0, t)     ' i figli si rileggono nell'ordine dei tipi: Testi prima di Cubi
        Dim prima = Istantanea()

        LeggiFile()

        Assert.Equal(prima, Istantanea())
        Assert.Equal(2, OggettiComposti.Single().Figli.Count)
        Assert.Same(Testi.Single(), OggettiComposti.Single().Figli(0))
        Assert.Same(Cubi.Single(), OggettiComposti.Single().Figli(1))
    End Sub

    ''' <summary>Conta le entità della sezione ENTITIES di un DXF per nome (codice di gruppo 0).</summary>
    Private Shared Function EntitaDXF(percorso As String) As Dictionary(Of String, Integer)
        Dim righe = IO.File.ReadAllLines(percorso)
        Dim conta As New Dictionary(Of String, Integer)
        Dim inEntita = False
        For i = 0 To righe.Length - 2 Step 2
            Dim codice = righe(i).Trim(), valore = righe(i + 1).Trim()
            If codice = "2" AndAlso valore = "ENTITIES" Then inEntita = True
            If codice <> "0" OrElse Not inEntita Then Continue For
            If valore = "ENDSEC" Then Exit For
            conta(valore) = If(conta.ContainsKey(valore), conta(valore), 0) + 1
        Next
        Return conta
    End Function

    <Fact>
    Public Sub EsportaDXFScriveUnaEntitaPerOggettoEUnaFacciaPerFaccia()
        NuovoProgetto()
        Dim disCubi = DCglobale.DisCubi
        Try
            DCglobale.DisCubi = True
            DisegnoDiProva()
            Dim c As New Cerchio With {.Centro = New Point3D(1, 1, 0), .Raggio = 3}
            Cerchi.Add(c) : DB_AggiungiCerchio(c, -1, Nothing)
            Dim file = IO.Path.ChangeExtension(NomeProgetto, ".dxf")
            Dim msg = ""

            Assert.True(EsportaDXF(file, msg), msg)

            Dim n = EntitaDXF(file)
            Assert.Equal(1, n("LINE"))
            Assert.Equal(1, n("CIRCLE"))
            ' polilinea di 3 punti: POLYLINE, 3 VERTEX, SEQEND
            Assert.Equal(1, n("POLYLINE"))
            Assert.Equal(3, n("VERTEX"))
            Assert.Equal(1, n("SEQEND"))
            ' superficie 1 + tetraedro 4 + cubo (figlio del composto) 6
            Assert.Equal(11, n("3DFACE"))
            IO.File.Delete(file)
        Finally
            DCglobale.DisCubi = disCubi
        End Try
    End Sub

    ''' <summary>Rilegge il file di progetto (LeggiFile) e ne dà l'istantanea; la storia annulla/ripeti resta quella di prima.</summary>
    Private Shared Function FileRiletto() As List(Of String)
        Dim storia As New List(Of RigoRegistroUndoRedo)(RegistroUndoRedo), pos = PosizioneUR
        LeggiFile()
        RegistroUndoRedo.AddRange(storia) : PosizioneUR = pos
        Return Istantanea()
    End Function

    ''' <summary>Esegue la modifica sul disegno di prova; Undo e Redo devono riportare memoria e file allo stato di prima e di dopo.</summary>
    Private Shared Sub AnnullaERipeti(modifica As Action)
        NuovoProgetto()
        DisegnoDiProva()
        LeggiFile()
        Dim prima = Istantanea()

        modifica()
        Dim dopo = Istantanea()
        Assert.NotEqual(prima, dopo)
        Assert.Equal(dopo, FileRiletto())

        Dim msg = ""
        Assert.True(Undo(msg), msg)
        Assert.Equal(prima, Istantanea())
        Assert.Equal(prima, FileRiletto())

        Assert.True(Redo(msg), msg)
        Assert.Equal(dopo, Istantanea())
        Assert.Equal(dopo, FileRiletto())
    End Sub

    <Fact>
    Public Sub AnnullaERipetiRipristinanoListeEFile()
        ' "Cancella" del composto rispondendo "No": i figli restano nel disegno, scollegati
        AnnullaERipeti(Sub() CancellaOggettiSelezionati(New HashSet(Of IOggettoDraw) From {OggettiComposti.Single()}, False))
        ' "Stira" del composto: il figlio viaggia dentro l'istantanea del composto
        AnnullaERipeti(Sub() StiraOggettiSelezionati(New HashSet(Of IOggettoDraw) From {OggettiComposti.Single()}, 1, 2, 3))
    End Sub

    <Fact>
    Public Sub EsportaXLSRilettoConImportaXLSDaGliStessiOggetti()
        NuovoProgetto()
        DisegnoDiProva()
        Dim file = IO.Path.ChangeExtension(NomeProgetto, ".xlsx")
        Dim msg = ""
        Assert.True(EsportaXLS(file, cnn, msg), msg)
        LeggiFile()
        Dim prima = Istantanea()

        ' In un progetto nuovo, come fa "Importa da Excel": ImportaXLS e poi LeggiFile
        NuovoProgetto()
        Assert.True(ImportaXLS(file, cnn, msg, False), msg)
        LeggiFile()

        Assert.Equal(prima, Istantanea())
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub CopiaNegliAppuntiEIncollaRiportanoGliOggettiNelPuntoDato()
        NuovoProgetto()
        DisegnoDiProva()
        LeggiFile()
        Dim pl = Polilinee.Single(), s = Superfici.Single(), pd = Poliedri.Single(), oc = OggettiComposti.Single()

        ' come "Copia Negli Appunti" e "Incolla Dagli Appunti" del programma; il punto minimo (0,0,0) va in (100,0,0)
        Dim testo = CopiaNegliAppunti(New HashSet(Of IOggettoDraw) From {pl, s, pd, oc})
        Windows.Forms.Clipboard.SetText(testo, Windows.Forms.TextDataFormat.UnicodeText)
        IncollaDagliAppunti(New Point3D(100, 0, 0))
        LeggiFile()

        Dim sposta = Function(pts As IEnumerable(Of Point3D)) pts.Select(Function(p) $"{p.X + 100};{p.Y};{p.Z}").ToList()
        Dim punti = Function(pts As IEnumerable(Of Point3D)) pts.Select(Function(p) $"{p.X};{p.Y};{p.Z}").ToList()
        Assert.Equal(sposta(pl.Punti), punti(Polilinee.Single(Function(x) x.ID <> pl.ID).Punti))
        Dim s2 = Superfici.Single(Function(x) x.ID <> s.ID)
        Assert.Equal(sposta(s.Vertici), punti(s2.Vertici))
        Assert.Equal(sposta(s.VerticiInt), punti(s2.VerticiInt))
        Dim pd2 = Poliedri.Single(Function(x) x.ID <> pd.ID)
        Assert.Equal(sposta(pd.Vertici), punti(pd2.Vertici))
        Assert.Equal(pd.Facce, pd2.Facce)
        Dim oc2 = OggettiComposti.Single(Function(x) x.ID <> oc.ID)
        Dim cubo2 = Assert.IsType(Of Cubo)(oc2.Figli.Single())
        Assert.Equal(punti({New Point3D(120, 0, 0)}), punti({cubo2.Posizione}))
        Assert.Equal(1, Linee.Count)
    End Sub

    <Fact>
    Public Sub CleanDBTogliePerFileEMemoriaSoloIDuplicati()
        NuovoProgetto()
        DisegnoDiProva()
        ' la stessa linea al contrario e la stessa polilinea
        Dim l As New Linea With {.Punto1 = New Point3D(10, 5, 0), .Punto2 = New Point3D(0, 0, 0)}
        Linee.Add(l) : DB_AggiungiLinea(l, -1, Nothing)
        Dim pl As New Polilinea With {.Punti = Polilinee(0).Punti.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()}
        Polilinee.Add(pl) : DB_AggiungiPolilinea(pl, -1, Nothing)
        ' una linea diversa resta
        Dim altra As New Linea With {.Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(10, 5, 1)}
        Linee.Add(altra) : DB_AggiungiLinea(altra, -1, Nothing)

        Assert.Equal(2, CleanDB())
        Dim inMemoria = Istantanea()
        LeggiFile()

        Assert.Equal(inMemoria, Istantanea())
        Assert.Equal(2, Linee.Count)
        Assert.Equal(3, Polilinee.Single().Punti.Count)
    End Sub

    <Fact>
    Public Sub ImportaXLSCheRifiutaIlFileLasciaIlProgettoComEra()
        NuovoProgetto()
        DisegnoDiProva()
        Dim file = IO.Path.ChangeExtension(NomeProgetto, ".xlsx")
        Dim msg = ""
        Assert.True(EsportaXLS(file, cnn, msg), msg)
        LeggiFile()
        Dim prima = Istantanea()

        ' un foglio Linee con due righe dello stesso ID: l'inserimento fallisce dopo lo svuotamento delle tabelle
        Dim xl As New Microsoft.Office.Interop.Excel.Application()
        Dim wb = xl.Workbooks.Open(file)
        Dim ws = wb.Sheets("Linee")
        For c = 1 To ws.UsedRange.Columns.Count
            ws.Cells(3, c).Value2 = ws.Cells(2, c).Value2
        Next
        wb.SaveAs(file)
        xl.Quit()
        Assert.False(ImportaXLS(file, cnn, msg, False))
        LeggiFile()
        Assert.Equal(prima, Istantanea())

        ' un file che non è un foglio Excel
        IO.File.WriteAllText(file, "non sono un xlsx")
        Assert.False(ImportaXLS(file, cnn, msg, False))
        LeggiFile()
        Assert.Equal(prima, Istantanea())
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub OrdinaSegmentiPerContiguitaTieneTuttiISegmentiAncheDaMetaCatenaEDaDueCatene()
        Dim p = Function(x As Double) New Point3D(x, 0, 0)
        Dim testo = Function(segs As List(Of (Point3D, Point3D))) String.Join(" ", segs.Select(Function(s) $"{s.Item1.X}-{s.Item2.X}"))
        ' il primo segmento sta a metà della catena 0-1-2-3
        Assert.Equal("0-1 1-2 2-3", testo(ModEstendiTaglia.OrdinaSegmentiPerContiguita(New List(Of (Point3D, Point3D)) From {(p(1), p(2)), (p(1), p(0)), (p(2), p(3))})))
        ' due catene staccate: la seconda segue la prima
        Assert.Equal("0-1 1-2 5-6", testo(ModEstendiTaglia.OrdinaSegmentiPerContiguita(New List(Of (Point3D, Point3D)) From {(p(0), p(1)), (p(5), p(6)), (p(2), p(1))})))
    End Sub

    <Fact>
    Public Sub SpecchioDiUnCompostoSelezionatoColSuoFiglioLoSpecchiaUnaVolta()
        NuovoProgetto()
        Dim l As New Linea With {.Punto1 = New Point3D(1, 0, 0), .Punto2 = New Point3D(2, 0, 0)}
        Linee.Add(l) : DB_AggiungiLinea(l, -1, Nothing)
        Dim oc As New OggettoComposto With {.Descrizione = "gruppo"}
        oc.Figli.Add(l)
        DB_AggiungiOggettoComposto(oc, -1, Nothing)
        l.IdOggettoPadre = oc.ID
        DB_ModificaOggetto(l)
        OggettiComposti.Add(oc)

        ' una finestra di selezione prende il composto e il figlio; lo specchio è l'asse Y
        SpecchiaOggettiSelezionati(New HashSet(Of IOggettoDraw) From {oc, l}, New Point3D(0, -1, 0), New Point3D(0, 1, 0), True)
        Assert.Equal(-1, l.Punto1.X, 4)
        Assert.Equal(-2, l.Punto2.X, 4)
    End Sub
End Class
