' Loads a drawing project from its SQLite database into the shared in-memory object lists, after
' first repairing inconsistent rows in the database itself. LeggiFile opens the connection, makes
' sure the Quote table exists and empties the lists. It then runs cleanup statements for orphan
' parent references, zero-length lines and dimensions, repeated polyline vertices, polylines left
' with too few points and orphan points. Next it reads every table in a fixed order, parent tables
' before their vertex or face tables and composites last so children can be attached. Failures on
' a row or a table are appended to the shared MsgErr text instead of stopping the load and are
' shown together at the end. Afterwards empty composites are deleted, curves that fail to compile
' are reported, and the undo/redo state is reset.
Imports System.Data.SQLite
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Text
Imports System.IO

Partial Public Module ModFileDB


#Region "LeggiFile"

    ''' <summary>
    ''' Rebuilds every object list from the database now reachable through cnn and reports problems
    ''' through MsgErr. The order is part of the contract: cleanup statements run before any SELECT,
    ''' so the lists reflect the repaired rows. Owner tables are read before their point, vertex and
    ''' face tables so that Find can locate the owner. OggettiComposti is read after all the simple
    ''' entities so AssociaFigliAComposti can see them.
    ''' </summary>
    Public Sub LeggiFile()

        ' --- Apro la connessione al db di SQLite ---
        If Not ApriConnessione(MsgErr) Then
            ' The early exit happens before SvuotaOggetti, so when the connection cannot be opened
            ' the lists still hold whatever they held before the call and nothing is loaded.
            MsgBox("Errore nella Lettura del File/Progetto" & vbCrLf &
                   NomeProgetto & vbCrLf &
                   MsgErr, MsgBoxStyle.Critical, "Leggi File/Progetto")
            ' Returning here also skips the final undo/redo reset, so the undo state from the
            ' previous project is left as it was.
            Return
        Else
            ' MsgErr is emptied only on the success path. From here on every step appends to it
            ' with &=, so the message shown at the end gathers the problems of this load only.
            MsgErr = ""

            ' Creating Quote when it is missing lets the later DELETE FROM Quote and SELECT FROM
            ' Quote run on files without that table, instead of each adding an error to MsgErr.
            If Not EsisteTabella("Quote") Then
                DB_CreaTabellaQuota()
            End If

        End If
        ' ---------------------------------------------------

        Dim Comando As New SQLiteCommand With {
            .Connection = cnn
        }

        ' --- Pulisco le liste di tutti gli oggetti ---
        SvuotaOggetti()
        ' ---------------------------------------------------

        ' ===========================================================
        ' =      FASE 1: LETTURA ENTITÀ PRINCIPALI E COMPOSTI
        ' ===========================================================

        ' ΝΟΤΑ BENE(1): l'ordine delle operazioni è molto importante a causa di potenziali errori che possono generare.

        ' ΝΟΤΑ BENE(2): Se si modifica una colonna di una tabella, ricordarsi di effettuare le opportune modifiche anche
        '                su EseguiPulizia di ProgettoDB.vb
        '                e sulla sezione di Salva
        '                lasciando i valori di default in sintonia con quelli presenti su ProgettoDB (funzione DB_CreaTabella…)

        ' Queste procedure non vengono fatte in Lettura.vb in quanto lo stesso file caricato potrebbe creare problemi
        ' in quanto questo file modificato da strumenti esterni (editor valuto) potrebbe contenere errori che non andrebbero bloccanti
        ' ===========================================================

        Dim strSql As String
        ' The list of tables to repair is the base entity types plus OggettiComposti itself. A
        ' composite whose own parent composite has vanished is therefore also detached.
        Dim tipi = tipiBase.Concat({"OggettiComposti"}).ToArray()
        ' Each table gets its own Try, so a table whose UPDATE fails, for example because it lacks
        ' the IdOggettoPadre column, only adds a line to MsgErr and the loop goes on with the next
        ' table.
        For Each tipo In tipi
            Try
                ' A parent reference pointing to a composite ID that no longer exists is reset to
                ' -1, which the readers below also use as the default for a missing parent.
                ' Example: a row with IdOggettoPadre = 7 when OggettiComposti has no ID 7 becomes
                ' -1. NULL and -1 are left untouched. The table name is put into the SQL text
                ' directly because it comes from the fixed list above.
                strSql =
                $"UPDATE {tipo}
               SET IdOggettoPadre = -1
               WHERE IdOggettoPadre IS NOT NULL
                 AND IdOggettoPadre <> -1
                 AND IdOggettoPadre NOT IN (SELECT ID FROM OggettiComposti);"

                ' The statement runs against the opened database file itself, so the repair
                ' changes the stored rows and not just the loaded objects.
                Using cmd As New SQLiteCommand(strSql, cnn)
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                ' The table name is kept in the message so the user can tell which table could not
                ' be repaired.
                MsgErr &= $"Errore pulizia (oggetti Orfani) tabella {tipo}: {ex.Message}" & vbCrLf
            End Try
        Next

        ' A line whose endpoints agree within 0.01 on all three axes is removed from the table.
        ' Example: (1, 2, 0) to (1.008, 2.005, 0) differs by 0.008 and 0.005 and 0, so it is
        ' deleted. A line that differs only by 0.02 on Y is kept, because all three conditions
        ' must hold together.
        Try
            ' una cosa è garantita dal programma TORSALIN : l'unica posizione distinta giuridicamente valida è quella
            ' tra un punto iniziale ed uno finale (non importa quale sia il primo e quale sia il secondo) e questa
            ' è garanzia sia dal disegno a video che dalla possibilità di editare le coordinate da menu di OpenGL.
            ' quindi:
            ' L'entità [linea] con le coordinate del punto iniziale e finale che sono le stesse non è giuridicamente valida.
            strSql =
                $"DELETE FROM Linee
           WHERE ABS(X1 - X2) <= 0.01 AND ABS(Y1 - Y2) <= 0.01 AND ABS(Z1 - Z2) <= 0.01;"

            ' Because the delete happens before the SELECT on Linee, degenerate lines never reach
            ' the Linee list.
            Using cmd As New SQLiteCommand(strSql, cnn)
                cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            MsgErr &= $"Errore nella pulizia di Linee coincidenti: {ex.Message}" & vbCrLf
        End Try

        ' Only pairs of rows whose rowids differ by exactly one within the same polyline are
        ' compared, so the stored row order stands for the vertex order. The subquery is evaluated
        ' before anything is deleted, so each comparison uses the original rows. Example: rowids
        ' 10, 11 and 12 all at the same point give matching pairs (10,11) and (11,12), so 11 and
        ' 12 are deleted and only 10 is kept.
        Try
            ' Pulizia punti polilinea consecutivi compresi tra 0.01
            ' (Stesso principio: due punti consecutivi `se coincidenti o entro tolleranza` vanno eliminati, anche
            ' quando la polilinea è chiusa [ovvero quando il primo punto coincide con l'ultimo, il discorso del
            ' vertice [rowid + 1] coincidente con il vertice[rowid] già spiegato non cambia nulla, poiché un poligono
            ' chiuso ha stesso senso di una polilinea aperta (se ovviamente non allo stesso modo di una flood)
            strSql =
            $"
            DELETE FROM PuntiPolilinea
            WHERE rowid IN (
                SELECT v2.rowid
                FROM PuntiPolilinea v1
                JOIN PuntiPolilinea v2
                  ON v1.IdPolilinea = v2.IdPolilinea
                 AND v2.rowid = v1.rowid + 1
                WHERE ABS(v1.X - v2.X) <= 0.01
                  AND ABS(v1.Y - v2.Y) <= 0.01
                  AND ABS(v1.Z - v2.Z) <= 0.01
            );"

            ' This must run before the vertex-count check below. A polyline of two coincident
            ' points drops to one point here and is then removed by the next statement.
            Using cmd As New SQLiteCommand(strSql, cnn)
                cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            MsgErr &= $"Errore nella pulizia vertici coincidenti Polilinea: {ex.Message}" & vbCrLf
        End Try

        ' The LEFT JOIN keeps polylines with no points at all, so COUNT(v.ID) is 0 for them and
        ' they are deleted as well. One with exactly two remaining points is kept.
        Try
            ' Rimuove le polilinee che hanno meno di 2 punti in PuntiPolilinea
            ' (Da registrare che il check coincidente punto incominaciota e quello terminale sopra fatto deve avvenire prima)
            strSql =
            $"
            DELETE FROM Polilinee
            WHERE ID IN (
                SELECT p.ID
                FROM Polilinee p
                LEFT JOIN PuntiPolilinea v ON v.IdPolilinea = p.ID
                GROUP BY p.ID
                HAVING COUNT(v.ID) < 2
            );"

            ' Deleting a polyline here can leave its own single remaining vertex behind, which is
            ' why the orphan-point cleanup follows and not precedes this step.
            Using cmd As New SQLiteCommand(strSql, cnn)
                cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            MsgErr &= $"Errore nell'eliminare polilinee con meno di due vertici: {ex.Message}" & vbCrLf
        End Try

        ' Removes points whose IdPolilinea has no matching polyline, including the lone vertices
        ' left by the previous statement. The point reader below would drop such points anyway,
        ' but this also clears them from the stored file.
        Try
            ' Rimuove i punti delle polilinee che non esistono più nella tabella
            strSql = $"DELETE FROM PuntiPolilinea WHERE IdPolilinea NOT IN (SELECT ID FROM Polilinee);"

            Using cmd As New SQLiteCommand(strSql, cnn)
                cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            MsgErr &= $"Errore nel ripulire punti polilinea orfani: {ex.Message}" & vbCrLf
        End Try

        ' Same tolerance test as for Linee. A dimension whose two points agree within 0.01 on X, Y
        ' and Z is deleted before the Quote table is read.
        Try

            ' Quota con le coordinate del punto iniziale e finale che sono le stesse non è giuridicamente valida.
            strSql =
                $"DELETE FROM Quote
           WHERE ABS(X1 - X2) <= 0.01 AND ABS(Y1 - Y2) <= 0.01 AND ABS(Z1 - Z2) <= 0.01;"

            ' This statement relies on the Quote table created at the start when it was missing.
            Using cmd As New SQLiteCommand(strSql, cnn)
                cmd.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            MsgErr &= $"Errore nella rimozione quote degenerate: {ex.Message}" & vbCrLf
        End Try

        ' Leggo tutte le righe della tabella Linee presenti nel database e  ogni riga rappresenta una linea,
        ' con le sue coordinate e proprietà grafiche, e la aggiunge alla lista Linee
        Try
            ' Comando is shared by all the table reads below, and only its CommandText changes.
            ' Each reader is closed by its Using block before the next query is set. ORDER BY ID
            ' makes the list order follow the stored IDs.
            Comando.CommandText = "SELECT * FROM Linee ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                ' Two levels of Try apply to every table read: the inner one skips a single bad
                ' row and keeps reading, and the outer one covers a failure of the query itself,
                ' such as a missing table or column, and skips that table only.
                While Lettore.Read
                    Try
                        ' CSng, CInt, CStr and CBool throw on a NULL field. Since none of these
                        ' columns is checked with IsDBNull, any NULL skips the whole line with a
                        ' message. The Colore column goes into ColoreRifObj.
                        Dim Ogg As New Linea With {
                            .Punto1 = New Point3D(CSng(Lettore("X1")), CSng(Lettore("Y1")), CSng(Lettore("Z1"))),
                            .Punto2 = New Point3D(CSng(Lettore("X2")), CSng(Lettore("Y2")), CSng(Lettore("Z2"))),
                            .ColoreRifObj = StringToColor(CStr(Lettore("Colore"))),
                            .Spessore = CSng(Lettore("Spessore")),
                            .TipoTratteggio = CStr(Lettore("TipoTratteggio")),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }

                        Linee.Add(Ogg)
                    Catch ex As Exception
                        ' SafeID(Lettore) supplies the ID text for the message, so the user can
                        ' find the skipped row.
                        MsgErr &= $"Linea ID {SafeID(Lettore)} ignorata: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Linee: {ex.Message}" & vbCrLf
        End Try

        ' Leggo tutte le righe della tabella Polilinee dal database e crea un oggetto Polilinea a partire
        ' dai dati letti (Colore, Spessore, Tipo, Padre, Z-order, Visibilità e ID), poi lo aggiunge alla lista Polilinee.
        Try
            ' Polilinee is read before PuntiPolilinea so that the point loop below can find each
            ' owning polyline in the list.
            Comando.CommandText = "SELECT * FROM Polilinee ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' A NULL Raccordo falls back to "Lineare", while NULL values in the other
                        ' columns still make the row throw and be skipped. The polyline starts
                        ' with no points, and they are attached by the next read.
                        Dim Ogg As New Polilinea With {
                            .ColoreRifObj = StringToColor(CStr(Lettore("Colore"))),
                            .Spessore = CSng(Lettore("Spessore")),
                            .TipoTratteggio = CStr(Lettore("TipoTratteggio")),
                            .Raccordo = If(IsDBNull(Lettore("Raccordo")), "Lineare", CStr(Lettore("Raccordo"))),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }

                        Polilinee.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Polilinea ID {SafeID(Lettore)} ignorata: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Polilinee: {ex.Message}" & vbCrLf
        End Try

        ' Legge tutti i punti dai record della tabella PuntiPolilinea, e inserisce ogni vertice
        ' nella lista corretta relativa alle polilinee.
        Try
            ' Ordering by IdPolilinea and then ID keeps the vertices of one polyline together and
            ' in stored ID order. Punti.Add appends, so this order becomes the vertex order of
            ' each polyline.
            Comando.CommandText = "SELECT * FROM PuntiPolilinea ORDER BY IdPolilinea, ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' The point is built before its owner is looked up, so a point with a NULL
                        ' coordinate throws here and is reported even if its polyline does not
                        ' exist.
                        Dim Pto As New Point3D(CSng(Lettore("X")), CSng(Lettore("Y")), CSng(Lettore("Z")))
                        ' 1. Legge quale Polilinea proprietaria ha questo punto
                        Dim PolPar As Integer = CInt(Lettore("IdPolilinea"))
                        ' 2. Recupera la polilinea a cui aggiungere il punto (lo aggiunge se trovata)
                        Dim p = Polilinee.Find(Function(pp) pp.ID = PolPar)
                        ' A point whose polyline is not in the list, for example because that
                        ' polyline's row was skipped for a bad value, is dropped without any
                        ' message.
                        If p IsNot Nothing Then
                            ' 3. Aggiunge il punto alla lista dei vertici della Polilinea
                            p.Punti.Add(Pto)
                        End If
                    Catch ex As Exception
                        MsgErr &= $"PuntoPolilinea ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella PuntiPolilinea: {ex.Message}" & vbCrLf
        End Try

        ' Legge tutte le curve dal database e crea un oggetto Curva con tutte le loro proprietà (ancora, espressioni,
        ' limiti, colore, ecc.) poi le aggiunge alla lista Curve.
        Try
            ' Curves keep their expressions ExprX, ExprY and ExprZ, the parameter range S0 to S1
            ' with step DS, and Parametri as text. They are checked only later, through Compila,
            ' after all tables are loaded.
            Comando.CommandText = "SELECT * FROM Curve ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' The curve reads its colour from ColoreLinea into ColoreRifObj, and its
                        ' style and width from TipoLinea and SpessoreLinea, not from the Colore,
                        ' Spessore and TipoTratteggio columns used by lines.
                        Dim Ogg As New Curva With {
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ColoreRifObj = StringToColor(CStr(Lettore("ColoreLinea"))),
                            .TipoLinea = CStr(Lettore("TipoLinea")),
                            .SpessoreLinea = CSng(Lettore("SpessoreLinea")),
                            .TipoCurva = CStr(Lettore("TipoCurva")),
                            .Ancora = New Point3D(CSng(Lettore("Xa")), CSng(Lettore("Ya")), CSng(Lettore("Za"))),
                            .ExprX = CStr(Lettore("ExprX")),
                            .ExprY = CStr(Lettore("ExprY")),
                            .ExprZ = CStr(Lettore("ExprZ")),
                            .S0 = CSng(Lettore("s0")),
                            .S1 = CSng(Lettore("s1")),
                            .DS = CSng(Lettore("DS")),
                            .Parametri = CStr(Lettore("Parametri")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }

                        Curve.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Curva ID {SafeID(Lettore)} ignorata: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using

        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Curve: {ex.Message}" & vbCrLf
        End Try

        ' Legge tutte le righe della tabella Superfici dal database e crea oggetti Superficie con le loro
        ' proprietà grafiche e informative, poi le aggiunge alla lista Superfici.
        Try
            ' Superfici must be loaded before VerticiSuperficie so that the vertex loop can find
            ' each surface by ID.
            Comando.CommandText = "SELECT * FROM Superfici ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' The surface gets its line colour in ColoreRifObj and a separate fill
                        ' colour in ColoreRiempimento. Its vertex lists stay empty until the next
                        ' read fills them.
                        Dim Ogg As New Superficie With {
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .TipoLinea = CStr(Lettore("TipoLinea")),
                            .ColoreRifObj = StringToColor(CStr(Lettore("ColoreLinea"))),
                            .SpessoreLinea = CSng(Lettore("SpessoreLinea")),
                            .Campitura = CStr(Lettore("Campitura")),
                            .ColoreRiempimento = StringToColor(CStr(Lettore("ColoreRiempimento"))),
                            .Immagine = CStr(Lettore("Immagine")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }

                        Superfici.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Superficie ID {SafeID(Lettore)} ignorata: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Superfici: {ex.Message}" & vbCrLf
        End Try

        ' Legge ogni vertice delle superfici dalla tabella "VerticiSuperficie", crea il punto 3D e
        ' lo inserisce nella superficie di appartenenza, distinguendo vertici esterni da quelli interni.
        Try
            ' Ordering by IdSuperficie and then ID keeps each surface's vertices together and in
            ' ID order, and that becomes the order of the outer and inner vertex lists.
            Comando.CommandText = "SELECT * FROM VerticiSuperficie ORDER BY IdSuperficie, ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        Dim qq As New Point3D(CSng(Lettore("X")), CSng(Lettore("Y")), CSng(Lettore("Z")))
                        ' A NULL IsInterno counts as 0, so such a vertex joins the outer list.
                        Dim flag As Integer = 0
                        If Not IsDBNull(Lettore("IsInterno")) Then
                            flag = Convert.ToInt32(Lettore("IsInterno"))
                        End If
                        ' As with polyline points, a vertex whose surface is not in the list is
                        ' silently dropped.
                        Dim IdSup As Integer = CInt(Lettore("IdSuperficie"))
                        Dim P = Superfici.Find(Function(pp) pp.ID = IdSup)
                        If P IsNot Nothing Then
                            ' The value 0 sends the vertex to Vertici and 1 sends it to
                            ' VerticiInt. Any other value, such as 2, adds it to neither list.
                            If flag = 0 Then
                                P.Vertici.Add(qq)
                            End If
                            If flag = 1 Then
                                P.VerticiInt.Add(qq)
                            End If
                        End If
                    Catch ex As Exception
                        MsgErr &= $"VerticeSuperficie ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella VerticiSuperficie: {ex.Message}" & vbCrLf
        End Try

        ' Legge tutti i cerchi dalla tabella "Cerchi" e crea gli oggetti Cerchio con tutte le proprietà
        ' (centro, raggio, rotazione, colori, spessore, padre, visibilità e ID), poi li aggiunge alla lista Cerchi.
        Try
            ' Circles carry position and orientation as Centro, Raggio and the three angles Alfa,
            ' Beta and Gamma. No NULL is tolerated, so a NULL in any column skips the row.
            Comando.CommandText = "SELECT * FROM Cerchi ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' Here ColoreLinea goes to ColoreLinea while the ColoreRiempimento column
                        ' goes to ColoreRifObj. ColoreRifObj holds the fill colour for circles,
                        ' unlike Linee where it holds the line colour.
                        Dim Ogg As New Cerchio With {
                        .Centro = New Point3D(CSng(Lettore("CentroX")), CSng(Lettore("CentroY")), CSng(Lettore("CentroZ"))),
                        .Raggio = CSng(Lettore("Raggio")),
                        .Alfa = CSng(Lettore("Alfa")),
                        .Beta = CSng(Lettore("Beta")),
                        .Gamma = CSng(Lettore("Gamma")),
                        .TipoLinea = CStr(Lettore("TipoLinea")),
                        .ColoreLinea = StringToColor(CStr(Lettore("ColoreLinea"))),
                        .SpessoreLinea = CSng(Lettore("SpessoreLinea")),
                        .Campitura = CStr(Lettore("Campitura")),
                        .ColoreRifObj = StringToColor(CStr(Lettore("ColoreRiempimento"))),
                        .Immagine = CStr(Lettore("Immagine")),
                        .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                        .ZOrder = CInt(Lettore("ZOrder")),
                        .Hide = CBool(Lettore("Hide")),
                        .ID = CInt(Lettore("ID"))
                    }

                        Cerchi.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Cerchio ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Cerchi: {ex.Message}" & vbCrLf
        End Try

        ' Legge ogni arco dalla tabella "Archi", crea un oggetto Arco con tutte le sue proprietà (centro,
        ' puntoInizio, puntoFine, colori, spessore, padre, visibilità, ID) e lo aggiunge alla lista Archi.
        Try
            ' Arcs are stored as a centre plus start and end points, each as three separate
            ' coordinate columns.
            Comando.CommandText = "SELECT * FROM Archi ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' The colour mapping is the same as for circles: ColoreLinea goes to
                        ' ColoreLinea and ColoreRiempimento goes to ColoreRifObj.
                        Dim Ogg As New Arco With {
                        .Centro = New Point3D(CSng(Lettore("CentroX")), CSng(Lettore("CentroY")), CSng(Lettore("CentroZ"))),
                        .PuntoInizio = New Point3D(CSng(Lettore("PuntoInizioX")), CSng(Lettore("PuntoInizioY")), CSng(Lettore("PuntoInizioZ"))),
                        .PuntoFine = New Point3D(CSng(Lettore("PuntoFineX")), CSng(Lettore("PuntoFineY")), CSng(Lettore("PuntoFineZ"))),
                        .TipoLinea = CStr(Lettore("TipoLinea")),
                        .ColoreLinea = StringToColor(CStr(Lettore("ColoreLinea"))),
                        .SpessoreLinea = CSng(Lettore("SpessoreLinea")),
                        .Campitura = CStr(Lettore("Campitura")),
                        .ColoreRifObj = StringToColor(CStr(Lettore("ColoreRiempimento"))),
                        .Immagine = CStr(Lettore("Immagine")),
                        .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                        .ZOrder = CInt(Lettore("ZOrder")),
                        .Hide = CBool(Lettore("Hide")),
                        .ID = CInt(Lettore("ID"))
                    }

                        Archi.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Arco ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Archi: {ex.Message}" & vbCrLf
        End Try

        'Testo = {Font FontType,
        '         Single FontSize,
        '         FontStyle FontStyle,           1=Bold, 2=Italic, 3=BoldItalic, 4=Underline, 5=BoldUnderline, 6=ItalicUnderline
        '                                        7=BoldItalicUnderline, 8=Strikeout, 9=BoldStrikeout, 10=StrikeoutItalic,
        '                                        11=BoldStrikeoutItalic
        '         Boolean SfondoOpaco,
        '         Color ColoreSfondo}

        ' Legge tutti i record dalla tabella "Testi" e crea oggetti Testo partendo da ogni riga, costruendo
        ' il font e assegnando tutte le proprietà grafiche e geometriche richieste.
        Try
            ' The font of each text is rebuilt from three separate columns, FontName, FontSize and
            ' FontStyle, and each column has its own default when it is NULL.
            Comando.CommandText = "SELECT * FROM Testi ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        Dim txtFont As String = If(IsDBNull(Lettore("FontName")), "Arial", CStr(Lettore("FontName")))
                        Dim txtSze As Single = If(IsDBNull(Lettore("FontSize")), 8.0F, CSng(Lettore("FontSize")))
                        ' The integer is cast straight to the FontStyle flags, where Bold = 1,
                        ' Italic = 2, Underline = 4 and Strikeout = 8. A stored 5 therefore
                        ' becomes Bold plus Underline and 3 becomes Bold plus Italic, while NULL
                        ' gives 0, Regular.
                        Dim txtSty As FontStyle = CType(If(IsDBNull(Lettore("FontStyle")), 0, CInt(Lettore("FontStyle"))), FontStyle)
                        Dim fnt As Font
                        Try
                            ' If the Font constructor throws, for instance for a size of zero or
                            ' below, the inner Catch replaces it with Arial 8.25 Regular. A bad
                            ' font therefore does not cost the whole text row.
                            fnt = New Font(txtFont, txtSze, txtSty, Drawing.GraphicsUnit.Point)
                        Catch
                            fnt = New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point)
                            ' in caso di font errato
                        End Try

                        ' Only the font fields and SfondoOpaco are protected against NULL. A NULL
                        ' in any other column, such as Contenuto or ColoreSfondo, still skips the
                        ' row.
                        Dim Ogg As New Testo With {
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .Posizione = New Point3D(CSng(Lettore("PosizioneX")), CSng(Lettore("PosizioneY")), CSng(Lettore("PosizioneZ"))),
                            .Alfa = CSng(Lettore("Alfa")),
                            .Beta = CSng(Lettore("Beta")),
                            .Gamma = CSng(Lettore("Gamma")),
                            .nCarRiga = CInt(Lettore("nCarRiga")),
                            .Interlinea = CSng(Lettore("Interlinea")),
                            .Contenuto = CStr(Lettore("Contenuto")),
                            .Carattere = fnt,
                            .Colore = StringToColor(CStr(Lettore("Colore"))),
                            .SfondoOpaco = Not IsDBNull(Lettore("SfondoOpaco")) AndAlso CInt(Lettore("SfondoOpaco")) <> 0,
                            .ColoreSfondo = StringToColor(CStr(Lettore("ColoreSfondo"))),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }

                        Testi.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Testo ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using

        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Testi: {ex.Message}" & vbCrLf
        End Try

        ' Legge tutti i record dalla tabella "Immagini", costruisce oggetti Immagine con posizione, scala, angolo,
        ' trame, layout e impostazioni di trasparenza, testo, ecc., e li aggiunge alla lista.
        Try
            ' Images are read with the most forgiving rules here. Almost every column has a
            ' default when it is NULL, so older or partly filled rows still load.
            Comando.CommandText = "SELECT * FROM Immagini ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' The defaults are parent -1, an empty file name, position and angles 0,
                        ' size 0, scale 1, hatch angle 0, layout from DCglobale.ImageLayout, and
                        ' not hidden. ZOrder and ID have no default, so a NULL there still skips
                        ' the row.
                        Dim Ogg As New Immagine With {
                            .IdOggettoPadre = If(IsDBNull(Lettore("IdOggettoPadre")), -1, CInt(Lettore("IdOggettoPadre"))),
                            .NomeFile = If(IsDBNull(Lettore("NomeFile")), "", CStr(Lettore("NomeFile"))),
                            .Posizione = New Point3D(CSng(If(IsDBNull(Lettore("PosX")), 0, Lettore("PosX"))), CSng(If(IsDBNull(Lettore("PosY")), 0, Lettore("PosY"))), CSng(If(IsDBNull(Lettore("PosZ")), 0, Lettore("PosZ")))),
                            .Alfa = CSng(If(IsDBNull(Lettore("Alfa")), 0, Lettore("Alfa"))),
                            .Beta = CSng(If(IsDBNull(Lettore("Beta")), 0, Lettore("Beta"))),
                            .Gamma = CSng(If(IsDBNull(Lettore("Gamma")), 0, Lettore("Gamma"))),
                            .Larghezza = CSng(If(IsDBNull(Lettore("Larghezza")), 0, Lettore("Larghezza"))),
                            .Altezza = CSng(If(IsDBNull(Lettore("Altezza")), 0, Lettore("Altezza"))),
                            .ScalaX = CSng(If(IsDBNull(Lettore("ScalaX")), 1, Lettore("ScalaX"))),
                            .ScalaY = CSng(If(IsDBNull(Lettore("ScalaY")), 1, Lettore("ScalaY"))),
                            .AngTrama = CSng(If(IsDBNull(Lettore("AngTrama")), 0, Lettore("AngTrama"))),
                            .Layout = If(IsDBNull(Lettore("Layout")), DCglobale.ImageLayout, CStr(Lettore("Layout"))),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(If(IsDBNull(Lettore("Hide")), False, Lettore("Hide"))),
                            .ID = CInt(Lettore("ID"))
                        }

                        Immagini.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Immagine ID {SafeID(Lettore)} ignorata: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Immagini: {ex.Message}" & vbCrLf
        End Try

        ' Leggo tutte le righe della tabella "Quote" nel database.
        ' Ogni riga rappresenta una quota tra due punti e definisce una nuova Quota con geometria e stile.
        Try
            ' The Quote table is guaranteed to exist by the check at the start of the method.
            ' Dimensions with coincident endpoints were already deleted above.
            Comando.CommandText = "SELECT * FROM Quote ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' NULL font columns fall back to Arial, 8.25 and Regular. The same values
                        ' are used in the Catch below when the Font constructor throws.
                        Dim FontName As String = If(IsDBNull(Lettore("FontName")), "Arial", CStr(Lettore("FontName")))
                        Dim FontSize As Single = If(IsDBNull(Lettore("FontSize")), 8.25F, CSng(Lettore("FontSize")))
                        Dim FontStyle As FontStyle = CType(If(IsDBNull(Lettore("FontStyle")), 0, CInt(Lettore("FontStyle"))), FontStyle)
                        Dim fnt As Font
                        Try
                            fnt = New Font(FontName, FontSize, FontStyle, GraphicsUnit.Point)
                        Catch
                            fnt = New Font("Arial", 8.25!, FontStyle.Regular, GraphicsUnit.Point) ' fallback
                        End Try
                        ' Every column except ID has a default: coordinates 0, empty text, style
                        ' "Obliquo", size 1, angle 0, parent -1, ZOrder 0, not hidden. A NULL
                        ' colour passes the text of Color.Black to StringToColor.
                        Dim Ogg As New Quota With {
                        .Punto1 = New Point3D(CSng(If(IsDBNull(Lettore("X1")), 0, Lettore("X1"))), CSng(If(IsDBNull(Lettore("Y1")), 0, Lettore("Y1"))), CSng(If(IsDBNull(Lettore("Z1")), 0, Lettore("Z1")))),
                        .Punto2 = New Point3D(CSng(If(IsDBNull(Lettore("X2")), 0, Lettore("X2"))), CSng(If(IsDBNull(Lettore("Y2")), 0, Lettore("Y2"))), CSng(If(IsDBNull(Lettore("Z2")), 0, Lettore("Z2")))),
                        .TestoQuota = If(IsDBNull(Lettore("TestoQuota")), "", CStr(Lettore("TestoQuota"))),
                        .Stile = If(IsDBNull(Lettore("Stile")), "Obliquo", CStr(Lettore("Stile"))),
                        .Dimensione = If(IsDBNull(Lettore("Dimensione")), 1.0F, CSng(Lettore("Dimensione"))),
                        .Angolo = If(IsDBNull(Lettore("Angolo")), 0.0F, CSng(Lettore("Angolo"))),
                        .Colore = StringToColor(If(IsDBNull(Lettore("Colore")), Color.Black.ToString(), CStr(Lettore("Colore")))),
                        .Carattere = fnt,
                        .IdOggettoPadre = If(IsDBNull(Lettore("IdOggettoPadre")), -1, CInt(Lettore("IdOggettoPadre"))),
                        .ZOrder = If(IsDBNull(Lettore("ZOrder")), 0, CInt(Lettore("ZOrder"))),
                        .Hide = CBool(If(IsDBNull(Lettore("Hide")), False, Lettore("Hide"))),
                        .ID = CInt(Lettore("ID"))
                    }

                        Quote.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Quota ID {SafeID(Lettore)} ignorata: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Quote: {ex.Message}" & vbCrLf
        End Try

        Try
            ' Cubes, spheres, cylinders, boxes, pyramids and cones follow the same pattern as
            ' lines: every column is converted directly, and the first NULL or bad value skips the
            ' row with a message.
            Comando.CommandText = "SELECT * FROM Cubi ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' A cube is a position, three rotation angles and one side length. Its two
                        ' bases have their own colours, and the side colour goes into
                        ' ColoreRifObj.
                        Dim Ogg As New Cubo With {
                            .Posizione = New Point3D(CSng(Lettore("PosizioneX")), CSng(Lettore("PosizioneY")), CSng(Lettore("PosizioneZ"))),
                            .Alfa = CSng(Lettore("Alfa")),
                            .Beta = CSng(Lettore("Beta")),
                            .Gamma = CSng(Lettore("Gamma")),
                            .Lato = CSng(Lettore("Lato")),
                            .ColoreBaseInferiore = StringToColor(CStr(Lettore("ColoreBaseInferiore"))),
                            .ColoreBaseSuperiore = StringToColor(CStr(Lettore("ColoreBaseSuperiore"))),
                            .ColoreRifObj = StringToColor(CStr(Lettore("ColoreLati"))),
                            .Campitura = CStr(Lettore("Campitura")),
                            .Immagine = CStr(Lettore("Immagine")),
                            .MostraFacceNascoste = CBool(Lettore("MostraFacceNascoste")),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }

                        Cubi.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Cubo ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Cubi: {ex.Message}" & vbCrLf
        End Try

        Try
            Comando.CommandText = "SELECT * FROM Sfere ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' A sphere has one colour, read from Colore into ColoreRifObj, plus the
                        ' two display flags MostraFacceNascoste and DisegnaLineeCostruzione.
                        Dim Ogg As New Sfera With {
                            .Centro = New Point3D(CSng(Lettore("CentroX")), CSng(Lettore("CentroY")), CSng(Lettore("CentroZ"))),
                            .Raggio = CSng(Lettore("Raggio")),
                            .ColoreRifObj = StringToColor(CStr(Lettore("Colore"))),
                            .Campitura = CStr(Lettore("Campitura")),
                            .Immagine = CStr(Lettore("Immagine")),
                            .MostraFacceNascoste = CBool(Lettore("MostraFacceNascoste")),
                            .DisegnaLineeCostruzione = CBool(Lettore("DisegnaLineeCostruzione")),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }
                        Sfere.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Sfera ID {SafeID(Lettore)} ignorata: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Sfere: {ex.Message}" & vbCrLf
        End Try

        Try
            Comando.CommandText = "SELECT * FROM Cilindri ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' A cylinder is defined by the two points Punto1 and Punto2 and a radius.
                        ' The ColoreLati column supplies ColoreRifObj.
                        Dim Ogg As New Cilindro With {
                            .Punto1 = New Point3D(CSng(Lettore("Punto1X")), CSng(Lettore("Punto1Y")), CSng(Lettore("Punto1Z"))),
                            .Punto2 = New Point3D(CSng(Lettore("Punto2X")), CSng(Lettore("Punto2Y")), CSng(Lettore("Punto2Z"))),
                            .Raggio = CSng(Lettore("Raggio")),
                            .ColoreBaseInferiore = StringToColor(CStr(Lettore("ColoreBaseInferiore"))),
                            .ColoreBaseSuperiore = StringToColor(CStr(Lettore("ColoreBaseSuperiore"))),
                            .ColoreRifObj = StringToColor(CStr(Lettore("ColoreLati"))),
                            .Campitura = CStr(Lettore("Campitura")),
                            .Immagine = CStr(Lettore("Immagine")),
                            .DisegnaLineeCostruzione = CBool(Lettore("DisegnaLineeCostruzione")),
                            .MostraFacceNascoste = CBool(Lettore("MostraFacceNascoste")),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }
                        Cilindri.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Cilindro ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Cilindri: {ex.Message}" & vbCrLf
        End Try

        Try
            Comando.CommandText = "SELECT * FROM Parallelepipedi ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' A box uses a position, rotation angles and three dimensions, Lunghezza,
                        ' Larghezza and Altezza. It has the same colour layout as the cube.
                        Dim Ogg As New Parallelepipedo With {
                            .Posizione = New Point3D(CSng(Lettore("PosizioneX")), CSng(Lettore("PosizioneY")), CSng(Lettore("PosizioneZ"))),
                            .Alfa = CSng(Lettore("Alfa")),
                            .Beta = CSng(Lettore("Beta")),
                            .Gamma = CSng(Lettore("Gamma")),
                            .Lunghezza = CSng(Lettore("Lunghezza")),
                            .Larghezza = CSng(Lettore("Larghezza")),
                            .Altezza = CSng(Lettore("Altezza")),
                            .ColoreBaseInferiore = StringToColor(CStr(Lettore("ColoreBaseInferiore"))),
                            .ColoreBaseSuperiore = StringToColor(CStr(Lettore("ColoreBaseSuperiore"))),
                            .ColoreRifObj = StringToColor(CStr(Lettore("ColoreLati"))),
                            .Campitura = CStr(Lettore("Campitura")),
                            .Immagine = CStr(Lettore("Immagine")),
                            .MostraFacceNascoste = CBool(Lettore("MostraFacceNascoste")),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }
                        Parallelepipedi.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Parallelepipedo ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Parallelepipedi: {ex.Message}" & vbCrLf
        End Try

        Try
            Comando.CommandText = "SELECT * FROM Piramidi ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' A pyramid is given by the centre of its base, the apex Vertice, the base
                        ' side length and an Angolo. ColoreLati supplies ColoreRifObj.
                        Dim Ogg As New Piramide With {
                            .CentroBase = New Point3D(CSng(Lettore("CentroBaseX")), CSng(Lettore("CentroBaseY")), CSng(Lettore("CentroBaseZ"))),
                            .Vertice = New Point3D(CSng(Lettore("VerticeX")), CSng(Lettore("VerticeY")), CSng(Lettore("VerticeZ"))),
                            .BaseLato = CSng(Lettore("BaseLato")),
                            .Angolo = CSng(Lettore("Angolo")),
                            .ColoreBase = StringToColor(CStr(Lettore("ColoreBase"))),
                            .ColoreRifObj = StringToColor(CStr(Lettore("ColoreLati"))),
                            .Campitura = CStr(Lettore("Campitura")),
                            .Immagine = CStr(Lettore("Immagine")),
                            .MostraFacceNascoste = CBool(Lettore("MostraFacceNascoste")),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }
                        Piramidi.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Piramide ID {SafeID(Lettore)} ignorata: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Piramidi: {ex.Message}" & vbCrLf
        End Try

        Try
            Comando.CommandText = "SELECT * FROM Coni ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' A cone is stored like the pyramid but with a base radius in place of
                        ' side and angle. Its lateral colour comes from the ColoreLaterale column,
                        ' not ColoreLati.
                        Dim Ogg As New Cono With {
                            .CentroBase = New Point3D(CSng(Lettore("CentroBaseX")), CSng(Lettore("CentroBaseY")), CSng(Lettore("CentroBaseZ"))),
                            .Vertice = New Point3D(CSng(Lettore("VerticeX")), CSng(Lettore("VerticeY")), CSng(Lettore("VerticeZ"))),
                            .Raggio = CSng(Lettore("Raggio")),
                            .ColoreBase = StringToColor(CStr(Lettore("ColoreBase"))),
                            .ColoreRifObj = StringToColor(CStr(Lettore("ColoreLaterale"))),
                            .Campitura = CStr(Lettore("Campitura")),
                            .Immagine = CStr(Lettore("Immagine")),
                            .DisegnaLineeCostruzione = CBool(Lettore("DisegnaLineeCostruzione")),
                            .MostraFacceNascoste = CBool(Lettore("MostraFacceNascoste")),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }
                        Coni.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Cono ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Coni: {ex.Message}" & vbCrLf
        End Try

        Try
            ' Poliedri must be read before VerticiPoliedro and FaccePoliedro so that both of the
            ' following loops can find the owning polyhedron.
            Comando.CommandText = "SELECT * FROM Poliedri ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' The polyhedron starts with empty Vertici and Facce, and the two reads
                        ' below fill them.
                        Dim Ogg As New Poliedro With {
                            .Descrizione = CStr(Lettore("Descrizione")),
                            .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                            .Alfa = CSng(Lettore("Alfa")),
                            .Beta = CSng(Lettore("Beta")),
                            .Gamma = CSng(Lettore("Gamma")),
                            .ColoreRifObj = StringToColor(CStr(Lettore("Colore"))),
                            .Campitura = CStr(Lettore("Campitura")),
                            .Immagine = CStr(Lettore("Immagine")),
                            .MostraFacceNascoste = CBool(Lettore("MostraFacceNascoste")),
                            .ZOrder = CInt(Lettore("ZOrder")),
                            .Hide = CBool(Lettore("Hide")),
                            .ID = CInt(Lettore("ID"))
                        }
                        Poliedri.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"Poliedro ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella Poliedri: {ex.Message}" & vbCrLf
        End Try

        Try
            ' Ordering by IdPoliedro and then ID fixes the position of each vertex in Vertici. The
            ' faces below refer to vertices by these positions, so this order must match the one
            ' used when the vertices were saved.
            Comando.CommandText = "SELECT * FROM VerticiPoliedro ORDER BY IdPoliedro, ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        Dim IdPol As Integer = CInt(Lettore("IdPoliedro"))
                        Dim Pol = Poliedri.Find(Function(poly) poly.ID = IdPol)
                        ' A vertex whose polyhedron is missing from the list is dropped without a
                        ' message.
                        If Pol IsNot Nothing Then Pol.Vertici.Add(New Point3D(CSng(Lettore("X")), CSng(Lettore("Y")), CSng(Lettore("Z"))))
                    Catch ex As Exception
                        MsgErr &= $"VerticePoliedro ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella VerticiPoliedro: {ex.Message}" & vbCrLf
        End Try

        Try
            ' Faces are added in IdPoliedro and ID order, and each face is one array of vertex
            ' indexes.
            Comando.CommandText = "SELECT * FROM FaccePoliedro ORDER BY IdPoliedro, ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try

                        Dim IdPolF As Integer = CInt(Lettore("IdPoliedro"))
                        Dim PolF = Poliedri.Find(Function(poly) poly.ID = IdPolF)
                        If PolF IsNot Nothing Then
                            Dim facce() As Integer
                            ' The Vertici text is split on commas and each part is trimmed and
                            ' converted. For example "0, 1, 2" becomes {0, 1, 2}. An empty part,
                            ' as in "0,,2" or a trailing comma, makes CInt throw, so the whole
                            ' face is skipped and reported.
                            facce = CStr(Lettore("Vertici")).Split({","c}, StringSplitOptions.None).Select(Function(s) CInt(s.Trim())).ToArray()
                            PolF.Facce.Add(facce)
                        End If
                    Catch ex As Exception
                        MsgErr &= $"FacciaPoliedro ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella FaccePoliedro: {ex.Message}" & vbCrLf
        End Try


        Try
            ' Composites are read after every simple entity table so that AssociaFigliAComposti
            ' can link children that are already in their lists.
            Comando.CommandText = "SELECT * FROM OggettiComposti ORDER BY ID"
            Using Lettore = Comando.ExecuteReader()
                While Lettore.Read
                    Try
                        ' The composite is built with its centre and rotation angles only. Its
                        ' Figli are filled by the association step that follows.
                        Dim Ogg As New OggettoComposto With {
                        .Descrizione = CStr(Lettore("Descrizione")),
                        .IdOggettoPadre = CInt(Lettore("IdOggettoPadre")),
                        .Centro = New Point3D(CSng(Lettore("CentroX")), CSng(Lettore("CentroY")), CSng(Lettore("CentroZ"))),
                        .Alfa = CSng(Lettore("Alfa")),
                        .Beta = CSng(Lettore("Beta")),
                        .Gamma = CSng(Lettore("Gamma")),
                        .ZOrder = CInt(Lettore("ZOrder")),
                        .Hide = CBool(Lettore("Hide")),
                        .ID = CInt(Lettore("ID"))
                    }
                        OggettiComposti.Add(Ogg)
                    Catch ex As Exception
                        MsgErr &= $"OggettoComposto ID {SafeID(Lettore)} ignorato: {ex.Message}" & vbCrLf
                    End Try
                End While
            End Using
        Catch ex As Exception
            MsgErr &= $"Errore lettura tabella OggettiComposti: {ex.Message}" & vbCrLf
        End Try

        Try
            ' The association runs in its own Try, so a failure here is reported and the
            ' empty-composite cleanup below still runs.
            AssociaFigliAComposti()
        Catch ex As Exception
            MsgErr &= $"Errore nell'associazione oggetti composti: {ex.Message}" & vbCrLf
        End Try

        ' USCITA ANOMALA DALLA LETTURA: ci sono oggetti composti che non hanno più oggetti figli
        ' brutta situazione... alcuni figli non sono stati acquisiti per qualche motivo.
        ' facciamo pulizia dei composti senza figli (in loop per livelli pdre->figlio->nipote escluso con il padre Nothing)
        Try
            ' Full passes repeat until one pass removes nothing, so a composite left empty by an
            ' earlier removal is also caught on a later pass. When nothing is empty, the loop
            ' makes a single pass.
            Dim rimosso As Boolean
            Do
                rimosso = False
                ' Going from the last index down lets RemoveAt(i) shift only items that were
                ' already visited, so no composite is skipped within a pass.
                For i As Integer = OggettiComposti.Count - 1 To 0 Step -1
                    Dim oc = OggettiComposti(i)
                    ' A Figli that is Nothing counts the same as an empty list, so composites that
                    ' the association never touched are removed as well.
                    If oc.Figli Is Nothing OrElse oc.Figli.Count = 0 Then
                        ' The composite is deleted from the database as well as from the list, so
                        ' the cleanup lasts in the file. Nothing is passed as the second argument.
                        DB_EliminaOggettoComposto(oc.ID, Nothing)
                        OggettiComposti.RemoveAt(i)
                        rimosso = True
                    End If
                Next
            Loop While rimosso     ' Continua a ciclare finché non stabilizza
        Catch ex As Exception
            MsgErr &= $"Errore rimozione composti vuoti: {ex.Message}" & vbCrLf
        End Try

        ' Verifica delle Curve: attenzione alle curve che non possono ripristinarsi.
        Try
            ' Curves that fail Compila are kept in the Curve list and only reported, one line per
            ' curve.
            Dim CurveNonValide As String = ""
            For Each Curv In Curve
                If Not Curv.Compila Then
                    Try
                        ' The anchor is written with the format "0.##", so 3.456 becomes "3.46"
                        ' and 2 becomes "2". If building this text throws, the Catch writes the ID
                        ' alone.
                        CurveNonValide &= "Curva ID: " & Curv.ID.ToString &
                                    " # P.Ancora(" & Curv.Ancora.X.ToString("0.##") & ";" &
                                                     Curv.Ancora.Y.ToString("0.##") & ";" &
                                                     Curv.Ancora.Z.ToString("0.##") & ")" & vbCrLf
                    Catch
                        CurveNonValide &= "Curva ID: " & Curv.ID.ToString & vbCrLf
                    End Try
                End If
            Next

            ' The invalid-curve section is added to MsgErr only when at least one curve failed, so
            ' a clean load adds nothing here.
            If CurveNonValide <> "" Then
                MsgErr &= "Attenzione! Presenza di curve non valide." & vbCrLf & CurveNonValide
            End If
        Catch ex As Exception
            MsgErr &= $"Errore nella verifica delle curve: {ex.Message}" & vbCrLf
        End Try

        ' All problems from cleanup, reading, association and curve checks are shown in one box.
        ' When MsgErr is still empty, no message appears.
        If MsgErr <> "" Then
            MsgBox("Si sono verificati alcuni errori durante la lettura del file :" & vbCrLf & vbCrLf &
                   MsgErr, MsgBoxStyle.Exclamation, "Lettura File")
        End If

        ' azzero i registri undo redo, evitando che alcune operazioni fatte in lettura
        ' facciano registrare delle registrazioni indesiderata da Ctrl+Z
        RegistroUndoRedo.Clear()
        ' The register is emptied and the position set to -1 after loading, so the load cleanup,
        ' including DB_EliminaOggettoComposto, cannot be undone with Ctrl+Z.
        PosizioneUR = -1
        ' Clearing the flag makes sure the next edit is recorded normally, even if a previous undo
        ' or redo was still marked as running.
        UndoRedoInCorso = False
    End Sub

#End Region ' Leggi File

End Module
