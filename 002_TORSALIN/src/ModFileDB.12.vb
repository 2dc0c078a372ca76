' Stores and loads 3D scene objects in SQLite through the module's shared connection cnn. A box
' shape is read from a single Parallelepipedi row. A polyhedron spans a parent row in Poliedri
' plus child rows in VerticiPoliedro and FaccePoliedro, linked by IdPoliedro. Adding, editing,
' deleting and reading polyhedra touch these three tables in an order that keeps children tied to
' the parent ID. Every routine takes an optional SQLiteTransaction and attaches it to each command
' it creates, so a caller can group several writes and commit or roll them back together; colours
' pass through ColorToString and StringToColor, and booleans are written as 0/1 integers.
Imports System.Data.SQLite
Imports TORSALIN.ModD3d25

Partial Public Module ModFileDB

    ''' <summary>
    ''' Loads one box by primary key and returns Nothing when no row matches. The colour of the
    ''' sides comes from the ColoreLati column and goes into ColoreRifObj. Every column is converted
    ''' directly with CInt, CSng or CStr, so the row is expected to hold non-null values of those
    ''' kinds.
    ''' </summary>
    Public Function DB_LeggiParallelepipedo(ID As Integer,
                                            Optional trans As SQLiteTransaction = Nothing) As Parallelepipedo

        Using cmd As New SQLiteCommand("SELECT * FROM Parallelepipedi WHERE ID = @ID", cnn)
            ' The transaction is attached only when one is given; otherwise the command runs on
            ' cnn outside any explicit transaction.
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using r = cmd.ExecuteReader()
                If r.Read() Then
                    Return New Parallelepipedo With {
                        .IdOggettoPadre = CInt(r("IdOggettoPadre")),
                        .ZOrder = CInt(r("ZOrder")),
                        .Posizione = New Point3D(CSng(r("PosizioneX")), CSng(r("PosizioneY")), CSng(r("PosizioneZ"))),
                        .Alfa = CSng(r("Alfa")),
                        .Beta = CSng(r("Beta")),
                        .Gamma = CSng(r("Gamma")),
                        .Lunghezza = CSng(r("Lunghezza")),
                        .Larghezza = CSng(r("Larghezza")),
                        .Altezza = CSng(r("Altezza")),
                        .ColoreBaseInferiore = StringToColor(CStr(r("ColoreBaseInferiore"))),
                        .ColoreBaseSuperiore = StringToColor(CStr(r("ColoreBaseSuperiore"))),
                        .ColoreRifObj = StringToColor(CStr(r("ColoreLati"))),
                        .Campitura = CStr(r("Campitura")),
                        .Immagine = CStr(r("Immagine")),
                        .MostraFacceNascoste = CInt(r("MostraFacceNascoste")) <> 0,
                        .Hide = CBool(r("Hide")),
                        .ID = CInt(r("ID"))
                    }
                End If
            End Using
        End Using
        Return Nothing

    End Function
    ''' <summary>
    ''' Builds a description that no object in Poliedri already uses, falling back to "Poliedro"
    ''' when the base name is blank. Because i is incremented before the first retry, suffixes start
    ''' at 2: with "Cubo" and "Cubo - Import 2" both taken, the result is "Cubo - Import 3".
    ''' </summary>
    Private Function CreaNomeUnicoOU(baseName As String) As String
        Dim newName As String = If(String.IsNullOrWhiteSpace(baseName), "Poliedro", baseName)
        Dim i As Integer = 1
        While Poliedri.Any(Function(o) o.Descrizione = newName)
            i += 1
            newName = If(String.IsNullOrWhiteSpace(baseName), "Poliedro", baseName) & " - Import " & i.ToString()
            ' Caps the search: once i reaches 201 the loop stops, and the name built with 201 is
            ' returned without a further uniqueness check.
            If i > 200 Then Exit While ' sicurezza
        End While
        Return newName
    End Function

    ''' <summary>
    ''' Inserts a polyhedron with its vertices and faces, then leaves o.ID set to the stored key. A
    ''' forcedId of zero or more is written into the ID column, so the row keeps a key chosen by the
    ''' caller. The default -1 lets SQLite assign the key.
    ''' </summary>
    Public Sub DB_AggiungiPoliedro(o As Poliedro,
                                   Optional forcedId As Integer = -1,
                                   Optional trans As SQLiteTransaction = Nothing)
        If o Is Nothing Then Throw New ArgumentNullException(NameOf(o))

        Dim fixedId As Boolean = (forcedId >= 0)
        ' Insert Poliedri
        Dim sqlPoliedro As String =
            "INSERT INTO Poliedri (IdOggettoPadre, Descrizione, Alfa, Beta, Gamma, " &
            "Colore, Campitura, Immagine, MostraFacceNascoste, ZOrder, Hide) " &
            "VALUES (@IdOggettoPadre, @Descrizione, @Alfa, @Beta, @Gamma, " &
            "@Colore, @Campitura, @Immagine, @MostraFacceNascoste, @ZOrder, @Hide)"

        Dim sqlPoliedroWithId As String =
            "INSERT INTO Poliedri (ID, IdOggettoPadre, Descrizione, Alfa, Beta, Gamma, " &
            "Colore, Campitura, Immagine, MostraFacceNascoste, ZOrder, Hide) " &
            "VALUES (@ID, @IdOggettoPadre, @Descrizione, @Alfa, @Beta, @Gamma, " &
            "@Colore, @Campitura, @Immagine, @MostraFacceNascoste, @ZOrder, @Hide)"

        Using cmd As New SQLiteCommand(If(fixedId, sqlPoliedroWithId, sqlPoliedro), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            If fixedId Then cmd.Parameters.AddWithValue("@ID", forcedId)
            cmd.Parameters.AddWithValue("@IdOggettoPadre", o.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@Descrizione", o.Descrizione)
            cmd.Parameters.AddWithValue("@Alfa", o.Alfa)
            cmd.Parameters.AddWithValue("@Beta", o.Beta)
            cmd.Parameters.AddWithValue("@Gamma", o.Gamma)
            cmd.Parameters.AddWithValue("@Colore", ColorToString(o.ColoreRifObj))
            ' Null texture and image names are stored as empty strings, so a later read gets ""
            ' back rather than Nothing.
            cmd.Parameters.AddWithValue("@Campitura", If(o.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(o.Immagine, ""))
            cmd.Parameters.AddWithValue("@MostraFacceNascoste", If(o.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", o.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(o.Hide, 1, 0))
            cmd.ExecuteNonQuery()
        End Using

        ' LastInsertRowId must be read here, right after the parent insert. Once the vertex
        ' inserts run, it would report the last vertex row instead of the Poliedri row.
        o.ID = If(fixedId, forcedId, CInt(cnn.LastInsertRowId))

        ' Insert vertices
        Dim sqlVertex As String =
            "INSERT INTO VerticiPoliedro (IdPoliedro, Indice, X, Y, Z) " &
            "VALUES (@IdPoliedro, @Indice, @X, @Y, @Z)"
        Using cmdVertex As New SQLiteCommand(sqlVertex, cnn)
            If trans IsNot Nothing Then cmdVertex.Transaction = trans
            ' Vertices get 1-based Indice values (list position 0 becomes Indice 1), and
            ' DB_LeggiPoliedro sorts by this column to rebuild the list in the same order.
            For i As Integer = 0 To o.Vertici.Count - 1
                Dim p = o.Vertici(i)
                ' The same command object is reused for every row, so the previous vertex's
                ' parameters are cleared before binding the next one.
                cmdVertex.Parameters.Clear()
                cmdVertex.Parameters.AddWithValue("@IdPoliedro", o.ID)
                cmdVertex.Parameters.AddWithValue("@Indice", i + 1)
                cmdVertex.Parameters.AddWithValue("@X", p.X)
                cmdVertex.Parameters.AddWithValue("@Y", p.Y)
                cmdVertex.Parameters.AddWithValue("@Z", p.Z)
                cmdVertex.ExecuteNonQuery()
            Next
        End Using

        ' Insert faces
        Dim sqlFace As String =
            "INSERT INTO FaccePoliedro (IdPoliedro, Vertici) VALUES (@IdPoliedro, @Vertici)"
        Using cmdFace As New SQLiteCommand(sqlFace, cnn)
            If trans IsNot Nothing Then cmdFace.Transaction = trans
            For Each f In o.Facce
                cmdFace.Parameters.Clear()
                cmdFace.Parameters.AddWithValue("@IdPoliedro", o.ID)
                ' Each face is an integer array flattened to comma-separated text, e.g. {1,2,5,6}
                ' becomes "1,2,5,6". DB_LeggiPoliedro splits this text back into integers.
                cmdFace.Parameters.AddWithValue("@Vertici", String.Join(",", f))
                cmdFace.ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Rewrites the parent row in place and replaces all children by deleting and reinserting them,
    ''' so vertex and face rows are never patched one by one. The number of rows the UPDATE touched
    ''' is not checked, so an ID with no parent row still gets child rows inserted. Without a
    ''' transaction, a failure between steps can leave the old children deleted and the new ones
    ''' only partly written.
    ''' </summary>
    Public Sub DB_ModificaPoliedro(o As Poliedro, Optional trans As SQLiteTransaction = Nothing)
        ' 1) Update riga “padre”
        Dim sqlUp As String =
            "UPDATE Poliedri " &
            "SET IdOggettoPadre=@Padre, " &
            "Descrizione=@Descrizione, " &
            "Alfa=@Alfa, Beta=@Beta, Gamma=@Gamma, " &
            "Colore=@Colore, Campitura=@Campitura, " &
            "Immagine=@Immagine, MostraFacceNascoste=@Mostra, " &
            "ZOrder=@ZOrder, " &
            "Hide=@Hide " &
            "WHERE ID=@ID"
        Using cmd As New SQLiteCommand(sqlUp, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@Padre", o.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@Descrizione", o.Descrizione)
            cmd.Parameters.AddWithValue("@Alfa", o.Alfa)
            cmd.Parameters.AddWithValue("@Beta", o.Beta)
            cmd.Parameters.AddWithValue("@Gamma", o.Gamma)
            cmd.Parameters.AddWithValue("@Colore", ColorToString(o.ColoreRifObj))
            cmd.Parameters.AddWithValue("@Campitura", If(o.Campitura, ""))
            cmd.Parameters.AddWithValue("@Immagine", If(o.Immagine, ""))
            cmd.Parameters.AddWithValue("@Mostra", If(o.MostraFacceNascoste, 1, 0))
            cmd.Parameters.AddWithValue("@ZOrder", o.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(o.Hide, 1, 0))
            cmd.Parameters.AddWithValue("@ID", o.ID)
            cmd.ExecuteNonQuery()
        End Using

        ' 2) Cancella vecchi vertici e facce
        Using del As New SQLiteCommand("DELETE FROM VerticiPoliedro WHERE IdPoliedro=@ID", cnn)
            If trans IsNot Nothing Then del.Transaction = trans
            del.Parameters.AddWithValue("@ID", o.ID)
            del.ExecuteNonQuery()
        End Using
        Using del As New SQLiteCommand("DELETE FROM FaccePoliedro WHERE IdPoliedro=@ID", cnn)
            If trans IsNot Nothing Then del.Transaction = trans
            del.Parameters.AddWithValue("@ID", o.ID)
            del.ExecuteNonQuery()
        End Using

        ' 3) Inserisci nuovi vertici
        Dim sqlV As String =
            "INSERT INTO VerticiPoliedro (IdPoliedro, Indice, X, Y, Z) " &
            "VALUES (@IdPoliedro, @Indice, @X, @Y, @Z)"
        Using ins As New SQLiteCommand(sqlV, cnn)
            If trans IsNot Nothing Then ins.Transaction = trans
            ' Uses the same 1-based Indice numbering as DB_AggiungiPoliedro, so both writers
            ' produce the values the reader orders by.
            For i As Integer = 0 To o.Vertici.Count - 1
                Dim p = o.Vertici(i)
                ins.Parameters.Clear()
                ins.Parameters.AddWithValue("@IdPoliedro", o.ID)
                ins.Parameters.AddWithValue("@Indice", i + 1)
                ins.Parameters.AddWithValue("@X", p.X)
                ins.Parameters.AddWithValue("@Y", p.Y)
                ins.Parameters.AddWithValue("@Z", p.Z)
                ins.ExecuteNonQuery()
            Next
        End Using

        ' 4) Inserisci nuove facce
        Dim sqlF As String =
            "INSERT INTO FaccePoliedro (IdPoliedro, Vertici) " &
            "VALUES (@IdPoliedro, @Vertici)"
        Using ins As New SQLiteCommand(sqlF, cnn)
            If trans IsNot Nothing Then ins.Transaction = trans
            ' Faces are written in the order of o.Facce, but the reader sorts them by text, so
            ' that order is not what comes back.
            For Each f In o.Facce
                ins.Parameters.Clear()
                ins.Parameters.AddWithValue("@IdPoliedro", o.ID)
                ins.Parameters.AddWithValue("@Vertici", String.Join(",", f))
                ins.ExecuteNonQuery()
            Next
        End Using
    End Sub
    ''' <summary>
    ''' Removes faces, then vertices, then the parent row, so the Poliedri row is deleted last. An
    ''' ID with no rows makes all three deletes affect nothing, and no error is raised.
    ''' </summary>
    Public Sub DB_EliminaPoliedro(ID As Integer, Optional trans As SQLiteTransaction = Nothing)
        ' 1) rimuove le facce
        Using cmd As New SQLiteCommand("DELETE FROM FaccePoliedro WHERE IdPoliedro=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            cmd.ExecuteNonQuery()
        End Using

        ' 2) rimuove i vertici
        Using cmd As New SQLiteCommand("DELETE FROM VerticiPoliedro WHERE IdPoliedro=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            cmd.ExecuteNonQuery()
        End Using

        ' 3) rimuove la riga “padre”
        Using cmd As New SQLiteCommand("DELETE FROM Poliedri WHERE ID=@ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Rebuilds a polyhedron from its three tables. When the parent row is absent it returns
    ''' Nothing before running the child queries. Child rows are looked up by the requested ID,
    ''' which is the same value stored in resultPoliedro.ID.
    ''' </summary>
    Public Function DB_LeggiPoliedro(ID As Integer,
                                     Optional trans As SQLiteTransaction = Nothing) As Poliedro

        Dim resultPoliedro As New Poliedro

        ' 1) carica la riga “padre” in Poliedri
        Using cmd As New SQLiteCommand("SELECT * FROM Poliedri WHERE ID = @ID", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using r = cmd.ExecuteReader()
                If r.Read() Then
                    ' campi “base”
                    resultPoliedro.IdOggettoPadre = CInt(r("IdOggettoPadre"))
                    resultPoliedro.ZOrder = CInt(r("ZOrder"))
                    resultPoliedro.Descrizione = CStr(r("Descrizione"))
                    resultPoliedro.Alfa = CSng(r("Alfa"))
                    resultPoliedro.Beta = CSng(r("Beta"))
                    resultPoliedro.Gamma = CSng(r("Gamma"))
                    resultPoliedro.ColoreRifObj = StringToColor(CStr(r("Colore")))
                    resultPoliedro.Campitura = CStr(r("Campitura"))
                    resultPoliedro.Immagine = CStr(r("Immagine"))
                    resultPoliedro.MostraFacceNascoste = CInt(r("MostraFacceNascoste")) <> 0
                    resultPoliedro.Hide = CBool(r("Hide"))
                    resultPoliedro.ID = CInt(r("ID"))
                Else
                    ' The Poliedro created above is dropped here, so callers must test the result
                    ' for Nothing.
                    Return Nothing
                End If
            End Using
        End Using

        ' 2) carica i vertici in VerticiPoliedro
        Using cmd As New SQLiteCommand("SELECT * FROM VerticiPoliedro WHERE IdPoliedro = @ID ORDER BY Indice", cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            ' The ORDER BY Indice in the query restores the vertex list in write order, whatever
            ' order SQLite would otherwise return the rows in.
            Using r = cmd.ExecuteReader()
                While r.Read()
                    Dim x = CSng(r("X"))
                    Dim y = CSng(r("Y"))
                    Dim z = CSng(r("Z"))
                    resultPoliedro.Vertici.Add(New Point3D(x, y, z))
                End While
            End Using
        End Using

        ' 3) carica le facce in FaccePoliedro
        Using cmd As New SQLiteCommand("SELECT * FROM FaccePoliedro WHERE IdPoliedro = @ID ORDER BY Vertici", cnn)
            ' The faces are sorted on the text of the Vertici column, which is a string
            ' comparison, so "10,2,3" sorts before "2,3,4". The face list can therefore come back
            ' in a different order from the one it was saved in.
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)

            Using r = cmd.ExecuteReader()
                While r.Read()
                    ' qui r("Vertici") è una CSV tipo "1,2,5,6"
                    Dim vertstr = CStr(r("Vertici"))
                    ' splitting e conversion in int()
                    Dim arrStr = vertstr.Split(New Char() {","c}, StringSplitOptions.None)
                    ' Each comma-separated piece is trimmed and converted with CInt, so "1, 2,5"
                    ' yields {1,2,5}. A piece that is not a number makes CInt throw and ends the
                    ' whole read.
                    Dim faccia() As Integer = arrStr.
                                              Select(Function(s) CInt(s.Trim())).
                                              ToArray()
                    resultPoliedro.Facce.Add(faccia)
                End While
            End Using
        End Using

        ' Vertici and Facce were only appended to, so the result holds the rows found for this ID
        ' in their query order.
        Return resultPoliedro

    End Function

End Module
