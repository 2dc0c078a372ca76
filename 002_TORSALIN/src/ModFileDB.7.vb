' Compares drawing objects for geometric equality by concrete type, and stores, updates, deletes
' and reads lines, polylines and curves in SQLite tables through parameterized commands on the
' shared connection cnn. Each database method takes an optional transaction and attaches it to
' every command it creates. Insert methods either let SQLite assign the ID and read it back from
' LastInsertRowId, or insert a caller-supplied ID, and in both cases write the resulting ID onto
' the object. A polyline spans two tables: a header row in Polilinee and one row per point in
' PuntiPolilinea, keyed by IdPolilinea and ordered by Indice. Inserts therefore write the header
' before the points, updates replace every point row, and deletes remove the points before the
' header.
Imports System.Data.SQLite

Partial Public Module ModFileDB

#Region "Funzioni di utility per confronto oggetti"

    ' Funzione di utility per confrontare due oggetti IOggettoDraw
    Private Function FiglioUguale(a As IOggettoDraw, b As IOggettoDraw) As Boolean
        ' Nothing on either side yields False, so two Nothing values are also reported as
        ' different.
        If a Is Nothing OrElse b Is Nothing Then Return False
        ' Requires the exact same runtime type. After this check every branch below can cast b
        ' with the same CType used for a without an InvalidCastException.
        If a.GetType() IsNot b.GetType() Then Return False

        ' Confronto specifico per tipo di oggetto
        If TypeOf a Is Linea Then
            Dim l1 As Linea = CType(a, Linea)
            Dim l2 As Linea = CType(b, Linea)
            ' Lines are compared regardless of direction: (0,0,0)-(1,0,0) matches (1,0,0)-(0,0,0)
            ' through the second pair of checks. Only the endpoints count, so colour, thickness,
            ' ZOrder and Hide never affect the result.
            Return (PuntoUguale(l1.Punto1, l2.Punto1, 0.00001) AndAlso
                    PuntoUguale(l1.Punto2, l2.Punto2, 0.00001)) OrElse
                   (PuntoUguale(l1.Punto1, l2.Punto2, 0.00001) AndAlso
                    PuntoUguale(l1.Punto2, l2.Punto1, 0.00001))

        ElseIf TypeOf a Is Polilinea Then
            Dim p1 As Polilinea = CType(a, Polilinea)
            Dim p2 As Polilinea = CType(b, Polilinea)
            ' Two polylines match when PuntiUguali accepts their point lists. Header attributes
            ' such as Raccordo or TipoTratteggio are not compared.
            Return PuntiUguali(p1.Punti, p2.Punti)

        ElseIf TypeOf a Is Curva Then
            Dim c1 As Curva = CType(a, Curva)
            Dim c2 As Curva = CType(b, Curva)
            ' Only the anchor point goes through PuntoUguale with 0.00001. The expression strings,
            ' the S0/S1/DS range and Parametri must be exactly equal, so "t" and "t " count as
            ' different curves.
            Return PuntoUguale(c1.Ancora, c2.Ancora, 0.00001) AndAlso
                   c1.ExprX = c2.ExprX AndAlso
                   c1.ExprY = c2.ExprY AndAlso
                   c1.ExprZ = c2.ExprZ AndAlso
                   c1.S0 = c2.S0 AndAlso
                   c1.S1 = c2.S1 AndAlso
                   c1.DS = c2.DS AndAlso
                   c1.TipoCurva = c2.TipoCurva AndAlso
                   c1.Parametri = c2.Parametri

        ElseIf TypeOf a Is Superficie Then
            Dim s1 As Superficie = CType(a, Superficie)
            Dim s2 As Superficie = CType(b, Superficie)
            ' Both the outer vertex list and the VerticiInt list must match; equal outlines with
            ' different inner vertices are unequal.
            Return PuntiUguali(s1.Vertici, s2.Vertici) AndAlso
                   PuntiUguali(s1.VerticiInt, s2.VerticiInt)

        ElseIf TypeOf a Is Cerchio Then
            Dim c1 As Cerchio = CType(a, Cerchio)
            Dim c2 As Cerchio = CType(b, Cerchio)
            ' The centre goes through PuntoUguale with 0.00001, but Raggio and the three angles
            ' use exact =. A radius of 2.0 against 2.0000001 therefore makes the circles unequal.
            Return PuntoUguale(c1.Centro, c2.Centro, 0.00001) AndAlso
                   c1.Raggio = c2.Raggio AndAlso
                   c1.Alfa = c2.Alfa AndAlso
                   c1.Beta = c2.Beta AndAlso
                   c1.Gamma = c2.Gamma

        ElseIf TypeOf a Is Arco Then
            Dim a1 As Arco = CType(a, Arco)
            Dim a2 As Arco = CType(b, Arco)
            ' Unlike Linea, arcs are compared in order: an arc whose PuntoInizio and PuntoFine are
            ' swapped is reported as different.
            Return PuntoUguale(a1.Centro, a2.Centro, 0.00001) AndAlso
                   PuntoUguale(a1.PuntoInizio, a2.PuntoInizio, 0.00001) AndAlso
                   PuntoUguale(a1.PuntoFine, a2.PuntoFine, 0.00001)

        ElseIf TypeOf a Is Testo Then
            Dim t1 As Testo = CType(a, Testo)
            Dim t2 As Testo = CType(b, Testo)
            ' Text matches on position, the three rotation angles and the exact content string.
            Return PuntoUguale(t1.Posizione, t2.Posizione, 0.00001) AndAlso
                   t1.Alfa = t2.Alfa AndAlso
                   t1.Beta = t2.Beta AndAlso
                   t1.Gamma = t2.Gamma AndAlso
                   t1.Contenuto = t2.Contenuto

        ElseIf TypeOf a Is Immagine Then
            Dim i1 As Immagine = CType(a, Immagine)
            Dim i2 As Immagine = CType(b, Immagine)
            ' Images must agree on placement, angles, file name and both dimensions. Width and
            ' height are compared exactly.
            Return PuntoUguale(i1.Posizione, i2.Posizione, 0.00001) AndAlso
                   i1.Alfa = i2.Alfa AndAlso
                   i1.Beta = i2.Beta AndAlso
                   i1.Gamma = i2.Gamma AndAlso
                   i1.NomeFile = i2.NomeFile AndAlso
                   i1.Larghezza = i2.Larghezza AndAlso
                   i1.Altezza = i2.Altezza

        ElseIf TypeOf a Is Quota Then
            Dim q1 As Quota = CType(a, Quota)
            Dim q2 As Quota = CType(b, Quota)
            ' Dimensions (Quota) use the same direction-insensitive endpoint check as Linea.
            Return (PuntoUguale(q1.Punto1, q2.Punto1, 0.00001) AndAlso
                    PuntoUguale(q1.Punto2, q2.Punto2, 0.00001)) OrElse
                   (PuntoUguale(q1.Punto1, q2.Punto2, 0.00001) AndAlso
                    PuntoUguale(q1.Punto2, q2.Punto1, 0.00001))

        ElseIf TypeOf a Is Cubo Then
            Dim c1 As Cubo = CType(a, Cubo)
            Dim c2 As Cubo = CType(b, Cubo)
            ' Cubes compare position with PuntoUguale and side length and angles exactly.
            Return PuntoUguale(c1.Posizione, c2.Posizione, 0.00001) AndAlso
                   c1.Lato = c2.Lato AndAlso
                   c1.Alfa = c2.Alfa AndAlso
                   c1.Beta = c2.Beta AndAlso
                   c1.Gamma = c2.Gamma

        ElseIf TypeOf a Is Sfera Then
            Dim s1 As Sfera = CType(a, Sfera)
            Dim s2 As Sfera = CType(b, Sfera)
            ' Spheres need only a matching centre and an exactly equal radius.
            Return PuntoUguale(s1.Centro, s2.Centro, 0.00001) AndAlso
                   s1.Raggio = s2.Raggio

        ElseIf TypeOf a Is Cilindro Then
            Dim c1 As Cilindro = CType(a, Cilindro)
            Dim c2 As Cilindro = CType(b, Cilindro)
            ' Raggio is tested first, so when the radii differ the short-circuit skips all point
            ' comparisons. The axis endpoints may match in either order.
            Return c1.Raggio = c2.Raggio AndAlso
                   ((PuntoUguale(c1.Punto1, c2.Punto1, 0.00001) AndAlso
                     PuntoUguale(c1.Punto2, c2.Punto2, 0.00001)) OrElse
                    (PuntoUguale(c1.Punto1, c2.Punto2, 0.00001) AndAlso
                     PuntoUguale(c1.Punto2, c2.Punto1, 0.00001)))

        ElseIf TypeOf a Is Piramide Then
            Dim p1 As Piramide = CType(a, Piramide)
            Dim p2 As Piramide = CType(b, Piramide)
            ' Base centre and apex are compared in order and cannot be swapped, while BaseLato and
            ' Angolo must be exactly equal.
            Return PuntoUguale(p1.CentroBase, p2.CentroBase, 0.00001) AndAlso
                   PuntoUguale(p1.Vertice, p2.Vertice, 0.00001) AndAlso
                   p1.BaseLato = p2.BaseLato AndAlso
                   p1.Angolo = p2.Angolo

        ElseIf TypeOf a Is Cono Then
            Dim c1 As Cono = CType(a, Cono)
            Dim c2 As Cono = CType(b, Cono)
            ' Cones compare base centre and apex in order, plus an exact radius.
            Return PuntoUguale(c1.CentroBase, c2.CentroBase, 0.00001) AndAlso
                   PuntoUguale(c1.Vertice, c2.Vertice, 0.00001) AndAlso
                   c1.Raggio = c2.Raggio

        ElseIf TypeOf a Is Parallelepipedo Then
            Dim p1 As Parallelepipedo = CType(a, Parallelepipedo)
            Dim p2 As Parallelepipedo = CType(b, Parallelepipedo)
            ' Box position goes through PuntoUguale; the three dimensions and three angles use
            ' exact =.
            Return PuntoUguale(p1.Posizione, p2.Posizione, 0.00001) AndAlso
                   p1.Lunghezza = p2.Lunghezza AndAlso
                   p1.Larghezza = p2.Larghezza AndAlso
                   p1.Altezza = p2.Altezza AndAlso
                   p1.Alfa = p2.Alfa AndAlso
                   p1.Beta = p2.Beta AndAlso
                   p1.Gamma = p2.Gamma

        ElseIf TypeOf a Is Poliedro Then
            Dim p1 As Poliedro = CType(a, Poliedro)
            Dim p2 As Poliedro = CType(b, Poliedro)
            ' Facce is passed to the same PuntiUguali used for vertices, so faces match by the
            ' same rule as point lists.
            Return PuntiUguali(p1.Vertici, p2.Vertici) AndAlso
                   PuntiUguali(p1.Facce, p2.Facce) AndAlso
                   p1.Alfa = p2.Alfa AndAlso
                   p1.Beta = p2.Beta AndAlso
                   p1.Gamma = p2.Gamma

        ElseIf TypeOf a Is OggettoComposto Then
            Dim o1 As OggettoComposto = CType(a, OggettoComposto)
            Dim o2 As OggettoComposto = CType(b, OggettoComposto)
            ' Composite objects match on centre and angles, and their children lists are compared
            ' through FigliUguali.
            Return PuntoUguale(o1.Centro, o2.Centro, 0.00001) AndAlso
                   FigliUguali(o1.Figli, o2.Figli) AndAlso
                   o1.Alfa = o2.Alfa AndAlso
                   o1.Beta = o2.Beta AndAlso
                   o1.Gamma = o2.Gamma

        Else
            ' Any type without its own branch is matched by database ID rather than by geometry.
            Return a.ID = b.ID
        End If
    End Function

#End Region
#Region "Linea"

    Public Sub DB_AggiungiLinea(Linea As Linea, Optional ID As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If Linea Is Nothing Then Return
        Dim insertSql As String
        If ID = -1 Then
            ' Auto-ID form: the ID column is omitted so SQLite assigns the next rowid.
            insertSql = "INSERT INTO Linee (IdOggettoPadre, X1, Y1, Z1, X2, Y2, Z2, Colore, Spessore, TipoTratteggio, ZOrder, Hide) " &
                        "VALUES (@IdOggettoPadre, @X1, @Y1, @Z1, @X2, @Y2, @Z2, @Colore, @Spessore, @TipoTratteggio, @ZOrder, @Hide)"
        Else
            ' Forced-ID form: identical column list plus ID. An existing row with that ID makes
            ' ExecuteNonQuery fail if ID is the table's key.
            insertSql = "INSERT INTO Linee (ID, IdOggettoPadre, X1, Y1, Z1, X2, Y2, Z2, Colore, Spessore, TipoTratteggio, ZOrder, Hide) " &
                        "VALUES (@ID, @IdOggettoPadre, @X1, @Y1, @Z1, @X2, @Y2, @Z2, @Colore, @Spessore, @TipoTratteggio, @ZOrder, @Hide)"
        End If
        Using cmd As New SQLiteCommand(insertSql, cnn)
            ' The command joins the caller's transaction only when one is given; otherwise it runs
            ' on its own.
            If trans IsNot Nothing Then cmd.Transaction = trans
            If ID <> -1 Then
                cmd.Parameters.AddWithValue("@ID", ID)
            End If
            cmd.Parameters.AddWithValue("@IdOggettoPadre", Linea.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@X1", Linea.Punto1.X)
            cmd.Parameters.AddWithValue("@Y1", Linea.Punto1.Y)
            cmd.Parameters.AddWithValue("@Z1", Linea.Punto1.Z)
            cmd.Parameters.AddWithValue("@X2", Linea.Punto2.X)
            cmd.Parameters.AddWithValue("@Y2", Linea.Punto2.Y)
            cmd.Parameters.AddWithValue("@Z2", Linea.Punto2.Z)
            ' Colour is stored as text produced by ColorToString, and DB_LeggiLinea rebuilds it
            ' with StringToColor, so the two conversions must stay compatible.
            cmd.Parameters.AddWithValue("@Colore", ColorToString(Linea.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Spessore", Linea.Spessore)
            ' A Nothing dash type is stored as "", so reading back yields "" rather than Nothing.
            cmd.Parameters.AddWithValue("@TipoTratteggio", If(Linea.TipoTratteggio, ""))
            cmd.Parameters.AddWithValue("@ZOrder", Linea.ZOrder)
            ' Hide is stored as integer 1/0; the reader treats any non-zero value as True.
            cmd.Parameters.AddWithValue("@Hide", If(Linea.Hide, 1, 0))
            cmd.ExecuteNonQuery()
            ' LastInsertRowId is read from the shared connection immediately after the insert,
            ' before any other insert can change it. CInt throws if the rowid exceeds the Int32
            ' range.
            If ID = -1 Then Linea.ID = CInt(cnn.LastInsertRowId) Else Linea.ID = ID
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites every column of the row whose ID equals Linea.ID. If no row has that ID, nothing
    ''' changes and no error is raised. Passing Nothing fails when the first property is read.
    ''' </summary>
    Public Sub DB_ModificaLinea(Linea As Linea, Optional trans As SQLiteTransaction = Nothing)
        Dim updateSql As String = "UPDATE Linee SET " &
                                  "IdOggettoPadre=@IdOggettoPadre, X1=@X1, Y1=@Y1, Z1=@Z1, X2=@X2, Y2=@Y2, Z2=@Z2, " &
                                  "Colore=@Colore, Spessore=@Spessore, TipoTratteggio=@TipoTratteggio, " &
                                  "ZOrder=@ZOrder, Hide=@Hide WHERE ID=@ID"
        Using cmd As New SQLiteCommand(updateSql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@IdOggettoPadre", Linea.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@X1", Linea.Punto1.X)
            cmd.Parameters.AddWithValue("@Y1", Linea.Punto1.Y)
            cmd.Parameters.AddWithValue("@Z1", Linea.Punto1.Z)
            cmd.Parameters.AddWithValue("@X2", Linea.Punto2.X)
            cmd.Parameters.AddWithValue("@Y2", Linea.Punto2.Y)
            cmd.Parameters.AddWithValue("@Z2", Linea.Punto2.Z)
            cmd.Parameters.AddWithValue("@Colore", ColorToString(Linea.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Spessore", Linea.Spessore)
            cmd.Parameters.AddWithValue("@TipoTratteggio", If(Linea.TipoTratteggio, ""))
            cmd.Parameters.AddWithValue("@ZOrder", Linea.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(Linea.Hide, 1, 0))
            cmd.Parameters.AddWithValue("@ID", Linea.ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Removes a single row by ID; an unknown ID affects no rows and does not throw.
    ''' </summary>
    Public Sub DB_EliminaLinea(IDlinea As Integer, Optional trans As SQLiteTransaction = Nothing)
        Dim delSql As String = "DELETE FROM Linee WHERE ID=@ID"
        Using cmd As New SQLiteCommand(delSql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", IDlinea)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Returns a fully populated Linea, including its ID, or Nothing when no row matches.
    ''' </summary>
    Public Function DB_LeggiLinea(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Linea
        Using cmd As New SQLiteCommand("SELECT * FROM Linee WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    Dim linea As New Linea()
                    ' A NULL parent column becomes -1 in memory.
                    linea.IdOggettoPadre = If(IsDBNull(reader("IdOggettoPadre")), -1, CInt(reader("IdOggettoPadre")))
                    ' Coordinates are narrowed to Single with CSng whatever numeric type SQLite
                    ' returns.
                    linea.Punto1 = New Point3D(
                CSng(reader("X1")),
                CSng(reader("Y1")),
                CSng(reader("Z1")))
                    linea.Punto2 = New Point3D(
                CSng(reader("X2")),
                CSng(reader("Y2")),
                CSng(reader("Z2")))
                    linea.ColoreRifObj = StringToColor(CStr(reader("Colore")))
                    linea.Spessore = CSng(reader("Spessore"))
                    linea.TipoTratteggio = CStr(reader("TipoTratteggio"))
                    linea.ZOrder = CInt(reader("ZOrder"))
                    ' Convert.ToInt32 accepts the Int64 SQLite returns for integers; any non-zero
                    ' value means hidden.
                    linea.Hide = Convert.ToInt32(reader("Hide")) <> 0
                    linea.ID = CInt(reader("ID"))
                    Return linea
                End If
            End Using
        End Using
        ' Reached only when reader.Read() finds no row.
        Return Nothing
    End Function

#End Region
#Region "Polilinea"

    ''' <summary>
    ''' Here forcedId &gt;= 0 means explicit ID and any negative value means auto-ID. A Nothing
    ''' polyline or one without points throws before anything is written, so no header is left
    ''' without points.
    ''' </summary>
    Public Sub DB_AggiungiPolilinea(polilinea As Polilinea, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        ' Controlli di validità
        If polilinea Is Nothing Then Throw New ArgumentNullException(NameOf(polilinea))
        If polilinea.Punti Is Nothing OrElse polilinea.Punti.Count = 0 Then Throw New InvalidOperationException("Impossibile salvare una polilinea senza punti.")

        ' 1) Inserisci la testata
        Dim insertPolilineaSqlAuto As String =
        "INSERT INTO Polilinee (IdOggettoPadre, Colore, Spessore, TipoTratteggio, Raccordo, ZOrder, Hide) " &
        "VALUES (@Padre, @Colore, @Spessore, @Tipo, @Raccordo, @ZOrder, @Hide)"
        ' Same columns as the auto form plus ID, chosen when the caller must keep a known ID.
        Dim insertPolilineaSqlForced As String =
        "INSERT INTO Polilinee (ID, IdOggettoPadre, Colore, Spessore, TipoTratteggio, Raccordo, ZOrder, Hide) " &
        "VALUES (@ID, @Padre, @Colore, @Spessore, @Tipo, @Raccordo, @ZOrder, @Hide)"

        ' Scegli quale INSERT eseguire
        Dim useForcedIdA As Boolean = forcedId >= 0
        Dim sqlCmdText As String = If(useForcedIdA, insertPolilineaSqlForced, insertPolilineaSqlAuto)
        ' Header insert; the following statement then sets polilinea.ID, which every point row
        ' below needs.
        Using cmd As New SQLiteCommand(sqlCmdText, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            If useForcedIdA Then cmd.Parameters.AddWithValue("@ID", forcedId)
            cmd.Parameters.AddWithValue("@Padre", polilinea.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@Colore", ColorToString(polilinea.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Spessore", polilinea.Spessore)
            cmd.Parameters.AddWithValue("@Tipo", If(polilinea.TipoTratteggio, ""))
            cmd.Parameters.AddWithValue("@Raccordo", If(polilinea.Raccordo, ""))
            cmd.Parameters.AddWithValue("@ZOrder", polilinea.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(polilinea.Hide, 1, 0))
            cmd.ExecuteNonQuery()
        End Using
        ' Prendi l'ID appena generato
        If useForcedIdA Then polilinea.ID = forcedId Else polilinea.ID = CInt(cnn.LastInsertRowId)

        '2) Inserisci ogni punto in PuntiPolilinea
        Dim insertPuntoSql As String =
    "INSERT INTO PuntiPolilinea (IdPolilinea, Indice, X, Y, Z) " &
    "VALUES (@IdPolilinea, @Indice, @X, @Y, @Z)"
        ' Runs after the header, because each point row stores polilinea.ID as its IdPolilinea.
        Using cmdPunto As New SQLiteCommand(insertPuntoSql, cnn)
            If trans IsNot Nothing Then cmdPunto.Transaction = trans
            ' Typed parameters are created once and reused, and only their values change on each
            ' pass of the loop.
            Dim pIdPolilinea As SQLiteParameter = cmdPunto.Parameters.Add("@IdPolilinea", DbType.Int32)
            Dim pIndice As SQLiteParameter = cmdPunto.Parameters.Add("@Indice", DbType.Int32)
            Dim pX As SQLiteParameter = cmdPunto.Parameters.Add("@X", DbType.Double)
            Dim pY As SQLiteParameter = cmdPunto.Parameters.Add("@Y", DbType.Double)
            Dim pZ As SQLiteParameter = cmdPunto.Parameters.Add("@Z", DbType.Double)
            ' Indice is the list position, so three points give rows with Indice 0, 1 and 2.
            ' DB_LeggiPolilinea orders by this column to rebuild the same sequence.
            For i As Integer = 0 To polilinea.Punti.Count - 1
                Dim pt As Point3D = polilinea.Punti(i)
                pIdPolilinea.Value = polilinea.ID
                pIndice.Value = i
                pX.Value = pt.X
                pY.Value = pt.Y
                pZ.Value = pt.Z
                cmdPunto.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' A Nothing polyline returns silently here, unlike the insert, which throws. An empty point
    ''' list still throws before any write.
    ''' </summary>
    Public Sub DB_ModificaPolilinea(polilinea As Polilinea, Optional trans As SQLiteTransaction = Nothing)
        ' Controlli di validità
        If polilinea Is Nothing Then Return
        If polilinea.Punti Is Nothing OrElse polilinea.Punti.Count = 0 Then Throw New InvalidOperationException("Impossibile salvare una polilinea senza punti.")

        ' 1) Aggiorna la testata in Polilinee
        Dim updatePolilineaSql As String =
        "UPDATE Polilinee SET " &
        "IdOggettoPadre=@Padre, " &
        "Colore=@Colore, " &
        "Spessore=@Spessore, " &
        "TipoTratteggio=@Tipo, " &
        "Raccordo=@Raccordo, " &
        "ZOrder=@ZOrder, " &
        "Hide=@Hide " &
        "WHERE ID=@ID"
        ' Updates the header row that matches polilinea.ID; the ID itself is never changed.
        Using cmd As New SQLiteCommand(updatePolilineaSql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@Padre", polilinea.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@Colore", ColorToString(polilinea.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Spessore", polilinea.Spessore)
            cmd.Parameters.AddWithValue("@Tipo", If(polilinea.TipoTratteggio, ""))
            cmd.Parameters.AddWithValue("@Raccordo", If(polilinea.Raccordo, ""))
            cmd.Parameters.AddWithValue("@ZOrder", polilinea.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(polilinea.Hide, 1, 0))
            cmd.Parameters.AddWithValue("@ID", polilinea.ID)
            cmd.ExecuteNonQuery()
        End Using

        'cancella tutti i punti vecchi
        Using delCmd As New SQLiteCommand("DELETE FROM PuntiPolilinea WHERE IdPolilinea=@ID", cnn)
            ' All old points are deleted and then re-inserted, so the point count can change:
            ' going from 5 to 3 points leaves no stale rows with Indice 3 or 4. Without a
            ' transaction, a failure after this delete leaves the header with no points.
            If trans IsNot Nothing Then delCmd.Transaction = trans
            delCmd.Parameters.AddWithValue("@ID", polilinea.ID)
            delCmd.ExecuteNonQuery()
        End Using

        '2) Reinserisci ogni punto
        Dim insertPuntoSql As String = "INSERT INTO PuntiPolilinea (IdPolilinea, Indice, X, Y, Z) VALUES (@IdPolilinea, @Indice, @X, @Y, @Z)"
        ' Same typed-parameter reuse as the insert, with Indice again running from 0 to Count-1.
        Using cmdPunto As New SQLiteCommand(insertPuntoSql, cnn)
            If trans IsNot Nothing Then cmdPunto.Transaction = trans
            Dim pIdPolilinea As SQLiteParameter = cmdPunto.Parameters.Add("@IdPolilinea", DbType.Int32)
            Dim pIndice As SQLiteParameter = cmdPunto.Parameters.Add("@Indice", DbType.Int32)
            Dim pX As SQLiteParameter = cmdPunto.Parameters.Add("@X", DbType.Double)
            Dim pY As SQLiteParameter = cmdPunto.Parameters.Add("@Y", DbType.Double)
            Dim pZ As SQLiteParameter = cmdPunto.Parameters.Add("@Z", DbType.Double)
            For i As Integer = 0 To polilinea.Punti.Count - 1
                Dim pt As Point3D = polilinea.Punti(i)
                pIdPolilinea.Value = polilinea.ID
                pIndice.Value = i
                pX.Value = pt.X
                pY.Value = pt.Y
                pZ.Value = pt.Z
                cmdPunto.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Point rows go first, so no PuntiPolilinea row is left referring to a header that has already
    ''' been removed.
    ''' </summary>
    Public Sub DB_EliminaPolilinea(IDpolilinea As Integer, Optional trans As SQLiteTransaction = Nothing)
        ' 1) Cancella prima tutti i punti associati:
        Using delPt As New SQLiteCommand("DELETE FROM PuntiPolilinea WHERE IdPolilinea=@ID", cnn)
            If trans IsNot Nothing Then delPt.Transaction = trans
            delPt.Parameters.AddWithValue("@ID", IDpolilinea)
            delPt.ExecuteNonQuery()
        End Using

        ' 2) Poi cancella la testata:
        Using delH As New SQLiteCommand("DELETE FROM Polilinee WHERE ID=@ID", cnn)
            If trans IsNot Nothing Then delH.Transaction = trans
            delH.Parameters.AddWithValue("@ID", IDpolilinea)
            delH.ExecuteNonQuery()
        End Using
    End Sub

    Public Function DB_LeggiPolilinea(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Polilinea
        ' Punti starts as an empty list so the point loop can Add to it. A header with no point
        ' rows returns an empty list rather than Nothing.
        Dim Polilinea As New Polilinea With {.Punti = New List(Of Point3D)}

        ' Leggi prima la "testata" della polilinea
        Using cmd As New SQLiteCommand("SELECT * FROM Polilinee WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    ' Header fields are copied straight from the row; Hide is treated as True for
                    ' any non-zero value.
                    Polilinea.IdOggettoPadre = CInt(reader("IdOggettoPadre"))
                    Polilinea.ID = CInt(reader("ID"))
                    Polilinea.ColoreRifObj = StringToColor(CStr(reader("Colore")))
                    Polilinea.Spessore = CSng(reader("Spessore"))
                    Polilinea.TipoTratteggio = CStr(reader("TipoTratteggio"))
                    Polilinea.Raccordo = CStr(reader("Raccordo"))
                    Polilinea.ZOrder = CInt(reader("ZOrder"))
                    Polilinea.Hide = CInt(reader("Hide")) <> 0
                Else
                    ' When no header row exists, the method returns Nothing before querying any
                    ' points.
                    Return Nothing
                End If
            End Using
        End Using

        ' Ora leggi la sequenza di punti in ordine crescente di Indice
        Using cmd As New SQLiteCommand("SELECT * FROM PuntiPolilinea WHERE IdPolilinea = @ID ORDER BY Indice", cnn)
            ' ORDER BY Indice restores the order in which the points were written.
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                While reader.Read()
                    ' Each point row is converted to a Point3D with Single components and appended
                    ' in sequence.
                    Polilinea.Punti.Add(New Point3D(
                    CSng(reader("X")),
                    CSng(reader("Y")),
                    CSng(reader("Z"))))
                End While
            End Using
        End Using

        Return Polilinea
    End Function

#End Region
#Region "Curva"

    ''' <summary>
    ''' forcedId &gt;= 0 inserts with that explicit ID and negative values use auto-ID. A Nothing
    ''' curve throws ArgumentNullException.
    ''' </summary>
    Public Sub DB_AggiungiCurva(curva As Curva, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If curva Is Nothing Then Throw New ArgumentNullException(NameOf(curva))

        ' The curve row holds the anchor point (Xa/Ya/Za), three expression strings, the S0/S1/DS
        ' range and a parameter string.
        Dim insertSqlAuto As String = "INSERT INTO Curve (IdOggettoPadre, ColoreLinea, TipoLinea, SpessoreLinea, TipoCurva, Xa, Ya, Za, ExprX, ExprY, ExprZ, S0, S1, DS, Parametri, ZOrder, Hide) " &
                                  "VALUES (@IdOggettoPadre, @ColoreLinea, @TipoLinea, @SpessoreLinea, @TipoCurva, @Xa, @Ya, @Za, @ExprX, @ExprY, @ExprZ, @S0, @S1, @DS, @Parametri, @ZOrder, @Hide)"
        Dim insertSqlForced As String = "INSERT INTO Curve (ID, IdOggettoPadre, ColoreLinea, TipoLinea, SpessoreLinea, TipoCurva, Xa, Ya, Za, ExprX, ExprY, ExprZ, S0, S1, DS, Parametri, ZOrder, Hide) " &
                                     "VALUES (@ID, @IdOggettoPadre, @ColoreLinea, @TipoLinea, @SpessoreLinea, @TipoCurva, @Xa, @Ya, @Za, @ExprX, @ExprY, @ExprZ, @S0, @S1, @DS, @Parametri, @ZOrder, @Hide)"

        Dim useForcedId As Boolean = forcedId >= 0
        Dim sql As String = If(useForcedId, insertSqlForced, insertSqlAuto)
        Using cmd As New SQLiteCommand(sql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            If useForcedId Then cmd.Parameters.AddWithValue("@ID", forcedId)

            cmd.Parameters.AddWithValue("@IdOggettoPadre", curva.IdOggettoPadre)
            ' ColoreRifObj is written to the ColoreLinea column; the curve's colour column has a
            ' different name from the other tables.
            cmd.Parameters.AddWithValue("@ColoreLinea", ColorToString(curva.ColoreRifObj))
            ' Nullable strings here and below are stored as "" in place of NULL.
            cmd.Parameters.AddWithValue("@TipoLinea", If(curva.TipoLinea, ""))
            cmd.Parameters.AddWithValue("@SpessoreLinea", curva.SpessoreLinea)
            cmd.Parameters.AddWithValue("@TipoCurva", If(curva.TipoCurva, ""))
            cmd.Parameters.AddWithValue("@Xa", curva.Ancora.X)
            cmd.Parameters.AddWithValue("@Ya", curva.Ancora.Y)
            cmd.Parameters.AddWithValue("@Za", curva.Ancora.Z)
            cmd.Parameters.AddWithValue("@ExprX", If(curva.ExprX, ""))
            cmd.Parameters.AddWithValue("@ExprY", If(curva.ExprY, ""))
            cmd.Parameters.AddWithValue("@ExprZ", If(curva.ExprZ, ""))
            cmd.Parameters.AddWithValue("@S0", curva.S0)
            cmd.Parameters.AddWithValue("@S1", curva.S1)
            cmd.Parameters.AddWithValue("@DS", curva.DS)
            cmd.Parameters.AddWithValue("@Parametri", If(curva.Parametri, ""))
            cmd.Parameters.AddWithValue("@ZOrder", curva.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(curva.Hide, 1, 0))
            cmd.ExecuteNonQuery()
        End Using

        ' The ID is assigned after the command is disposed. LastInsertRowId still reports this
        ' insert because the shared connection stays open and nothing else has been inserted
        ' since.
        curva.ID = If(useForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Overwrites every column for curva.ID. A missing row is a silent no-op, and the ID is never
    ''' changed.
    ''' </summary>
    Public Sub DB_ModificaCurva(curva As Curva, Optional trans As SQLiteTransaction = Nothing)
        Dim updateSql As String = "UPDATE Curve SET " &
                              "IdOggettoPadre=@IdOggettoPadre, ColoreLinea=@ColoreLinea, TipoLinea=@TipoLinea, SpessoreLinea=@SpessoreLinea, TipoCurva=@TipoCurva, " &
                              "Xa=@Xa, Ya=@Ya, Za=@Za, ExprX=@ExprX, ExprY=@ExprY, ExprZ=@ExprZ, " &
                              "S0=@S0, S1=@S1, DS=@DS, Parametri=@Parametri, ZOrder=@ZOrder, Hide=@Hide " &
                              "WHERE ID=@ID"
        Using cmd As New SQLiteCommand(updateSql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@IdOggettoPadre", curva.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@ColoreLinea", ColorToString(curva.ColoreRifObj))
            cmd.Parameters.AddWithValue("@TipoLinea", If(curva.TipoLinea, ""))
            cmd.Parameters.AddWithValue("@SpessoreLinea", curva.SpessoreLinea)
            cmd.Parameters.AddWithValue("@TipoCurva", If(curva.TipoCurva, ""))
            cmd.Parameters.AddWithValue("@Xa", curva.Ancora.X)
            cmd.Parameters.AddWithValue("@Ya", curva.Ancora.Y)
            cmd.Parameters.AddWithValue("@Za", curva.Ancora.Z)
            cmd.Parameters.AddWithValue("@ExprX", If(curva.ExprX, ""))
            cmd.Parameters.AddWithValue("@ExprY", If(curva.ExprY, ""))
            cmd.Parameters.AddWithValue("@ExprZ", If(curva.ExprZ, ""))
            cmd.Parameters.AddWithValue("@S0", curva.S0)
            cmd.Parameters.AddWithValue("@S1", curva.S1)
            cmd.Parameters.AddWithValue("@DS", curva.DS)
            cmd.Parameters.AddWithValue("@Parametri", If(curva.Parametri, ""))
            cmd.Parameters.AddWithValue("@ZOrder", curva.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(curva.Hide, 1, 0))
            ' @ID is added last, but it is bound by name, so its position in the parameter list
            ' does not matter.
            cmd.Parameters.AddWithValue("@ID", curva.ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the curve row by ID; an unknown ID affects no rows.
    ''' </summary>
    Public Sub DB_EliminaCurva(ID As Integer, Optional trans As SQLiteTransaction = Nothing)
        Dim deleteSql As String = "DELETE FROM Curve WHERE ID = @ID"
        Using cmd As New SQLiteCommand(deleteSql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

#End Region

End Module
