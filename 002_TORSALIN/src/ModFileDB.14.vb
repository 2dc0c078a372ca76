' Persists composite objects in the OggettiComposti table of the shared SQLite connection `cnn`
' and writes single properties of any drawable object back to its own table. Insert and update
' bind the same ten columns from the object's fields. Deletion goes depth-first: composite
' children first, then the shape rows that point to the parent, then the row itself. Reading
' builds the composite from its database row but fills `Figli` from the in-memory collections, so
' those collections must already be loaded for the children to appear.
Imports System.Data.SQLite
Imports System.Drawing

Partial Public Module ModFileDB



#Region "DB - Oggetti composti"

    ''' <summary>
    ''' Inserts the composite and writes the resulting ID back into `o.ID`. With `forcedId` at 0 or
    ''' above, that exact ID is inserted. At the default -1, SQLite assigns the ID and the method
    ''' reads it from `LastInsertRowId`, for example -1 giving the new row's rowid. Any command
    ''' issued on `cnn` between the insert and that read would change the value.
    ''' </summary>
    Public Sub DB_AggiungiOggettoComposto(o As OggettoComposto,
                                          Optional forcedId As Integer = -1,
                                          Optional trans As SQLiteTransaction = Nothing)
        If o Is Nothing Then Throw New ArgumentNullException(NameOf(o))

        ' Zero counts as a valid forced ID; only negative values leave the choice to SQLite.
        Dim withId As Boolean = forcedId >= 0

        Dim sql As String = "INSERT INTO OggettiComposti (IdOggettoPadre, Descrizione, CentroX, CentroY, CentroZ, Alfa, Beta, Gamma, ZOrder, Hide) VALUES (@IdOggettoPadre, @Descrizione, @CentroX, @CentroY, @CentroZ, @Alfa, @Beta, @Gamma, @ZOrder, @Hide)"
        Dim sqlWithId As String = "INSERT INTO OggettiComposti (ID, IdOggettoPadre, Descrizione, CentroX, CentroY, CentroZ, Alfa, Beta, Gamma, ZOrder, Hide) VALUES (@ID, @IdOggettoPadre, @Descrizione, @CentroX, @CentroY, @CentroZ, @Alfa, @Beta, @Gamma, @ZOrder, @Hide)"

        Using cmd As New SQLiteCommand(If(withId, sqlWithId, sql), cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            If withId Then cmd.Parameters.AddWithValue("@ID", forcedId)
            cmd.Parameters.AddWithValue("@IdOggettoPadre", o.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@Descrizione", o.Descrizione)
            cmd.Parameters.AddWithValue("@CentroX", o.Centro.X)
            cmd.Parameters.AddWithValue("@CentroY", o.Centro.Y)
            cmd.Parameters.AddWithValue("@CentroZ", o.Centro.Z)
            cmd.Parameters.AddWithValue("@Alfa", o.Alfa)
            cmd.Parameters.AddWithValue("@Beta", o.Beta)
            cmd.Parameters.AddWithValue("@Gamma", o.Gamma)
            cmd.Parameters.AddWithValue("@ZOrder", o.ZOrder)
            ' Hide is stored as an integer, 1 for hidden and 0 for visible, which matches the
            ' `CBool` read in DB_LeggiOggettoComposto.
            cmd.Parameters.AddWithValue("@Hide", If(o.Hide, 1, 0))
            cmd.ExecuteNonQuery()
        End Using

        ' `CInt` narrows the 64-bit rowid, so IDs above Integer.MaxValue would overflow here.
        o.ID = If(withId, forcedId, CInt(cnn.LastInsertRowId))
    End Sub

    ''' <summary>
    ''' Overwrites every stored column of the row whose ID equals `o.ID` with the object's current
    ''' values. If no row has that ID, nothing changes, and the affected-row count is ignored, so no
    ''' error is raised.
    ''' </summary>
    Public Sub DB_ModificaOggettoComposto(o As OggettoComposto, Optional trans As SQLiteTransaction = Nothing)
        Dim sql As String = "
        UPDATE OggettiComposti
           SET IdOggettoPadre = @IdOggettoPadre,
               Descrizione    = @Descrizione,
               CentroX        = @CentroX,
               CentroY        = @CentroY,
               CentroZ        = @CentroZ,
               Alfa           = @Alfa,
               Beta           = @Beta,
               Gamma          = @Gamma,
               ZOrder         = @ZOrder,
               Hide           = @Hide 
         WHERE ID = @ID"
        Using cmd As New SQLiteCommand(sql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans

            cmd.Parameters.AddWithValue("@IdOggettoPadre", o.IdOggettoPadre)
            cmd.Parameters.AddWithValue("@Descrizione", o.Descrizione)
            cmd.Parameters.AddWithValue("@CentroX", o.Centro.X)
            cmd.Parameters.AddWithValue("@CentroY", o.Centro.Y)
            cmd.Parameters.AddWithValue("@CentroZ", o.Centro.Z)
            cmd.Parameters.AddWithValue("@Alfa", o.Alfa)
            cmd.Parameters.AddWithValue("@Beta", o.Beta)
            cmd.Parameters.AddWithValue("@Gamma", o.Gamma)
            cmd.Parameters.AddWithValue("@ZOrder", o.ZOrder)
            cmd.Parameters.AddWithValue("@Hide", If(o.Hide, 1, 0))
            cmd.Parameters.AddWithValue("@ID", o.ID)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Deletes a composite together with its whole subtree. It first recurses into each composite
    ''' whose parent is `ID`, so the deepest levels are removed first. It then clears the shape
    ''' tables for this parent and finally removes the row itself.
    ''' </summary>
    Public Sub DB_EliminaOggettoComposto(ID As Integer, Optional trans As SQLiteTransaction = Nothing)

        Dim reSql As String = "SELECT ID FROM OggettiComposti WHERE IdOggettoPadre = @Padre"

        Using reCmd As New SQLiteCommand(reSql, cnn)
            If trans IsNot Nothing Then reCmd.Transaction = trans
            reCmd.Parameters.AddWithValue("@Padre", ID)
            ' The reader stays open while each recursive call runs its own SELECT and DELETE
            ' statements on the same connection.
            Using reader As SQLiteDataReader = reCmd.ExecuteReader()
                While reader.Read()
                    DB_EliminaOggettoComposto(CInt(reader("ID")), trans)
                End While
            End Using
        End Using

        ' This call passes no transaction, unlike the other statements in this method.
        EliminaFigli(ID)

        Dim sql As String = "DELETE FROM OggettiComposti WHERE ID = @ID"
        Using cmd As New SQLiteCommand(sql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            cmd.ExecuteNonQuery()
        End Using

    End Sub

    ''' <summary>
    ''' Removes, from each of the sixteen shape tables, every row whose IdOggettoPadre equals
    ''' `IdPadre`. Composite children are not touched here. A parent with no children simply deletes
    ''' zero rows per table.
    ''' </summary>
    Public Sub EliminaFigli(IdPadre As Integer, Optional trans As SQLiteTransaction = Nothing)
        Dim tabelle As String() = {"Linee", "Polilinee", "Curve", "Cerchi", "Archi", "Superfici", "Testi", "Immagini", "Quote", "Cubi", "Sfere", "Cilindri", "Parallelepipedi", "Piramidi", "Coni", "Poliedri"}

        For Each tabella As String In tabelle
            ' The table name comes only from the fixed array above, so only these names are put
            ' into the SQL text. The parent ID goes in as a parameter.
            Dim sql As String = String.Format("DELETE FROM {0} WHERE IdOggettoPadre = @Padre", tabella)
            Using cmd As New SQLiteCommand(sql, cnn)
                If trans IsNot Nothing Then cmd.Transaction = trans
                cmd.Parameters.AddWithValue("@Padre", IdPadre)
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Scratch container with one list per drawable type plus a list for composites. Each list
    ''' starts empty.
    ''' </summary>
    Private Class TmpImport
        Public Linee1 As New List(Of Linea)
        Public Polilinee1 As New List(Of Polilinea)
        Public Curve1 As New List(Of Curva)
        Public Superfici1 As New List(Of Superficie)
        Public Cerchi1 As New List(Of Cerchio)
        Public Archi1 As New List(Of Arco)
        Public Testi1 As New List(Of Testo)
        Public Immagini1 As New List(Of Immagine)
        Public Quote1 As New List(Of Quota)
        Public Cubi1 As New List(Of Cubo)
        Public Sfere1 As New List(Of Sfera)
        Public Cilindri1 As New List(Of Cilindro)
        Public Piramidi1 As New List(Of Piramide)
        Public Parallelepipedi1 As New List(Of Parallelepipedo)
        Public Coni1 As New List(Of Cono)
        Public Poliedri1 As New List(Of Poliedro)
        Public OggettiComposti1 As New List(Of OggettoComposto)
    End Class

    ''' <summary>
    ''' Returns Nothing when no row has the given ID.
    ''' </summary>
    Public Function DB_LeggiOggettoComposto(ID As Integer, Optional trans As SQLiteTransaction = Nothing) As OggettoComposto
        Dim sql As String = "SELECT * FROM OggettiComposti WHERE ID = @ID"
        Using cmd As New SQLiteCommand(sql, cnn)
            If trans IsNot Nothing Then cmd.Transaction = trans
            cmd.Parameters.AddWithValue("@ID", ID)
            Using r = cmd.ExecuteReader()
                If r.Read() Then
                    ' A null parent becomes -1 and a null ZOrder becomes 0. The other columns are
                    ' cast directly, so a null in any of them throws.
                    Dim o As New OggettoComposto With {
                        .IdOggettoPadre = If(IsDBNull(r("IdOggettoPadre")), -1, CInt(r("IdOggettoPadre"))),
                        .ZOrder = If(IsDBNull(r("ZOrder")), 0, CInt(r("ZOrder"))),
                        .Descrizione = CStr(r("Descrizione")),
                        .Centro = New Point3D(CSng(r("CentroX")), CSng(r("CentroY")), CSng(r("CentroZ"))),
                        .Alfa = CSng(r("Alfa")),
                        .Beta = CSng(r("Beta")),
                        .Gamma = CSng(r("Gamma")),
                        .Hide = CBool(r("Hide")),
                        .ID = CInt(r("ID"))
                    }
                    ' Children are taken from the objects already in memory, not queried from the
                    ' database. A composite read before its children are loaded will have an empty
                    ' or partial `Figli`.
                    o.Figli = New List(Of IOggettoDraw)
                    For Each tipo In ModD3d25.tipiBase
                        For Each child In GetCollezioneByTipo(tipo)
                            If child IsNot Nothing AndAlso child.IdOggettoPadre = o.ID Then
                                o.Figli.Add(child)
                            End If
                        Next
                    Next
                    For Each og In ModD3d25.OggettiComposti
                        ' `ReferenceEquals` keeps the new object from being added to itself. This
                        ' matters only if the same instance is already in `OggettiComposti`.
                        If og IsNot Nothing AndAlso og.IdOggettoPadre = o.ID AndAlso Not ReferenceEquals(og, o) Then
                            o.Figli.Add(og)
                        End If
                    Next
                    Return o
                End If
            End Using
        End Using
        Return Nothing
    End Function
    ''' <summary>
    ''' Writes one property of a drawable object to the column of the same name in that object's
    ''' table, using `o.ID` to find the row.
    ''' </summary>
    Public Sub SalvaCampoNelDB(ByVal o As IOggettoDraw, ByVal nomeCampo As String)
        ' Controllo parametri
        If o Is Nothing OrElse String.IsNullOrWhiteSpace(nomeCampo) OrElse o.ID < 0 Then
            ' Null objects, blank field names and negative IDs, such as an object not yet
            ' inserted, are silently ignored.
            Exit Sub
        End If

        ' Determina tabella
        Dim nomeTabella As String = GetNomeTabella(o)
        If String.IsNullOrEmpty(nomeTabella) Then
            Exit Sub
        End If

        ' Trova proprietà via riflessione
        Dim pi As Reflection.PropertyInfo = o.GetType().GetProperty(nomeCampo)
        If pi Is Nothing Then
            ' Only names that are real public properties of the object's runtime type reach the
            ' SQL text. An unknown name exits without writing.
            Exit Sub
        End If

        Dim valore As Object = pi.GetValue(o)

        ' Scrittura su DB
        Dim sql As String = $"UPDATE {nomeTabella} SET {nomeCampo} = @val WHERE ID = @id;"
        Using cmd As New SQLiteCommand(sql, cnn)
            ' A Nothing property value is stored as SQL NULL.
            cmd.Parameters.AddWithValue("@val", If(valore Is Nothing, DBNull.Value, valore))
            cmd.Parameters.AddWithValue("@id", o.ID)
            ' This command runs without a transaction.
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Ritorna il nome tabella corretto in base al tipo di oggetto
    ''' </summary>
    Private Function GetNomeTabella(ByVal o As IOggettoDraw) As String

        ' The first matching `TypeOf` wins, so if one of these types derives from another, the
        ' branch listed earlier decides the table. Types not listed return Nothing, which makes
        ' SalvaCampoNelDB skip the write.
        If TypeOf o Is Linea Then
            Return "Linee"
        ElseIf TypeOf o Is Polilinea Then
            Return "Polilinee"
        ElseIf TypeOf o Is Curva Then
            Return "Curve"
        ElseIf TypeOf o Is Superficie Then
            Return "Superfici"
        ElseIf TypeOf o Is Cerchio Then
            Return "Cerchi"
        ElseIf TypeOf o Is Arco Then
            Return "Archi"
        ElseIf TypeOf o Is Testo Then
            Return "Testi"
        ElseIf TypeOf o Is Immagine Then
            Return "Immagini"
        ElseIf TypeOf o Is Quota Then
            Return "Quote"
        ElseIf TypeOf o Is Cubo Then
            Return "Cubi"
        ElseIf TypeOf o Is Sfera Then
            Return "Sfere"
        ElseIf TypeOf o Is Cilindro Then
            Return "Cilindri"
        ElseIf TypeOf o Is Cono Then
            Return "Coni"
        ElseIf TypeOf o Is Piramide Then
            Return "Piramidi"
        ElseIf TypeOf o Is Parallelepipedo Then
            Return "Parallelepipedi"
        ElseIf TypeOf o Is Poliedro Then
            Return "Poliedri"
        ElseIf TypeOf o Is OggettoComposto Then
            Return "OggettiComposti"
        End If

        Return Nothing
    End Function
#End Region
End Module
