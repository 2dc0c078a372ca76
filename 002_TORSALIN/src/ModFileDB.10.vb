' Stores and loads drawing objects (dimension annotations in Quote, cubes in Cubi, spheres in
' Sfere, cylinders in Cilindri) through the shared SQLite connection cnn. Each routine builds a
' parameterized command on cnn and, when given a transaction, enlists the command in it so several
' calls can commit or roll back together. Colors are written as text through
' ModD3d25.ColorToString and read back with ModD3d25.StringToColor. Insert routines either let
' SQLite assign the ID or use a caller-supplied one, then write that ID back into the object. Read
' routines return Nothing when no row has the requested ID.
Imports System.Data.SQLite
Imports System.Drawing

Partial Public Module ModFileDB

    ''' <summary>
    ''' Aggiorna una quota nella tabella Quote.
    ''' </summary>
    Public Sub DB_ModificaQuota(ByVal q As Quota, Optional ByVal trans As SQLiteTransaction = Nothing)
        ' Bad input is rejected before any command is built. A missing object or an ID of zero or
        ' below raises an exception here instead of running an UPDATE that could never match a
        ' row.
        If q Is Nothing Then Throw New ArgumentNullException(NameOf(q))
        If q.ID <= 0 Then Throw New ArgumentException("ID Quota non valido.", NameOf(q))

        ' Every column except ID is overwritten, so the Quota must carry all current values, not
        ' only the changed ones. If no row has @ID, ExecuteNonQuery affects zero rows and no error
        ' is raised.
        Const updateQuery As String = "UPDATE Quote SET " &
        "IdOggettoPadre = @IdOggettoPadre, " &
        "X1 = @X1, " &
        "Y1 = @Y1, " &
        "Z1 = @Z1, " &
        "X2 = @X2, " &
        "Y2 = @Y2, " &
        "Z2 = @Z2, " &
        "TestoQuota = @TestoQuota, " &
        "Stile = @Stile, " &
        "Dimensione = @Dimensione, " &
        "Angolo = @Angolo, " &
        "Colore = @Colore, " &
        "FontName = @FontName, " &
        "FontSize = @FontSize, " &
        "FontStyle = @FontStyle, " &
        "ZOrder = @ZOrder, " &
        "Hide = @Hide " &
        "WHERE ID = @ID"

        Using cmd As New SQLiteCommand(updateQuery, cnn)
            ' With a transaction the UPDATE joins the caller's unit of work; when trans is
            ' Nothing, no transaction is assigned to the command.
            If trans IsNot Nothing Then cmd.Transaction = trans

            ' Prepara il font da salvare
            Dim fontToSave As Font = If(q.Carattere, New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point))

            ' Parametri
            cmd.Parameters.AddWithValue("@IdOggettoPadre", q.IdOggettoPadre)
            ' The two points are split into six REAL columns, X1..Z2; DB_LeggiQuota rebuilds
            ' Punto1 and Punto2 from the same column names.
            cmd.Parameters.AddWithValue("@X1", q.Punto1.X)
            cmd.Parameters.AddWithValue("@Y1", q.Punto1.Y)
            cmd.Parameters.AddWithValue("@Z1", q.Punto1.Z)
            cmd.Parameters.AddWithValue("@X2", q.Punto2.X)
            cmd.Parameters.AddWithValue("@Y2", q.Punto2.Y)
            cmd.Parameters.AddWithValue("@Z2", q.Punto2.Z)
            ' A null text is saved as an empty string, so the column is never NULL for rows
            ' written here.
            cmd.Parameters.AddWithValue("@TestoQuota", If(q.TestoQuota, String.Empty))
            cmd.Parameters.AddWithValue("@Stile", q.Stile)
            cmd.Parameters.AddWithValue("@Dimensione", q.Dimensione)
            cmd.Parameters.AddWithValue("@Angolo", q.Angolo)
            ' The color is saved as text; DB_LeggiQuota turns it back with StringToColor, so both
            ' converters must stay in step.
            cmd.Parameters.AddWithValue("@Colore", ModD3d25.ColorToString(q.Colore))
            ' The font is saved as name, size and style, and DB_LeggiQuota rebuilds it in
            ' GraphicsUnit.Point. Using SizeInPoints keeps the size correct even when the Font was
            ' created in another unit.
            cmd.Parameters.AddWithValue("@FontName", fontToSave.Name)
            cmd.Parameters.AddWithValue("@FontSize", fontToSave.SizeInPoints)
            ' The style flags are stored as their integer value, for example Bold Or Italic is 1
            ' Or 2, stored as 3.
            cmd.Parameters.AddWithValue("@FontStyle", CInt(fontToSave.Style))
            ' The fallback font is created only for this call, so it is disposed once its three
            ' values have been copied. A Font the caller supplied stays owned by q and is not
            ' disposed.
            If q.Carattere Is Nothing Then fontToSave.Dispose()
            cmd.Parameters.AddWithValue("@ZOrder", q.ZOrder)
            ' The Boolean is stored as 1 or 0 to match the INTEGER column; DB_LeggiQuota maps it
            ' back with CBool.
            cmd.Parameters.AddWithValue("@Hide", If(q.Hide, 1, 0))

            ' ID da usare per l'UPDATE
            cmd.Parameters.AddWithValue("@ID", q.ID)

            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Elimina una quota dal database.
    ''' </summary>
    Public Sub DB_EliminaQuota(ByVal id As Integer, Optional ByVal trans As SQLiteTransaction = Nothing)
        ' An ID of zero or below returns quietly, with no exception, unlike DB_ModificaQuota.
        If id <= 0 Then
            Exit Sub
        End If

        Const deleteQuery As String = "DELETE FROM Quote WHERE ID = @ID"
        Using cmd As New SQLiteCommand(deleteQuery, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", id)
            ' An ID with no matching row deletes nothing and raises no error.
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Crea la nuova tabella "Quote".
    ''' </summary>
    Private Sub DB_CreaTabellaQuota()
        ' Any failure while creating the table, for example a Quote table that already exists, is
        ' rethrown as a plain Exception. Only the original message text is kept in it.
        Try
            ' The column defaults (Dimensione 1.0, FontName Arial, FontSize 8.25, flags 0) match
            ' the fallbacks used by DB_ModificaQuota and DB_LeggiQuota. AUTOINCREMENT stops SQLite
            ' from reusing the IDs of deleted rows.
            Const createTableQuery As String = "CREATE TABLE Quote (
                ID Integer PRIMARY KEY AUTOINCREMENT,
                IdOggettoPadre Integer,
                X1 REAL,
                Y1 REAL,
                Z1 REAL,
                X2 REAL,
                Y2 REAL,
                Z2 REAL,
                TestoQuota TEXT,
                Stile TEXT,
                Dimensione REAL NOT NULL DEFAULT 1.0,
                Angolo REAL NOT NULL DEFAULT 0,
                Colore TEXT,
                FontName TEXT NOT NULL DEFAULT 'Arial',
                FontSize REAL NOT NULL DEFAULT 8.25,
                FontStyle INTEGER NOT NULL DEFAULT 0,
                ZOrder INTEGER NOT NULL DEFAULT 0,
                Hide INTEGER NOT NULL DEFAULT 0
            );"

            Using alterCmd As New SQLiteCommand(createTableQuery, cnn)
                alterCmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            Throw New Exception("Errore nell'aggiornamento dello schema DB: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a new Quota from the row with the given ID. NULL columns are replaced by defaults, so
    ''' rows with missing values still load; it returns Nothing when no row matches.
    ''' </summary>
    Public Function DB_LeggiQuota(ByVal id As Integer, Optional ByVal trans As SQLiteTransaction = Nothing) As Quota

        ' SELECT * is used with columns read by name, so the column order in the table does not
        ' matter.
        Const selectByIdQuery As String = "SELECT * FROM Quote WHERE ID = @ID"

        Using cmd As New SQLiteCommand(selectByIdQuery, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            cmd.Parameters.AddWithValue("@ID", id)

            Using dr As SQLiteDataReader = cmd.ExecuteReader()
                ' ID is the primary key, so at most one row can match and only the first is read.
                If dr.Read() Then

                    ' NULL font columns fall back to Arial, 8.25 points, Regular, the same font
                    ' DB_ModificaQuota saves when Carattere is Nothing.
                    Dim fontName As String = If(IsDBNull(dr("FontName")), "Arial", CStr(dr("FontName")))
                    Dim fontSize As Single = If(IsDBNull(dr("FontSize")), 8.25F, CSng(dr("FontSize")))
                    Dim stileFont As FontStyle = If(IsDBNull(dr("FontStyle")), FontStyle.Regular, CType(dr("FontStyle"), FontStyle))
                    Dim newFont As Font
                    ' If the stored values cannot build a Font, for example a size of zero or
                    ' below, the constructor throws. The catch then uses the default font, so a
                    ' bad font never stops the load.
                    Try
                        newFont = New Font(fontName, fontSize, stileFont, GraphicsUnit.Point)
                    Catch
                        newFont = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
                    End Try

                    ' Fallbacks for NULL values are: parent -1, coordinates 0, text "", Stile
                    ' "Obliquo", Dimensione 1, Angolo 0, black, ZOrder 0, not hidden. The new Font
                    ' belongs to the returned Quota.
                    Return New Quota With {
                        .ID = CInt(dr("ID")),
                        .IdOggettoPadre = If(IsDBNull(dr("IdOggettoPadre")), -1, CInt(dr("IdOggettoPadre"))),
                            .Punto1 = New Point3D(If(IsDBNull(dr("X1")), 0, CSng(dr("X1"))),
                                                  If(IsDBNull(dr("Y1")), 0, CSng(dr("Y1"))),
                                                  If(IsDBNull(dr("Z1")), 0, CSng(dr("Z1")))),
                            .Punto2 = New Point3D(If(IsDBNull(dr("X2")), 0, CSng(dr("X2"))),
                                                  If(IsDBNull(dr("Y2")), 0, CSng(dr("Y2"))),
                                                  If(IsDBNull(dr("Z2")), 0, CSng(dr("Z2")))),
                            .TestoQuota = If(IsDBNull(dr("TestoQuota")), "", CStr(dr("TestoQuota"))),
                            .Stile = If(IsDBNull(dr("Stile")), "Obliquo", CStr(dr("Stile"))),
                            .Dimensione = If(IsDBNull(dr("Dimensione")), 1.0F, CSng(dr("Dimensione"))),
                        .Angolo = If(IsDBNull(dr("Angolo")), 0.0F, CSng(dr("Angolo"))),
                            .Colore = If(IsDBNull(dr("Colore")), Color.Black, ModD3d25.StringToColor(CStr(dr("Colore")))),
                            .Carattere = newFont,
                            .ZOrder = If(IsDBNull(dr("ZOrder")), 0, CInt(dr("ZOrder"))),
                            .Hide = If(IsDBNull(dr("Hide")), False, CBool(dr("Hide")))
                                                  }
                End If
            End Using
        End Using
        ' Reached only when no row matched; callers must check for Nothing.
        Return Nothing
    End Function

    ''' <summary>
    ''' Salva (INSERT) un nuovo oggetto Cubo nella tabella Cubi del DB.
    ''' Se forcedId è >= 0, lo usa come ID esplicito, altrimenti lascia che venga generato in automatico.
    ''' </summary>
    ''' <param name="cubo">L'oggetto cubo da inserire.</param>
    ''' <param name="forcedId">ID del record da usare (-1 per autoincrement).</param>
    ''' <param name="trans">Transazione opzionale.</param>
    Public Sub DB_AggiungiCubo(ByVal cubo As Cubo, Optional ByVal forcedId As Integer = -1, Optional ByVal trans As SQLiteTransaction = Nothing)
        ' A forcedId of 0 or above picks the query with an explicit ID, while the default -1 lets
        ' SQLite assign one. For example, forcedId 42 inserts row 42 and sets cubo.ID to 42, but
        ' fails on the primary key if row 42 already exists. Otherwise cubo.ID becomes
        ' cnn.LastInsertRowId, the rowid of the latest insert on this connection; CInt throws if
        ' that rowid is beyond the Integer range.
        If cubo Is Nothing Then
            Throw New ArgumentNullException(NameOf(cubo))
        End If

        ' 1) Decidiamo se usare forcedId oppure no
        Dim usingForcedId As Boolean = (forcedId >= 0)

        ' Query senza ID (autoincrement)
        Const insertQuery As String = "INSERT INTO Cubi " &
        "(IdOggettoPadre, PosizioneX, PosizioneY, PosizioneZ, " &
        "Alfa, Beta, Gamma, Lato, " &
        "ColoreBaseInferiore, ColoreBaseSuperiore, ColoreLati, " &
        "Campitura, Immagine, MostraFacceNascoste, ZOrder, Hide) " &
        "VALUES (@Padre, @X, @Y, @Z, @Alfa, @Beta, @Gamma, @Lato, " &
        "@ColInf, @ColSup, @ColLati, @Camp, @Img, @MostraNasc, @ZOrder, @Hide)"

        ' Query con ID esplicito (forcedId)
        Const insertQueryWithID As String = "INSERT INTO Cubi " &
       "(ID, IdOggettoPadre, PosizioneX, PosizioneY, PosizioneZ, " &
       "Alfa, Beta, Gamma, Lato, " &
       "ColoreBaseInferiore, ColoreBaseSuperiore, ColoreLati, " &
       "Campitura, Immagine, MostraFacceNascoste, ZOrder, Hide) " &
       "VALUES (@ID, @Padre, @X, @Y, @Z, @Alfa, @Beta, @Gamma, @Lato, " &
       "@ColInf, @ColSup, @ColLati, @Camp, @Img, @MostraNasc, @ZOrder, @Hide)"

        ' 2) Sceglie la query in base a usingForcedId
        Dim query As String = If(usingForcedId, insertQueryWithID, insertQuery)

        ' Both queries list the same columns and differ only in ID, so any new column must be
        ' added to both and to DB_ModificaCubo.
        Using cmd As New SQLiteCommand(query, cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If

            ' Se usiamo forcedId, lo aggiungiamo ai parametri
            If usingForcedId Then
                ' @ID is added only for the forced query, because the autoincrement query has no
                ' @ID placeholder.
                cmd.Parameters.AddWithValue("@ID", forcedId)
            End If

            ' 3) Aggiungiamo gli altri parametri comuni
            cmd.Parameters.AddWithValue("@Padre", cubo.IdOggettoPadre)

            ' Posizione
            cmd.Parameters.AddWithValue("@X", cubo.Posizione.X)
            ' Position is split into PosizioneX, PosizioneY and PosizioneZ; DB_LeggiCubo rebuilds
            ' the Point3D from them.
            cmd.Parameters.AddWithValue("@Y", cubo.Posizione.Y)
            cmd.Parameters.AddWithValue("@Z", cubo.Posizione.Z)

            ' Angoli e Lato
            cmd.Parameters.AddWithValue("@Alfa", cubo.Alfa)
            ' The three angles and the side length go into REAL columns that DB_LeggiCubo reads
            ' back with CSng.
            cmd.Parameters.AddWithValue("@Beta", cubo.Beta)
            cmd.Parameters.AddWithValue("@Gamma", cubo.Gamma)
            cmd.Parameters.AddWithValue("@Lato", cubo.Lato)

            ' Colori
            cmd.Parameters.AddWithValue("@ColInf", ModD3d25.ColorToString(cubo.ColoreBaseInferiore))
            cmd.Parameters.AddWithValue("@ColSup", ModD3d25.ColorToString(cubo.ColoreBaseSuperiore))
            ' ColoreRifObj is stored in the ColoreLati column, and DB_LeggiCubo reads ColoreLati
            ' back into ColoreRifObj.
            cmd.Parameters.AddWithValue("@ColLati", ModD3d25.ColorToString(cubo.ColoreRifObj))

            ' Altri campi
            cmd.Parameters.AddWithValue("@Camp", If(cubo.Campitura, ""))
            ' Null strings are saved as "". DB_LeggiCubo calls CStr on these columns without a
            ' DBNull check, and CStr of DBNull throws.
            cmd.Parameters.AddWithValue("@Img", If(cubo.Immagine, ""))

            ' Flag (bool -> int)
            cmd.Parameters.AddWithValue("@MostraNasc", If(cubo.MostraFacceNascoste, 1, 0))

            ' ZOrder & Hide
            cmd.Parameters.AddWithValue("@ZOrder", cubo.ZOrder)
            ' DB_LeggiCubo reads this column with CBool, so any nonzero stored value loads as
            ' True.
            cmd.Parameters.AddWithValue("@Hide", cubo.Hide)

            ' Esegue l’inserimento
            cmd.ExecuteNonQuery()
        End Using

        ' 4) Se forcedId viene passato, l'ID viene già impostato
        cubo.ID = If(usingForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Aggiorna (facendo un UPDATE) i dati di un Cubo già esistente.
    ''' </summary>
    ''' <param name="cubo">Oggetto cubo da aggiornare (deve avere ID valorizzato).</param>
    Public Sub DB_ModificaCubo(ByVal cubo As Cubo, Optional ByVal trans As SQLiteTransaction = Nothing)
        ' Writes the same columns as DB_AggiungiCubo, keyed by cubo.ID. There is no Nothing check
        ' here, so a null cubo fails with NullReferenceException at the first property access.
        Const updateQuery As String =
            "UPDATE Cubi SET " &
            "IdOggettoPadre=@Padre, " &
            "PosizioneX=@X, PosizioneY=@Y, PosizioneZ=@Z, " &
            "Alfa=@Alfa, Beta=@Beta, Gamma=@Gamma, Lato=@Lato, " &
            "ColoreBaseInferiore=@ColInf, ColoreBaseSuperiore=@ColSup, " &
            "ColoreLati=@ColLati, " &
            "Campitura=@Camp, Immagine=@Img, " &
            "MostraFacceNascoste=@MostraNasc, " &
            "ZOrder=@ZOrder, Hide=@Hide " &
            "WHERE ID=@ID"

        Using cmd As New SQLiteCommand(updateQuery, cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If

            cmd.Parameters.AddWithValue("@Padre", cubo.IdOggettoPadre)

            ' Posizione
            cmd.Parameters.AddWithValue("@X", cubo.Posizione.X)
            cmd.Parameters.AddWithValue("@Y", cubo.Posizione.Y)
            cmd.Parameters.AddWithValue("@Z", cubo.Posizione.Z)

            ' Angoli e Lato
            cmd.Parameters.AddWithValue("@Alfa", cubo.Alfa)
            cmd.Parameters.AddWithValue("@Beta", cubo.Beta)
            cmd.Parameters.AddWithValue("@Gamma", cubo.Gamma)
            cmd.Parameters.AddWithValue("@Lato", cubo.Lato)

            ' Colori
            cmd.Parameters.AddWithValue("@ColInf", ModD3d25.ColorToString(cubo.ColoreBaseInferiore))
            cmd.Parameters.AddWithValue("@ColSup", ModD3d25.ColorToString(cubo.ColoreBaseSuperiore))
            cmd.Parameters.AddWithValue("@ColLati", ModD3d25.ColorToString(cubo.ColoreRifObj))

            ' Altri campi
            cmd.Parameters.AddWithValue("@Camp", If(cubo.Campitura, ""))
            cmd.Parameters.AddWithValue("@Img", If(cubo.Immagine, ""))

            ' Flag (bool -> int)
            cmd.Parameters.AddWithValue("@MostraNasc", If(cubo.MostraFacceNascoste, 1, 0))

            cmd.Parameters.AddWithValue("@ZOrder", cubo.ZOrder)
            ' Hide is written as 1 or 0 here.
            cmd.Parameters.AddWithValue("@Hide", If(cubo.Hide, 1, 0))

            ' ID per la WHERE
            cmd.Parameters.AddWithValue("@ID", cubo.ID)

            ' If cubo.ID matches no row, nothing changes and no error is raised.
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Elimina un Cubo dal database.
    ''' </summary>
    ''' <param name="IDcubo">L'ID del cubo da eliminare.</param>
    Public Sub DB_EliminaCubo(ByVal IDcubo As Integer, Optional ByVal trans As SQLiteTransaction = Nothing)
        ' The ID is not validated; an ID that is not in the table deletes nothing.
        Const deleteQuery As String = "DELETE FROM Cubi WHERE ID=@ID"
        Using cmd As New SQLiteCommand(deleteQuery, cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If
            cmd.Parameters.AddWithValue("@ID", IDcubo)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds a Cubo from its row with direct casts and no DBNull checks. A NULL in any column
    ''' read here makes CInt, CSng or CStr throw InvalidCastException. Rows written by
    ''' DB_AggiungiCubo fill every column read here.
    ''' </summary>
    Public Function DB_LeggiCubo(ByVal ID As Integer, Optional ByVal trans As SQLiteTransaction = Nothing) As Cubo

        Using cmd As New SQLiteCommand("SELECT * FROM Cubi WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If
            cmd.Parameters.AddWithValue("@ID", ID)
            Using reader = cmd.ExecuteReader()
                ' ID is the primary key, so at most one row is read.
                If reader.Read() Then
                    ' MostraFacceNascoste becomes True for any nonzero integer. The ColoreLati
                    ' column fills ColoreRifObj, mirroring the insert.
                    Dim c As New Cubo With {
                    .IdOggettoPadre = CInt(reader("IdOggettoPadre")),
                    .ZOrder = CInt(reader("ZOrder")),
                    .Posizione = New Point3D(CSng(reader("PosizioneX")), CSng(reader("PosizioneY")), CSng(reader("PosizioneZ"))),
                    .Alfa = CSng(reader("Alfa")),
                    .Beta = CSng(reader("Beta")),
                    .Gamma = CSng(reader("Gamma")),
                    .Lato = CSng(reader("Lato")),
                    .ColoreBaseInferiore = ModD3d25.StringToColor(CStr(reader("ColoreBaseInferiore"))),
                    .ColoreBaseSuperiore = ModD3d25.StringToColor(CStr(reader("ColoreBaseSuperiore"))),
                    .ColoreRifObj = ModD3d25.StringToColor(CStr(reader("ColoreLati"))),
                    .Campitura = CStr(reader("Campitura")),
                    .Immagine = CStr(reader("Immagine")),
                    .MostraFacceNascoste = CInt(reader("MostraFacceNascoste")) <> 0,
                    .Hide = CBool(reader("Hide")),
                    .ID = CInt(reader("ID"))
                }
                    Return c
                End If
            End Using
        End Using
        ' Nothing means no cube has this ID.
        Return Nothing
    End Function

    ''' <summary>
    ''' Salva (INSERT) una nuova Sfera nella tabella Sfere del DB.
    ''' </summary>
    ''' <param name="sfera">L'oggetto Sfera da inserire.</param>
    Public Sub DB_AggiungiSfera(ByVal sfera As Sfera, Optional forcedId As Integer = -1, Optional ByVal trans As SQLiteTransaction = Nothing)
        ' Uses the same ID rule as DB_AggiungiCubo: forcedId 0 or above is inserted as the
        ' explicit ID and copied into sfera.ID. Otherwise sfera.ID is taken from
        ' cnn.LastInsertRowId after the insert.
        If sfera Is Nothing Then
            Throw New ArgumentNullException(NameOf(sfera))
        End If
        ' 1) Decidiamo se usare forcedId oppure no
        Dim usingForcedId As Boolean = (forcedId >= 0)

        ' Query senza ID (autoincrement)
        Const insertQuery As String = "INSERT INTO Sfere " &
        "(IdOggettoPadre, CentroX, CentroY, CentroZ, Raggio, Colore, " &
        "Campitura, Immagine, MostraFacceNascoste, DisegnaLineeCostruzione, ZOrder, Hide) " &
        "VALUES (@Padre, @X, @Y, @Z, @Raggio, @Colore, @Campitura, @Immagine, @MostraNasc, @DisegnaLC, @ZOrder, @Hide)"

        ' Query con ID esplicito (forcedId)
        Const insertQueryWithID As String = "INSERT INTO Sfere " &
     "(ID, IdOggettoPadre, CentroX, CentroY, CentroZ, Raggio, Colore, " &
     "Campitura, Immagine, MostraFacceNascoste, DisegnaLineeCostruzione, ZOrder, Hide) " &
     "VALUES (@ID, @Padre, @X, @Y, @Z, @Raggio, @Colore, @Campitura, @Immagine, @MostraNasc, @DisegnaLC, @ZOrder, @Hide)"

        ' 2) Sceglie la query in base a usingForcedId
        Dim query As String = If(usingForcedId, insertQueryWithID, insertQuery)

        ' The two queries must keep matching column lists; changes also belong in DB_ModificaSfera
        ' and DB_LeggiSfera.
        Using cmd As New SQLiteCommand(query, cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If
            ' Se usiamo forcedId, lo aggiungiamo ai parametri
            If usingForcedId Then
                ' Added only when forcedId was chosen, since the autoincrement query has no @ID
                ' placeholder.
                cmd.Parameters.AddWithValue("@ID", forcedId)
            End If

            ' 3) Aggiungiamo gli altri parametri comuni
            cmd.Parameters.AddWithValue("@Padre", sfera.IdOggettoPadre)
            ' Punti e raggio
            cmd.Parameters.AddWithValue("@X", sfera.Centro.X)
            ' The center is split into CentroX, CentroY and CentroZ, which DB_LeggiSfera
            ' recombines into a Point3D.
            cmd.Parameters.AddWithValue("@Y", sfera.Centro.Y)
            cmd.Parameters.AddWithValue("@Z", sfera.Centro.Z)
            ' The radius goes into Raggio, which DB_LeggiSfera reads back with CSng.
            cmd.Parameters.AddWithValue("@Raggio", sfera.Raggio)

            ' Colori
            cmd.Parameters.AddWithValue("@Colore", ModD3d25.ColorToString(sfera.ColoreRifObj))

            ' Altri campi
            cmd.Parameters.AddWithValue("@Campitura", If(sfera.Campitura, ""))
            ' Empty strings replace Nothing, because DB_LeggiSfera applies CStr without a DBNull
            ' check.
            cmd.Parameters.AddWithValue("@Immagine", If(sfera.Immagine, ""))

            ' Flag (bool -> int)
            cmd.Parameters.AddWithValue("@MostraNasc", If(sfera.MostraFacceNascoste, 1, 0))
            ' Both flags are stored as 1 or 0, and DB_LeggiSfera maps them back with a nonzero
            ' test.
            cmd.Parameters.AddWithValue("@DisegnaLC", If(sfera.DisegnaLineeCostruzione, 1, 0))

            ' ZOrder & Hide
            cmd.Parameters.AddWithValue("@ZOrder", sfera.ZOrder)
            ' Hide is stored as 1 or 0 and read back with CBool.
            cmd.Parameters.AddWithValue("@Hide", If(sfera.Hide, 1, 0))

            ' Esegue l’inserimento
            cmd.ExecuteNonQuery()
        End Using

        ' 4) Se forcedId viene passato, l'ID viene già impostato
        sfera.ID = If(usingForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Aggiorna (facendo un UPDATE) i dati di una Sfera già esistente.
    ''' </summary>
    ''' <param name="sfera">Oggetto Sfera da aggiornare (deve avere ID valorizzato).</param>
    Public Sub DB_ModificaSfera(ByVal sfera As Sfera, Optional ByVal trans As SQLiteTransaction = Nothing)

        ' Overwrites every column except ID, using the same parameter names as DB_AggiungiSfera.
        ' There is no Nothing check, so a null sfera throws NullReferenceException.
        Const updateQuery As String =
            "UPDATE Sfere SET " &
            "IdOggettoPadre=@Padre, " &
            "CentroX=@X, CentroY=@Y, CentroZ=@Z, " &
            "Raggio=@Raggio, " &
            "Colore=@Colore, " &
            "Campitura=@Campitura, Immagine=@Immagine, " &
            "MostraFacceNascoste=@MostraNasc, " &
            "DisegnaLineeCostruzione=@DisegnaLC, " &
            "ZOrder=@ZOrder, Hide=@Hide " &
            "WHERE ID=@ID"

        Using cmd As New SQLiteCommand(updateQuery, cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If

            ' The parent ID is written unchanged, so moving the sphere to another parent happens
            ' through this column.
            cmd.Parameters.AddWithValue("@Padre", sfera.IdOggettoPadre)
            ' Punti e raggio
            cmd.Parameters.AddWithValue("@X", sfera.Centro.X)
            cmd.Parameters.AddWithValue("@Y", sfera.Centro.Y)
            cmd.Parameters.AddWithValue("@Z", sfera.Centro.Z)
            cmd.Parameters.AddWithValue("@Raggio", sfera.Raggio)

            ' Colori
            cmd.Parameters.AddWithValue("@Colore", ModD3d25.ColorToString(sfera.ColoreRifObj))

            ' Altri campi
            cmd.Parameters.AddWithValue("@Campitura", If(sfera.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(sfera.Immagine, ""))

            ' Flag (bool -> int)
            cmd.Parameters.AddWithValue("@MostraNasc", If(sfera.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@DisegnaLC", If(sfera.DisegnaLineeCostruzione, 1, 0))

            cmd.Parameters.AddWithValue("@ZOrder", sfera.ZOrder)
            ' Boolean flags use the same 1 or 0 encoding as the insert.
            cmd.Parameters.AddWithValue("@Hide", If(sfera.Hide, 1, 0))

            ' ID per la clausola WHERE
            cmd.Parameters.AddWithValue("@ID", sfera.ID)

            ' If sfera.ID matches no row, zero rows change and no error is raised.
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Elimina una Sfera dal database.
    ''' </summary>
    ''' <param name="IDsfera">ID della sfera da eliminare.</param>
    Public Sub DB_EliminaSfera(ByVal IDsfera As Integer, Optional ByVal trans As SQLiteTransaction = Nothing)
        ' The ID is not validated; a missing row simply means nothing is deleted.
        Const deleteQuery As String = "DELETE FROM Sfere WHERE ID=@ID"
        Using cmd As New SQLiteCommand(deleteQuery, cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If
            cmd.Parameters.AddWithValue("@ID", IDsfera)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Rebuilds a Sfera from the row with direct casts, so a NULL in any column read here throws
    ''' InvalidCastException. Rows created by DB_AggiungiSfera always have these columns filled.
    ''' </summary>
    Public Function DB_LeggiSfera(ByVal ID As Integer, Optional ByVal trans As SQLiteTransaction = Nothing) As Sfera

        Using cmd As New SQLiteCommand("SELECT * FROM Sfere WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If
            cmd.Parameters.AddWithValue("@ID", ID)
            Using reader = cmd.ExecuteReader()
                ' At most one row can match, because ID is the primary key.
                If reader.Read() Then
                    ' The single Colore column fills ColoreRifObj, and both flags become True for
                    ' any nonzero stored integer.
                    Dim s As New Sfera With {
                    .IdOggettoPadre = CInt(reader("IdOggettoPadre")),
                    .ZOrder = CInt(reader("ZOrder")),
                    .Centro = New Point3D(CSng(reader("CentroX")), CSng(reader("CentroY")), CSng(reader("CentroZ"))),
                    .Raggio = CSng(reader("Raggio")),
                    .ColoreRifObj = ModD3d25.StringToColor(CStr(reader("Colore"))),
                    .Campitura = CStr(reader("Campitura")),
                    .Immagine = CStr(reader("Immagine")),
                    .MostraFacceNascoste = CInt(reader("MostraFacceNascoste")) <> 0,
                    .DisegnaLineeCostruzione = CInt(reader("DisegnaLineeCostruzione")) <> 0,
                    .Hide = CBool(reader("Hide")),
                    .ID = CInt(reader("ID"))
                }
                    Return s
                End If
            End Using
        End Using
        ' Nothing is returned when no sphere has this ID.
        Return Nothing
    End Function

    ''' <summary>
    ''' Salva (INSERT) un nuovo Cilindro nella tabella Cilindri.
    ''' </summary>
    ''' <param name="cilindro">L'oggetto Cilindro da inserire.</param>
    Public Sub DB_AggiungiCilindro(ByVal cilindro As Cilindro, Optional forcedId As Integer = -1, Optional ByVal trans As SQLiteTransaction = Nothing)
        ' Uses the same forcedId rule as the cube and sphere inserts: 0 or above becomes the
        ' explicit ID. Otherwise cilindro.ID is set from cnn.LastInsertRowId once the insert runs.
        If cilindro Is Nothing Then
            Throw New ArgumentNullException(NameOf(cilindro))
        End If
        ' 1) Decidiamo se usare forcedId oppure no
        Dim usingForcedId As Boolean = (forcedId >= 0)

        ' Query senza ID (autoincrement)
        Const insertQuery As String = "INSERT INTO Cilindri " &
        "(IdOggettoPadre, Punto1X, Punto1Y, Punto1Z, Punto2X, Punto2Y, Punto2Z, " &
        "Raggio, ColoreBaseInferiore, ColoreBaseSuperiore, ColoreLati, " &
        "Campitura, Immagine, MostraFacceNascoste, DisegnaLineeCostruzione, ZOrder, Hide) " &
        "VALUES (@Padre, @X1, @Y1, @Z1, @X2, @Y2, @Z2, @Raggio, @ColInf, @ColSup, @ColLati, @Camp, @Img, " &
        "@MostraNasc, @DisegnaLC, @ZOrder, @Hide)"

        ' Query con ID esplicito (forcedId)
        Const insertQueryWithID As String = "INSERT INTO Cilindri " &
     "(ID, IdOggettoPadre, Punto1X, Punto1Y, Punto1Z, Punto2X, Punto2Y, Punto2Z," &
     " Raggio, ColoreBaseInferiore, ColoreBaseSuperiore, ColoreLati, " &
     "Campitura, Immagine, MostraFacceNascoste, DisegnaLineeCostruzione, ZOrder, Hide) " &
     "VALUES (@ID, @Padre, @X1, @Y1, @Z1, @X2, @Y2, @Z2, @Raggio, @ColInf, @ColSup, @ColLati, @Camp, @Img, " &
        "@MostraNasc, @DisegnaLC, @ZOrder, @Hide)"

        ' 2) Sceglie la query in base a usingForcedId
        Dim query As String = If(usingForcedId, insertQueryWithID, insertQuery)

        ' Both queries list the same columns apart from ID, so a schema change must touch both
        ' strings.
        Using cmd As New SQLiteCommand(query, cnn)
            If trans IsNot Nothing Then
                cmd.Transaction = trans
            End If

            ' Se usiamo forcedId, lo aggiungiamo ai parametri
            If usingForcedId Then
                ' @ID exists only in the forced query, so it is added only on that path.
                cmd.Parameters.AddWithValue("@ID", forcedId)
            End If
            ' The parent ID is stored in IdOggettoPadre for both query variants.
            cmd.Parameters.AddWithValue("@Padre", cilindro.IdOggettoPadre)
            ' Punti e raggio
            cmd.Parameters.AddWithValue("@X1", cilindro.Punto1.X)
            ' The cylinder is defined by two points stored as Punto1X..Punto2Z, plus the Raggio
            ' radius.
            cmd.Parameters.AddWithValue("@Y1", cilindro.Punto1.Y)
            cmd.Parameters.AddWithValue("@Z1", cilindro.Punto1.Z)
            cmd.Parameters.AddWithValue("@X2", cilindro.Punto2.X)
            cmd.Parameters.AddWithValue("@Y2", cilindro.Punto2.Y)
            cmd.Parameters.AddWithValue("@Z2", cilindro.Punto2.Z)
            cmd.Parameters.AddWithValue("@Raggio", cilindro.Raggio)

            ' Colori
            cmd.Parameters.AddWithValue("@ColInf", ModD3d25.ColorToString(cilindro.ColoreBaseInferiore))
            cmd.Parameters.AddWithValue("@ColSup", ModD3d25.ColorToString(cilindro.ColoreBaseSuperiore))
            ' ColoreRifObj is stored in the ColoreLati column, as with cubes.
            cmd.Parameters.AddWithValue("@ColLati", ModD3d25.ColorToString(cilindro.ColoreRifObj))

            ' Altri campi
            cmd.Parameters.AddWithValue("@Camp", If(cilindro.Campitura, ""))
            ' Nothing becomes "" so these text columns are not left NULL by this insert.
            cmd.Parameters.AddWithValue("@Img", If(cilindro.Immagine, ""))

            ' Flags
            cmd.Parameters.AddWithValue("@MostraNasc", If(cilindro.MostraFacceNascoste, 1, 0))
            ' Both flags are stored as 1 or 0 integers.
            cmd.Parameters.AddWithValue("@DisegnaLC", If(cilindro.DisegnaLineeCostruzione, 1, 0))

            cmd.Parameters.AddWithValue("@ZOrder", cilindro.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(cilindro.Hide, 1, 0))

            ' The new ID is read from the connection only after this insert, so no other insert on
            ' cnn may run in between.
            cmd.ExecuteNonQuery()
        End Using

        ' 4) Se forcedId viene passato, l'ID viene già impostato
        cilindro.ID = If(usingForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub


End Module
