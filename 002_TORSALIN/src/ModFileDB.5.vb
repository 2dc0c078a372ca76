' Writes, updates, deletes and hides drawing objects in the SQLite database through the shared
' connection cnn. Each IOggettoDraw is routed by its runtime type to a per-type routine such as
' DB_AggiungiLinea or DB_EliminaCubo. The add path either inserts a new row or, when given a
' forced ID, first checks that ID in the type's table and updates the existing row instead. A
' composite object's children are written after it, with their parent ID taken from it. The batch
' routines for copying, modifying, deleting and hiding selections each run the whole batch in one
' transaction. They commit only when every step succeeds, and otherwise roll back and rethrow.
Imports System.Data.SQLite
Imports System.Drawing
Imports TORSALIN.ModD3d25
Partial Public Module ModFileDB

#Region "Aggiunta oggetto"

    ''' <summary>
    ''' Opens its own transaction on cnn for a single add. Callers already inside a transaction use
    ''' the overload that takes trans. On any exception, every write made by the call is rolled back
    ''' and the exception is rethrown, including the writes for composite children.
    ''' </summary>
    Public Sub DB_AggiungiOggetto(Ogg As IOggettoDraw, Optional forceID As Integer = -1)
        ' A Nothing object returns here, before any transaction is opened.
        If Ogg Is Nothing Then Return
        Using trans = cnn.BeginTransaction()
            Try
                ' The overload below does all the work inside trans. The commit runs only when
                ' that call returns normally, including every recursive child write.
                DB_AggiungiOggetto(Ogg, trans, forceID)
                trans.Commit()
            Catch
                ' Rollback undoes the partial writes. The bare Throw then passes the original
                ' exception, with its stack trace, on to the caller.
                trans.Rollback()
                Throw
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Core dispatcher. Select Case True takes the first Case whose TypeOf test is true, so the
    ''' order of the cases decides which routine handles an object matching more than one listed
    ''' type. When forceID is 0 or more it upserts: an existing row with that ID is updated,
    ''' otherwise the ID is passed to the insert routine. A negative forceID always inserts with -1.
    ''' Nothing is committed here; trans belongs to the caller.
    ''' </summary>
    Public Sub DB_AggiungiOggetto(Ogg As IOggettoDraw, trans As SQLiteTransaction, Optional forceID As Integer = -1)
        ' This check is needed because every TypeOf test is False for Nothing. Without it, a
        ' Nothing object would reach Case Else, which calls GetType on it.
        If Ogg Is Nothing Then Return
        Select Case True
            Case TypeOf Ogg Is Linea
                Dim l As Linea = DirectCast(Ogg, Linea)
                ' Zero counts as a forced ID here, while the composite-child loop below forces
                ' only IDs above zero. Example: forceID 7 with an existing Linee row 7 sets l.ID
                ' to 7 and updates it. With no such row, it inserts passing 7. forceID -1 skips
                ' the lookup and inserts passing -1.
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Linee WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        ' Enlisting the lookup in trans lets it see rows written earlier in the
                        ' same transaction, such as an object inserted by an earlier step of the
                        ' same batch.
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        ' ExecuteScalar returns Nothing when the query yields no row. A hit
                        ' returns the boxed 1, so the IsNot Nothing test is enough.
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            ' The object's ID is overwritten with the forced one before the update
                            ' routine receives it, whatever ID the object carried before.
                            l.ID = forceID
                            DB_ModificaLinea(l, trans)
                        Else
                            DB_AggiungiLinea(l, forceID, trans)
                        End If
                    End Using
                Else
                    ' Negative forceID means a plain insert; -1 is passed through unchanged.
                    DB_AggiungiLinea(l, -1, trans)
                End If

            ' Every case from here to Poliedro repeats the Linea pattern against its own table:
            ' Polilinee, Curve, Superfici, Archi, Cerchi, Testi, Immagini, Quote, Sfere, Cubi,
            ' Cilindri, Piramidi, Parallelepipedi, Coni and Poliedri. Adding a type means keeping
            ' its table name, update routine and insert routine in step.
            Case TypeOf Ogg Is Polilinea
                Dim p As Polilinea = DirectCast(Ogg, Polilinea)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Polilinee WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            p.ID = forceID
                            DB_ModificaPolilinea(p, trans)
                        Else
                            DB_AggiungiPolilinea(p, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiPolilinea(p, -1, trans)
                End If

            Case TypeOf Ogg Is Curva
                Dim c As Curva = DirectCast(Ogg, Curva)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Curve WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            c.ID = forceID
                            DB_ModificaCurva(c, trans)
                        Else
                            DB_AggiungiCurva(c, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiCurva(c, -1, trans)
                End If

            Case TypeOf Ogg Is Superficie
                Dim s As Superficie = DirectCast(Ogg, Superficie)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Superfici WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            s.ID = forceID
                            DB_ModificaSuperficie(s, trans)
                        Else
                            DB_AggiungiSuperficie(s, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiSuperficie(s, -1, trans)
                End If

            ' Arco is tested before Cerchio here, while DB_ModificaOggetto and both delete
            ' routines test Cerchio first. The order matters only if one of these types derives
            ' from the other.
            Case TypeOf Ogg Is Arco
                Dim a As Arco = DirectCast(Ogg, Arco)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Archi WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            a.ID = forceID
                            DB_ModificaArco(a, trans)
                        Else
                            DB_AggiungiArco(a, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiArco(a, -1, trans)
                End If

            Case TypeOf Ogg Is Cerchio
                Dim ch As Cerchio = DirectCast(Ogg, Cerchio)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Cerchi WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            ch.ID = forceID
                            DB_ModificaCerchio(ch, trans)
                        Else
                            DB_AggiungiCerchio(ch, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiCerchio(ch, -1, trans)
                End If

            Case TypeOf Ogg Is Testo
                Dim t As Testo = DirectCast(Ogg, Testo)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Testi WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            t.ID = forceID
                            DB_ModificaTesto(t, trans)
                        Else
                            DB_AggiungiTesto(t, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiTesto(t, -1, trans)
                End If

            Case TypeOf Ogg Is Immagine
                Dim i As Immagine = DirectCast(Ogg, Immagine)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Immagini WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            i.ID = forceID
                            DB_ModificaImmagine(i, trans)
                        Else
                            DB_AggiungiImmagine(i, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiImmagine(i, -1, trans)
                End If

            Case TypeOf Ogg Is Quota
                Dim q As Quota = DirectCast(Ogg, Quota)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Quote WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            q.ID = forceID
                            DB_ModificaQuota(q, trans)
                        Else
                            DB_AggiungiQuota(q, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiQuota(q, -1, trans)
                End If

            ' Sfera precedes Cubo in this dispatcher, whereas the modify and delete dispatchers
            ' test Cubo first.
            Case TypeOf Ogg Is Sfera
                Dim s As Sfera = DirectCast(Ogg, Sfera)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Sfere WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            s.ID = forceID
                            DB_ModificaSfera(s, trans)
                        Else
                            DB_AggiungiSfera(s, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiSfera(s, -1, trans)
                End If

            Case TypeOf Ogg Is Cubo
                Dim c As Cubo = DirectCast(Ogg, Cubo)
                If forceID >= 0 Then
                    Using cmdCheck As New SQLiteCommand("SELECT 1 FROM Cubi WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        cmdCheck.Transaction = trans
                        cmdCheck.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (cmdCheck.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            c.ID = forceID
                            DB_ModificaCubo(c, trans)
                        Else
                            DB_AggiungiCubo(c, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiCubo(c, -1, trans)
                End If

            Case TypeOf Ogg Is Cilindro
                Dim cil As Cilindro = DirectCast(Ogg, Cilindro)
                If forceID >= 0 Then
                    Using checkCmd As New SQLiteCommand("SELECT 1 FROM Cilindri WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        checkCmd.Transaction = trans
                        checkCmd.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (checkCmd.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            cil.ID = forceID
                            DB_ModificaCilindro(cil, trans)
                        Else
                            DB_AggiungiCilindro(cil, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiCilindro(cil, -1, trans)
                End If

            Case TypeOf Ogg Is Piramide
                Dim pir As Piramide = DirectCast(Ogg, Piramide)
                If forceID >= 0 Then
                    Using checkCmd As New SQLiteCommand("SELECT 1 FROM Piramidi WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        checkCmd.Transaction = trans
                        checkCmd.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (checkCmd.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            pir.ID = forceID
                            DB_ModificaPiramide(pir, trans)
                        Else
                            DB_AggiungiPiramide(pir, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiPiramide(pir, -1, trans)
                End If

            Case TypeOf Ogg Is Parallelepipedo
                Dim p As Parallelepipedo = DirectCast(Ogg, Parallelepipedo)
                If forceID >= 0 Then
                    Using checkCmd As New SQLiteCommand("SELECT 1 FROM Parallelepipedi WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        checkCmd.Transaction = trans
                        checkCmd.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (checkCmd.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            p.ID = forceID
                            DB_ModificaParallelepipedo(p, trans)
                        Else
                            DB_AggiungiParallelepipedo(p, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiParallelepipedo(p, -1, trans)
                End If

            Case TypeOf Ogg Is Cono
                Dim c As Cono = DirectCast(Ogg, Cono)
                If forceID >= 0 Then
                    Using checkCmd As New SQLiteCommand("SELECT 1 FROM Coni WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        checkCmd.Transaction = trans
                        checkCmd.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (checkCmd.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            c.ID = forceID
                            DB_ModificaCono(c, trans)
                        Else
                            DB_AggiungiCono(c, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiCono(c, -1, trans)
                End If
            ' A composite's children can be of any type handled in this Select, including further
            ' composites.
            Case TypeOf Ogg Is Poliedro
                Dim p As Poliedro = DirectCast(Ogg, Poliedro)
                If forceID >= 0 Then
                    Using checkCmd As New SQLiteCommand("SELECT 1 FROM Poliedri WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        checkCmd.Transaction = trans
                        checkCmd.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (checkCmd.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            p.ID = forceID
                            DB_ModificaPoliedro(p, trans)
                        Else
                            DB_AggiungiPoliedro(p, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiPoliedro(p, -1, trans)
                End If
            ' A composite is written in two steps. The parent row comes first, then each child
            ' goes through this same dispatcher and transaction, so nested composites recurse to
            ' any depth.
            Case TypeOf Ogg Is OggettoComposto
                Dim o As OggettoComposto = DirectCast(Ogg, OggettoComposto)
                If forceID >= 0 Then
                    Using checkCmd As New SQLiteCommand("SELECT 1 FROM OggettiComposti WHERE ID=@id LIMIT 1", ModFileDB.cnn)
                        checkCmd.Transaction = trans
                        checkCmd.Parameters.AddWithValue("@id", forceID)
                        Dim exists As Boolean = (checkCmd.ExecuteScalar() IsNot Nothing)
                        If exists Then
                            o.ID = forceID
                            DB_ModificaOggettoComposto(o, trans)
                        Else
                            DB_AggiungiOggettoComposto(o, forceID, trans)
                        End If
                    End Using
                Else
                    DB_AggiungiOggettoComposto(o, forceID, trans)
                End If

                ' Children are handled only after the parent write, so IdOggettoPadre takes o.ID
                ' as it stands after that write. A Nothing Figli list or a Nothing child is
                ' skipped.
                If o.Figli IsNot Nothing Then
                    For Each Figlio In o.Figli
                        If Figlio IsNot Nothing Then
                            Figlio.IdOggettoPadre = o.ID
                            ' A child with an ID above zero keeps it as a forced ID: its row is
                            ' updated if present, otherwise it is inserted with that ID. A child
                            ' with ID 0 or less is inserted fresh. Example: child ID 12 is passed
                            ' with forceID 12, and child ID 0 with -1.
                            If Figlio.ID > 0 Then
                                DB_AggiungiOggetto(Figlio, trans, Figlio.ID)
                            Else
                                DB_AggiungiOggetto(Figlio, trans, -1)
                            End If
                        End If
                    Next
                End If

            Case Else
                ' Any type not listed above ends up here. Inside the one-argument overload or
                ' DB_CopiaOggettiSelezionati, this exception rolls back everything written so far
                ' in that transaction.
                Throw New NotSupportedException("DB_AggiungiOggetto: tipo non gestito: " & Ogg.GetType().Name)

        End Select
    End Sub

#End Region

#Region "ModificaOggetto"
    ''' <summary>
    ''' Routes an existing object to its type's update routine and passes trans through unchanged,
    ''' which is Nothing when omitted. Unlike the add dispatcher, it has no Case Else and no null
    ''' check. An unlisted type or a Nothing object matches no case, so nothing is written and no
    ''' error is raised.
    ''' </summary>
    Public Sub DB_ModificaOggetto(ogg As IOggettoDraw, Optional trans As SQLiteTransaction = Nothing)
        Select Case True
            Case TypeOf ogg Is Linea
                DB_ModificaLinea(DirectCast(ogg, Linea), trans)

            Case TypeOf ogg Is Polilinea
                DB_ModificaPolilinea(DirectCast(ogg, Polilinea), trans)

            Case TypeOf ogg Is Curva
                DB_ModificaCurva(DirectCast(ogg, Curva), trans)

            Case TypeOf ogg Is Superficie
                DB_ModificaSuperficie(DirectCast(ogg, Superficie), trans)

            Case TypeOf ogg Is Cerchio
                DB_ModificaCerchio(DirectCast(ogg, Cerchio), trans)

            Case TypeOf ogg Is Arco
                DB_ModificaArco(DirectCast(ogg, Arco), trans)

            Case TypeOf ogg Is Testo
                DB_ModificaTesto(DirectCast(ogg, Testo), trans)

            Case TypeOf ogg Is Immagine
                DB_ModificaImmagine(DirectCast(ogg, Immagine), trans)

            Case TypeOf ogg Is Quota
                DB_ModificaQuota(DirectCast(ogg, Quota), trans)

            Case TypeOf ogg Is Cubo
                DB_ModificaCubo(DirectCast(ogg, Cubo), trans)

            Case TypeOf ogg Is Sfera
                DB_ModificaSfera(DirectCast(ogg, Sfera), trans)

            Case TypeOf ogg Is Cilindro
                DB_ModificaCilindro(DirectCast(ogg, Cilindro), trans)

            Case TypeOf ogg Is Piramide
                DB_ModificaPiramide(DirectCast(ogg, Piramide), trans)

            Case TypeOf ogg Is Parallelepipedo
                DB_ModificaParallelepipedo(DirectCast(ogg, Parallelepipedo), trans)

            Case TypeOf ogg Is Cono
                DB_ModificaCono(DirectCast(ogg, Cono), trans)

            Case TypeOf ogg Is Poliedro
                DB_ModificaPoliedro(DirectCast(ogg, Poliedro), trans)

            Case TypeOf ogg Is OggettoComposto
                ' A composite updates its own row first, then each child through this dispatcher
                ' with the same trans, recursing into nested composites. Unlike the add path, no
                ' IdOggettoPadre is assigned to the children here.
                Dim oc = DirectCast(ogg, OggettoComposto)
                DB_ModificaOggettoComposto(oc, trans)
                If oc.Figli IsNot Nothing AndAlso oc.Figli.Count > 0 Then
                    For Each subObj In oc.Figli
                        ' A Nothing entry in Figli reaches this call, matches no case and is
                        ' passed over without error.
                        DB_ModificaOggetto(subObj, trans)
                    Next
                End If

        End Select
    End Sub

#End Region

#Region "SpostaOggettoAvanti/Indietro"

#End Region 'SpostaOggettoAvanti/Indietro

#Region "EliminaOggetto"
    ''' <summary>
    ''' Deletes an object by passing only its ID, together with trans, to its type's delete routine;
    ''' trans is Nothing when omitted. A Nothing object returns early, and an unlisted type matches
    ''' no case and is ignored.
    ''' </summary>
    Public Sub DB_EliminaOggetto(obj As IOggettoDraw, Optional trans As SQLiteTransaction = Nothing)
        If obj Is Nothing Then Return
        Select Case True
            Case TypeOf obj Is Linea
                DB_EliminaLinea(DirectCast(obj, Linea).ID, trans)

            Case TypeOf obj Is Polilinea
                DB_EliminaPolilinea(DirectCast(obj, Polilinea).ID, trans)

            Case TypeOf obj Is Curva
                DB_EliminaCurva(DirectCast(obj, Curva).ID, trans)

            Case TypeOf obj Is Superficie
                DB_EliminaSuperficie(DirectCast(obj, Superficie).ID, trans)

            Case TypeOf obj Is Cerchio
                DB_EliminaCerchio(DirectCast(obj, Cerchio).ID, trans)

            Case TypeOf obj Is Arco
                DB_EliminaArco(DirectCast(obj, Arco).ID, trans)

            Case TypeOf obj Is Testo
                DB_EliminaTesto(DirectCast(obj, Testo).ID, trans)

            Case TypeOf obj Is Immagine
                DB_EliminaImmagine(DirectCast(obj, Immagine).ID, trans)

            Case TypeOf obj Is Quota
                DB_EliminaQuota(DirectCast(obj, Quota).ID, trans)

            Case TypeOf obj Is Cubo
                DB_EliminaCubo(DirectCast(obj, Cubo).ID, trans)
            Case TypeOf obj Is Sfera
                DB_EliminaSfera(DirectCast(obj, Sfera).ID, trans)
            Case TypeOf obj Is Cilindro
                DB_EliminaCilindro(DirectCast(obj, Cilindro).ID, trans)
            Case TypeOf obj Is Piramide
                DB_EliminaPiramide(DirectCast(obj, Piramide).ID, trans)
            Case TypeOf obj Is Parallelepipedo
                DB_EliminaParallelepipedo(DirectCast(obj, Parallelepipedo).ID, trans)
            Case TypeOf obj Is Cono
                DB_EliminaCono(DirectCast(obj, Cono).ID, trans)
            Case TypeOf obj Is Poliedro
                DB_EliminaPoliedro(DirectCast(obj, Poliedro).ID, trans)
            Case TypeOf obj Is OggettoComposto
                ' The composite case reads ID through IOggettoDraw without a cast. Unlike the add
                ' and modify dispatchers, it does not visit Figli here.
                DB_EliminaOggettoComposto(obj.ID, trans)

        End Select
    End Sub

#End Region
    ''' <summary>
    ''' Writes each object as a new top-level row in one write transaction. A
    ''' Nothing entry is ignored by the callee's null check.
    ''' </summary>
    Public Sub DB_CopiaOggettiSelezionati(Oggetti As IEnumerable(Of IOggettoDraw))
        ' BeginTransaction issues BEGIN IMMEDIATE, which takes SQLite's write lock at the start, so
        ' a competing writer makes this fail before anything is written rather than midway.
        Dim trans As SQLiteTransaction = ModFileDB.cnn.BeginTransaction()
        ' Any failure, including NotSupportedException for an unhandled type, rolls back every
        ' object already written in this batch and then rethrows. The copy is therefore all or
        ' nothing.
        Try

            For Each Ogg In Oggetti
                ' forceID -1 makes each top-level object a fresh insert. Through the composite
                ' path, however, children with positive IDs still go through the forced-ID lookup,
                ' and only children with ID 0 or less are inserted fresh.
                DB_AggiungiOggetto(Ogg, trans, -1)
            Next
            ' Reached only after every object in Oggetti, and all of their children, has been
            ' written.
            trans.Commit()
        Catch ex As Exception
            trans.Rollback()
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Updates a batch of objects in one transaction opened with a literal BEGIN IMMEDIATE
    ''' statement rather than a SQLiteTransaction object, so Nothing is passed as trans to the
    ''' per-type routines. SQLite scopes a transaction to its connection, so statements those
    ''' routines run on cnn before COMMIT belong to it.
    ''' </summary>
    Public Sub DB_ModificaOggettiSelezionati(Oggetti As IEnumerable(Of IOggettoDraw))
        ' The BEGIN runs outside the Try. If it fails, no transaction exists, and the error
        ' propagates without a ROLLBACK being attempted against nothing.
        Using cmdBegin As New SQLiteCommand("BEGIN IMMEDIATE", ModFileDB.cnn)
            cmdBegin.ExecuteNonQuery()
        End Using
        Try

            For Each Ogg In Oggetti
                ' Nothing entries are skipped here; DB_ModificaOggetto would also ignore them,
                ' since no case matches.
                If Ogg Is Nothing Then Continue For
                DB_ModificaOggetto(Ogg, Nothing)
            Next
            ' COMMIT sits inside the Try, so a failing commit also reaches the ROLLBACK below.
            Using cmdCommit As New SQLiteCommand("COMMIT", ModFileDB.cnn)
                cmdCommit.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            ' ROLLBACK undoes every update since BEGIN IMMEDIATE, and then the original exception
            ' is rethrown. If the ROLLBACK itself throws, that new exception propagates in place
            ' of the original.
            Using cmdRollback As New SQLiteCommand("ROLLBACK", ModFileDB.cnn)
                cmdRollback.ExecuteNonQuery()
            End Using
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Deletes every currently selected object in one transaction, with the same literal BEGIN
    ''' IMMEDIATE, COMMIT and ROLLBACK handling as DB_ModificaOggettiSelezionati. The type dispatch
    ''' duplicates DB_EliminaOggetto, so a new type has to be added in both places. Unlisted types
    ''' and Nothing entries match no case and are skipped.
    ''' </summary>
    Public Sub DB_CancellaOggettiSelezionati()
        Using cmdBegin As New SQLiteCommand("BEGIN IMMEDIATE", ModFileDB.cnn)
            cmdBegin.ExecuteNonQuery()
        End Using
        Try

            ' ToList first takes a snapshot of OggettiSelezionati. The loop then walks a fixed
            ' list even if the selection changes while it runs.
            For Each Ogg In OggettiSelezionati.ToList()
                Select Case True
                    Case TypeOf Ogg Is Linea
                        DB_EliminaLinea(DirectCast(Ogg, Linea).ID, Nothing)

                    Case TypeOf Ogg Is Polilinea
                        DB_EliminaPolilinea(DirectCast(Ogg, Polilinea).ID, Nothing)

                    Case TypeOf Ogg Is Curva
                        DB_EliminaCurva(DirectCast(Ogg, Curva).ID, Nothing)

                    Case TypeOf Ogg Is Superficie
                        DB_EliminaSuperficie(DirectCast(Ogg, Superficie).ID, Nothing)

                    Case TypeOf Ogg Is Cerchio
                        DB_EliminaCerchio(DirectCast(Ogg, Cerchio).ID, Nothing)

                    Case TypeOf Ogg Is Arco
                        DB_EliminaArco(DirectCast(Ogg, Arco).ID, Nothing)

                    Case TypeOf Ogg Is Testo
                        DB_EliminaTesto(DirectCast(Ogg, Testo).ID, Nothing)

                    Case TypeOf Ogg Is Immagine
                        DB_EliminaImmagine(DirectCast(Ogg, Immagine).ID, Nothing)

                    Case TypeOf Ogg Is Quota
                        DB_EliminaQuota(DirectCast(Ogg, Quota).ID, Nothing)

                    Case TypeOf Ogg Is Cubo
                        DB_EliminaCubo(DirectCast(Ogg, Cubo).ID, Nothing)
                    Case TypeOf Ogg Is Sfera
                        DB_EliminaSfera(DirectCast(Ogg, Sfera).ID, Nothing)
                    Case TypeOf Ogg Is Cilindro
                        DB_EliminaCilindro(DirectCast(Ogg, Cilindro).ID, Nothing)
                    Case TypeOf Ogg Is Piramide
                        DB_EliminaPiramide(DirectCast(Ogg, Piramide).ID, Nothing)
                    Case TypeOf Ogg Is Parallelepipedo
                        DB_EliminaParallelepipedo(DirectCast(Ogg, Parallelepipedo).ID, Nothing)
                    Case TypeOf Ogg Is Cono
                        DB_EliminaCono(DirectCast(Ogg, Cono).ID, Nothing)
                    Case TypeOf Ogg Is Poliedro
                        DB_EliminaPoliedro(DirectCast(Ogg, Poliedro).ID, Nothing)
                    Case TypeOf Ogg Is OggettoComposto
                        ' As in DB_EliminaOggetto, only the composite's own ID is passed, and this
                        ' loop does not visit Figli.
                        DB_EliminaOggettoComposto(Ogg.ID, Nothing)
                End Select
            Next
            ' Reached only when every selected object's delete routine returned without throwing.
            Using cmdCommit As New SQLiteCommand("COMMIT", ModFileDB.cnn)
                cmdCommit.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            ' On any failure, the whole batch of deletes is undone before the exception is
            ' rethrown to the caller.
            Using cmdRollback As New SQLiteCommand("ROLLBACK", ModFileDB.cnn)
                cmdRollback.ExecuteNonQuery()
            End Using
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Hides objects by ID, taking one list per type and calling EseguiUpdateHideIn once per table
    ''' name, in a fixed order, inside one transaction opened on cnn. Each list goes straight to the
    ''' helper with the same third argument, 500. Handling of a Nothing or empty list is left to
    ''' that helper.
    ''' </summary>
    Public Sub DB_NascondiOggettiSelezionati(idsLinee As List(Of Integer),
                                  idsPolilinee As List(Of Integer),
                                  idsCurve As List(Of Integer),
                                  idsSuperfici As List(Of Integer),
                                  idsCerchi As List(Of Integer),
                                  idsArchi As List(Of Integer),
                                  idsTesti As List(Of Integer),
                                  idsImmagini As List(Of Integer),
                                  idsQuote As List(Of Integer),
                                  idsCubi As List(Of Integer),
                                  idsSfere As List(Of Integer),
                                  idsCilindri As List(Of Integer),
                                  idsPiramidi As List(Of Integer),
                                  idsConi As List(Of Integer),
                                  idsParallelepipedi As List(Of Integer),
                                  idsPoliedri As List(Of Integer),
                                  idsOggettiComposti As List(Of Integer))

        ' transic is not handed to EseguiUpdateHideIn; statements the helper runs on cnn while
        ' transic is open fall inside it. If any call throws, Commit is skipped, and disposing
        ' transic at End Using rolls back the uncommitted work.
        Using transic As SQLiteTransaction = cnn.BeginTransaction

            ' Linee
            EseguiUpdateHideIn("Linee", idsLinee, 500)
            ' Polilinee
            EseguiUpdateHideIn("Polilinee", idsPolilinee, 500)
            ' Curve
            EseguiUpdateHideIn("Curve", idsCurve, 500)
            ' Superfici
            EseguiUpdateHideIn("Superfici", idsSuperfici, 500)
            ' Cerchi
            EseguiUpdateHideIn("Cerchi", idsCerchi, 500)
            ' Archi
            EseguiUpdateHideIn("Archi", idsArchi, 500)
            ' Testi
            EseguiUpdateHideIn("Testi", idsTesti, 500)
            ' Immagini
            EseguiUpdateHideIn("Immagini", idsImmagini, 500)
            ' Quote
            EseguiUpdateHideIn("Quote", idsQuote, 500)
            ' Cubi
            EseguiUpdateHideIn("Cubi", idsCubi, 500)
            ' Sfere
            EseguiUpdateHideIn("Sfere", idsSfere, 500)
            ' Cilindri
            EseguiUpdateHideIn("Cilindri", idsCilindri, 500)
            ' Piramidi
            EseguiUpdateHideIn("Piramidi", idsPiramidi, 500)
            ' Coni
            EseguiUpdateHideIn("Coni", idsConi, 500)
            ' Parallelepipedi
            EseguiUpdateHideIn("Parallelepipedi", idsParallelepipedi, 500)
            ' Poliedri
            EseguiUpdateHideIn("Poliedri", idsPoliedri, 500)
            ' OggettiComposti
            EseguiUpdateHideIn("OggettiComposti", idsOggettiComposti, 500)

            ' Reached only when all seventeen per-table calls have returned without throwing, so
            ' the hide is applied to every table or to none.
            transic.Commit()
        End Using ' Liberazione risorsa
    End Sub


End Module
