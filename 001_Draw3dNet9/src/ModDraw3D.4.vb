' Builds the command-line feedback for the active drawing command. Each call reads the command
' description in ModD3d25.ComandoDisegno and the left-click counter clickSin, appends prompt and
' echoed-point lines to the history through ModD3d25.ScriviComandoStorico, and sets the prompt
' label and input box on FrmDraw. On the first click of a named command it first clears
' selections, extend/trim previews and intersection segments, and resets the three command points
' to the origin, so each command starts from empty state. Curve, text and image commands finish
' inside this routine through a modal form followed by CancellaComando, and Zoom Tutto goes
' straight to EseguiComando. The routine relies on the caller to set clickSin and the points it
' echoes; it changes clickSin itself only for Sposta, Copia and Estrudi (back to 0) and for
' Incolla Dagli Appunti (to 1).
Option Explicit On
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports TORSALIN

Partial Module ModDraw3D


    ''' <summary>
    ''' Called once per command step with ComandoDisegno.Descr and clickSin already set; for
    ''' clickSin above 0 the point to echo must already be in Punto1, or in Punto2 for the second
    ''' step of arcs, polyhedra and composite objects.
    ''' </summary>
    Public Sub ScriviComando()

        ' A pending property edit is closed through EndProprieta before any new prompt, either
        ' because the flag says one is open or because the command itself starts with "Proprietà",
        ' so that edit is finished before the selections below are cleared.
        If ModUndoRedo.ProprietaInCorso OrElse ModD3d25.ComandoDisegno.Descr.StartsWith("Proprietà") Then
            ModUndoRedo.EndProprieta()
        End If

        ' Holds one history line at a time; each branch reassigns it before writing, so text never
        ' carries over between writes.
        Dim settore As String = ""

        ' The reset runs only when a command is actually named; with an empty description the
        ' current selection and previews are left as they are.
        If clickSin = 0 Then    ' se è il primo click resetta il punto di partenza + var temporanee

            ' The floating command card is hidden on every first click; of all the branches below,
            ' only Sposta, Copia and Estrudi show it again.
            CardCmd.Hide()

            If ModD3d25.ComandoDisegno.Descr <> "" Then
                FrmDraw.ContextMenuStripPicOverlay.Items.Clear()

                ' The selection is cleared only when it is not empty, so the combo box refill and
                ' the redraw are skipped when there is nothing to deselect.
                If ModD3d25.OggettiSelezionati.Count > 0 Then
                    ModD3d25.OggettiSelezionati.Clear()

                    FrmDraw.PopolaComboBoxOggettiSel()
                    refreshDraw()

                End If

                ' Vertex selection, extend/trim preview objects and targets, and intersection
                ' segments are all emptied so nothing from the previous command is drawn or reused
                ' by the new one.
                ModD3d25.VerticiSelezionati.Clear()
                ModEstendiTaglia.ObjPreview.Clear()
                ModEstendiTaglia.ObjPreviewAttivo = False
                ModEstendiTaglia.FacceTarget.Clear()
                ModEstendiTaglia.SegTarget.Clear()
                ModIntersect.SegmentiIntersezione.Clear()
                ModIntersect.SegmentiIntersezionePreview.Clear()

                ' All three command points go back to the origin; later echoes print these fields,
                ' so a step that runs without the caller setting them prints 0.00;0.00;0.00.
                ModD3d25.ComandoDisegno.Punto1 = New Point3D(0, 0, 0)
                ModD3d25.ComandoDisegno.Punto2 = New Point3D(0, 0, 0)
                ModD3d25.ComandoDisegno.Punto3 = New Point3D(0, 0, 0)

            End If

        End If

        ' Each branch writes history text and sets LblComando to the prompt for the next input;
        ' for most commands clickSin = 0 prints the command header and higher values echo the
        ' point just entered.
        Select Case ModD3d25.ComandoDisegno.Descr

            Case "Info Oggetti"
                ' Info Oggetti only writes its instructions, with no step that depends on
                ' clickSin.
                ModD3d25.ScriviComandoStorico(vbCr & "Comando:       Info Oggetti" & vbCr)
                ModD3d25.ScriviComandoStorico(Space(15) & "Spostare il mouse sull'oggetto per visualizzarne le relative info. <Esc> annulla comando" & vbCr)

            Case "ShowEntityDisplay"
                FrmDraw.ShowEntityDisplay()


            Case "", "Evidenzia"
                ' The empty command and Evidenzia both restore the idle prompt with a blank input
                ' box.
                FrmDraw.LblComando.Text = "Comando:"
                FrmDraw.TxtComando.Text = ""

            Case "Zoom Area"
                ' Zoom Area works in two steps: at 0 it asks for the first corner, and at any
                ' higher count it echoes that corner and asks for the second.
                Select Case clickSin

                    Case 0
                        ModD3d25.ScriviComandoStorico(vbCr & "Comando:       Zoom Area" & vbCr)
                        FrmDraw.LblComando.Text = "Primo Punto:"
                        FrmDraw.TxtComando.Text = ""
                    Case Else
                        ' Fifteen spaces line the echo up under the text after "Comando:". For
                        ' example, Punto1 = (3.5, -1, 0) is written as 3.50;-1.00;0.00, with the
                        ' decimal separator taken from the current culture.
                        ModD3d25.ScriviComandoStorico(Space(15) & "Primo Punto:   " & Format(ModD3d25.ComandoDisegno.Punto1.X, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Y, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Z, "0.00") & vbCr)

                        FrmDraw.LblComando.Text = "Secondo Punto:"
                        FrmDraw.TxtComando.Text = ""

                End Select

            Case "Zoom Tutto"
                ModD3d25.ScriviComandoStorico(vbCr & "Comando:       Zoom Tutto" & vbCr)
                ' Zoom Tutto needs no points, so after its history line it is executed at once
                ' with EseguiComando(False).
                EseguiComando(False)

            Case "Sposta", "Copia", "Estrudi"

                ' For Estrudi the header becomes "Comando:       Estrudi (Linee, Polilinee,
                ' Superfici, Curve, Cerchi, Archi) → selezionare Oggetti <Esc>annulla", while
                ' Sposta and Copia get only the selection hint.
                settore = "Comando:       " & ModD3d25.ComandoDisegno.Descr

                If ModD3d25.ComandoDisegno.Descr = "Estrudi" Then settore &= " (Linee, Polilinee, Superfici, Curve, Cerchi, Archi)"
                settore &= " → selezionare Oggetti <Esc>annulla" & vbCr

                ModD3d25.ScriviComandoStorico(vbCr & settore)

                FrmDraw.LblComando.Text = "Primo Punto: "
                ' clickSin and SetPointCardCmd are reset whatever step the caller was on, so these
                ' three commands always restart from object selection.
                clickSin = 0
                SetPointCardCmd = ""
                ' The card is moved onto the overlay picture box, both coordinate rows are emptied
                ' and painted white, and tab index 1 is selected before it is shown.
                With CardCmd
                    .Parent = FrmDraw.PictureBoxOverlay
                    .lblCmd.Text = ModD3d25.ComandoDisegno.Descr
                    .RichTextBox1.Text = "Selezionare Oggetti" & vbCrLf & "<Esc>: Annulla"
                    .TxtX1.Text = "" : .TxtY1.Text = "" : .TxtZ1.Text = ""
                    .TxtX1.BackColor = Color.White : .TxtY1.BackColor = Color.White : .TxtZ1.BackColor = Color.White
                    .TxtX2.Text = "" : .TxtY2.Text = "" : .TxtZ2.Text = ""
                    .TxtX2.BackColor = Color.White : .TxtY2.BackColor = Color.White : .TxtZ2.BackColor = Color.White
                    .TabControl1.SelectedIndex = 1
                    .Show()
                    ' The position is applied after Show and read from the saved settings, with
                    ' negative stored values clamped to 0 so the card does not start beyond the
                    ' left or top edge.
                    .Left = CInt(If(My.Settings.CardCmdLeft >= 0, My.Settings.CardCmdLeft, 0))
                    .Top = CInt(If(My.Settings.CardCmdTop >= 0, My.Settings.CardCmdTop, 0))
                End With

            Case "Disegna Curva"

                ' Curve, text and image commands have two steps: at 0 the header and prompt are
                ' written, and any later click echoes Punto1 and opens the matching editor form.
                If clickSin = 0 Then

                    settore = "Comando:       " & ModD3d25.ComandoDisegno.Descr & vbCr
                    ModD3d25.ScriviComandoStorico(vbCr & settore)

                    FrmDraw.LblComando.Text = "Punto di Ancoraggio:"

                Else
                    settore = Space(15) & "Punto di Ancoraggio:" & Format(ModD3d25.ComandoDisegno.Punto1.X, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Y, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Z, "0.00") & vbCr
                    ModD3d25.ScriviComandoStorico(settore)

                    settore = Space(15) & " → specificare Equazioni e Parametri della Curva <Esc>annulla" & vbCr
                    ModD3d25.ScriviComandoStorico(settore)

                    FrmDraw.LblComando.Text = "Comando:"
                    FrmDraw.TxtComando.Text = ""

                    ' The form is shown modally, so the lines after ShowDialog run only after the
                    ' user closes it. A form opened with ShowDialog is not disposed on close,
                    ' hence the explicit Dispose. CancellaComando and refreshDraw then run
                    ' whatever the user did in the form.
                    Dim Curva As New FrmCurva With {
                        .IDCurva = -1
                    }
                    Curva.ShowDialog()
                    Curva.Dispose()

                    CancellaComando()
                    refreshDraw()
                End If


            Case "Disegna Testo"

                ' Same two-step pattern as the curve, but the first step already asks for the
                ' position, and the anchor echo is labelled "Posizione:".
                If clickSin = 0 Then
                    settore = "Comando:       " & ModD3d25.ComandoDisegno.Descr & vbCr
                    ModD3d25.ScriviComandoStorico(vbCr & settore)
                    settore = Space(15) & " → specificare Posizione <Esc>annulla" & vbCr
                    ModD3d25.ScriviComandoStorico(settore)

                    FrmDraw.LblComando.Text = "Posizione:"

                Else
                    settore = Space(15) & "Posizione:" & Format(ModD3d25.ComandoDisegno.Punto1.X, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Y, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Z, "0.00") & vbCr
                    ModD3d25.ScriviComandoStorico(settore)
                    FrmDraw.LblComando.Text = "Comando:"
                    FrmDraw.TxtComando.Text = ""

                    Dim Testo As New FrmTesto With {
                        .IDTesto = -1
                    }
                    Testo.ShowDialog()
                    Testo.Dispose()

                    CancellaComando()

                    refreshDraw()

                End If

            Case "Disegna Immagine"

                ' Identical to the text branch apart from the form opened; the image form also
                ' receives -1 as its ID.
                If clickSin = 0 Then
                    settore = "Comando:       " & ModD3d25.ComandoDisegno.Descr & vbCr
                    ModD3d25.ScriviComandoStorico(vbCr & settore)
                    settore = Space(15) & " → specificare Posizione <Esc>annulla" & vbCr
                    ModD3d25.ScriviComandoStorico(settore)

                    FrmDraw.LblComando.Text = "Posizione:"

                Else
                    settore = Space(15) & "Posizione:" & Format(ModD3d25.ComandoDisegno.Punto1.X, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Y, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Z, "0.00") & vbCr
                    ModD3d25.ScriviComandoStorico(settore)
                    FrmDraw.LblComando.Text = "Comando:"
                    FrmDraw.TxtComando.Text = ""

                    Dim Immagine As New FrmImmagine With {
                        .IDImmagine = -1
                    }
                    Immagine.ShowDialog()
                    Immagine.Dispose()

                    CancellaComando()

                    refreshDraw()

                End If

            Case "Incolla Dagli Appunti"
                ' Here each history line ends with vbCr and vbLf, whereas the other branches end
                ' with vbCr alone.
                ModD3d25.ScriviComandoStorico(vbCr & "Comando:       " & ModD3d25.ComandoDisegno.Descr & vbCr & vbLf)
                ModD3d25.ScriviComandoStorico(Space(15) & "→ specificare Punto di Inserimento <Esc>annulla" & vbCr & vbLf)
                FrmDraw.LblComando.Text = "Punto di Inserimento:"
                ' clickSin is set to 1 here, so a later call for this command is no longer a first
                ' click and the reset block above does not run again.
                clickSin = 1

            Case "Estendi", "Taglia"
                ' Estendi and Taglia share one flow; only the header wording differs, and later
                ' clicks echo Punto1 and ask for the second point.
                Select Case clickSin

                    Case 0
                        If ModD3d25.ComandoDisegno.Descr = "Estendi" Then
                            settore = "Comando:       " & ModD3d25.ComandoDisegno.Descr & " → selezionare Oggetti Target a cui Estendere <Esc>annulla"
                        Else
                            settore = "Comando:       " & ModD3d25.ComandoDisegno.Descr & " → selezionare Oggetti Target rispetto cui Tagliare <Esc>annulla"
                        End If
                        settore &= vbCr

                        ModD3d25.ScriviComandoStorico(vbCr & settore)

                        FrmDraw.LblComando.Text = "Primo Punto:"
                        FrmDraw.TxtComando.Text = ""

                    Case Else
                        settore = Space(15)
                        settore &= "Primo Punto:   " & Format(ModD3d25.ComandoDisegno.Punto1.X, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Y, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Z, "0.00") & vbCr
                        ModD3d25.ScriviComandoStorico(settore)

                        FrmDraw.LblComando.Text = "Secondo Punto:"
                        FrmDraw.TxtComando.Text = ""


                End Select

            Case "Distanza/Angolo"

                ' Distanza/Angolo asks for a first point, then echoes it and asks for the second;
                ' unlike the other branches, the second step does not clear TxtComando.
                Select Case clickSin

                    Case 0

                        settore = "Comando:       " & ModD3d25.ComandoDisegno.Descr
                        settore &= " → specificare Primo Punto <Esc>annulla"
                        settore &= vbCr

                        ModD3d25.ScriviComandoStorico(vbCr & settore)

                        FrmDraw.LblComando.Text = "Primo Punto:"
                        FrmDraw.TxtComando.Text = ""

                    Case Else
                        settore = Space(15)
                        settore &= "Primo Punto:   " & Format(ModD3d25.ComandoDisegno.Punto1.X, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Y, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Z, "0.00") & vbCr
                        ModD3d25.ScriviComandoStorico(settore)

                        FrmDraw.LblComando.Text = "Secondo Punto:"

                End Select

            ' Drawing and object-editing commands share one prompt scheme. After the first click,
            ' only names beginning with "Disegna" get an echo line and a new label here.
            Case "Disegna Linea",
                "Disegna Polilinea",
                "Disegna Superficie",
                "Disegna Cerchio",
                "Disegna Arco",
                "Disegna Cubo",
                "Disegna Sfera",
                "Disegna Cilindro",
                "Disegna Piramide",
                "Disegna Cono",
                "Disegna Parallelepipedo",
                "Disegna Poliedro",
                "Disegna OggettoComposto",
                "Cancella",
                "Ruota",
                "Specchio",
                "Stira",
                "Scala",
                "Proprietà",
                "Esplodi",
                "Copia Negli Appunti",
                "Porta Avanti",
                "Porta Indietro",
                "Disegna Quota",
                "Porta in Primo Piano",
                "Porta in Secondo Piano",
                "Porta a Piano 0",
                "Nascondi",
                "Mostra Intersezioni"


                Select Case clickSin
                    Case 0

                        settore = "Comando:       " & ModD3d25.ComandoDisegno.Descr
                        ' Left takes the first seven characters. For example, "Cancella" gets "→
                        ' selezionare Oggetti" appended, while "Disegna Linea" gets nothing
                        ' appended because neither of the two specific checks below matches it.
                        If Left(ModD3d25.ComandoDisegno.Descr, 7) <> "Disegna" Then settore &= " → selezionare Oggetti <Esc>annulla"
                        If ModD3d25.ComandoDisegno.Descr = "Disegna Poliedro" Then settore &= " → selezionare Superfici/Facce con cui assemblare Poliedro <Esc>annulla"
                        If ModD3d25.ComandoDisegno.Descr = "Disegna OggettoComposto" Or ModD3d25.ComandoDisegno.Descr = "Importa OggettoComposto" Then settore &= " → specificare Punto Base <Esc>annulla"

                        settore &= vbCr
                        ModD3d25.ScriviComandoStorico(vbCr & settore)

                        ' The first label depends on what the shape needs first: a start point, a
                        ' base point, a centre or a position. Editing commands get an empty label
                        ' because they begin with object selection.
                        If Left(ModD3d25.ComandoDisegno.Descr, 7) = "Disegna" Then
                            Select Case ModD3d25.ComandoDisegno.Descr
                                Case "Disegna Linea", "Disegna Polilinea", "Disegna Superficie", "Disegna Quota"
                                    FrmDraw.LblComando.Text = "Dal Punto:"
                                Case "Disegna Poliedro"
                                    FrmDraw.LblComando.Text = "Primo Punto:"
                                Case "Disegna OggettoComposto" : FrmDraw.LblComando.Text = "Punto Base:"
                                Case "Disegna Cerchio",
                                "Disegna Arco",
                                "Disegna Sfera",
                                "Disegna Cilindro",
                                "Disegna Cono",
                                "Importa OggettoComposto"
                                    FrmDraw.LblComando.Text = "Centro:"
                                Case "Disegna Cubo",
                                "Disegna Piramide",
                                "Disegna Parallelepipedo"
                                    FrmDraw.LblComando.Text = "Posizione:"

                            End Select

                        Else
                            FrmDraw.LblComando.Text = ""
                        End If
                        FrmDraw.TxtComando.Text = ""

                    Case Else
                        ' On later clicks, editing commands in this group write no history line
                        ' and keep their label; only the focus change at the end still applies to
                        ' them.
                        If Left(ModD3d25.ComandoDisegno.Descr, 7) = "Disegna" Then

                            settore = Space(15)
                            Select Case ModD3d25.ComandoDisegno.Descr
                                Case "Disegna Linea", "Disegna Polilinea", "Disegna Superficie", "Disegna Quota"
                                    ' For line-like commands, clickSin 1 echoes "Dal Punto" and
                                    ' any higher value echoes "Al Punto", so a polyline with four
                                    ' vertices logs one Dal Punto line and three Al Punto lines.
                                    If clickSin = 1 Then
                                        settore &= "Dal Punto:     "
                                    Else
                                        settore &= "Al Punto:      "
                                    End If
                                Case "Disegna Poliedro", "Sposta", "Copia", "Estrudi", "Cancella", "Stira", "Scala", "Proprietà", "Esplodi", "Copia Negli Appunti", "Porta Avanti", "Porta Indietro", "Porta in Primo Piano", "Porta in Secondo Piano", "Porta a Piano 0", "Nascondi", "Mostra Intersezioni" : settore &= "Primo Punto:   "
                                Case "Ruota", "Specchio" : settore &= "Punto Base:    "
                                Case "Disegna Cerchio", "Disegna Sfera", "Disegna Cilindro", "Disegna Cono" : settore &= "Centro:        "
                                Case "Disegna Arco"
                                    ' For an arc, the first echo is the centre and the next is the
                                    ' start point.
                                    If clickSin = 1 Then
                                        settore &= "Centro:        "
                                    Else
                                        settore &= "Punto Iniziale:"
                                    End If
                                Case "Disegna OggettoComposto"
                                    ' For a composite object, the first echo is the base point and
                                    ' any later one is labelled "Primo Punto".
                                    If clickSin = 1 Then
                                        settore &= "Punto Base:    "
                                    Else
                                        settore &= "Primo Punto:   "
                                    End If
                                Case "Disegna Cubo", "Disegna Piramide", "Disegna Parallelepipedo" : settore &= "Posizione:     "
                            End Select


                            ' Example: Disegna Arco at clickSin 1 writes "Centro:" followed by
                            ' Punto1, and at clickSin 2 writes "Punto Iniziale:" followed by the
                            ' coordinates of Punto2. The same Punto2 rule applies to Disegna
                            ' Poliedro and Disegna OggettoComposto.
                            If (ModD3d25.ComandoDisegno.Descr = "Disegna Arco" Or ModD3d25.ComandoDisegno.Descr = "Disegna Poliedro" Or ModD3d25.ComandoDisegno.Descr = "Disegna OggettoComposto") And clickSin = 2 Then
                                settore &= Format(ModD3d25.ComandoDisegno.Punto2.X, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto2.Y, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto2.Z, "0.00") & vbCr
                            Else
                                settore &= Format(ModD3d25.ComandoDisegno.Punto1.X, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Y, "0.00") & ";" & Format(ModD3d25.ComandoDisegno.Punto1.Z, "0.00") & vbCr
                            End If
                            ' Once the composite object's base point is echoed, an extra line asks
                            ' for the objects that make up the composite.
                            If ModD3d25.ComandoDisegno.Descr = "Disegna OggettoComposto" And clickSin = 1 Then settore &= "               → selezionare Oggetti con cui assemblare Oggetto Composto <Esc>annulla" & vbCr

                            ModD3d25.ScriviComandoStorico(settore)

                            ' After the echo, the label is set to the prompt for the next value,
                            ' chosen by command and current step.
                            Select Case ModD3d25.ComandoDisegno.Descr
                                Case "Disegna Linea",
                                "Disegna Polilinea",
                                "Disegna Superficie", "Disegna Quota"
                                    FrmDraw.LblComando.Text = "Al Punto:"

                                Case "Sposta",
                                    "Copia",
                                    "Estrudi",
                                    "Disegna Poliedro",
                                    "Cancella",
                                    "Specchio",
                                    "Stira",
                                    "Scala",
                                    "Proprietà",
                                    "Esplodi",
                                    "Copia Negli Appunti",
                                    "Porta Avanti",
                                    "Porta Indietro",
                                    "Porta in Primo Piano",
                                    "Porta in Secondo Piano",
                                    "Porta a Piano 0",
                                    "Nascondi",
                                    "Mostra Intersezioni"
                                    FrmDraw.LblComando.Text = "Secondo Punto:"

                                Case "Disegna OggettoComposto"
                                    ' For a composite object, step 1 asks for the first point and
                                    ' every later step asks for the second.
                                    If clickSin = 1 Then
                                        FrmDraw.LblComando.Text = "Primo Punto:"
                                    Else
                                        FrmDraw.LblComando.Text = "Secondo Punto:"
                                    End If

                                Case "Ruota"
                                    FrmDraw.LblComando.Text = "Angolo Rotazione:"

                                Case "Disegna Cerchio",
                                    "Disegna Sfera"
                                    FrmDraw.LblComando.Text = "Raggio: "

                                Case "Disegna Arco"
                                    ' For an arc, step 1 asks for the start point and any later
                                    ' step asks for the end point.
                                    If clickSin = 1 Then
                                        FrmDraw.LblComando.Text = "Punto Iniziale: "
                                    Else
                                        FrmDraw.LblComando.Text = "Punto Finale: "
                                    End If

                                Case "Disegna Cilindro",
                                    "Disegna Cono"
                                    ' For cylinder and cone, step 1 asks for the radius and later
                                    ' steps ask for the height; the pyramid below follows the same
                                    ' pattern with base side then height.
                                    If clickSin = 1 Then
                                        FrmDraw.LblComando.Text = "Raggio: "
                                    Else
                                        FrmDraw.LblComando.Text = "Altezza: "
                                    End If

                                Case "Disegna Piramide"
                                    If clickSin = 1 Then
                                        FrmDraw.LblComando.Text = "Lato Base: "
                                    Else
                                        FrmDraw.LblComando.Text = "Altezza: "
                                    End If
                                ' A cube needs only one more input, its second vertex, whatever
                                ' the step.
                                Case "Disegna Cubo"
                                    FrmDraw.LblComando.Text = "2° Vertice: "

                                Case "Disegna Parallelepipedo"
                                    ' For a box, step 1 asks for the length, step 2 for the width,
                                    ' and step 3 or higher for the height.
                                    If clickSin = 1 Then
                                        FrmDraw.LblComando.Text = "Lunghezza: "
                                    ElseIf clickSin = 2 Then
                                        FrmDraw.LblComando.Text = "Larghezza: "
                                    Else
                                        FrmDraw.LblComando.Text = "Altezza: "
                                    End If
                            End Select

                            FrmDraw.TxtComando.Text = ""

                        End If

                End Select


            Case Else
                ' An unrecognised description shows a warning box and writes no history line;
                ' focus still moves to the input box below.
                MsgBox("Comando non riconosciuto: " & ModD3d25.ComandoDisegno.Descr, MsgBoxStyle.Exclamation, "Errore Comando")
        End Select

        ' Focus returns to the command box on every path, so typed coordinates or values go there
        ' without an extra click.
        FrmDraw.TxtComando.Select()

    End Sub


End Module
