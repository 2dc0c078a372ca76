' Stores four kinds of solid shape (cylinders, pyramids, cones, parallelepipeds) as rows in their
' own SQLite tables, with routines that insert, overwrite, delete or read a shape by ID. Every
' routine builds a parameterized command on the module-level connection cnn. When a transaction is
' passed, the command joins it, so a caller can group several writes and commit or roll them back
' together. Colours go through ColorToString on the way in and StringToColor on the way out, flags
' are stored as 1 or 0, and null strings become "". The insert routines write the new row's ID
' back into the object, and the update routines later use that ID as their WHERE key.
Imports System.Data.SQLite
Partial Public Module ModFileDB

    ''' <summary>
    ''' Overwrites every stored column of the cylinder row whose ID equals cilindro.ID with the
    ''' object's current values, so the object must already carry the ID of an existing row. If no
    ''' row has that ID, the UPDATE matches nothing and returns without error, because the
    ''' affected-row count from ExecuteNonQuery is not checked.
    ''' </summary>
    Public Sub DB_ModificaCilindro(cilindro As Cilindro, Optional trans As SQLiteTransaction = Nothing)
        Dim sqlUpdate As String = "UPDATE Cilindri " &
                          "SET IdOggettoPadre=@Padre, " &
                          "Punto1X=@X1, " &
                          "Punto1Y=@Y1, " &
                          "Punto1Z=@Z1, " &
                          "Punto2X=@X2, " &
                          "Punto2Y=@Y2, " &
                          "Punto2Z=@Z2, " &
                          "Raggio=@Raggio, " &
                          "ColoreBaseInferiore=@ColInf, " &
                          "ColoreBaseSuperiore=@ColSup, " &
                          "ColoreLati=@ColLati, " &
                          "Campitura=@Camp, " &
                          "Immagine=@Img, " &
                          "MostraFacceNascoste=@MostraNasc, " &
                          "DisegnaLineeCostruzione=@DisegnaLC, " &
                          "ZOrder=@ZOrder, " &
                          "Hide=@Hide " &
                          "WHERE ID=@ID"

        Using cmd As New SQLiteCommand(sqlUpdate, cnn)
            ' Without a transaction the command runs against cnn on its own. With one, it joins
            ' the caller's transaction, and nothing it writes is committed until the caller
            ' commits.
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@Padre", cilindro.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@X1", cilindro.Punto1.X)
            cmd.Parameters.AddWithValue("@Y1", cilindro.Punto1.Y)
            cmd.Parameters.AddWithValue("@Z1", cilindro.Punto1.Z)
            cmd.Parameters.AddWithValue("@X2", cilindro.Punto2.X)
            cmd.Parameters.AddWithValue("@Y2", cilindro.Punto2.Y)
            cmd.Parameters.AddWithValue("@Z2", cilindro.Punto2.Z)
            cmd.Parameters.AddWithValue("@Raggio", cilindro.Raggio)
            ' Colours are stored as the text produced by ColorToString, and DB_LeggiCilindro turns
            ' the same columns back with StringToColor, so the two conversions must stay in step.
            cmd.Parameters.AddWithValue("@ColInf", ColorToString(cilindro.ColoreBaseInferiore))
            cmd.Parameters.AddWithValue("@ColSup", ColorToString(cilindro.ColoreBaseSuperiore))
            ' The side colour is held in the object as ColoreRifObj but written to the column
            ' ColoreLati, and the read maps that column back to ColoreRifObj.
            cmd.Parameters.AddWithValue("@ColLati", ColorToString(cilindro.ColoreRifObj))
            ' A Nothing Campitura or Immagine is stored as "", so after a save and a read the
            ' property comes back as "" rather than Nothing.
            cmd.Parameters.AddWithValue("@Camp", If(cilindro.Campitura, ""))
            cmd.Parameters.AddWithValue("@Img", If(cilindro.Immagine, ""))
            ' Flags are written as the integers 1 or 0, and the read turns them back into Booleans
            ' by testing for a non-zero value.
            cmd.Parameters.AddWithValue("@MostraNasc", If(cilindro.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@DisegnaLC", If(cilindro.DisegnaLineeCostruzione, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", cilindro.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(cilindro.Hide, 1, 0))
            ' @ID is only the WHERE key: it selects the row, while every other parameter replaces
            ' a column.
            cmd.Parameters.AddWithValue("@ID", cilindro.ID)

            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Removes the cylinder row with the given ID. An ID that matches no row deletes nothing and
    ''' raises no error.
    ''' </summary>
    Public Sub DB_EliminaCilindro(IDcilindro As Integer, Optional trans As SQLiteTransaction = Nothing)
        Using cmd As New SQLiteCommand("DELETE FROM Cilindri WHERE ID=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", IDcilindro)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Loads one cylinder by ID, or returns Nothing when no row matches. Columns are fetched by
    ''' name from SELECT *, so these names must match the columns written by DB_ModificaCilindro.
    ''' </summary>
    Public Function DB_LeggiCilindro(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Cilindro
        Using cmd As New SQLiteCommand("SELECT * FROM Cilindri WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using r As SQLiteDataReader = cmd.ExecuteReader()
                If r.Read() Then
                    ' The six coordinates are read into locals first, then used to build the two
                    ' Point3D values inside the object initializer; CSng narrows each stored
                    ' number to Single.
                    Dim p1x = CSng(r("Punto1X"))
                    Dim p1y = CSng(r("Punto1Y"))
                    Dim p1z = CSng(r("Punto1Z"))
                    Dim p2x = CSng(r("Punto2X"))
                    Dim p2y = CSng(r("Punto2Y"))
                    Dim p2z = CSng(r("Punto2Z"))
                    ' A conversion throws if its column holds a value it cannot convert, for
                    ' instance NULL, because CStr and CInt do not accept DBNull. Hide is read with
                    ' CBool rather than the <> 0 test used for the other flags, but for the 1 or 0
                    ' written by the update both give the same result.
                    Return New Cilindro() With {
                    .IdOggettoPadre = CInt(r("IdOggettoPadre")),
                    .ZOrder = CInt(r("ZOrder")),
                    .Punto1 = New Point3D(p1x, p1y, p1z),
                    .Punto2 = New Point3D(p2x, p2y, p2z),
                    .Raggio = CSng(r("Raggio")),
                    .ColoreBaseInferiore = StringToColor(CStr(r("ColoreBaseInferiore"))),
                    .ColoreBaseSuperiore = StringToColor(CStr(r("ColoreBaseSuperiore"))),
                    .ColoreRifObj = StringToColor(CStr(r("ColoreLati"))),
                    .Campitura = CStr(r("Campitura")),
                    .Immagine = CStr(r("Immagine")),
                    .MostraFacceNascoste = (CInt(r("MostraFacceNascoste")) <> 0),
                    .DisegnaLineeCostruzione = (CInt(r("DisegnaLineeCostruzione")) <> 0),
                    .Hide = CBool(r("Hide")),
                    .ID = CInt(r("ID"))
                }
                End If
            End Using
        End Using
        ' Reached only when r.Read() found no row. The Return inside the If leaves both Using
        ' blocks, which dispose the reader and the command either way.
        Return Nothing
    End Function

    ''' <summary>
    ''' Inserts a pyramid and stores its ID back into p.ID. A forcedId of 0 or more is written as
    ''' the row's ID: forcedId = 12 inserts ID 12 and sets p.ID to 12. The default -1 leaves the ID
    ''' to SQLite, and p.ID becomes the rowid just generated, say 57.
    ''' </summary>
    Public Sub DB_AggiungiPiramide(p As Piramide, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If p Is Nothing Then Throw New ArgumentNullException(NameOf(p))

        ' Any negative value, not only the default -1, selects the path where SQLite assigns the
        ' ID.
        Dim useForcedId As Boolean = (forcedId >= 0)
        Dim sqlNoId As String =
        "INSERT INTO Piramidi " &
        "(IdOggettoPadre, CentroBaseX, CentroBaseY, CentroBaseZ, VerticeX, VerticeY, VerticeZ, " &
        " BaseLato, Angolo, ColoreBase, ColoreLati, Campitura, Immagine, " &
        " MostraFacceNascoste, ZOrder, Hide) " &
        "VALUES (@Padre, @CBX, @CBY, @CBZ, @VX, @VY, @VZ, @BaseLato, @Angolo, @ColBase, @ColLati, @Campitura, @Immagine, @MostraNasc, @ZOrder, @Hide)"

        ' This is the same statement with ID added as a leading column, so the two strings must
        ' keep their column lists and value lists in step.
        Dim sqlWithId As String =
        "INSERT INTO Piramidi " &
        "(ID, IdOggettoPadre, CentroBaseX, CentroBaseY, CentroBaseZ, VerticeX, VerticeY, VerticeZ, " &
        " BaseLato, Angolo, ColoreBase, ColoreLati, Campitura, Immagine, " &
        " MostraFacceNascoste, ZOrder, Hide) " &
        "VALUES (@ID, @Padre, @CBX, @CBY, @CBZ, @VX, @VY, @VZ, @BaseLato, @Angolo, @ColBase, @ColLati, @Campitura, @Immagine, @MostraNasc, @ZOrder, @Hide)"

        Using cmd As New SQLiteCommand(If(useForcedId, sqlWithId, sqlNoId), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            ' @ID is added only when the chosen statement names it, which keeps the parameter set
            ' matched to the SQL.
            If useForcedId Then cmd.Parameters.AddWithValue("@ID", forcedId)

            ' solo campi di Piramide
            cmd.Parameters.AddWithValue("@Padre", p.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@CBX", p.CentroBase.X)
            cmd.Parameters.AddWithValue("@CBY", p.CentroBase.Y)
            cmd.Parameters.AddWithValue("@CBZ", p.CentroBase.Z)
            cmd.Parameters.AddWithValue("@VX", p.Vertice.X)
            cmd.Parameters.AddWithValue("@VY", p.Vertice.Y)
            cmd.Parameters.AddWithValue("@VZ", p.Vertice.Z)
            cmd.Parameters.AddWithValue("@BaseLato", p.BaseLato)
            cmd.Parameters.AddWithValue("@Angolo", p.Angolo)
            ' ColoreRifObj supplies the ColoreLati column, here and in DB_ModificaPiramide and
            ' DB_LeggiPiramide.
            cmd.Parameters.AddWithValue("@ColBase", ColorToString(p.ColoreBase))
            cmd.Parameters.AddWithValue("@ColLati", ColorToString(p.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Campitura", If(p.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(p.Immagine, ""))
            ' Pyramids store no DisegnaLineeCostruzione flag, unlike cylinders and cones.
            cmd.Parameters.AddWithValue("@MostraNasc", If(p.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", p.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(p.Hide, 1, 0))

            cmd.ExecuteNonQuery()
        End Using

        ' LastInsertRowId is read from cnn after the command has been disposed. It still reports
        ' this insert's rowid as long as no other insert runs on cnn in between. CInt throws
        ' OverflowException if that rowid exceeds Int32.MaxValue.
        p.ID = If(useForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Overwrites the pyramid row identified by Piramide.ID with all of the object's stored fields.
    ''' An ID that matches no row updates nothing and raises no error.
    ''' </summary>
    Public Sub DB_ModificaPiramide(Piramide As Piramide, Optional trans As SQLiteTransaction = Nothing)

        ' The SET list must name the same columns as the insert; otherwise a field saved on insert
        ' would no longer be refreshed by later edits.
        Dim sqlUpdate As String = "UPDATE Piramidi " &
                          "SET IdOggettoPadre=@Padre, CentroBaseX=@CBX, CentroBaseY=@CBY, CentroBaseZ=@CBZ, " &
                          "VerticeX=@VX, VerticeY=@VY, VerticeZ=@VZ, " &
                          "BaseLato=@BaseLato, Angolo=@Angolo, " &
                          "ColoreBase=@ColBase, ColoreLati=@ColLati, " &
                          "Campitura=@Campitura, Immagine=@Immagine, " &
                          "MostraFacceNascoste=@MostraNasc, ZOrder=@ZOrder, Hide=@Hide " &
                          "WHERE ID=@ID"

        Using cmd As New SQLiteCommand(sqlUpdate, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            cmd.Parameters.AddWithValue("@Padre", Piramide.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@CBX", Piramide.CentroBase.X)
            cmd.Parameters.AddWithValue("@CBY", Piramide.CentroBase.Y)
            cmd.Parameters.AddWithValue("@CBZ", Piramide.CentroBase.Z)
            cmd.Parameters.AddWithValue("@VX", Piramide.Vertice.X)
            cmd.Parameters.AddWithValue("@VY", Piramide.Vertice.Y)
            cmd.Parameters.AddWithValue("@VZ", Piramide.Vertice.Z)
            cmd.Parameters.AddWithValue("@BaseLato", Piramide.BaseLato)
            cmd.Parameters.AddWithValue("@Angolo", Piramide.Angolo)
            cmd.Parameters.AddWithValue("@ColBase", ColorToString(Piramide.ColoreBase))
            cmd.Parameters.AddWithValue("@ColLati", ColorToString(Piramide.ColoreRifObj))
            ' As in DB_AggiungiPiramide, Campitura and Immagine are stored as "" when they are
            ' Nothing.
            cmd.Parameters.AddWithValue("@Campitura", If(Piramide.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(Piramide.Immagine, ""))
            cmd.Parameters.AddWithValue("@MostraNasc", If(Piramide.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", Piramide.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(Piramide.Hide, 1, 0))
            ' Piramide.ID, filled in by DB_AggiungiPiramide or DB_LeggiPiramide, selects the row
            ' to overwrite.
            cmd.Parameters.AddWithValue("@ID", Piramide.ID)

            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by ID only, inside trans when one is given. A missing ID is silently ignored.
    ''' </summary>
    Public Sub DB_EliminaPiramide(IDPiramide As Integer, Optional trans As SQLiteTransaction = Nothing)

        Using cmd As New SQLiteCommand("DELETE FROM Piramidi WHERE ID=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", IDPiramide)
            cmd.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Returns the pyramid with the given ID, or Nothing when none exists. The returned object
    ''' carries the row's ID, so it can be passed straight to DB_ModificaPiramide.
    ''' </summary>
    Public Function DB_LeggiPiramide(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Piramide

        Using cmd As New SQLiteCommand("SELECT * FROM Piramidi WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using r As SQLiteDataReader = cmd.ExecuteReader()
                If r.Read() Then
                    ' Estrai le coordinate prima dell'inizializzazione
                    Dim repuntoX As Single = CSng(r("CentroBaseX"))
                    Dim repuntoY As Single = CSng(r("CentroBaseY"))
                    Dim repuntoZ As Single = CSng(r("CentroBaseZ"))
                    Dim Vertice1X As Single = CSng(r("VerticeX"))
                    Dim Vertice1Y As Single = CSng(r("VerticeY"))
                    Dim Vertice1Z As Single = CSng(r("VerticeZ"))
                    ' Campitura and Immagine come back as "" rather than Nothing when they were
                    ' saved as Nothing. Hide goes through CBool while MostraFacceNascoste is
                    ' tested with <> 0, but for the 1 or 0 the write routines store, both yield
                    ' the same Boolean.
                    Return New Piramide() With {
                    .IdOggettoPadre = CInt(r("IdOggettoPadre")),
                    .ZOrder = CInt(r("ZOrder")),
                    .CentroBase = New Point3D(repuntoX, repuntoY, repuntoZ),
                    .Vertice = New Point3D(Vertice1X, Vertice1Y, Vertice1Z),
                    .BaseLato = CSng(r("BaseLato")),
                    .Angolo = CSng(r("Angolo")),
                    .ColoreBase = StringToColor(CStr(r("ColoreBase"))),
                    .ColoreRifObj = StringToColor(CStr(r("ColoreLati"))),
                    .Campitura = CStr(r("Campitura")),
                    .Immagine = CStr(r("Immagine")),
                    .MostraFacceNascoste = (CInt(r("MostraFacceNascoste")) <> 0),
                    .Hide = CBool(r("Hide")),
                    .ID = CInt(r("ID"))
                }
                End If
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Inserts a cone with the same forced-ID rule as DB_AggiungiPiramide: a forcedId of 0 or more
    ''' is written as the row's ID; otherwise SQLite assigns one, and it is copied into c.ID.
    ''' </summary>
    Public Sub DB_AggiungiCono(c As Cono, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If c Is Nothing Then Throw New ArgumentNullException(NameOf(c))

        Dim useForcedId As Boolean = (forcedId >= 0)
        Dim sqlNoId As String =
        "INSERT INTO Coni " &
        "(IdOggettoPadre, CentroBaseX, CentroBaseY, CentroBaseZ, VerticeX, VerticeY, VerticeZ, " &
        " Raggio, ColoreBase, ColoreLaterale, Campitura, Immagine, " &
        " MostraFacceNascoste, DisegnaLineeCostruzione, ZOrder, Hide) " &
        "VALUES (@Padre, @CBX, @CBY, @CBZ, @VX, @VY, @VZ, @Raggio, @ColBase, @ColLat, @Campitura, @Immagine, @MostraNasc, @DisegnaLC, @ZOrder, @Hide)"

        Dim sqlWithId As String =
        "INSERT INTO Coni " &
        "(ID, IdOggettoPadre, CentroBaseX, CentroBaseY, CentroBaseZ, VerticeX, VerticeY, VerticeZ, " &
        " Raggio, ColoreBase, ColoreLaterale, Campitura, Immagine, " &
        " MostraFacceNascoste, DisegnaLineeCostruzione, ZOrder, Hide) " &
        "VALUES (@ID, @Padre, @CBX, @CBY, @CBZ, @VX, @VY, @VZ, @Raggio, @ColBase, @ColLat, @Campitura, @Immagine, @MostraNasc, @DisegnaLC, @ZOrder, @Hide)"

        Using cmd As New SQLiteCommand(If(useForcedId, sqlWithId, sqlNoId), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            If useForcedId Then cmd.Parameters.AddWithValue("@ID", forcedId)

            ' solo campi di Cono
            cmd.Parameters.AddWithValue("@Padre", c.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@CBX", c.CentroBase.X)
            cmd.Parameters.AddWithValue("@CBY", c.CentroBase.Y)
            cmd.Parameters.AddWithValue("@CBZ", c.CentroBase.Z)
            cmd.Parameters.AddWithValue("@VX", c.Vertice.X)
            cmd.Parameters.AddWithValue("@VY", c.Vertice.Y)
            cmd.Parameters.AddWithValue("@VZ", c.Vertice.Z)
            cmd.Parameters.AddWithValue("@Raggio", c.Raggio)
            cmd.Parameters.AddWithValue("@ColBase", ColorToString(c.ColoreBase))
            ' For cones the side colour goes to the column ColoreLaterale, not ColoreLati as for
            ' the other shapes. DB_ModificaCono and DB_LeggiCono use the same column name.
            cmd.Parameters.AddWithValue("@ColLat", ColorToString(c.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Campitura", If(c.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(c.Immagine, ""))
            cmd.Parameters.AddWithValue("@MostraNasc", If(c.MostraFacceNascoste, 1, 0))
            ' Cones, like cylinders, keep the DisegnaLineeCostruzione flag, stored as 1 or 0.
            cmd.Parameters.AddWithValue("@DisegnaLC", If(c.DisegnaLineeCostruzione, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", c.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(c.Hide, 1, 0))

            cmd.ExecuteNonQuery()
        End Using

        ' The ID is assigned only after ExecuteNonQuery returns, so if the insert throws, c.ID
        ' keeps its previous value.
        c.ID = If(useForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Overwrites the cone row whose ID equals Cono.ID. Campitura and Immagine get the same ""
    ''' substitution for Nothing that the insert applies.
    ''' </summary>
    Public Sub DB_ModificaCono(Cono As Cono, Optional trans As SQLiteTransaction = Nothing)

        Dim sqlUpdate As String = "UPDATE Coni " &
                          "SET IdOggettoPadre=@Padre, CentroBaseX=@CBX, CentroBaseY=@CBY, CentroBaseZ=@CBZ, " &
                          "VerticeX=@VX, VerticeY=@VY, VerticeZ=@VZ, " &
                          "Raggio=@Raggio, " &
                          "ColoreBase=@ColBase, ColoreLaterale=@ColLat, " &
                          "Campitura=@Campitura, Immagine=@Immagine, " &
                          "MostraFacceNascoste=@MostraNasc, DisegnaLineeCostruzione=@DisegnaLC, " &
                          "ZOrder=@ZOrder, Hide=@Hide " &
                          "WHERE ID=@ID"

        Using cmd As New SQLiteCommand(sqlUpdate, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            ' As in the other updates, the row is overwritten whole; every field must hold its
            ' intended value, not only the one being edited.
            cmd.Parameters.AddWithValue("@Padre", Cono.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@CBX", Cono.CentroBase.X)
            cmd.Parameters.AddWithValue("@CBY", Cono.CentroBase.Y)
            cmd.Parameters.AddWithValue("@CBZ", Cono.CentroBase.Z)
            cmd.Parameters.AddWithValue("@VX", Cono.Vertice.X)
            cmd.Parameters.AddWithValue("@VY", Cono.Vertice.Y)
            cmd.Parameters.AddWithValue("@VZ", Cono.Vertice.Z)
            cmd.Parameters.AddWithValue("@Raggio", Cono.Raggio)
            cmd.Parameters.AddWithValue("@ColBase", ColorToString(Cono.ColoreBase))
            cmd.Parameters.AddWithValue("@ColLat", ColorToString(Cono.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Campitura", If(Cono.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(Cono.Immagine, ""))
            cmd.Parameters.AddWithValue("@MostraNasc", If(Cono.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@DisegnaLC", If(Cono.DisegnaLineeCostruzione, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", Cono.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(Cono.Hide, 1, 0))
            cmd.Parameters.AddWithValue("@ID", Cono.ID)

            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the cone row with the given ID. Nothing happens and no error is raised when no row
    ''' matches.
    ''' </summary>
    Public Sub DB_EliminaCono(IDCono As Integer, Optional trans As SQLiteTransaction = Nothing)

        Using cmd As New SQLiteCommand("DELETE FROM Coni WHERE ID=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", IDCono)
            cmd.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Returns Nothing when no cone row has the given ID. Otherwise it builds a Cono from the row,
    ''' mapping ColoreLaterale to ColoreRifObj and turning the 1 or 0 flag columns back into
    ''' Booleans.
    ''' </summary>
    Public Function DB_LeggiCono(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Cono

        Using cmd As New SQLiteCommand("SELECT * FROM Coni WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using r As SQLiteDataReader = cmd.ExecuteReader()
                If r.Read() Then
                    ' Estrai le coordinate prima dell'inizializzazione
                    Dim repuntoX As Single = CSng(r("CentroBaseX"))
                    Dim repuntoY As Single = CSng(r("CentroBaseY"))
                    Dim repuntoZ As Single = CSng(r("CentroBaseZ"))
                    Dim Vertice1X As Single = CSng(r("VerticeX"))
                    Dim Vertice1Y As Single = CSng(r("VerticeY"))
                    Dim Vertice1Z As Single = CSng(r("VerticeZ"))
                    Return New Cono() With {
                    .IdOggettoPadre = CInt(r("IdOggettoPadre")),
                    .ZOrder = CInt(r("ZOrder")),
                    .CentroBase = New Point3D(repuntoX, repuntoY, repuntoZ),
                    .Vertice = New Point3D(Vertice1X, Vertice1Y, Vertice1Z),
                    .Raggio = CSng(r("Raggio")),
                    .ColoreBase = StringToColor(CStr(r("ColoreBase"))),
                    .ColoreRifObj = StringToColor(CStr(r("ColoreLaterale"))),
                    .Campitura = CStr(r("Campitura")),
                    .Immagine = CStr(r("Immagine")),
                    .MostraFacceNascoste = (CInt(r("MostraFacceNascoste")) <> 0),
                    .DisegnaLineeCostruzione = (CInt(r("DisegnaLineeCostruzione")) <> 0),
                    .Hide = CBool(r("Hide")),
                    .ID = CInt(r("ID"))
                }
                End If
            End Using
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Inserts a parallelepiped, described by a position, the three values Alfa, Beta and Gamma,
    ''' and three lengths. It uses the same forced-ID rule as the other inserts, and the resulting
    ''' ID ends up in p.ID.
    ''' </summary>
    Public Sub DB_AggiungiParallelepipedo(p As Parallelepipedo, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If p Is Nothing Then Throw New ArgumentNullException(NameOf(p))

        Dim useForcedId As Boolean = (forcedId >= 0)
        Dim sqlNoId As String =
        "INSERT INTO Parallelepipedi " &
        "(IdOggettoPadre, PosizioneX, PosizioneY, PosizioneZ, Alfa, Beta, Gamma, " &
        "Lunghezza, Larghezza, Altezza, " &
        "ColoreBaseInferiore, ColoreBaseSuperiore, ColoreLati, " &
        "Campitura, Immagine, MostraFacceNascoste, ZOrder, Hide) " &
        "VALUES (@Padre, @X, @Y, @Z, @Alfa, @Beta, @Gamma, @Lun, @Lar, @Alt, " &
        "@ColInf, @ColSup, @ColLati, @Camp, @Img, @MostraNasc, @ZOrder, @Hide)"

        Dim sqlWithId As String =
        "INSERT INTO Parallelepipedi " &
        "(ID, IdOggettoPadre, PosizioneX, PosizioneY, PosizioneZ, Alfa, Beta, Gamma, " &
        "Lunghezza, Larghezza, Altezza, " &
        "ColoreBaseInferiore, ColoreBaseSuperiore, ColoreLati, " &
        "Campitura, Immagine, MostraFacceNascoste, ZOrder, Hide) " &
        "VALUES (@ID, @Padre, @X, @Y, @Z, @Alfa, @Beta, @Gamma, @Lun, @Lar, @Alt, " &
        "@ColInf, @ColSup, @ColLati, @Camp, @Img, @MostraNasc, @ZOrder, @Hide)"

        Using cmd As New SQLiteCommand(If(useForcedId, sqlWithId, sqlNoId), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            ' Adding @ID only for sqlWithId keeps the parameter set matched to the chosen
            ' statement.
            If useForcedId Then cmd.Parameters.AddWithValue("@ID", forcedId)

            ' solo parametri del base Parallelepipedo
            cmd.Parameters.AddWithValue("@Padre", p.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@X", p.Posizione.X)
            cmd.Parameters.AddWithValue("@Y", p.Posizione.Y)
            cmd.Parameters.AddWithValue("@Z", p.Posizione.Z)
            cmd.Parameters.AddWithValue("@Alfa", p.Alfa)
            cmd.Parameters.AddWithValue("@Beta", p.Beta)
            cmd.Parameters.AddWithValue("@Gamma", p.Gamma)
            cmd.Parameters.AddWithValue("@Lun", p.Lunghezza)
            cmd.Parameters.AddWithValue("@Lar", p.Larghezza)
            cmd.Parameters.AddWithValue("@Alt", p.Altezza)
            ' The bottom, top and side colours go to three separate text columns; the side colour
            ' is taken from ColoreRifObj.
            cmd.Parameters.AddWithValue("@ColInf", ColorToString(p.ColoreBaseInferiore))
            cmd.Parameters.AddWithValue("@ColSup", ColorToString(p.ColoreBaseSuperiore))
            cmd.Parameters.AddWithValue("@ColLati", ColorToString(p.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Camp", If(p.Campitura, ""))
            cmd.Parameters.AddWithValue("@Img", If(p.Immagine, ""))
            cmd.Parameters.AddWithValue("@MostraNasc", If(p.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", p.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(p.Hide, 1, 0))

            cmd.ExecuteNonQuery()
        End Using

        ' A CInt overflow or a failed insert leaves p.ID unchanged, because this assignment runs
        ' only after ExecuteNonQuery has succeeded.
        p.ID = If(useForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Overwrites every stored column of the parallelepiped row whose ID equals parallelepipedo.ID.
    ''' If no row matches, nothing changes and no error is raised.
    ''' </summary>
    Public Sub DB_ModificaParallelepipedo(parallelepipedo As Parallelepipedo, Optional trans As SQLiteTransaction = Nothing)
        Dim sqlUpdate As String = "UPDATE Parallelepipedi " &
                          "SET IdOggettoPadre=@Padre, " &
                          "PosizioneX=@X, PosizioneY=@Y, PosizioneZ=@Z, " &
                          "Alfa=@Alfa, Beta=@Beta, Gamma=@Gamma, " &
                          "Lunghezza=@Lun, Larghezza=@Lar, Altezza=@Alt, " &
                          "ColoreBaseInferiore=@ColInf, ColoreBaseSuperiore=@ColSup, " &
                          "ColoreLati=@ColLati, " &
                          "Campitura=@Camp, Immagine=@Img, " &
                          "MostraFacceNascoste=@MostraNasc, " &
                          "ZOrder=@ZOrder, Hide=@Hide " &
                          "WHERE ID=@ID"

        Using cmd As New SQLiteCommand(sqlUpdate, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            cmd.Parameters.AddWithValue("@Padre", parallelepipedo.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@X", parallelepipedo.Posizione.X)
            cmd.Parameters.AddWithValue("@Y", parallelepipedo.Posizione.Y)
            cmd.Parameters.AddWithValue("@Z", parallelepipedo.Posizione.Z)
            cmd.Parameters.AddWithValue("@Alfa", parallelepipedo.Alfa)
            cmd.Parameters.AddWithValue("@Beta", parallelepipedo.Beta)
            cmd.Parameters.AddWithValue("@Gamma", parallelepipedo.Gamma)
            cmd.Parameters.AddWithValue("@Lun", parallelepipedo.Lunghezza)
            cmd.Parameters.AddWithValue("@Lar", parallelepipedo.Larghezza)
            cmd.Parameters.AddWithValue("@Alt", parallelepipedo.Altezza)
            cmd.Parameters.AddWithValue("@ColInf", ColorToString(parallelepipedo.ColoreBaseInferiore))
            cmd.Parameters.AddWithValue("@ColSup", ColorToString(parallelepipedo.ColoreBaseSuperiore))
            cmd.Parameters.AddWithValue("@ColLati", ColorToString(parallelepipedo.ColoreRifObj))
            ' Nothing values are written as "" here too, matching the insert.
            cmd.Parameters.AddWithValue("@Camp", If(parallelepipedo.Campitura, ""))
            cmd.Parameters.AddWithValue("@Img", If(parallelepipedo.Immagine, ""))
            cmd.Parameters.AddWithValue("@MostraNasc", If(parallelepipedo.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", parallelepipedo.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(parallelepipedo.Hide, 1, 0))
            cmd.Parameters.AddWithValue("@ID", parallelepipedo.ID)

            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the parallelepiped with the given ID, inside trans when one is given. A missing ID
    ''' is ignored.
    ''' </summary>
    Public Sub DB_EliminaParallelepipedo(IDParallelepipedo As Integer, Optional trans As SQLiteTransaction = Nothing)
        Using cmd As New SQLiteCommand("DELETE FROM Parallelepipedi WHERE ID=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", IDParallelepipedo)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

End Module
