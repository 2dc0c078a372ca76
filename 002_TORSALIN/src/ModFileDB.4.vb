' Reads a SQLite drawing file into the lists of a TmpImport, one table at a time, from Linee
' through OggettiComposti. Local reader lambdas turn each column into a typed value and fall back
' to a default when the column is absent or NULL. This lets files that lack some columns still
' load. Each entity kind sits in its own Try block with an empty Catch, so a missing table or a
' bad row stops only that kind while the later ones still load. Child tables of points, vertices
' and faces are read after their parent table in the same block and attached to parents by ID.
Imports System.IO
Imports System.Drawing
Imports System.Data.SQLite
Imports TORSALIN.Quote
Imports TORSALIN.ModD3d25


Partial Public Module ModFileDB

#Region "EsportaFileDB"

    ''' <summary>
    ''' Appends to the lists of T and never clears them, so T should arrive with empty lists;
    ''' calling twice with the same T duplicates every entity. A list that is Nothing makes its
    ''' section fail silently. The result is False only when the outer Catch runs, after a message
    ''' box.
    ''' </summary>
    Private Function LeggiOggettiDaFile(path As String, ByRef T As TmpImport) As Boolean
        Try
            ' ReadOnly opens the file without write access, so the import cannot change the source
            ' file; Version = 3 selects the SQLite 3 format in the connection string.
            Dim connStringBuilder1 = New SQLiteConnectionStringBuilder With {
                .DataSource = path,
                .Version = 3,
                .ReadOnly = True
            }

            Using connRead As SQLiteConnection = New SQLiteConnection(connStringBuilder1.ToString())
                ' One command serves every query: each section replaces CommandText and disposes
                ' its reader through Using before the next ExecuteReader on the same connection.
                Using cmd As SQLiteCommand = New SQLiteCommand("", connRead)
                    ' Open sits inside the outer Try, so a path that cannot be opened ends in the
                    ' outer Catch and the function returns False.
                    connRead.Open()

                    ' ---- Serie di funzioni di lettura Database con variante Nullable
                    Dim HasColumn As Func(Of SQLiteDataReader, String, Boolean) =
                        Function(r, name)
                            ' HasColumn compares the reader's column names case-insensitively, so
                            ' "id" matches "ID". Every getter call costs one pass over FieldCount
                            ' columns. A False result lets the getters return their default
                            ' instead of failing on a column the file does not have.
                            For i = 0 To r.FieldCount - 1
                                If String.Equals(r.GetName(i), name, StringComparison.OrdinalIgnoreCase) Then Return True
                            Next
                            Return False
                        End Function

                    ' GetStr returns def for a missing column, DBNull or Nothing, and otherwise
                    ' CStr of the value, so a numeric cell holding 12 comes back as "12".
                    Dim GetStr As Func(Of SQLiteDataReader, String, String, String) =
                        Function(r, name, def)
                            If Not HasColumn(r, name) Then Return def
                            Dim v = r(name)
                            Return If(Convert.IsDBNull(v) OrElse v Is Nothing, def, CStr(v))
                        End Function

                    ' GetFlt uses the same fallback, then Convert.ToSingle, so an integer cell 5
                    ' gives 5.0. A text cell is parsed with the current culture, and an unparsable
                    ' one throws, ending the current section through its Catch.
                    Dim GetFlt As Func(Of SQLiteDataReader, String, Single, Single) =
                        Function(r, name, def)
                            If Not HasColumn(r, name) Then Return def
                            Dim v = r(name)
                            If Convert.IsDBNull(v) OrElse v Is Nothing Then Return def
                            Return Convert.ToSingle(v)
                        End Function

                    ' GetInt converts with Convert.ToInt32, which rounds a real cell to the
                    ' nearest integer with ties to even, so 2.5 gives 2 and 3.5 gives 4.
                    Dim GetInt As Func(Of SQLiteDataReader, String, Integer, Integer) =
                        Function(r, name, def)
                            If Not HasColumn(r, name) Then Return def
                            Dim v = r(name)
                            If Convert.IsDBNull(v) OrElse v Is Nothing Then Return def
                            Return Convert.ToInt32(v)
                        End Function

                    ' GetBool treats the cell as an integer: any nonzero value is True, so 1 and
                    ' -1 both give True and 0 gives False; NULL or a missing column gives def.
                    Dim GetBool As Func(Of SQLiteDataReader, String, Boolean, Boolean) =
                        Function(r, name, def)
                            If Not HasColumn(r, name) Then Return def
                            Dim v = r(name)
                            If Convert.IsDBNull(v) OrElse v Is Nothing Then Return def
                            Return Convert.ToInt32(v) <> 0
                        End Function

                    ' GetColor reads the column as text with Nothing, not def, as the string
                    ' default. It leaves both the missing or NULL case and the parsing to
                    ' ParseColorRgbaOrDefault, which receives def as its fallback.
                    Dim GetColor As Func(Of SQLiteDataReader, String, System.Drawing.Color, System.Drawing.Color) =
                        Function(r, name, def)
                            Dim s As String = GetStr(r, name, Nothing)
                            Return ParseColorRgbaOrDefault(s, def)
                        End Function
                    ' ---- Fine serie di funzioni di lettura


                    ' --- Lettura delle entità Linea
                    Try
                        ' ORDER BY ID fills the list in ascending ID order whatever the physical
                        ' row order. Any exception in this block, a missing Linee table included,
                        ' goes to the empty Catch: rows already added stay in T.Linee1 and the
                        ' following sections still run.
                        cmd.CommandText = "SELECT * FROM Linee ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' IdOggettoPadre defaults to -1 when absent or NULL while ID
                                ' defaults to 0; missing coordinates give the origin, a missing
                                ' Spessore gives 1 and a missing Colore gives Black.
                                T.Linee1.Add(New Linea With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Punto1 = New Point3D(GetFlt(rd, "X1", 0), GetFlt(rd, "Y1", 0), GetFlt(rd, "Z1", 0)),
                            .Punto2 = New Point3D(GetFlt(rd, "X2", 0), GetFlt(rd, "Y2", 0), GetFlt(rd, "Z2", 0)),
                            .ColoreRifObj = GetColor(rd, "Colore", Color.Black),
                            .Spessore = GetFlt(rd, "Spessore", 1),
                            .TipoTratteggio = GetStr(rd, "TipoTratteggio", ""),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Polilinea
                    Try
                        ' Polilinee and PuntiPolilinea share one Try, so points are read only
                        ' after all parent rows exist; if the Polilinee query fails, the point
                        ' query never runs.
                        cmd.CommandText = "SELECT * FROM Polilinee ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' Raccordo falls back to "Lineare" when absent; Punti is filled
                                ' afterwards by the PuntiPolilinea query.
                                T.Polilinee1.Add(New Polilinea With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .ColoreRifObj = GetColor(rd, "Colore", Color.Black),
                            .Spessore = GetFlt(rd, "Spessore", 1),
                            .TipoTratteggio = GetStr(rd, "TipoTratteggio", ""),
                            .Raccordo = GetStr(rd, "Raccordo", "Lineare"),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using

                        ' Sorting by IdPolilinea then ID makes the points of each polyline arrive
                        ' together and in ID order, and Add appends them in that order, which
                        ' becomes the vertex order of the polyline.
                        cmd.CommandText = "SELECT * FROM PuntiPolilinea ORDER BY IdPolilinea, ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' A missing or NULL IdPolilinea reads as 0, so such a point
                                ' attaches to a polyline whose ID is 0 if one exists.
                                Dim id = GetInt(rd, "IdPolilinea", 0)
                                ' Find scans the list once per point, so the cost grows with
                                ' points times polylines. If two polylines share an ID, the first
                                ' one gets the points, and a point whose parent is not in the list
                                ' is dropped.
                                Dim pl = T.Polilinee1.Find(Function(x) x.ID = id)
                                If pl IsNot Nothing Then
                                    pl.Punti.Add(New Point3D(GetFlt(rd, "X", 0), GetFlt(rd, "Y", 0), GetFlt(rd, "Z", 0)))
                                End If
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Curva
                    Try
                        ' Curve rows are read on their own, with no child table.
                        cmd.CommandText = "SELECT * FROM Curve ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' ExprX, ExprY, ExprZ and Parametri stay as text. Absent S0, S1
                                ' and DS default to 0, 10 and 0.1. Here the line color comes from
                                ' ColoreLinea into ColoreRifObj.
                                T.Curve1.Add(New Curva With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .ColoreRifObj = GetColor(rd, "ColoreLinea", Color.Black),
                            .SpessoreLinea = GetFlt(rd, "SpessoreLinea", 1),
                            .TipoLinea = GetStr(rd, "TipoLinea", ""),
                            .Ancora = New Point3D(GetFlt(rd, "Xa", 0), GetFlt(rd, "Ya", 0), GetFlt(rd, "Za", 0)),
                            .ExprX = GetStr(rd, "ExprX", ""),
                            .ExprY = GetStr(rd, "ExprY", ""),
                            .ExprZ = GetStr(rd, "ExprZ", ""),
                            .S0 = GetFlt(rd, "S0", 0),
                            .S1 = GetFlt(rd, "S1", 10),
                            .DS = GetFlt(rd, "DS", 0.1),
                            .Parametri = GetStr(rd, "Parametri", ""),
                            .TipoCurva = GetStr(rd, "TipoCurva", "Polilinea"), ' Parser rimane retro-compatibile con record precedenti al 1.1.11s
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Superficie
                    Try
                        ' Superfici and VerticiSuperficie share one Try like the polyline pair: a
                        ' failure in the parent query also skips the vertices.
                        cmd.CommandText = "SELECT * FROM Superfici ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' ColoreRiempimento defaults to Transparent while the line color
                                ' defaults to Black; Campitura and Immagine default to empty text.
                                T.Superfici1.Add(New Superficie With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .TipoLinea = GetStr(rd, "TipoLinea", ""),
                            .ColoreRifObj = GetColor(rd, "ColoreLinea", Color.Black),
                            .SpessoreLinea = GetFlt(rd, "SpessoreLinea", 1),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .ColoreRiempimento = GetColor(rd, "ColoreRiempimento", Color.Transparent),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using

                        ' Vertex rows come grouped by IdSuperficie and in ID order, and each row
                        ' is then routed by its IsInterno flag. The outer list and the inner list
                        ' each keep their own relative ID order.
                        cmd.CommandText = "SELECT * FROM VerticiSuperficie ORDER BY IdSuperficie, ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                Dim id = GetInt(rd, "IdSuperficie", 0)
                                Dim s = T.Superfici1.Find(Function(x) x.ID = id)
                                Dim flag As Integer = GetInt(rd, "IsInterno", 0) ' Se l'ordine si altera significa che c'è da alzare la versione del database...
                                If s IsNot Nothing Then
                                    ' A flag of 0, including a missing or NULL IsInterno, sends
                                    ' the point to Vertici; any other value, such as 1 or -1,
                                    ' sends it to VerticiInt. Rows whose surface was not found are
                                    ' dropped either way.
                                    If flag = 0 Then
                                        s.Vertici.Add(New Point3D(GetFlt(rd, "X", 0), GetFlt(rd, "Y", 0), GetFlt(rd, "Z", 0)))
                                    Else
                                        s.VerticiInt.Add(New Point3D(GetFlt(rd, "X", 0), GetFlt(rd, "Y", 0), GetFlt(rd, "Z", 0)))
                                    End If
                                End If
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Cerchio
                    Try
                        ' Cerchi rows are read on their own, with no child table.
                        cmd.CommandText = "SELECT * FROM Cerchi ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' The ColoreLinea column feeds ColoreLinea, while the
                                ' ColoreRiempimento column feeds ColoreRifObj with Transparent as
                                ' default. Raggio and the three angles default to 0.
                                T.Cerchi1.Add(New Cerchio With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Centro = New Point3D(GetFlt(rd, "CentroX", 0), GetFlt(rd, "CentroY", 0), GetFlt(rd, "CentroZ", 0)),
                            .Raggio = GetFlt(rd, "Raggio", 0),
                            .Alfa = GetFlt(rd, "Alfa", 0),    ' Da 1.1.11 (nel database)
                            .Beta = GetFlt(rd, "Beta", 0),    ' Da 1.1.11 (nel database)
                            .Gamma = GetFlt(rd, "Gamma", 0),  ' Da 1.1.11 (nel database)
                            .TipoLinea = GetStr(rd, "TipoLinea", ""),
                            .ColoreLinea = GetColor(rd, "ColoreLinea", Color.Black),
                            .SpessoreLinea = GetFlt(rd, "SpessoreLinea", 1),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .ColoreRifObj = GetColor(rd, "ColoreRiempimento", Color.Transparent),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Arco
                    Try
                        ' Archi uses the same color mapping as Cerchi: the line color has its own
                        ' property and ColoreRiempimento goes to ColoreRifObj.
                        cmd.CommandText = "SELECT * FROM Archi ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' Centro, PuntoInizio and PuntoFine are each built from three
                                ' columns, and any missing coordinate reads as 0.
                                T.Archi1.Add(New Arco With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Centro = New Point3D(GetFlt(rd, "CentroX", 0), GetFlt(rd, "CentroY", 0), GetFlt(rd, "CentroZ", 0)),
                            .PuntoInizio = New Point3D(GetFlt(rd, "PuntoInizioX", 0), GetFlt(rd, "PuntoInizioY", 0), GetFlt(rd, "PuntoInizioZ", 0)),
                            .PuntoFine = New Point3D(GetFlt(rd, "PuntoFineX", 0), GetFlt(rd, "PuntoFineY", 0), GetFlt(rd, "PuntoFineZ", 0)),
                            .TipoLinea = GetStr(rd, "TipoLinea", ""),
                            .ColoreLinea = GetColor(rd, "ColoreLinea", Color.Black),
                            .SpessoreLinea = GetFlt(rd, "SpessoreLinea", 1),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .ColoreRifObj = GetColor(rd, "ColoreRiempimento", Color.Transparent),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Testo
                    Try
                        cmd.CommandText = "SELECT * FROM Testi ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' These three reads index the reader directly rather than going
                                ' through HasColumn, so only a NULL cell gets the default "Arial",
                                ' 8 and Regular; a missing column does not get that default.
                                Dim ftName As String = If(IsDBNull(rd("FontName")), "Arial", CStr(rd("FontName")))
                                Dim ftEmSize As Single = If(IsDBNull(rd("FontSize")), 8, CSng(rd("FontSize")))
                                ' The stored integer is cast to FontStyle as a bit set, so 0 is
                                ' Regular and 3 is Bold plus Italic.
                                Dim ftStyle As FontStyle = If(IsDBNull(rd("FontStyle")), 0, CInt(rd("FontStyle")))

                                Dim fnt As Font
                                ' The Font constructor throws on arguments it rejects, for example
                                ' a size of 0 or below. The Catch then substitutes Arial 8.25
                                ' Regular, so a bad font does not drop the text row.
                                Try
                                    fnt = New Font(ftName, ftEmSize, ftStyle, GraphicsUnit.Point)
                                Catch
                                    fnt = New Font("Arial", 8.25, FontStyle.Regular, GraphicsUnit.Point)
                                End Try

                                ' Each row gets its own Font instance. nCarRiga and Interlinea
                                ' default to 0, SfondoOpaco to False and ColoreSfondo to
                                ' Transparent.
                                T.Testi1.Add(New Testo With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Posizione = New Point3D(GetFlt(rd, "PosizioneX", 0), GetFlt(rd, "PosizioneY", 0), GetFlt(rd, "PosizioneZ", 0)),
                            .Alfa = GetFlt(rd, "Alfa", 0),
                            .Beta = GetFlt(rd, "Beta", 0),
                            .Gamma = GetFlt(rd, "Gamma", 0),
                            .nCarRiga = GetInt(rd, "nCarRiga", 0),
                            .Interlinea = GetFlt(rd, "Interlinea", 0),
                            .Contenuto = GetStr(rd, "Contenuto", ""),
                            .Carattere = fnt,
                            .Colore = GetColor(rd, "Colore", Color.Black),
                            .SfondoOpaco = GetBool(rd, "SfondoOpaco", False),
                            .ColoreSfondo = GetColor(rd, "ColoreSfondo", Color.Transparent),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' Lettura delle Immagini
                    Try
                        ' Immagini rows store only the file name in NomeFile; no image data is
                        ' read here.
                        cmd.CommandText = "SELECT * FROM Immagini ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' Layout defaults to ModD3d25.DCglobale.ImageLayout as it stands
                                ' when the import runs, so rows without that column take the
                                ' current global layout. ScalaX and ScalaY default to 1; sizes and
                                ' angles default to 0.
                                T.Immagini1.Add(New Immagine With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .NomeFile = GetStr(rd, "NomeFile", ""),
                            .Posizione = New Point3D(GetFlt(rd, "PosX", 0), GetFlt(rd, "PosY", 0), GetFlt(rd, "PosZ", 0)),
                            .Alfa = GetFlt(rd, "Alfa", 0),
                            .Beta = GetFlt(rd, "Beta", 0),
                            .Gamma = GetFlt(rd, "Gamma", 0),
                            .Larghezza = GetFlt(rd, "Larghezza", 0),
                            .Altezza = GetFlt(rd, "Altezza", 0),
                            .ScalaX = GetFlt(rd, "ScalaX", 1),
                            .ScalaY = GetFlt(rd, "ScalaY", 1),
                            .AngTrama = GetFlt(rd, "AngTrama", 0),
                            .Layout = GetStr(rd, "Layout", ModD3d25.DCglobale.ImageLayout),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' Lettura delle Quote
                    Try
                        ' Quote rows build their font the same way as Testi, with a Catch that
                        ' substitutes a fallback font.
                        cmd.CommandText = "SELECT * FROM Quote ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' -------------------------------------------------------------
                                Dim ftName As String = If(IsDBNull(rd("FontName")), "Arial", CStr(rd("FontName")))
                                ' A NULL size gives 8.25 here, not the 8 used for Testi, which
                                ' matches the fallback font size below.
                                Dim ftEmSize As Single = If(IsDBNull(rd("FontSize")), 8.25, CSng(rd("FontSize")))
                                Dim ftStyle As FontStyle = If(IsDBNull(rd("FontStyle")), 0, CInt(rd("FontStyle")))

                                Dim fnt As Font
                                Try
                                    fnt = New Font(ftName, ftEmSize, ftStyle, GraphicsUnit.Point)
                                Catch
                                    fnt = New Font("Arial", 8.25, FontStyle.Regular, GraphicsUnit.Point)
                                End Try

                                ' Dimensione defaults to 1 and Angolo to 0; TestoQuota and Stile
                                ' default to empty text and Colore to Black.
                                T.Quote1.Add(New Quota With {
                                    .ID = GetInt(rd, "ID", 0),
                                    .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                                    .Punto1 = New Point3D(GetFlt(rd, "X1", 0), GetFlt(rd, "Y1", 0), GetFlt(rd, "Z1", 0)),
                                    .Punto2 = New Point3D(GetFlt(rd, "X2", 0), GetFlt(rd, "Y2", 0), GetFlt(rd, "Z2", 0)),
                                    .TestoQuota = GetStr(rd, "TestoQuota", ""),
                                    .Stile = GetStr(rd, "Stile", ""),
                                    .Dimensione = GetFlt(rd, "Dimensione", 1),
                                    .Angolo = GetFlt(rd, "Angolo", 0),
                                    .Colore = GetColor(rd, "Colore", Color.Black),
                                    .Carattere = fnt,
                                    .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                                })
                                ' --------------------------------------------------------------
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Cubo
                    Try
                        ' Cubi starts the solids, which all take Gray as the default for every
                        ' color column.
                        cmd.CommandText = "SELECT * FROM Cubi ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' The ColoreLati column goes into ColoreRifObj, while the two base
                                ' colors keep their own properties.
                                T.Cubi1.Add(New Cubo With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Posizione = New Point3D(GetFlt(rd, "PosizioneX", 0), GetFlt(rd, "PosizioneY", 0), GetFlt(rd, "PosizioneZ", 0)),
                            .Alfa = GetFlt(rd, "Alfa", 0),
                            .Beta = GetFlt(rd, "Beta", 0),
                            .Gamma = GetFlt(rd, "Gamma", 0),
                            .Lato = GetFlt(rd, "Lato", 0),
                            .ColoreBaseInferiore = GetColor(rd, "ColoreBaseInferiore", Color.Gray),
                            .ColoreBaseSuperiore = GetColor(rd, "ColoreBaseSuperiore", Color.Gray),
                            .ColoreRifObj = GetColor(rd, "ColoreLati", Color.Gray),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .MostraFacceNascoste = GetBool(rd, "MostraFacceNascoste", False),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Sfera
                    Try
                        ' Sfere rows have a single Colore column.
                        cmd.CommandText = "SELECT * FROM Sfere ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' Colore feeds ColoreRifObj; MostraFacceNascoste and
                                ' DisegnaLineeCostruzione both default to False.
                                T.Sfere1.Add(New Sfera With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Centro = New Point3D(GetFlt(rd, "CentroX", 0), GetFlt(rd, "CentroY", 0), GetFlt(rd, "CentroZ", 0)),
                            .Raggio = GetFlt(rd, "Raggio", 0),
                            .ColoreRifObj = GetColor(rd, "Colore", Color.Gray),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .MostraFacceNascoste = GetBool(rd, "MostraFacceNascoste", False),
                            .DisegnaLineeCostruzione = GetBool(rd, "DisegnaLineeCostruzione", False),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Cilindro
                    Try
                        ' Cilindri rows give Punto1 and Punto2 from six coordinate columns plus
                        ' one Raggio.
                        cmd.CommandText = "SELECT * FROM Cilindri ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' ColoreLati feeds ColoreRifObj, as for Cubi; a missing Raggio
                                ' gives 0.
                                T.Cilindri1.Add(New Cilindro With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Punto1 = New Point3D(GetFlt(rd, "Punto1X", 0), GetFlt(rd, "Punto1Y", 0), GetFlt(rd, "Punto1Z", 0)),
                            .Punto2 = New Point3D(GetFlt(rd, "Punto2X", 0), GetFlt(rd, "Punto2Y", 0), GetFlt(rd, "Punto2Z", 0)),
                            .Raggio = GetFlt(rd, "Raggio", 0),
                            .ColoreBaseInferiore = GetColor(rd, "ColoreBaseInferiore", Color.Gray),
                            .ColoreBaseSuperiore = GetColor(rd, "ColoreBaseSuperiore", Color.Gray),
                            .ColoreRifObj = GetColor(rd, "ColoreLati", Color.Gray),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .DisegnaLineeCostruzione = GetBool(rd, "DisegnaLineeCostruzione", False),
                            .MostraFacceNascoste = GetBool(rd, "MostraFacceNascoste", False),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })

                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Parallelepipedo
                    Try
                        ' Parallelepipedi combine a position and three angles with three sizes.
                        cmd.CommandText = "SELECT * FROM Parallelepipedi ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' Lunghezza, Larghezza and Altezza default to 0, and ColoreLati
                                ' again feeds ColoreRifObj.
                                T.Parallelepipedi1.Add(New Parallelepipedo With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Posizione = New Point3D(GetFlt(rd, "PosizioneX", 0), GetFlt(rd, "PosizioneY", 0), GetFlt(rd, "PosizioneZ", 0)),
                            .Alfa = GetFlt(rd, "Alfa", 0),
                            .Beta = GetFlt(rd, "Beta", 0),
                            .Gamma = GetFlt(rd, "Gamma", 0),
                            .Lunghezza = GetFlt(rd, "Lunghezza", 0),
                            .Larghezza = GetFlt(rd, "Larghezza", 0),
                            .Altezza = GetFlt(rd, "Altezza", 0),
                            .ColoreBaseInferiore = GetColor(rd, "ColoreBaseInferiore", Color.Gray),
                            .ColoreBaseSuperiore = GetColor(rd, "ColoreBaseSuperiore", Color.Gray),
                            .ColoreRifObj = GetColor(rd, "ColoreLati", Color.Gray),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .MostraFacceNascoste = GetBool(rd, "MostraFacceNascoste", False),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Piramide
                    Try
                        ' Piramidi rows give CentroBase and Vertice from six coordinate columns.
                        cmd.CommandText = "SELECT * FROM Piramidi ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' ColoreBase keeps its own property while ColoreLati feeds
                                ' ColoreRifObj; BaseLato and Angolo default to 0.
                                T.Piramidi1.Add(New Piramide With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .CentroBase = New Point3D(GetFlt(rd, "CentroBaseX", 0), GetFlt(rd, "CentroBaseY", 0), GetFlt(rd, "CentroBaseZ", 0)),
                            .Vertice = New Point3D(GetFlt(rd, "VerticeX", 0), GetFlt(rd, "VerticeY", 0), GetFlt(rd, "VerticeZ", 0)),
                            .BaseLato = GetFlt(rd, "BaseLato", 0),
                            .Angolo = GetFlt(rd, "Angolo", 0),
                            .ColoreBase = GetColor(rd, "ColoreBase", Color.Gray),
                            .ColoreRifObj = GetColor(rd, "ColoreLati", Color.Gray),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .MostraFacceNascoste = GetBool(rd, "MostraFacceNascoste", False),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Cono
                    Try
                        ' Coni follow the Piramidi layout, but the side color column is named
                        ' ColoreLaterale here rather than ColoreLati.
                        cmd.CommandText = "SELECT * FROM Coni ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' ColoreLaterale feeds ColoreRifObj; Raggio defaults to 0.
                                T.Coni1.Add(New Cono With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .CentroBase = New Point3D(GetFlt(rd, "CentroBaseX", 0), GetFlt(rd, "CentroBaseY", 0), GetFlt(rd, "CentroBaseZ", 0)),
                            .Vertice = New Point3D(GetFlt(rd, "VerticeX", 0), GetFlt(rd, "VerticeY", 0), GetFlt(rd, "VerticeZ", 0)),
                            .Raggio = GetFlt(rd, "Raggio", 0),
                            .ColoreBase = GetColor(rd, "ColoreBase", Color.Gray),
                            .ColoreRifObj = GetColor(rd, "ColoreLaterale", Color.Gray),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .DisegnaLineeCostruzione = GetBool(rd, "DisegnaLineeCostruzione", False),
                            .MostraFacceNascoste = GetBool(rd, "MostraFacceNascoste", False),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Poliedro
                    Try
                        ' Poliedri, VerticiPoliedro and FaccePoliedro share one Try: vertices and
                        ' faces load only after the polyhedra, and an exception in the vertex
                        ' query also skips the faces.
                        cmd.CommandText = "SELECT * FROM Poliedri ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                T.Poliedri1.Add(New Poliedro With {
                            .ID = GetInt(rd, "ID", 0),
                            .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                            .Descrizione = GetStr(rd, "Descrizione", ""),
                            .Alfa = GetFlt(rd, "Alfa", 0),
                            .Beta = GetFlt(rd, "Beta", 0),
                            .Gamma = GetFlt(rd, "Gamma", 0),
                            .ColoreRifObj = GetColor(rd, "Colore", Color.Gray),
                            .Campitura = GetStr(rd, "Campitura", ""),
                            .Immagine = GetStr(rd, "Immagine", ""),
                            .MostraFacceNascoste = GetBool(rd, "MostraFacceNascoste", False),
                            .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                            })
                            Loop
                        End Using

                        ' Vertex rows are grouped by IdPoliedro and appended in ID order, so a
                        ' vertex's index in Vertici is its rank among that polyhedron's vertex
                        ' IDs.
                        cmd.CommandText = "SELECT * FROM VerticiPoliedro ORDER BY IdPoliedro, ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' A missing IdPoliedro reads as 0, and Find returns the first
                                ' polyhedron with that ID; unmatched rows are dropped.
                                Dim id = GetInt(rd, "IdPoliedro", 0)
                                Dim pol = T.Poliedri1.Find(Function(x) x.ID = id)
                                If pol IsNot Nothing Then
                                    pol.Vertici.Add(New Point3D(GetFlt(rd, "X", 0), GetFlt(rd, "Y", 0), GetFlt(rd, "Z", 0)))
                                End If
                            Loop
                        End Using

                        cmd.CommandText = "SELECT * FROM FaccePoliedro ORDER BY IdPoliedro, ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()
                                ' Faces use the same lookup as vertices: a face whose polyhedron
                                ' is not in the list is dropped.
                                Dim id = GetInt(rd, "IdPoliedro", 0)
                                Dim pol = T.Poliedri1.Find(Function(x) x.ID = id)
                                If pol IsNot Nothing Then
                                    ' La nuova proprietà Vertici è una stringa con le virgole.
                                    Dim CSVv = GetStr(rd, "Vertici", "")
                                    ' Empty or whitespace-only text is skipped, so a face row with
                                    ' no listed vertices adds nothing.
                                    If Not String.IsNullOrWhiteSpace(CSVv) Then
                                        Dim p = CSVv.Split(","c)
                                        ' Each comma-separated token is trimmed and converted with
                                        ' CInt, so "0, 1, 2" becomes {0, 1, 2}. A token CInt
                                        ' cannot convert, such as the empty one after the last
                                        ' comma of "0,1,", throws, and the Catch ends reading for
                                        ' all remaining face rows.
                                        Dim vv = p.Select(Function(s) CInt(s.Trim())).ToArray()
                                        ' Each face is stored as its own Integer array, in the
                                        ' order the rows arrive: grouped by polyhedron, then by
                                        ' face ID.
                                        pol.Facce.Add(vv)
                                    End If
                                End If
                            Loop
                        End Using
                    Catch : End Try

                    ' --- Lettura delle entità Oggetto Composto
                    Try
                        ' OggettiComposti are read last and only as rows; nothing here links other
                        ' entities to them beyond each entity's own IdOggettoPadre.
                        cmd.CommandText = "SELECT * FROM OggettiComposti ORDER BY ID"
                        Using rd As SQLiteDataReader = cmd.ExecuteReader()
                            Do While rd.Read()

                                ' Centro and the three angles default to 0, and Descrizione
                                ' defaults to empty text.
                                T.OggettiComposti1.Add(New OggettoComposto With {
                                .ID = GetInt(rd, "ID", 0),
                                .IdOggettoPadre = GetInt(rd, "IdOggettoPadre", -1),
                                .Descrizione = GetStr(rd, "Descrizione", ""),
                                .Centro = New Point3D(GetFlt(rd, "CentroX", 0), GetFlt(rd, "CentroY", 0), GetFlt(rd, "CentroZ", 0)),
                                .Alfa = GetFlt(rd, "Alfa", 0),
                                .Beta = GetFlt(rd, "Beta", 0),
                                .Gamma = GetFlt(rd, "Gamma", 0),
                                .ZOrder = GetInt(rd, "ZOrder", 0), .Hide = GetBool(rd, "Hide", False)
                                })
                            Loop
                        End Using
                    Catch : End Try

                    ' The connection is closed explicitly here, but the enclosing Using also
                    ' disposes it when an exception leaves the block.
                    connRead.Close()
                End Using
            End Using

            ' True means only that the file opened and every section was attempted; it does not
            ' say that any table was found or that any row loaded.
            Return True
        Catch ex As Exception
            ' This is reached only for exceptions outside the section Try blocks, such as a
            ' connection that cannot be opened; the message shows the exception text.
            MsgBox("Errore lettura file import: " & ex.Message, MsgBoxStyle.Critical, "Import")
            Return False
        End Try
    End Function

#End Region ' EsportaFileDB



End Module
