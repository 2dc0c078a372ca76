' Persists drawing objects (curves, surfaces, circles and arcs) to SQLite tables through the
' module's shared connection cnn, and rebuilds them from those tables. Each write or read builds a
' parameterized command on cnn. When a SQLiteTransaction is passed, the command is enlisted in it,
' so callers can group several calls into one commit or rollback. Insert routines either let
' SQLite assign the row ID or write a caller-supplied forcedId, then copy the resulting ID back
' into the object; the update routines later require that ID to be positive. Surfaces span two
' tables, a header row in Superfici and one row per vertex in VerticiSuperficie keyed by
' IdSuperficie, so their save, update, read and delete routines all touch both tables.
Imports System.Data.SQLite

Partial Public Module ModFileDB


    ''' <summary>
    ''' Looks up one Curve row by ID and maps each column onto a new Curva, returning Nothing when
    ''' no row matches. Each column is converted with CInt, CSng or CStr, so a database NULL in any
    ''' of them raises an InvalidCastException instead of yielding a default value.
    ''' </summary>
    Public Function DB_LeggiCurva(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Curva
        ' Dichiara una variabile per il comando e imposta la connessione e la transazione (se presenti)
        Using cmd As New SQLiteCommand("SELECT * FROM Curve WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    Dim curva As New Curva()
                    curva.IdOggettoPadre = CInt(reader("IdOggettoPadre"))
                    curva.ZOrder = CInt(reader("ZOrder"))

                    ' The anchor point is rebuilt from three separate single-precision columns,
                    ' Xa, Ya and Za.
                    curva.Ancora = New Point3D(CSng(reader("Xa")), CSng(reader("Ya")), CSng(reader("Za")))

                    ' The ColoreLinea column is decoded into ColoreRifObj, the same
                    ' column-to-property pairing surfaces use, while circles and arcs keep
                    ' ColoreRifObj in ColoreRiempimento instead.
                    curva.ColoreRifObj = ModD3d25.StringToColor(CStr(reader("ColoreLinea")))
                    curva.SpessoreLinea = CSng(reader("SpessoreLinea"))
                    curva.TipoLinea = CStr(reader("TipoLinea"))
                    ' Hide is stored as an integer; any nonzero value reads back as True, matching
                    ' the 1/0 the writers store.
                    curva.Hide = CInt(reader("Hide")) <> 0
                    curva.TipoCurva = CStr(reader("TipoCurva"))
                    ' The three expression strings and the S0, S1 and DS numbers are copied
                    ' exactly as stored; nothing here evaluates or checks them.
                    curva.ExprX = CStr(reader("ExprX"))
                    curva.ExprY = CStr(reader("ExprY"))
                    curva.ExprZ = CStr(reader("ExprZ"))
                    curva.S0 = CSng(reader("S0"))
                    curva.S1 = CSng(reader("S1"))
                    curva.DS = CSng(reader("DS"))
                    curva.Parametri = CStr(reader("Parametri"))
                    ' ID is taken from the row itself, which equals the requested ID because of
                    ' the WHERE clause.
                    curva.ID = CInt(reader("ID"))

                    Return curva
                End If
            End Using
        End Using
        ' Reached only when reader.Read() found no matching row.
        Return Nothing
    End Function


    ''' <summary>
    ''' Inserts one Superficie header row and then its vertex rows, writing the resulting ID back
    ''' into superficie.ID. A forcedId of 0 or more is written into the ID column, while the default
    ''' -1 lets SQLite choose the rowid. Pass trans so the header and all vertex inserts commit or
    ''' roll back together.
    ''' </summary>
    Public Sub DB_AggiungiSuperficie(superficie As Superficie, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If superficie Is Nothing Then Throw New ArgumentNullException(NameOf(superficie))
        ' At least two outer vertices are required; a null list, an empty list or a single point
        ' stops the save before any row is written.
        If superficie.Vertici Is Nothing OrElse superficie.Vertici.Count < 2 Then
            Throw New InvalidOperationException("Impossibile salvare una superficie con meno di 2 vertici.")
        End If
        ' A missing inner list is replaced with an empty one on the caller's own object, so the
        ' inner-vertex loop below has something to count.
        If superficie.VerticiInt Is Nothing Then superficie.VerticiInt = New List(Of Point3D)()

        ' Any negative forcedId, including the default -1, selects the auto-ID statement; for
        ' example forcedId = 12 inserts the row with ID 12, while forcedId = -1 inserts without an
        ' ID.
        Dim idAssegnato As Boolean = (forcedId >= 0)
        ' MODIFICA: Inseriamo i dati della superficie
        Dim sqlSup As String = "INSERT INTO Superfici (IdOggettoPadre, TipoLinea, ColoreLinea, SpessoreLinea, Campitura, Immagine, ColoreRiempimento, ZOrder, Hide) VALUES (@Padre, @TipoLinea, @ColoreLinea, @SpessoreLinea, @Campitura, @Immagine, @ColoreRiempimento, @ZOrder, @Hide)"
        Dim sqlSupWithID As String = "INSERT INTO Superfici (ID, IdOggettoPadre, TipoLinea, ColoreLinea, SpessoreLinea, Campitura, Immagine, ColoreRiempimento, ZOrder, Hide) VALUES (@ID, @Padre, @TipoLinea, @ColoreLinea, @SpessoreLinea, @Campitura, @Immagine, @ColoreRiempimento, @ZOrder, @Hide)"
        ' The two statements share every other parameter, so @ID is the only difference between
        ' the two paths.
        Using cmd As New SQLiteCommand(If(idAssegnato, sqlSupWithID, sqlSup), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            If idAssegnato Then cmd.Parameters.AddWithValue("@ID", forcedId)
            cmd.Parameters.AddWithValue("@Padre", superficie.IdOggettoPadre)

            ' MODIFICA: Salviamo correttamente le stringhe e i colori
            cmd.Parameters.AddWithValue("@TipoLinea", If(superficie.TipoLinea, ""))
            ' Colours go through ColorToString and are decoded by StringToColor in
            ' DB_LeggiSuperficie; ColoreRifObj lands in the ColoreLinea column.
            cmd.Parameters.AddWithValue("@ColoreLinea", ModD3d25.ColorToString(superficie.ColoreRifObj))
            cmd.Parameters.AddWithValue("@SpessoreLinea", superficie.SpessoreLinea)
            ' Null strings become empty text because DB_LeggiSuperficie converts these columns
            ' with CStr, which fails on a database NULL.
            cmd.Parameters.AddWithValue("@Campitura", If(superficie.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(superficie.Immagine, ""))
            cmd.Parameters.AddWithValue("@ColoreRiempimento", ModD3d25.ColorToString(superficie.ColoreRiempimento))

            cmd.Parameters.AddWithValue("@ZOrder", superficie.ZOrder)
            ' Hide is stored as 1 or 0 and read back with nonzero meaning True.
            cmd.Parameters.AddWithValue("@Hide", If(superficie.Hide, 1, 0))
            cmd.ExecuteNonQuery()
        End Using
        ' The ID must be set before the vertex inserts below, because the lambda reads
        ' superficie.ID for every vertex row. LastInsertRowId is the 64-bit rowid of the insert
        ' just run on cnn, and CInt throws OverflowException if it exceeds Integer range.
        superficie.ID = If(idAssegnato, forcedId, CInt(cnn.LastInsertRowId))

        ' MODIFICA: I vertici ora sono (X, Y, Z)
        Dim sqlVertice As String = "INSERT INTO VerticiSuperficie (IdSuperficie, Indice, X, Y, Z, IsInterno) VALUES (@IdSuperficie, @Indice, @X, @Y, @Z, @IsInterno)"
        Using cmdV As New SQLiteCommand(sqlVertice, cnn)
            If trans IsNot Nothing Then cmdV.Transaction = trans
            ' One command is reused for every vertex, so Parameters.Clear drops the previous
            ' vertex's values before the six new ones are added.
            Dim insertVert = Sub(indice As Integer, p As Point3D, interno As Integer)
                                 cmdV.Parameters.Clear()
                                 cmdV.Parameters.AddWithValue("@IdSuperficie", superficie.ID)
                                 cmdV.Parameters.AddWithValue("@Indice", indice)
                                 cmdV.Parameters.AddWithValue("@X", p.X)
                                 cmdV.Parameters.AddWithValue("@Y", p.Y)
                                 cmdV.Parameters.AddWithValue("@Z", p.Z)
                                 cmdV.Parameters.AddWithValue("@IsInterno", interno)
                                 cmdV.ExecuteNonQuery()
                             End Sub
            ' Outer and inner vertices are each numbered from 0 and told apart only by IsInterno;
            ' for 3 outer and 2 inner points the rows are (Indice, IsInterno) = (0,0), (1,0),
            ' (2,0), (0,1), (1,1).
            For i = 0 To superficie.Vertici.Count - 1 : insertVert(i, superficie.Vertici(i), 0) : Next
            For i = 0 To superficie.VerticiInt.Count - 1 : insertVert(i, superficie.VerticiInt(i), 1) : Next
        End Using
    End Sub


    ''' <summary>
    ''' Rewrites an existing surface. The header row is updated in place by ID, then every vertex
    ''' row for that ID is deleted and the current lists are inserted again, so after the call the
    ''' vertex rows match the object's lists rather than being matched one by one. The same
    ''' validation as DB_AggiungiSuperficie applies, plus the ID must be positive.
    ''' </summary>
    Public Sub DB_ModificaSuperficie(superficie As Superficie, Optional trans As SQLiteTransaction = Nothing)
        If superficie Is Nothing Then Throw New ArgumentNullException(NameOf(superficie))
        ' IDs of 0 or below are rejected, so a surface inserted with forcedId = 0 cannot be
        ' updated through this routine.
        If superficie.ID <= 0 Then Throw New InvalidOperationException("DB_ModificaSuperficie: ID non valido.")
        ' Vincolo minimo: >= 2 vertici esterni
        If superficie.Vertici Is Nothing OrElse superficie.Vertici.Count < 2 Then
            Throw New InvalidOperationException("Impossibile salvare una superficie con meno di 2 vertici.")
        End If
        ' Normalised as in the insert routine, so the inner loop below can run.
        If superficie.VerticiInt Is Nothing Then superficie.VerticiInt = New List(Of Point3D)()
        ' MODIFICA: Aggiorniamo tutti i campi della superficie
        Dim sqlSup As String = "UPDATE Superfici SET IdOggettoPadre=@Padre, TipoLinea=@TipoLinea, ColoreLinea=@ColoreLinea, SpessoreLinea=@SpessoreLinea, Campitura=@Campitura, Immagine=@Immagine, ColoreRiempimento=@ColoreRiempimento, ZOrder=@ZOrder, Hide=@Hide WHERE ID=@ID"
        Using cmd As New SQLiteCommand(sqlSup, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@Padre", superficie.IdOggettoPadre)
            ' MODIFICA: Salviamo correttamente le stringhe e i colori
            cmd.Parameters.AddWithValue("@TipoLinea", If(superficie.TipoLinea, ""))
            cmd.Parameters.AddWithValue("@ColoreLinea", ModD3d25.ColorToString(superficie.ColoreRifObj))
            cmd.Parameters.AddWithValue("@SpessoreLinea", superficie.SpessoreLinea)
            cmd.Parameters.AddWithValue("@Campitura", If(superficie.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(superficie.Immagine, ""))
            cmd.Parameters.AddWithValue("@ColoreRiempimento", ModD3d25.ColorToString(superficie.ColoreRiempimento))
            cmd.Parameters.AddWithValue("@ZOrder", superficie.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(superficie.Hide, 1, 0))
            ' @ID is added last but bound by name, so its position in the parameter list does not
            ' matter.
            cmd.Parameters.AddWithValue("@ID", superficie.ID)
            cmd.ExecuteNonQuery()
        End Using

        ' Elimina e re-inserisci i vertici (come prima)
        Using cmdDel As New SQLiteCommand("DELETE FROM VerticiSuperficie WHERE IdSuperficie=@ID", cnn)
            ' Deleting before reinserting keeps old vertex rows from sitting next to the new ones
            ' under the same indices. If trans is passed, a failure during reinsertion can be
            ' rolled back to restore the old vertices.
            If trans IsNot Nothing Then cmdDel.Transaction = trans
            cmdDel.Parameters.AddWithValue("@ID", superficie.ID)
            cmdDel.ExecuteNonQuery()
        End Using
        Dim sqlVert As String = "INSERT INTO VerticiSuperficie (IdSuperficie, Indice, X, Y, Z, IsInterno) VALUES (@IdSuperficie, @Indice, @X, @Y, @Z, @IsInterno)"
        Using cmdV As New SQLiteCommand(sqlVert, cnn)
            If trans IsNot Nothing Then cmdV.Transaction = trans
            ' This is the same per-vertex lambda as in DB_AggiungiSuperficie; both must keep the
            ' same Indice/IsInterno scheme so that DB_LeggiSuperficie rebuilds the lists in order.
            Dim insertVert = Sub(indice As Integer, p As Point3D, interno As Integer)
                                 cmdV.Parameters.Clear()
                                 cmdV.Parameters.AddWithValue("@IdSuperficie", superficie.ID)
                                 cmdV.Parameters.AddWithValue("@Indice", indice)
                                 cmdV.Parameters.AddWithValue("@X", p.X)
                                 cmdV.Parameters.AddWithValue("@Y", p.Y)
                                 cmdV.Parameters.AddWithValue("@Z", p.Z)
                                 cmdV.Parameters.AddWithValue("@IsInterno", interno)
                                 cmdV.ExecuteNonQuery()
                             End Sub
            For i = 0 To superficie.Vertici.Count - 1 : insertVert(i, superficie.Vertici(i), 0) : Next
            For i = 0 To superficie.VerticiInt.Count - 1 : insertVert(i, superficie.VerticiInt(i), 1) : Next
        End Using
    End Sub


    ''' <summary>
    ''' Removes a surface's vertex rows before its header row; pass trans so both deletes commit or
    ''' roll back as one. An ID with no rows deletes nothing and raises no error.
    ''' </summary>
    Public Sub DB_EliminaSuperficie(IDsuperficie As Integer, Optional trans As SQLiteTransaction = Nothing)
        Using cmd As New SQLiteCommand("DELETE FROM VerticiSuperficie WHERE IdSuperficie=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", IDsuperficie)
            cmd.ExecuteNonQuery()
        End Using
        Using cmd As New SQLiteCommand("DELETE FROM Superfici WHERE ID=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", IDsuperficie)
            cmd.ExecuteNonQuery()
        End Using
    End Sub


    ''' <summary>
    ''' Reads a surface header and then its vertices, returning Nothing when no Superfici row has
    ''' the ID. Both vertex lists start empty, so a surface with no vertex rows comes back with two
    ''' empty lists rather than Nothing.
    ''' </summary>
    Public Function DB_LeggiSuperficie(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Superficie
        Dim s As New Superficie() With {.Vertici = New List(Of Point3D)(), .VerticiInt = New List(Of Point3D)()}
        Using cmdS As New SQLiteCommand("SELECT * FROM Superfici WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmdS.Transaction = trans
            cmdS.Parameters.AddWithValue("@ID", ID)
            Using readerS As SQLiteDataReader = cmdS.ExecuteReader()
                If readerS.Read() Then
                    ' Columns are converted with CInt, CSng and CStr; the writers store empty text
                    ' instead of NULL so that these conversions succeed on rows they wrote.
                    s.ID = CInt(readerS("ID"))
                    s.IdOggettoPadre = CInt(readerS("IdOggettoPadre"))
                    s.ZOrder = CInt(readerS("ZOrder"))
                    s.TipoLinea = CStr(readerS("TipoLinea"))
                    s.ColoreRifObj = ModD3d25.StringToColor(CStr(readerS("ColoreLinea")))
                    s.SpessoreLinea = CSng(readerS("SpessoreLinea"))
                    s.Campitura = CStr(readerS("Campitura"))
                    s.Immagine = CStr(readerS("Immagine"))
                    s.ColoreRiempimento = ModD3d25.StringToColor(CStr(readerS("ColoreRiempimento")))
                    s.Hide = CInt(readerS("Hide")) <> 0
                Else
                    ' Returning here skips the vertex query entirely.
                    Return Nothing
                End If
            End Using
        End Using
        ' Ordering by IsInterno then Indice yields all outer vertices first, then the inner ones,
        ' each in saved index order. Appending in read order therefore restores each list as it
        ' was written.
        Using cmdV As New SQLiteCommand("SELECT * FROM VerticiSuperficie WHERE IdSuperficie=@ID ORDER BY IsInterno, Indice", cnn)
            If trans IsNot Nothing Then cmdV.Transaction = trans
            cmdV.Parameters.AddWithValue("@ID", ID)
            Using reader As SQLiteDataReader = cmdV.ExecuteReader()
                While reader.Read()
                    Dim p As New Point3D(CSng(reader("X")), CSng(reader("Y")), CSng(reader("Z")))

                    ' Any nonzero IsInterno value goes to the inner list.
                    If CInt(reader("IsInterno")) = 0 Then
                        s.Vertici.Add(p)
                    Else
                        s.VerticiInt.Add(p)
                    End If
                End While
            End Using
        End Using
        Return s
    End Function


    ''' <summary>
    ''' Inserts one Cerchio row and stores the resulting ID in c.ID. A forcedId of 0 or more writes
    ''' that ID explicitly; otherwise SQLite assigns one. Unlike a surface, a circle is a single row
    ''' with no child table.
    ''' </summary>
    Public Sub DB_AggiungiCerchio(c As Cerchio, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        ' MODIFICA: Aggiornato per supportare le proprietà centro (X.Y.Z)
        If c Is Nothing Then Throw New ArgumentNullException(NameOf(c))

        Dim idAssegnato As Boolean = (forcedId >= 0)
        ' MODIFICA: I campi DB sono singoli per CentroX, CentroY, CentroZ
        Dim sqlCircleNoId As String = "INSERT INTO Cerchi (CentroX, CentroY, CentroZ, Raggio, Alfa, Beta, Gamma, TipoLinea, ColoreLinea, SpessoreLinea, Campitura, ColoreRiempimento, Immagine, IdOggettoPadre, ZOrder, Hide) VALUES (@CentroX, @CentroY, @CentroZ, @Raggio, @Alfa, @Beta, @Gamma, @TipoLinea, @ColoreLinea, @SpessoreLinea, @Campitura, @ColoreRiempimento, @Immagine, @IdOggettoPadre, @ZOrder, @Hide)"
        Dim sqlCircleWithId As String = "INSERT INTO Cerchi (ID, CentroX, CentroY, CentroZ, Raggio, Alfa, Beta, Gamma, TipoLinea, ColoreLinea, SpessoreLinea, Campitura, ColoreRiempimento, Immagine, IdOggettoPadre, ZOrder, Hide) VALUES (@ID, @CentroX, @CentroY, @CentroZ, @Raggio, @Alfa, @Beta, @Gamma, @TipoLinea, @ColoreLinea, @SpessoreLinea, @Campitura, @ColoreRiempimento, @Immagine, @IdOggettoPadre, @ZOrder, @Hide)"

        Using cmd As New SQLiteCommand(If(idAssegnato, sqlCircleWithId, sqlCircleNoId), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            If idAssegnato Then cmd.Parameters.AddWithValue("@ID", forcedId)

            ' The centre point is split into three columns, CentroX, CentroY and CentroZ, which
            ' DB_LeggiCerchio joins back into a Point3D.
            cmd.Parameters.AddWithValue("@CentroX", c.Centro.X)
            cmd.Parameters.AddWithValue("@CentroY", c.Centro.Y)
            cmd.Parameters.AddWithValue("@CentroZ", c.Centro.Z)
            cmd.Parameters.AddWithValue("@Raggio", c.Raggio)
            cmd.Parameters.AddWithValue("@Alfa", c.Alfa)
            cmd.Parameters.AddWithValue("@Beta", c.Beta)
            cmd.Parameters.AddWithValue("@Gamma", c.Gamma)
            cmd.Parameters.AddWithValue("@TipoLinea", If(c.TipoLinea, ""))
            ' Circles keep their line colour in ColoreLinea and their ColoreRifObj in
            ' ColoreRiempimento. DB_LeggiCerchio reverses exactly this mapping, so the two must
            ' change together.
            cmd.Parameters.AddWithValue("@ColoreLinea", ModD3d25.ColorToString(c.ColoreLinea))
            cmd.Parameters.AddWithValue("@SpessoreLinea", c.SpessoreLinea)
            cmd.Parameters.AddWithValue("@Campitura", If(c.Campitura, ""))
            cmd.Parameters.AddWithValue("@ColoreRiempimento", ModD3d25.ColorToString(c.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Immagine", If(c.Immagine, ""))
            cmd.Parameters.AddWithValue("@IdOggettoPadre", c.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@ZOrder", c.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(c.Hide, 1, 0))

            cmd.ExecuteNonQuery()
        End Using

        ' Follows the same ID rule as DB_AggiungiSuperficie: the forced value when given, else the
        ' last inserted rowid narrowed with CInt.
        c.ID = If(idAssegnato, forcedId, CInt(cnn.LastInsertRowId))
    End Sub


    ''' <summary>
    ''' Overwrites every stored field of an existing circle matched by ID, and the ID must be
    ''' positive. An ID with no matching row updates nothing and raises no error.
    ''' </summary>
    Public Sub DB_ModificaCerchio(c As Cerchio, Optional trans As SQLiteTransaction = Nothing)
        ' MODIFICA: Aggiornato per supportare le proprietà centro (X.Y.Z)
        If c Is Nothing Then Throw New ArgumentNullException(NameOf(c))
        If c.ID <= 0 Then Throw New InvalidOperationException("DB_ModificaCerchio: ID non valido.")
        ' The SET list mirrors the insert's column list; a column added to one must also be added
        ' to the other and to DB_LeggiCerchio.
        Dim sqlCircleUpdate As String = "UPDATE Cerchi SET CentroX=@CentroX, CentroY=@CentroY, CentroZ=@CentroZ, Raggio=@Raggio, Alfa=@Alfa, Beta=@Beta, Gamma=@Gamma, TipoLinea=@TipoLinea, ColoreLinea=@ColoreLinea, SpessoreLinea=@SpessoreLinea, Campitura=@Campitura, ColoreRiempimento=@ColoreRiempimento, Immagine=@Immagine, IdOggettoPadre=@IdOggettoPadre, ZOrder=@ZOrder, Hide=@Hide WHERE ID=@ID"
        Using cmd As New SQLiteCommand(sqlCircleUpdate, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@CentroX", c.Centro.X)
            cmd.Parameters.AddWithValue("@CentroY", c.Centro.Y)
            cmd.Parameters.AddWithValue("@CentroZ", c.Centro.Z)
            cmd.Parameters.AddWithValue("@Raggio", c.Raggio)
            cmd.Parameters.AddWithValue("@Alfa", c.Alfa)
            cmd.Parameters.AddWithValue("@Beta", c.Beta)
            cmd.Parameters.AddWithValue("@Gamma", c.Gamma)
            cmd.Parameters.AddWithValue("@TipoLinea", If(c.TipoLinea, ""))
            cmd.Parameters.AddWithValue("@ColoreLinea", ModD3d25.ColorToString(c.ColoreLinea))
            cmd.Parameters.AddWithValue("@SpessoreLinea", c.SpessoreLinea)
            cmd.Parameters.AddWithValue("@Campitura", If(c.Campitura, ""))
            cmd.Parameters.AddWithValue("@ColoreRiempimento", ModD3d25.ColorToString(c.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Immagine", If(c.Immagine, ""))
            cmd.Parameters.AddWithValue("@IdOggettoPadre", c.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@ZOrder", c.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(c.Hide, 1, 0))
            cmd.Parameters.AddWithValue("@ID", c.ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub


    ''' <summary>
    ''' Deletes only the Cerchi row with that ID; no other table is touched, and a missing ID
    ''' deletes nothing.
    ''' </summary>
    Public Sub DB_EliminaCerchio(IDcerchio As Integer, Optional trans As SQLiteTransaction = Nothing)
        Using cmd As New SQLiteCommand("DELETE FROM Cerchi WHERE ID=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", IDcerchio)
            cmd.ExecuteNonQuery()
        End Using
    End Sub


    ''' <summary>
    ''' Returns a new Cerchio built from the matching row, or Nothing when no row has that ID.
    ''' </summary>
    Public Function DB_LeggiCerchio(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Cerchio
        Using cmd As New SQLiteCommand("SELECT * FROM Cerchi WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    ' MODIFICA: Legge le colonne CentroX/Y/Z separate e ricostruisce il Point3D
                    Return New Cerchio() With {
                    .IdOggettoPadre = CInt(reader("IdOggettoPadre")),
                    .ZOrder = CInt(reader("ZOrder")),
                    .Centro = New Point3D(CSng(reader("CentroX")), CSng(reader("CentroY")), CSng(reader("CentroZ"))),
                    .Raggio = CSng(reader("Raggio")),
                    .Alfa = CSng(reader("Alfa")),
                    .Beta = CSng(reader("Beta")),
                    .Gamma = CSng(reader("Gamma")),
                    .TipoLinea = CStr(reader("TipoLinea")),
                    .ColoreLinea = ModD3d25.StringToColor(CStr(reader("ColoreLinea"))),
                    .SpessoreLinea = CSng(reader("SpessoreLinea")),
                    .Campitura = CStr(reader("Campitura")),
                    .ColoreRifObj = ModD3d25.StringToColor(CStr(reader("ColoreRiempimento"))),
                    .Immagine = CStr(reader("Immagine")),
                    .Hide = CInt(reader("Hide")) <> 0,
                    .ID = CInt(reader("ID"))
                }
                End If
            End Using
        End Using
        ' Reached only when no row matched.
        Return Nothing
    End Function


    ''' <summary>
    ''' Inserts one Arco row whose centre, start point and end point are each split into X/Y/Z
    ''' columns, then stores the resulting ID in arco.ID using the same forcedId rule as circles.
    ''' </summary>
    Public Sub DB_AggiungiArco(arco As Arco, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If arco Is Nothing Then Throw New ArgumentNullException(NameOf(arco))
        Dim idAssegnato As Boolean = (forcedId >= 0)
        ' MODIFICA: Memorizziamo gli Arco come forme geometriche reali, coerentemente con il Cerchio.
        Dim sqlNoId As String = "INSERT INTO Archi (CentroX, CentroY, CentroZ, PuntoInizioX, PuntoInizioY, PuntoInizioZ, PuntoFineX, PuntoFineY, PuntoFineZ, TipoLinea, SpessoreLinea, ColoreLinea, Campitura, ColoreRiempimento, Immagine, IdOggettoPadre, ZOrder, Hide) VALUES (@CentroX, @CentroY, @CentroZ, @PInizioX, @PInizioY, @PInizioZ, @PFineX, @PFineY, @PFineZ, @TipoLinea, @SpessoreLinea, @ColoreLinea, @Campitura, @ColoreRiempimento, @Immagine, @IdOggettoPadre, @ZOrder, @Hide)"
        Dim sqlWithId As String = "INSERT INTO Archi (ID, CentroX, CentroY, CentroZ, PuntoInizioX, PuntoInizioY, PuntoInizioZ, PuntoFineX, PuntoFineY, PuntoFineZ, TipoLinea, SpessoreLinea, ColoreLinea, Campitura, ColoreRiempimento, Immagine, IdOggettoPadre, ZOrder, Hide) VALUES (@ID, @CentroX, @CentroY, @CentroZ, @PInizioX, @PInizioY, @PInizioZ, @PFineX, @PFineY, @PFineZ, @TipoLinea, @SpessoreLinea, @ColoreLinea, @Campitura, @ColoreRiempimento, @Immagine, @IdOggettoPadre, @ZOrder, @Hide)"
        Using cmd As New SQLiteCommand(If(idAssegnato, sqlWithId, sqlNoId), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            If idAssegnato Then cmd.Parameters.AddWithValue("@ID", forcedId)

            ' Centro e punti
            cmd.Parameters.AddWithValue("@CentroX", arco.Centro.X)
            cmd.Parameters.AddWithValue("@CentroY", arco.Centro.Y)
            cmd.Parameters.AddWithValue("@CentroZ", arco.Centro.Z)
            ' The row holds only the centre and the two endpoints, with no radius or angle
            ' columns, so these three points are all the row keeps of the arc's geometry.
            cmd.Parameters.AddWithValue("@PInizioX", arco.PuntoInizio.X)
            cmd.Parameters.AddWithValue("@PInizioY", arco.PuntoInizio.Y)
            cmd.Parameters.AddWithValue("@PInizioZ", arco.PuntoInizio.Z)
            cmd.Parameters.AddWithValue("@PFineX", arco.PuntoFine.X)
            cmd.Parameters.AddWithValue("@PFineY", arco.PuntoFine.Y)
            cmd.Parameters.AddWithValue("@PFineZ", arco.PuntoFine.Z)

            ' Linea
            cmd.Parameters.AddWithValue("@TipoLinea", If(arco.TipoLinea, ""))
            cmd.Parameters.AddWithValue("@SpessoreLinea", arco.SpessoreLinea)
            ' As with circles, ColoreLinea holds the line colour and ColoreRifObj goes to
            ' ColoreRiempimento.
            cmd.Parameters.AddWithValue("@ColoreLinea", ModD3d25.ColorToString(arco.ColoreLinea))

            ' Riempimento
            cmd.Parameters.AddWithValue("@Campitura", If(arco.Campitura, ""))
            cmd.Parameters.AddWithValue("@ColoreRiempimento", ModD3d25.ColorToString(arco.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Immagine", If(arco.Immagine, ""))

            ' Generali
            cmd.Parameters.AddWithValue("@IdOggettoPadre", arco.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@ZOrder", arco.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(arco.Hide, 1, 0))

            cmd.ExecuteNonQuery()
        End Using

        ' Follows the same ID assignment rule as the other inserts.
        arco.ID = If(idAssegnato, forcedId, CInt(cnn.LastInsertRowId))
    End Sub


    ''' <summary>
    ''' Updates every stored column of an existing arc by ID, which must be positive; the SET list
    ''' matches the insert's columns one for one.
    ''' </summary>
    Public Sub DB_ModificaArco(arco As Arco, Optional trans As SQLiteTransaction = Nothing)
        If arco Is Nothing Then Throw New ArgumentNullException(NameOf(arco))
        If arco.ID <= 0 Then Throw New InvalidOperationException("DB_ModificaArco: ID non valido.")
        Dim sqlUpdate As String = "UPDATE Archi SET CentroX=@CentroX, CentroY=@CentroY, CentroZ=@CentroZ, PuntoInizioX=@PInizioX, PuntoInizioY=@PInizioY, PuntoInizioZ=@PInizioZ, PuntoFineX=@PFineX, PuntoFineY=@PFineY, PuntoFineZ=@PFineZ, TipoLinea=@TipoLinea, SpessoreLinea=@SpessoreLinea, ColoreLinea=@ColoreLinea, Campitura=@Campitura, ColoreRiempimento=@ColoreRiempimento, Immagine=@Immagine, IdOggettoPadre=@IdOggettoPadre, ZOrder=@ZOrder, Hide=@Hide WHERE ID=@ID"
        Using cmd As New SQLiteCommand(sqlUpdate, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            ' Centro e punti
            cmd.Parameters.AddWithValue("@CentroX", arco.Centro.X)
            cmd.Parameters.AddWithValue("@CentroY", arco.Centro.Y)
            cmd.Parameters.AddWithValue("@CentroZ", arco.Centro.Z)
            cmd.Parameters.AddWithValue("@PInizioX", arco.PuntoInizio.X)
            cmd.Parameters.AddWithValue("@PInizioY", arco.PuntoInizio.Y)
            cmd.Parameters.AddWithValue("@PInizioZ", arco.PuntoInizio.Z)
            cmd.Parameters.AddWithValue("@PFineX", arco.PuntoFine.X)
            cmd.Parameters.AddWithValue("@PFineY", arco.PuntoFine.Y)
            cmd.Parameters.AddWithValue("@PFineZ", arco.PuntoFine.Z)

            ' Linea
            cmd.Parameters.AddWithValue("@TipoLinea", If(arco.TipoLinea, ""))
            cmd.Parameters.AddWithValue("@SpessoreLinea", arco.SpessoreLinea)
            cmd.Parameters.AddWithValue("@ColoreLinea", ModD3d25.ColorToString(arco.ColoreLinea))

            ' Riempimento
            cmd.Parameters.AddWithValue("@Campitura", If(arco.Campitura, ""))
            cmd.Parameters.AddWithValue("@ColoreRiempimento", ModD3d25.ColorToString(arco.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Immagine", If(arco.Immagine, ""))

            ' Generali
            cmd.Parameters.AddWithValue("@IdOggettoPadre", arco.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@ZOrder", arco.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(arco.Hide, 1, 0))
            ' @ID binds the WHERE clause; an ID with no row updates nothing and raises no error.
            cmd.Parameters.AddWithValue("@ID", arco.ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub


    ''' <summary>
    ''' Deletes the Archi row with that ID; an ID with no row deletes nothing.
    ''' </summary>
    Public Sub DB_EliminaArco(id As Integer, Optional trans As SQLiteTransaction = Nothing)
        Using cmd As New SQLiteCommand("DELETE FROM Archi WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", id)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Module
