' Writes the current scene to a text DXF file: it builds every face in the scene, keeps only those
' that pass the display filters, and sorts them by the type of object that produced them. Solid
' and surface faces become 3DFACE entities. Lines, polylines, curves, circles, arcs, texts,
' dimensions and images are each written once per object, on their own fixed layer. The writer
' goes through HEADER, an empty TABLES section and ENTITIES in that order, and the entity loops
' share the one open StreamWriter. Each coordinate is formatted with the invariant culture, so the
' decimal separator is always a dot whatever the machine's locale.
Imports System.Globalization
Imports System.IO
Imports System.Text


Partial Public Module ModD3d25

    ''' <summary>
    ''' Esporta la scena in formato DXF (AutoCAD) partendo 
    ''' dalle facce (Faccia3D) e dagli oggetti singoli.
    ''' 
    ''' Esportiamo, in sintesi:
    ''' - facce dei solidi e delle superfici (3DFACE)
    ''' - linee (LINE)
    ''' - polilinee (POLYLINE + VERTEX)
    ''' - curve 3D (POLYLINE + VERTEX 3D)
    ''' - cerchi e archi (CIRCLE / ARC se sul piano XY, altrimenti contorno poligonale)
    ''' - testi (TEXT)
    ''' - quote: linea di quota, simboli agli estremi e testo centrale
    ''' - immagini: rettangolo esterno con le due diagonali e nome file al centro
    ''' </summary>
    Public Function EsportaDXF(filePath As String, ByRef msg As String) As Boolean
        ' Everything, including opening and writing the file, runs inside this Try, so any
        ' exception becomes a False return with the message in msg. A failure part-way leaves a
        ' truncated file on disk, because the writer has already created or overwritten it.
        Try
            '========================
            ' 1) Raccoglie tutte le facce dei solidi e delle superfici (Cubo, Sfera, Superficie, ecc.)
            Dim facce As List(Of Faccia3D) = CreaTutteLeFacce()
            ' Applica i filtri di visualizzazione; le facce senza oggetto d'origine restano sempre
            Dim tutteDopoFiltri As List(Of Faccia3D) = facce.Where(Function(f) f IsNot Nothing AndAlso f.Punti3D IsNot Nothing AndAlso f.Punti3D.Length >= 2 AndAlso (If(f.OggettoOrigine Is Nothing, True, TypeOf f.OggettoOrigine Is Linea AndAlso DCglobale.DisLinee OrElse TypeOf f.OggettoOrigine Is Polilinea AndAlso DCglobale.DisPolilinee OrElse TypeOf f.OggettoOrigine Is Curva AndAlso DCglobale.DisCurve OrElse TypeOf f.OggettoOrigine Is Superficie AndAlso DCglobale.DisSuperfici OrElse TypeOf f.OggettoOrigine Is Cerchio AndAlso DCglobale.DisCerchi OrElse TypeOf f.OggettoOrigine Is Arco AndAlso DCglobale.DisArchi OrElse TypeOf f.OggettoOrigine Is Testo AndAlso DCglobale.DisTesti OrElse TypeOf f.OggettoOrigine Is Immagine AndAlso DCglobale.DisImmagini OrElse TypeOf f.OggettoOrigine Is Quota AndAlso DCglobale.DisQuote OrElse TypeOf f.OggettoOrigine Is Cubo AndAlso DCglobale.DisCubi OrElse TypeOf f.OggettoOrigine Is Sfera AndAlso DCglobale.DisSfere OrElse TypeOf f.OggettoOrigine Is Cilindro AndAlso DCglobale.DisCilindri OrElse TypeOf f.OggettoOrigine Is Piramide AndAlso DCglobale.DisPiramidi OrElse TypeOf f.OggettoOrigine Is Cono AndAlso DCglobale.DisConi OrElse TypeOf f.OggettoOrigine Is Parallelepipedo AndAlso DCglobale.DisParallelepipedi OrElse TypeOf f.OggettoOrigine Is Poliedro AndAlso DCglobale.DisPoliedri))).ToList()

            ' Liste "solidi" (facce esportate come 3DFACE)
            Dim facceSuperfici As List(Of Faccia3D) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Superficie OrElse TypeOf f.OggettoOrigine Is Cubo OrElse TypeOf f.OggettoOrigine Is Sfera OrElse TypeOf f.OggettoOrigine Is Cilindro OrElse TypeOf f.OggettoOrigine Is Piramide OrElse TypeOf f.OggettoOrigine Is Cono OrElse TypeOf f.OggettoOrigine Is Parallelepipedo OrElse TypeOf f.OggettoOrigine Is Poliedro).ToList()

            ' ===== Raggruppa tutti i TESTI in un unico layer "Testi" =====
            Dim listaTesti As List(Of Testo) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Testo).Select(Function(f) CType(f.OggettoOrigine, Testo)).Distinct().ToList()

            ' ===== Raggruppa tutte le QUOTE in un unico layer "Quote" =====
            Dim listaQuote As List(Of Quota) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Quota).Select(Function(f) CType(f.OggettoOrigine, Quota)).Distinct().ToList()

            ' ===== Raggruppa tutte le IMMAGINI in un unico layer "Immagini" =====
            Dim listaImmagini As List(Of Immagine) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Immagine).Select(Function(f) CType(f.OggettoOrigine, Immagine)).Distinct().ToList()

            ' Raggruppa per layer: linee/polilinee, curve
            Dim listaLinee As List(Of Linea) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Linea).Select(Function(f) CType(f.OggettoOrigine, Linea)).Distinct().ToList()
            ' Every list is built the same way: a type test on OggettoOrigine, a cast, then
            ' Distinct. Distinct uses the type's default equality, so an object that produced many
            ' faces is written only once. The loops below read only these lists, not the faces.
            Dim listaPolilinee As List(Of Polilinea) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Polilinea).Select(Function(f) CType(f.OggettoOrigine, Polilinea)).Distinct().ToList()
            ' Only the curve object is kept here; its vertices are regenerated from the object
            ' further down, not taken from the filtered faces.
            Dim listaCurve As List(Of Curva) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Curva).Select(Function(f) CType(f.OggettoOrigine, Curva)).Distinct().ToList()

            ' Cerchi e archi analitici — esportati come CIRCLE/ARC o come contorni poligonali
            Dim listaCerchi As List(Of Cerchio) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Cerchio).Select(Function(f) CType(f.OggettoOrigine, Cerchio)).Distinct().ToList()
            ' Faces with no origin object pass the filter above but match none of these type
            ' tests, so they reach neither facceSuperfici nor any of these lists.
            Dim listaArchi As List(Of Arco) = tutteDopoFiltri.Where(Function(f) TypeOf f.OggettoOrigine Is Arco).Select(Function(f) CType(f.OggettoOrigine, Arco)).Distinct().ToList()

            ' Scrive il file DXF: ogni faccia dei solidi diventa una 3DFACE
            ' nel layer "Oggetto_<id>" oppure "Facce"
            Using sw = New StreamWriter(filePath, False, Encoding.ASCII)
                ' HEADER
                sw.WriteLine("0") : sw.WriteLine("SECTION") : sw.WriteLine("2") : sw.WriteLine("HEADER")
                ' The header holds only the $ACADVER variable with the AC1009 version code. Every
                ' entity below uses the older POLYLINE/VERTEX/SEQEND form that this version reads.
                sw.WriteLine("9") : sw.WriteLine("$ACADVER") : sw.WriteLine("1") : sw.WriteLine("AC1009")
                sw.WriteLine("0") : sw.WriteLine("ENDSEC")

                ' TABLES (minimale)
                sw.WriteLine("0") : sw.WriteLine("SECTION") : sw.WriteLine("2") : sw.WriteLine("TABLES")
                ' The TABLES section is opened and closed with no tables, so no layer used below
                ' is declared in a LAYER table.
                sw.WriteLine("0") : sw.WriteLine("ENDSEC")

                ' ENTITIES
                sw.WriteLine("0") : sw.WriteLine("SECTION") : sw.WriteLine("2") : sw.WriteLine("ENTITIES")
                ' 1) Solidi e Superfici (Lista "facceSuperfici")
                For Each f In facceSuperfici
                    Dim pts = f.Punti3D
                    ' Faces of an object with a positive IdOggetto go to a per-object layer, for
                    ' example IdOggetto 7 gives "Oggetto_7". Faces with a zero or negative id
                    ' share the layer "Facce".
                    Dim ind = If(f.IdOggetto > 0, $"Oggetto_{f.IdOggetto}", "Facce")
                    ' A face with exactly two points passes the filter but matches no case here,
                    ' so it writes nothing.
                    Select Case pts.Length
                        Case 3
                            ' A triangle goes out as a four-corner face with the last corner
                            ' repeated. Corners 1 and 2 are swapped, which reverses the winding
                            ' from 0,1,2 to 0,2,1.
                            Esporta3DFace(sw, ind, f.Colore, pts(0), pts(2), pts(1), pts(1))
                        Case 4
                            ' A quad is written in reverse order 0,3,2,1, the same winding
                            ' reversal as the triangle case.
                            Esporta3DFace(sw, ind, f.Colore, pts(0), pts(3), pts(2), pts(1))
                        Case Is > 4
                            ' Larger polygons are split into a fan from point 0, giving Length−2
                            ' triangles. A pentagon gives (0,1,2), (0,2,3) and (0,3,4). These
                            ' triangles keep the original winding, unlike the 3- and 4-point
                            ' cases.
                            For i As Integer = 1 To pts.Length - 2
                                Esporta3DFace(sw, ind, f.Colore, pts(0), pts(i), pts(i + 1), pts(i + 1))
                            Next
                    End Select
                Next
                ' 2) Linee
                For Each l In listaLinee
                    sw.WriteLine("0") : sw.WriteLine("LINE")
                    ' Group 8 is the layer name and group 62 is the colour number from
                    ' ColoreToACI. Every line goes on the fixed layer "Linee", whatever its object
                    ' id.
                    sw.WriteLine("8") : sw.WriteLine("Linee") : sw.WriteLine("62") : sw.WriteLine(ColoreToACI(l.ColoreRifObj))
                    ' Groups 10/20/30 are the start point and 11/21/31 the end point. Values are
                    ' written at full Double text precision.
                    sw.WriteLine("10") : sw.WriteLine(l.Punto1.X.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("20") : sw.WriteLine(l.Punto1.Y.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("30") : sw.WriteLine(l.Punto1.Z.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("11") : sw.WriteLine(l.Punto2.X.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("21") : sw.WriteLine(l.Punto2.Y.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("31") : sw.WriteLine(l.Punto2.Z.ToString(CultureInfo.InvariantCulture))
                Next

                '===== Polilinee =====
                For Each pol In listaPolilinee
                    Dim vertici = pol.Punti.ToArray()
                    ' A polyline with fewer than two points is skipped entirely, so no empty
                    ' POLYLINE/SEQEND pair is written.
                    If vertici Is Nothing OrElse vertici.Length < 2 Then Continue For
                    ' In the POLYLINE header, group 66=1 says VERTEX records follow and flag 70=8
                    ' marks a 3D polyline. The closed bit is not set, so the shape is open. The
                    ' 10/20/30 zero point is the placeholder position that the header requires.
                    sw.WriteLine("0") : sw.WriteLine("POLYLINE") : sw.WriteLine("8") : sw.WriteLine("Polilinee") : sw.WriteLine("62") : sw.WriteLine(ColoreToACI(pol.ColoreRifObj)) : sw.WriteLine("66") : sw.WriteLine("1") : sw.WriteLine("70") : sw.WriteLine("8") : sw.WriteLine("10") : sw.WriteLine("0.0") : sw.WriteLine("20") : sw.WriteLine("0.0") : sw.WriteLine("30") : sw.WriteLine("0.0")
                    For Each p In vertici
                        sw.WriteLine("0") : sw.WriteLine("VERTEX") : sw.WriteLine("8") : sw.WriteLine("Polilinee")
                        sw.WriteLine("10") : sw.WriteLine(p.X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("20") : sw.WriteLine(p.Y.ToString(CultureInfo.InvariantCulture))
                        ' Vertex flag 70=32 marks each VERTEX as a point of a 3D polyline,
                        ' matching the header flag 8.
                        sw.WriteLine("30") : sw.WriteLine(p.Z.ToString(CultureInfo.InvariantCulture)) : sw.WriteLine("70") : sw.WriteLine("32")
                    Next
                    ' SEQEND closes the vertex run. Without it, a reader would take the next
                    ' entity as part of this polyline.
                    sw.WriteLine("0") : sw.WriteLine("SEQEND") : sw.WriteLine("8") : sw.WriteLine("Polilinee")
                Next

                '===== Linee/curve 3D (come polilinea cartesiana 3D) =====
                For Each c In listaCurve
                    ' Punti della curva presi dalle sue facce
                    Dim curveFacce = c.GeneraFacce(-1)
                    ' The points of every face that GeneraFacce returns are joined in order with
                    ' no merging. A point shared by two consecutive faces is therefore written as
                    ' two identical vertices.
                    Dim verts = curveFacce.SelectMany(Function(fc) fc.Punti3D).ToArray()
                    ' If the regenerated faces yield fewer than two points, the curve is skipped
                    ' and writes no polyline.
                    If verts Is Nothing OrElse verts.Length < 2 Then Continue For
                    ' This header is the same as the Polilinee one: open 3D polyline, vertices
                    ' follow, placeholder zero point, on layer "Curve".
                    sw.WriteLine("0") : sw.WriteLine("POLYLINE") : sw.WriteLine("8") : sw.WriteLine("Curve") : sw.WriteLine("62") : sw.WriteLine(ColoreToACI(c.ColoreRifObj)) : sw.WriteLine("66") : sw.WriteLine("1") : sw.WriteLine("70") : sw.WriteLine("8") : sw.WriteLine("10") : sw.WriteLine("0.0") : sw.WriteLine("20") : sw.WriteLine("0.0") : sw.WriteLine("30") : sw.WriteLine("0.0")
                    For Each p In verts
                        sw.WriteLine("0") : sw.WriteLine("VERTEX") : sw.WriteLine("8") : sw.WriteLine("Curve")
                        sw.WriteLine("10") : sw.WriteLine(p.X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("20") : sw.WriteLine(p.Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("30") : sw.WriteLine(p.Z.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("70") : sw.WriteLine("32")
                    Next
                    sw.WriteLine("0") : sw.WriteLine("SEQEND") : sw.WriteLine("8") : sw.WriteLine("Curve")
                Next
                '===== Cerchi (come CIRCLE nativo se su piano XY, altrimenti contorno poligonale)
                For Each ci In listaCerchi
                    Dim centro = ci.Centro
                    Dim raggio = ci.Raggio
                    ' Circles and arcs take their colour from ColoreLinea, while lines, polylines
                    ' and curves use ColoreRifObj.
                    Dim colDXF = ColoreToACI(ci.ColoreLinea)
                    ' CIRCLE DXF nativo se il cerchio è su piano XY (normale verticale)
                    If Math.Abs(ci.Alfa) < 0.0001 AndAlso Math.Abs(ci.Beta) < 0.0001 AndAlso Math.Abs(ci.Gamma) < 0.0001 Then
                        sw.WriteLine("0") : sw.WriteLine("CIRCLE") : sw.WriteLine("8") : sw.WriteLine("Cerchi")
                        sw.WriteLine("62") : sw.WriteLine(colDXF)
                        sw.WriteLine("10") : sw.WriteLine(centro.X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("20") : sw.WriteLine(centro.Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("30") : sw.WriteLine(centro.Z.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("40") : sw.WriteLine(raggio.ToString(CultureInfo.InvariantCulture))
                    Else
                        ' Cerchio non su piano XY: usa il contorno poligonale
                        Dim faccContorno = ci.GeneraFacce(-1).FirstOrDefault()
                        ' Only the first face from GeneraFacce is used as the outline. If it is
                        ' missing or has fewer than two points, the circle writes nothing.
                        If faccContorno Is Nothing OrElse faccContorno.Punti3D Is Nothing OrElse faccContorno.Punti3D.Length < 2 Then Continue For
                        Dim verts = faccContorno.Punti3D
                        sw.WriteLine("0") : sw.WriteLine("POLYLINE") : sw.WriteLine("8") : sw.WriteLine("Cerchi")
                        sw.WriteLine("62") : sw.WriteLine(colDXF)
                        ' Flag 70=9 is 8 (3D polyline) plus 1 (closed), so the reader joins the
                        ' last vertex back to the first.
                        sw.WriteLine("66") : sw.WriteLine("1") : sw.WriteLine("70") : sw.WriteLine("9") ' chiuso
                        sw.WriteLine("10") : sw.WriteLine("0.0") : sw.WriteLine("20") : sw.WriteLine("0.0") : sw.WriteLine("30") : sw.WriteLine("0.0")
                        ' These VERTEX records carry no 70 flag, unlike the Polilinee and Curve
                        ' loops.
                        For Each p In verts
                            sw.WriteLine("0") : sw.WriteLine("VERTEX") : sw.WriteLine("8") : sw.WriteLine("Cerchi")
                            sw.WriteLine("10") : sw.WriteLine(p.X.ToString(CultureInfo.InvariantCulture))
                            sw.WriteLine("20") : sw.WriteLine(p.Y.ToString(CultureInfo.InvariantCulture))
                            sw.WriteLine("30") : sw.WriteLine(p.Z.ToString(CultureInfo.InvariantCulture))
                        Next
                        sw.WriteLine("0") : sw.WriteLine("SEQEND") : sw.WriteLine("8") : sw.WriteLine("Cerchi")
                    End If
                Next

                '===== Archi (come ARC nativo su piano XY, altrimenti contorno poligonale)
                For Each ar In listaArchi
                    Dim centro = ar.Centro
                    Dim inizio = ar.PuntoInizio
                    Dim fine = ar.PuntoFine
                    ' The arc's planarity is judged only from the Z values of the centre and the
                    ' two end points, not from any rotation angles.
                    Dim colDXF = ColoreToACI(ar.ColoreLinea)
                    ' Controlla se l'arco giace su un piano parallelo a XY (Z fisso)
                    Dim suPianoXY As Boolean = Math.Abs(centro.Z - inizio.Z) < 0.0001 AndAlso
                                               Math.Abs(centro.Z - fine.Z) < 0.0001 AndAlso
                                               Math.Abs(inizio.Z - fine.Z) < 0.0001
                    If suPianoXY Then
                        ' The radius comes from the start point alone, in XY. The distance to the
                        ' end point is not checked, so the ARC always passes through the start
                        ' point but may not pass through the end point.
                        Dim raggio As Double = Math.Sqrt((centro.X - inizio.X) ^ 2 + (centro.Y - inizio.Y) ^ 2)
                        ' Both angles are Atan2 results converted to degrees, so they fall in the
                        ' range −180 to 180. For example, centre (0,0) and end point (0,−1) give
                        ' −90.
                        Dim angStart As Double = Math.Atan2(inizio.Y - centro.Y, inizio.X - centro.X) * 180.0 / Math.PI
                        Dim angEnd As Double = Math.Atan2(fine.Y - centro.Y, fine.X - centro.X) * 180.0 / Math.PI
                        ' Negative angles are shifted into the range 0 to 360, so −90 becomes 270.
                        ' A DXF ARC runs counter-clockwise from group 50 to group 51, so start 0
                        ' and end 270 draws three quarters of a circle.
                        If angStart < 0 Then angStart += 360
                        If angEnd < 0 Then angEnd += 360
                        sw.WriteLine("0") : sw.WriteLine("ARC") : sw.WriteLine("8") : sw.WriteLine("Archi")
                        sw.WriteLine("62") : sw.WriteLine(colDXF)
                        sw.WriteLine("10") : sw.WriteLine(centro.X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("20") : sw.WriteLine(centro.Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("30") : sw.WriteLine(centro.Z.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("40") : sw.WriteLine(raggio.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("50") : sw.WriteLine(angStart.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("51") : sw.WriteLine(angEnd.ToString(CultureInfo.InvariantCulture))
                    Else
                        ' Arco non su piano XY: esporta come polilinea 3D i punti del contorno
                        Dim faccContorno = ar.GeneraFacce(-1).FirstOrDefault()
                        ' The same rule applies as for circles: only the first face is used, and
                        ' an outline with fewer than two points is skipped.
                        If faccContorno Is Nothing OrElse faccContorno.Punti3D Is Nothing OrElse faccContorno.Punti3D.Length < 2 Then Continue For
                        Dim verts = faccContorno.Punti3D
                        sw.WriteLine("0") : sw.WriteLine("POLYLINE") : sw.WriteLine("8") : sw.WriteLine("Archi")
                        sw.WriteLine("62") : sw.WriteLine(colDXF)
                        ' Flag 8 without the closed bit keeps the arc outline open, unlike the
                        ' closed circle outline.
                        sw.WriteLine("66") : sw.WriteLine("1") : sw.WriteLine("70") : sw.WriteLine("8") ' aperta
                        sw.WriteLine("10") : sw.WriteLine("0.0") : sw.WriteLine("20") : sw.WriteLine("0.0") : sw.WriteLine("30") : sw.WriteLine("0.0")
                        For Each p In verts
                            sw.WriteLine("0") : sw.WriteLine("VERTEX") : sw.WriteLine("8") : sw.WriteLine("Archi")
                            sw.WriteLine("10") : sw.WriteLine(p.X.ToString(CultureInfo.InvariantCulture))
                            sw.WriteLine("20") : sw.WriteLine(p.Y.ToString(CultureInfo.InvariantCulture))
                            sw.WriteLine("30") : sw.WriteLine(p.Z.ToString(CultureInfo.InvariantCulture))
                        Next
                        sw.WriteLine("0") : sw.WriteLine("SEQEND") : sw.WriteLine("8") : sw.WriteLine("Archi")
                    End If
                Next
                ''===== Testi (layer unico "Testi") =====
                For Each t In listaTesti
                    sw.WriteLine("0") : sw.WriteLine("TEXT")
                    sw.WriteLine("8") : sw.WriteLine("Testi")
                    sw.WriteLine("62") : sw.WriteLine(ColoreToACI(t.Colore))
                    sw.WriteLine("10") : sw.WriteLine(t.Posizione.X.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("20") : sw.WriteLine(t.Posizione.Y.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("30") : sw.WriteLine(t.Posizione.Z.ToString(CultureInfo.InvariantCulture))
                    ' With no font, the height falls back to MIN_ZOOM_ROT. Otherwise it is the
                    ' font size in points divided by 100, so a 12-point font gives a height of
                    ' 0.12.
                    Dim altezzaTxt As Single = If(t.Carattere Is Nothing, MIN_ZOOM_ROT, t.Carattere.SizeInPoints / 100.0F)
                    sw.WriteLine("40") : sw.WriteLine(altezzaTxt.ToString(CultureInfo.InvariantCulture))
                    ' Group 50 is the text rotation, taken straight from Gamma with no conversion.
                    sw.WriteLine("50") : sw.WriteLine(t.Gamma.ToString(CultureInfo.InvariantCulture))
                    ' Group 1 is the text string. A Nothing content is written as an empty string,
                    ' so the TEXT record is never missing its group 1.
                    sw.WriteLine("1") : sw.WriteLine(If(t.Contenuto, ""))
                Next

                ''===== Quote (layer "Quote") — linea di quota centrale, tick, testo centrale =====
                For Each q In listaQuote
                    ' Each dimension draws its base line from Punto1 to Punto2 first. The end
                    ' symbols and the text follow only if the length check below passes.
                    Dim p1 = q.Punto1 : Dim p2 = q.Punto2
                    Dim colDXF = ColoreToACI(q.Colore)

                    ' Linea di quota principale (asse dimensionale)
                    sw.WriteLine("0") : sw.WriteLine("LINE")
                    sw.WriteLine("8") : sw.WriteLine("Quote") : sw.WriteLine("62") : sw.WriteLine(colDXF)
                    sw.WriteLine("10") : sw.WriteLine(p1.X.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("20") : sw.WriteLine(p1.Y.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("30") : sw.WriteLine(p1.Z.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("11") : sw.WriteLine(p2.X.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("21") : sw.WriteLine(p2.Y.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("31") : sw.WriteLine(p2.Z.ToString(CultureInfo.InvariantCulture))

                    ' Calcola asse dimensionale e vettore normale al piano della quota
                    Dim dvx = p2.X - p1.X
                    Dim dvy = p2.Y - p1.Y
                    Dim dvz = p2.Z - p1.Z
                    ' This is the 3D length of the dimension. For example, p1 (0,0,0) and p2
                    ' (3,4,0) give 5.
                    Dim lungDim = Math.Sqrt(dvx * dvx + dvy * dvy + dvz * dvz)

                    ' A dimension of length 1e-6 or less keeps the base line drawn above but gets
                    ' no end symbols and no text. This check also keeps the division below away
                    ' from zero.
                    If lungDim > 0.000001 Then
                        ' Vettore asse normalizzato
                        Dim ux = dvx / lungDim
                        Dim uy = dvy / lungDim
                        Dim uz = dvz / lungDim

                        ' Normale all'asse nel piano XY
                        Dim nx = -uy   ' n = u×(0,0,1)
                        Dim ny = ux
                        Dim nz = 0.0

                        ' Lunghezza del tick (15% della dimensione o 0.05 min)
                        Dim tickLen = Math.Max(0.05, q.Dimensione * 0.15)

                        ' The tick length is 15% of Dimensione with a floor of 0.05. Dimensione 2
                        ' gives 0.3, and Dimensione 0.2 gives 0.03, which is raised to 0.05. Stile
                        ' is compared as text, and any value other than "0", "1" or "2" draws no
                        ' end symbols but still writes the text.
                        Select Case q.Stile
                            Case "0" ' Freccia CAD (Tick obliquo)
                                ' Due segmenti per estremo, verso l'interno lungo l'asse e sfalsati lungo la normale
                                For Each ext In {True, False} ' estremo 1 (p1) e estremo 2 (p2)
                                    ' The loop runs twice: the True pass handles p1 and the False
                                    ' pass handles p2.
                                    Dim pe = If(ext, p1, p2)
                                    ' At p1 the axis points inward, so dir is +1. At p2 the axis
                                    ' points outward, so dir is −1 to step back toward the middle.
                                    Dim dir = If(ext, 1.0, -1.0) ' direzione verso l'interno

                                    ' Each end point s1 and s2 lies tickLen inward along the axis
                                    ' and ±0.6·tickLen along the normal. With p1 at the origin, u
                                    ' (1,0,0), n (0,1,0) and tickLen 0.3, this gives s1
                                    ' (0.3,0.18,0) and s2 (0.3,−0.18,0). The CSng casts round the
                                    ' coordinates to Single precision.
                                    Dim s1 = New Point3D(CSng(pe.X + dir * ux * tickLen + nx * tickLen * 0.6), CSng(pe.Y + dir * uy * tickLen + ny * tickLen * 0.6), CSng(pe.Z + dir * uz * tickLen + nz * tickLen * 0.6))
                                    Dim s2 = New Point3D(CSng(pe.X + dir * ux * tickLen - nx * tickLen * 0.6), CSng(pe.Y + dir * uy * tickLen - ny * tickLen * 0.6), CSng(pe.Z + dir * uz * tickLen - nz * tickLen * 0.6))

                                    ' The two lines run from the end point to s1 and to s2,
                                    ' forming a V with its tip on the dimension end.
                                    sw.WriteLine("0") : sw.WriteLine("LINE")
                                    sw.WriteLine("8") : sw.WriteLine("Quote") : sw.WriteLine("62") : sw.WriteLine(colDXF)
                                    sw.WriteLine("10") : sw.WriteLine(pe.X.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("20") : sw.WriteLine(pe.Y.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("30") : sw.WriteLine(pe.Z.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("11") : sw.WriteLine(s1.X.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("21") : sw.WriteLine(s1.Y.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("31") : sw.WriteLine(s1.Z.ToString(CultureInfo.InvariantCulture))

                                    sw.WriteLine("0") : sw.WriteLine("LINE")
                                    sw.WriteLine("8") : sw.WriteLine("Quote") : sw.WriteLine("62") : sw.WriteLine(colDXF)
                                    sw.WriteLine("10") : sw.WriteLine(pe.X.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("20") : sw.WriteLine(pe.Y.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("30") : sw.WriteLine(pe.Z.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("11") : sw.WriteLine(s2.X.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("21") : sw.WriteLine(s2.Y.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("31") : sw.WriteLine(s2.Z.ToString(CultureInfo.InvariantCulture))
                                Next

                            Case "1" ' Punto
                                ' Piccolo cerchio agli estremi della quota
                                For Each pe In {p1, p2}
                                    ' Each end of the dimension gets a small CIRCLE centred on it.
                                    ' It has no normal group, so it lies parallel to XY.
                                    sw.WriteLine("0") : sw.WriteLine("CIRCLE")
                                    sw.WriteLine("8") : sw.WriteLine("Quote") : sw.WriteLine("62") : sw.WriteLine(colDXF)
                                    sw.WriteLine("10") : sw.WriteLine(pe.X.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("20") : sw.WriteLine(pe.Y.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("30") : sw.WriteLine(pe.Z.ToString(CultureInfo.InvariantCulture))
                                    ' The dot radius is 0.35·tickLen, so tickLen 0.3 gives 0.105.
                                    sw.WriteLine("40") : sw.WriteLine((tickLen * 0.35).ToString(CultureInfo.InvariantCulture))
                                Next

                            Case "2" ' Nessuno (Tick perpendicolari)
                                ' Due segmenti corti perpendicolari all'asse agli estremi
                                For Each pe In {p1, p2}
                                    ' The end mark is a segment centred on the end point, running
                                    ' ±0.7·tickLen along the normal, for a total length of
                                    ' 1.4·tickLen.
                                    Dim s1 = New Point3D(CSng(pe.X - nx * tickLen * 0.7), CSng(pe.Y - ny * tickLen * 0.7), CSng(pe.Z - nz * tickLen * 0.7))
                                    Dim s2 = New Point3D(CSng(pe.X + nx * tickLen * 0.7), CSng(pe.Y + ny * tickLen * 0.7), CSng(pe.Z + nz * tickLen * 0.7))
                                    sw.WriteLine("0") : sw.WriteLine("LINE")
                                    sw.WriteLine("8") : sw.WriteLine("Quote") : sw.WriteLine("62") : sw.WriteLine(colDXF)
                                    sw.WriteLine("10") : sw.WriteLine(s1.X.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("20") : sw.WriteLine(s1.Y.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("30") : sw.WriteLine(s1.Z.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("11") : sw.WriteLine(s2.X.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("21") : sw.WriteLine(s2.Y.ToString(CultureInfo.InvariantCulture))
                                    sw.WriteLine("31") : sw.WriteLine(s2.Z.ToString(CultureInfo.InvariantCulture))
                                Next
                        End Select

                        ' Testo della quota al centro del segmento
                        Dim xm = (p1.X + p2.X) / 2.0
                        Dim ym = (p1.Y + p2.Y) / 2.0
                        Dim zm = (p1.Z + p2.Z) / 2.0
                        ' A blank TestoQuota is replaced by the measured length formatted with at
                        ' most two decimals. For example, 5 gives "5" and 3.14159 gives "3.14".
                        Dim testoQuota = If(String.IsNullOrWhiteSpace(q.TestoQuota), lungDim.ToString("0.##", CultureInfo.InvariantCulture), q.TestoQuota)
                        ' The text height follows the same font-size/100 rule with the
                        ' MIN_ZOOM_ROT fallback used for plain texts.
                        Dim altezzaTxt As Single = If(q.Carattere Is Nothing, MIN_ZOOM_ROT, q.Carattere.SizeInPoints / 100.0F)

                        sw.WriteLine("0") : sw.WriteLine("TEXT")
                        sw.WriteLine("8") : sw.WriteLine("Quote") : sw.WriteLine("62") : sw.WriteLine(colDXF)
                        sw.WriteLine("10") : sw.WriteLine(xm.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("20") : sw.WriteLine(ym.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("30") : sw.WriteLine(zm.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("40") : sw.WriteLine(altezzaTxt.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("1") : sw.WriteLine(testoQuota)
                        ' Group 50 rotation comes from Angolo and is written after the string. A
                        ' reader matches groups by code, not by position within the record.
                        sw.WriteLine("50") : sw.WriteLine(q.Angolo.ToString(CultureInfo.InvariantCulture))
                    End If ' fine lungDim check
                Next

                ''===== Immagini (layer "Immagini") — rettangolo esterno con diagonali + nome file al centro =====
                For Each imm In listaImmagini
                    ' An image with zero or negative width or height is skipped with no outline
                    ' and no label.
                    If imm.Larghezza <= 0 OrElse imm.Altezza <= 0 Then Continue For
                    Dim layerImg = "Immagini"
                    ' Images always use colour number 8, whatever the image's own colour settings.
                    Dim colImg = 8
                    ' Dimensioni immagine
                    Dim w = imm.Larghezza
                    Dim h = imm.Altezza
                    Dim dx = CSng(imm.Posizione.X)
                    Dim dy = CSng(imm.Posizione.Y)
                    Dim dz = CSng(imm.Posizione.Z)

                    ' Quattro angoli dell'immagine
                    Dim p1 = New Point3D(dx, dy, dz)
                    Dim p2 = New Point3D(dx + w, dy, dz)
                    ' The rectangle hangs downward from Posizione, which is its top-left corner.
                    ' Posizione (1,5,0) with w 4 and h 2 gives corners (1,5), (5,5), (5,3) and
                    ' (1,3).
                    Dim p3 = New Point3D(dx + w, dy - h, dz)   ' Y verso il basso
                    Dim p4 = New Point3D(dx, dy - h, dz)

                    ' Rettangolo esterno: 4 lati e 2 diagonali
                    Dim lati()() As Point3D = {
                        New Point3D() {p1, p2},
                        New Point3D() {p2, p3},
                        New Point3D() {p3, p4},
                        New Point3D() {p4, p1},
                        New Point3D() {p1, p3},
                        New Point3D() {p2, p4}
                        }
                    ' Six lines are written per image: four sides and the two diagonals p1–p3 and
                    ' p2–p4, all at the image's Z.
                    For Each lato In lati
                        sw.WriteLine("0") : sw.WriteLine("LINE")
                        sw.WriteLine("8") : sw.WriteLine(layerImg) : sw.WriteLine("62") : sw.WriteLine(colImg)
                        sw.WriteLine("10") : sw.WriteLine(lato(0).X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("20") : sw.WriteLine(lato(0).Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("30") : sw.WriteLine(lato(0).Z.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("11") : sw.WriteLine(lato(1).X.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("21") : sw.WriteLine(lato(1).Y.ToString(CultureInfo.InvariantCulture))
                        sw.WriteLine("31") : sw.WriteLine(lato(1).Z.ToString(CultureInfo.InvariantCulture))
                    Next
                    ' Centro dell'immagine
                    Dim cx = dx + w / 2.0F
                    ' The label point is the rectangle's centre. The earlier example gives (3,4).
                    Dim cy = dy - h / 2.0F
                    ' testo descrittivo (solo nome file) al centro immagine
                    Dim cTxt As Single = CSng(cx)
                    Dim rTxt As Single = CSng(cy)
                    ' Only the file-name part of NomeFile is kept. Path.GetFileName returns
                    ' Nothing for a Nothing path, and then the text "Immagine" is written instead.
                    Dim nomeImmagine As String = Path.GetFileName(imm.NomeFile)
                    sw.WriteLine("0") : sw.WriteLine("TEXT")
                    sw.WriteLine("8") : sw.WriteLine(layerImg) : sw.WriteLine("62") : sw.WriteLine(colImg)
                    sw.WriteLine("10") : sw.WriteLine(cTxt.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("20") : sw.WriteLine(rTxt.ToString(CultureInfo.InvariantCulture))
                    sw.WriteLine("30") : sw.WriteLine(dz.ToString(CultureInfo.InvariantCulture))
                    ' The label height is fixed at 0.20 and does not depend on the image size.
                    sw.WriteLine("40") : sw.WriteLine("0.20")
                    sw.WriteLine("1") : sw.WriteLine(If(nomeImmagine, "Immagine"))
                Next
                ' EOF
                sw.WriteLine("0") : sw.WriteLine("ENDSEC") : sw.WriteLine("0") : sw.WriteLine("EOF")
            End Using

            ' The file was opened with ASCII encoding, so any non-ASCII character in texts or
            ' names was written as '?'. Leaving the Using block flushes and closes the writer
            ' before success is reported.
            msg = $"Esportazione DXF completata con successo in {filePath}"
            Return True
        Catch ex As Exception
            ' On any exception only the exception message is returned in msg, and any partly
            ' written file stays on disk.
            msg = $"Errore durante l'esportazione DXF: {ex.Message}"
            Return False
        End Try
    End Function

End Module
