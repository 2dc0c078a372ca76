Imports System.Drawing.Drawing2D

Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports TORSALIN.ModBspline
Imports TORSALIN.ModMath
Imports TORSALIN.ModOffset
Imports System.Drawing.Printing
Imports System.ComponentModel.Design.ObjectSelectorEditor


Partial Public Module ModD3d25

#Region " RIDEFINIZIONE LISTE PER VISUALE D3D25 "

#End Region


    '''<summary>
    ''' Seleziona le facce visibili e le ordina per ZMedio crescente per disegnarle poi in Algo del pittore
    ''' Esegue in questa Routine CENTRALIZZATA FacceVisibili anche le chiamate a Osnap e DimOsnap
    ''' </summary>
    Public Sub AggiornaFacceVisibili(dc As DrawContext)
        Dim TutteFacce As New List(Of Faccia3D)()
        'Svuota facce visibili 
        FacceVisibili.Clear()
        ' ✅ OPT: Definisci clip rect una volta (in coordinate schermo)
        Dim clipRect As RectangleF = New RectangleF(0, 0, dc.area.Width, dc.area.Height)
        ' The rect grows by 2 on every side, to (-2, -2, Width + 4, Height + 4), so objects
        ' touching the edge are not dropped.
        clipRect.Inflate(2, 2) ' tolleranza minima
        ' ✅ Proietta solo facce visibili nel frustum
        If dc.DisLinee = True Then AggiungiFacceOggettiVisibili(Linee.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisPolilinee = True Then AggiungiFacceOggettiVisibili(Polilinee.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisCurve = True Then AggiungiFacceOggettiVisibili(Curve.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc, isCurva:=True)
        If dc.DisSuperfici = True Then AggiungiFacceOggettiVisibili(Superfici.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisCerchi = True Then AggiungiFacceOggettiVisibili(Cerchi.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisArchi = True Then AggiungiFacceOggettiVisibili(Archi.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisTesti = True Then AggiungiFacceOggettiVisibili(Testi.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisImmagini = True Then AggiungiFacceOggettiVisibili(Immagini.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisQuote = True Then AggiungiFacceOggettiVisibili(Quote.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisSfere = True Then AggiungiFacceOggettiVisibili(Sfere.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisCubi = True Then AggiungiFacceOggettiVisibili(Cubi.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisCilindri = True Then AggiungiFacceOggettiVisibili(Cilindri.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisConi = True Then AggiungiFacceOggettiVisibili(Coni.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisPiramidi = True Then AggiungiFacceOggettiVisibili(Piramidi.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisParallelepipedi = True Then AggiungiFacceOggettiVisibili(Parallelepipedi.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisPoliedri = True Then AggiungiFacceOggettiVisibili(Poliedri.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)
        If dc.DisOggettiComposti = True Then AggiungiFacceOggettiVisibili(OggettiComposti.Cast(Of IOggettoDraw), TutteFacce, clipRect, dc)

        ' With no faces, FacceVisibili stays the emptied list, and that empty list still goes to
        ' the snap check below.
        If TutteFacce.Count > 0 Then
            '2) PROIEZIONE Facce e Normali Girate con la ricorsione di Draw
            Dim FacceProiettate As List(Of Faccia3D) = New List(Of Faccia3D)

            'Proietto mi porto: ok NomeOgg Img
            ProiettaFacce(FacceProiettate, TutteFacce, dc)
            'Costruisco le facce Visibili proiettate che mi portano: ok NomeOgg Img ed il ZMedio
            'OK 01/04/2025 FACCE VISIBILI PER CALCOLO OSNAP 
            '3) costruisco le facce visibili nella variabile globale FacceVisibili
            '=======================================================================
            'Varibile supporto calcolo piano secondo segno su componente Z normale
            Dim signZ = ZOrderSign(dc)   '= 1 meglio sfondo, = -1 meglio in primo piano
            ' Faces are kept if they are visible or flagged mostraNascoste. Ordering sorts on Not
            ' FaccEspansa, and False sorts before True, so expanded faces always come first.
            ' Within each group, faces go by ZMedio times signZ, ascending, so a sign of -1
            ' reverses the depth order.
            FacceVisibili = FacceProiettate.Where(Function(f) f.mostraNascoste OrElse f.Visibile).
                                                OrderBy(Function(f) Not f.FaccEspansa).
                                                ThenBy(Function(f) f.ZMedio * signZ).ToList

        End If

        '4)  (inserita qui 01/04)
        'Verifica e attiva se richiesta la ricostruzione FacceVisibili e dimOsnap
        MarkOggettiPerSnapDirtyIfChanged(FacceVisibili)

    End Sub

    Private Sub AggiungiFacceOggettiVisibili(sorgente As IEnumerable(Of IOggettoDraw), tutteFacce As List(Of Faccia3D), clipRect As RectangleF, dc As DrawContext, Optional isCurva As Boolean = False)
        For Each CurrObj As IOggettoDraw In sorgente

            'escludere nulli, figli e nascosti
            If CurrObj Is Nothing OrElse CurrObj.IdOggettoPadre <> -1 OrElse CurrObj.Hide Then
                Continue For
            End If

            If isCurva Then
                Dim c = TryCast(CurrObj, Curva)
                ' A curve whose Compila returns False is skipped. An object that is not a Curva
                ' passes through unchanged.
                If c IsNot Nothing AndAlso Not c.Compila() Then Continue For
            End If

            Dim box = CurrObj.GetBox3D()
            ' Culling uses the projected 3D bounding box, so an object is kept if any part of its
            ' box reaches the widened screen rect.
            Dim bounds = ProjectBox3DToRect(box, dc)
            If bounds.IntersectsWith(clipRect) Then
                ' ✅ Nuovo ramo: se piccolo, proxy; altrimenti facce reali
                Dim proxy = CreaProxyFacceSePiccolo(CurrObj, bounds, dc)
                If proxy IsNot Nothing Then
                    tutteFacce.AddRange(proxy)
                Else
                    ' This is the fallback whenever no proxy was made, so every object that passed
                    ' culling adds either real faces or one proxy.
                    tutteFacce.AddRange(CurrObj.GeneraFacce(-1))  ' ← normale (più costosa)
                End If

            End If
        Next
    End Sub

    Private Function CreaProxyFacceSePiccolo(obj As IOggettoDraw, bounds As RectangleF,
                                         dc As DrawContext) As List(Of Faccia3D)
        Const THRESH_PX As Single = 6.0F ' soglia efficacia (px schermo nel frame originale)
        Dim proxy As New List(Of Faccia3D)()

        ' Se troppo grande, non semplificare
        Dim maxSide As Single = Math.Max(bounds.Width, bounds.Height)
        ' Only objects whose projected box is at most 6 px on its longer side get a proxy. Nothing
        ' tells the caller to generate the real faces instead.
        If maxSide > THRESH_PX Then Return Nothing

        ' Centro bbox in coordinate globali (prima della rotazione dc)
        Dim box = obj.GetBox3D()
        Dim cx As Single = CSng((box.Min.X + box.Max.X) / 2.0)
        Dim cy As Single = CSng((box.Min.Y + box.Max.Y) / 2.0)
        Dim cz As Single = CSng((box.Min.Z + box.Max.Z) / 2.0)

        ' Costruisci un “billboard” quadrato su XY
        Dim f As New Faccia3D()
        ' Hit tests and snaps on the proxy can map back to the source object through this
        ' reference.
        f.OggettoOrigine = obj ' per tracciabilità in HitTest/Snap

        Dim hw As Single ' metà larghezza/altezza in coordinate “mondo”
        If maxSide <= 2.0F Then
            ' Ultra-semplificazione: quad di ~1 px reale
            Dim q As Single = CSng(Math.Max(0.5 / Math.Max(dc.percZoom, 0.001F), 0.001F))
            hw = q
            f.Punti3D = {
                New Point3D(cx - hw, cy - hw, cz),
                New Point3D(cx + hw, cy - hw, cz),
                New Point3D(cx + hw, cy + hw, cz),
                New Point3D(cx - hw, cy + hw, cz)
            }
        Else
            ' Semplificazione standard: quad che approx la bbox proiettata
            hw = CSng(Math.Max((box.Max.X - box.Min.X) * 0.5, 2.0 / Math.Max(dc.percZoom, 0.001F)))
            Dim hh As Single = CSng(Math.Max((box.Max.Y - box.Min.Y) * 0.5, 2.0 / Math.Max(dc.percZoom, 0.001F)))
            f.Punti3D = {
                New Point3D(cx - hw, cy - hh, cz),
                New Point3D(cx + hw, cy - hh, cz),
                New Point3D(cx + hw, cy + hh, cz),
                New Point3D(cx - hw, cy + hh, cz)
            }
        End If

        ' Assegna material RAW (evita get_NomeMaterialeAssegnato se ti crea la faccia da MaterialeAssegnato)
        f.Colore = obj.ColoreRifObj
        f.ColBordo = obj.ColoreRifObj

        ' Spessore “disabilitato”
        f.Spessore = 0

        f.Campitura = "Opaco"
        proxy.Add(f)
        Return proxy

    End Function

#Region "--- FUNZIONI SU DISEGNO --- "

    ''' <summary>
    ''' Calcola ZorderSign
    ''' </summary>
    Private Function ZOrderSign(dc As DrawContext) As Integer
        'Determina il segno della componente Z della normale proiettata
        ' Vettori unitari locali (senza traslazione)
        Dim locX As New Point3D(1, 0, 0)  ' +X
        Dim locY As New Point3D(0, 1, 0)  ' +Y
        Dim locZ As New Point3D(0, 0, 1)  ' +Z
        ' Applica la SOLA rotazione (senza traslazione)
        Dim gX = Ruota3Dglobale(locX, dc)
        Dim gY = Ruota3Dglobale(locY, dc)
        Dim gZ = Ruota3Dglobale(locZ, dc)
        ' Componente Z dellla normale dopo rotazione (senza traslazione)
        Dim zProj As Double = gZ.Z
        ' Quadrante XY dell’asse X locale
        Dim qX As Double = gX.X
        Dim qY As Double = gY.Y
        ' Integrazione con asse R (gZ.Z): 
        If zProj >= 0 Then
            ' Returns 1 only when the rotated Z axis has Z >= 0 and the rotated X and Y axes keep
            ' non-negative X and Y components. Every other orientation gives -1.
            If qX >= 0 And qY >= 0 Then
                Return 1      'normale verso « + » in XY (Q1) 
                ' allineata all’asse Z globale → front-face rivolta verso l’utente
            Else
                Return -1     'normale verso « - » in XY (Q2)
                ' opposta all’asse Z globale  → back-face rispetto all’utente
                ' → capovolgi il segno dello Z medio
            End If
        Else
            Return -1         ' dorso: meglio in fondo (segno negativo)
        End If
    End Function


    Public Function AnchorOggetto(Obj As IOggettoDraw) As Point3D
        Dim p As New Point3D(0, 0, 0)

        ' The first matching TypeOf wins, so a subtype must be listed before any type it derives
        ' from. An unlisted type returns (0,0,0).
        Select Case True
            Case TypeOf Obj Is Linea
                With CType(Obj, Linea)
                    p.X = (.Punto1.X + .Punto2.X) / 2
                    p.Y = (.Punto1.Y + .Punto2.Y) / 2
                    p.Z = (.Punto1.Z + .Punto2.Z) / 2
                End With
            Case TypeOf Obj Is Polilinea
                With CType(Obj, Polilinea)
                    ' An empty or missing point list leaves the anchor at (0,0,0). A closing point
                    ' that repeats the first one is counted twice in the average.
                    If .Punti IsNot Nothing AndAlso .Punti.Count > 0 Then
                        For k As Integer = 0 To .Punti.Count - 1
                            p.X += .Punti(k).X
                            p.Y += .Punti(k).Y
                            p.Z += .Punti(k).Z
                        Next
                        p.X /= .Punti.Count
                        p.Y /= .Punti.Count
                        p.Z /= .Punti.Count
                    End If
                End With
            Case TypeOf Obj Is Curva
                Dim vc = CType(Obj, Curva).Vertici()
                If vc IsNot Nothing AndAlso vc.Count > 0 Then
                    For k As Integer = 0 To vc.Count - 1
                        p.X += vc(k).X
                        p.Y += vc(k).Y
                        p.Z += vc(k).Z
                    Next
                    p.X /= vc.Count
                    p.Y /= vc.Count
                    p.Z /= vc.Count
                End If
            Case TypeOf Obj Is Cerchio
                With CType(Obj, Cerchio)
                    p.X = .Centro.X
                    p.Y = .Centro.Y
                    p.Z = .Centro.Z
                End With

            Case TypeOf Obj Is Arco
                With CType(Obj, Arco)
                    ' This is the average of the centre and the two end points, which in general
                    ' does not lie on the arc.
                    p.X = (.Centro.X + .PuntoInizio.X + .PuntoFine.X) / 3
                    p.Y = (.Centro.Y + .PuntoInizio.Y + .PuntoFine.Y) / 3
                    p.Z = (.Centro.Z + .PuntoInizio.Z + .PuntoFine.Z) / 3
                End With
            Case TypeOf Obj Is Superficie
                With CType(Obj, Superficie)
                    If .Vertici IsNot Nothing AndAlso .Vertici.Count > 0 Then
                        For k As Integer = 0 To .Vertici.Count - 1
                            p.X += .Vertici(k).X
                            p.Y += .Vertici(k).Y
                            p.Z += .Vertici(k).Z
                        Next
                        p.X /= .Vertici.Count
                        p.Y /= .Vertici.Count
                        p.Z /= .Vertici.Count
                    End If
                End With
            Case TypeOf Obj Is Testo
                With CType(Obj, Testo)
                    p.X = .Posizione.X
                    p.Y = .Posizione.Y
                    p.Z = .Posizione.Z
                End With
            Case TypeOf Obj Is Immagine
                Dim v = CType(Obj, Immagine).CalcolaVertici
                If v IsNot Nothing AndAlso v.Length > 0 Then
                    For k As Integer = 0 To v.Length - 1
                        p.X += v(k).X
                        p.Y += v(k).Y
                        p.Z += v(k).Z
                    Next
                    p.X /= v.Length
                    p.Y /= v.Length
                    p.Z /= v.Length
                End If
            Case TypeOf Obj Is Cubo
                With CType(Obj, Cubo)
                    ' Posizione is used as the minimum corner. For example, Posizione (0,0,0) with
                    ' Lato 2 gives (1,1,1).
                    p.X = .Posizione.X + .Lato / 2
                    p.Y = .Posizione.Y + .Lato / 2
                    p.Z = .Posizione.Z + .Lato / 2
                End With
            Case TypeOf Obj Is Cilindro
                With CType(Obj, Cilindro)
                    p.X = (.Punto1.X + .Punto2.X) / 2
                    p.Y = (.Punto1.Y + .Punto2.Y) / 2
                    p.Z = (.Punto1.Z + .Punto2.Z) / 2
                End With
            Case TypeOf Obj Is Sfera
                With CType(Obj, Sfera)
                    p.X = .Centro.X
                    p.Y = .Centro.Y
                    p.Z = .Centro.Z
                End With
            Case TypeOf Obj Is Cono
                With CType(Obj, Cono)
                    ' This is the midpoint between the base centre and the apex, not the volume
                    ' centroid.
                    p.X = (.CentroBase.X + .Vertice.X) / 2
                    p.Y = (.CentroBase.Y + .Vertice.Y) / 2
                    p.Z = (.CentroBase.Z + .Vertice.Z) / 2
                End With
            Case TypeOf Obj Is Piramide
                With CType(Obj, Piramide)
                    p.X = (.CentroBase.X + .Vertice.X) / 2
                    p.Y = (.CentroBase.Y + .Vertice.Y) / 2
                    p.Z = (.CentroBase.Z + .Vertice.Z) / 2
                End With
            Case TypeOf Obj Is Parallelepipedo
                With CType(Obj, Parallelepipedo)
                    ' Lunghezza runs along X, Larghezza along Y and Altezza along Z.
                    p.X = .Posizione.X + .Lunghezza / 2
                    p.Y = .Posizione.Y + .Larghezza / 2
                    p.Z = .Posizione.Z + .Altezza / 2
                End With
            Case TypeOf Obj Is Poliedro
                With CType(Obj, Poliedro)
                    If .Vertici IsNot Nothing AndAlso .Vertici.Count > 0 Then
                        For k As Integer = 0 To .Vertici.Count - 1
                            p.X += .Vertici(k).X
                            p.Y += .Vertici(k).Y
                            p.Z += .Vertici(k).Z
                        Next
                        p.X /= .Vertici.Count
                        p.Y /= .Vertici.Count
                        p.Z /= .Vertici.Count
                    End If
                End With
            Case TypeOf Obj Is OggettoComposto
                With CType(Obj, OggettoComposto)
                    p.X = .Centro.X
                    p.Y = .Centro.Y
                    p.Z = .Centro.Z
                End With
        End Select

        Return p
    End Function

#End Region

#Region "--- FUNZIONI AREA ---"

    ''' <summary>
    ''' Restituisce l’equazione del piano definito dai punti “pts” nella forma Z = A·X + B·Y + C
    ''' </summary>
    Private Function PianoZ(pts() As Point3D, ByRef a As Single, ByRef b As Single, ByRef c As Single) As Boolean
        ' With fewer than 3 points the result is False and a, b, c are left unchanged.
        If pts Is Nothing OrElse pts.Length < 3 Then Return False
        ' Prendiamo primi 3 punti per definire il piano
        Dim p1 = pts(0)
        Dim p2 = pts(1)
        Dim p3 = pts(2)
        ' Vettori direzione 1->2 e 1->3
        Dim v1X = p2.X - p1.X
        Dim v1Y = p2.Y - p1.Y
        Dim v1Z = p2.Z - p1.Z
        Dim v2X = p3.X - p1.X
        Dim v2Y = p3.Y - p1.Y
        Dim v2Z = p3.Z - p1.Z
        ' Prodotto vettoriale (normale)
        Dim nX = v1Y * v2Z - v1Z * v2Y
        Dim nY = v1Z * v2X - v1X * v2Z
        Dim nZ = v1X * v2Y - v1Y * v2X
        ' Se la componente Z della normale è ~0 => piano verticale (X,Y) => niente Z unica
        If Math.Abs(nZ) < 0.000001 Then
            Return False
        End If
        ' Calcoliamo A,B,C per: Z = A*X + B*Y + C
        ' Equazione piano: nX*(X - p1.X) + nY*(Y - p1.Y) + nZ*(Z - p1.Z) = 0
        ' => Z = p1.Z - ( (nX*(X - p1.X) + nY*(Y - p1.Y)) / nZ )
        ' => Z = C0 - (nX/nZ)*X - (nY/nZ)*Y
        Dim ARes = -nX / nZ
        Dim BRes = -nY / nZ
        Dim CRes = p1.Z + (nX * p1.X + nY * p1.Y) / nZ
        a = ARes
        b = BRes
        c = CRes
        Return True
    End Function


    ''' <summary>
    ''' Calcolo Area su Coordinate Schermo
    ''' </summary>
    Public Function AreaPoligono(punti As IEnumerable(Of PointF)) As Single
        If punti Is Nothing Then Return 0F
        Dim arr = punti.ToArray()
        ' Fewer than 3 points has no area, so 0 is returned.
        If arr.Length < 3 Then Return 0F
        Dim sommatoria As Double = 0F
        For i As Integer = 0 To arr.Length - 1
            ' The index wraps to 0 so the last edge closes the polygon.
            Dim j = (i + 1) Mod arr.Length
            sommatoria += arr(i).X * arr(j).Y - arr(j).X * arr(i).Y
        Next
        ' Shoelace formula; Abs makes the result independent of winding. For example, the square
        ' (0,0), (2,0), (2,2), (0,2) sums to 8, giving area 4.
        Return Math.Abs(sommatoria / 2F)
    End Function


#End Region


#Region " --- FUNZIONI PER DISEGNO TRACCE OGGETTO SU SCHERMO --- "
    ''' <summary>
    ''' Disegna le le tracce degli oggetti compresi in un OggettoComposto dall'utente
    ''' mettendo in evidenza il Centro con un punto rosso e il suo Numero di ID
    ''' </summary>
    Private Sub DisegnaCentroTracce(Obj As OggettoComposto, pt1 As PointF, dc As DrawContext)

        Dim mioFont As Font = dc.CarattereNvertici
        Dim dimFont As Single = mioFont.Size * 2
        Dim raggPunto As Single = 5
        ' Scaling applies only below 100%. At percZoom 50 the font halves and the dot radius
        ' becomes 2.5. At 100% or more the sizes stay fixed.
        If dc.percZoom < 100 Then
            dimFont = dimFont * (dc.percZoom / 100.0)
            raggPunto = raggPunto * (dc.percZoom / 100.0)
        End If
        Dim myIDFont As Font = New Font(mioFont.FontFamily, dimFont, mioFont.Style)

        'Punto Rosso Centro Oggetto
        dc.Output.FillEllipse(Brushes.Red, pt1.X - raggPunto, pt1.Y - raggPunto, 2 * raggPunto, 2 * raggPunto)

        For Each Oggetto In Obj.Figli
            If Oggetto IsNot Nothing Then
                Dim ptOgg = PrimoPuntoFiglio(Oggetto)  ' cerco il primo punto del figlio
                ' Trasformo punto muovendo il sistema locale sul centro dell'Oggetto Composto
                Dim ptTranslate = Ruota3Dlocale(New Point3D(ptOgg.X - Obj.Centro.X, ptOgg.Y - Obj.Centro.Y, ptOgg.Z - Obj.Centro.Z), Obj.Alfa, Obj.Beta, Obj.Gamma)
                Dim pt2 = Proietta(Ruota3Dglobale(New Point3D(Obj.Centro.X + ptTranslate.X, Obj.Centro.Y + ptTranslate.Y, Obj.Centro.Z + ptTranslate.Z), dc), dc)
                dc.Output.DrawLine(Pens.LightSlateGray, pt1, pt2)
                ' controllo se oggetto è un OggettoComposto per disegnarne il suo centro 
                If TypeOf (Oggetto) Is OggettoComposto Then
                    ' Only nested composites get an ID label and a recursive pass. Their projected
                    ' centre becomes pt1 for their own links, so nesting is followed to any depth.
                    Dim ObjComp As OggettoComposto = Oggetto
                    Dim ptCentroFiglio = Proietta(Ruota3Dglobale(ObjComp.Centro, dc), dc)
                    dc.Output.DrawString(ObjComp.ID.ToString, myIDFont, Brushes.Black, ptCentroFiglio.X, ptCentroFiglio.Y)
                    ' ripeto ricorsivamente la routine
                    DisegnaCentroTracce(ObjComp, ptCentroFiglio, dc)
                End If
            End If
        Next
        myIDFont.Dispose()

    End Sub

#End Region


End Module

#Region "---- END MODULE ----"
#End Region
