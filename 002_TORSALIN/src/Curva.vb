''' <summary>
''' Classe per la gestione delle curve nello spazio 3D
''' </summary>
Public Class Curva
    Implements IOggettoDraw

    Private _ID As Integer

    ''' <summary>Identificativo univoco della curva inserita nel workspace.</summary>
    Public Property ID As Integer Implements IOggettoDraw.ID
        Get
            Return _ID
        End Get
        Set(value As Integer)
            _ID = value
        End Set
    End Property

    ''' <summary>Identificativo dell’eventuale oggetto padre; ‑1 se non annidata.</summary>
    Public Property IdOggettoPadre As Integer = -1 Implements IOggettoDraw.IdOggettoPadre

    ''' <summary>Indice relativo di ordinamento tra oggetti aventi lo stesso padre.</summary>
    Public Property ZOrder As Integer = 0 Implements IOggettoDraw.ZOrder

    Private _ColoreLinea As Drawing.Color = DCglobale.ColoreLineaCurve
    ''' <summary>Colore utilizzato per il tratto della curva.</summary>
    Public Property ColoreRifObj As Drawing.Color Implements IOggettoDraw.ColoreRifObj
        Get
            Return _ColoreLinea
        End Get
        Set(value As Drawing.Color)
            _ColoreLinea = value
        End Set
    End Property
    ''' <summary>Colore del tratto: è lo stesso valore di ColoreRifObj.</summary>
    Public Property ColoreLinea As Drawing.Color
        Get
            Return _ColoreLinea
        End Get
        Set(value As Drawing.Color)
            _ColoreLinea = value
        End Set
    End Property

    ''' <summary>Spessore della linea da disegnare.</summary>
    Public Property SpessoreLinea As Single = DCglobale.SpessoreLineaCurve

    ''' <summary>Stile del tratto ("Continua", "Tratteggiata", …).</summary>
    Public Property TipoLinea As String = DCglobale.TipoLineaCurve

    ''' <summary>Nasconde la curva senza cancellarla.</summary>
    Public Property Hide As Boolean = False Implements IOggettoDraw.Hide

    ''' <summary>Modalità di interpolazione delle curve.</summary>
    Public Property TipoCurva As String = "Polilinea"

    ''' <summary>Punto che funge da origine locale per gli spostamenti rigidi.</summary>
    Public Property Ancora As Point3D = New Point3D(0, 0, 0)

    ''' <summary>Espressione numerica per la coordinata X in funzione del parametro s.</summary>
    Public Property ExprX As String = ""

    ''' <summary>Espressione numerica per la coordinata Y in funzione del parametro s.</summary>
    Public Property ExprY As String = ""

    ''' <summary>Espressione numerica per la coordinata Z in funzione del parametro s.</summary>
    Public Property ExprZ As String = ""

    ''' <summary>Valore iniziale del parametro s.</summary>
    Public Property S0 As Double = 0.0

    ''' <summary>Valore finale del parametro s.</summary>
    Public Property S1 As Double = 10.0

    ''' <summary>Passo di campionamento nel dominio della spezzata.</summary>
    Public Property DS As Double = 0.1

    ''' <summary>Stringa serializzata con le configurazioni extra.</summary>
    Public Property Parametri As String = "|EqTipo=Elica1|R=0|H=0|Asse=Z|"

    ''' <summary>
    ''' These three are replaced together and only after all compile. compiledOk guards their
    ''' use in EvalR.
    ''' </summary>
    Private ex, ey, ez As TinyExprS
    Private compiledOk As Boolean = False

    ''' <summary>
    ''' Ultimo messaggio prodotto durante la compilazione delle espressioni,
    ''' oppure <c>Nothing</c> quando l’operazione ha avuto successo.
    ''' </summary>
    Private _LastError As String = Nothing

    ''' <summary>
    ''' Calcola il bounding box 3D della curva a partire dai suoi vertici attuali.
    ''' </summary>
    ''' <returns>Restituisce il riquadro 3D minimo che contiene la curva.</returns>
    Public Function GetBox3D() As Box3D Implements IOggettoDraw.GetBox3D
        Return CalcolaBoxDaVertici(Vertici().ToList())
    End Function

    ''' <summary>
    ''' Ottiene l’eventuale messaggio d’errore relativo all’ultima compilazione delle espressioni della curva.
    ''' </summary>
    Public Property LastError As String
        Get
            Return _LastError
        End Get
        Set(value As String)
            _LastError = value
        End Set
    End Property

    ''' <summary>
    ''' Compila in memoria le tre espressioni <c>ExprX</c>, <c>ExprY</c> e <c>ExprZ</c> per la parametrizzazione della curva.
    ''' </summary>
    ''' <returns>
    ''' <c>True</c> se tutte e tre le espressioni sono valide e pronte per la valutazione;
    ''' <c>False</c> in caso di sintassi non valida oppure in assenza di un’espressione completa.
    ''' </returns>
    ''' <remarks>
    ''' In caso di errore la proprietà <see cref="LastError"/> descrive compattamente tutti i problemi individuati.
    ''' </remarks>
    Public Function Compila() As Boolean
        ' Cleared first, so a successful call leaves Nothing.
        LastError = Nothing

        Dim ok As Boolean
        Dim exx As TinyExprS = Nothing, eyy As TinyExprS = Nothing, ezz As TinyExprS = Nothing
        Dim ErrX As String = Nothing, ErrY As String = Nothing, ErrZ As String = Nothing

        Dim okX As Boolean = TinyExprS.TryExpression(ExprX, exx, ErrX, True)
        Dim okY As Boolean = TinyExprS.TryExpression(ExprY, eyy, ErrY, True)
        Dim okZ As Boolean = TinyExprS.TryExpression(ExprZ, ezz, ErrZ, True)

        ' Condizione completa: solo se tutti i tre finiscono correttamente
        If Not (okX AndAlso okY AndAlso okZ) Then

            ' Messaggio chiaro e compatto
            LastError =
                "Errore nelle espressioni r(s):" & vbCrLf &
                If(Not okX, "• x(s): " & ErrX & vbCrLf, "") &
                If(Not okY, "• y(s): " & ErrY & vbCrLf, "") &
                If(Not okZ, "• z(s): " & ErrZ & vbCrLf, "")

            ' The previous ex, ey and ez stay in place, but with compiledOk False EvalR
            ' retries Compila on every call. If only y fails, the message is the header plus
            ' one "• y(s): " line.
            compiledOk = False
            ok = False
        Else
            ex = exx : ey = eyy : ez = ezz
            compiledOk = True
            ok = True
        End If

        Return ok
    End Function

    Private Function EvalR(ByVal s As Double) As Point3D
        ' Changing ExprX, ExprY or ExprZ after a successful compile does not reset compiledOk,
        ' so the older expressions stay in use until Compila runs again. A failed compile
        ' throws with LastError, which escapes GetBox3D, Vertici and GeneraFacce. CSng narrows
        ' each coordinate to Single.
        If Not compiledOk OrElse ex Is Nothing Then
            If Not Compila() Then
                Throw New Exception(LastError)
            End If
        End If
        Return New Point3D(CSng(ex.Eval(s)), CSng(ey.Eval(s)), CSng(ez.Eval(s)))
    End Function

    ''' <summary>
    ''' Produce la lista di punti che descrivono la curva secondo l’interpolazione impostata,
    ''' senza tener conto di eventuali limiti sulla distanza tra vertici consecutivi.
    ''' </summary>
    ''' <returns>Insieme ordinato di vertici 3D utilizzati per il rendering.</returns>
    Private Function CampionaBase() As List(Of Point3D)

        Dim pts As New List(Of Point3D)

        ' DS ≤ 0, S0 < 0 or S1 ≤ S0 all give an empty list.
        If DS <= 0 Then Return pts
        If S0 < 0 OrElse S1 <= S0 Then Return pts

        ' Punto di riferimento per l’origine globale
        Dim P0 As Point3D = EvalR(0.0)

        ' Parametri correnti
        Dim sStart As Double = S0
        Dim sEnd As Double = S1

        ' Primo punto sempre uguale all’inizio
        Dim Pprev As Point3D = EvalR(sStart)
        ' Every output point is Ancora + r(s) − r(0), so r(0) is pinned to Ancora, not r(S0).
        ' With S0 = 2, the first point is Ancora + r(2) − r(0).
        pts.Add(New Point3D(
    Ancora.X + (Pprev.X - P0.X),
    Ancora.Y + (Pprev.Y - P0.Y),
    Ancora.Z + (Pprev.Z - P0.Z)
))

        ' Gestione del passo “di emissione” e del passo “meccanico” in s
        Dim sOut As Double = sStart + DS          ' prossima emissione (sampling finale)
        Dim s As Double = sStart                 ' parametro corrente lungo r(s)
        Dim Pcur As Point3D = EvalR(s)       ' punto corrente alla posizione s
        ' Larc starts at S0, so S0 and S1 bound the summed chord length, not the parameter s,
        ' which starts at S0 and may pass S1. With S0=0, S1=1, DS=0.25, points follow the
        ' start at lengths 0.25, 0.5, 0.75 and 1.0.
        Dim Larc As Double = sStart           ' lunghezza d’arco accumulata

        ' Passo di integrazione “locale” (adattivo sotto)
        ' Può essere più fine del DS di uscita, ma non cresce oltre DS.
        Dim hBase As Double = Math.Max(DS / 5, 0.0001)   ' base per fase adattiva
        ' hBase is the target chord per substep: DS 0.1 gives 0.02. dsSub carries over between
        ' outer iterations.
        Dim dsSub As Double = 0.01                ' passo iniziale in s
        Dim dsMin As Double = 0.00001
        Dim dsMax As Double = DS

        ' Protezione anti-loop impazzito
        Dim safety As Integer = 0
        ' Reaching the cap ends the list short of S1. A curve whose points never move keeps
        ' Larc fixed, so it runs to the cap and keeps only the first point.
        Dim safetyMax As Integer = 200000

        ' Punto e lunghezza “arrivati” all’ultima emissione parziale
        Dim Pa As Point3D = Pcur
        Dim Pb As Point3D = Pcur
        Dim Sa As Double = Larc
        Dim dSlast As Double = 0.0            ' lunghezza dell’ultimo sotto-passo

        ' ====== FASE 1: integrazione adattiva lungo s con emissione ogni DS in arc-length ======
        While Larc < sEnd AndAlso safety < safetyMax

            safety += 1

            Dim ds_try As Double = dsSub
            Dim Pn As Point3D
            Dim dsArc As Double

            ' Adatta il passo in s in base alla densità reale dei punti in arc length
            While True
                ' Halves the step until the chord is within hBase or the step reaches dsMin.
                ' Each halving costs one EvalR.
                Pn = EvalR(s + ds_try)
                dsArc = Distanza(Pn, Pcur)
                If dsArc > hBase AndAlso ds_try > dsMin Then
                    ds_try *= 0.5
                Else
                    Exit While
                End If
            End While

            ' Halving can drop just below dsMin, and this lifts it back.
            If ds_try < dsMin Then ds_try = dsMin

            ' Aggiorna stato puntuale di "arrivo" di questo sotto-passo
            Pa = Pcur
            Pb = Pn
            Sa = Larc
            dSlast = dsArc

            ' Avanza nel dominio della curva e in arc-length
            s = s + ds_try
            ' Arc length is the sum of chord lengths, not an exact integral.
            Larc += dsArc

            ' Sovracampionamento alle emissioni richieste (sOut, sOut+DS, sOut+2DS, …)
            While sOut <= sEnd AndAlso Larc >= sOut

                ' Fattore in [0,1] tra lo start e start+sotto-passo
                Dim fracSub As Double = If(dsArc > 1e-12, (sOut - Sa) / dsArc, 0.0)
                ' With Sa 0.9, dsArc 0.2 and sOut 1.0, the factor is 0.5, the chord midpoint.
                ' A near-zero chord yields Pa.
                If fracSub < 0.0 Then fracSub = 0.0
                If fracSub > 1.0 Then fracSub = 1.0

                Dim Pout As Point3D = Lerp(Pa, Pb, CSng(fracSub))

                ' Porta figura al centro dell’origine
                pts.Add(New Point3D(
            Ancora.X + (Pout.X - P0.X),
            Ancora.Y + (Pout.Y - P0.Y),
            Ancora.Z + (Pout.Z - P0.Z)
        ))

                ' One long substep can hold several emissions, so this loop may add more than
                ' one point.
                sOut += DS
            End While

            ' Adatta il sotto-passo per favorire punti ben distribuiti in arc-length
            If dsArc < hBase * 0.5 AndAlso dsSub < dsMax Then
                ' Growth is checked before multiplying, so dsSub can pass dsMax by one factor:
                ' 0.08 becomes 0.12 with DS 0.1.
                dsSub *= 1.5
            ElseIf dsArc > hBase * 1.5 Then
                dsSub *= 0.75
            End If

            Pcur = Pn
        End While

        ' ====== EMISSIONE FINALE A s = S1 SE NON GIÀ ESEGUITO ======
        ' Caso normale: curva che termina prima o almeno sul bordo dell’ultimo sotto-passo
        If dSlast > 1e-12 Then

            ' Fattore di interpolazione che ti porta esattamente a sEnd
            Dim fracFin As Double = (sEnd - Sa) / dSlast
            ' With Sa 0.9, dSlast 0.2 and S1 1.0, the factor is 0.5. Clamping keeps the end on
            ' the last chord even when the cap stopped the loop early.
            If fracFin < 0.0 Then fracFin = 0.0
            If fracFin > 1.0 Then fracFin = 1.0

            Dim PoutF As Point3D = Lerp(Pa, Pb, CSng(fracFin))

            Dim PoutFin As New Point3D(
        Ancora.X + (PoutF.X - P0.X),
        Ancora.Y + (PoutF.Y - P0.Y),
        Ancora.Z + (PoutF.Z - P0.Z)
    )

            ' Skipped when the last emission already lies on S1 within 1e-6, which avoids a
            ' duplicate endpoint.
            If pts.Count = 0 OrElse Distanza(pts(pts.Count - 1), PoutFin) > 0.000001F Then
                pts.Add(PoutFin)
            End If

        End If

        Return pts
    End Function

    ''' <summary>
    ''' Interpola lineare tra due punti 3D dato un parametro t ∈ [0,1].
    ''' </summary>
    ''' <param name="a">Estremo iniziale.</param>
    ''' <param name="b">Estremo finale.</param>
    ''' <param name="t">Parametro di interpolazione; viene limitato a [0,1] se clamp01 è attivo.</param>
    ''' <param name="clamp01">Se True, t viene costretto nell’intervallo [0,1].</param>
    ''' <returns>Punto risultato.</returns>
    Private Function Lerp(a As Point3D, b As Point3D, t As Single, Optional clamp01 As Boolean = True) As Point3D
        ' t is Single, and the result relies on Point3D's +, - and scalar * operators.
        If clamp01 Then
            If t < 0 Then t = 0
            If t > 1 Then t = 1
        End If
        Return a + t * (b - a)
    End Function

    ''' <summary>
    ''' Genera il set di punti da utilizzare per il disegno, applicando l’eventuale smussatura
    ''' in base alla tipologia di curva impostata (bezier, catmull, spline o polilinea pura).
    ''' </summary>
    ''' <returns>Elenco di vertici pronto per GeneraFacce.</returns>
    Private Function CampionaPerDisegno() As List(Of Point3D)

        Dim polyBase As List(Of Point3D) = CampionaBase()

        ' Se il numero di punti è ≤ 2 (o addirittura vuoto),
        ' è già semplice polilinea: non serve campionare.
        If polyBase.Count <= 2 Then
            ' Smoothing therefore only ever receives three or more points.
            Return polyBase
        End If

        Dim poliPass As List(Of Point3D)
        ' Nothing counts as "Polilinea". Trimming and lower-casing let " Bezier " match
        ' "bezier".
        Dim curvaText As String = If(TipoCurva, "Polilinea").Trim().ToLowerInvariant()

        Select Case curvaText
            Case "polilinea"
                ' qui restituisci la polilinea originale
                poliPass = polyBase

            Case "bezier"
                ' qui passi dalla polilinea originale a quella ricampionata con Bezier
                poliPass = SampleBezierPassante(polyBase, CSng(Math.Max(Me.DS / 2.0, 1.0)))

            Case "catmull"
                ' qui passi dalla polilinea originale a quella ricampionata con CatmullRom
                poliPass = SampleCatmullPassante(polyBase, CSng(Math.Max(Me.DS / 2.0, 1.0)))

            Case "spline"
                ' qui passi dalla polilinea originale a quella ricampionata con spline di terzo grado
                poliPass = SampleBSplineClamped(polyBase, CSng(Math.Max(Me.DS / 2.0, 1.0)))

            ' Unrecognised names draw the unsmoothed polyline.
            Case Else
                ' fallback prudente: torna alla polilinea base
                poliPass = polyBase

        End Select

        Return poliPass

    End Function

    ''' <summary>
    ''' Restituisce il set di vertici utilizzati per il disegno o per il calcolo della bounding box.
    ''' </summary>
    ''' <returns>Elenco di punti 3D ottenuto dalle equazioni correnti.</returns>
    Public Function Vertici() As List(Of Point3D)

        ' Punti "puri" della curva (sempre gli estremi sono inclusi)
        Dim polyBase As IList(Of Point3D) = CampionaBase()

        ' GetBox3D uses these points, which are resampled from CampionaBase, not the smoothed
        ' points drawn by GeneraFacce.
        Dim out As New List(Of Point3D)

        If polyBase Is Nothing OrElse polyBase.Count = 0 Then
            Return out
        End If

        If polyBase.Count = 1 Then
            out.Add(polyBase(0))
            Return out
        End If

        ' --- Passo "di sorgente" lungo la curva, in arc-length ---
        Dim hSorg As Double = Math.Max(0.0001, DS)

        ' Output points are spaced hSorg apart in length along the polyline, starting from its
        ' first point.
        Dim Pprev As Point3D = polyBase(0)
        Dim Sprev As Double = 0.0
        Dim Sout As Double = hSorg

        ' Includiamo sempre l’estremo iniziale
        out.Add(Pprev)

        ' Scorriamo la polilinea base, emettendo punti su una griglia uniforme in arc-length
        Dim i As Integer = 1
        While i < polyBase.Count
            Dim Pcur As Point3D = polyBase(i)
            Dim dARc As Double = Distanza(Pprev, Pcur)

            ' Segmenti praticamente degeneri li attraversiamo direttamente
            If dARc <= 0.000000000001 Then
                ' A near-zero segment is stepped over, which also keeps t below from dividing
                ' by zero.
                Pprev = Pcur
                i += 1
                Continue While
            End If

            ' Se la prossima posizione di campionamento cade in questo segmento
            If Sprev + dARc >= Sout Then
                ' i is not advanced here, so a long segment emits several points. A segment of
                ' 0.35 from Sprev 0 with hSorg 0.1 yields points at 0.1, 0.2 and 0.3, and its
                ' last 0.05 carries into Sprev.
                Dim t As Double = (Sout - Sprev) / dARc
                Dim Pu As Point3D = Lerp(Pprev, Pcur, CSng(t))

                ' Lungo il segmento: inseriamo punti sorgenti equidistanziati di hSorg
                out.Add(Pu)

                ' Avanziamo e aggiorniamo il "nuovo" Pprev sul punto appena sorgente
                Pprev = Pu
                Sprev = Sout
                Sout += hSorg

            Else
                ' Il segmento attuale non contiene la prossima posizione di campionamento
                Sprev += dARc
                Pprev = Pcur
                i += 1
            End If
        End While

        ' Assicuriamoci di aggiungere l’estremo finale, anche se non cade esattamente sulla griglia
        Dim Pfinal As Point3D = polyBase(polyBase.Count - 1)
        ' The last base point is added unless the grid already landed on it within 1e-6.
        If out.Count = 0 OrElse Distanza(out(out.Count - 1), Pfinal) > 0.000001 Then
            out.Add(Pfinal)
        End If

        Return out

    End Function

    ''' <summary>
    ''' Prepara la faccia 3D (cioè la polilinea dei vertici collegati) pronta per il rendering
    ''' in base alle impostazioni di colore, spessore e stile della linea.
    ''' </summary>
    ''' <returns>Elenco con un’unica faccia che rappresenta la curva, oppure vuoto se non ci sono punti.</returns>
    Public Function GeneraFacce(Optional ByVal np As Integer = -1) As List(Of Faccia3D) Implements IOggettoDraw.GeneraFacce
        ' Drawing uses the smoothed points, while the bounding box uses Vertici.
        Dim pts() As Point3D = CampionaPerDisegno().ToArray()

        ' Serve almeno un punto (no elementi a 0)
        If pts.Length = 0 Then
            Return New List(Of Faccia3D)()
        End If

        ' The fill is transparent and the polyline is drawn through the border settings only.
        ' A single point still produces one face.
        Dim fp As New Faccia3D() With {
            .Punti3D = pts,
            .Punti2D = Nothing,
            .Colore = Drawing.Color.Transparent,
            .ColBordo = ColoreRifObj,
            .Spessore = SpessoreLinea,
            .TipoTratteggio = TipoLinea,
            .Visibile = Not Me.Hide,
            .mostraNascoste = True,
            .disBordo = True,
            .Campitura = "Trasparente",
            .OggettoOrigine = Me,
            .IdOggetto = Me.ID
        }

        Return New List(Of Faccia3D)() From {fp}
    End Function

    ''' <summary>
    ''' Trasla la curva restando nello stesso spazio locale, modificando solo l’origine
    ''' indicata da <see cref="Ancora"/>.
    ''' </summary>
    ''' <param name="dx">Spostamento lungo X.</param>
    ''' <param name="dy">Spostamento lungo Y.</param>
    ''' <param name="dz">Spostamento lungo Z.</param>
    Public Sub Trasla(dx As Single, dy As Single, dz As Single) Implements IOggettoDraw.Trasla
        ' Points are Ancora + r(s) − r(0), so moving Ancora shifts the whole curve without
        ' re-evaluating the expressions.
        Me.Ancora = New Point3D(Me.Ancora.X + dx, Me.Ancora.Y + dy, Me.Ancora.Z + dz)
    End Sub

    ''' <summary>
    ''' Crea una copia della curva traslata in 3D senza ruotare (sposta solo l’origine di riferimento).
    ''' </summary>
    ''' <param name="dx">Traslazione lungo X.</param>
    ''' <param name="dy">Traslazione lungo Y.</param>
    ''' <param name="dz">Traslazione lungo Z.</param>
    ''' <param name="ouNames">Elenco dei nomi degli Oggetti Utente occupati.</param>
    ''' <param name="ocNames">Elenco dei nomi delle Costanti occupati.</param>
    ''' <returns>Nuovo oggetto <see cref="Curva"/> con le stesse impostazioni di disegno e l’ancora traslata.</returns>
    Public Function CopiaTraslata(dx As Single, dy As Single, dz As Single, ouNames As HashSet(Of String), ocNames As HashSet(Of String)) As IOggettoDraw Implements IOggettoDraw.CopiaTraslata
        ' Duplicazione e traslazione senza rotazioni aggiuntive
        Dim copia As New Curva() With {
            .ColoreRifObj = Me.ColoreRifObj,
            .SpessoreLinea = Me.SpessoreLinea,
            .TipoLinea = Me.TipoLinea,
            .Hide = Me.Hide,
            .TipoCurva = Me.TipoCurva,
            .ExprX = Me.ExprX,
            .ExprY = Me.ExprY,
            .ExprZ = Me.ExprZ,
            .S0 = Me.S0,
            .S1 = Me.S1,
            .DS = Me.DS,
            .Parametri = Me.Parametri,
            .Ancora = New Point3D(Me.Ancora.X + dx, Me.Ancora.Y + dy, Me.Ancora.Z + dz),
            .IdOggettoPadre = Me.IdOggettoPadre,
            .ZOrder = Me.ZOrder
        }
        ' The copy starts uncompiled and compiles on its first evaluation. ID is not carried
        ' over, so it keeps its default.
        Return copia
    End Function

End Class
