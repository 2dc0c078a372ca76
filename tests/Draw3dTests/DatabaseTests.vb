Imports System.Windows.Forms
Imports Draw3d_Net9
Imports TORSALIN.ModFileDB

''' <summary>
''' La finestra Database (FrmDB) aperta dal pulsante della barra principale sul progetto aperto: le
''' griglie, l'eliminazione dalla scheda, l'esportazione e l'importazione Excel, l'esportazione DXF.
''' </summary>
Public Class DatabaseTests

    ''' <summary>Un progetto con due linee, un cerchio e due polilinee, aggiunti come fanno le schede.</summary>
    Private Shared Function ProgettoConOggetti() As FrmDraw
        Dim main = FinestraConProgetto()
        For Each l In {New Linea With {.Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(10, 0, 0)},
                       New Linea With {.Punto1 = New Point3D(1, 2, 3), .Punto2 = New Point3D(4, 5, 6)}}
            Linee.Add(l) : DB_AggiungiLinea(l, -1, Nothing)
        Next
        Dim c As New Cerchio With {.Centro = New Point3D(5, 5, 0), .Raggio = 2}
        Cerchi.Add(c) : DB_AggiungiCerchio(c, -1, Nothing)
        For Each punti In {New Point3D() {New Point3D(0, 0, 0), New Point3D(3, 1, 0), New Point3D(6, 0, 2)}, New Point3D() {New Point3D(7, 7, 7), New Point3D(8, 8, 8)}}
            Dim p As New Polilinea
            p.Punti.AddRange(punti)
            Polilinee.Add(p) : DB_AggiungiPolilinea(p, -1, Nothing)
        Next
        Return main
    End Function

    ''' <summary>Apre FrmDB dal pulsante Database della finestra principale.</summary>
    Private Shared Function ApriDB(main As FrmDraw) As FrmDB
        main.TSDatabase.PerformClick()
        Dim db = Global.Draw3d_Net9.My.MyProject.Forms.FrmDB
        Assert.True(Attendi(Function() db.Visible), "FrmDB non si è aperta")
        Return db
    End Function

    ''' <summary>Seleziona la scheda della tabella e ne restituisce la griglia principale (la prima).</summary>
    Private Shared Function Griglia(db As FrmDB, tabella As String) As DataGridView
        db.TabTabelle.SelectedTab = db.TabTabelle.TabPages.Cast(Of TabPage).First(Function(t) t.Text = tabella)
        Application.DoEvents()
        Return PrimaGriglia(db.TabTabelle.SelectedTab)
    End Function

    Private Shared Function PrimaGriglia(c As Control) As DataGridView
        If TypeOf c Is DataGridView Then Return CType(c, DataGridView)
        If TypeOf c Is SplitContainer Then Return PrimaGriglia(CType(c, SplitContainer).Panel1)
        Return c.Controls.Cast(Of Control).Select(AddressOf PrimaGriglia).FirstOrDefault(Function(g) g IsNot Nothing)
    End Function

    Private Shared Function IdInGriglia(g As DataGridView) As List(Of Integer)
        Return g.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).Select(Function(r) CInt(r.Cells("ID").Value)).ToList()
    End Function

    Private Shared Function IdNelFile(tabella As String) As List(Of Integer)
        Using cmd As New Data.SQLite.SQLiteCommand("SELECT ID FROM [" & tabella & "] ORDER BY ID", cnn), rd = cmd.ExecuteReader()
            Dim ids As New List(Of Integer)
            While rd.Read() : ids.Add(rd.GetInt32(0)) : End While
            Return ids
        End Using
    End Function

    ''' <summary>
    ''' Fa clic sul pulsante mentre un timer accetta i dialoghi di Windows Forms che si aprono (file:
    ''' Salva/Apri, con nomeFile nella casella del nome se dato; messaggi: Sì/OK); le schede del
    ''' programma restano a AlProssimoForm. Restituisce "tipo:titolo" di ogni dialogo accettato.
    ''' </summary>
    Private Shared Function ClicAccettando(pulsante As ToolStripButton, Optional nomeFile As String = Nothing) As List(Of String)
        Dim visti As New List(Of String)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Visible AndAlso x.Modal AndAlso x.GetType().Assembly Is GetType(Form).Assembly)
                If f Is Nothing Then Return
                visti.Add(f.GetType().Name & ":" & f.Text)
                If nomeFile IsNot Nothing AndAlso f.GetType().Name = "DialogForm" Then
                    ' la casella del nome file è la ComboBox modificabile
                    f.Controls.OfType(Of ComboBox).Last(Function(cb) cb.DropDownStyle = ComboBoxStyle.DropDown).Text = nomeFile
                End If
                f.AcceptButton.PerformClick()
            End Sub
        timer.Start()
        Try
            pulsante.PerformClick()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return visti
    End Function

    ''' <summary>Tutti gli oggetti del progetto, scritti come li scrive l'annulla/ripeti (tipo, ID e dati).</summary>
    Private Shared Function OggettiDelProgetto() As List(Of String)
        Return Linee.Cast(Of IOggettoDraw).Concat(Cerchi).Concat(Polilinee).Select(AddressOf ModUndoRedo.OggettoToString).OrderBy(Function(x) x).ToList()
    End Function

    <Fact>
    Public Sub LaGrigliaDiUnTipoMostraGliOggettiDelProgetto()
        Dim db = ApriDB(ProgettoConOggetti())
        Try
            Assert.Equal(Linee.Select(Function(l) l.ID), IdInGriglia(Griglia(db, "Linee")))
            Assert.Equal(Cerchi.Select(Function(c) c.ID), IdInGriglia(Griglia(db, "Cerchi")))
            ' sotto la polilinea selezionata, la griglia dei suoi punti
            Dim g = Griglia(db, "Polilinee")
            Assert.Equal(Polilinee.Select(Function(p) p.ID), IdInGriglia(g))
            g.CurrentCell = g.Rows(1).Cells(0)
            Dim punti = CType(g.Parent.Parent, SplitContainer).Panel2.Controls(0).Controls.OfType(Of DataGridView).Single()
            Assert.Equal(2, CType(punti.DataSource, DataTable).Rows.Count)
        Finally
            db.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EliminaDallaGrigliaTogliLOggettoDalFileDelProgetto()
        Dim db = ApriDB(ProgettoConOggetti())
        Try
            Dim g = Griglia(db, "Polilinee")
            g.CurrentCell = g.Rows(1).Cells(0)
            Dim resta = Polilinee(0).ID, via = Polilinee(1).ID
            Dim titolo As String = Nothing
            AlProssimoForm(Of FrmPolilinea)(Sub(f)
                                                titolo = f.Button1.Text & " " & f.IDPolilinea
                                                f.Button1.PerformClick()
                                                If f.Visible Then f.Close()
                                            End Sub)
            Assert.Empty(ClicAccettando(db.Elimina))
            Assert.Equal("Elimina " & via, titolo)
            Assert.Equal({resta}, IdNelFile("Polilinee"))
            Assert.Equal(3, IdNelFile("PuntiPolilinea").Count)
            Assert.Equal({resta}, IdInGriglia(PrimaGriglia(db.TabTabelle.SelectedTab)))
        Finally
            db.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CleanDBTogliDalFileLeLineeDoppie()
        Dim main = ProgettoConOggetti()
        ' la stessa linea percorsa al contrario è un doppione
        Dim doppia As New Linea With {.Punto1 = New Point3D(10, 0, 0), .Punto2 = New Point3D(0, 0, 0)}
        Linee.Add(doppia) : DB_AggiungiLinea(doppia, -1, Nothing)
        Dim db = ApriDB(main)
        Try
            Griglia(db, "Linee")
            Assert.Equal({"MessageBoxForm:Clean DB"}, ClicAccettando(db.Clean))
            Assert.DoesNotContain(doppia.ID, IdNelFile("Linee"))
            Assert.Equal(2, IdNelFile("Linee").Count)
            Assert.Equal(IdNelFile("Linee"), IdInGriglia(PrimaGriglia(db.TabTabelle.SelectedTab)))
        Finally
            db.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EsportaInExcelPoiImportaRestituisceGliStessiOggetti()
        Dim main = ProgettoConOggetti()
        Dim attesi = OggettiDelProgetto()
        Dim xlsx = IO.Path.ChangeExtension(NomeProgetto, ".xlsx")
        Dim db = ApriDB(main)
        Try
            ' Salva col nome proposto, Sì ad aprirlo; qui non c'è un programma per aprirlo: l'errore si vede
            Assert.Equal({"DialogForm:Esporta Progetto Draw3D", "MessageBoxForm:Draw3d_Net9", "MessageBoxForm:Errore apertura file"},
                         ClicAccettando(db.ExportExcel))
            Assert.True(IO.File.Exists(xlsx))

            ' il progetto cambia: via una linea, un cerchio in più
            DB_EliminaLinea(Linee(0).ID, Nothing) : Linee.RemoveAt(0)
            Dim c As New Cerchio With {.Centro = New Point3D(1, 1, 1), .Raggio = 9}
            Cerchi.Add(c) : DB_AggiungiCerchio(c, -1, Nothing)
            Assert.NotEqual(attesi, OggettiDelProgetto())

            Assert.Equal({"DialogForm:Importa Progetto Draw3D da Excel", "MessageBoxForm:Importa Progetto Draw3D"},
                         ClicAccettando(db.ImportExcel, xlsx))
            Assert.Equal(attesi, OggettiDelProgetto())
            Assert.Equal(Linee.Select(Function(l) l.ID), IdInGriglia(Griglia(db, "Linee")))
        Finally
            db.Close()
        End Try
    End Sub

    <Fact>
    Public Sub EsportaDXFScriveUnEntitaPerOggetto()
        Dim db = ApriDB(ProgettoConOggetti())
        Dim dxf = IO.Path.ChangeExtension(NomeProgetto, ".dxf")
        Try
            Assert.Equal({"DialogForm:Esporta Progetto Draw3D", "MessageBoxForm:Draw3d_Net9", "MessageBoxForm:Errore apertura file"},
                         ClicAccettando(db.ExportCad))
            ' i nomi delle entità seguono il codice di gruppo 0 nella sezione ENTITIES
            Dim righe = IO.File.ReadAllLines(dxf).Select(Function(r) r.Trim()).ToList()
            Dim da = righe.IndexOf("ENTITIES")
            Dim entita = Enumerable.Range(da + 1, righe.Count - da - 1).Where(Function(i) righe(i - 1) = "0").Select(Function(i) righe(i)).ToList()
            Assert.Equal(2, entita.Where(Function(e) e = "LINE").Count())
            Assert.Equal(1, entita.Where(Function(e) e = "CIRCLE").Count())
            Assert.Equal(2, entita.Where(Function(e) e = "POLYLINE").Count())
            Assert.Equal(5, entita.Where(Function(e) e = "VERTEX").Count())
        Finally
            db.Close()
        End Try
    End Sub
End Class
