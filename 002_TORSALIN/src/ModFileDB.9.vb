' Saves and loads drawing elements (arcs, texts, images and dimensions) as rows of SQLite tables
' through the module-level connection cnn. Each method builds one parameterized command and, when
' a transaction is passed, attaches it to that transaction, so several calls can be committed or
' rolled back together. The insert methods choose between two SQL texts: a forcedId of zero or
' more writes that exact ID, and otherwise SQLite assigns the ID, which is read back with
' LastInsertRowId. In both cases the ID is copied onto the object. Fonts are split into name,
' size-in-points and style columns, colors go through ColorToString and StringToColor, and
' booleans are stored as integers; the read methods rebuild objects from these columns and return
' Nothing when no row matches.
Imports System.Data.SQLite
Imports System.Drawing
Partial Public Module ModFileDB

    ''' <summary>
    ''' Loads one arc by ID. Every column is cast directly with no DBNull check, so a NULL in any
    ''' column makes the cast throw instead of yielding a default, unlike DB_LeggiTesto and
    ''' DB_LeggiImmagine. The ColoreRiempimento column fills the ColoreRifObj property, and any
    ''' nonzero Hide value becomes True.
    ''' </summary>
    Public Function DB_LeggiArco(id As Integer, Optional trans As SQLiteTransaction = Nothing) As Arco
        Using cmd As New SQLiteCommand("SELECT * FROM Archi WHERE ID = @ID", cnn)
            ' With a transaction attached, the read also sees rows written earlier in that same
            ' uncommitted transaction.
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", id)
            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    Return New Arco() With {
                        .ID = CInt(reader("ID")),
                        .Centro = New Point3D(CSng(reader("CentroX")), CSng(reader("CentroY")), CSng(reader("CentroZ"))),
                        .PuntoInizio = New Point3D(CSng(reader("PuntoInizioX")), CSng(reader("PuntoInizioY")), CSng(reader("PuntoInizioZ"))),
                        .PuntoFine = New Point3D(CSng(reader("PuntoFineX")), CSng(reader("PuntoFineY")), CSng(reader("PuntoFineZ"))),
                        .TipoLinea = CStr(reader("TipoLinea")),
                        .SpessoreLinea = CSng(reader("SpessoreLinea")),
                        .ColoreLinea = StringToColor(CStr(reader("ColoreLinea"))),
                        .Campitura = CStr(reader("Campitura")),
                        .ColoreRifObj = StringToColor(CStr(reader("ColoreRiempimento"))),
                        .Immagine = CStr(reader("Immagine")),
                        .IdOggettoPadre = CInt(reader("IdOggettoPadre")),
                        .ZOrder = CInt(reader("ZOrder")),
                        .Hide = CInt(reader("Hide")) <> 0
                    }
                Else
                    ' No row has this ID; callers must test for Nothing before using the result.
                    Return Nothing
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Inserts a text and writes the resulting ID back into t.ID. For example, forcedId = 12 uses
    ''' sqlWithId and sets t.ID to 12, while the default -1 uses sqlNoId and sets t.ID to the rowid
    ''' SQLite generated.
    ''' </summary>
    Public Sub DB_AggiungiTesto(t As Testo, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If t Is Nothing Then Throw New ArgumentNullException(NameOf(t))

        ' Zero counts as a forced ID; only negative values let the database choose.
        Dim useForcedId As Boolean = (forcedId >= 0)
        Dim sqlNoId As String = "INSERT INTO Testi (IdOggettoPadre, PosizioneX, PosizioneY, PosizioneZ, " &
                          "Alfa, Beta, Gamma, nCarRiga, Interlinea, Contenuto, " &
                          "FontName, FontSize, FontStyle, Colore, SfondoOpaco, ColoreSfondo, ZOrder, Hide) " &
                          "VALUES (@IdOggettoPadre, @PosizioneX, @PosizioneY, @PosizioneZ, " &
                          "@Alfa, @Beta, @Gamma, @nCarRiga, @Interlinea, @Contenuto, " &
                          "@FontName, @FontSize, @FontStyle, @Colore, @SfondoOpaco, @ColoreSfondo, @ZOrder, @Hide)"

        Dim sqlWithId As String = "INSERT INTO Testi (ID, IdOggettoPadre, PosizioneX, PosizioneY, PosizioneZ, " &
                              "Alfa, Beta, Gamma, nCarRiga, Interlinea, Contenuto, " &
                              "FontName, FontSize, FontStyle, Colore, SfondoOpaco, ColoreSfondo, ZOrder, Hide) " &
                              "VALUES (@ID, @IdOggettoPadre, @PosizioneX, @PosizioneY, @PosizioneZ, " &
                              "@Alfa, @Beta, @Gamma, @nCarRiga, @Interlinea, @Contenuto, " &
                              "@FontName, @FontSize, @FontStyle, @Colore, @SfondoOpaco, @ColoreSfondo, @ZOrder, @Hide)"

        ' The two SQL texts differ only in the ID column and the @ID parameter, so @ID is bound
        ' only when sqlWithId is used.
        Using cmd As New SQLiteCommand(If(useForcedId, sqlWithId, sqlNoId), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            If useForcedId Then cmd.Parameters.AddWithValue("@ID", forcedId)
            cmd.Parameters.AddWithValue("@IdOggettoPadre", t.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@PosizioneX", t.Posizione.X)
            cmd.Parameters.AddWithValue("@PosizioneY", t.Posizione.Y)
            cmd.Parameters.AddWithValue("@PosizioneZ", t.Posizione.Z)
            cmd.Parameters.AddWithValue("@Alfa", t.Alfa)
            cmd.Parameters.AddWithValue("@Beta", t.Beta)
            cmd.Parameters.AddWithValue("@Gamma", t.Gamma)
            cmd.Parameters.AddWithValue("@nCarRiga", t.nCarRiga)
            cmd.Parameters.AddWithValue("@Interlinea", t.Interlinea)
            ' A Nothing content is stored as an empty string, so this method never writes NULL
            ' into Contenuto.
            cmd.Parameters.AddWithValue("@Contenuto", If(t.Contenuto, String.Empty))
            ' When the text has no font, a temporary Arial 8-point font supplies the name, size
            ' and style. This method creates it and so disposes it below; the caller's own font is
            ' never disposed here.
            Dim f As Font = If(t.Carattere, New Font("Arial", 8.0F, FontStyle.Regular, GraphicsUnit.Point))
            cmd.Parameters.AddWithValue("@FontName", f.Name)
            ' SizeInPoints stores the size in points whatever unit the font was created with,
            ' matching the GraphicsUnit.Point used when DB_LeggiTesto rebuilds the font.
            cmd.Parameters.AddWithValue("@FontSize", f.SizeInPoints)
            ' FontStyle is a flags enum stored as its integer value; for example, Bold Or Italic
            ' is stored as 1 Or 2 = 3.
            cmd.Parameters.AddWithValue("@FontStyle", CInt(f.Style))
            If t.Carattere Is Nothing Then f.Dispose()
            cmd.Parameters.AddWithValue("@Colore", ColorToString(t.Colore))
            ' Booleans are stored as 1 or 0, and DB_LeggiTesto turns any nonzero value back into
            ' True.
            cmd.Parameters.AddWithValue("@SfondoOpaco", If(t.SfondoOpaco, 1, 0))
            cmd.Parameters.AddWithValue("@ColoreSfondo", ColorToString(t.ColoreSfondo))
            cmd.Parameters.AddWithValue("@ZOrder", t.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(t.Hide, 1, 0))
            cmd.ExecuteNonQuery()
        End Using
        ' LastInsertRowId belongs to the connection, not to the command, so it must be read before
        ' any other insert runs on cnn.
        t.ID = If(useForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Overwrites every column of the row whose ID is t.ID, with the same conversions and defaults
    ''' as DB_AggiungiTesto. The affected-row count is discarded, so an ID with no matching row
    ''' quietly changes nothing. A Nothing t throws when its first property is read.
    ''' </summary>
    Public Sub DB_ModificaTesto(t As Testo, Optional trans As SQLiteTransaction = Nothing)
        Dim sqlUpdate As String =
        "UPDATE Testi SET " &
        "IdOggettoPadre=@IdOggettoPadre, " &
        "PosizioneX=@PosizioneX, PosizioneY=@PosizioneY, PosizioneZ=@PosizioneZ, " &
        "Alfa=@Alfa, Beta=@Beta, Gamma=@Gamma, " &
        "nCarRiga=@nCarRiga, Interlinea=@Interlinea, " &
        "Contenuto=@Contenuto, " &
        "FontName=@FontName, FontSize=@FontSize, FontStyle=@FontStyle, " &
        "Colore=@Colore, " &
        "SfondoOpaco=@SfondoOpaco, " &
        "ColoreSfondo=@ColoreSfondo, " &
        "ZOrder=@ZOrder, " &
        "Hide=@Hide " &
        "WHERE ID=@ID"

        Using cmd As New SQLiteCommand(sqlUpdate, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            cmd.Parameters.AddWithValue("@IdOggettoPadre", t.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@PosizioneX", t.Posizione.X)
            cmd.Parameters.AddWithValue("@PosizioneY", t.Posizione.Y)
            cmd.Parameters.AddWithValue("@PosizioneZ", t.Posizione.Z)
            cmd.Parameters.AddWithValue("@Alfa", t.Alfa)
            cmd.Parameters.AddWithValue("@Beta", t.Beta)
            cmd.Parameters.AddWithValue("@Gamma", t.Gamma)
            cmd.Parameters.AddWithValue("@nCarRiga", t.nCarRiga)
            cmd.Parameters.AddWithValue("@Interlinea", t.Interlinea)
            cmd.Parameters.AddWithValue("@Contenuto", If(t.Contenuto, String.Empty))
            ' The same temporary-font fallback as the insert: it is created only when Carattere is
            ' Nothing, and disposed only in that case.
            Dim f As Font = If(t.Carattere, New Font("Arial", 8.0F, FontStyle.Regular, GraphicsUnit.Point))
            cmd.Parameters.AddWithValue("@FontName", f.Name)
            cmd.Parameters.AddWithValue("@FontSize", f.SizeInPoints)
            cmd.Parameters.AddWithValue("@FontStyle", CInt(f.Style))
            If t.Carattere Is Nothing Then f.Dispose()
            cmd.Parameters.AddWithValue("@Colore", ColorToString(t.Colore))
            cmd.Parameters.AddWithValue("@SfondoOpaco", If(t.SfondoOpaco, 1, 0))
            cmd.Parameters.AddWithValue("@ColoreSfondo", ColorToString(t.ColoreSfondo))
            cmd.Parameters.AddWithValue("@ZOrder", t.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(t.Hide, 1, 0))
            ' Parameters are matched by name, so binding @ID last is fine even though it appears
            ' in the WHERE clause.
            cmd.Parameters.AddWithValue("@ID", t.ID)

            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes one text row by ID. An ID with no matching row deletes nothing and raises no error.
    ''' </summary>
    Public Sub DB_EliminaTesto(IDtesto As Integer, Optional trans As SQLiteTransaction = Nothing)
        Dim sqlDelete As String = "DELETE FROM Testi WHERE ID=@ID"
        Using cmd As New SQLiteCommand(sqlDelete, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            cmd.Parameters.AddWithValue("@ID", IDtesto)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Loads one text by ID. The font, parent, ZOrder, SfondoOpaco and Hide columns fall back to
    ''' defaults when NULL, but the position, angles, nCarRiga, Interlinea, content and color
    ''' columns are cast directly and throw on NULL.
    ''' </summary>
    Public Function DB_LeggiTesto(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Testo
        Using cmd As New SQLiteCommand("SELECT * FROM Testi WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using reader As SQLiteDataReader = cmd.ExecuteReader()
                If reader.Read() Then
                    ' A NULL font name, size or style becomes Arial, 8 points or style 0 (Regular)
                    ' respectively.
                    Dim fontName As String = If(IsDBNull(reader("FontName")), "Arial", CStr(reader("FontName")))
                    Dim fontSize As Single = If(IsDBNull(reader("FontSize")), 8.0F, CSng(reader("FontSize")))
                    Dim tmpStyleInt As Integer = If(IsDBNull(reader("FontStyle")), 0, CInt(reader("FontStyle")))
                    Dim tmpStyle As FontStyle = CType(tmpStyleInt, FontStyle)
                    Dim theFont As Font
                    ' If the Font constructor throws for the stored values, for example with a
                    ' size that is not positive, a fixed Arial 8.25-point Regular font is used
                    ' instead.
                    Try
                        ' Every Testo returned owns a newly created Font object.
                        theFont = New Font(fontName, fontSize, tmpStyle, GraphicsUnit.Point)
                    Catch
                        theFont = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
                    End Try

                    ' The coordinates have no DBNull guard, unlike most of the font columns above.
                    Dim pos As New Point3D(CSng(reader("PosizioneX")),
                                           CSng(reader("PosizioneY")),
                                           CSng(reader("PosizioneZ")))

                    ' A NULL parent ID becomes -1 and a NULL ZOrder becomes 0; a NULL SfondoOpaco
                    ' or Hide becomes 0 and so False.
                    Return New Testo() With {
                    .ID = CInt(reader("ID")),
                    .IdOggettoPadre = If(IsDBNull(reader("IdOggettoPadre")), -1, CInt(reader("IdOggettoPadre"))),
                    .ZOrder = If(IsDBNull(reader("ZOrder")), 0, CInt(reader("ZOrder"))),
                    .Posizione = pos,
                    .Alfa = CSng(reader("Alfa")),
                    .Beta = CSng(reader("Beta")),
                    .Gamma = CSng(reader("Gamma")),
                    .nCarRiga = CInt(reader("nCarRiga")),
                    .Interlinea = CSng(reader("Interlinea")),
                    .Contenuto = CStr(reader("Contenuto")),
                    .Carattere = theFont,
                    .Colore = StringToColor(CStr(reader("Colore"))),
                    .SfondoOpaco = If(IsDBNull(reader("SfondoOpaco")), 0, CInt(reader("SfondoOpaco"))) <> 0,
                    .ColoreSfondo = StringToColor(CStr(reader("ColoreSfondo"))),
                    .Hide = (If(IsDBNull(reader("Hide")), 0, CInt(reader("Hide"))) <> 0)
                }
                Else
                    Return Nothing
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Inserts an image with the same forced-ID rule as DB_AggiungiTesto: a forcedId of zero or
    ''' more is written as given, otherwise the rowid SQLite generates is copied into img.ID.
    ''' </summary>
    Public Sub DB_AggiungiImmagine(img As Immagine, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If img Is Nothing Then Throw New ArgumentNullException(NameOf(img))

        Dim bUseForcedId As Boolean = (forcedId >= 0)
        Dim sqlNoId = "INSERT INTO Immagini " &
                  "(IdOggettoPadre, NomeFile, PosX, PosY, PosZ, Alfa, Beta, Gamma, " &
                  "Larghezza, Altezza, ScalaX, ScalaY, AngTrama, Layout, " &
                  "ZOrder, Hide) " &
                  "VALUES " &
                  "(@IdOggettoPadre, @NomeFile, @PosX, @PosY, @PosZ, @Alfa, @Beta, @Gamma, " &
                  "@Larghezza, @Altezza, @ScalaX, @ScalaY, @AngTrama, @Layout, " &
                  "@ZOrder, @Hide)"

        Dim sqlWithId = "INSERT INTO Immagini " &
                    "(ID, IdOggettoPadre, NomeFile, PosX, PosY, PosZ, Alfa, Beta, Gamma, " &
                    "Larghezza, Altezza, ScalaX, ScalaY, AngTrama, Layout, " &
                    "ZOrder, Hide) " &
                    "VALUES " &
                    "(@ID, @IdOggettoPadre, @NomeFile, @PosX, @PosY, @PosZ, @Alfa, @Beta, @Gamma, " &
                    "@Larghezza, @Altezza, @ScalaX, @ScalaY, @AngTrama, @Layout, " &
                    "@ZOrder, @Hide)"

        Using cmd As New SQLiteCommand(If(bUseForcedId, sqlWithId, sqlNoId), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            If bUseForcedId Then cmd.Parameters.AddWithValue("@ID", forcedId)
            cmd.Parameters.AddWithValue("@IdOggettoPadre", img.IdOggettoPadre)
            ' A Nothing file name or layout is stored as an empty string, not as NULL.
            cmd.Parameters.AddWithValue("@NomeFile", If(img.NomeFile, ""))
            cmd.Parameters.AddWithValue("@PosX", img.Posizione.X)
            cmd.Parameters.AddWithValue("@PosY", img.Posizione.Y)
            cmd.Parameters.AddWithValue("@PosZ", img.Posizione.Z)
            cmd.Parameters.AddWithValue("@Alfa", img.Alfa)
            cmd.Parameters.AddWithValue("@Beta", img.Beta)
            cmd.Parameters.AddWithValue("@Gamma", img.Gamma)
            cmd.Parameters.AddWithValue("@Larghezza", img.Larghezza)
            cmd.Parameters.AddWithValue("@Altezza", img.Altezza)
            cmd.Parameters.AddWithValue("@ScalaX", img.ScalaX)
            cmd.Parameters.AddWithValue("@ScalaY", img.ScalaY)
            ' AngTrama and the other numeric fields are bound with no range checks, exactly as
            ' they are held on the object.
            cmd.Parameters.AddWithValue("@AngTrama", img.AngTrama)
            cmd.Parameters.AddWithValue("@Layout", If(img.Layout, ""))
            cmd.Parameters.AddWithValue("@ZOrder", img.ZOrder)
            ' Hide is bound here as the Boolean value itself, and DB_LeggiImmagine reads it back
            ' through CBool.
            cmd.Parameters.AddWithValue("@Hide", img.Hide)

            cmd.ExecuteNonQuery()
        End Using
        ' As with texts, LastInsertRowId must be read before any other insert runs on cnn.
        img.ID = If(bUseForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Overwrites every column of the image row whose ID is img.ID. A missing row is not reported,
    ''' and a Nothing img throws on its first property access.
    ''' </summary>
    Public Sub DB_ModificaImmagine(img As Immagine, Optional trans As SQLiteTransaction = Nothing)
        Dim sqlUpdate As String =
        "UPDATE Immagini SET " &
        "IdOggettoPadre=@IdOggettoPadre, " &
        "NomeFile=@NomeFile, " &
        "PosX=@PosX, PosY=@PosY, PosZ=@PosZ, " &
        "Alfa=@Alfa, Beta=@Beta, Gamma=@Gamma, " &
        "Larghezza=@Larghezza, Altezza=@Altezza, " &
        "ScalaX=@ScalaX, ScalaY=@ScalaY, " &
        "AngTrama=@AngTrama, " &
        "Layout=@Layout, " &
        "ZOrder=@ZOrder, " &
        "Hide=@Hide " &
        "WHERE ID=@ID"

        Using cmd As New SQLiteCommand(sqlUpdate, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            cmd.Parameters.AddWithValue("@IdOggettoPadre", img.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@NomeFile", If(img.NomeFile, ""))
            cmd.Parameters.AddWithValue("@PosX", img.Posizione.X)
            cmd.Parameters.AddWithValue("@PosY", img.Posizione.Y)
            cmd.Parameters.AddWithValue("@PosZ", img.Posizione.Z)
            cmd.Parameters.AddWithValue("@Alfa", img.Alfa)
            cmd.Parameters.AddWithValue("@Beta", img.Beta)
            cmd.Parameters.AddWithValue("@Gamma", img.Gamma)
            cmd.Parameters.AddWithValue("@Larghezza", img.Larghezza)
            cmd.Parameters.AddWithValue("@Altezza", img.Altezza)
            cmd.Parameters.AddWithValue("@ScalaX", img.ScalaX)
            cmd.Parameters.AddWithValue("@ScalaY", img.ScalaY)
            cmd.Parameters.AddWithValue("@AngTrama", img.AngTrama)
            cmd.Parameters.AddWithValue("@Layout", If(img.Layout, ""))
            cmd.Parameters.AddWithValue("@ZOrder", img.ZOrder)
            ' The Boolean is stored here as 1 or 0.
            cmd.Parameters.AddWithValue("@Hide", If(img.Hide, 1, 0))
            cmd.Parameters.AddWithValue("@ID", img.ID)

            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes one image row by ID; an ID with no matching row does nothing.
    ''' </summary>
    Public Sub DB_EliminaImmagine(ID As Integer, Optional trans As SQLiteTransaction = Nothing)
        Dim sqlDelete As String = "DELETE FROM Immagini WHERE ID=@ID"
        Using cmd As New SQLiteCommand(sqlDelete, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Loads one image by ID, with a fallback for a NULL in any column except ID. Numeric fields
    ''' default to 0, except ScalaX and ScalaY, which default to 1; a NULL Layout takes
    ''' DCglobale.ImageLayout.
    ''' </summary>
    Public Function DB_LeggiImmagine(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As Immagine
        Dim sqlRead As String = "SELECT * FROM Immagini WHERE ID=@ID"
        Using cmd As New SQLiteCommand(sqlRead, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            Using rdr As SQLiteDataReader = cmd.ExecuteReader()
                If rdr.Read() Then
                    Return New Immagine With {
                    .ID = CInt(rdr("ID")),
                    .IdOggettoPadre = If(IsDBNull(rdr("IdOggettoPadre")), -1, CInt(rdr("IdOggettoPadre"))),
                    .ZOrder = If(IsDBNull(rdr("ZOrder")), 0, CInt(rdr("ZOrder"))),
                    .NomeFile = If(IsDBNull(rdr("NomeFile")), "", CStr(rdr("NomeFile"))),
                    .Posizione = New Point3D(
                                CSng(If(IsDBNull(rdr("PosX")), 0, rdr("PosX"))),
                                CSng(If(IsDBNull(rdr("PosY")), 0, rdr("PosY"))),
                                CSng(If(IsDBNull(rdr("PosZ")), 0, rdr("PosZ")))
                    ),
                    .Alfa = CSng(If(IsDBNull(rdr("Alfa")), 0, rdr("Alfa"))),
                    .Beta = CSng(If(IsDBNull(rdr("Beta")), 0, rdr("Beta"))),
                    .Gamma = CSng(If(IsDBNull(rdr("Gamma")), 0, rdr("Gamma"))),
                    .Larghezza = CSng(If(IsDBNull(rdr("Larghezza")), 0, rdr("Larghezza"))),
                    .Altezza = CSng(If(IsDBNull(rdr("Altezza")), 0, rdr("Altezza"))),
                    .ScalaX = CSng(If(IsDBNull(rdr("ScalaX")), 1, rdr("ScalaX"))),
                    .ScalaY = CSng(If(IsDBNull(rdr("ScalaY")), 1, rdr("ScalaY"))),
                    .AngTrama = CSng(If(IsDBNull(rdr("AngTrama")), 0, rdr("AngTrama"))),
                    .Layout = If(IsDBNull(rdr("Layout")), DCglobale.ImageLayout, CStr(rdr("Layout"))),
                    .Hide = CBool(If(IsDBNull(rdr("Hide")), False, rdr("Hide")))
                }
                Else
                    ' No row matches; the caller receives Nothing.
                    Return Nothing
                End If
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Inserts a dimension with the same forced-ID rule as the other insert methods and copies the
    ''' final ID into q.ID. Both end points are stored as separate X, Y and Z columns.
    ''' </summary>
    Public Sub DB_AggiungiQuota(q As Quota, Optional forcedId As Integer = -1, Optional trans As SQLiteTransaction = Nothing)
        If q Is Nothing Then
            Throw New ArgumentNullException(NameOf(q))
        End If

        Dim useForcedId As Boolean = (forcedId >= 0)
        Dim sqlNoId As String = "INSERT INTO Quote (IdOggettoPadre, X1, Y1, Z1, X2, Y2, Z2, TestoQuota, Stile, Dimensione, Angolo, Colore, FontName, FontSize, FontStyle, ZOrder, Hide) VALUES (@IdOggettoPadre, @X1, @Y1, @Z1, @X2, @Y2, @Z2, @TestoQuota, @Stile, @Dimensione, @Angolo, @Colore, @FontName, @FontSize, @FontStyle, @ZOrder, @Hide)"
        Dim sqlWithId As String = "INSERT INTO Quote (ID, IdOggettoPadre, X1, Y1, Z1, X2, Y2, Z2, TestoQuota, Stile, Dimensione, Angolo, Colore, FontName, FontSize, FontStyle, ZOrder, Hide) VALUES (@ID, @IdOggettoPadre, @X1, @Y1, @Z1, @X2, @Y2, @Z2, @TestoQuota, @Stile, @Dimensione, @Angolo, @Colore, @FontName, @FontSize, @FontStyle, @ZOrder, @Hide)"


        Using cmd As New SQLiteCommand(If(useForcedId, sqlWithId, sqlNoId), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            If useForcedId Then cmd.Parameters.AddWithValue("@ID", forcedId)
            ' The fallback font here is Arial 8.25 points, whereas DB_AggiungiTesto uses 8 points.
            ' As there, it is created only when Carattere is Nothing and is then disposed.
            Dim f As Font = If(q.Carattere, New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point))
            cmd.Parameters.AddWithValue("@IdOggettoPadre", q.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@X1", q.Punto1.X)
            cmd.Parameters.AddWithValue("@Y1", q.Punto1.Y)
            cmd.Parameters.AddWithValue("@Z1", q.Punto1.Z)
            cmd.Parameters.AddWithValue("@X2", q.Punto2.X)
            cmd.Parameters.AddWithValue("@Y2", q.Punto2.Y)
            cmd.Parameters.AddWithValue("@Z2", q.Punto2.Z)
            ' A Nothing dimension text is stored as an empty string.
            cmd.Parameters.AddWithValue("@TestoQuota", If(q.TestoQuota, String.Empty))
            cmd.Parameters.AddWithValue("@Stile", q.Stile)
            cmd.Parameters.AddWithValue("@Dimensione", q.Dimensione)
            cmd.Parameters.AddWithValue("@Angolo", q.Angolo)
            cmd.Parameters.AddWithValue("@Colore", ColorToString(q.Colore))
            cmd.Parameters.AddWithValue("@FontName", f.Name)
            cmd.Parameters.AddWithValue("@FontSize", f.SizeInPoints)
            cmd.Parameters.AddWithValue("@FontStyle", CInt(f.Style))
            ' Disposed only when this method created it; the caller's font is left alone.
            If q.Carattere Is Nothing Then f.Dispose()
            cmd.Parameters.AddWithValue("@ZOrder", q.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(q.Hide, 1, 0))
            cmd.ExecuteNonQuery()

        End Using
        ' The ID is read from the connection after the command has been disposed, so no other
        ' insert may run on cnn in between.
        q.ID = If(useForcedId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

End Module
