Imports System.Data.SQLite
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports Microsoft.Office.Interop

Partial Public Module ModD3d25

#Region "Confronto per riferimento"
    ''' <summary>
    ''' Confronta gli oggetti per riferimento (ReferenceEqualityComparer di .NET 5 manca in .NET
    ''' Framework 4.8). Implementa IEqualityComparer(Of Object), quindi per covarianza vale per
    ''' HashSet(Of IOggettoDraw) e simili.
    ''' </summary>
    Private NotInheritable Class ReferenceEqualityComparer
        Implements IEqualityComparer(Of Object)

        Public Shared ReadOnly Instance As New ReferenceEqualityComparer()

        Private Sub New()
        End Sub

        Public Overloads Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            Return ReferenceEquals(x, y)
        End Function

        Public Overloads Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj)
        End Function
    End Class
#End Region

#Region "Nomi copia"
    ''' <summary>
    ''' Nome univoco per una copia: "Tavolo" → "Tavolo - Copia", poi "Tavolo - Copia 2", "Tavolo -
    ''' Copia 3"... Un suffisso " - Copia..." già presente viene tolto prima, così la copia di una
    ''' copia riparte dal nome base. Il nome scelto viene aggiunto a names, così le copie successive
    ''' dello stesso gruppo lo vedono già occupato. names può essere Nothing.
    ''' </summary>
    Public Function UniqueCopyName(desc As String, names As HashSet(Of String)) As String
        Dim baseName As String = If(desc, "").Trim()
        Dim k As Integer = baseName.IndexOf(" - Copia", StringComparison.OrdinalIgnoreCase)
        If k >= 0 Then baseName = baseName.Substring(0, k).Trim()

        Dim nome As String = baseName & " - Copia"
        Dim n As Integer = 2
        If names IsNot Nothing Then
            Do While names.Contains(nome)
                nome = baseName & " - Copia " & n.ToString(CultureInfo.InvariantCulture)
                n += 1
            Loop
            names.Add(nome)
        End If
        Return nome
    End Function
#End Region

#Region "Cancella"
    ''' <summary>
    ''' Cancella gli oggetti dell'insieme da memoria e DB e registra l'Undo.
    ''' EliminaFigliComposti: True elimina anche i figli dei composti, False li conserva scollegati
    ''' (IdOggettoPadre = -1). EliminaPoliedri: True elimina i poliedri per intero, False ne
    ''' trasforma le facce in Superfici. Gli oggetti cancellati escono dall'insieme.
    ''' Se il rigo Undo corrente registra già la cancellazione di tutti gli oggetti (il chiamante ha
    ''' aperto il proprio rigo, es. "Disegna Poliedro"), non ne apre uno nuovo.
    ''' </summary>
    Public Sub CancellaOggettiSelezionati(OggettiSel As HashSet(Of IOggettoDraw),
                                          Optional EliminaFigliComposti As Boolean = False,
                                          Optional EliminaPoliedri As Boolean = False)
        If OggettiSel Is Nothing OrElse OggettiSel.Count = 0 Then Exit Sub

        Dim lista As List(Of IOggettoDraw) = OggettiSel.Where(Function(o) o IsNot Nothing).ToList()
        If lista.Count = 0 Then Exit Sub

        If Not CancellazioneGiaRegistrata(lista) Then BeginRigo("Cancella")

        Dim eliminati As New HashSet(Of IOggettoDraw)(ReferenceEqualityComparer.Instance)
        Dim creati As New List(Of IOggettoDraw)

        For Each obj In lista
            If eliminati.Contains(obj) Then Continue For
            Select Case True
                Case TypeOf obj Is OggettoComposto
                    Dim oc = CType(obj, OggettoComposto)
                    If EliminaFigliComposti Then
                        ' Composto e tutti i discendenti: un'istantanea per ciascuno (come AddCreatedPostDeep)
                        Dim albero As List(Of IOggettoDraw) = AlberoComposto(oc)
                        For Each n In albero
                            AddDeletedAnte(n)
                        Next
                        For Each n In albero
                            CancellaOggetto(n, False)
                            eliminati.Add(n)
                        Next
                    Else
                        ' I figli restano nel disegno: prima li scollego (memoria + DB), così la
                        ' cancellazione a cascata del composto non li trova più.
                        Dim tutti As List(Of IOggettoDraw) = TuttiGliOggetti()
                        For Each f In FigliDelComposto(oc, tutti)
                            AddModifiedAnte(f)
                            f.IdOggettoPadre = -1
                            ' un figlio noto solo dentro Figli entra nelle liste, così resta nel disegno
                            If Not tutti.Any(Function(x) ReferenceEquals(x, f)) Then InserisciInMemoria(f)
                            DB_ModificaOggetto(f, Nothing)
                            AddModifiedPost(f)
                        Next
                        ' Istantanea senza figli: l'Undo ricrea il composto, i figli tornano col loro ModifiedAnte
                        Dim saveFigli = oc.Figli
                        oc.Figli = New List(Of IOggettoDraw)
                        AddDeletedAnte(oc)
                        oc.Figli = saveFigli
                        CancellaOggetto(oc, False)
                        eliminati.Add(oc)
                    End If

                Case TypeOf obj Is Poliedro AndAlso Not EliminaPoliedri
                    ' Le facce diventano Superfici indipendenti, poi il poliedro viene eliminato
                    Dim p = CType(obj, Poliedro)
                    If p.Facce IsNot Nothing AndAlso p.Vertici IsNot Nothing Then
                        For Each facciaIdx In p.Facce
                            If facciaIdx Is Nothing OrElse facciaIdx.Length < 3 Then Continue For
                            Dim verticiFaccia As New List(Of Point3D)
                            For Each esIdx In facciaIdx
                                ' Indici delle facce a base 1
                                Dim i = esIdx - 1
                                If i >= 0 AndAlso i < p.Vertici.Count Then
                                    verticiFaccia.Add(New Point3D(p.Vertici(i).X, p.Vertici(i).Y, p.Vertici(i).Z))
                                End If
                            Next
                            If verticiFaccia.Count < 3 Then Continue For
                            Dim s As New Superficie With {
                                .Vertici = verticiFaccia,
                                .TipoLinea = p.TipoLinea,
                                .ColoreRifObj = p.ColoreLinea,
                                .SpessoreLinea = p.SpessoreLinea,
                                .ColoreRiempimento = p.ColoreRifObj,
                                .Campitura = p.Campitura,
                                .Immagine = p.Immagine,
                                .IdOggettoPadre = -1,
                                .ZOrder = p.ZOrder,
                                .Hide = p.Hide
                            }
                            InserisciInMemoria(s)
                            DB_AggiungiOggetto(s, -1)
                            creati.Add(s)
                        Next
                    End If
                    AddDeletedAnte(p)
                    CancellaOggetto(p, False)
                    eliminati.Add(p)

                Case Else
                    AddDeletedAnte(obj)
                    CancellaOggetto(obj, False)
                    eliminati.Add(obj)
            End Select
        Next

        For Each c In creati
            AddCreatedPost(c)
        Next

        ' Gli oggetti cancellati escono dall'insieme passato (anche se è OggettiSelezionati)
        OggettiSel.RemoveWhere(Function(o) o Is Nothing OrElse eliminati.Contains(o))
        VerticiSelezionati.RemoveAll(Function(v) v Is Nothing OrElse v.Oggetto Is Nothing OrElse eliminati.Contains(v.Oggetto))
    End Sub

    ''' <summary>
    ''' Figli diretti del composto: quelli nelle liste con IdOggettoPadre = ID del composto (come li
    ''' collega il DB), più quelli presenti solo in Figli. Un figlio con lo stesso tipo e ID compare
    ''' una volta, preferendo l'istanza delle liste.
    ''' </summary>
    Private Function FigliDelComposto(oc As OggettoComposto, tutti As List(Of IOggettoDraw)) As List(Of IOggettoDraw)
        Dim ris As New List(Of IOggettoDraw)
        If oc.ID > 0 Then
            ris.AddRange(tutti.Where(Function(o) o.IdOggettoPadre = oc.ID AndAlso Not ReferenceEquals(o, oc)))
        End If
        If oc.Figli IsNot Nothing Then
            For Each f In oc.Figli
                If f Is Nothing Then Continue For
                If ris.Any(Function(x) ReferenceEquals(x, f) OrElse (x.GetType() Is f.GetType() AndAlso x.ID = f.ID AndAlso f.ID > 0)) Then Continue For
                ris.Add(f)
            Next
        End If
        Return ris
    End Function

    ''' <summary>
    ''' Il composto e tutti i suoi discendenti (FigliDelComposto, ricorsivo), ciascuno una volta.
    ''' </summary>
    Private Function AlberoComposto(oc As OggettoComposto) As List(Of IOggettoDraw)
        Dim tutti As List(Of IOggettoDraw) = TuttiGliOggetti()
        Dim visti As New HashSet(Of IOggettoDraw)(ReferenceEqualityComparer.Instance)
        Dim ris As New List(Of IOggettoDraw)
        Dim pila As New Stack(Of IOggettoDraw)
        pila.Push(oc)
        While pila.Count > 0
            Dim o = pila.Pop()
            If Not visti.Add(o) Then Continue While
            ris.Add(o)
            If TypeOf o Is OggettoComposto Then
                For Each f In FigliDelComposto(CType(o, OggettoComposto), tutti)
                    pila.Push(f)
                Next
            End If
        End While
        Return ris
    End Function

    ''' <summary>
    ''' True quando il rigo Undo corrente contiene già l'istantanea di cancellazione di ogni oggetto.
    ''' </summary>
    Private Function CancellazioneGiaRegistrata(lista As List(Of IOggettoDraw)) As Boolean
        If UndoRedoInCorso Then Return True
        If PosizioneUR < 0 OrElse PosizioneUR >= RegistroUndoRedo.Count Then Return False
        Dim rigo = RegistroUndoRedo(PosizioneUR)
        If rigo Is Nothing OrElse rigo.DeletedAnte.Count = 0 Then Return False
        Return lista.All(Function(o) rigo.DeletedAnte.Contains(OggettoToString(o)))
    End Function

    ''' <summary>
    ''' Toglie l'oggetto dalla memoria (liste, Figli del composto padre, selezione, vertici
    ''' selezionati). soloMemoria False lo elimina anche dal DB. L'Undo è a carico del chiamante.
    ''' </summary>
    Public Sub CancellaOggetto(obj As IOggettoDraw, Optional soloMemoria As Boolean = False)
        If obj Is Nothing Then Exit Sub
        RimuoviDaMemoria(obj)
        ' scollega dal composto padre in memoria
        For Each oc In OggettiComposti
            If oc IsNot Nothing AndAlso oc.Figli IsNot Nothing Then
                oc.Figli.RemoveAll(Function(f) ReferenceEquals(f, obj))
            End If
        Next
        OggettiSelezionati.Remove(obj)
        VerticiSelezionati.RemoveAll(Function(v) v IsNot Nothing AndAlso ReferenceEquals(v.Oggetto, obj))
        If Not soloMemoria Then DB_EliminaOggetto(obj, Nothing)
    End Sub
#End Region

#Region "Nascondi / Mostra"
    ''' <summary>
    ''' Nasconde gli oggetti selezionati (Hide = True) in memoria e nel DB, con Undo.
    ''' </summary>
    Public Sub NascondiOggettiSelezionati()
        If OggettiSelezionati Is Nothing OrElse OggettiSelezionati.Count = 0 Then Exit Sub

        Dim lista = OggettiSelezionati.Where(Function(o) o IsNot Nothing AndAlso Not o.Hide).ToList()
        If lista.Count = 0 Then Exit Sub

        BeginRigo("Nascondi")
        For Each o In lista
            AddModifiedAnte(o)
            o.Hide = True
        Next

        ' ID per tabella
        DB_NascondiOggettiSelezionati(IdsDi(Of Linea)(lista), IdsDi(Of Polilinea)(lista), IdsDi(Of Curva)(lista), IdsDi(Of Superficie)(lista),
                                      IdsDi(Of Cerchio)(lista), IdsDi(Of Arco)(lista), IdsDi(Of Testo)(lista), IdsDi(Of Immagine)(lista),
                                      IdsDi(Of Quota)(lista), IdsDi(Of Cubo)(lista), IdsDi(Of Sfera)(lista), IdsDi(Of Cilindro)(lista),
                                      IdsDi(Of Piramide)(lista), IdsDi(Of Cono)(lista), IdsDi(Of Parallelepipedo)(lista), IdsDi(Of Poliedro)(lista),
                                      IdsDi(Of OggettoComposto)(lista))

        For Each o In lista
            AddModifiedPost(o)
        Next
    End Sub

    Private Function IdsDi(Of T As IOggettoDraw)(lista As IEnumerable(Of IOggettoDraw)) As List(Of Integer)
        Return lista.OfType(Of T)().Select(Function(x) x.ID).ToList()
    End Function

    ''' <summary>
    ''' Rende di nuovo visibili tutti gli oggetti (Hide = False) in memoria e nel DB, con Undo per
    ''' quelli che erano nascosti.
    ''' </summary>
    Public Sub RimuoviHideAllObject()
        Dim nascosti As New List(Of IOggettoDraw)
        For Each t In tipiBase.Concat({"OggettiComposti"})
            For Each o In ModFileDB.GetCollezioneByTipo(t)
                If o IsNot Nothing AndAlso o.Hide Then nascosti.Add(o)
            Next
        Next

        If nascosti.Count > 0 Then BeginRigo("Mostra Tutto")
        For Each o In nascosti
            AddModifiedAnte(o)
            o.Hide = False
        Next

        DB_RimuoviHideAllObjects()

        For Each o In nascosti
            AddModifiedPost(o)
        Next
    End Sub
#End Region

#Region "Porta Avanti / Indietro (ZOrder)"
    Public Sub PortaAvanti(coll As List(Of IOggettoDraw))
        ImpostaZOrder(coll, "Porta Avanti", Function(o) o.ZOrder + 1)
    End Sub

    Public Sub PortaIndietro(coll As List(Of IOggettoDraw))
        ImpostaZOrder(coll, "Porta Indietro", Function(o) o.ZOrder - 1)
    End Sub

    ''' <summary>
    ''' Porta gli oggetti davanti a tutti: ZOrder = massimo degli altri oggetti + 1.
    ''' </summary>
    Public Sub PortaInPrimoPiano(coll As List(Of IOggettoDraw))
        If coll Is Nothing OrElse coll.Count = 0 Then Exit Sub
        Dim altri = TuttiGliOggetti().Where(Function(o) Not coll.Contains(o)).ToList()
        Dim zMax As Integer = If(altri.Count > 0, altri.Max(Function(o) o.ZOrder), coll.Max(Function(o) o.ZOrder))
        ImpostaZOrder(coll, "Porta in Primo Piano", Function(o) zMax + 1)
    End Sub

    ''' <summary>
    ''' Porta gli oggetti dietro a tutti: ZOrder = minimo degli altri oggetti - 1.
    ''' </summary>
    Public Sub PortaInSecondoPiano(coll As List(Of IOggettoDraw))
        If coll Is Nothing OrElse coll.Count = 0 Then Exit Sub
        Dim altri = TuttiGliOggetti().Where(Function(o) Not coll.Contains(o)).ToList()
        Dim zMin As Integer = If(altri.Count > 0, altri.Min(Function(o) o.ZOrder), coll.Min(Function(o) o.ZOrder))
        ImpostaZOrder(coll, "Porta in Secondo Piano", Function(o) zMin - 1)
    End Sub

    Public Sub PortaObjPiano0(coll As List(Of IOggettoDraw))
        ImpostaZOrder(coll, "Porta a Piano 0", Function(o) 0)
    End Sub

    ''' <summary>
    ''' Assegna il nuovo ZOrder, lo scrive nel DB (una sola transazione) e registra l'Undo.
    ''' </summary>
    Private Sub ImpostaZOrder(coll As List(Of IOggettoDraw), azione As String, nuovoZ As Func(Of IOggettoDraw, Integer))
        If coll Is Nothing OrElse coll.Count = 0 Then Exit Sub
        Dim lista = coll.Where(Function(o) o IsNot Nothing).Distinct().ToList()
        If lista.Count = 0 Then Exit Sub

        BeginRigo(azione)
        For Each o In lista
            AddModifiedAnte(o)
        Next
        For Each o In lista
            o.ZOrder = nuovoZ(o)
        Next

        Using cmdBegin As New SQLiteCommand("BEGIN IMMEDIATE", ModFileDB.cnn)
            cmdBegin.ExecuteNonQuery()
        End Using
        Try
            For Each o In lista
                SalvaCampoNelDB(o, "ZOrder")
            Next
            Using cmdCommit As New SQLiteCommand("COMMIT", ModFileDB.cnn)
                cmdCommit.ExecuteNonQuery()
            End Using
        Catch
            Using cmdRollback As New SQLiteCommand("ROLLBACK", ModFileDB.cnn)
                cmdRollback.ExecuteNonQuery()
            End Using
            Throw
        End Try

        For Each o In lista
            AddModifiedPost(o)
        Next
    End Sub

    ''' <summary>
    ''' Tutti gli oggetti del modello (tipi base e composti).
    ''' </summary>
    Private Function TuttiGliOggetti() As List(Of IOggettoDraw)
        Dim tutti As New List(Of IOggettoDraw)
        For Each t In tipiBase.Concat({"OggettiComposti"})
            tutti.AddRange(ModFileDB.GetCollezioneByTipo(t).Where(Function(o) o IsNot Nothing))
        Next
        Return tutti
    End Function
#End Region

#Region "Trasformazioni (Stira, Scala, Ruota)"
    ''' <summary>
    ''' Schema comune di Scala/Ruota/Stira: istantanea "ante" delle sole radici (i figli dei composti
    ''' selezionati viaggiano dentro il padre), trasformazione delle radici, scrittura nel DB di
    ''' radici e discendenti, istantanea "post". Durante Undo/Redo BeginRigo e Add* non registrano.
    ''' </summary>
    Private Sub TrasformaSelezione(OggettiSel As IEnumerable(Of IOggettoDraw), azione As String, trasforma As Action(Of IOggettoDraw))
        Dim tutti As HashSet(Of IOggettoDraw) = EspandiConFigli(OggettiSel)
        If tutti.Count = 0 Then Exit Sub
        Dim radici As List(Of IOggettoDraw) = FiltraPerSnapshot(tutti)

        If Not String.IsNullOrEmpty(azione) Then BeginRigo(azione)
        For Each o In radici
            AddModifiedAnte(o)
        Next

        For Each o In radici
            trasforma(o)
        Next

        DB_ModificaOggettiSelezionati(tutti)

        For Each o In radici
            AddModifiedPost(o)
        Next
    End Sub

    ''' <summary>
    ''' Stira: gli oggetti con vertici in VerticiSelezionati spostano solo quei vertici, gli altri
    ''' vengono traslati per intero, del vettore (Lx, Ly, Lz).
    ''' </summary>
    Public Sub StiraOggettiSelezionati(OggettiSel As HashSet(Of IOggettoDraw), Lx As Single, Ly As Single, Lz As Single)
        If OggettiSel Is Nothing OrElse OggettiSel.Count = 0 Then Exit Sub
        BeginRigo("Stira")
        StiraOggettiSelezionati_Core(OggettiSel, Lx, Ly, Lz, True)
    End Sub

    ''' <summary>
    ''' registra True: Undo (nel rigo già aperto), vertici selezionati e scrittura nel DB.
    ''' registra False: sola traslazione in memoria (es. figli di un composto che si sposta).
    ''' </summary>
    Public Sub StiraOggettiSelezionati_Core(OggettiSel As IEnumerable(Of IOggettoDraw), dx As Single, dy As Single, dz As Single, registra As Boolean)
        If OggettiSel Is Nothing Then Exit Sub
        If Not registra Then
            For Each o In OggettiSel
                If o IsNot Nothing Then StiraInteroOggetto_NoDB(o, dx, dy, dz)
            Next
            Exit Sub
        End If

        TrasformaSelezione(OggettiSel, Nothing,
            Sub(o)
                Dim indici As HashSet(Of Integer) = IndiciVerticiSelezionati(o)
                If indici.Count > 0 AndAlso Not TypeOf o Is OggettoComposto Then
                    For Each i In indici
                        SpostaVerticeStira(o, i, dx, dy, dz)
                    Next
                Else
                    StiraInteroOggetto_NoDB(o, dx, dy, dz)
                End If
            End Sub)
    End Sub

    ''' <summary>
    ''' Indici (come in VerticiStira) dei vertici selezionati dell'oggetto.
    ''' </summary>
    Private Function IndiciVerticiSelezionati(o As IOggettoDraw) As HashSet(Of Integer)
        Dim ris As New HashSet(Of Integer)
        For Each v In VerticiSelezionati
            If v Is Nothing OrElse v.Oggetto Is Nothing Then Continue For
            If ReferenceEquals(v.Oggetto, o) OrElse (v.Oggetto.GetType() Is o.GetType() AndAlso v.Oggetto.ID = o.ID) Then
                ris.Add(v.Indice)
            End If
        Next
        Return ris
    End Function

    ''' <summary>
    ''' Vertici "stirabili" dell'oggetto, nell'ordine degli indici di VerticeSelezionato.Indice.
    ''' Superficie: prima Vertici, poi VerticiInt (come l'anteprima di Stira2Fase). Per i tipi non
    ''' elencati la lista è vuota e Stira trasla l'intero oggetto.
    ''' </summary>
    Private Function VerticiStira(o As IOggettoDraw) As List(Of Point3D)
        Dim v As New List(Of Point3D)
        Select Case True
            Case TypeOf o Is Linea : Dim l = CType(o, Linea) : v.Add(l.Punto1) : v.Add(l.Punto2)
            Case TypeOf o Is Polilinea : Dim pl = CType(o, Polilinea) : If pl.Punti IsNot Nothing Then v.AddRange(pl.Punti)
            Case TypeOf o Is Superficie
                Dim s = CType(o, Superficie)
                If s.Vertici IsNot Nothing Then v.AddRange(s.Vertici)
                If s.VerticiInt IsNot Nothing Then v.AddRange(s.VerticiInt)
            Case TypeOf o Is Quota : Dim q = CType(o, Quota) : v.Add(q.Punto1) : v.Add(q.Punto2)
            Case TypeOf o Is Cilindro : Dim c = CType(o, Cilindro) : v.Add(c.Punto1) : v.Add(c.Punto2)
            Case TypeOf o Is Cono : Dim c = CType(o, Cono) : v.Add(c.CentroBase) : v.Add(c.Vertice)
            Case TypeOf o Is Piramide : Dim p = CType(o, Piramide) : v.Add(p.CentroBase) : v.Add(p.Vertice)
            Case TypeOf o Is Poliedro : Dim p = CType(o, Poliedro) : If p.Vertici IsNot Nothing Then v.AddRange(p.Vertici)
        End Select
        v.RemoveAll(Function(p) p Is Nothing)
        Return v
    End Function

    ''' <summary>
    ''' Sposta il vertice i (indice di VerticiStira) di (dx, dy, dz), sostituendolo con un punto
    ''' nuovo così nessun altro oggetto che condivida l'istanza si sposta.
    ''' </summary>
    Private Sub SpostaVerticeStira(o As IOggettoDraw, i As Integer, dx As Single, dy As Single, dz As Single)
        Dim sp As Func(Of Point3D, Point3D) = Function(p) New Point3D(p.X + dx, p.Y + dy, p.Z + dz)
        Select Case True
            Case TypeOf o Is Linea
                Dim l = CType(o, Linea)
                If i = 0 Then l.Punto1 = sp(l.Punto1)
                If i = 1 Then l.Punto2 = sp(l.Punto2)
            Case TypeOf o Is Polilinea
                Dim pl = CType(o, Polilinea)
                If pl.Punti IsNot Nothing AndAlso i >= 0 AndAlso i < pl.Punti.Count Then pl.Punti(i) = sp(pl.Punti(i))
            Case TypeOf o Is Superficie
                Dim s = CType(o, Superficie)
                Dim n As Integer = If(s.Vertici Is Nothing, 0, s.Vertici.Count)
                If i >= 0 AndAlso i < n Then
                    s.Vertici(i) = sp(s.Vertici(i))
                ElseIf s.VerticiInt IsNot Nothing AndAlso i - n >= 0 AndAlso i - n < s.VerticiInt.Count Then
                    s.VerticiInt(i - n) = sp(s.VerticiInt(i - n))
                End If
            Case TypeOf o Is Quota
                Dim q = CType(o, Quota)
                If i = 0 Then q.Punto1 = sp(q.Punto1)
                If i = 1 Then q.Punto2 = sp(q.Punto2)
            Case TypeOf o Is Cilindro
                Dim c = CType(o, Cilindro)
                If i = 0 Then c.Punto1 = sp(c.Punto1)
                If i = 1 Then c.Punto2 = sp(c.Punto2)
            Case TypeOf o Is Cono
                Dim c = CType(o, Cono)
                If i = 0 Then c.CentroBase = sp(c.CentroBase)
                If i = 1 Then c.Vertice = sp(c.Vertice)
            Case TypeOf o Is Piramide
                Dim p = CType(o, Piramide)
                If i = 0 Then p.CentroBase = sp(p.CentroBase)
                If i = 1 Then p.Vertice = sp(p.Vertice)
            Case TypeOf o Is Poliedro
                Dim p = CType(o, Poliedro)
                If p.Vertici IsNot Nothing AndAlso i >= 0 AndAlso i < p.Vertici.Count Then p.Vertici(i) = sp(p.Vertici(i))
        End Select
    End Sub

    ''' <summary>
    ''' Scala gli oggetti rispetto a centro del fattore s (s &lt;= 0 non fa nulla).
    ''' </summary>
    Public Sub ScalaOggettiSelezionati(OggettiSel As HashSet(Of IOggettoDraw), centro As Point3D, s As Single)
        If OggettiSel Is Nothing OrElse OggettiSel.Count = 0 OrElse centro Is Nothing Then Exit Sub
        If s <= 0 OrElse Single.IsNaN(s) OrElse Single.IsInfinity(s) Then Exit Sub
        Dim c As New Point3D(centro.X, centro.Y, centro.Z)
        TrasformaSelezione(OggettiSel, "Scala", Sub(o) ScalaOggetto(o, c, s))
    End Sub

    ''' <summary>
    ''' Scala un oggetto: i punti vanno a c + k·(p − c), le misure (raggi, lati, larghezze, carattere
    ''' dei testi) si moltiplicano per k. Un composto scala il centro e ogni figlio.
    ''' </summary>
    Public Sub ScalaOggetto(o As IOggettoDraw, c As Point3D, k As Single)
        Dim sp As Func(Of Point3D, Point3D) = Function(p) If(p Is Nothing, Nothing, New Point3D(c.X + k * (p.X - c.X), c.Y + k * (p.Y - c.Y), c.Z + k * (p.Z - c.Z)))
        Select Case True
            Case TypeOf o Is Linea
                Dim l = CType(o, Linea) : l.Punto1 = sp(l.Punto1) : l.Punto2 = sp(l.Punto2)
            Case TypeOf o Is Polilinea
                Dim pl = CType(o, Polilinea)
                If pl.Punti IsNot Nothing Then pl.Punti = pl.Punti.Select(sp).ToList()
            Case TypeOf o Is Curva
                ' Punti = Ancora + r(s) − r(0): si scala l'ancora e si moltiplicano le espressioni
                Dim cu = CType(o, Curva)
                cu.Ancora = sp(cu.Ancora)
                Dim kk As String = NumEspr(k)
                cu.ExprX = $"({kk})*({cu.ExprX})"
                cu.ExprY = $"({kk})*({cu.ExprY})"
                cu.ExprZ = $"({kk})*({cu.ExprZ})"
                cu.Compila()
            Case TypeOf o Is Superficie
                Dim su = CType(o, Superficie)
                If su.Vertici IsNot Nothing Then su.Vertici = su.Vertici.Select(sp).ToList()
                If su.VerticiInt IsNot Nothing Then su.VerticiInt = su.VerticiInt.Select(sp).ToList()
            Case TypeOf o Is Arco
                Dim a = CType(o, Arco) : a.Centro = sp(a.Centro) : a.PuntoInizio = sp(a.PuntoInizio) : a.PuntoFine = sp(a.PuntoFine)
            Case TypeOf o Is Cerchio
                Dim ce = CType(o, Cerchio) : ce.Centro = sp(ce.Centro) : ce.Raggio *= k
            Case TypeOf o Is Testo
                Dim t = CType(o, Testo)
                t.Posizione = sp(t.Posizione)
                If t.Carattere IsNot Nothing AndAlso t.Carattere.Size * k > 0 Then
                    t.Carattere = New Font(t.Carattere.FontFamily, t.Carattere.Size * k, t.Carattere.Style, t.Carattere.Unit)
                End If
            Case TypeOf o Is Immagine
                Dim im = CType(o, Immagine)
                im.Posizione = sp(im.Posizione) : im.Larghezza *= k : im.Altezza *= k
            Case TypeOf o Is Quota
                Dim q = CType(o, Quota) : q.Punto1 = sp(q.Punto1) : q.Punto2 = sp(q.Punto2)
            Case TypeOf o Is Cubo
                ' Posizione è il vertice d'origine del cubo: scalato come un punto, il lato per k
                Dim cb = CType(o, Cubo) : cb.Posizione = sp(cb.Posizione) : cb.Lato *= k
            Case TypeOf o Is Sfera
                Dim sf = CType(o, Sfera) : sf.Centro = sp(sf.Centro) : sf.Raggio *= k
            Case TypeOf o Is Cilindro
                Dim ci = CType(o, Cilindro) : ci.Punto1 = sp(ci.Punto1) : ci.Punto2 = sp(ci.Punto2) : ci.Raggio *= k
            Case TypeOf o Is Piramide
                Dim pi = CType(o, Piramide) : pi.CentroBase = sp(pi.CentroBase) : pi.Vertice = sp(pi.Vertice) : pi.BaseLato *= k
            Case TypeOf o Is Parallelepipedo
                Dim pa = CType(o, Parallelepipedo)
                pa.Posizione = sp(pa.Posizione) : pa.Lunghezza *= k : pa.Larghezza *= k : pa.Altezza *= k
            Case TypeOf o Is Cono
                Dim co = CType(o, Cono) : co.CentroBase = sp(co.CentroBase) : co.Vertice = sp(co.Vertice) : co.Raggio *= k
            Case TypeOf o Is Poliedro
                Dim po = CType(o, Poliedro)
                If po.Vertici IsNot Nothing Then po.Vertici = po.Vertici.Select(sp).ToList()
            Case TypeOf o Is OggettoComposto
                Dim oc = CType(o, OggettoComposto)
                oc.Centro = sp(oc.Centro)
                If oc.Figli IsNot Nothing Then
                    For Each f In oc.Figli
                        If f IsNot Nothing Then ScalaOggetto(f, c, k)
                    Next
                End If
            Case Else
                MsgBox("Comando: Scala" & vbCrLf & "Tipo non gestito: " & o.GetType.Name, MsgBoxStyle.Information, "Scala")
        End Select
    End Sub

    ''' <summary>
    ''' Ruota gli oggetti attorno a centro. L'angolo e l'asse si ricavano dalla vista come in
    ''' anteprima (DetAngoloRadP1P2eAsse tra centro e il secondo punto Normale).
    ''' </summary>
    Public Sub RuotaOggettiSelezionati(OggettiSel As HashSet(Of IOggettoDraw), centro As Point3D, Normale As Point3D)
        If OggettiSel Is Nothing OrElse OggettiSel.Count = 0 OrElse centro Is Nothing OrElse Normale Is Nothing Then Exit Sub
        Dim asse As String = ""
        Dim ang As Double = DetAngoloRadP1P2eAsse(centro, Normale, asse)
        If Math.Abs(ang) < 0.000000000001 Then Exit Sub
        Dim c As New Point3D(centro.X, centro.Y, centro.Z)
        TrasformaSelezione(OggettiSel, "Ruota", Sub(o) RuotaOggetto(o, c, ang, asse))
    End Sub

    ''' <summary>
    ''' Ruota un oggetto di angoloRad attorno all'asse ("X", "Y", "Z") passante per c. Gli oggetti
    ''' orientati da Alfa/Beta/Gamma ricevono gli angoli della rotazione composta. Un composto ruota
    ''' il centro e ogni figlio.
    ''' </summary>
    Public Sub RuotaOggetto(o As IOggettoDraw, c As Point3D, angoloRad As Double, asse As String)
        Dim rp As Func(Of Point3D, Point3D) = Function(p) If(p Is Nothing, Nothing, RuotaAttornoAsse(p, c, angoloRad, asse))
        Select Case True
            Case TypeOf o Is Linea
                Dim l = CType(o, Linea) : l.Punto1 = rp(l.Punto1) : l.Punto2 = rp(l.Punto2)
            Case TypeOf o Is Polilinea
                Dim pl = CType(o, Polilinea)
                If pl.Punti IsNot Nothing Then pl.Punti = pl.Punti.Select(rp).ToList()
            Case TypeOf o Is Curva
                ' r(s) ruota con la stessa matrice: ogni espressione diventa combinazione delle tre
                Dim cu = CType(o, Curva)
                cu.Ancora = rp(cu.Ancora)
                Dim R = MatriceAsse(asse, angoloRad)
                Dim e() As String = {cu.ExprX, cu.ExprY, cu.ExprZ}
                cu.ExprX = CombinaEspressioni(R(0, 0), R(0, 1), R(0, 2), e)
                cu.ExprY = CombinaEspressioni(R(1, 0), R(1, 1), R(1, 2), e)
                cu.ExprZ = CombinaEspressioni(R(2, 0), R(2, 1), R(2, 2), e)
                cu.Compila()
            Case TypeOf o Is Superficie
                Dim su = CType(o, Superficie)
                If su.Vertici IsNot Nothing Then su.Vertici = su.Vertici.Select(rp).ToList()
                If su.VerticiInt IsNot Nothing Then su.VerticiInt = su.VerticiInt.Select(rp).ToList()
            Case TypeOf o Is Arco
                Dim a = CType(o, Arco) : a.Centro = rp(a.Centro) : a.PuntoInizio = rp(a.PuntoInizio) : a.PuntoFine = rp(a.PuntoFine)
            Case TypeOf o Is Cerchio
                Dim ce = CType(o, Cerchio)
                ce.Centro = rp(ce.Centro)
                Dim ang = AngoliRuotati(ce.Alfa, ce.Beta, ce.Gamma, asse, angoloRad, False)
                ce.Alfa = ang.Item1 : ce.Beta = ang.Item2 : ce.Gamma = ang.Item3
            Case TypeOf o Is Testo
                Dim t = CType(o, Testo)
                t.Posizione = rp(t.Posizione)
                Dim ang = AngoliRuotati(t.Alfa, t.Beta, t.Gamma, asse, angoloRad, False)
                t.Alfa = ang.Item1 : t.Beta = ang.Item2 : t.Gamma = ang.Item3
            Case TypeOf o Is Immagine
                ' L'immagine applica Z, poi Y, poi X
                Dim im = CType(o, Immagine)
                im.Posizione = rp(im.Posizione)
                Dim ang = AngoliRuotati(im.Alfa, im.Beta, im.Gamma, asse, angoloRad, True)
                im.Alfa = ang.Item1 : im.Beta = ang.Item2 : im.Gamma = ang.Item3
            Case TypeOf o Is Quota
                Dim q = CType(o, Quota) : q.Punto1 = rp(q.Punto1) : q.Punto2 = rp(q.Punto2)
            Case TypeOf o Is Cubo
                Dim cb = CType(o, Cubo)
                cb.Posizione = rp(cb.Posizione)
                Dim ang = AngoliRuotati(cb.Alfa, cb.Beta, cb.Gamma, asse, angoloRad, False)
                cb.Alfa = ang.Item1 : cb.Beta = ang.Item2 : cb.Gamma = ang.Item3
            Case TypeOf o Is Sfera
                Dim sf = CType(o, Sfera) : sf.Centro = rp(sf.Centro)
            Case TypeOf o Is Cilindro
                Dim ci = CType(o, Cilindro) : ci.Punto1 = rp(ci.Punto1) : ci.Punto2 = rp(ci.Punto2)
            Case TypeOf o Is Piramide
                ' L'orientamento della base (Angolo) si ricava dal primo vertice di base ruotato
                Dim pi = CType(o, Piramide)
                Dim vb As List(Of Point3D) = pi.CalcolaVertici()
                Dim spigolo As Point3D = If(vb IsNot Nothing AndAlso vb.Count > 0, rp(vb(0)), Nothing)
                pi.CentroBase = rp(pi.CentroBase) : pi.Vertice = rp(pi.Vertice)
                If spigolo IsNot Nothing AndAlso pi.BaseLato > 0 Then pi.Angolo = AngoloBasePiramide(pi.CentroBase, pi.Vertice, spigolo)
            Case TypeOf o Is Parallelepipedo
                Dim pa = CType(o, Parallelepipedo)
                pa.Posizione = rp(pa.Posizione)
                Dim ang = AngoliRuotati(pa.Alfa, pa.Beta, pa.Gamma, asse, angoloRad, False)
                pa.Alfa = ang.Item1 : pa.Beta = ang.Item2 : pa.Gamma = ang.Item3
            Case TypeOf o Is Cono
                Dim co = CType(o, Cono) : co.CentroBase = rp(co.CentroBase) : co.Vertice = rp(co.Vertice)
            Case TypeOf o Is Poliedro
                Dim po = CType(o, Poliedro)
                If po.Vertici IsNot Nothing Then po.Vertici = po.Vertici.Select(rp).ToList()
            Case TypeOf o Is OggettoComposto
                Dim oc = CType(o, OggettoComposto)
                oc.Centro = rp(oc.Centro)
                If oc.Figli IsNot Nothing Then
                    For Each f In oc.Figli
                        If f IsNot Nothing Then RuotaOggetto(f, c, angoloRad, asse)
                    Next
                End If
            Case Else
                MsgBox("Comando: Ruota" & vbCrLf & "Tipo non gestito: " & o.GetType.Name, MsgBoxStyle.Information, "Ruota")
        End Select
    End Sub

    ''' <summary>
    ''' Matrice della rotazione di ang (rad) attorno all'asse, con le convenzioni di RuotaAttornoAsse.
    ''' </summary>
    Private Function MatriceAsse(asse As String, ang As Double) As Double(,)
        Dim c = Math.Cos(ang), s = Math.Sin(ang)
        Select Case asse
            Case "X" : Return New Double(,) {{1, 0, 0}, {0, c, -s}, {0, s, c}}
            Case "Y" : Return New Double(,) {{c, 0, s}, {0, 1, 0}, {-s, 0, c}}
            Case "Z" : Return New Double(,) {{c, -s, 0}, {s, c, 0}, {0, 0, 1}}
            Case Else : Return New Double(,) {{1, 0, 0}, {0, 1, 0}, {0, 0, 1}}
        End Select
    End Function

    Private Function Moltiplica(a As Double(,), b As Double(,)) As Double(,)
        Dim m(2, 2) As Double
        For i = 0 To 2
            For j = 0 To 2
                For k = 0 To 2
                    m(i, j) += a(i, k) * b(k, j)
                Next
            Next
        Next
        Return m
    End Function

    ''' <summary>
    ''' Angoli (°) Alfa/Beta/Gamma dopo la rotazione di ang attorno all'asse globale.
    ''' ordineZYX False: orientamento di Ruota3Dlocale (X, poi Y, poi Z: M = Rz·Ry·Rx).
    ''' ordineZYX True: orientamento dell'Immagine (Z, poi Y, poi X: M = Rx·Ry·Rz).
    ''' </summary>
    Private Function AngoliRuotati(alfa As Single, beta As Single, gamma As Single, asse As String, ang As Double, ordineZYX As Boolean) As (Single, Single, Single)
        Dim g2r As Double = Math.PI / 180
        Dim Rx = MatriceAsse("X", alfa * g2r), Ry = MatriceAsse("Y", beta * g2r), Rz = MatriceAsse("Z", gamma * g2r)
        Dim M = If(ordineZYX, Moltiplica(Rx, Moltiplica(Ry, Rz)), Moltiplica(Rz, Moltiplica(Ry, Rx)))
        Dim N = Moltiplica(MatriceAsse(asse, ang), M)

        Dim a, b, g As Double
        If ordineZYX Then
            ' N(0,2) = sinβ, N(0,0) = cosβ·cosγ, N(0,1) = −cosβ·sinγ, N(1,2) = −sinα·cosβ, N(2,2) = cosα·cosβ
            b = Math.Asin(Math.Max(-1.0, Math.Min(1.0, N(0, 2))))
            If Math.Abs(Math.Cos(b)) > 0.000001 Then
                g = Math.Atan2(-N(0, 1), N(0, 0))
                a = Math.Atan2(-N(1, 2), N(2, 2))
            Else
                g = 0
                a = Math.Atan2(N(1, 0) * Math.Sign(N(0, 2)), N(1, 1))
            End If
        Else
            ' N(2,0) = −sinβ, N(2,1) = cosβ·sinα, N(2,2) = cosβ·cosα, N(1,0) = cosβ·sinγ, N(0,0) = cosβ·cosγ
            b = Math.Asin(Math.Max(-1.0, Math.Min(1.0, -N(2, 0))))
            If Math.Abs(Math.Cos(b)) > 0.000001 Then
                a = Math.Atan2(N(2, 1), N(2, 2))
                g = Math.Atan2(N(1, 0), N(0, 0))
            Else
                a = 0
                g = Math.Atan2(-N(0, 1), N(1, 1))
            End If
        End If
        Return (CSng(a / g2r), CSng(b / g2r), CSng(g / g2r))
    End Function

    ''' <summary>
    ''' Angolo (°) della base della piramide che porta il primo vertice di base su spigolo, con la
    ''' stessa terna di base di Piramide.CalcolaVertici (il vertice 1 sta a Angolo + 45°).
    ''' </summary>
    Private Function AngoloBasePiramide(cb As Point3D, vt As Point3D, spigolo As Point3D) As Single
        Dim dx = vt.X - cb.X, dy = vt.Y - cb.Y, dz = vt.Z - cb.Z
        Dim len = Math.Sqrt(dx * dx + dy * dy + dz * dz)
        If len <= 0 Then dz = 0.01 : len = 0.01
        Dim az As New Vector3D(dx / len, dy / len, dz / len)
        Dim arbitrarioX As Vector3D
        If Math.Abs(az.X) < 0.001 AndAlso Math.Abs(az.Z) < 0.001 Then
            arbitrarioX = New Vector3D(1, 0, 0)
        Else
            arbitrarioX = New Vector3D(-az.Z, 0, az.X)
        End If
        Dim ax As Vector3D = arbitrarioX.Normalize()
        Dim ay As Vector3D = Vector3D.Cross(az, ax).Normalize()
        Dim d As New Vector3D(spigolo.X - cb.X, spigolo.Y - cb.Y, spigolo.Z - cb.Z)
        Dim th = Math.Atan2(Vector3D.Dot(d, ay), Vector3D.Dot(d, ax)) - Math.PI / 4
        Return CSng(th * 180 / Math.PI)
    End Function

    ''' <summary>
    ''' Espressione cx·e(0) + cy·e(1) + cz·e(2) per le formule della curva (termini nulli omessi).
    ''' </summary>
    Private Function CombinaEspressioni(cx As Double, cy As Double, cz As Double, e() As String) As String
        Dim coeff() As Double = {cx, cy, cz}
        Dim parti As New List(Of String)
        For j = 0 To 2
            If Math.Abs(coeff(j)) < 0.000000000001 Then Continue For
            Dim ex As String = If(String.IsNullOrWhiteSpace(e(j)), "0", e(j))
            parti.Add($"({NumEspr(coeff(j))})*({ex})")
        Next
        If parti.Count = 0 Then Return "0"
        Return String.Join("+", parti)
    End Function

    ' Numero per le espressioni TinyExprS: punto decimale e niente notazione esponenziale
    Private Function NumEspr(v As Double) As String
        Return v.ToString("0.###############", CultureInfo.InvariantCulture)
    End Function
#End Region

#Region "Copia oggetti"
    ''' <summary>
    ''' Crea copie traslate di (dx, dy, dz) degli oggetti (solo le radici: i figli dei composti
    ''' selezionati vengono copiati dentro il composto), le aggiunge a memoria e DB e le restituisce.
    ''' registraUndo True le registra come create (AddCreatedPostDeep), aprendo il rigo azione se
    ''' non vuoto; False lascia la registrazione al chiamante.
    ''' </summary>
    Public Function CopiaOggettiSelezionatiCore(OggettiSel As IEnumerable(Of IOggettoDraw),
                                                dx As Single, dy As Single, dz As Single,
                                                registraUndo As Boolean, azione As String) As HashSet(Of IOggettoDraw)
        Dim copie As New HashSet(Of IOggettoDraw)(ReferenceEqualityComparer.Instance)
        If OggettiSel Is Nothing Then Return copie
        Dim radici As List(Of IOggettoDraw) = FiltraPerSnapshot(EspandiConFigli(OggettiSel))
        If radici.Count = 0 Then Return copie

        ' Nomi già usati: le copie di poliedri e composti ricevono un nome " - Copia" univoco
        Dim ouNames As New HashSet(Of String)(Poliedri.Where(Function(p) p IsNot Nothing).Select(Function(p) p.Descrizione), StringComparer.OrdinalIgnoreCase)
        Dim ocNames As New HashSet(Of String)(OggettiComposti.Where(Function(p) p IsNot Nothing).Select(Function(p) p.Descrizione), StringComparer.OrdinalIgnoreCase)

        If registraUndo AndAlso Not String.IsNullOrEmpty(azione) Then BeginRigo(azione)

        For Each o In radici
            Dim copia As IOggettoDraw = o.CopiaTraslata(dx, dy, dz, ouNames, ocNames)
            If copia Is Nothing Then Continue For
            copia.IdOggettoPadre = -1
            ' I nomi sono già univoci: InserisciInMemoria senza insiemi di nomi
            AggiungiOggettoNuovo(copia, Nothing, Nothing, registraUndo)
            copie.Add(copia)
        Next
        Return copie
    End Function

    ''' <summary>
    ''' Aggiunge un oggetto nuovo (radice) con i suoi discendenti alle liste in memoria, al DB e,
    ''' se richiesto, all'Undo come creato.
    ''' </summary>
    Private Sub AggiungiOggettoNuovo(o As IOggettoDraw, ouNames As HashSet(Of String), ocNames As HashSet(Of String), registraUndo As Boolean)
        For Each n In EspandiConFigli(New IOggettoDraw() {o})
            InserisciInMemoria(n, ouNames, ocNames)
        Next
        ' Il composto scrive anche i figli e ne imposta IdOggettoPadre
        DB_AggiungiOggetto(o, -1)
        If registraUndo Then AddCreatedPostDeep(o)
    End Sub
#End Region

#Region "Appunti (.3d25 TSV)"
    ''' <summary>
    ''' Scrive in sb una riga TSV per oggetto nel formato letto da InternalRead (un composto scrive
    ''' la propria riga seguita da quelle dei figli). seenPunti raccoglie le chiavi "Tipo#ID" già
    ''' scritte: un figlio selezionato insieme al suo composto viene scritto una volta sola, dentro il
    ''' composto. Le quote non hanno formato in InternalRead e non vengono copiate.
    ''' Gli oggetti copiati, riletti dal testo e portati con il punto minimo nell'origine, vanno in
    ''' OggettiAppunti per l'anteprima di "Incolla Dagli Appunti".
    ''' </summary>
    Private Sub InternalCopy_TSV(oggettiSel As IEnumerable(Of IOggettoDraw), sb As StringBuilder,
                                 ci As CultureInfo, sep As Char, seenPunti As HashSet(Of String))
        Dim chiave = Function(o As IOggettoDraw) o.GetType().Name & "#" & o.ID.ToString(CultureInfo.InvariantCulture)
        Dim lista As List(Of IOggettoDraw) = oggettiSel.Where(Function(o) o IsNot Nothing).ToList()

        ' I discendenti dei composti selezionati si scrivono dentro il composto
        Dim discendenti As New HashSet(Of String)(StringComparer.Ordinal)
        For Each oc In lista.OfType(Of OggettoComposto)()
            For Each n In EspandiConFigli(New IOggettoDraw() {oc})
                If Not ReferenceEquals(n, oc) Then discendenti.Add(chiave(n))
            Next
        Next

        Dim inizio As Integer = sb.Length
        For Each o In lista
            Dim k = chiave(o)
            If discendenti.Contains(k) OrElse seenPunti.Contains(k) Then Continue For
            Dim righe = RigheTSV(o, ci, sep, seenPunti)
            For Each r In righe
                sb.Append(r).Append(vbCrLf)
            Next
        Next

        ' Anteprima per l'incolla: gli stessi oggetti come li rileggerà IncollaDagliAppunti
        OggettiAppunti.Clear()
        For Each o In LeggiOggettiTSV(sb.ToString(inizio, sb.Length - inizio), True)
            OggettiAppunti.Add(o)
        Next
    End Sub

    ''' <summary>
    ''' Righe TSV dell'oggetto (più di una per un composto). Vuoto per i tipi senza formato.
    ''' </summary>
    Private Function RigheTSV(o As IOggettoDraw, ci As CultureInfo, sep As Char, seen As HashSet(Of String)) As List(Of String)
        Dim righe As New List(Of String)
        If o Is Nothing Then Return righe
        seen.Add(o.GetType().Name & "#" & o.ID.ToString(CultureInfo.InvariantCulture))

        Dim campi As New List(Of String)
        ' Un valore Single allargato a Double si scrive con le cifre del Single (0.05, non 0.0500000007...)
        Dim aN = Sub(v As Double) campi.Add(If(CDbl(CSng(v)) = v, CSng(v).ToString("R", ci), v.ToString("R", ci)))
        Dim aP = Sub(pt As Point3D)
                     If pt Is Nothing Then pt = New Point3D(0, 0, 0)
                     aN(pt.X) : aN(pt.Y) : aN(pt.Z)
                 End Sub
        Dim aTx = Sub(t As String) campi.Add(If(t, "").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " "))
        Dim aC = Sub(col As Color) campi.Add(ColorToString(col))
        Dim aI = Sub(v As Integer) campi.Add(v.ToString(ci))

        Select Case True
            Case TypeOf o Is Linea
                Dim l = CType(o, Linea)
                campi.Add("Oggetto:Linea") : aP(l.Punto1) : aP(l.Punto2) : aTx(l.TipoTratteggio) : aN(l.Spessore) : aC(l.ColoreRifObj) : aI(l.ZOrder)
            Case TypeOf o Is Polilinea
                Dim pl = CType(o, Polilinea)
                Dim pts = If(pl.Punti, New List(Of Point3D))
                campi.Add("Oggetto:Polilinea") : aI(pts.Count)
                For Each p In pts : aP(p) : Next
                aTx(pl.TipoTratteggio) : aN(pl.Spessore) : aC(pl.ColoreRifObj) : aTx(pl.Raccordo) : aN(pl.DSsample) : aI(pl.ZOrder)
            Case TypeOf o Is Superficie
                Dim su = CType(o, Superficie)
                Dim ve = If(su.Vertici, New List(Of Point3D)), vi = If(su.VerticiInt, New List(Of Point3D))
                campi.Add("Oggetto:Superficie") : aI(ve.Count)
                For Each p In ve : aP(p) : Next
                aI(vi.Count)
                For Each p In vi : aP(p) : Next
                aTx(su.TipoLinea) : aN(su.SpessoreLinea) : aC(su.ColoreRifObj) : aTx(su.Campitura) : aC(su.ColoreRiempimento) : aTx(su.Immagine) : aI(su.ZOrder)
            Case TypeOf o Is Cerchio
                Dim ce = CType(o, Cerchio)
                campi.Add("Oggetto:Cerchio") : aP(ce.Centro) : aN(ce.Raggio) : aTx(ce.TipoLinea) : aN(ce.SpessoreLinea) : aC(ce.ColoreLinea)
                aN(ce.Alfa) : aN(ce.Beta) : aN(ce.Gamma) : aTx(ce.Campitura) : aC(ce.ColoreRifObj) : aTx(ce.Immagine) : aI(ce.ZOrder)
            Case TypeOf o Is Arco
                Dim a = CType(o, Arco)
                campi.Add("Oggetto:Arco") : aP(a.Centro) : aP(a.PuntoInizio) : aP(a.PuntoFine) : aTx(a.TipoLinea) : aN(a.SpessoreLinea) : aC(a.ColoreLinea)
                aTx(a.Campitura) : aC(a.ColoreRifObj) : aTx(a.Immagine) : aI(a.ZOrder)
            Case TypeOf o Is Testo
                Dim t = CType(o, Testo)
                ' Tab e a capo del contenuto viaggiano come \t e \n (InternalRead li ripristina)
                Dim cont As String = If(t.Contenuto, "").Replace(vbCrLf, "\n").Replace(vbCr, "\n").Replace(vbLf, "\n").Replace(vbTab, "\t")
                Dim f As Font = If(t.Carattere, New Font("Arial", 10))
                campi.Add("Oggetto:Testo") : aP(t.Posizione) : aN(t.Alfa) : aN(t.Beta) : aN(t.Gamma) : campi.Add(cont)
                aTx(f.Name) : aN(f.SizeInPoints) : aI(CInt(f.Style)) : aN(t.Interlinea) : aI(t.nCarRiga) : aI(If(t.SfondoOpaco, 1, 0))
                aC(t.ColoreSfondo) : aC(t.Colore) : aI(t.ZOrder)
            Case TypeOf o Is Immagine
                Dim im = CType(o, Immagine)
                campi.Add("Oggetto:Immagine") : aP(im.Posizione) : aN(im.Alfa) : aN(im.Beta) : aN(im.Gamma) : aTx(im.NomeFile)
                aN(im.Larghezza) : aN(im.Altezza) : aN(im.ScalaX) : aN(im.ScalaY) : aN(im.AngTrama) : aI(im.ZOrder)
            Case TypeOf o Is Curva
                Dim cu = CType(o, Curva)
                campi.Add("Oggetto:Curva") : campi.Add("Vars:") : aTx(cu.TipoLinea) : aTx(cu.TipoCurva) : aN(cu.SpessoreLinea) : aC(cu.ColoreRifObj)
                aP(cu.Ancora) : aN(cu.S0) : aN(cu.S1) : aN(cu.DS) : aTx(cu.ExprX) : aTx(cu.ExprY) : aTx(cu.ExprZ) : aTx(cu.Parametri) : aI(cu.ZOrder)
            Case TypeOf o Is Cubo
                Dim cb = CType(o, Cubo)
                campi.Add("Oggetto:Cubo") : aP(cb.Posizione) : aN(cb.Lato) : aN(cb.Alfa) : aN(cb.Beta) : aN(cb.Gamma) : aTx(cb.Campitura)
                aC(cb.ColoreBaseInferiore) : aC(cb.ColoreBaseSuperiore) : aC(cb.ColoreRifObj) : aTx(cb.Immagine) : aI(cb.ZOrder)
            Case TypeOf o Is Sfera
                Dim sf = CType(o, Sfera)
                campi.Add("Oggetto:Sfera") : aP(sf.Centro) : aN(sf.Raggio) : aTx(sf.Campitura) : aC(sf.ColoreRifObj) : aTx(sf.Immagine) : aI(sf.ZOrder)
            Case TypeOf o Is Cilindro
                Dim cl = CType(o, Cilindro)
                campi.Add("Oggetto:Cilindro") : aP(cl.Punto1) : aP(cl.Punto2) : aN(cl.Raggio) : aTx(cl.Campitura)
                aC(cl.ColoreBaseInferiore) : aC(cl.ColoreBaseSuperiore) : aC(cl.ColoreRifObj) : aTx(cl.Immagine) : aI(cl.ZOrder)
            Case TypeOf o Is Cono
                Dim co = CType(o, Cono)
                campi.Add("Oggetto:Cono") : aP(co.Vertice) : aP(co.CentroBase) : aN(co.Raggio) : aTx(co.Campitura)
                aC(co.ColoreBase) : aC(co.ColoreRifObj) : aTx(co.Immagine) : aI(co.ZOrder)
            Case TypeOf o Is Parallelepipedo
                Dim pa = CType(o, Parallelepipedo)
                campi.Add("Oggetto:Parallelepipedo") : aP(pa.Posizione) : aN(pa.Lunghezza) : aN(pa.Larghezza) : aN(pa.Altezza)
                aN(pa.Alfa) : aN(pa.Beta) : aN(pa.Gamma) : aTx(pa.Campitura)
                aC(pa.ColoreBaseInferiore) : aC(pa.ColoreBaseSuperiore) : aC(pa.ColoreRifObj) : aTx(pa.Immagine) : aI(pa.ZOrder)
            Case TypeOf o Is Piramide
                Dim pi = CType(o, Piramide)
                campi.Add("Oggetto:Piramide") : aP(pi.Vertice) : aP(pi.CentroBase) : aN(pi.BaseLato) : aN(pi.Angolo) : aTx(pi.Campitura)
                aC(pi.ColoreBase) : aC(pi.ColoreRifObj) : aTx(pi.Immagine) : aI(pi.ZOrder)
            Case TypeOf o Is Poliedro
                Dim po = CType(o, Poliedro)
                Dim ve = If(po.Vertici, New List(Of Point3D))
                Dim fa = If(po.Facce, New List(Of Integer())).Where(Function(x) x IsNot Nothing).ToList()
                campi.Add("Oggetto:Poliedro") : aI(ve.Count)
                For Each p In ve : aP(p) : Next
                aI(fa.Count)
                For Each f In fa
                    aI(f.Length)
                    For Each idx In f : aI(idx) : Next
                Next
                aTx(po.Descrizione) : aTx(po.TipoLinea) : aN(po.SpessoreLinea) : aC(po.ColoreLinea)
                aN(po.Alfa) : aN(po.Beta) : aN(po.Gamma) : aTx(po.Campitura) : aC(po.ColoreRifObj) : aTx(po.Immagine) : aI(po.ZOrder)
            Case TypeOf o Is OggettoComposto
                Dim oc = CType(o, OggettoComposto)
                ' Prima le righe dei figli, per sapere quanti ne ha il formato (le quote no)
                Dim righeFigli As New List(Of String)
                Dim nFigli As Integer = 0
                For Each f In If(oc.Figli, New List(Of IOggettoDraw))
                    Dim rf = RigheTSV(f, ci, sep, seen)
                    If rf.Count = 0 Then Continue For
                    righeFigli.AddRange(rf)
                    nFigli += 1
                Next
                campi.Add("Oggetto:OggettoComposto") : aTx(oc.Descrizione) : aP(oc.Centro) : aN(oc.Alfa) : aN(oc.Beta) : aN(oc.Gamma) : aI(oc.ZOrder) : aI(nFigli)
                righe.Add(String.Join(sep.ToString(), campi.ToArray()))
                righe.AddRange(righeFigli)
                Return righe
            Case Else
                Return righe
        End Select

        righe.Add(String.Join(sep.ToString(), campi.ToArray()))
        Return righe
    End Function

    ''' <summary>
    ''' Oggetti letti da un testo .3d25 con InternalRead. normalizza True li trasla perché il loro
    ''' punto minimo (AggiornaPMinInserimento) vada nell'origine.
    ''' </summary>
    Private Function LeggiOggettiTSV(testo As String, normalizza As Boolean) As List(Of IOggettoDraw)
        Dim ris As New List(Of IOggettoDraw)
        If String.IsNullOrEmpty(testo) Then Return ris
        Dim righe As String() = testo.Split({vbCrLf, vbLf, vbCr}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Do While i < righe.Length
            Dim o = InternalRead(righe, i, CultureInfo.InvariantCulture)
            If o IsNot Nothing Then ris.Add(o)
        Loop
        If normalizza AndAlso ris.Count > 0 Then
            Dim pMin = PuntoMinimoInserimento(ris)
            For Each o In ris
                o.Trasla(CSng(-pMin.X), CSng(-pMin.Y), CSng(-pMin.Z))
            Next
        End If
        Return ris
    End Function

    ''' <summary>
    ''' Punto minimo (per asse) degli oggetti; l'origine se nessun oggetto ha punti.
    ''' </summary>
    Private Function PuntoMinimoInserimento(oggetti As IEnumerable(Of IOggettoDraw)) As Point3D
        Dim pMin As New Point3D(Double.MaxValue, Double.MaxValue, Double.MaxValue)
        AggiornaPMinInserimento(oggetti, pMin)
        If pMin.X = Double.MaxValue Then pMin.X = 0
        If pMin.Y = Double.MaxValue Then pMin.Y = 0
        If pMin.Z = Double.MaxValue Then pMin.Z = 0
        Return pMin
    End Function

    ''' <summary>
    ''' Incolla il testo .3d25 degli Appunti: gli oggetti vengono traslati perché il loro punto
    ''' minimo cada in p, e aggiunti a memoria, DB e Undo.
    ''' </summary>
    Public Sub IncollaDagliAppunti(p As Point3D)
        If p Is Nothing Then Exit Sub
        Dim testo As String = ""
        Try
            If System.Windows.Forms.Clipboard.ContainsText() Then testo = System.Windows.Forms.Clipboard.GetText()
        Catch ex As Exception
            testo = ""
        End Try
        If String.IsNullOrEmpty(testo) OrElse Not testo.Contains("Oggetto:") Then Exit Sub

        Dim nuovi As List(Of IOggettoDraw) = LeggiOggettiTSV(testo, False)
        If nuovi.Count = 0 Then Exit Sub

        Dim pMin = PuntoMinimoInserimento(nuovi)
        Dim dx = CSng(p.X - pMin.X), dy = CSng(p.Y - pMin.Y), dz = CSng(p.Z - pMin.Z)

        Dim ouNames As New HashSet(Of String)(Poliedri.Where(Function(x) x IsNot Nothing).Select(Function(x) x.Descrizione), StringComparer.OrdinalIgnoreCase)
        Dim ocNames As New HashSet(Of String)(OggettiComposti.Where(Function(x) x IsNot Nothing).Select(Function(x) x.Descrizione), StringComparer.OrdinalIgnoreCase)

        BeginRigo("Incolla Dagli Appunti")
        For Each o In nuovi
            o.Trasla(dx, dy, dz)
            o.IdOggettoPadre = -1
            AggiungiOggettoNuovo(o, ouNames, ocNames, True)
        Next
    End Sub
#End Region

#Region "Selezione"
    ''' <summary>
    ''' Oggetti (radici visibili, non nascoste, dei tipi mostrati) toccati dal rettangolo di schermo
    ''' tra P1 e P2. soloInterni False: basta che una parte dell'oggetto tocchi il rettangolo
    ''' (intersezione); True: l'oggetto deve starci tutto dentro (finestra).
    ''' </summary>
    Public Function SelectInters(P1 As Point3D, P2 As Point3D, dc As DrawContext, Optional soloInterni As Boolean = False) As List(Of IOggettoDraw)
        Dim ris As New List(Of IOggettoDraw)
        If P1 Is Nothing OrElse P2 Is Nothing OrElse dc Is Nothing Then Return ris
        Dim rett As RectangleF = RettangoloSelezione(P1, P2, dc)

        For Each o In OggettiSelezionabili(dc)
            Try
                If OggettoNelRettangolo(o, rett, dc, soloInterni) Then ris.Add(o)
            Catch ex As Exception
                ' un oggetto che non sa generare le facce (es. curva non valida) non è selezionabile
            End Try
        Next
        Return ris
    End Function

    ''' <summary>
    ''' Vertici (VerticiStira) degli oggetti selezionati che cadono nel rettangolo tra P1 e P2:
    ''' vengono aggiunti a VerticiSelezionati (rimuovi True li toglie). I vertici di oggetti non più
    ''' selezionati vengono scartati.
    ''' </summary>
    Public Sub SelezionaVertici(P1 As Point3D, P2 As Point3D, dc As DrawContext, Optional rimuovi As Boolean = False)
        If P1 Is Nothing OrElse P2 Is Nothing OrElse dc Is Nothing Then Exit Sub
        VerticiSelezionati.RemoveAll(Function(v) v Is Nothing OrElse v.Oggetto Is Nothing OrElse Not OggettiSelezionati.Contains(v.Oggetto))
        Dim rett As RectangleF = RettangoloSelezione(P1, P2, dc)

        For Each o In OggettiSelezionati
            If o Is Nothing OrElse TypeOf o Is OggettoComposto Then Continue For
            Dim verts = VerticiStira(o)
            For i As Integer = 0 To verts.Count - 1
                Dim q As PointF = Proietta(Ruota3Dglobale(verts(i), dc), dc)
                If Not DentroRett(q, rett) Then Continue For
                Dim indice = i
                Dim esistente = VerticiSelezionati.FirstOrDefault(Function(v) ReferenceEquals(v.Oggetto, o) AndAlso v.Indice = indice)
                If rimuovi Then
                    If esistente IsNot Nothing Then VerticiSelezionati.Remove(esistente)
                ElseIf esistente Is Nothing Then
                    VerticiSelezionati.Add(New VerticeSelezionato With {.Oggetto = o, .Indice = i})
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rettangolo di schermo tra i due punti; un click senza trascinamento dà un quadratino di 6 px.
    ''' </summary>
    Private Function RettangoloSelezione(P1 As Point3D, P2 As Point3D, dc As DrawContext) As RectangleF
        Dim a As PointF = Proietta(Ruota3Dglobale(P1, dc), dc)
        Dim b As PointF = Proietta(Ruota3Dglobale(P2, dc), dc)
        Dim r = RectangleF.FromLTRB(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Max(a.X, b.X), Math.Max(a.Y, b.Y))
        If r.Width < 1 AndAlso r.Height < 1 Then r.Inflate(3, 3)
        Return r
    End Function

    ''' <summary>
    ''' Radici selezionabili: IdOggettoPadre = -1, non nascoste, del tipo mostrato nel contesto.
    ''' </summary>
    Private Iterator Function OggettiSelezionabili(dc As DrawContext) As IEnumerable(Of IOggettoDraw)
        Dim gruppi As New List(Of (Mostra As Boolean, Lista As IEnumerable(Of IOggettoDraw))) From {
            (dc.DisLinee, Linee), (dc.DisPolilinee, Polilinee), (dc.DisCurve, Curve), (dc.DisSuperfici, Superfici),
            (dc.DisCerchi, Cerchi), (dc.DisArchi, Archi), (dc.DisTesti, Testi), (dc.DisImmagini, Immagini),
            (dc.DisQuote, Quote), (dc.DisSfere, Sfere), (dc.DisCubi, Cubi), (dc.DisCilindri, Cilindri),
            (dc.DisConi, Coni), (dc.DisPiramidi, Piramidi), (dc.DisParallelepipedi, Parallelepipedi),
            (dc.DisPoliedri, Poliedri), (dc.DisOggettiComposti, OggettiComposti)}
        For Each g In gruppi
            If Not g.Mostra Then Continue For
            For Each o In g.Lista.ToList()
                If o Is Nothing OrElse o.IdOggettoPadre <> -1 OrElse o.Hide Then Continue For
                Yield o
            Next
        Next
    End Function

    ''' <summary>
    ''' Prova l'oggetto con le sue facce proiettate (senza facce: col suo ingombro proiettato).
    ''' </summary>
    Private Function OggettoNelRettangolo(o As IOggettoDraw, rett As RectangleF, dc As DrawContext, soloInterni As Boolean) As Boolean
        If TypeOf o Is Curva AndAlso Not CType(o, Curva).Compila() Then Return False

        ' Scarto veloce con l'ingombro (non per i composti: il loro box ignora la rotazione)
        If Not TypeOf o Is OggettoComposto Then
            Dim bb As RectangleF = ProjectBox3DToRect(o.GetBox3D(), dc)
            If Not Single.IsNaN(bb.X) Then
                If Not RettSiToccano(bb, rett) Then Return False
            End If
        End If

        Dim facce As List(Of Faccia3D) = o.GeneraFacce(-1)
        Dim apertaPerTipo As Boolean = TypeOf o Is Linea OrElse TypeOf o Is Polilinea OrElse TypeOf o Is Curva
        Dim trovate As Boolean = False

        If facce IsNot Nothing Then
            For Each f In facce
                If f Is Nothing OrElse f.Punti3D Is Nothing OrElse f.Punti3D.Length = 0 Then Continue For
                Dim pts As PointF() = f.Punti3D.Where(Function(p) p IsNot Nothing).Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
                If pts.Length = 0 Then Continue For
                trovate = True
                If soloInterni Then
                    If Not pts.All(Function(q) DentroRett(q, rett)) Then Return False
                Else
                    Dim chiusa As Boolean = pts.Length >= 3 AndAlso Not apertaPerTipo AndAlso
                        Not (TypeOf o Is Arco AndAlso f.Campitura = "Trasparente")
                    If PoligonoToccaRettangolo(pts, rett, chiusa) Then Return True
                End If
            Next
        End If

        If Not trovate Then
            ' Nessuna faccia (es. testo): si usa il rettangolo proiettato dell'ingombro
            Dim bb As RectangleF = ProjectBox3DToRect(o.GetBox3D(), dc)
            If Single.IsNaN(bb.X) Then Return False
            Dim angoli() As PointF = {New PointF(bb.Left, bb.Top), New PointF(bb.Right, bb.Top), New PointF(bb.Right, bb.Bottom), New PointF(bb.Left, bb.Bottom)}
            If soloInterni Then Return angoli.All(Function(q) DentroRett(q, rett))
            Return PoligonoToccaRettangolo(angoli, rett, True)
        End If

        Return soloInterni
    End Function

    ' Come IntersectsWith, ma include i bordi e i rettangoli di larghezza o altezza nulla
    Private Function RettSiToccano(a As RectangleF, b As RectangleF) As Boolean
        Return a.Left <= b.Right AndAlso b.Left <= a.Right AndAlso a.Top <= b.Bottom AndAlso b.Top <= a.Bottom
    End Function

    Private Function DentroRett(q As PointF, r As RectangleF) As Boolean
        Return q.X >= r.Left AndAlso q.X <= r.Right AndAlso q.Y >= r.Top AndAlso q.Y <= r.Bottom
    End Function

    ''' <summary>
    ''' True se il poligono (o la spezzata, chiuso False) tocca il rettangolo: un vertice dentro, un
    ''' lato che attraversa un bordo, oppure (chiuso) il rettangolo contenuto nel poligono.
    ''' </summary>
    Private Function PoligonoToccaRettangolo(pts As PointF(), r As RectangleF, chiuso As Boolean) As Boolean
        If pts Is Nothing OrElse pts.Length = 0 Then Return False
        For Each q In pts
            If DentroRett(q, r) Then Return True
        Next
        Dim bordi() As PointF = {New PointF(r.Left, r.Top), New PointF(r.Right, r.Top), New PointF(r.Right, r.Bottom), New PointF(r.Left, r.Bottom)}
        Dim nLati As Integer = If(chiuso, pts.Length, pts.Length - 1)
        For i As Integer = 0 To nLati - 1
            Dim a = pts(i), b = pts((i + 1) Mod pts.Length)
            For j As Integer = 0 To 3
                If SegmentiSiToccano(a, b, bordi(j), bordi((j + 1) Mod 4)) Then Return True
            Next
        Next
        If chiuso AndAlso pts.Length >= 3 Then
            Dim centro As New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
            If PuntoInPoligonoSel(centro, pts) Then Return True
        End If
        Return False
    End Function

    Private Function SegmentiSiToccano(p1 As PointF, p2 As PointF, q1 As PointF, q2 As PointF) As Boolean
        Dim o = Function(a As PointF, b As PointF, c As PointF) CDbl(b.X - a.X) * (c.Y - a.Y) - CDbl(b.Y - a.Y) * (c.X - a.X)
        Dim d1 = o(q1, q2, p1), d2 = o(q1, q2, p2), d3 = o(p1, p2, q1), d4 = o(p1, p2, q2)
        If ((d1 > 0 AndAlso d2 < 0) OrElse (d1 < 0 AndAlso d2 > 0)) AndAlso ((d3 > 0 AndAlso d4 < 0) OrElse (d3 < 0 AndAlso d4 > 0)) Then Return True
        ' casi collineari: un estremo sull'altro segmento
        Dim suSeg = Function(a As PointF, b As PointF, c As PointF) c.X >= Math.Min(a.X, b.X) AndAlso c.X <= Math.Max(a.X, b.X) AndAlso c.Y >= Math.Min(a.Y, b.Y) AndAlso c.Y <= Math.Max(a.Y, b.Y)
        If d1 = 0 AndAlso suSeg(q1, q2, p1) Then Return True
        If d2 = 0 AndAlso suSeg(q1, q2, p2) Then Return True
        If d3 = 0 AndAlso suSeg(p1, p2, q1) Then Return True
        If d4 = 0 AndAlso suSeg(p1, p2, q2) Then Return True
        Return False
    End Function

    ' Pari/dispari (ray casting)
    Private Function PuntoInPoligonoSel(p As PointF, poly As PointF()) As Boolean
        Dim dentro As Boolean = False
        Dim j As Integer = poly.Length - 1
        For i As Integer = 0 To poly.Length - 1
            If ((poly(i).Y > p.Y) <> (poly(j).Y > p.Y)) AndAlso
               (p.X < (poly(j).X - poly(i).X) * (p.Y - poly(i).Y) / (poly(j).Y - poly(i).Y) + poly(i).X) Then
                dentro = Not dentro
            End If
            j = i
        Next
        Return dentro
    End Function
#End Region

#Region "Griglia e vista"
    ''' <summary>
    ''' Porta il punto di schermo (x, y) sul nodo più vicino della griglia (passoGrid, piano zGrid)
    ''' della vista globale e ne restituisce la posizione di schermo.
    ''' </summary>
    Public Function SnapToGrid(x As Single, y As Single) As PointF
        Dim dc As DrawContext = DCglobale
        Dim passo As Double = If(dc.passoGrid > 0, dc.passoGrid, 1.0)
        Dim p As Point3D = InvertiCoordinate(x, y, dc.zGrid)
        If p Is Nothing Then Return New PointF(x, y)
        ' Nelle viste di taglio (Fronte, FacciaDX...) il punto sta fuori dal piano della griglia:
        ' anche la quota viene portata al passo, a partire da zGrid
        Dim q As New Point3D(Math.Round(p.X / passo) * passo,
                             Math.Round(p.Y / passo) * passo,
                             dc.zGrid + Math.Round((p.Z - dc.zGrid) / passo) * passo)
        Return Proietta(Ruota3Dglobale(q, dc), dc)
    End Function

    ''' <summary>
    ''' Ruota la vista trascinando il mouse da dc.lastMousePos a (X, Y), attorno al perno di schermo
    ''' (cx, cy) (il centro dell'area se non dato), tenendo fermo sullo schermo il punto del modello
    ''' sotto il perno.
    ''' ruotaZ True: rotazione attorno all'asse Z, dell'angolo descritto dal mouse attorno al perno.
    ''' ruotaZ False: pan, il disegno segue il mouse (X0/Y0) senza cambiare gli angoli.
    ''' </summary>
    Public Sub RuotaSistema(X As Single, Y As Single, cx As Single?, cy As Single?, dc As DrawContext, Optional ruotaZ As Boolean = True)
        If dc Is Nothing Then Exit Sub
        Dim px As Single = If(cx.HasValue, cx.Value, dc.area.Width / 2.0F)
        Dim py As Single = If(cy.HasValue, cy.Value, dc.area.Height / 2.0F)
        Dim x0 As Single = dc.lastMousePos.X, y0 As Single = dc.lastMousePos.Y
        If X = x0 AndAlso Y = y0 Then Exit Sub

        ' Punto del modello proiettato sul perno (profondità 0 nella vista ruotata)
        Dim P As Point3D = PuntoModelloSulloSchermo(px, py, dc)

        If ruotaZ Then
            Dim r0 = (x0 - px) * (x0 - px) + (y0 - py) * (y0 - py)
            Dim r1 = (X - px) * (X - px) + (Y - py) * (Y - py)
            If r0 >= MIN_RADIUS2 AndAlso r1 >= MIN_RADIUS2 Then
                Dim d As Double = (Math.Atan2(Y - py, X - px) - Math.Atan2(y0 - py, x0 - px)) * 180 / Math.PI
                If d > 180 Then d -= 360
                If d < -180 Then d += 360
                ' Lo schermo ha Y verso il basso: con l'asse Z verso chi guarda il verso si inverte
                Dim zVerso As Point3D = Ruota3Dglobale(New Point3D(0, 0, 1), dc)
                If zVerso IsNot Nothing AndAlso zVerso.Z >= 0 Then d = -d
                dc.angRotZ = NormalizzaAngolo(dc.angRotZ + CSng(d) * ROT_SENS_Z)
            End If
        Else
            ' Pan: gli angoli restano e il punto sotto il perno segue il mouse
            px += X - x0 : py += Y - y0
        End If

        ' Il punto sotto il perno resta sul perno (spostato dal pan)
        Dim P2 As PointF = Proietta(Ruota3Dglobale(P, dc), dc)
        dc.X0 += px - P2.X
        dc.Y0 += py - P2.Y

        dc.lastMousePos = New Point(CInt(X), CInt(Y))
    End Sub

    Private Function NormalizzaAngolo(a As Single) As Single
        a = a Mod 360.0F
        If a < 0 Then a += 360.0F
        Return a
    End Function

    ''' <summary>
    ''' Punto del modello che si proietta in (sx, sy) con profondità 0 nella vista ruotata
    ''' (inversa di Ruota3Dglobale: Y, poi X, poi Z con angoli opposti).
    ''' </summary>
    Private Function PuntoModelloSulloSchermo(sx As Single, sy As Single, dc As DrawContext) As Point3D
        Dim zoom As Double = If(dc.percZoom <> 0, dc.percZoom, 1)
        Dim u As Double = (sx - dc.X0) / zoom
        Dim v As Double = (dc.Y0 - sy) / zoom
        Dim radX = -dc.angRotX * Math.PI / 180, radY = -dc.angRotY * Math.PI / 180, radZ = -dc.angRotZ * Math.PI / 180
        Dim x As Double = u, y As Double = v, z As Double = 0
        ' Y
        Dim x1 = x * Math.Cos(radY) + z * Math.Sin(radY)
        Dim z1 = -x * Math.Sin(radY) + z * Math.Cos(radY)
        ' X
        Dim y2 = y * Math.Cos(radX) - z1 * Math.Sin(radX)
        Dim z2 = y * Math.Sin(radX) + z1 * Math.Cos(radX)
        ' Z
        Dim x3 = x1 * Math.Cos(radZ) - y2 * Math.Sin(radZ)
        Dim y3 = x1 * Math.Sin(radZ) + y2 * Math.Cos(radZ)
        Return New Point3D(x3, y3, z2)
    End Function
#End Region

#Region "Importa XLS"
    ''' <summary>
    ''' Rilegge un file Excel scritto da EsportaXLS (un foglio per tabella, intestazioni in riga 1) e
    ''' ne scrive le righe nelle tabelle del progetto, in un'unica transazione.
    ''' Aggiungi False: le tabelle del progetto vengono prima svuotate, così il DB riflette il file.
    ''' Aggiungi True: le righe vengono aggiunte, sostituendo quelle con lo stesso ID.
    ''' Fogli e colonne che non corrispondono a tabelle e colonne del DB vengono saltati.
    ''' </summary>
    Public Function ImportaXLS(ByVal filePath As String, ByVal cnn As SQLiteConnection, ByRef msg As String, Optional ByVal Aggiungi As Boolean = False) As Boolean
        msg = ""
        If String.IsNullOrWhiteSpace(filePath) OrElse Not File.Exists(filePath) Then
            msg = "File non trovato: " & filePath
            Return False
        End If
        If cnn Is Nothing Then
            msg = "Nessun progetto aperto."
            Return False
        End If

        Dim tabelle As New List(Of String)(tipiBase.Distinct())
        tabelle.AddRange({"PuntiPolilinea", "VerticiSuperficie", "VerticiPoliedro", "FaccePoliedro", "OggettiComposti"})

        Dim appExcel As Excel.Application = New Excel.Application()
        Dim wb As Excel.Workbook = Nothing
        Dim oldAlerts As Boolean = appExcel.DisplayAlerts
        appExcel.DisplayAlerts = False

        Try
            ' 1. Lettura fogli: nome tabella → (intestazioni, righe)
            wb = appExcel.Workbooks.Open(filePath)
            Dim dati As New List(Of (Tabella As String, Colonne As List(Of String), Righe As List(Of Object())))
            Dim saltati As New List(Of String)
            For nf As Integer = 1 To wb.Sheets.Count
                Dim ws As Excel.Worksheet = CType(wb.Sheets(nf), Excel.Worksheet)
                Dim nomeFoglio As String = ws.Name
                Dim tab As String = tabelle.FirstOrDefault(Function(t) String.Equals(t, nomeFoglio, StringComparison.OrdinalIgnoreCase))
                If tab Is Nothing OrElse dati.Any(Function(d) d.Tabella = tab) Then
                    saltati.Add(nomeFoglio)
                    Try : Marshal.ReleaseComObject(ws) : Catch : End Try
                    Continue For
                End If

                Dim used As Excel.Range = ws.UsedRange
                Dim nRighe As Integer = used.Rows.Count
                Dim nCol As Integer = used.Columns.Count
                Dim colonne As New List(Of String)
                For c As Integer = 1 To nCol
                    Dim h = ws.Cells(1, c).Value2
                    colonne.Add(If(h Is Nothing, "", CStr(h).Trim()))
                Next
                Dim righe As New List(Of Object())
                For r As Integer = 2 To nRighe
                    Dim valori(nCol - 1) As Object
                    Dim vuota As Boolean = True
                    For c As Integer = 1 To nCol
                        valori(c - 1) = ws.Cells(r, c).Value2
                        If valori(c - 1) IsNot Nothing Then vuota = False
                    Next
                    If Not vuota Then righe.Add(valori)
                Next
                dati.Add((tab, colonne, righe))
                Try : Marshal.ReleaseComObject(ws) : Catch : End Try
            Next
            wb.Close(False)
            appExcel.Quit()

            If dati.Count = 0 Then
                msg = "Il file non contiene fogli con il nome di tabelle del progetto."
                Return False
            End If

            ' 2. Scrittura nel DB
            Dim rapporto As New StringBuilder()
            Using trans As SQLiteTransaction = cnn.BeginTransaction()
                Try
                    If Not Aggiungi Then
                        For Each t In tabelle
                            If ColonneTabella(t, cnn, trans).Count = 0 Then Continue For
                            Using cmdDel As New SQLiteCommand("DELETE FROM [" & t & "]", cnn, trans)
                                cmdDel.ExecuteNonQuery()
                            End Using
                        Next
                    End If

                    For Each d In dati
                        Dim colDB = ColonneTabella(d.Tabella, cnn, trans)
                        If colDB.Count = 0 Then
                            saltati.Add(d.Tabella)
                            Continue For
                        End If
                        ' Colonne del foglio che esistono nella tabella (nome del DB, indice nel foglio)
                        Dim mappa As New List(Of (Nome As String, Tipo As String, Indice As Integer))
                        For c As Integer = 0 To d.Colonne.Count - 1
                            Dim nomeCol = d.Colonne(c)
                            If colDB.ContainsKey(nomeCol) AndAlso Not mappa.Any(Function(m) String.Equals(m.Nome, nomeCol, StringComparison.OrdinalIgnoreCase)) Then
                                mappa.Add((colDB.Keys.First(Function(k) String.Equals(k, nomeCol, StringComparison.OrdinalIgnoreCase)), colDB(nomeCol), c))
                            End If
                        Next
                        If mappa.Count = 0 Then
                            saltati.Add(d.Tabella)
                            Continue For
                        End If

                        Dim nInseriti As Integer = 0
                        For Each riga In d.Righe
                            ' Le celle vuote restano fuori dall'INSERT, così valgono i DEFAULT della tabella
                            Dim usate = mappa.Where(Function(m) m.Indice < riga.Length AndAlso riga(m.Indice) IsNot Nothing).ToList()
                            If usate.Count = 0 Then Continue For
                            Dim sql As String = If(Aggiungi, "INSERT OR REPLACE INTO [", "INSERT INTO [") & d.Tabella & "] (" &
                                String.Join(", ", usate.Select(Function(m) "[" & m.Nome & "]")) & ") VALUES (" &
                                String.Join(", ", usate.Select(Function(m, k) "@p" & k.ToString(CultureInfo.InvariantCulture))) & ")"
                            Using cmd As New SQLiteCommand(sql, cnn, trans)
                                For k As Integer = 0 To usate.Count - 1
                                    cmd.Parameters.AddWithValue("@p" & k.ToString(CultureInfo.InvariantCulture), ValoreCellaPerDB(riga(usate(k).Indice), usate(k).Tipo))
                                Next
                                cmd.ExecuteNonQuery()
                            End Using
                            nInseriti += 1
                        Next
                        rapporto.AppendLine(d.Tabella & ": " & nInseriti.ToString(CultureInfo.InvariantCulture) & " righe")
                    Next
                    trans.Commit()
                Catch
                    trans.Rollback()
                    Throw
                End Try
            End Using

            If saltati.Count > 0 Then rapporto.AppendLine("Fogli saltati: " & String.Join(", ", saltati.Distinct()))
            msg = "Importazione da: " & filePath & vbCrLf & rapporto.ToString()
            Return True

        Catch ex As Exception
            msg = "Errore importazione: " & ex.Message
            Return False
        Finally
            appExcel.DisplayAlerts = oldAlerts
            Try : Marshal.ReleaseComObject(wb) : Catch : End Try
            Try : Marshal.ReleaseComObject(appExcel) : Catch : End Try
            wb = Nothing
            appExcel = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Colonne della tabella (nome → tipo dichiarato), vuoto se la tabella non esiste.
    ''' </summary>
    Private Function ColonneTabella(tabella As String, cnn As SQLiteConnection, trans As SQLiteTransaction) As Dictionary(Of String, String)
        Dim ris As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Using cmd As New SQLiteCommand("PRAGMA table_info([" & tabella.Replace("]", "]]") & "])", cnn, trans)
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    ris(CStr(rd("name"))) = If(IsDBNull(rd("type")), "", CStr(rd("type")))
                End While
            End Using
        End Using
        Return ris
    End Function

    ''' <summary>
    ''' Valore di cella (Double, String, Boolean) adattato al tipo dichiarato della colonna: interi
    ''' per le colonne INT, testo senza ".0" per i numeri nelle colonne di testo.
    ''' </summary>
    Private Function ValoreCellaPerDB(v As Object, tipo As String) As Object
        If v Is Nothing Then Return DBNull.Value
        Dim t As String = If(tipo, "").ToUpperInvariant()
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        If TypeOf v Is Double Then
            Dim d As Double = CDbl(v)
            If t.Contains("INT") AndAlso Math.Abs(d - Math.Round(d)) < 0.0000001 AndAlso Math.Abs(d) < Long.MaxValue Then Return CLng(Math.Round(d))
            If t.Contains("TEXT") OrElse t.Contains("CHAR") OrElse t.Contains("CLOB") OrElse t.Contains("STRING") Then Return d.ToString("R", CultureInfo.InvariantCulture)
            Return d
        End If
        Return v
    End Function
#End Region

End Module
