' Manages the drawing objects on two sides at once: the in-memory collections for each object type
' and the SQLite tables of the same names, reached through the shared connection cnn. The Hide
' flag is cleared across all tables in a single write transaction, and set for chosen IDs in
' parameterized batches. CleanDB walks each collection in turn and removes every later object that
' duplicates an earlier one, deleting its row under one transaction and recording an undo action
' for the list. The private comparison helpers decide what counts as a duplicate: points within a
' per-axis tolerance, point or face lists in forward or reversed order, and child lists matched
' without regard to order.
Imports System.Data.SQLite

Partial Public Module ModFileDB

    ''' <summary>
    ''' Maps a table or type name to its matching in-memory collection, so callers can pick a
    ''' collection by the same string used as a table name in the SQL below.
    ''' </summary>
    Public Function GetCollezioneByTipo(tipo As String) As IEnumerable(Of IOggettoDraw)
        Select Case tipo
            Case "Linee" : Return Linee
            Case "Polilinee" : Return Polilinee
            Case "Curve" : Return Curve
            Case "Superfici" : Return Superfici
            Case "Cerchi" : Return Cerchi
            Case "Archi" : Return Archi
            Case "Testi" : Return Testi
            Case "Immagini" : Return Immagini
            Case "Quote" : Return Quote
            Case "Cubi" : Return Cubi
            Case "Sfere" : Return Sfere
            Case "Cilindri" : Return Cilindri
            Case "Piramidi" : Return Piramidi
            Case "Parallelepipedi" : Return Parallelepipedi
            Case "Coni" : Return Coni
            Case "Poliedri" : Return Poliedri
            Case "OggettiComposti" : Return OggettiComposti
            ' Any name not listed, including one spelled differently, gives an empty sequence
            ' instead of an error, so callers iterating the result simply see no objects.
            Case Else : Return Enumerable.Empty(Of IOggettoDraw)()
        End Select
    End Function

    ''' <summary>
    ''' Makes every object in all seventeen tables visible again by setting Hide to 0. The WHERE
    ''' Hide&lt;&gt;0 clause leaves rows that are already visible untouched.
    ''' </summary>
    Public Sub DB_RimuoviHideAllObjects()
        Dim sqlCommands = {
        "UPDATE Linee SET Hide=0 WHERE Hide<>0;",
        "UPDATE Polilinee SET Hide=0 WHERE Hide<>0;",
        "UPDATE Curve SET Hide=0 WHERE Hide<>0;",
        "UPDATE Superfici SET Hide=0 WHERE Hide<>0;",
        "UPDATE Cerchi SET Hide=0 WHERE Hide<>0;",
        "UPDATE Archi SET Hide=0 WHERE Hide<>0;",
        "UPDATE Testi SET Hide=0 WHERE Hide<>0;",
        "UPDATE Immagini SET Hide=0 WHERE Hide<>0;",
        "UPDATE Quote SET Hide=0 WHERE Hide<>0;",
        "UPDATE Cubi SET Hide=0 WHERE Hide<>0;",
        "UPDATE Sfere SET Hide=0 WHERE Hide<>0;",
        "UPDATE Cilindri SET Hide=0 WHERE Hide<>0;",
        "UPDATE Piramidi SET Hide=0 WHERE Hide<>0;",
        "UPDATE Coni SET Hide=0 WHERE Hide<>0;",
        "UPDATE Parallelepipedi SET Hide=0 WHERE Hide<>0;",
        "UPDATE Poliedri SET Hide=0 WHERE Hide<>0;",
        "UPDATE OggettiComposti SET Hide=0 WHERE Hide<>0;"
    }
        ' Blocco componibile (come hai già per Scena_Carica) per evitare record "fantasma"
        Using cmdBegin As New SQLiteCommand("BEGIN IMMEDIATE;", cnn)
            ' BEGIN IMMEDIATE takes the write lock before the first UPDATE, so the seventeen
            ' statements run as one unit. If this statement throws, for example because a
            ' transaction is already open, the Try is never entered and no ROLLBACK is sent.
            cmdBegin.ExecuteNonQuery()
        End Using
        ' A single command object is reused, and only its CommandText changes between tables.
        Try
            Using c As New SQLiteCommand("", cnn)
                For Each sql As String In sqlCommands
                    c.CommandText = sql
                    c.ExecuteNonQuery()
                Next
            End Using
            Using cmdCommit As New SQLiteCommand("COMMIT;", cnn)
                cmdCommit.ExecuteNonQuery()
            End Using
        Catch
            ' Any failure in an UPDATE or in COMMIT undoes all tables together, so no table is
            ' left visible while another still has hidden rows.
            Using cmdRollback As New SQLiteCommand("ROLLBACK;", cnn)
                cmdRollback.ExecuteNonQuery()
            End Using
            ' The original exception is rethrown after the rollback, so the caller still sees the
            ' failure.
            Throw
        End Try
    End Sub

    ' Esegue UPDATE a chunk sulla tabella impostando Hide=1 sui record indicati.
    Private Sub EseguiUpdateHideIn(tabella As String, ids As List(Of Integer), Optional chunkSize As Integer = 500)
        ' A null or empty list returns before any SQL is built, which avoids sending an empty IN
        ' () list.
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        Dim i As Integer = 0
        Using cmd As New SQLiteCommand("", cnn)
            While i < ids.Count
                ' Batch size is the smaller of chunkSize and what is left. For example, 1200 ids
                ' with the default of 500 give batches of 500, 500 and 200, and i ends at 1200.
                Dim take As Integer = Math.Min(chunkSize, ids.Count - i)
                Dim sub_ As List(Of Integer) = ids.GetRange(i, take)
                ' Placeholder names @p0, @p1 and so on are reused in every batch, so the previous
                ' batch's bindings must be cleared. Otherwise a shorter final batch would still
                ' carry extra parameters from the batch before it.
                cmd.Parameters.Clear()
                Dim placeholders As New List(Of String)(sub_.Count)
                For k As Integer = 0 To sub_.Count - 1
                    Dim ph As String = "@p" & k
                    placeholders.Add(ph)
                    cmd.Parameters.AddWithValue(ph, sub_(k))
                Next
                ' The table name is put straight into the SQL text because identifiers cannot be
                ' bound as parameters, so tabella must be a real table name. Batching keeps each
                ' statement's parameter count well below SQLite's limit on host parameters. The
                ' Hide<>1 clause skips rows that are already hidden.
                cmd.CommandText = $"UPDATE {tabella} SET Hide=1 WHERE ID IN ({String.Join(",", placeholders)}) AND Hide<>1;"
                cmd.ExecuteNonQuery()
                i += take
            End While
        End Using
    End Sub

    ''' <summary>
    ''' Returns how many duplicate objects were removed across all types, or 0 after a failure. Each
    ''' type is scanned the same way: for each object a at index i, every later object b that
    ''' matches it is deleted from its table and from its list, so only the first occurrence
    ''' survives.
    ''' </summary>
    Public Function CleanDB() As Integer
        Dim nRemoved As Integer = 0
        Dim annulla As New List(Of Action)
        Dim i As Integer = 0
        ' Apri transazione unica per tutto il blocco (molto più veloce)
        Using tr As SQLiteTransaction = cnn.BeginTransaction()
            ' Every DeleteById call below gets tr, so all deletes either commit together at the
            ' end or roll back together.
            Try
                ' =========================
                ' 1. LINEE
                ' =========================
                i = 0
                ' The bound is re-read on each pass because the inner loop shrinks the list.
                While i < Linee.Count
                    Dim a = Linee(i)
                    ' Scanning j downward from the end means RemoveAt(j) only shifts items that
                    ' have already been visited. The upper bound of the For is evaluated once,
                    ' which stays valid because removals happen only at or above the current j.
                    For j = Linee.Count - 1 To i + 1 Step -1
                        Dim b = Linee(j)
                        ' Two lines are duplicates when their endpoints match in either direction,
                        ' so A→B and B→A count as the same segment.
                        If (PuntoUguale(a.Punto1, b.Punto1, 0.00001) AndAlso PuntoUguale(a.Punto2, b.Punto2, 0.00001)) OrElse
                           (PuntoUguale(a.Punto1, b.Punto2, 0.00001) AndAlso PuntoUguale(a.Punto2, b.Punto1, 0.00001)) Then
                            ' Rimuovi dal DB
                            DeleteById("Linee", b.ID, tr)

                            ' Rimuovi dalla collection (usa deleteobject se vuoi), qua rimuovo diretto
                            Linee.RemoveAt(j)
                            ' The undo action records j, the index in the list as it was just
                            ' before this removal. That index is correct only if the actions are
                            ' replayed in reverse order.
                            annulla.Add(Reinserisci(Linee, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 2. POLILINEE
                ' =========================
                i = 0
                While i < Polilinee.Count
                    Dim a = Polilinee(i)
                    For j = Polilinee.Count - 1 To i + 1 Step -1
                        Dim b = Polilinee(j)
                        ' Polylines match when their point lists are equal in the same or fully
                        ' reversed order.
                        If PuntiUguali(a.Punti, b.Punti) Then
                            DeleteById("Polilinee", b.ID, tr)
                            Polilinee.RemoveAt(j)
                            annulla.Add(Reinserisci(Polilinee, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 3. CURVE
                ' =========================
                i = 0
                While i < Curve.Count
                    Dim a = Curve(i)
                    For j = Curve.Count - 1 To i + 1 Step -1
                        Dim b = Curve(j)
                        ' Curves need the anchor within tolerance, plus exact equality of the
                        ' three coordinate expressions, S0, S1, DS, the curve type and the
                        ' parameters.
                        If PuntoUguale(a.Ancora, b.Ancora, 0.00001) AndAlso
                           a.ExprX = b.ExprX AndAlso a.ExprY = b.ExprY AndAlso a.ExprZ = b.ExprZ AndAlso
                           a.S0 = b.S0 AndAlso a.S1 = b.S1 AndAlso a.DS = b.DS AndAlso
                           a.TipoCurva = b.TipoCurva AndAlso a.Parametri = b.Parametri Then
                            DeleteById("Curve", b.ID, tr)
                            Curve.RemoveAt(j)
                            annulla.Add(Reinserisci(Curve, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 4. SUPERFICI
                ' =========================
                i = 0
                While i < Superfici.Count
                    Dim a = Superfici(i)
                    For j = Superfici.Count - 1 To i + 1 Step -1
                        Dim b = Superfici(j)
                        ' Both the outer and the inner vertex lists must match. Each list may
                        ' match in the same or reversed order independently of the other.
                        If PuntiUguali(a.Vertici, b.Vertici) AndAlso
                           PuntiUguali(a.VerticiInt, b.VerticiInt) Then
                            DeleteById("superfici", b.ID, tr)
                            Superfici.RemoveAt(j)
                            annulla.Add(Reinserisci(Superfici, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 5. CERCHI
                ' =========================
                i = 0
                While i < Cerchi.Count
                    Dim a = Cerchi(i)
                    For j = Cerchi.Count - 1 To i + 1 Step -1
                        Dim b = Cerchi(j)
                        ' Circles compare the centre with tolerance. The radius and the three
                        ' angles are compared exactly, so values that differ by rounding are kept
                        ' as separate circles.
                        If PuntoUguale(a.Centro, b.Centro, 0.00001) AndAlso
                           a.Raggio = b.Raggio AndAlso
                           a.Alfa = b.Alfa AndAlso
                           a.Beta = b.Beta AndAlso
                           a.Gamma = b.Gamma Then
                            DeleteById("Cerchi", b.ID, tr)
                            Cerchi.RemoveAt(j)
                            annulla.Add(Reinserisci(Cerchi, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 6. ARCHI  
                ' =========================
                i = 0
                While i < Archi.Count
                    Dim a = Archi(i)
                    For j = Archi.Count - 1 To i + 1 Step -1
                        Dim b = Archi(j)
                        ' Arcs first need the same centre, then the same endpoints in either
                        ' direction.
                        If PuntoUguale(a.Centro, b.Centro, 0.00001) Then
                            If (PuntoUguale(a.PuntoInizio, b.PuntoInizio, 0.00001) AndAlso PuntoUguale(a.PuntoFine, b.PuntoFine, 0.00001)) OrElse
                               (PuntoUguale(a.PuntoInizio, b.PuntoFine, 0.00001) AndAlso PuntoUguale(a.PuntoFine, b.PuntoInizio, 0.00001)) Then
                                DeleteById("Archi", b.ID, tr)
                                Archi.RemoveAt(j)
                                annulla.Add(Reinserisci(Archi, j, b))
                                nRemoved += 1
                            End If
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 7. TESTI
                ' =========================
                i = 0
                While i < Testi.Count
                    Dim a = Testi(i)
                    For j = Testi.Count - 1 To i + 1 Step -1
                        Dim b = Testi(j)
                        ' Texts must match in position, content, the three angles, nCarRiga and
                        ' Interlinea.
                        If PuntoUguale(a.Posizione, b.Posizione, 0.00001) AndAlso
                        a.Contenuto = b.Contenuto AndAlso
                        a.Alfa = b.Alfa AndAlso
                        a.Beta = b.Beta AndAlso
                        a.Gamma = b.Gamma AndAlso
                        a.nCarRiga = b.nCarRiga AndAlso
                        a.Interlinea = b.Interlinea Then
                            DeleteById("Testi", b.ID, tr)
                            Testi.RemoveAt(j)
                            annulla.Add(Reinserisci(Testi, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 8. IMMAGINI
                ' =========================
                i = 0
                While i < Immagini.Count
                    Dim a = Immagini(i)
                    For j = Immagini.Count - 1 To i + 1 Step -1
                        Dim b = Immagini(j)
                        ' Images must match in position, file name, size, scale, AngTrama and the
                        ' three angles. The file name is compared as an exact string.
                        If PuntoUguale(a.Posizione, b.Posizione, 0.00001) AndAlso
                        a.NomeFile = b.NomeFile AndAlso
                        a.Larghezza = b.Larghezza AndAlso
                        a.Altezza = b.Altezza AndAlso
                        a.ScalaX = b.ScalaX AndAlso
                        a.ScalaY = b.ScalaY AndAlso
                        a.AngTrama = b.AngTrama AndAlso
                        a.Alfa = b.Alfa AndAlso
                        a.Beta = b.Beta AndAlso
                        a.Gamma = b.Gamma Then
                            DeleteById("Immagini", b.ID, tr)
                            Immagini.RemoveAt(j)
                            annulla.Add(Reinserisci(Immagini, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 9. QUOTE
                ' =========================
                i = 0
                While i < Quote.Count
                    Dim a = Quote(i)
                    For j = Quote.Count - 1 To i + 1 Step -1
                        Dim b = Quote(j)
                        ' Quote objects use the same direction-independent endpoint test as lines.
                        If (PuntoUguale(a.Punto1, b.Punto1, 0.00001) AndAlso PuntoUguale(a.Punto2, b.Punto2, 0.00001)) OrElse
                           (PuntoUguale(a.Punto1, b.Punto2, 0.00001) AndAlso PuntoUguale(a.Punto2, b.Punto1, 0.00001)) Then
                            DeleteById("Quote", b.ID, tr)
                            Quote.RemoveAt(j)
                            annulla.Add(Reinserisci(Quote, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 10. CUBI
                ' =========================
                i = 0
                While i < Cubi.Count
                    Dim a = Cubi(i)
                    For j = Cubi.Count - 1 To i + 1 Step -1
                        Dim b = Cubi(j)
                        If PuntoUguale(a.Posizione, b.Posizione, 0.00001) AndAlso
                        a.Lato = b.Lato AndAlso
                        a.Alfa = b.Alfa AndAlso
                        a.Beta = b.Beta AndAlso
                        a.Gamma = b.Gamma Then
                            DeleteById("Cubi", b.ID, tr)
                            Cubi.RemoveAt(j)
                            annulla.Add(Reinserisci(Cubi, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 11. SFERE
                ' =========================
                i = 0
                While i < Sfere.Count
                    Dim a = Sfere(i)
                    For j = Sfere.Count - 1 To i + 1 Step -1
                        Dim b = Sfere(j)
                        If PuntoUguale(a.Centro, b.Centro, 0.00001) AndAlso
                        a.Raggio = b.Raggio Then
                            DeleteById("Sfere", b.ID, tr)
                            Sfere.RemoveAt(j)
                            annulla.Add(Reinserisci(Sfere, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 12. CILINDRI
                ' =========================
                i = 0
                While i < Cilindri.Count
                    Dim a = Cilindri(i)
                    For j = Cilindri.Count - 1 To i + 1 Step -1
                        Dim b = Cilindri(j)
                        ' Cylinders need matching axis endpoints in either direction. Only then is
                        ' the radius checked, exactly.
                        If (PuntoUguale(a.Punto1, b.Punto1, 0.00001) AndAlso PuntoUguale(a.Punto2, b.Punto2, 0.00001)) OrElse
                           (PuntoUguale(a.Punto1, b.Punto2, 0.00001) AndAlso PuntoUguale(a.Punto2, b.Punto1, 0.00001)) Then
                            If a.Raggio = b.Raggio Then
                                DeleteById("Cilindri", b.ID, tr)
                                Cilindri.RemoveAt(j)
                                annulla.Add(Reinserisci(Cilindri, j, b))
                                nRemoved += 1
                            End If
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 13. PIRAMIDI
                ' =========================
                i = 0
                While i < Piramidi.Count
                    Dim a = Piramidi(i)
                    For j = Piramidi.Count - 1 To i + 1 Step -1
                        Dim b = Piramidi(j)
                        ' Pyramids compare the base centre and apex with tolerance, and the base
                        ' side and angle exactly.
                        If PuntoUguale(a.CentroBase, b.CentroBase, 0.00001) AndAlso
                        PuntoUguale(a.Vertice, b.Vertice, 0.00001) AndAlso
                        a.BaseLato = b.BaseLato AndAlso
                        a.Angolo = b.Angolo Then
                            DeleteById("Piramidi", b.ID, tr)
                            Piramidi.RemoveAt(j)
                            annulla.Add(Reinserisci(Piramidi, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 14. CONI
                ' =========================
                i = 0
                While i < Coni.Count
                    Dim a = Coni(i)
                    For j = Coni.Count - 1 To i + 1 Step -1
                        Dim b = Coni(j)
                        ' Cones need the base centre, apex and radius to match.
                        If PuntoUguale(a.CentroBase, b.CentroBase, 0.00001) AndAlso
                        PuntoUguale(a.Vertice, b.Vertice, 0.00001) AndAlso
                        a.Raggio = b.Raggio Then
                            DeleteById("Coni", b.ID, tr)
                            Coni.RemoveAt(j)
                            annulla.Add(Reinserisci(Coni, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 15. PARALLELEPIPEDI
                ' =========================
                i = 0
                While i < Parallelepipedi.Count
                    Dim a = Parallelepipedi(i)
                    For j = Parallelepipedi.Count - 1 To i + 1 Step -1
                        Dim b = Parallelepipedi(j)
                        ' Boxes must match in position, the three dimensions and the three angles.
                        If PuntoUguale(a.Posizione, b.Posizione, 0.00001) AndAlso
                        a.Lunghezza = b.Lunghezza AndAlso
                        a.Larghezza = b.Larghezza AndAlso
                        a.Altezza = b.Altezza AndAlso
                        a.Alfa = b.Alfa AndAlso
                        a.Beta = b.Beta AndAlso
                        a.Gamma = b.Gamma Then
                            DeleteById("Parallelepipedi", b.ID, tr)
                            Parallelepipedi.RemoveAt(j)
                            annulla.Add(Reinserisci(Parallelepipedi, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 16. POLIEDRI
                ' =========================
                i = 0
                While i < Poliedri.Count
                    Dim a = Poliedri(i)
                    For j = Poliedri.Count - 1 To i + 1 Step -1
                        Dim b = Poliedri(j)

                        ' Polyhedra compare vertices with the point-list overload and faces with
                        ' the Integer() overload, and the three angles exactly.
                        If PuntiUguali(a.Vertici, b.Vertici) AndAlso
                           PuntiUguali(a.Facce, b.Facce) AndAlso
                           a.Alfa = b.Alfa AndAlso
                           a.Beta = b.Beta AndAlso
                           a.Gamma = b.Gamma Then
                            DeleteById("Poliedri", b.ID, tr)
                            Poliedri.RemoveAt(j)
                            annulla.Add(Reinserisci(Poliedri, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' =========================
                ' 17. OGGETTI COMPOSTI
                ' =========================
                i = 0
                While i < OggettiComposti.Count
                    Dim a = OggettiComposti(i)
                    For j = OggettiComposti.Count - 1 To i + 1 Step -1
                        Dim b = OggettiComposti(j)
                        ' Composite objects need the same centre and angles, and child lists that
                        ' FigliUguali pairs one-to-one in any order.
                        If PuntoUguale(a.Centro, b.Centro, 0.00001) AndAlso
                       FigliUguali(a.Figli, b.Figli) AndAlso
                       a.Alfa = b.Alfa AndAlso
                       a.Beta = b.Beta AndAlso
                       a.Gamma = b.Gamma Then
                            DeleteById("OggettiComposti", b.ID, tr)
                            OggettiComposti.RemoveAt(j)
                            annulla.Add(Reinserisci(OggettiComposti, j, b))
                            nRemoved += 1
                        End If
                    Next
                    i += 1
                End While
                ' The commit happens only after all seventeen passes have succeeded. Until then,
                ' the in-memory lists are already changed while the database is not.
                tr.Commit()
            Catch ex As Exception
                ' A failure rolls back the store, puts the removed items back in the in-memory lists
                ' and shows a message box. The exception is not rethrown, and the function returns 0.
                tr.Rollback()
                ' The undo actions are replayed last-first so that each Insert sees the list
                ' exactly as it was after the removal before it. For example, [A,B,A1,A2] loses A2
                ' at 3, then A1 at 2. Replaying inserts A1 at 2, giving [A,B,A1], then A2 at 3,
                ' giving back [A,B,A1,A2].
                For k = annulla.Count - 1 To 0 Step -1
                    annulla(k)()
                Next
                nRemoved = 0
                MsgBox("Errore: " & ex.Message, vbCritical, "Clean Database")
            End Try
        End Using
        Return nRemoved
    End Function

    ''' <summary>
    ''' Deletes one row by ID inside the given transaction, so a later Rollback restores it. The
    ''' table name is put into the SQL text, and the id is bound as a parameter.
    ''' </summary>
    Private Sub DeleteById(tableName As String, id As Integer, tr As SQLiteTransaction)
        Using cmd As New SQLiteCommand(
        $"DELETE FROM {tableName} WHERE ID=@id;", cnn, tr)
            cmd.Parameters.AddWithValue("@id", id)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Returns an action that puts item back at position pos of lista.
    ''' </summary>
    Private Function Reinserisci(Of T)(lista As IList(Of T), pos As Integer, item As T) As Action
        ' The lambda captures lista, pos and item, so nothing happens until it is called. Calling
        ' it more than once would insert the item again.
        Return Sub() lista.Insert(pos, item)
    End Function
    ''' <summary>
    ''' Two points are equal when each axis differs by at most eps, which is a box test rather than
    ''' a distance test. For example, (0,0,0) and (0.000005,0,0) match, but (0,0,0) and
    ''' (0.00002,0,0) do not.
    ''' </summary>
    Private Function PuntoUguale(p As Point3D, q As Point3D, Optional eps As Double = 0.00001) As Boolean
        Return Math.Abs(p.X - q.X) <= eps AndAlso
           Math.Abs(p.Y - q.Y) <= eps AndAlso
           Math.Abs(p.Z - q.Z) <= eps
    End Function
    ''' <summary>
    ''' Returns False when either list is null, even if both are. Two empty lists return True,
    ''' because the forward loop runs zero times.
    ''' </summary>
    Private Function PuntiUguali(a As List(Of Point3D), b As List(Of Point3D)) As Boolean
        If a Is Nothing OrElse b Is Nothing Then Return False
        If a.Count <> b.Count Then Return False

        ' stesso ordine (massima velocità e stabilità)
        Dim same As Boolean = True
        ' The forward pass compares a(i) with b(i) and uses the default tolerance of PuntoUguale.
        For i = 0 To a.Count - 1
            If Not PuntoUguale(a(i), b(i)) Then
                same = False
                Exit For
            End If
        Next
        ' stesso ordine
        If same Then Return True
        ' ordine inverso (caso polilinee dove è ininfluente il verso)
        same = True
        ' The reverse pass pairs a(i) with b from the end. For example, [P1,P2,P3] matches
        ' [P3,P2,P1], but a rotation such as [P2,P3,P1] matches in neither pass.
        For i = 0 To a.Count - 1
            If Not PuntoUguale(a(i), b(b.Count - 1 - i)) Then
                same = False
                Exit For
            End If
        Next
        Return same
    End Function
    ''' <summary>
    ''' Compares face lists, where each face is an array of vertex indices. It has the same null,
    ''' count and empty rules as the point overload.
    ''' </summary>
    Private Function PuntiUguali(a As List(Of Integer()), b As List(Of Integer())) As Boolean
        If a Is Nothing OrElse b Is Nothing Then Return False
        If a.Count <> b.Count Then Return False

        Dim n As Integer = a.Count
        Dim same As Boolean

        ' stesso ordine
        same = True
        ' Two faces match only with the same length and identical indices at every position. A
        ' null face on either side makes the lists unequal.
        For i = 0 To n - 1
            Dim fa = a(i)
            Dim fb = b(i)

            If fa Is Nothing OrElse fb Is Nothing OrElse fa.Length <> fb.Length Then
                same = False
                Exit For
            End If

            For j = 0 To fa.Length - 1
                If fa(j) <> fb(j) Then
                    same = False
                    Exit For
                End If
            Next
            If Not same Then Exit For
        Next
        If same Then Return True

        ' ordine inverso
        same = True
        ' Only the order of the faces is reversed, not the indices inside each face. For example,
        ' [[0,1,2],[2,3,0]] matches [[2,3,0],[0,1,2]], but not [[2,1,0],[0,3,2]].
        For i = 0 To n - 1
            Dim fa = a(i)
            Dim fb = b(n - 1 - i)

            If fa Is Nothing OrElse fb Is Nothing OrElse fa.Length <> fb.Length Then
                same = False
                Exit For
            End If

            For j = 0 To fa.Length - 1
                If fa(j) <> fb(j) Then
                    same = False
                    Exit For
                End If
            Next
            If Not same Then Exit For
        Next

        Return same
    End Function


    ''' <summary>
    ''' Matches the children as a multiset. Each child of a must pair with a distinct, still unused
    ''' child of b according to FiglioUguale, and order is ignored.
    ''' </summary>
    Private Function FigliUguali(a As List(Of IOggettoDraw), b As List(Of IOggettoDraw)) As Boolean
        If a Is Nothing OrElse b Is Nothing Then Return False
        If a.Count <> b.Count Then Return False

        ' copia lista B per gestire multiset
        Dim remaining As New List(Of IOggettoDraw)(b)
        ' Each match is removed from remaining, so duplicates must appear the same number of
        ' times. For example, a=[X,X,Y] against b=[X,Y,Y] fails: the second X finds only [Y,Y]
        ' left.
        For Each elemA In a
            Dim matchIndex = -1
            For i = 0 To remaining.Count - 1
                If FiglioUguale(elemA, remaining(i)) Then
                    matchIndex = i
                    Exit For
                End If
            Next

            ' The first child of a that has no partner ends the comparison at once.
            If matchIndex = -1 Then
                ' non trovato match → graph non identici
                Return False
            End If
            ' rimuove l'elemento abbinato
            remaining.RemoveAt(matchIndex)
        Next
        ' se restano elementi → cardinalità diversa
        Return remaining.Count = 0
    End Function


End Module
