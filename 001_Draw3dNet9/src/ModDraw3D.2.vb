' Turns a left click on the drawing canvas, or a point typed at the keyboard, into a 3D world
' point and feeds it to the active drawing command. The mouse position is first adjusted by object
' snap, ortho locking or the grid, then unprojected onto the plane at height Zrif. The resulting
' point drives a state machine chosen by ComandoDisegno.Descr, with the shared counter clickSin
' telling which step of that command the click fills. Commands gather points across calls in
' ComandoDisegno.Punto1..Punto3 and the shared selection set OggettiSelezionati, and hand over to
' EseguiComando once they have enough input.
Imports TORSALIN

Partial Module ModDraw3D


    ''' <summary>
    ''' X and Y are canvas coordinates when the mouse is used, but world X and Y when ValDaTastiera
    ''' is True, because that path builds the point straight from them. DC supplies the cursor, the
    ''' ortho, grid and drag flags and the projection used to convert between screen and world.
    ''' </summary>
    Public Sub MouseClickSX(X As Single, Y As Single, pic As PictureBox, TxtZoom As Object, DC As DrawContext, Optional Zrif As Single? = Nothing, Optional ValDaTastiera As Boolean = False)
        Dim Xf, Yf As Single ' punto finale di intervento

        ' Xf and Yf start as the raw input; the ortho block below may replace one of them with the
        ' reference point's screen coordinate.
        Xf = X : Yf = Y

        ' The keyboard path reads Zrif.Value, so defaulting it here keeps that call from failing
        ' when no height was passed.
        If Zrif Is Nothing Then Zrif = DC.zGrid ' nel caso dell'origine del sistema di coordinate attuale va utilizzata la quota z zGrid, Non la quota z dell'OGS Globale

        ' Every branch below overwrites Pf, so the origin only matters if an exception is thrown
        ' before it is assigned.
        Dim Pf As Point3D = New Point3D(0, 0, 0) ' dichiarato per fissarlo a zero, senza dar fastidio a un possibile valore dell'oggetto globale

        Try
            If ValDaTastiera = False Then
                'INSERIMENTO CON IL MOUSE----------

                If ModOsnap.osnapAttivo AndAlso ModOsnap.UltimoSnap.Ok AndAlso ReferenceEquals(DC, DCglobale) = True Then
                    ' Object snap is honoured only for the global drawing context. The cursor
                    ' jumps to the snapped screen point and the raw X, Y are ignored.
                    DC.posCursore = ModOsnap.UltimoSnap.Punto2D
                    If ModOsnap.UltimoSnap.Punto3D IsNot Nothing Then
                        ' When the snap carries a real 3D point, its height is kept as it is
                        ' instead of being forced to Zrif, so clicks on objects above or below the
                        ' grid land exactly on them.
                        Pf = New Point3D(ModOsnap.UltimoSnap.Punto3D.X, ModOsnap.UltimoSnap.Punto3D.Y, ModOsnap.UltimoSnap.Punto3D.Z)  ' Questa è la X, Y e Z reale del punto selezionato
                    Else
                        ' The snap gave only a screen location, so the world point is recovered by
                        ' unprojecting it onto the plane at height Zrif.
                        Pf = InvertiCoordinate(DC.posCursore.X, DC.posCursore.Y, Zrif)  ' estrapolo dalla posCursore corrente utilizzando un Zrif
                    End If

                Else
                    ' Only drawing, import, second-phase and distance commands, or point entry
                    ' through CardCmd, get ortho and grid corrections. Selection-only commands use
                    ' the raw cursor so that window corners stay where the user clicked.
                    If ComandoDisegno.Descr.StartsWith("Disegna") OrElse ComandoDisegno.Descr.StartsWith("Importa") OrElse ComandoDisegno.Descr.Contains("2Fase") OrElse ComandoDisegno.Descr = "Distanza/Angolo" OrElse SetPointCardCmd <> "" Then

                        ' tratto solo i comandi di disegno (da quando clicco col sx la prima volta)
                        ' il ortho altera la posizione finale di disegno 
                        If DC.Ortho AndAlso Not DC.isDragging AndAlso clickSin > 0 Then

                            ' Calcolo il punto di riferimento per il comando corrente (p1)
                            Dim p1ruotato = Proietta(Ruota3Dglobale(ComandoDisegno.Punto1, DC), DC)
                            ' Determina quale asse è più vicino e lo privilegia
                            Dim deltaX As Single = Math.Abs(X - p1ruotato.X)
                            ' Both deltas are measured in screen space against the projected first
                            ' point, so locking follows what the user sees and not the world axes.
                            Dim deltaY As Single = Math.Abs(Y - p1ruotato.Y)
                            'se deltaX > deltaY, allora il mouse si è spostato maggiormente in orizzontale, quindi blocchiamo Y
                            'altrimenti blocchiamo X
                            If deltaX >= deltaY Then
                                Yf = p1ruotato.Y
                            Else
                                Xf = p1ruotato.X
                            End If
                        End If
                        'aggiusto eventualmente x griglia
                        If DC.MuoviOnGrid AndAlso Not DC.isDragging Then
                            ' Grid snapping is applied after ortho, so a locked coordinate can
                            ' still be moved to the nearest grid node.
                            DC.posCursore = SnapToGrid(Xf, Yf)
                        Else
                            DC.posCursore = New PointF(Xf, Yf)
                        End If
                    Else
                        ' altrimenti, il posCursore viene ripreso così com'è:
                        DC.posCursore = New PointF(Xf, Yf)
                    End If
                    'estraggo le coordinate x globali
                    Pf = InvertiCoordinate(DC.posCursore.X, DC.posCursore.Y, Zrif)
                End If
            Else
                'INSERIMENTO DA TASTIERA----------
                Pf = New Point3D(Xf, Yf, Zrif.Value)
                ' The cursor is placed on the projection of the typed point, so previews drawn
                ' from posCursore follow keyboard input as well.
                DC.posCursore = Proietta(Ruota3Dglobale(Pf, DC), DC)
            End If

            ' ora x il click sx che esegue il comando
            ' ************************************************************** GESTIONE DEL COMANDO CORRENTE ************************************************************************************
            Select Case ComandoDisegno.Descr
                ' With no active command (or only a highlight), the click starts a pan. CInt
                ' rounds to the nearest integer with halves going to even, so 10.5 is stored as 10.
                Case "", "Evidenzia"
                    'Pan orizzontale e verticale
                    DC.isDragging = True
                    ' The rounded position is the pan anchor that later mouse moves are measured
                    ' against.
                    DC.lastMousePos.X = CInt(Xf)
                    DC.lastMousePos.Y = CInt(Yf)
                ' First click: both corners get the same point, so the zoom rectangle starts with
                ' zero size. Second click: the opposite corner is set and the zoom runs. clickSin
                ' is not reset in this method.
                Case "Zoom Area", "Zoom Tutto"
                    If clickSin = 0 Then
                        ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        clickSin = 1
                        ScriviComandoStorico("Primo Punto:   " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                    ElseIf clickSin = 1 Then
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        EseguiComando(ValDaTastiera)
                    End If
                ' The first click seeds both points. Every later click updates Punto2, increments
                ' clickSin and executes again, so multi-segment commands such as polylines run
                ' once per extra click. Punto1 is not changed in this method.
                Case "Disegna Linea", "Disegna Polilinea", "Disegna Superficie", "Disegna Cerchio", "Disegna Cubo", "Disegna Sfera", "Disegna Cilindro", "Disegna Piramide", "Disegna Cono", "Disegna Parallelepipedo", "Distanza/Angolo", "Disegna Quota"
                    If clickSin = 0 Then
                        ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        clickSin = 1
                        ScriviComando()
                    ElseIf clickSin >= 1 Then
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        clickSin = clickSin + 1
                        EseguiComando(ValDaTastiera)
                    End If
                ' Only the first click is handled here. Clicks with clickSin already at 1 or more
                ' do nothing in this method.
                Case "Disegna Curva", "Disegna Testo", "Disegna Immagine"
                    If clickSin = 0 Then
                        ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        clickSin = 1
                        ScriviComando()
                    End If
                ' Three clicks: start, second point, end. All three points are seeded on the first
                ' click so any preview always has valid coordinates.
                Case "Disegna Arco"
                    If clickSin = 0 Then
                        ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ComandoDisegno.Punto3 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        clickSin = 1  ' x passare al punto successivo
                        ScriviComando()
                    ElseIf clickSin = 1 Then
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        clickSin = clickSin + 1  ' x passare al punto successivo
                        ScriviComando()
                    ElseIf clickSin = 2 Then
                        ComandoDisegno.Punto3 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        EseguiComando(ValDaTastiera)
                    End If
                Case "Sposta", "Copia", "Estrudi"
                    ' Point entry through CardCmd only applies while its second tab is shown.
                    ' Otherwise the click falls back to window selection.
                    If SetPointCardCmd <> "" AndAlso CardCmd.TabControl1.SelectedIndex = 1 Then ' 5. Utilizzo CardCmd.SetPoint per Comandi Multi-Punto
                        CardCmd.SetPoint(CSng(Pf.X), CSng(Pf.Y), CSng(Pf.Z), True)
                        ' 6. Gestione specifica per SPOSTA (SetPointCardCmd = "3")
                        If SetPointCardCmd = "3" Then
                            CardCmd.ApplicaComando() 'chiudo CardCmd e libero MouseClickSX
                            MouseSposta(X, Y, pic, DC, False)
                        End If
                    Else
                        ' Window selection: click 0 stores one corner and click 1 closes the
                        ' rectangle and resets clickSin to 0, so the user can keep adding windows
                        ' to the same selection.
                        Select Case clickSin

                            Case 0
                                ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                                ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                                clickSin = 1
                                ScriviComandoStorico("Primo Punto:   " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                                FrmDraw.LblComando.Text = "Secondo Punto:"
                                FrmDraw.TxtComando.Text = ""
                            Case 1
                                Dim OggettiSelezionatiInter As New List(Of IOggettoDraw)
                                clickSin = 0
                                ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                                OggettiSelezionatiInter = SelectInters(ComandoDisegno.Punto1, ComandoDisegno.Punto2, DC, False)
                                ' se sono in modalità estrudi per prima cosa scarto quelli non "linee" (linee comprese, ma solo perchè si possono trasformare in tubi)
                                If ComandoDisegno.Descr = "Estrudi" Then
                                    ' Extrusion keeps only lines, polylines, surfaces, curves,
                                    ' circles and arcs from the new hits; objects already selected
                                    ' are not filtered.
                                    OggettiSelezionatiInter.RemoveAll(Function(s) Not (TypeOf s Is Linea Or TypeOf s Is Polilinea Or TypeOf s Is Superficie Or
                                                                                       TypeOf s Is Curva Or TypeOf s Is Cerchio Or TypeOf s Is Arco))
                                End If
                                ' With Shift held, the hits are removed from the selection;
                                ' otherwise they are added. ExceptWith and UnionWith are set
                                ' operations, so selecting an object twice never duplicates it.
                                If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                                    OggettiSelezionati.ExceptWith(OggettiSelezionatiInter) ' Shift premuto
                                Else
                                    OggettiSelezionati.UnionWith(OggettiSelezionatiInter)
                                End If

                                ScriviComandoStorico("Secondo Punto: " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                                If OggettiSelezionati.Count = 0 Then
                                    Beep()
                                Else
                                    ScriviComandoStorico(Space(15) & "<" & CStr(OggettiSelezionati.Count) & "> Oggetti Selezionati" & vbCrLf)
                                    ScriviComandoStorico(Space(15) & "→ Selezionare altri Oggetti oppure <Invio>,<ClickDX>conferma <Esc>annulla" & vbCr)
                                    FrmDraw.LblComando.Text = "Primo Punto:"
                                    FrmDraw.TxtComando.Text = ""
                                End If

                                ' The card's summary is updated on every window, whether the card
                                ' is visible or not.
                                CardCmd.RichTextBox1.Text = "<" & CStr(OggettiSelezionati.Count) & "> Oggetti Selezionati" & vbCrLf
                                If CardCmd.Visible Then
                                    'sono in modalità schermata abbreviata del da tastiera e rappresento gli oggetti selezionati invece del comando precedente.
                                    ComandoDisegno.Punto1 = New Point3D(0, 0, 0)
                                    ComandoDisegno.Punto2 = New Point3D(0, 0, 0)
                                    CardCmd.MostraAnteprima()
                                Else
                                    refreshDraw()
                                End If

                        End Select
                    End If
                ' Pasting needs one click: it sets the insertion point and executes immediately.
                Case "Incolla Dagli Appunti"

                    ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                    EseguiComando(False)
                    refreshDraw()
                ' These commands first collect objects with the same two-click window selection.
                ' The action itself runs later, on Enter or right-click.
                Case "Disegna Poliedro", "Cancella", "Ruota", "Specchio", "Stira", "Scala", "Estendi", "Taglia", "Proprietà", "Esplodi", "Copia Negli Appunti", "Porta Avanti", "Porta Indietro", "Porta in Primo Piano", "Porta in Secondo Piano", "Porta a Piano 0", "Nascondi", "Mostra Intersezioni"
                    Select Case clickSin

                        Case 0
                            clickSin = 1
                            ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                            ScriviComandoStorico("Primo Punto:   " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                            FrmDraw.LblComando.Text = "Secondo Punto:"
                            FrmDraw.TxtComando.Text = ""
                        Case 1

                            Dim OggettiSelezionatiInter As New List(Of IOggettoDraw)
                            clickSin = 0
                            ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)

                            ScriviComandoStorico("Secondo Punto: " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                            OggettiSelezionatiInter = SelectInters(ComandoDisegno.Punto1, ComandoDisegno.Punto2, DC, False)

                            If ComandoDisegno.Descr = "Disegna Poliedro" Then

                                'scarto quelli non "Superfici" 
                                OggettiSelezionati.RemoveWhere(Function(s) Not (TypeOf s Is Superficie))

                                OggettiSelezionatiInter = OggettiSelezionatiInter.OfType(Of Superficie)().Cast(Of IOggettoDraw)().ToList() 'per prefiltrare sulle superfici e non sulle polilinee

                            End If
                            If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                                OggettiSelezionati.ExceptWith(OggettiSelezionatiInter) ' Shift premuto
                            Else
                                OggettiSelezionati.UnionWith(OggettiSelezionatiInter)
                            End If

                            If ComandoDisegno.Descr = "Disegna Poliedro" Then
                                ScriviComandoStorico(Space(15) & "<" & CStr(OggettiSelezionati.Count) & "> Superfici Selezionate" & vbCr)
                            Else
                                Dim msg As String = ""
                                If ComandoDisegno.Descr = "Estendi" OrElse ComandoDisegno.Descr = "Taglia" Then
                                    msg = "<" & CStr(OggettiSelezionati.Count) & "> Oggetti Target Selezionati"
                                Else
                                    msg = "<" & CStr(OggettiSelezionati.Count) & "> Oggetti Selezionati"
                                End If

                                'Riga storico
                                For kk As Integer = 0 To OggettiSelezionati.Count - 1
                                    If kk = 0 Then msg = msg & " ("
                                    msg = msg & OggettiSelezionati(kk).GetType.Name & "#" & OggettiSelezionati(kk).ID

                                    If kk < OggettiSelezionati.Count - 1 Then msg = msg & "; "
                                    If kk = OggettiSelezionati.Count - 1 Then msg = msg & ")"
                                    If kk > 5 AndAlso kk < OggettiSelezionati.Count - 1 Then msg = msg & "...)" : Exit For
                                Next

                                ScriviComandoStorico(Space(15) & msg & vbCr)
                            End If

                            ' An empty selection beeps. The prompt depends on the command, and
                            ' intersections offer only cancel, not confirm.
                            If OggettiSelezionati.Count = 0 Then
                                Beep()
                            ElseIf ComandoDisegno.Descr = "Disegna Poliedro" Then
                                ScriviComandoStorico(Space(15) & "→ Selezionare altre Superfici oppure <Invio>,<ClickDX>conferma <Esc>annulla" & vbCr)
                            ElseIf ComandoDisegno.Descr = "Mostra Intersezioni" Then
                                ScriviComandoStorico(Space(15) & "→ Selezionare altri Oggetti oppure <ClickDX>,<Esc> annulla" & vbCr)
                            Else
                                ScriviComandoStorico(Space(15) & "→ Selezionare altri Oggetti oppure <Invio>,<ClickDX>conferma <Esc>annulla" & vbCr)
                            End If

                            ' Stretch also picks the vertices inside the same rectangle, which are
                            ' needed to know which points will move.
                            If ComandoDisegno.Descr = "Stira" Then SelezionaVertici(ComandoDisegno.Punto1, ComandoDisegno.Punto2, DC, False)

                            ' Intersections are computed after every window, and clickSin is set
                            ' to 0 again so the next click starts a new window.
                            If ComandoDisegno.Descr = "Mostra Intersezioni" Then
                                'dopo la seconda selezione determino le intersezioni
                                DeterminaIntersezioni(OggettiSelezionati.ToList())
                                clickSin = 0
                            End If

                            FrmDraw.LblComando.Text = "Primo Punto:"
                            refreshDraw()
                    End Select

                ' Second phase of extend and trim: two clicks bound the pick, but the objects
                ' acted on come from ObjPreview, which must already be filled and active. clickSin
                ' returns to 0 whatever the outcome, so picking can repeat.
                Case "Estendi2Fase", "Taglia2Fase"
                    Select Case clickSin

                        Case 0
                            clickSin = 1
                            ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)

                            ScriviComandoStorico("Primo Punto:   " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                            FrmDraw.LblComando.Text = "Secondo Punto:"
                            FrmDraw.TxtComando.Text = ""

                        Case 1
                            ScriviComandoStorico("Secondo Punto: " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                            If ObjPreviewAttivo AndAlso ObjPreview.Count > 0 Then
                                If ComandoDisegno.Descr = "Estendi2Fase" Then
                                    ' 1. Eseguo il comando AL MOMENTO del secondo click
                                    ApplicaEstendiDaPreview()
                                    ScriviComandoStorico(Space(15) & "→ Comando Eseguito" & vbCr)
                                    ScriviComandoStorico(Space(15) & "→ Selezionare Altri Oggetti da Estendere oppure <Invio>,<Esc>annulla" & vbCr)

                                End If
                                If ComandoDisegno.Descr = "Taglia2Fase" Then
                                    Dim msg As String = ""
                                    ' The message is filled by the trim routine. When it is not
                                    ' empty, a modal dialog is shown before the redraw.
                                    ApplicaTagliaDaPreview(msg, DC)
                                    If msg <> "" Then
                                        FrmMsg.Label1.Text = "Comando Taglia"
                                        FrmMsg.Label2.Text = msg
                                        FrmMsg.Label3.Text = ""
                                        FrmMsg.PictureBox2.BackgroundImage = My.Resources.Taglia
                                        FrmMsg.CheckBox1.Visible = False
                                        FrmMsg.Button1.Visible = False
                                        FrmMsg.Button2.Text = "OK"
                                        FrmMsg.ShowDialog()
                                    End If
                                    refreshDraw()
                                    ScriviComandoStorico(Space(15) & "→ Comando Eseguito" & vbCr)
                                    ScriviComandoStorico(Space(15) & "→ Selezionare Altri Oggetti da Tagliare oppure <Invio>,<Esc>annulla" & vbCr)
                                End If
                            Else
                                ' The preview is inactive or empty, so nothing is applied and the
                                ' logged count reports ObjPreview's size.
                                Beep()
                                ScriviComandoStorico(Space(15) & "<" & CStr(ObjPreview.Count) & "> Oggetti Selezionati" & vbCr)
                            End If
                            clickSin = 0
                            FrmDraw.LblComando.Text = "Primo Punto:"
                            refreshDraw()
                    End Select
                ' Click 0 sets the base point Punto1. Clicks 1 and 2 define a selection window
                ' with Punto2 and Punto3. After the window is closed, clickSin goes back to 1, so
                ' further windows reuse the same base point.
                Case "Disegna OggettoComposto"
                    If clickSin = 0 Then
                        ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ComandoDisegno.Punto3 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        clickSin = 1  ' x passare al punto successivo
                        ScriviComando()
                    ElseIf clickSin = 1 Then
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        clickSin = clickSin + 1  ' x passare al punto successivo
                        ScriviComando()
                    ElseIf clickSin = 2 Then
                        Dim OggettiSelezionatiInter As New List(Of IOggettoDraw)
                        clickSin = 1
                        ComandoDisegno.Punto3 = New Point3D(Pf.X, Pf.Y, Pf.Z)

                        ScriviComandoStorico("Secondo Punto: " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                        OggettiSelezionatiInter = SelectInters(ComandoDisegno.Punto2, ComandoDisegno.Punto3, DC, False)

                        If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then
                            OggettiSelezionati.ExceptWith(OggettiSelezionatiInter) ' Shift premuto
                        Else
                            OggettiSelezionati.UnionWith(OggettiSelezionatiInter)
                        End If

                        ScriviComandoStorico(Space(15) & "<" & CStr(OggettiSelezionati.Count) & "> Oggetti Selezionati" & vbCr)

                        If OggettiSelezionati.Count = 0 Then
                            Beep()
                        Else
                            ScriviComandoStorico(Space(15) & "→ Selezionare altri Oggetti oppure <Invio>,<ClickDX>conferma <Esc>annulla" & vbCr)
                        End If
                        FrmDraw.LblComando.Text = "Primo Punto:"
                        refreshDraw()

                    End If
                ' One click sets the insertion point and imports. The command is then cleared, so
                ' later clicks fall into the pan case.
                Case "Importa OggettoComposto"

                    ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)

                    ImportOC()
                    ComandoDisegno.Descr = ""
                    FrmDraw.LblComando.Text = "Comando:"
                    FrmDraw.TxtComando.Text = ""
                ' Click 0 fixes the base point and seeds Punto2 with it. Click 1 gives the second
                ' point, and the prompt differs for scale.
                Case "Specchio2Fase", "Stira2Fase", "Scala2Fase"

                    If clickSin = 0 Then '1° click -> 1° Punto
                        clickSin = 1
                        ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                        ScriviComandoStorico(Space(15) & "Punto Base:    " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)

                        If ComandoDisegno.Descr = "Scala2Fase" Then
                            FrmDraw.LblComando.Text = "Rapporto Scala:"
                            ScriviComandoStorico(Space(15) & "→ Specificare Rapporto Scala <Esc>annulla" & vbCr)
                        Else
                            FrmDraw.LblComando.Text = "Punto Finale:"
                            ScriviComandoStorico(Space(15) & "→ Specificare Punto Finale <Esc>annulla" & vbCr)
                        End If

                        FrmDraw.TxtComando.Text = ""

                    ElseIf clickSin = 1 Then 'Secondo punto

                        ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)

                        If ComandoDisegno.Descr = "Scala2Fase" Then
                            ' For scale, the ratio is the Distanza between the two points. It is
                            ' also written into TxtComando, so the check at the end of this method
                            ' skips MouseSposta.
                            ScriviComandoStorico(Space(15) & "Rapporto Scala:" & Format(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2), "0.00") & vbCr)
                            FrmDraw.TxtComando.Text = Format(Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2), "0.00")
                        Else
                            ScriviComandoStorico(Space(15) & "Punto Finale:  " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                        End If

                        ' Mirror does not execute yet: it moves to step 2 and waits for the S/N
                        ' answer. The default "N" is preselected so that typing replaces it.
                        If ComandoDisegno.Descr = "Specchio2Fase" Then
                            clickSin = 2
                            ScriviComandoStorico(Space(15) & "→ Rimuovere Oggetti Originari <S/N> ? <Esc>annulla" & vbCr)
                            FrmDraw.LblComando.Text = "Rimuovere Oggetti Originari <S/N> ? "
                            FrmDraw.TxtComando.Text = "N"
                            FrmDraw.TxtComando.SelectAll()
                        Else
                            EseguiComando(ValDaTastiera)
                        End If
                    End If
                    refreshDraw()
                ' Click 0 sets the rotation centre and click 1 sets the angle, and clickSin
                ' returns to 0 before executing.
                Case "Ruota2Fase"
                    Select Case clickSin
                        Case 0
                            clickSin = 1
                            ComandoDisegno.Punto1 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                            ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                            ScriviComandoStorico(Space(15) & "Punto Base:    " & Format(Pf.X, "0.00") & ";" & Format(Pf.Y, "0.00") & ";" & Format(Pf.Z, "0.00") & vbCr)
                            FrmDraw.LblComando.Text = "Angolo Rotazione: "
                            ScriviComandoStorico(Space(15) & "→ Specificare Angolo Rotazione <Esc>annulla" & vbCr)
                            FrmDraw.TxtComando.Text = ""
                        Case 1
                            clickSin = 0
                            ComandoDisegno.Punto2 = New Point3D(Pf.X, Pf.Y, Pf.Z)
                            Dim intorno As String = ""
                            ' The axis name is returned through intorno, and the angle comes back
                            ' in radians.
                            Dim angRad = DetAngoloRadP1P2eAsse(ComandoDisegno.Punto1, ComandoDisegno.Punto2, intorno)
                            ' Example: an angle of π/2 radians becomes 90.0 degrees in the history
                            ' line.
                            Dim angDeg As Double = angRad * 180 / Math.PI
                            ScriviComandoStorico(Space(15) & "Angolo Rotaz.: " & Format(angDeg, "0.0") & "° attorno asse " & intorno & vbCr)
                            EseguiComando(ValDaTastiera)
                    End Select
                    refreshDraw()
            End Select
        Catch ex As Exception
            ' Any failure shows a critical message box (style 16). Shared state such as clickSin
            ' and the command points keeps whatever had been set before the exception.
            MsgBox("Errore Click Mouse:" & vbCrLf & ex.Message, 16, "Click")
        End Try

        ' The cursor preview is refreshed only while a command is active and the input box is
        ' empty. Keyboard prompts that pre-fill TxtComando, such as mirror's "N" or the scale
        ' ratio, skip it. And does not short-circuit, so both conditions are always evaluated.
        If ComandoDisegno.Descr <> "" And FrmDraw.TxtComando.Text = "" Then
            MouseSposta(X, Y, pic, DC, False)
        End If

    End Sub


End Module
