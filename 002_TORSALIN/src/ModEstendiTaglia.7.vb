Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Windows
Imports System.Runtime.InteropServices.JavaScript.JSType

Partial Public Module ModEstendiTaglia
    ''' <summary>
    ''' Cuts the cluster against the intersection segments and replaces it with a composite holding
    ''' the resulting surfaces. It exits without changes if the cluster is null, there are no
    ''' segments, the box is invalid, there are no faces, the cut side is unknown, or no surface was
    ''' marked as created.
    ''' </summary>
    Private Sub ApplicaTagliaObj3D(Cluster As IOggettoDraw, dc As DrawContext)

        If Cluster Is Nothing Then Exit Sub

        ' intersezioni globali (cache)
        Dim segmentiGlobali As List(Of SegmentoIntersezione) = SegmentiIntersezione
        If segmentiGlobali Is Nothing OrElse segmentiGlobali.Count = 0 Then
            Exit Sub
        End If

        ' range globali del cluster
        Dim boxCluster As Box3D = Cluster.GetBox3D()
        If Not boxCluster.IsValid Then Exit Sub

        ' Identifica i "target" per capire se necessitiamo di snapshot/preview
        Dim targets As New List(Of IOggettoDraw)
        For Each s In OggettiSelezionati
            If s Is Nothing Then Continue For
            Dim bx As Box3D = s.GetBox3D()
            If Not bx.IsValid Then Continue For
            If ClusterIntersecaTarget(boxCluster, bx, 0.000001) Then
                targets.Add(s)
            End If
        Next
        ' The cluster is always a target even when it is not selected, so ContaTargets2D always
        ' sees it.
        If Not targets.Contains(Cluster) Then targets.Add(Cluster)
        Dim nTargets2D As Integer = ContaTargets2D(Cluster, targets)

        ' Snapshot in preview (se non già presente)
        If nTargets2D >= 2 Then
            If SegmentiIntersezionePreview Is Nothing Then SegmentiIntersezionePreview = New List(Of SegmentoIntersezione)()
            ' The snapshot is taken only while the preview is empty, so repeated calls reuse the
            ' first one and built edges are added only once.
            If SegmentiIntersezionePreview.Count = 0 Then
                SegmentiIntersezionePreview.Clear()
                SegmentiIntersezionePreview.AddRange(SegmentiIntersezione)
                AggiungiBuiltEdgesObj3DObj2D(Cluster, targets)
            End If
        End If

        ' SORGENTE segmenti "meno invadente": preferisci la preview se disponibile
        Dim listaSegmenti As List(Of SegmentoIntersezione) = Nothing
        ' The preview replaces the global segments only when at least two 2D targets are involved.
        If nTargets2D >= 2 AndAlso SegmentiIntersezionePreview IsNot Nothing AndAlso SegmentiIntersezionePreview.Count > 0 Then
            listaSegmenti = SegmentiIntersezionePreview
        ElseIf SegmentiIntersezione IsNot Nothing AndAlso SegmentiIntersezione.Count > 0 Then
            listaSegmenti = SegmentiIntersezione
        End If
        If listaSegmenti Is Nothing OrElse listaSegmenti.Count = 0 Then Exit Sub

        ' facce del cluster
        Dim FacceCluster As List(Of Faccia3D) = Cluster.GeneraFacce(-1)
        If FacceCluster Is Nothing OrElse FacceCluster.Count = 0 Then Exit Sub

        ' risultato
        Dim ListaSuperfici As New List(Of IOggettoDraw)
        Dim created As Boolean = False

        ' lato di taglio
        Dim latoDaTagliare As Integer = CalcolaTagliareDaObj3D(Cluster, dc)
        If latoDaTagliare = -1 Then
            ScriviComandoStorico(Space(15) & "→ Errore: non riesco a stabilire lato di taglio per l'oggetto 3D." & Cluster.GetType.Name & " #" & Cluster.ID & vbCrLf, Nothing)
            Exit Sub
        End If

        ' Loop overlay: usalo per decidere "resta" sia in modalità 0 che 1.
        Dim loopOverlayCCW As List(Of Point3D) = Nothing
        loopOverlayCCW = RicavaLoopIntersezioneOverlay(Cluster, listaSegmenti)

        If loopOverlayCCW IsNot Nothing AndAlso loopOverlayCCW.Count >= 3 Then
            loopOverlayCCW = NormalizzaLoopCCW(loopOverlayCCW, dc)
        End If

        For Each fc As Faccia3D In FacceCluster
            If fc Is Nothing OrElse fc.Punti3D Is Nothing OrElse fc.Punti3D.Length < 3 Then Continue For

            ' segmenti intersezione relativi a questa faccia (possono essere anche 1..N)
            Dim segsFaccia As List(Of SegmentoIntersezione) =
        listaSegmenti.Where(Function(s) (s.AppartieneAFaccia(fc) Or s.StessoPianoFaccia(fc))).ToList()
            ' Ramo speciale: intersezione "puntuale"/ingenerate su questa faccia.
            ' Portiamo comunque la doppia lama: NON generiamo la faccia intera.
            ' Le piccole appendici verranno poi tagliate dalla EstendiSuperficiSuDueLame.
            If segsFaccia.Count = 0 Then
                Dim coinvolta As Boolean = False
                If nTargets2D >= 2 Then
                    coinvolta = FacciaClusterCoinvoltaDaPreview(fc, Cluster)
                End If

                If Not coinvolta Then
                    ' Copies made here do not set created, so they alone never trigger the
                    ' replacement.
                    If latoDaTagliare = 0 Then
                        ' lama in/out: copia invariata
                        ListaSuperfici.Add(CreaSuperficieDaFaccia(fc))
                    ElseIf latoDaTagliare = 1 OrElse latoDaTagliare = 2 Then
                        ' lama taglia: scarta solo se il baricentro cade dentro loopOverlayCCW
                        If loopOverlayCCW IsNot Nothing AndAlso loopOverlayCCW.Count >= 3 Then
                            ' The centroid is the vertex average. For example,
                            ' (0,0,0),(2,0,0),(2,2,0),(0,2,0) gives (1,1,0).
                            Dim pMid As New Point3D(
            fc.Punti3D.Average(Function(p) p.X),
            fc.Punti3D.Average(Function(p) p.Y),
            fc.Punti3D.Average(Function(p) p.Z))
                            If TieniPerTagliareDa(pMid, loopOverlayCCW, latoDaTagliare) Then
                                ListaSuperfici.Add(CreaSuperficieDaFaccia(fc))
                                created = True
                            End If
                        End If
                    End If
                End If
                Continue For
            End If

            ' Colleziona gli estremi dei segmenti di intersezione relativi a questa faccia.
            ' Se un lato del cluster è simile a una doppia lama (es. corridor che passa tra due muri),
            ' una faccia può risultare "intersecata" lungo più tratti separati (collineari).
            ' In quel caso NON dobbiamo scartare la faccia intera: dobbiamo mantenerla e tagliarla lungo
            ' ogni tratto di intersezione (splittando in più pezzi).
            Dim capVertici As New List(Of (Point3D, Point3D))
            For Each s In segsFaccia
                If s.A Is Nothing OrElse s.B Is Nothing Then Continue For
                ' Segments shorter than 1e-5 are treated as degenerate and ignored.
                If Distanza(s.A, s.B) < 0.00001F Then Continue For
                capVertici.Add((s.A, s.B))
            Next

            ' ===============================
            ' UNIFICA I DUE SEGMENTI (dove sono contigui ) 
            ' - in questo modo la vecchia doppia-lama diventa una sola lama
            ' =======================================================
            If capVertici.Count >= 2 Then
                ' nella variabile capVertici ancora 2 (o più) segmenti contigui?
                ' unificali: i loro 2 punti in 1
                capVertici = OrdinaSegmentiPerContiguita(capVertici)
            End If
            ' === SNAP VERTICI: unifica estremi ravvicinati (anti-spike micro) ===
            capVertici = SnapUnificaEstremiSegmenti(capVertici, 0.0001F)
            ' capVertici counts segments, not points. Fewer than 3 segments cannot close a loop,
            ' so the face is copied or cut along open segments.
            If capVertici.Count < 3 Then
                ' Un segmento solo: usiamo il vecchio comportamento (senza snapshot orario)
                If nTargets2D = 1 Then
                    If latoDaTagliare = 0 Then
                        ' lama in/out: copia invariata
                        ListaSuperfici.Add(CreaSuperficieDaFaccia(fc))
                    ElseIf latoDaTagliare = 1 OrElse latoDaTagliare = 2 Then
                        ' Costruzione tagliata della faccia
                        Dim verticiTagliati As List(Of Point3D) = capVertici.SelectMany(Function(s) New Point3D() {s.Item1, s.Item2}).ToList()
                        Dim sTagliata As Superficie = CreaSuperficieDaFacciaTagliata(fc, verticiTagliati, loopOverlayCCW, latoDaTagliare, dc)
                        If sTagliata IsNot Nothing Then
                            ListaSuperfici.Add(sTagliata)
                            created = True
                        End If
                    End If
                Else
                    ' Altri casi: mantieni il comportamento storico (in/out e taglia si comportano come prima)
                    ListaSuperfici.Add(CreaSuperficieDaFaccia(fc))
                End If
                Continue For
            End If

            ' prova a ricostruire UNA catena ordinata; se fallisce => multi-loop
            Dim loopsLocal As List(Of List(Of Point3D)) = RicostruisciLoopsDaSegmenti(capVertici)

            ' PATCH: se NON riusciamo a ricostruire nemmeno 1 loop,
            ' NON perdere la faccia: aggiungi comunque l'originale
            If loopsLocal Is Nothing OrElse loopsLocal.Count = 0 Then
                ListaSuperfici.Add(CreaSuperficieDaFaccia(fc))
                Continue For
            End If
            ' Se abbiamo più loop, scegliamo quello che rappresenta la regione "che resta".
            loopsLocal = loopsLocal.
    Select(Function(l)
               ' Working on a copy keeps the list returned by RicostruisciLoopsDaSegmenti
               ' untouched while the repeated closing point is removed.
               Dim lLocal As List(Of Point3D) = l.ToList()
               ' chiudi ripetuto
               If lLocal.Count >= 2 AndAlso (Distanza(lLocal(0), lLocal.Last()) < 0.00001F) Then lLocal.RemoveAt(lLocal.Count - 1)
               Return lLocal
           End Function).
    Where(Function(l) l IsNot Nothing AndAlso l.Count >= 3).
    ToList()
            If loopsLocal.Count = 0 Then
                ListaSuperfici.Add(CreaSuperficieDaFaccia(fc))
                Continue For
            End If
            Dim loopScelto As List(Of Point3D) = Nothing

            ' Scegli il loop che contiene il proprio baricentro (regione interna al pezzo intersecato)
            For Each l In loopsLocal
                If l Is Nothing OrElse l.Count < 3 Then Continue For
                ' The centroid goes through the same rotation and projection as the polygon, so
                ' the containment test runs in view 2D. A concave loop may not contain its own
                ' centroid.
                Dim poiCentral = Proietta(Ruota3Dglobale(New Point3D(
            l.Average(Function(pp) pp.X),
            l.Average(Function(pp) pp.Y),
            l.Average(Function(pp) pp.Z)), dc), dc)

                Dim poly2D = l.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToArray()
                If PointInPolygon2D(poiCentral, poly2D, 0.00001F) Then
                    loopScelto = l
                    Exit For
                End If
            Next
            ' First cannot fail here because loopsLocal was checked to be non-empty above.
            If loopScelto Is Nothing Then
                ' fallback robusto: loop max per numero di punti
                loopScelto = loopsLocal.OrderByDescending(Function(l) l.Count).First()
            End If

            ' sicurezza: il loop scelto deve essere sanitizzato
            If loopScelto.Count >= 2 AndAlso (Distanza(loopScelto(0), loopScelto.Last()) < 0.00001F) Then
                loopScelto.RemoveAt(loopScelto.Count - 1)
            End If
            If loopScelto.Count < 3 Then
                ListaSuperfici.Add(CreaSuperficieDaFaccia(fc))
                Continue For
            End If

            ' controllo leggero: il loop deve stare dentro la faccia e non correre sul suo bordo
            Dim devDentro As Boolean = True
            ' Each edge is tested at both ends and at its midpoint. The modulo makes the last edge
            ' run from the last point back to the first.
            For i As Integer = 0 To loopScelto.Count - 1
                Dim pA As Point3D = loopScelto(i)
                Dim pB As Point3D = loopScelto((i + 1) Mod loopScelto.Count)
                Dim pMid As Point3D = 0.5F * (pA + pB)

                If Not PuntoDentroFaccia(pA, fc) OrElse
                Not PuntoDentroFaccia(pB, fc) OrElse
                Not PuntoDentroFaccia(pMid, fc) Then
                    devDentro = False
                    Exit For
                End If
                ' A loop edge lying on the face border counts as not inside, even when its points
                ' pass the test above.
                If SegmentoSuBordoSup(pA, pB, fc.Punti3D.ToList()) Then
                    devDentro = False
                    Exit For
                End If
            Next

            ' Qui: latoDaTagliare = 0 oppure 1 oppure 2
            Dim sCopia As Superficie = CreaSuperficieDaFaccia(fc)

            ' In mode 0, an inner loop becomes a hole in the face outline. In modes 1 and 2, it
            ' becomes the outline itself.
            If devDentro Then
                ' loop interno alla faccia: in/out lo usa come contorno interno, taglia come contorno
                Dim sInterna As Superficie = CopiaStileSuperficie(sCopia)
                sInterna.Vertici = sCopia.Vertici.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                If latoDaTagliare = 0 Then
                    sInterna.VerticiInt = loopScelto.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                Else
                    sInterna.Vertici = loopScelto.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                    sInterna.VerticiInt = Nothing
                End If
                ListaSuperfici.Add(sInterna)
                created = True
            ElseIf latoDaTagliare = 0 Then
                ' Complementare della faccia meno loopScelto
                Dim loopFaccia As List(Of Point3D) = fc.Punti3D.ToList()
                If loopFaccia.Count >= 2 AndAlso (Distanza(loopFaccia(0), loopFaccia.Last()) < 0.00001F) Then
                    loopFaccia.RemoveAt(loopFaccia.Count - 1)
                End If

                ' Calcola il complementare in coordinate 3D della faccia
                ' (viene "clippato" nel rettangolo della faccia, così non si ritaglia oltre il bordo).
                Dim loopComp As List(Of List(Of Point3D)) = CalcolaComplementariFaceDaLoopScelto(loopScelto, loopFaccia)

                ' superficie per i complementari
                If loopComp IsNot Nothing AndAlso loopComp.Count > 0 Then
                    For Each loopFace3D In loopComp
                        If loopFace3D Is Nothing OrElse loopFace3D.Count < 3 Then Continue For
                        Dim sComp As Superficie = CopiaStileSuperficie(sCopia)
                        sComp.Vertici = loopFace3D.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                        sComp.VerticiInt = Nothing
                        ListaSuperfici.Add(sComp)
                        created = True
                    Next
                End If
            Else
                ' latoDaTagliare = 1 oppure 2
                ' EstendiSuperficiSuDueLame ha già rimosso (tagliato) i pezzettini corrispondenti al cammino esterno minore.
                Dim sTaglio As Superficie = CopiaStileSuperficie(sCopia)
                sTaglio.Vertici = loopScelto.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                sTaglio.VerticiInt = Nothing
                ListaSuperfici.Add(sTaglio)
                created = True
            End If
        Next

        ' Oggetti toccati dal cluster: per ogni loro faccia ricostruisci il loop di intersezione
        ' e aggiungilo come superficie con lo stile della prima faccia del cluster.
        Dim oggettiToccati As List(Of IOggettoDraw) = SegmentiIntersezione.
            Where(Function(s) (s.ObjA Is Cluster OrElse s.ObjB Is Cluster)).
            Select(Function(s) If(s.ObjA Is Cluster, s.ObjB, s.ObjA)).
            Where(Function(o) o IsNot Nothing AndAlso o IsNot Cluster).
            Distinct().
            ToList()

        For Each tgt In oggettiToccati
            Dim facceTarget As List(Of Faccia3D) = tgt.GeneraFacce(-1)
            If facceTarget Is Nothing OrElse facceTarget.Count = 0 Then Continue For

            For Each fT As Faccia3D In facceTarget
                If fT Is Nothing OrElse fT.Punti3D Is Nothing OrElse fT.Punti3D.Length < 3 Then Continue For

                Dim segsTarget As List(Of SegmentoIntersezione) =
        SegmentiIntersezione.Where(Function(s) (s.ObjA Is tgt OrElse s.ObjB Is tgt) AndAlso s.AppartieneAFaccia(fT)).ToList()
                ' At least 3 segments are needed to close a loop on a target face.
                If segsTarget.Count < 3 Then Continue For

                Dim capTarget As New List(Of (Point3D, Point3D))
                For Each seg In segsTarget
                    If seg.A Is Nothing OrElse seg.B Is Nothing Then Continue For
                    If Distanza(seg.A, seg.B) <= 0.00001F Then Continue For
                    capTarget.Add((seg.A, seg.B))
                Next
                If capTarget.Count < 3 Then Continue For

                capTarget = OrdinaSegmentiPerContiguita(capTarget)
                capTarget = SnapUnificaEstremiSegmenti(capTarget, 0.0001F)

                ' catena ordinata dei punti
                Dim loopTarget As New List(Of Point3D)
                ' After the first start point, only each segment's end point is appended, so the
                ' chain follows the order set by OrdinaSegmentiPerContiguita.
                loopTarget.Add(capTarget(0).Item1)
                For Each sb In capTarget
                    If Distanza(loopTarget.Last(), sb.Item2) > 0.00001F Then
                        loopTarget.Add(sb.Item2)
                    End If
                Next

                ' chiusura quasi coincidente: aggancia l'ultimo punto al primo
                If Distanza(loopTarget.Last(), loopTarget(0)) > 0.00001F AndAlso Distanza(loopTarget.Last(), loopTarget(0)) <= 0.00005F Then
                    loopTarget(loopTarget.Count - 1) = loopTarget(0)
                End If
                If loopTarget.Count >= 2 AndAlso (Distanza(loopTarget(0), loopTarget.Last()) < 0.00001F) Then
                    loopTarget.RemoveAt(loopTarget.Count - 1)
                End If

                If loopTarget IsNot Nothing AndAlso loopTarget.Count >= 3 Then
                    ' FacceCluster is known to be non-empty here, so index 0 is valid.
                    Dim sBordo As Superficie = New Superficie With {
                        .Campitura = FacceCluster(0).Campitura,
                        .ColoreRiempimento = FacceCluster(0).Colore,
                        .ColoreRifObj = FacceCluster(0).ColBordo,
                        .SpessoreLinea = FacceCluster(0).Spessore,
                        .TipoLinea = FacceCluster(0).TipoTratteggio,
                        .Vertici = loopTarget.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                    }
                    ListaSuperfici.Add(sBordo)
                    created = True
                End If
            Next
        Next

        ' ---------------------------------------------------------------------------------------------
        ' "Taglia chiude il perimetro": anche se NON esistono facce coinvolte dai segmenti (es. oggetto
        ' interamente dentro una cavità di un muro), CreaParetiDaBuiltEdges deve comunque creare le
        ' facce-bordo dove servono (es. doppio muro, tamponamenti).
        '
        ' Qui facciamo partire la creazione parete SOLO se almeno un segmento è BuiltEdge, così non
        ' rigeneriamo pareti in casi che devono restare "taglio semplice".
        ' ---------------------------------------------------------------------------------------------
        If nTargets2D >= 2 AndAlso SegmentiIntersezionePreview IsNot Nothing AndAlso
   SegmentiIntersezionePreview.Any(Function(s) s.IsBuiltEdge) Then
            CreaParetiDaBuiltEdges(Cluster, ListaSuperfici, FacceCluster(0))
            created = True
        End If


        ' FINALIZZAZIONE UNDO
        If ListaSuperfici Is Nothing OrElse ListaSuperfici.Count = 0 OrElse Not created Then Exit Sub

        ' ===== Crea oggetto composto con le superfici OT ottenute
        Dim oc As OggettoComposto = Nothing
        Dim superfici2D As New List(Of Superficie)

        ' Only Superficie items go into the composite; other object kinds in the list are ignored.
        For Each ob In ListaSuperfici
            Dim s2D As Superficie = TryCast(ob, Superficie)
            If s2D IsNot Nothing Then superfici2D.Add(s2D)
        Next
        If superfici2D.Count = 0 Then Exit Sub

        Dim posIniz As Integer = -1

        Try
            ' Undo
            If Not UndoRedoInCorso Then
                BeginRigo("Taglia 3D")
                ' posIniz stays -1 unless this call opened a step, so the catch removes only a
                ' step it opened.
                posIniz = PosizioneUR
                AddDeletedAnte(Cluster)
            End If

            ' Crea OC (vuoto OK)
            oc = New OggettoComposto With {
      .Centro = AnchorOggetto(Cluster),
      .Descrizione = "OC ricavato da Taglio di " & Cluster.GetType.Name & " #" & Cluster.ID,
      .Alfa = 0, .Beta = 0, .Gamma = 0
     }

            ' Scrivi su DB
            Using cmd As New SQLite.SQLiteCommand("BEGIN IMMEDIATE", cnn) : cmd.ExecuteNonQuery() : End Using
            Try
                DB_AggiungiOggettoComposto(oc, -1, Nothing)  '' meglio fare qui una OC in quanto capo cluster inserito come creato fittizzio=-1

                ' --- Inserisci tutte le Superfici nel DB come figlie di OC
                For Each s In superfici2D
                    ' The parent ID is read after the composite insert above, so each child takes
                    ' the ID oc has at that point.
                    s.IdOggettoPadre = oc.ID
                    DB_AggiungiSuperficie(s, -1, Nothing)
                Next

                ' --- Elimina il cluster originale (in DB va impostata deleted=-1)
                DB_EliminaOggetto(Cluster, Nothing)

                Using cmd2 As New SQLite.SQLiteCommand("COMMIT", cnn) : cmd2.ExecuteNonQuery() : End Using
            Catch
                ' Rolling back then rethrowing lets the outer catch log the error and undo the
                ' in-memory and undo-step changes.
                Using cmd3 As New SQLite.SQLiteCommand("ROLLBACK", cnn) : cmd3.ExecuteNonQuery() : End Using
                Throw
            End Try

            ' ---------------------------------------------------------
            ' RAM / UI: elimina cluster originale e carica figli
            ' ---------------------------------------------------------
            OggettiComposti.Add(oc)

            ' struttura padre/figli in RAM (elenco figli) 
            For Each s In superfici2D
                oc.Figli.Add(s)           ' superfice figlia 
                Superfici.Add(s)          ' mostra superfice figlia 
            Next
            ' disattiva il cluster originale 
            CancellaOggetto(Cluster, True)

            ' Trasforma NEL REDO PASSO PER PASSO!
            If Not UndoRedoInCorso Then
                ' The created state is recorded after the children are attached, so the step
                ' includes them.
                AddCreatedPostDeep(oc)
            End If

        Catch ex As Exception
            ScriviComandoStorico(Space(15) & "[ERRORE] Taglia3D->OC: " & ex.Message & vbCrLf, Nothing)
            ' oc is non-null only once it was built, so this removes only a composite this call
            ' created.
            If oc IsNot Nothing Then OggettiComposti.Remove(oc)
            If posIniz >= 0 AndAlso Not UndoRedoInCorso Then RemoveRigoAt(posIniz)
        End Try

    End Sub

End Module
