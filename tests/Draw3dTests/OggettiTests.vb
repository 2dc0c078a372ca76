''' <summary>
''' Le regole proprie delle sei entità (Polilinea, Superficie, Testo, Quota, Parallelepipedo,
''' Poliedro) su cui poggiano disegno, esplodi, copia e sposta.
''' </summary>
Public Class OggettiTests

    ''' <summary>
    ''' Each coordinate is compared after rounding both sides to 4 decimal places, so differences
    ''' from floating-point rounding in the rotations do not fail the test.
    ''' </summary>
    Private Shared Sub UgualePunto(x As Double, y As Double, z As Double, p As Point3D)
        Assert.Equal(x, p.X, 4)
        Assert.Equal(y, p.Y, 4)
        Assert.Equal(z, p.Z, 4)
    End Sub

    <Fact>
    Public Sub ParallelepipedoGeneraSeiFacceDaiVerticiRuotatiAttornoAPosizione()
        ' Gamma 90 turns the box about Z around Posizione (1,2,3): the length 4 runs from y 2 to
        ' 6, the width 2 runs from x 1 to -1, and the height 1 runs from z 3 to 4.
        Dim par As New Parallelepipedo With {
            .Posizione = New Point3D(1, 2, 3), .Lunghezza = 4, .Larghezza = 2, .Altezza = 1, .Gamma = 90,
            .ColoreBaseInferiore = Color.Red, .ColoreBaseSuperiore = Color.Green, .ColoreLati = Color.Blue}
        ' The faces come back in a fixed order, and the colour assertion below relies on it: lower
        ' base, upper base, then the four sides.
        Dim facce = par.GeneraFacce()

        ' A box has six quadrilateral faces whatever its size or angle.
        Assert.Equal(6, facce.Count)
        Assert.All(facce, Sub(f) Assert.Equal(4, f.Punti3D.Length))
        Assert.Equal({Color.Red, Color.Green, Color.Blue, Color.Blue, Color.Blue, Color.Blue}, facce.Select(Function(f) f.Colore).ToArray())
        ' Lunghezza lungo X locale, girata di 90° attorno a Z: va lungo +Y; Larghezza va lungo -X
        UgualePunto(1, 6, 3, facce(0).Punti3D(1))
        ' Corner 2 of the lower base adds the width to corner 1: the width runs along -X after the
        ' turn, so x goes from 1 to 1 - 2 = -1.
        UgualePunto(-1, 6, 3, facce(0).Punti3D(2))
        ' Face 1 is the upper base, so every vertex sits at Posizione.Z + Altezza = 3 + 1 = 4.
        Assert.All(facce(1).Punti3D, Sub(p) Assert.Equal(4, p.Z, 4))
        ' The box encloses the rotated corners, not the unrotated size: x -1..1, y 2..6, z 3..4.
        Dim box = par.GetBox3D()
        UgualePunto(-1, 2, 3, box.Min)
        UgualePunto(1, 6, 4, box.Max)
    End Sub

    <Fact>
    Public Sub PoliedroFaccePrendonoIVerticiDaIndiciABase1EScartanoQuelliFuori()
        ' Faces refer to vertices by 1-based position in the order they were added, so index 1 is
        ' (0,0,0) and index 4 is (0,0,1).
        Dim pol As New Poliedro With {.Descrizione = "Tetra"}
        pol.AggiungiVertice(0, 0, 0) : pol.AggiungiVertice(1, 0, 0) : pol.AggiungiVertice(0, 1, 0) : pol.AggiungiVertice(0, 0, 1)
        pol.AggiungiFaccia({1, 2, 3})
        pol.AggiungiFaccia({1, 2, 9})       ' un indice fuori: restano 2 vertici, nessuna faccia
        pol.AggiungiFaccia({0, 2, 3, 4})    ' lo 0 non è un vertice: restano 2, 3, 4

        ' Only two faces survive: {1,2,3} and the remainder 2,3,4 of {0,2,3,4}, while {1,2,9} is
        ' left with too few vertices.
        Dim facce = pol.GeneraFacce()
        Assert.Equal(2, facce.Count)
        ' Indices 1,2,3 map to the zero-based entries 0,1,2 of Vertici.
        Assert.Equal({pol.Vertici(0), pol.Vertici(1), pol.Vertici(2)}, facce(0).Punti3D)
        ' After 0 is dropped, indices 2,3,4 map to the zero-based entries 1,2,3.
        Assert.Equal({pol.Vertici(1), pol.Vertici(2), pol.Vertici(3)}, facce(1).Punti3D)
        ' Every generated face points back to the polyhedron through OggettoOrigine, which is what
        ' lets a drawn face be traced to its entity.
        Assert.All(facce, Sub(f) Assert.Same(pol, f.OggettoOrigine))

        ' La copia prende un nome nuovo fra quelli dei poliedri
        Dim nomi As New HashSet(Of String) From {"Tetra", "Tetra - Copia"}
        ' The copy's name is the first free one in the given set: "Tetra - Copia" is taken, so the
        ' counter moves to 2. A zero translation keeps the test on naming alone.
        Assert.Equal("Tetra - Copia 2", CType(pol.CopiaTraslata(0, 0, 0, nomi, Nothing), Poliedro).Descrizione)
    End Sub

    <Fact>
    Public Sub QuotaSiScomponeInLineeSimboliETestoAlCentro()
        ' The dimension spans 4 units along X, so its midpoint is (2,0,0) and its measured length
        ' is 4.
        Dim q As New Quota With {.Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(4, 0, 0),
                                 .Stile = "Freccia Aperta", .Dimensione = 1, .Angolo = 30, .Colore = Color.Red}
        ' The dimension is broken down into plain Linea, Testo and Superficie objects, in the same
        ' way as the explode command.
        Dim ogg = q.CreaOggettiElementariQuota()

        ' 2 tratti della linea di quota, 2 riferimenti, 4 tratti delle frecce aperte, il testo
        Assert.Equal(8, ogg.OfType(Of Linea)().Count())
        Dim t = Assert.Single(ogg.OfType(Of Testo)())
        ' The total of 9 means that the open-arrow style produces only the 8 lines and the single
        ' text.
        Assert.Equal(9, ogg.Count)
        ' The text is the measured length in "0.00" format; building the expected value with
        ' ToString uses the same culture, so the decimal separator cannot break the comparison.
        Assert.Equal(4.0.ToString("0.00"), t.Contenuto)
        ' Every stroke takes the dimension's Colore.
        Assert.All(ogg.OfType(Of Linea)(), Sub(l) Assert.Equal(Color.Red, l.Colore))
        ' Il testo è centrato sul punto medio e girato di Angolo come lo disegna DisegnaQuota
        Dim b = t.GetBox3D()
        Assert.Equal(2, (b.Min.X + b.Max.X) / 2, 3)
        Assert.Equal(0, (b.Min.Y + b.Max.Y) / 2, 3)
        ' The text rotation equals the dimension's Angolo, 30.
        Assert.Equal(30, t.Gamma, 3)
        ' La linea di quota lascia il posto al testo: nessun tratto passa per il punto medio
        Assert.DoesNotContain(ogg.OfType(Of Linea)(), Function(l) l.Punto1.Y = 0 AndAlso l.Punto2.Y = 0 AndAlso Math.Min(l.Punto1.X, l.Punto2.X) < 2 AndAlso Math.Max(l.Punto1.X, l.Punto2.X) > 2)

        ' Freccia chiusa: i due triangoli pieni sono Superfici con la punta sugli estremi
        q.Stile = "Freccia Chiusa"
        ' The closed style replaces the open arrow strokes with filled triangles, so here only the
        ' Superficie objects are kept.
        Dim frecce = q.CreaOggettiElementariQuota().OfType(Of Superficie)().ToList()
        Assert.Equal(2, frecce.Count)
        ' Each arrow is a triangle of exactly three vertices.
        Assert.All(frecce, Sub(s) Assert.Equal(3, s.Vertici.Count))
        ' Vertex 0 of each triangle is its tip. X+Y gives 0 at (0,0) and 4 at (4,0); sorting makes
        ' the check independent of which arrow comes first, and rounding removes tiny offsets.
        Assert.Equal({0.0, 4.0}, frecce.Select(Function(s) Math.Round(s.Vertici(0).X, 4) + Math.Round(s.Vertici(0).Y, 4)).OrderBy(Function(x) x).ToArray())

        ' Estremi coincidenti: niente da esplodere
        q.Punto2 = New Point3D(0, 0, 0)
        ' With zero length there is no direction to draw along, so the result is an empty list and
        ' no exception is thrown.
        Assert.Empty(q.CreaOggettiElementariQuota())
    End Sub

    <Fact>
    Public Sub PolilineaLineareTieneIPuntiERaccordataPassaPerIPunti()
        ' DSsample sets the sampling step that the curved modes use below; the linear mode ignores
        ' it.
        Dim pl As New Polilinea With {.Raccordo = "Lineare", .DSsample = 0.1F}
        pl.AggiungiPunto(0, 0, 0) : pl.AggiungiPunto(2, 1, 0) : pl.AggiungiPunto(4, 0, 0) : pl.AggiungiPunto(6, 2, 1)

        ' In linear mode the sampled path is exactly the control points, with nothing inserted.
        Assert.Equal(pl.Punti, pl.CampionaPerDisegno())
        Dim segmenti = pl.GeneraFacce()
        ' Four points give three segments, and each segment is a two-point face.
        Assert.Equal(3, segmenti.Count)
        Assert.All(segmenti, Sub(f) Assert.Equal(2, f.Punti3D.Length))

        ' Both smoothing modes are checked against the same four control points.
        For Each r In {"Bezier", "Catmull"}
            pl.Raccordo = r
            Dim c = pl.CampionaPerDisegno()
            ' Curved modes add intermediate samples: more than 3 × 4 = 12 points for this path.
            Assert.True(c.Count > 3 * pl.Punti.Count, r)
            For Each p In pl.Punti
                ' Both curves interpolate their control points: each control point must have a
                ' sample within 0.001 of it.
                Assert.True(c.Any(Function(s) Distanza(s, p) < 0.001), $"{r} non passa per ({p.X};{p.Y};{p.Z})")
            Next
            ' Le facce seguono la curva campionata
            Assert.Equal(c.Count - 1, pl.GeneraFacce().Count)
        Next
    End Sub

    <Fact>
    Public Sub SuperficieHaIlForoComeBuchiDellaFaccia()
        ' A 10×10 square with a triangular hole cut out near its middle.
        Dim s As New Superficie With {.ColoreRiempimento = Color.Yellow}
        s.AggiungiVertice(0, 0, 0) : s.AggiungiVertice(10, 0, 0) : s.AggiungiVertice(10, 10, 0) : s.AggiungiVertice(0, 10, 0)
        s.AggiungiVerticeInt(4, 4, 0) : s.AggiungiVerticeInt(6, 4, 0) : s.AggiungiVerticeInt(5, 6, 0)

        ' A surface yields one face, whose outline is Vertici and whose colour is
        ' ColoreRiempimento.
        Dim f = Assert.Single(s.GeneraFacce())
        Assert.Equal(s.Vertici, f.Punti3D)
        Assert.Equal(Color.Yellow, f.Colore)
        ' The inner vertices become the face's single hole.
        Assert.Equal(s.VerticiInt, Assert.Single(f.Buchi))

        ' Un foro di meno di 3 punti non è un foro; nemmeno un VerticiInt assente (dopo Annulla)
        s.RimuoviVerticeInt(2)
        ' With only two inner vertices left, Buchi is Nothing rather than a degenerate hole.
        Assert.Null(s.GeneraFacce()(0).Buchi)
        ' A missing VerticiInt list is handled the same way as a short one and does not throw.
        s.VerticiInt = Nothing
        Assert.Null(s.GeneraFacce()(0).Buchi)
    End Sub

    <Fact>
    Public Sub IlRiquadroDelTestoContieneIlTestoDisegnato()
        Using bmp As New Bitmap(900, 700)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                ' X0/Y0 put the world origin near the bottom-left corner of the bitmap, and the
                ' large zoom makes the text big enough to measure in pixels.
                Dim dc As New DrawContext With {.X0 = 50, .Y0 = 650, .percZoom = 2000, .Output = g}
                ' Three lines of different lengths with 1.5 line spacing test both the widest line
                ' and the total height of the box.
                Dim t As New Testo With {.Posizione = New Point3D(0, 0, 0), .Contenuto = "Primo rigo lungo" & vbCrLf & "Secondo" & vbCrLf & "Terzo",
                                         .Interlinea = 1.5F, .Carattere = New Font("Arial", 10), .Colore = Color.Black}
                DisegnaTesto(t, dc, False)

                ' Pixel disegnati
                Dim minX = Integer.MaxValue, maxX = -1, minY = Integer.MaxValue, maxY = -1
                ' Full scan of the bitmap: on a white background, any pixel with red below 128
                ' counts as drawn text, and the extremes give the ink's bounding box.
                For y = 0 To bmp.Height - 1
                    For x = 0 To bmp.Width - 1
                        If bmp.GetPixel(x, y).R < 128 Then
                            minX = Math.Min(minX, x) : maxX = Math.Max(maxX, x)
                            minY = Math.Min(minY, y) : maxY = Math.Max(maxY, y)
                        End If
                    Next
                Next
                ' maxX stays at -1 if no dark pixel was found.
                Assert.True(maxX > 0, "nessun testo disegnato")

                ' Riquadro della faccia sullo schermo: deve stringere il testo (con 3 px di tolleranza)
                Dim pts = t.GeneraFacce()(0).Punti3D.Select(Function(p) Proietta(Ruota3Dglobale(p, dc), dc)).ToList()
                Dim rx0 = pts.Min(Function(p) p.X), rx1 = pts.Max(Function(p) p.X)
                Dim ry0 = pts.Min(Function(p) p.Y), ry1 = pts.Max(Function(p) p.Y)
                Dim msg = $"testo {minX}..{maxX} x {minY}..{maxY}, riquadro {rx0}..{rx1} x {ry0}..{ry1}"
                ' The ink must lie inside the box, allowing 3 px for antialiasing.
                Assert.True(minX >= rx0 - 3 AndAlso maxX <= rx1 + 3 AndAlso minY >= ry0 - 3 AndAlso maxY <= ry1 + 3, msg)
                ' The box must also be tight: the ink spans over 85% of its width and over 60% of
                ' its height, which rules out an oversized box passing the first check.
                Assert.True(maxX - minX > 0.85 * (rx1 - rx0) AndAlso maxY - minY > 0.6 * (ry1 - ry0), msg)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LaCopiaTraslataNonCondividePuntiConLOriginale()
        Dim pl As New Polilinea : pl.AggiungiPunto(0, 0, 0) : pl.AggiungiPunto(1, 1, 1)
        Dim su As New Superficie : su.AggiungiVertice(0, 0, 0) : su.AggiungiVertice(1, 0, 0) : su.AggiungiVertice(0, 1, 0)
        su.AggiungiVerticeInt(0.1, 0.1, 0) : su.AggiungiVerticeInt(0.3, 0.1, 0) : su.AggiungiVerticeInt(0.1, 0.3, 0)
        Dim po As New Poliedro : po.AggiungiVertice(0, 0, 0) : po.AggiungiVertice(1, 0, 0) : po.AggiungiVertice(0, 1, 1) : po.AggiungiFaccia({1, 2, 3})
        ' One instance of each kind that stores its own points, so that every copy path is
        ' covered.
        Dim oggetti As IOggettoDraw() = {
            pl, su, po,
            New Testo With {.Posizione = New Point3D(1, 1, 1), .Contenuto = "A"},
            New Quota With {.Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(2, 0, 0)},
            New Parallelepipedo With {.Posizione = New Point3D(1, 1, 1), .Lunghezza = 1, .Larghezza = 1, .Altezza = 1}}

        For Each o In oggetti
            Dim prima = o.GetBox3D()
            ' The empty name sets leave every name free, so naming has no effect on the geometry
            ' checked here.
            Dim copia = o.CopiaTraslata(1, 2, 3, New HashSet(Of String), New HashSet(Of String))
            Assert.IsType(o.GetType(), copia)
            ' Moving the copy further shows whether it shares point objects with the original: if
            ' it did, the original's box would move too.
            copia.Trasla(10, 0, 0)
            Dim dopo = o.GetBox3D(), bc = copia.GetBox3D()
            Dim nome = o.GetType().Name
            Assert.True(prima.Min.X = dopo.Min.X AndAlso prima.Max.Y = dopo.Max.Y, nome & ": l'originale si è mosso")
            ' Total shift in X is 1 from the copy plus 10 from Trasla = 11, while Y and Z move
            ' only by the copy's 2 and 3.
            Assert.Equal(prima.Min.X + 11, bc.Min.X, 4)
            Assert.Equal(prima.Max.Y + 2, bc.Max.Y, 4)
            Assert.Equal(prima.Max.Z + 3, bc.Max.Z, 4)
        Next
        ' Anche il foro della superficie segue la copia, non l'originale
        Dim suCopia = CType(su.CopiaTraslata(0, 0, 5, Nothing, Nothing), Superficie)
        ' The hole of the copy is moved as well: its first point goes from z 0 to 5.
        Assert.Equal(5, suCopia.GeneraFacce()(0).Buchi(0)(0).Z, 4)
        ' The original hole keeps z 0, so the hole's points are not shared with the copy.
        Assert.Equal(0, su.VerticiInt(0).Z, 4)
    End Sub

    <Fact>
    Public Sub ImmagineTestoEQuotaDiUnOggettoCompostoRuotatoSiDisegnanoGirati()
        ' The test expects this image file to draw as red, and deletes it in Finally.
        Dim file = FileImmagine(Color.Red)
        Dim img As New Immagine With {.NomeFile = file, .Posizione = New Point3D(3, 1, 0), .Larghezza = 2, .Altezza = 1, .Layout = "Stira"}
        ' An opaque background in the same colour as the text makes the whole text box lime, so
        ' its centre is lime wherever the glyphs fall.
        Dim txt As New Testo With {.Posizione = New Point3D(3, -3, 0), .Contenuto = "MMMM", .Carattere = New Font("Arial", 60),
                                   .Colore = Color.Lime, .SfondoOpaco = True, .ColoreSfondo = Color.Lime}
        Dim quo As New Quota With {.Punto1 = New Point3D(3, -1, 0), .Punto2 = New Point3D(7, -1, 0), .Colore = Color.Blue}
        ' The composite turns its children by 90° about Z; the faces it returns are already
        ' turned.
        Dim oc As New OggettoComposto With {.Gamma = 90}
        oc.Figli.AddRange({img, txt, quo})
        Try
            Using bmp As New Bitmap(800, 800)
                Using g = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    Dim dc As New DrawContext With {.X0 = 400, .Y0 = 400, .percZoom = 40, .Output = g, .ColoreSfondo = Color.White}
                    ' Each face is drawn directly, without any visibility pass.
                    Dim facce = oc.GeneraFacce()
                    facce.ForEach(Sub(f) DisegnaFaccia(f, dc))
                    ' Il colore di ogni figlio sta nel suo posto girato (media dei punti della faccia) e non in quello di partenza
                    Dim colore = Function(p As Point3D) As Color
                                     Dim s = Proietta(Ruota3Dglobale(p, dc), dc)
                                     Return bmp.GetPixel(CInt(s.X), CInt(s.Y))
                                 End Function
                    ' The centre is the mean of the points of the first face that belongs to the
                    ' child, flattened to z 0.
                    Dim centro = Function(o As IOggettoDraw) As Point3D
                                     Dim pts = facce.First(Function(f) f.OggettoOrigine Is o).Punti3D
                                     Return New Point3D(pts.Average(Function(p) p.X), pts.Average(Function(p) p.Y), 0)
                                 End Function
                    Assert.Equal(Color.Red.ToArgb(), colore(centro(img)).ToArgb())
                    ' (4,1.5) is the image centre before the turn (3+1, 1+0.5), so that area must
                    ' no longer be red.
                    Assert.NotEqual(Color.Red.ToArgb(), colore(New Point3D(4, 1.5, 0)).ToArgb())
                    Assert.Equal(Color.Lime.ToArgb(), colore(centro(txt)).ToArgb())
                    ' (3.2,-2.9) lies just inside the text's unturned position.
                    Assert.NotEqual(Color.Lime.ToArgb(), colore(New Point3D(3.2, -2.9, 0)).ToArgb())
                    ' La linea di quota a un quarto tra gli estremi girati (1;3 → 1;7)
                    Dim c = centro(quo)
                    Assert.Equal(Color.Blue.ToArgb(), colore(New Point3D(c.X, c.Y - 1, 0)).ToArgb())
                    ' (4,-1) lies on the unturned dimension line, which must have moved away.
                    Assert.NotEqual(Color.Blue.ToArgb(), colore(New Point3D(4, -1, 0)).ToArgb())
                End Using
            End Using
        Finally
            ' The temporary image is deleted even if an assertion fails.
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub UnaQuotaInVistaGirataHaLeFrecceVersoIlCentroEMostraIlSuoTesto()
        ' Vista girata di 180° attorno a Z: l'estremo (10;0;0) sta a sinistra sullo schermo
        Dim dc As New DrawContext With {.X0 = 400, .Y0 = 300, .percZoom = 20, .angRotZ = 180}
        ' Both calls share one DrawContext and draw the same closed-arrow dimension from 0 to 10;
        ' only TestoQuota changes between the two bitmaps.
        Dim disegna = Function(testo As String) As Bitmap
                          Dim bmp As New Bitmap(800, 600)
                          Using g = Graphics.FromImage(bmp)
                              g.Clear(Color.White)
                              ' Output must point to this call's Graphics, because dc is reused
                              ' across calls.
                              dc.Output = g
                              DisegnaQuota(New Quota With {.Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(10, 0, 0), .Stile = "Freccia Chiusa",
                                                           .Dimensione = 2, .Colore = Color.Black, .TestoQuota = testo, .Carattere = New Font("Arial", 400)}, dc)
                          End Using
                          Return bmp
                      End Function
        Dim bianco = Color.White.ToArgb()
        Using conLunghezza = disegna(""), conTesto = disegna("0,5")
            Dim p = dc.WorldToScreen(New Point3D(10, 0, 0))
            ' The view turns 180°, so the screen interior of the dimension lies to the right of
            ' the (10,0,0) end; the arrowhead must fill a pixel 12 px that way.
            Assert.NotEqual(bianco, conLunghezza.GetPixel(CInt(p.X) + 12, CInt(p.Y) + 3).ToArgb())   ' la punta dentro la quota
            ' The pixel 12 px outside the end must stay white, which means the arrow does not
            ' point outward.
            Assert.Equal(bianco, conLunghezza.GetPixel(CInt(p.X) - 12, CInt(p.Y) + 3).ToArgb())
            ' "0,5" è il testo scritto, non lo zero che fa mostrare la lunghezza misurata
            Dim m = dc.WorldToScreen(New Point3D(5, 0, 0))
            ' A 200×100 pixel window around the screen midpoint is compared; any differing pixel
            ' shows that "0,5" was drawn instead of the measured length.
            Dim diversi = From x In Enumerable.Range(CInt(m.X) - 100, 200) From y In Enumerable.Range(CInt(m.Y) - 80, 100)
                          Where conLunghezza.GetPixel(x, y) <> conTesto.GetPixel(x, y)
            Assert.NotEmpty(diversi)
        End Using
    End Sub

    <Fact>
    Public Sub UnArcoDiMezzoGiroInclinatoPassaPerISuoiEstremi()
        ' The start and end points are opposite each other through the centre, so the arc is half
        ' a turn in a tilted plane.
        Dim a As New Arco With {.Centro = New Point3D(0, 0, 0), .PuntoInizio = New Point3D(1, 0, 1), .PuntoFine = New Point3D(-1, 0, -1)}
        ' With 8 steps the points run from index 0 to 8, and the ends must land exactly on
        ' PuntoInizio and PuntoFine.
        Dim p = a.Perimetro3D(8)
        UgualePunto(1, 0, 1, p(0))
        UgualePunto(-1, 0, -1, p(8))
    End Sub

    <Fact>
    Public Sub UnImmagineSenzaFileNonFermaIlDisegno()
        ' A random name in the temporary folder, so the file does not exist.
        Dim img As New Immagine With {.NomeFile = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")}
        ' The image is added to the shared Immagini list and removed in Finally, so other tests
        ' never see it.
        Immagini.Add(img)
        Try
            ' With no file, the image has no valid box.
            Assert.False(img.GetBox3D().IsValid())
            ' The test passes only if computing visible faces does not throw on the image that has
            ' no file.
            AggiornaFacceVisibili(New DrawContext With {.X0 = 400, .Y0 = 300, .percZoom = 20, .area = New Size(800, 600)})
        Finally
            Immagini.Remove(img)
        End Try
    End Sub

    <Fact>
    Public Sub UnCompostoGiratoGiraAncheIlCompostoCheContiene()
        Dim esterno As New OggettoComposto With {.Gamma = 90}
        ' The inner composite has no Gamma of its own, so any rotation of its cube can only come
        ' from the outer one.
        Dim interno As New OggettoComposto With {.Centro = New Point3D(5, 0, 0)}
        Dim cuboInterno As New Cubo With {.Posizione = New Point3D(5, 0, 0), .Lato = 1}
        interno.Figli.Add(cuboInterno)
        esterno.Figli.AddRange({New Cubo With {.Posizione = New Point3D(3, 0, 0), .Lato = 1}, interno})

        ' girato di 90° attorno all'origine come il figlio diretto: da x 5..6 a y 5..6
        Dim punti = esterno.GeneraFacce().Where(Function(f) f.OggettoOrigine Is cuboInterno).SelectMany(Function(f) f.Punti3D).ToList()
        Assert.NotEmpty(punti)
        ' Turning 90° about the origin maps x 5..6 to y 5..6 and y 0..1 to x -1..0, with 0.0001
        ' tolerance.
        Assert.All(punti, Sub(p)
                              Assert.InRange(p.X, -1.0001, 0.0001)
                              Assert.InRange(p.Y, 4.9999, 6.0001)
                          End Sub)
    End Sub

    <Fact>
    Public Sub LeEquazioniDiUnaCurvaLegganoS2ComeSPer2IlMenoPrimaDellaPotenzaEPowDiDueNumeri()
        Dim c As New Curva With {.ExprX = "s2", .ExprY = "-2^2", .ExprZ = "pow(2,3)*s"}
        ' On failure, LastError becomes the assertion message.
        Assert.True(c.Compila(), c.LastError)
        ' With s = 3, "s2" reads as s*2 = 6.
        Assert.Equal(6, TinyExprS.Expression("s2").Eval(3), 6)
        ' Power binds tighter than unary minus: -(2^2) = -4.
        Assert.Equal(-4, TinyExprS.Expression("-2^2").Eval(0), 6)
        ' la virgola fra due cifre resta separatore decimale fuori dagli argomenti di pow/min/max/atan2
        Assert.Equal(8.6, TinyExprS.Expression("pow(2,3)+max(0,6)/10").Eval(0), 6)
        ' Outside function arguments, a comma between digits is a decimal separator: 3.5 × 2 = 7.
        Assert.Equal(7, TinyExprS.Expression("3,5*s").Eval(2), 6)
    End Sub
End Class
