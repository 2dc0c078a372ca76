' Completes the drawing or editing command whose name is in ComandoDisegno.Descr, using the points
' and click count that the input handlers have already gathered. Drawing cases build a shape from
' Punto1 to Punto3, add it to its in-memory list and store it with a DB_ call. Outside undo/redo
' replay, they also record the change with BeginRigo and the AddCreatedPost, AddModifiedAnte,
' AddModifiedPost or AddDeletedAnte calls. Multi-click shapes are created on the second click and
' completed on later clicks, and Static IDs carry the shape from one call to the next. Most cases
' end by writing to the command history, calling CancellaComando and redrawing. Chained cases
' instead move Punto1 forward and keep the command open.
Imports TORSALIN.ModD3d25
Imports TORSALIN.GDI_3D
Imports TORSALIN.OpenGL_3D
Imports System.Net.Sockets
Imports System.Runtime.InteropServices.JavaScript.JSType
Imports System.Text
Imports TORSALIN.ModUndoRedo
Imports TORSALIN
Imports System.Linq
Imports System.Drawing.Imaging

Partial Module ModDraw3D
    ''' <summary>
    ''' Converts the radian results of DetAngoloRadP1P2eAsse and Math.Atan2 into degrees with value
    ''' * 180 / PI. The degree values are reported by Distanza/Angolo and stored as Gamma for cubes
    ''' and boxes.
    ''' </summary>
    Const PI As Double = Math.PI


    ''' <summary>
    ''' Called each time a command reaches a point where it can act, with ComandoDisegno and
    ''' clickSin already updated by the caller. Only Stira2Fase and Scala2Fase read ValDaTastiera.
    ''' When it is True, Punto2 holds typed values rather than a picked point, so the view-dependent
    ''' adjustments and the distance measurement are skipped.
    ''' </summary>
    Public Sub EseguiComando(Optional ValDaTastiera As Boolean = False)
        'click su pulsante maybe
        Select Case ComandoDisegno.Descr
            Case "Zoom Area"
                ' Both corners are rotated and projected with the same DCglobale used for drawing,
                ' so ZoomArea receives the rectangle in the screen coordinates the user actually
                ' dragged over.
                Dim Punto1Trasf As PointF = Proietta(Ruota3Dglobale(ComandoDisegno.Punto1, DCglobale), DCglobale)
                Dim Punto2Trasf As PointF = Proietta(Ruota3Dglobale(ComandoDisegno.Punto2, DCglobale), DCglobale)
                ' The Graphics object is created only to compute the zoom, and the Using block
                ' disposes it before the redraw.
                Using g As Graphics = FrmDraw.PictureBox1.CreateGraphics
                    ZoomArea(g, Punto1Trasf, Punto2Trasf)
                End Using
                ' ZoomArea changes DCglobale.percZoom, so the toolbar label is refreshed
                ' afterwards. For example, a zoom of 1.5 is shown as "1.50".
                If FrmDraw IsNot Nothing AndAlso FrmDraw.TSpercZoom IsNot Nothing Then _
                    FrmDraw.TSpercZoom.Text = Format(DCglobale.percZoom, "0.00")

                ' The logged point is the world-space Punto2, not the projected screen point, and
                ' each coordinate is formatted to two decimals.
                ScriviComandoStorico(Space(15) & "Secondo Punto: " & Format(ComandoDisegno.Punto2.X, "0.00") & ";" & Format(ComandoDisegno.Punto2.Y, "0.00") & ";" & Format(ComandoDisegno.Punto2.Z, "0.00") & vbNewLine, FrmDraw.RichTextComandi)

                ' Clearing the command before refreshDraw ends the zoom, so the next click starts
                ' a new command.
                CancellaComando()
                refreshDraw()

            ' Unlike Zoom Area, no points are needed: ZoomTutto computes the view from the drawing
            ' itself, and the toolbar percentage is refreshed the same way.
            Case "Zoom Tutto"
                Using g As Graphics = FrmDraw.PictureBox1.CreateGraphics
                    ZoomTutto(g)
                End Using
                If FrmDraw IsNot Nothing AndAlso FrmDraw.TSpercZoom IsNot Nothing Then _
                    FrmDraw.TSpercZoom.Text = Format(DCglobale.percZoom, "0.00")

                ScriviComandoStorico(Space(15) & "Comando Completato" & vbNewLine, FrmDraw.RichTextComandi)

                CancellaComando()
                refreshDraw()

            ' The command is not cleared here. Only the click counter is reset, so the user can
            ' measure another pair of points without choosing the command again.
            Case "Distanza/Angolo"

                ScriviComandoStorico(Space(15) & "Secondo Punto: " & Format(ComandoDisegno.Punto2.X, "0.00") & ";" & Format(ComandoDisegno.Punto2.Y, "0.00") & ";" & Format(ComandoDisegno.Punto2.Z, "0.00") & vbNewLine, FrmDraw.RichTextComandi)
                ' Distanza is the straight 3D distance. For example, (0,0,0) to (3,4,0) gives
                ' 5.00.
                Dim Dist As Double = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
                ' The helper returns radians, which are converted to degrees here. The next line
                ' wraps negative values into the 0–360 range, so an angle of -90 is reported as
                ' 270.
                Dim Ang As Double = DetAngoloRadP1P2eAsse(ComandoDisegno.Punto1, ComandoDisegno.Punto2) * 180 / PI
                If Ang < 0 Then Ang += 360

                ScriviComandoStorico(Space(15) & "Distanza: " & Dist.ToString("0.00") & " Angolo: " & Ang.ToString("0.00") & "°" & vbCrLf, FrmDraw.RichTextComandi)
                ' Setting clickSin to 0 makes the next click count as a fresh first point while
                ' Descr stays "Distanza/Angolo".
                clickSin = 0
                ScriviComando()
                refreshDraw()

            ' Each call adds one segment from Punto1 to Punto2. The endpoints are built as new
            ' Point3D values from the coordinates, so the line keeps its own points when
            ' ComandoDisegno is moved on below.
            Case "Disegna Linea"
                Dim linea1 As New TORSALIN.Linea

                With linea1
                    .Punto1 = New TORSALIN.Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
                    .Punto2 = New TORSALIN.Point3D(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z)
                    ' During undo/redo replay the line is only added to Linee and the database.
                    ' BeginRigo and AddCreatedPost, which record an undo step, are left out so
                    ' that the replay does not create new history.
                    If UndoRedoInCorso Then
                        Linee.Add(linea1)
                        DB_AggiungiLinea(linea1)
                    Else
                        ' The undo step is opened before the list and database insert, and
                        ' AddCreatedPost runs after DB_AggiungiLinea, so the recorded object is
                        ' the stored one.
                        BeginRigo("Disegna Linea")
                        Linee.Add(linea1)
                        DB_AggiungiLinea(linea1)
                        AddCreatedPost(linea1)

                    End If
                End With

                'Reinizializzo Punto 1 per continuare a tracciare linee congiunte
                ComandoDisegno.Punto1.X = ComandoDisegno.Punto2.X
                ComandoDisegno.Punto1.Y = ComandoDisegno.Punto2.Y
                ComandoDisegno.Punto1.Z = ComandoDisegno.Punto2.Z
                ' ScriviComando refreshes the prompt while the command stays active, ready for the
                ' next segment.
                ScriviComando()
                refreshDraw()

            ' The Static values persist across calls. PolilineaId names the polyline being
            ' extended, and POLINEA_In_Modifica makes AddModifiedAnte run once per polyline, so
            ' undo captures its state before the first added vertex.
            Case "Disegna Polilinea"
                Static PolilineaId As Integer = -1
                Static POLINEA_In_Modifica As Boolean = False

                ' The second click creates a new polyline from the first two points. Any later
                ' click count goes to the Else branch and appends one vertex.
                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Polilinea")
                    End If
                    Dim PolilineaAttuale As New Polilinea
                    PolilineaAttuale.AggiungiPunto(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
                    PolilineaAttuale.AggiungiPunto(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z)

                    Polilinee.Add(PolilineaAttuale)
                    DB_AggiungiPolilinea(PolilineaAttuale)
                    ' The ID is read after the database insert, and later clicks use it to find
                    ' the same polyline again.
                    PolilineaId = PolilineaAttuale.ID
                    ' Clearing the flag makes the first extension of this new polyline snapshot it
                    ' with AddModifiedAnte.
                    POLINEA_In_Modifica = False
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(PolilineaAttuale)
                    End If


                Else
                    ' The polyline is looked up by the remembered ID, skipping null entries. If
                    ' nothing matches, for example while the ID is still -1, the last polyline in
                    ' the list is used, which requires that Polilinee is not empty.
                    Dim PolilineaAttuale As Polilinea = Polilinee.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.ID = PolilineaId)
                    If PolilineaAttuale Is Nothing Then
                        PolilineaAttuale = Polilinee(Polilinee.Count - 1)
                        PolilineaId = PolilineaAttuale.ID
                    End If

                    If Not UndoRedoInCorso Then
                        If Not POLINEA_In_Modifica Then
                            AddModifiedAnte(PolilineaAttuale)
                            POLINEA_In_Modifica = True
                        End If
                    End If
                    ' Only Punto2 is appended, because Punto1 is already the previous vertex after
                    ' the reset at the end of the last call.
                    PolilineaAttuale.AggiungiPunto(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z) ' Aggiunge anche a Points

                    ' The database copy is rewritten after every added vertex, so it always
                    ' matches the in-memory polyline.
                    DB_ModificaPolilinea(PolilineaAttuale)
                End If

                'Reinizializzo Punto 1 per continuare a tracciare linee congiunte
                ComandoDisegno.Punto1.X = ComandoDisegno.Punto2.X
                ComandoDisegno.Punto1.Y = ComandoDisegno.Punto2.Y
                ComandoDisegno.Punto1.Z = ComandoDisegno.Punto2.Z
                ScriviComando()
                refreshDraw()

            ' Works the same way as the polyline: the second click creates a surface with two
            ' vertices, and each later click appends Punto2 as a new vertex. SuperficieId and
            ' Superficie_In_Modifica keep the target and the single pre-change snapshot across
            ' calls.
            Case "Disegna Superficie"
                Static SuperficieId As Integer = -1
                Static Superficie_In_Modifica As Boolean = False

                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Superficie")
                    End If
                    Dim SuperficieAttuale As New Superficie

                    SuperficieAttuale.AggiungiVertice(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
                    SuperficieAttuale.AggiungiVertice(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z)

                    Superfici.Add(SuperficieAttuale)
                    DB_AggiungiSuperficie(SuperficieAttuale)
                    SuperficieId = SuperficieAttuale.ID
                    Superficie_In_Modifica = False
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(SuperficieAttuale)
                    End If

                Else

                    ' The lookup by ID falls back to the last surface when the ID is not found.
                    ' This needs at least one entry in Superfici.
                    Dim SuperficieAttuale As Superficie = Superfici.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.ID = SuperficieId)
                    If SuperficieAttuale Is Nothing Then
                        SuperficieAttuale = Superfici(Superfici.Count - 1)
                        SuperficieId = SuperficieAttuale.ID
                    End If

                    If Not UndoRedoInCorso Then
                        If Not Superficie_In_Modifica Then
                            AddModifiedAnte(SuperficieAttuale)
                            Superficie_In_Modifica = True
                        End If
                    End If


                    SuperficieAttuale.AggiungiVertice(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z) ' Aggiunge anche a Points
                    DB_ModificaSuperficie(SuperficieAttuale)
                End If

                'Reinizializzo Punto 1 per continuare a tracciare linee congiunte
                ComandoDisegno.Punto1.X = ComandoDisegno.Punto2.X
                ComandoDisegno.Punto1.Y = ComandoDisegno.Punto2.Y
                ComandoDisegno.Punto1.Z = ComandoDisegno.Punto2.Z
                ' The command stays open after each vertex, and Punto1 now holds the vertex just
                ' added.
                ScriviComando()

            ' Only the second click acts, and other click counts pass through unchanged. Punto1 is
            ' the centre and the distance to Punto2 is the radius. For example, a centre at
            ' (1,1,0) and a second point at (4,5,0) give a radius of 5.00.
            Case "Disegna Cerchio"
                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Cerchio")
                    End If
                    Dim CerchioAttuale As New TORSALIN.Cerchio With {
                            .Centro = New TORSALIN.Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                            .Raggio = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
                            }

                    Cerchi.Add(CerchioAttuale)

                    DB_AggiungiCerchio(CerchioAttuale)
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(CerchioAttuale)
                    End If

                    ' Resetting clickSin and then clearing the command ends the circle, so a new
                    ' circle needs the command to be chosen again.
                    clickSin = 0
                    ScriviComandoStorico(Space(15) & "Raggio:        " & Format(CerchioAttuale.Raggio, "0.00") & vbCr)

                    CancellaComando()
                    refreshDraw()
                End If

            ' The arc is built when clickSin is 2, and it also reads Punto3. The caller must have
            ' filled Punto1 as the centre, Punto2 as the start and Punto3 as the end before this
            ' call.
            Case "Disegna Arco"
                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Arco")
                    End If
                    Dim ArcoAttuale As New TORSALIN.Arco With {
                        .Centro = New TORSALIN.Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                        .PuntoInizio = New TORSALIN.Point3D(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z),
                        .PuntoFine = New TORSALIN.Point3D(ComandoDisegno.Punto3.X, ComandoDisegno.Punto3.Y, ComandoDisegno.Punto3.Z)
                    }

                    Archi.Add(ArcoAttuale)
                    DB_AggiungiArco(ArcoAttuale)
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(ArcoAttuale)
                    End If

                    clickSin = 0
                    ' The history line reports the end point (Punto3), formatted to two decimals
                    ' per coordinate.
                    ScriviComandoStorico(Space(15) & "Punto Finale:  " & Format(ArcoAttuale.PuntoFine.X, "0.00") & ";" & Format(ArcoAttuale.PuntoFine.Y, "0.00") & ";" & Format(ArcoAttuale.PuntoFine.Z, "0.00") & vbCr)
                    CancellaComando()
                    refreshDraw()
                End If

            ' Each call adds one dimension between Punto1 and Punto2 and then moves Punto1
            ' forward. This lets consecutive clicks create a chain of dimensions, as with lines.
            Case "Disegna Quota"
                Dim Q1 As New Quota With {
                        .Punto1 = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                        .Punto2 = New Point3D(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z)
                }
                ' Replay adds the dimension to Quote and the database without opening an undo
                ' step, matching the Disegna Linea case.
                If UndoRedoInCorso Then
                    Quote.Add(Q1)
                    DB_AggiungiQuota(Q1)
                Else
                    BeginRigo("Disegna Quota")
                    Quote.Add(Q1)
                    DB_AggiungiQuota(Q1)
                    AddCreatedPost(Q1)
                End If
                'Reinizializzo Punto 1 per continuare a tracciare linee congiunte
                ComandoDisegno.Punto1.X = ComandoDisegno.Punto2.X
                ComandoDisegno.Punto1.Y = ComandoDisegno.Punto2.Y
                ComandoDisegno.Punto1.Z = ComandoDisegno.Punto2.Z
                ScriviComando()
                refreshDraw()

            ' On the second click the cube is placed at Punto1. Its side is the 3D distance to
            ' Punto2, and its rotation Gamma is the direction of Punto2 in the XY plane.
            Case "Disegna Cubo"
                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Cubo")
                    End If

                    Dim Dx As Double = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                    ' Atan2 of the Y and X differences gives the direction in radians, which is
                    ' converted to degrees. For example, P1 (0,0,0) and P2 (0,2,0) give Atan2(2,0)
                    ' = π/2, so Gamma is 90 and Lato is 2.
                    Dim angZ As Double = Math.Atan2(ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y, Dx) * 180 / PI
                    Dim CuboAttuale As New Cubo With {
                            .Posizione = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                            .Lato = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2),
                            .Gamma = angZ
                            }

                    Cubi.Add(CuboAttuale)

                    DB_AggiungiCubo(CuboAttuale)
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(CuboAttuale)

                    End If

                    ' clickSin returns to 0 before the command is cleared, so the next cube starts
                    ' from a first click.
                    clickSin = 0

                    ScriviComandoStorico(Space(15) & "Lato:          " & Format(CuboAttuale.Lato, "0.00") & " ;      angZ: " & Format(CuboAttuale.Gamma, "0.00") & vbCr)

                    CancellaComando()

                    refreshDraw()

                End If

            ' Same pattern as the circle: centre at Punto1, radius as the 3D distance to Punto2,
            ' created on the second click only.
            Case "Disegna Sfera"
                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Sfera")
                    End If

                    Dim SferaAttuale As New Sfera With {
                            .Centro = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                            .Raggio = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
                            }

                    Sfere.Add(SferaAttuale)

                    DB_AggiungiSfera(SferaAttuale)
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(SferaAttuale)

                    End If

                    clickSin = 0
                    ScriviComandoStorico(Space(15) & "Raggio:        " & Format(SferaAttuale.Raggio, "0.00") & vbCr)

                    CancellaComando()
                    refreshDraw()

                End If

            ' Built in two stages. The second click creates the cylinder with its base centre and
            ' radius. The third click sets Punto2 along an axis chosen by the current view.
            ' CilindroID and Cilindro_In_Modifica carry the cylinder from one stage to the next.
            Case "Disegna Cilindro"
                Static CilindroID As Integer = -1
                Static Cilindro_In_Modifica As Boolean = False

                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Cilindro")
                    End If
                    ' Punto2 is left unset at this stage and is assigned only when the height
                    ' click arrives.
                    Dim CilindroAttuale As New Cilindro With {
                            .Punto1 = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                            .Raggio = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
                            }

                    Cilindri.Add(CilindroAttuale)

                    DB_AggiungiCilindro(CilindroAttuale)
                    CilindroID = CilindroAttuale.ID
                    Cilindro_In_Modifica = False
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(CilindroAttuale)

                    End If

                    ScriviComandoStorico(Space(15) & "Raggio:        " & Format(CilindroAttuale.Raggio, "0.00") & vbCr)
                    ' The prompt label switches to "Altezza:" so the next input is read as the
                    ' height.
                    FrmDraw.LblComando.Text = "Altezza:"

                ElseIf clickSin = 3 Then

                    ' The lookup by ID falls back to the last cylinder in Cilindri when the ID is
                    ' not found. This needs the list to hold at least one cylinder.
                    Dim CilindroAttuale As Cilindro = Cilindri.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.ID = CilindroID)
                    If CilindroAttuale Is Nothing Then
                        CilindroAttuale = Cilindri(Cilindri.Count - 1)
                        CilindroID = CilindroAttuale.ID
                    End If

                    ' The height click opens no BeginRigo of its own. Its AddModifiedAnte and
                    ' AddModifiedPost pair follows the creation recorded at the radius click.
                    If Not UndoRedoInCorso Then
                        If Not Cilindro_In_Modifica Then
                            AddModifiedAnte(CilindroAttuale)
                            Cilindro_In_Modifica = True
                        End If
                    End If

                    ' The height is the 3D distance from the base centre to the new point, stored
                    ' as Single, and only its size is used. The direction comes from the view.
                    Dim Base As Single = Distanza(CilindroAttuale.Punto1, ComandoDisegno.Punto2)
                    Dim Altezza As Single = Base
                    ' Fronte uses +Y, Retro -Y, FacciaDX +X, FacciaSX -X, Basso -Z, and any other
                    ' view +Z. For example, a base at (1,1,0) and a height of 3 give Punto2
                    ' (1,4,0) in Fronte and (1,1,3) in the default case.
                    Select Case My.Settings.TipoVista
                        Case "Fronte"
                            CilindroAttuale.Punto2 = New Point3D(CilindroAttuale.Punto1.X, CilindroAttuale.Punto1.Y + Altezza, CilindroAttuale.Punto1.Z)
                        Case "Retro"
                            CilindroAttuale.Punto2 = New Point3D(CilindroAttuale.Punto1.X, CilindroAttuale.Punto1.Y - Altezza, CilindroAttuale.Punto1.Z)
                        Case "FacciaDX"
                            CilindroAttuale.Punto2 = New Point3D(CilindroAttuale.Punto1.X + Altezza, CilindroAttuale.Punto1.Y, CilindroAttuale.Punto1.Z)
                        Case "FacciaSX"
                            CilindroAttuale.Punto2 = New Point3D(CilindroAttuale.Punto1.X - Altezza, CilindroAttuale.Punto1.Y, CilindroAttuale.Punto1.Z)
                        Case "Basso"
                            CilindroAttuale.Punto2 = New Point3D(CilindroAttuale.Punto1.X, CilindroAttuale.Punto1.Y, CilindroAttuale.Punto1.Z - Altezza)
                        Case Else
                            CilindroAttuale.Punto2 = New Point3D(CilindroAttuale.Punto1.X, CilindroAttuale.Punto1.Y, CilindroAttuale.Punto1.Z + Altezza)
                    End Select

                    ' The database update comes before AddModifiedPost, so the post-change record
                    ' matches the stored cylinder.
                    DB_ModificaCilindro(CilindroAttuale)

                    If Not UndoRedoInCorso Then
                        AddModifiedPost(CilindroAttuale)
                    End If

                    ScriviComandoStorico(Space(15) & "Altezza:       " & Format(Altezza, "0.00") & vbCr)

                    CancellaComando()

                    refreshDraw()

                    ' Both Statics are reset, so the next cylinder's height click does not find
                    ' and reuse this one.
                    CilindroID = -1
                    Cilindro_In_Modifica = False

                End If

            ' Built in two stages. The second click sets the square base, and any later click sets
            ' the apex along the view axis.
            Case "Disegna Piramide"
                Static PiramideId As Integer = -1
                Static PIRAMIDE_In_Modifica As Boolean = False

                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Piramide")
                    End If
                    ' Punto1 is treated as a base corner, and the centre is placed half a side
                    ' away in +X and +Y. For example, P1 (0,0,0) and P2 (4,0,0) give a side of 4
                    ' and a centre of (2,2,0).
                    Dim Base As Double = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
                    Dim PiramideAttuale As New Piramide With {
                            .CentroBase = New Point3D(ComandoDisegno.Punto1.X + 0.5 * Base, ComandoDisegno.Punto1.Y + 0.5 * Base, ComandoDisegno.Punto1.Z),
                            .BaseLato = Base
                            }

                    Piramidi.Add(PiramideAttuale)
                    DB_AggiungiPiramide(PiramideAttuale)
                    PiramideId = PiramideAttuale.ID
                    PIRAMIDE_In_Modifica = False
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(PiramideAttuale)

                    End If


                    ' The side length is logged and the prompt switches to ask for the height on
                    ' the next click.
                    ScriviComandoStorico(Space(15) & "Lato:          " & Format(PiramideAttuale.BaseLato, "0.00") & vbCr)
                    FrmDraw.LblComando.Text = "Altezza:"

                Else

                    Dim PiramideAttuale As Piramide = Piramidi.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.ID = PiramideId)
                    If PiramideAttuale Is Nothing Then
                        PiramideAttuale = Piramidi(Piramidi.Count - 1)
                        PiramideId = PiramideAttuale.ID
                    End If

                    If Not UndoRedoInCorso Then
                        If Not PIRAMIDE_In_Modifica Then
                            AddModifiedAnte(PiramideAttuale)
                            PIRAMIDE_In_Modifica = True
                        End If
                    End If

                    ' The height is measured from ComandoDisegno.Punto1, the first base click, and
                    ' not from CentroBase. For example, with P1 (0,0,0), a click at (0,0,5) and
                    ' the Fronte view, the apex becomes (2,7,0).
                    Dim Vertice As Single = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
                    Select Case My.Settings.TipoVista
                        Case "Fronte"
                            PiramideAttuale.Vertice = New Point3D(PiramideAttuale.CentroBase.X, PiramideAttuale.CentroBase.Y + Vertice, PiramideAttuale.CentroBase.Z)
                        Case "Retro"
                            PiramideAttuale.Vertice = New Point3D(PiramideAttuale.CentroBase.X, PiramideAttuale.CentroBase.Y - Vertice, PiramideAttuale.CentroBase.Z)
                        Case "FacciaDX"
                            PiramideAttuale.Vertice = New Point3D(PiramideAttuale.CentroBase.X + Vertice, PiramideAttuale.CentroBase.Y, PiramideAttuale.CentroBase.Z)
                        Case "FacciaSX"
                            PiramideAttuale.Vertice = New Point3D(PiramideAttuale.CentroBase.X - Vertice, PiramideAttuale.CentroBase.Y, PiramideAttuale.CentroBase.Z)
                        Case "Basso"
                            PiramideAttuale.Vertice = New Point3D(PiramideAttuale.CentroBase.X, PiramideAttuale.CentroBase.Y, PiramideAttuale.CentroBase.Z - Vertice)
                        Case Else
                            PiramideAttuale.Vertice = New Point3D(PiramideAttuale.CentroBase.X, PiramideAttuale.CentroBase.Y, PiramideAttuale.CentroBase.Z + Vertice)
                    End Select

                    ' The apex change is stored before the AddModifiedPost record, inside the undo
                    ' step opened at the base click.
                    DB_ModificaPiramide(PiramideAttuale)

                    If Not UndoRedoInCorso Then
                        AddModifiedPost(PiramideAttuale)
                    End If


                    ScriviComandoStorico(Space(15) & "Altezza:       " & Format(Vertice, "0.00") & vbCr)

                    CancellaComando()

                    refreshDraw()

                    ' The Statics are reset so that the next pyramid starts with a fresh ID and a
                    ' fresh snapshot flag.
                    PiramideId = -1
                    PIRAMIDE_In_Modifica = False

                End If

            ' Built in two stages like the cylinder. The second click sets the base centre and
            ' radius, and clickSin = 3 places the apex along the view axis.
            Case "Disegna Cono"
                Static ConoID As Integer = -1
                Static CONO_In_Modifica As Boolean = False

                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Cono")
                    End If
                    ' The radius is the 3D distance between the two clicks. For example, (0,0,0)
                    ' and (0,3,4) give 5.
                    Dim Raggio As Double = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
                    Dim ConoAttuale As New Cono With {
                            .CentroBase = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                            .Raggio = Raggio
                            }

                    Coni.Add(ConoAttuale)
                    DB_AggiungiCono(ConoAttuale)
                    ConoID = ConoAttuale.ID
                    CONO_In_Modifica = False
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(ConoAttuale)
                    End If


                    ScriviComandoStorico(Space(15) & "Raggio:        " & Format(ConoAttuale.Raggio, "0.00") & vbCr)
                    FrmDraw.LblComando.Text = "Altezza:"

                ElseIf clickSin = 3 Then

                    ' The lookup by ID falls back to the last cone in Coni when the ID is not
                    ' found. This needs Coni to hold at least one entry.
                    Dim ConoAttuale As Cono = Coni.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.ID = ConoID)
                    If ConoAttuale Is Nothing Then
                        ConoAttuale = Coni(Coni.Count - 1)
                        ConoID = ConoAttuale.ID
                    End If

                    If Not UndoRedoInCorso Then
                        If Not CONO_In_Modifica Then
                            AddModifiedAnte(ConoAttuale)
                            CONO_In_Modifica = True
                        End If
                    End If

                    ' Unlike the pyramid, the height is measured from the cone's base centre to
                    ' Punto2. In Fronte, a base at (0,0,0) and a click at (2,0,0) therefore give
                    ' an apex at (0,2,0).
                    Dim Vertice As Single = Distanza(ConoAttuale.CentroBase, ComandoDisegno.Punto2)

                    Select Case My.Settings.TipoVista
                        Case "Fronte"
                            ConoAttuale.Vertice = New Point3D(ConoAttuale.CentroBase.X, ConoAttuale.CentroBase.Y + Vertice, ConoAttuale.CentroBase.Z)
                        Case "Retro"
                            ConoAttuale.Vertice = New Point3D(ConoAttuale.CentroBase.X, ConoAttuale.CentroBase.Y - Vertice, ConoAttuale.CentroBase.Z)
                        Case "FacciaDX"
                            ConoAttuale.Vertice = New Point3D(ConoAttuale.CentroBase.X + Vertice, ConoAttuale.CentroBase.Y, ConoAttuale.CentroBase.Z)
                        Case "FacciaSX"
                            ConoAttuale.Vertice = New Point3D(ConoAttuale.CentroBase.X - Vertice, ConoAttuale.CentroBase.Y, ConoAttuale.CentroBase.Z)
                        Case "Basso"
                            ConoAttuale.Vertice = New Point3D(ConoAttuale.CentroBase.X, ConoAttuale.CentroBase.Y, ConoAttuale.CentroBase.Z - Vertice)
                        Case Else
                            ConoAttuale.Vertice = New Point3D(ConoAttuale.CentroBase.X, ConoAttuale.CentroBase.Y, ConoAttuale.CentroBase.Z + Vertice)
                    End Select

                    DB_ModificaCono(ConoAttuale)

                    If Not UndoRedoInCorso Then
                        AddModifiedPost(ConoAttuale)
                    End If

                    ScriviComandoStorico(Space(15) & "Altezza:       " & Format(Vertice, "0.00") & vbCr)

                    CancellaComando()

                    refreshDraw()

                    ' The Statics are reset so that a later cone is created fresh.
                    ConoID = -1
                    CONO_In_Modifica = False

                End If

            ' Built in three stages. Click 2 sets the position, length and rotation. Click 3 sets
            ' the width, and any later click sets the height and completes the command. The
            ' Statics keep the same box across the stages.
            Case "Disegna Parallelepipedo"
                Static ParallelepipedoID As Integer = -1
                Static PARALL_In_Modifica As Boolean = False

                If clickSin = 2 Then
                    If Not UndoRedoInCorso Then
                        BeginRigo("Disegna Parallelepipedo")
                    End If
                    ' Gamma is computed as for the cube, from the XY direction of Punto2 relative
                    ' to Punto1 and given in degrees.
                    Dim Dx As Double = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                    Dim angZ As Double = Math.Atan2(ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y, Dx) * 180 / PI

                    ' Larghezza starts at 0 until the next click supplies it, so the first redraw
                    ' shows a box with no width.
                    Dim ParallelepipedoAttuale As New Parallelepipedo With {
                        .Posizione = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z),
                        .Lunghezza = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2),
                        .Larghezza = 0,
                        .Gamma = angZ
                    }

                    Parallelepipedi.Add(ParallelepipedoAttuale)
                    DB_AggiungiParallelepipedo(ParallelepipedoAttuale)
                    ParallelepipedoID = ParallelepipedoAttuale.ID
                    PARALL_In_Modifica = False
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(ParallelepipedoAttuale)
                    End If


                    ' Here the redraw happens before logging, so the flat box is shown while the
                    ' user is asked for its width.
                    refreshDraw()
                    ScriviComandoStorico(Space(15) & "Lunghezza:     " & Format(ParallelepipedoAttuale.Lunghezza, "0.00") & " ;      angZ: " & Format(ParallelepipedoAttuale.Gamma, "0.00") & vbCr)

                    FrmDraw.LblComando.Text = "Larghezza:"


                Else

                    ' The width stage takes AddModifiedAnte once, so the undo snapshot is the box
                    ' as created, before both the width and the height.
                    If clickSin = 3 Then

                        Dim ParallelepipedoAttuale As Parallelepipedo = Parallelepipedi.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.ID = ParallelepipedoID)
                        If ParallelepipedoAttuale Is Nothing Then
                            ParallelepipedoAttuale = Parallelepipedi(Parallelepipedi.Count - 1)
                            ParallelepipedoID = ParallelepipedoAttuale.ID
                        End If

                        If Not UndoRedoInCorso Then
                            If Not PARALL_In_Modifica Then
                                AddModifiedAnte(ParallelepipedoAttuale)
                                PARALL_In_Modifica = True
                            End If
                        End If

                        ' The width is the straight 3D distance from Posizione to the click, not a
                        ' projection on an axis. For example, Posizione (0,0,0) and a click at
                        ' (3,4,0) give a width of 5.
                        ParallelepipedoAttuale.Larghezza = Distanza(ParallelepipedoAttuale.Posizione, ComandoDisegno.Punto2)
                        DB_ModificaParallelepipedo(ParallelepipedoAttuale)

                        ScriviComandoStorico(Space(15) & "Larghezza:     " & Format(ParallelepipedoAttuale.Larghezza, "0.00") & vbCr)

                        ' The label switches to "Altezza:", and the next click takes the Else
                        ' branch below.
                        FrmDraw.LblComando.Text = "Altezza:"

                    Else
                        Dim ParallelepipedoAttuale As Parallelepipedo = Parallelepipedi.FirstOrDefault(Function(x) x IsNot Nothing AndAlso x.ID = ParallelepipedoID)
                        If ParallelepipedoAttuale Is Nothing Then
                            ParallelepipedoAttuale = Parallelepipedi(Parallelepipedi.Count - 1)
                            ParallelepipedoID = ParallelepipedoAttuale.ID
                        End If

                        ' If the width stage already took the snapshot, the flag prevents a second
                        ' one. AddModifiedAnte therefore runs once for the whole box.
                        If Not UndoRedoInCorso Then
                            If Not PARALL_In_Modifica Then
                                AddModifiedAnte(ParallelepipedoAttuale)
                                PARALL_In_Modifica = True
                            End If
                        End If

                        ' The height uses the same 3D distance from Posizione, and only this final
                        ' stage calls AddModifiedPost and clears the command.
                        ParallelepipedoAttuale.Altezza = Distanza(ParallelepipedoAttuale.Posizione, ComandoDisegno.Punto2)
                        DB_ModificaParallelepipedo(ParallelepipedoAttuale)
                        If Not UndoRedoInCorso Then
                            AddModifiedPost(ParallelepipedoAttuale)
                        End If
                        ScriviComandoStorico(Space(15) & "Altezza:       " & Format(ParallelepipedoAttuale.Altezza, "0.00") & vbCr)

                        CancellaComando()


                        refreshDraw()

                        ' The box ID and the snapshot flag are reset, ready for the next box.
                        ParallelepipedoID = -1
                        PARALL_In_Modifica = False


                    End If

                End If


            ' Runs on the finishing double-click. The currently selected objects are merged into
            ' one polyhedron, and the selected objects are then deleted.
            Case "Disegna Poliedro" '########## Doppioclick  ##########   
                ' doppio click "termina poliedro"

                ' Trasforma 
                Dim Pol = TrasformaSuperficiSelezionateInPoliedro(ModD3d25.OggettiSelezionati)
                ' When no polyhedron is produced, the command is cleared and Exit Select leaves
                ' before the Try. The Finally below does not run for this path.
                If Pol Is Nothing Then
                    CancellaComando()
                    refreshDraw()
                    Exit Select
                End If
                If Not UndoRedoInCorso Then
                    BeginRigo("Disegna Poliedro")
                    ' Null entries in the selection are skipped so that only real objects go into
                    ' the undo record.
                    For Each de As IOggettoDraw In OggettiSelezionati
                        If de Is Nothing Then Continue For
                        ' Each selected surface is recorded as deleted once the polyhedron exists.
                        ' The same undo step then holds both the removed surfaces and the new
                        ' polyhedron.
                        AddDeletedAnte(de) 'Registra originale: le superfici selezionate, che verranno eliminate
                    Next de
                End If
                Try
                    ' The polyhedron is added to the list and the database before the source
                    ' surfaces are deleted.
                    Poliedri.Add(Pol)
                    DB_AggiungiPoliedro(Pol)
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(Pol)
                    End If

                    CancellaOggettiSelezionati(OggettiSelezionati, , True) 'registro eliminazione 
                    ' After the in-memory delete, the same selection is also removed from the
                    ' database.
                    DB_CancellaOggettiSelezionati()

                    ScriviComandoStorico(Space(15) & "Comando Completato" & vbNewLine)

                Finally
                    ' The Finally clears the command and redraws even if an exception leaves the
                    ' Try. The exception still propagates after these steps run.
                    CancellaComando()
                    refreshDraw()

                End Try

            ' Runs on the finishing double-click. All selected objects become children of a new
            ' compound object centred at Punto1.
            Case "Disegna OggettoComposto"
                '############ Doppioclick ####### 
                If OggettiSelezionati.Count = 1 AndAlso TypeOf OggettiSelezionati(0) Is OggettoComposto Then
                    MsgBox("Operazione non consentita!" & vbLf &
                                    "L'oggetto Composto non può essere costituito da un solo figlio anch'esso Oggetto Composto" & vbLf &
                                    "Se necessario, modificare la posizione del figlio.",
                                    MsgBoxStyle.Critical, "Disegna Oggetto Composto")
                    ScriviComandoStorico(Space(15) & "Comando non eseguibile" & vbNewLine)
                    CancellaComando()
                    Return
                End If
                ' Each child is snapshotted before its IdOggettoPadre is changed, so undo can
                ' restore its earlier parent link.
                If Not UndoRedoInCorso Then
                    BeginRigo("Disegna OggettoComposto")
                    For Each de As IOggettoDraw In OggettiSelezionati
                        If de Is Nothing Then Continue For
                        AddModifiedAnte(de) 'Vanno considerati modificati tutti i figli selezionati 
                    Next de
                End If
                ' The description number is the list count plus one, taken before the add. With 2
                ' compound objects already listed, the name ends in 3.
                Dim OC As New OggettoComposto With {
                        .Centro = ComandoDisegno.Punto1,
                        .Descrizione = "Oggetto Composto " & (OggettiComposti.Count + 1).ToString()
                        }


                Try
                    OggettiComposti.Add(OC)

                    ' The children are attached to OC.Figli before the database insert, so OC is
                    ' stored together with its child list.
                    For Each obj As IOggettoDraw In OggettiSelezionati
                        OC.Figli.Add(obj)
                    Next

                    DB_AggiungiOggettoComposto(OC)
                    If Not UndoRedoInCorso Then
                        AddCreatedPost(OC)
                    End If

                    ' The parent ID is read only after DB_AggiungiOggettoComposto, and each child
                    ' is then pointed to the new compound object.
                    For Each f As IOggettoDraw In OggettiSelezionati
                        f.IdOggettoPadre = OC.ID
                    Next

                    ' The children's new parent links are written to the database before their
                    ' post-change undo records are taken.
                    DB_ModificaOggettiSelezionati(OggettiSelezionati)
                    If Not UndoRedoInCorso Then
                        For Each de As IOggettoDraw In OggettiSelezionati
                            If de Is Nothing Then Continue For
                            AddModifiedPost(de)
                        Next
                    End If

                    ScriviComandoStorico(Space(15) & "Comando Completato" & vbNewLine)

                Finally
                    CancellaComando()
                    refreshDraw()
                End Try

            ' Stretches the selection by a vector. With mouse input, the vector is adjusted for
            ' the current view. With typed input, the raw coordinate differences between the two
            ' points are used.
            Case "Stira2Fase"
                Dim Lx As Single
                Dim Ly As Single
                Dim Lz As Single
                If Not ValDaTastiera Then
                    ' Fronte drops Y. Retro reverses X. FacciaSX drops X and reverses Y. FacciaDX
                    ' drops X. Any other view keeps all three. For example, in Retro, P1 (5,0,0)
                    ' and P2 (2,0,1) give Lx = 3, Ly = 0 and Lz = 1.
                    Select Case My.Settings.TipoVista
                        Case "Fronte"
                            Lx = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                            Ly = 0
                            Lz = ComandoDisegno.Punto2.Z - ComandoDisegno.Punto1.Z
                        Case "Retro"
                            Lx = ComandoDisegno.Punto1.X - ComandoDisegno.Punto2.X
                            Ly = 0
                            Lz = ComandoDisegno.Punto2.Z - ComandoDisegno.Punto1.Z
                        Case "FacciaSX"
                            Lx = 0
                            Ly = ComandoDisegno.Punto1.Y - ComandoDisegno.Punto2.Y
                            Lz = ComandoDisegno.Punto2.Z - ComandoDisegno.Punto1.Z
                        Case "FacciaDX"
                            Lx = 0
                            Ly = ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y
                            Lz = ComandoDisegno.Punto2.Z - ComandoDisegno.Punto1.Z
                        Case Else
                            Lx = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                            Ly = ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y
                            Lz = ComandoDisegno.Punto2.Z - ComandoDisegno.Punto1.Z
                    End Select
                Else
                    ' Keyboard input skips the view rules, so the typed differences are applied
                    ' unchanged.
                    Lx = ComandoDisegno.Punto2.X - ComandoDisegno.Punto1.X
                    Ly = ComandoDisegno.Punto2.Y - ComandoDisegno.Punto1.Y
                    Lz = ComandoDisegno.Punto2.Z - ComandoDisegno.Punto1.Z
                End If

                Try
                    ' DoEvents lets the wait cursor appear before the long operation. The Finally
                    ' restores the default cursor even when the stretch throws.
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()

                    StiraOggettiSelezionati(OggettiSelezionati, Lx, Ly, Lz)

                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()
                End Try

                ScriviComandoStorico(Space(15) & "Comando ""Stira"" Completato" & vbCr)

                CancellaComando()

                refreshDraw()

            ' Scales the selection about Punto1.
            Case "Scala2Fase"
                Dim CentroScala As New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
                Dim Sx As Single
                ' A typed value in Punto2.X is used directly as the factor. With the mouse, the
                ' factor is the distance between the two points, so points 2 units apart scale by
                ' 2.
                If ValDaTastiera Then
                    Sx = ComandoDisegno.Punto2.X
                Else
                    Sx = Distanza(ComandoDisegno.Punto1, ComandoDisegno.Punto2)
                End If

                Try
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()

                    ScalaOggettiSelezionati(OggettiSelezionati, CentroScala, Sx)

                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()
                End Try

                ScriviComandoStorico(Space(15) & "Comando ""Scala"" Completato" & vbCr)
                CancellaComando()
                refreshDraw()

            ' The selection is counted as compound objects, polyhedra and other objects. The
            ' dialogs that follow set the two flags passed to CancellaOggettiSelezionati.
            ' Cancelling any dialog logs the cancellation, clears the command and returns before
            ' anything is deleted.
            Case "Cancella"
                Dim nTotSel As Integer = OggettiSelezionati.Count
                Dim nComposti As Integer = OggettiSelezionati.OfType(Of OggettoComposto)().Count
                Dim nPoliedri As Integer = OggettiSelezionati.OfType(Of Poliedro)().Count
                Dim nTotAltro As Integer = nTotSel - nComposti - nPoliedri
                ' soloComposti and soloPoliedri are true when at least one object of that kind is
                ' selected. misti is true when other objects are present as well.
                Dim soloComposti = (nComposti > 0)
                Dim soloPoliedri = (nPoliedri > 0)
                Dim misti = (nTotAltro > 0)
                Dim confermaCancellazione As Boolean = False 'variabile per capire se cancellare i figli dei composti  
                Dim confermaCancPoliedri As Boolean = False 'decidono flag in base ai tre valori  
                Dim res As DialogResult

                'Analisi a trinomio
                If soloComposti AndAlso soloPoliedri Then
                    Dim prompt As New StringBuilder()
                    prompt.AppendLine(String.Format("Selezionati: {0} Composti{1}.", nComposti, If(misti, String.Format(" e {0} Oggetti Vari", nTotAltro), "")))
                    prompt.AppendLine().AppendLine("Per i Composti:")
                    prompt.AppendLine("  Sì           →  elimina anche i figli")
                    prompt.AppendLine("  No         →  conserva i figli (verranno scollegati)")
                    prompt.AppendLine("  Annulla →  annulla il comando")

                    res = MessageBox.Show(prompt.ToString(), "Cancellazione - Oggetti Composti",
                                           MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

                    If res = DialogResult.Cancel Then 'PRIMA gestisce l'annullamento
                        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbNewLine)
                        CancellaComando()
                        refreshDraw()
                        Return
                    End If
                    ' Yes sets confermaCancellazione, which is passed as the second argument of
                    ' CancellaOggettiSelezionati. No leaves it False.
                    confermaCancellazione = (res = DialogResult.Yes)

                    Dim prompt2 As New StringBuilder()
                    prompt2.AppendLine(String.Format("Selezionati: {0} Poliedri{1}.", nPoliedri, If(misti, String.Format(" e {0} Oggetti Vari", nTotAltro), "")))
                    prompt2.AppendLine().AppendLine("Per i Poliedri:")
                    prompt2.AppendLine("  Sì           →  elimina completamente (facce incluse)")
                    prompt2.AppendLine("  No         →  trasforma le facce in Superfici")
                    prompt2.AppendLine("  Annulla →  annulla il comando")

                    res = MessageBox.Show(prompt2.ToString(), "Cancellazione - Poliedri",
                                           MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    If res = DialogResult.Cancel Then 'PRIMA gestisce l'annullamento
                        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbNewLine)
                        CancellaComando()
                        refreshDraw()
                        Return
                    End If
                    ' Yes on the polyhedron dialog sets confermaCancPoliedri, which is passed as
                    ' the third argument.
                    confermaCancPoliedri = (res = DialogResult.Yes)

                ElseIf soloComposti Then
                    'analisi monomio composto 
                    Dim prompt2a As New StringBuilder()
                    prompt2a.AppendLine(String.Format("Stai per eliminare {0} Oggetto/i Composto/i{1}.", nComposti, If(misti, String.Format(" e {0} Oggetti Vari", nTotAltro), "")))
                    prompt2a.AppendLine().AppendLine("Scegli come procedere per i Composti:")
                    prompt2a.AppendLine("  Sì           →  elimina anche i figli")
                    prompt2a.AppendLine("  No         →  conserva i figli (verranno scollegati)")
                    prompt2a.AppendLine("  Annulla →  annulla il comando")

                    res = MessageBox.Show(prompt2a.ToString(), "Cancellazione - Oggetti Composti",
                                           MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    If res = DialogResult.Cancel Then 'PRIMA gestisce l'annullamento
                        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbNewLine)
                        CancellaComando()
                        refreshDraw()
                        Return
                    End If
                    ' In the compound-only branch, confermaCancPoliedri stays False.
                    confermaCancellazione = (res = DialogResult.Yes)   'true/false 

                ElseIf soloPoliedri Then
                    'analisi monomio poliedro 
                    Dim prompt1c As New StringBuilder()
                    ' The message switches between the plural and singular noun according to the
                    ' number of polyhedra.
                    If nPoliedri > 1 Then
                        prompt1c.AppendLine(String.Format("Stai per eliminare {0} Poliedri{1}.", nPoliedri, If(misti, String.Format(" e {0} Oggetti Vari", nTotAltro), "")))
                    Else
                        prompt1c.AppendLine(String.Format("Stai per eliminare {0} Poliedro{1}.", nPoliedri, If(misti, String.Format(" e {0} Oggetti Vari", nTotAltro), "")))
                    End If
                    prompt1c.AppendLine().AppendLine("Scegli come procedere per i Poliedri:")
                    prompt1c.AppendLine("  Sì           →  elimina completamente (facce incluse)")
                    prompt1c.AppendLine("  No         →  trasforma le facce in Superfici")
                    prompt1c.AppendLine("  Annulla →  annulla il comando")

                    res = MessageBox.Show(prompt1c.ToString(), "Cancellazione - Poliedri",
                                           MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
                    If res = DialogResult.Cancel Then 'PRIMA gestisce l'annullamento
                        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbNewLine)
                        CancellaComando()
                        refreshDraw()
                        Return
                    End If
                    confermaCancPoliedri = (res = DialogResult.Yes)   'true/false 

                Else 'solo oggetti vari
                    'analisi oggetti semplici  

                    Dim prompt1d As New StringBuilder()
                    Dim contOg As Integer = 0
                    For Each obj As IOggettoDraw In OggettiSelezionati
                        prompt1d.AppendLine($"{obj.[GetType]().Name}  # {obj.ID}")
                        contOg += 1
                        ' The list stops after 20 objects and ends with "...". A selection of 25
                        ' objects therefore shows 20 lines plus the marker.
                        If contOg >= 20 Then
                            prompt1d.AppendLine("...")
                            Exit For
                        End If
                    Next
                    Dim key As String = ""

                    key = prompt1d.ToString()
                    res = MessageBox.Show($"Confermi eliminazione di {nTotAltro} elemento/i ?" &
                                          vbCrLf & vbCrLf & key, "Conferma eliminazione",
                                          MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    ' Anything but Yes, including closing the dialog, cancels the command. Here
                    ' the default button is Yes.
                    If res <> DialogResult.Yes Then
                        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbNewLine)
                        CancellaComando()
                        refreshDraw()
                        Return
                    End If
                End If

                ' The Finally restores the cursor, clears the command and redraws whether or not
                ' the delete succeeds.
                Try
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()
                    CancellaOggettiSelezionati(OggettiSelezionati, confermaCancellazione, confermaCancPoliedri)
                    ScriviComandoStorico(Space(15) & "Comando ""Cancella"" Completato" & vbNewLine)
                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()

                    CancellaComando()
                    refreshDraw()
                End Try

            ' The first click shows the help text, switches Descr to "Proprietà2Fase", sets
            ' clickSin to 2 and loads the selection into the side panel. Calls that arrive with
            ' clickSin other than 1 do nothing here.
            Case "Proprietà" ' Proprietàs è un click in 2 fasi (dalla tastiera arriva 2 da subito)

                If clickSin = 1 Then

                    ScriviComandoStorico(Space(15) & "Visualizza e/o modifica le Proprietà degli Oggetti selezionati nella Barra Laterale." & vbCr)
                    ScriviComandoStorico(Space(15) & "Premi <Esc> per Annullare / Rimuovere selezione" & vbCr)
                    clickSin = 2 'controllo doppio back-end dalla tastiera
                    ' No Case in this Select matches "Proprietà2Fase", so later calls to this
                    ' method leave the properties stage untouched until the command is changed
                    ' elsewhere.
                    ComandoDisegno.Descr = "Proprietà2Fase"
                    FrmDraw.LblComando.Text = "Proprietà (In fase di Modifica)"
                    FrmDraw.TxtComando.Text = ""

                    Try
                        Cursor.Current = Cursors.WaitCursor
                        Application.DoEvents()

                        ' BeginProprieta runs before the combo box is filled, inside the
                        ' wait-cursor block so the cursor is restored even if either call throws.
                        BeginProprieta()
                        FrmDraw.PopolaComboBoxOggettiSel() 'forse anche qui
                    Finally
                        Cursor.Current = Cursors.Default
                        Application.DoEvents()
                    End Try
                End If
                ' altrimenti va dal tastierino

            Case "Esplodi"

                Try
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()

                    ' The log line below uses Descr, so the command must not be cleared before it
                    ' is written.
                    EsplodiOggettiSelezionati()

                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()
                End Try
                ScriviComandoStorico(Space(15) & "Comando """ & ComandoDisegno.Descr & """ completato" & vbNewLine)
                CancellaComando()
                refreshDraw()

            Case "Copia Negli Appunti"
                ' FASE FINALE DI OK ! 
                Try
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()

                    ' CopiaNegliAppunti turns the selection into text.
                    Dim buff = CopiaNegliAppunti(OggettiSelezionati)
                    ' A buffer without the "Oggetto:" marker (empty, or the error message) skips the
                    ' clipboard and the history line. Exit Try still runs the Finally, and the command is
                    ' cleared after it.
                    If Not buff.Contains("Oggetto:") Then Exit Try

                    Clipboard.SetText(buff, TextDataFormat.UnicodeText) 'aggiornamento sistema Windows
                    ' The object count is the number of "Oggetto:" markers. Splitting on the
                    ' marker gives one piece more than it appears, so 3 markers give 4 pieces and
                    ' N = 3.
                    Dim NrObj As Integer = buff.Split(New String() {"Oggetto:"}, StringSplitOptions.None).Length - 1

                    ScriviComandoStorico(Space(15) & "Comando """ & ComandoDisegno.Descr & """ completato → Copiati N=" & NrObj.ToString() & " oggetti" & vbNewLine)

                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()
                End Try
                ' The command is cleared after the Finally with no redraw, since copying does not
                ' change the drawing.
                CancellaComando()

            Case "Incolla Dagli Appunti"
                Try
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()
                    ' Punto1 is passed as the paste reference point. If the paste throws, the
                    ' Finally restores the cursor, and the exception propagates before
                    ' CancellaComando is reached.
                    IncollaDagliAppunti(ComandoDisegno.Punto1)
                    ScriviComandoStorico(Space(15) & "Comando """ & ComandoDisegno.Descr & """ completato" & vbNewLine)

                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()
                End Try
                CancellaComando()

            ' The five ordering commands share one body and dispatch again on Descr to the
            ' matching helper.
            Case "Porta Avanti", "Porta Indietro", "Porta in Primo Piano", "Porta in Secondo Piano", "Porta a Piano 0"

                Try
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()

                    ' ToList takes a snapshot of the selection, so the helpers work on a fixed
                    ' list.
                    Dim ThisObjColl As List(Of IOggettoDraw) = ModD3d25.OggettiSelezionati.ToList()
                    ' With nothing selected, the method returns from inside the Try. The Finally
                    ' restores the cursor, but the command is neither logged nor cleared.
                    If ThisObjColl.Count = 0 Then Return

                    Select Case ComandoDisegno.Descr
                        Case "Porta Avanti"
                            PortaAvanti(ThisObjColl)
                        Case "Porta Indietro"
                            PortaIndietro(ThisObjColl)
                        Case "Porta in Primo Piano"
                            PortaInPrimoPiano(ThisObjColl)
                        Case "Porta in Secondo Piano"
                            PortaInSecondoPiano(ThisObjColl)
                        Case "Porta a Piano 0"
                            PortaObjPiano0(ThisObjColl)
                    End Select

                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()

                End Try

                ScriviComandoStorico(Space(15) & "Comando """ & ComandoDisegno.Descr & """ completato" & vbNewLine)

                CancellaComando()

                refreshDraw()

            Case "Nascondi"
                ' Unlike the other selection commands, hiding runs without the wait-cursor block.
                NascondiOggettiSelezionati()
                ScriviComandoStorico(Space(15) & "Comando ""Nascondi"" Completato" & vbCr)

                CancellaComando()

                refreshDraw()

            ' Rotates the selection using Punto1 as the centre. Punto2 is copied into the value
            ' passed as Normale.
            Case "Ruota2Fase"
                Dim CentroRotaz As New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
                Dim Normale As New Point3D(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z)
                Try
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()
                    RuotaOggettiSelezionati(OggettiSelezionati, CentroRotaz, Normale)
                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()
                End Try

                ScriviComandoStorico(Space(15) & "Comando ""Ruota"" Completato" & vbCr)

                CancellaComando()

                refreshDraw()

            Case "Specchio2Fase"
                Try
                    Cursor.Current = Cursors.WaitCursor
                    Application.DoEvents()
                    ' The two points defining the mirror are copied into new Point3D values before
                    ' being passed on.
                    Dim Punto1specc As New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
                    Dim Punto2specc As New Point3D(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z)
                    ' Typing "S" or "s" in the command box passes True as the last argument of
                    ' SpecchiaOggettiSelezionati. Any other text, including an empty box, passes
                    ' False.
                    If FrmDraw.TxtComando.Text.ToUpper = "S" Then
                        SpecchiaOggettiSelezionati(OggettiSelezionati, Punto1specc, Punto2specc, True)
                    Else
                        SpecchiaOggettiSelezionati(OggettiSelezionati, Punto1specc, Punto2specc, False)
                    End If
                Finally
                    Cursor.Current = Cursors.Default
                    Application.DoEvents()
                End Try

                ' The log line and the clearing happen after the Finally, so they are skipped if
                ' mirroring throws.
                ScriviComandoStorico(Space(15) & "Comando ""Specchio"" Completato" & vbCr)

                CancellaComando()

                refreshDraw()

        End Select


    End Sub

End Module
