' Edits a single surface in a dialog. The surface has an outline vertex list, an interior vertex
' list, line style, line colour, line thickness and a fill mode that is transparent,
' semi-transparent, opaque or image. Load either picks the surface with IDSuperficie from
' Superfici or creates a new one, keeps a serialised snapshot in serAnte, and sets up the
' DrawContext view. Every handler then changes that Superficie directly, sets datiModificati and
' invalidates PicSup, whose Paint projects and draws it through ModD3d25. Button1's text selects
' add, modify or delete, each with an undo step and a database write. FormClosing decides, through
' MantieniFrmAttivo and datiModificati, whether to refuse the close, ask before discarding, or
' restore the surface's fields from the database.
Imports TORSALIN

Public Class FrmSuperficie
    'Dichiarazioni a livello di modulo
    '
    Dim Superficie As New Superficie
    ''' <summary>
    ''' Set by the caller before the form loads. A value of -1 or less makes Load create a new
    ''' surface. Any larger value selects the surface with that ID and is used as the key for the
    ''' database delete.
    ''' </summary>
    Public IDSuperficie As Integer = -1 ' Identificativo ID per associazione con record DB.
    ''' <summary>
    ''' Every edit handler sets this to True. Load clears it after filling the controls, and Button1
    ''' clears it after a successful registration. FormClosing asks before discarding while it is
    ''' True.
    ''' </summary>
    Dim datiModificati As Boolean = False
    ''' <summary>
    ''' Set to True by the point-panel cancel buttons and by Button1 while a panel is open. Only
    ''' Button2 and Button1's registering branch reset it, so until one of them runs, FormClosing
    ''' refuses every close.
    ''' </summary>
    Dim MantieniFrmAttivo As Boolean = False    ' = true evita chiusura se pressionato pulsante ANNULLA
    '
    Private DC As New DrawContext
    ''' <summary>
    ''' Snapshot of the surface as it was at Load. The handlers edit Superficie itself, so Button1
    ''' needs this string to record the state before the change for undo.
    ''' </summary>
    Dim serAnte As String = ""  ' Stringa per Undo/Redo
    '
    '
    '
    Private Sub TSadd_Click(sender As Object, e As EventArgs) Handles TSadd.Click
        'pulsante ripulisce i campi, più impostazioni varie
        Label6.Text = ListView1.Items.Count + 1
        ' BtnRegPunto_Click chooses add, modify or remove from this text.
        BtnRegPunto.Text = "Aggiungi"
        Panel5.Visible = True
        ' Enter and Esc are redirected to the point panel while it is open; BtnAnnullaPunto_Click
        ' or BtnRegPunto_Click give them back.
        AcceptButton = BtnRegPunto
        CancelButton = BtnAnnullaPunto
        TSpunti.Visible = False
        TextBox1.Text = "" : TextBox2.Text = "" : TextBox3.Text = "" : TextBox1.Select()
    End Sub

    Private Sub CBtipoLin_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBtipoLin.SelectedIndexChanged
        datiModificati = True
        ' Also fires when MostraDatiSuperficie fills the combo during Load. That is why Load
        ' clears datiModificati afterwards.
        Superficie.TipoLinea = CBtipoLin.Text
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            Superficie.ColoreLinea = ColorDialog1.Color
            Button3.BackColor = Superficie.ColoreLinea
            PicSup.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        ' Non-numeric text, such as an empty box while typing, is ignored and the previous
        ' thickness is kept.
        If IsNumeric(TextBox5.Text) Then
            Superficie.SpessoreLinea = CSng(TextBox5.Text)
            PicSup.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        datiModificati = True
        'Trasparente
        ImpostaCampitura("Trasparente")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        datiModificati = True
        'Semitrasparente
        ImpostaCampitura("Semitrasparente")
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        datiModificati = True
        'Opaco
        ImpostaCampitura("Opaco")
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ' Only opens the image panel, filled in from the current image spec. The fill mode changes
        ' to image only when BtnApply is pressed.
        datiModificati = True
        'Immagine
        Dim FS As String() = {}
        'Procedura semplificata
        Dim Immag As String = Superficie.Immagine
        ' The spec has the form file;scaleX;scaleY;alpha;layout, as written by BtnApply_Click.
        ' Missing trailing parts keep the defaults below.
        If Not String.IsNullOrEmpty(Immag) Then
            Dim scx As Single = 1.0F
            Dim scy As Single = 1.0F
            Dim gradT As Single = 0.0F
            Dim layout As String = ""   ' File; (scalaX; scalaY; gradT; Layout)
            FS = Immag.Split(";"c)
            If FS.Length > 0 Then TxtFileImmagine.Text = FS(0)
            ' For example, "a.png;2,00;1,50;0,00;Stira" gives scx 2, scy 1.5, gradT 0 and layout
            ' "Stira". The parts are converted implicitly from text.
            If FS.Length > 1 Then scx = FS(1)
            If FS.Length > 2 Then scy = FS(2)
            If FS.Length > 3 Then gradT = FS(3)
            If FS.Length > 4 Then layout = FS(4)
            ' A zero or negative scale falls back to 1, the same rule BtnApply_Click applies.
            If scx <= 0 Then scx = 1.0F
            If scy <= 0 Then scy = 1.0F

            TxtScalaXImg.Text = scx
            TxtScalaYImg.Text = scy
            TxtAlfaImg.Text = gradT
            CmbImageLayout.Text = layout
        End If
        '
        AcceptButton = BtnApply
        ' With no cancel button, Esc does nothing while the image panel is open; BtnApply is the
        ' way to close it.
        CancelButton = Nothing
        PanelImmagine.Visible = True
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        'Colore riempimento
        ColorDialog1.Color = Button4.BackColor
        ColorDialog1.FullOpen = True    ' permette di inserire colori personalizzati
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            Superficie.ColoreRiempimento = ColorDialog1.Color
            Button4.BackColor = Superficie.ColoreRiempimento
            PicSup.Invalidate()
            datiModificati = True
        End If
    End Sub

    ''' <summary>
    ''' Keeps the four fill toggle buttons, the description box and Superficie.Campitura in step, so
    ''' that exactly one toggle is checked.
    ''' </summary>
    Private Sub ImpostaCampitura(ByVal Tipo As String)
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False
        Select Case Tipo
            Case "Trasparente"
                ToolStripButton1.Checked = True
            Case "Semitrasparente"
                ToolStripButton2.Checked = True
            Case "Opaco"
                ToolStripButton3.Checked = True
            ' Any value other than the three named modes checks the image toggle, including an
            ' unknown stored Campitura.
            Case Else
                ToolStripButton4.Checked = True
        End Select
        ' Only the exact value "Immagine" shows the image spec in brackets; any other value is
        ' shown as it is.
        If Tipo = "Immagine" Then
            TxtCampituraOggetti.Text = Tipo & " (" & Superficie.Immagine & ")"
        Else
            TxtCampituraOggetti.Text = Tipo
        End If
        Superficie.Campitura = Tipo
        PicSup.Invalidate()
    End Sub

    '
    '
    '
    Private Sub PicSup_MouseDown(sender As Object, e As MouseEventArgs) Handles PicSup.MouseDown
        ' Only the left button starts a rotation drag; MouseUp ends it.
        If e.Button = MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub PicSup_MouseMove(sender As Object, e As MouseEventArgs) Handles PicSup.MouseMove
        If DC.isDragging Then
            ' Pixel movement since the last event, at 0.5 degrees per pixel. For example, dragging
            ' 20 px right adds 10 degrees to angRotY.
            Dim dx = e.X - DC.lastMousePos.X
            Dim dy = e.Y - DC.lastMousePos.Y

            ' aggiorna angoli (sensibilità sotto controllo)
            DC.angRotY += dx * 0.5F      ' trascinamento lungo X → rotazione attorno a Y
            DC.angRotX += dy * 0.5F      ' trascinamento lungo Y → rotazione attorno a X

            ' mantieni angoli in [0..360)
            DC.angRotX = (DC.angRotX + 360.0) Mod 360.0
            DC.angRotY = (DC.angRotY + 360.0) Mod 360.0
            DC.angRotZ = (DC.angRotZ + 360.0) Mod 360.0

            DC.lastMousePos = e.Location
            PicSup.Invalidate()
        End If
    End Sub

    Private Sub PicSup_MouseUp(sender As Object, e As MouseEventArgs) Handles PicSup.MouseUp
        If e.Button = MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    ''' <summary>
    ''' Zooms around the cursor: the point under the mouse stays in place while the scale changes by
    ''' 10% per wheel step.
    ''' </summary>
    Private Sub PicSup_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicSup.MouseWheel
        ' --- conserva lo zoom prima del cambio ---
        Dim oldZoom As Double = DC.percZoom

        ' offset della tela rispetto al puntatore
        Dim offX As Double = e.X - DC.X0
        ' The vertical offset is taken as Y0 - e.Y because screen Y grows downward.
        Dim offY As Double = DC.Y0 - e.Y

        ' --- nuovo zoom ---
        If e.Delta > 0 Then
            DC.percZoom *= 1.1F  ' zoom in
        Else
            DC.percZoom *= 0.9F  ' zoom out
        End If

        ' --- limiti in percentuale ---
        If DC.percZoom <= percZoomMin Then
            Beep() : DC.percZoom = percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep() : DC.percZoom = 100000.0
        End If

        ' --- nuova origine tale da mantenere il punto sotto il mouse ---
        DC.X0 = e.X - offX * (DC.percZoom / oldZoom)
        DC.Y0 = e.Y + offY * (DC.percZoom / oldZoom)

        PicSup.Invalidate()
    End Sub

    Private Sub PicSup_Paint(sender As Object, e As PaintEventArgs) Handles PicSup.Paint
        ' The drawing routines paint through DC.Output, so it must point to this paint's Graphics
        ' before they are called.
        DC.Output = e.Graphics
        ' With no vertices the background is not cleared and nothing is drawn.
        If Superficie.Vertici.Count > 0 Then
            e.Graphics.Clear(My.Settings.ColoreSfondo)
        End If
        DisegnaSupInAnteprima(e.Graphics, PicSup.Size)
    End Sub

    Private Sub DisegnaSupInAnteprima(ByVal g As Graphics, ByVal area As Size)
        ' At least one vertex is needed because the origin line below reads Vertici(0).
        If Superficie.Vertici.Count > 0 Then
            ' Any exception during drawing is caught and ignored, so Paint does not throw; the
            ' preview may then be only partly drawn.
            Try
                ' Disegna Reticolo
                ModD3d25.DisegnaGrigliaPianoZ(DC)
                '
                ' Disegna Linea e Triangoli
                Dim facce3d As New HashSet(Of Faccia3D)()
                ' The faces generated by the surface are projected with the current view into
                ' facce3d.
                ModD3d25.ProiettaFacce(facce3d, Superficie.GeneraFacce(-1), DC)
                '
                ' Luce
                Dim lucex As Single = My.Settings.LuceX
                Dim lucey As Single = My.Settings.LuceY
                Dim lucez As Single = My.Settings.LuceZ
                ' A light position of all zeros in the settings means the light follows the view;
                ' it is computed from the three rotation angles.
                If lucex = 0 And lucey = 0 And lucez = 0 Then
                    Dim lucePos As Point3D = ModD3d25.CalcolaPosizioneLuceDallaVista(CSng(DC.angRotX), CSng(DC.angRotY), CSng(DC.angRotZ), 100.0F, 100.0F, 100.0F)
                    lucex = lucePos.X
                    lucey = lucePos.Y
                    lucez = lucePos.Z
                End If
                DC.LuceX = lucex
                DC.LuceY = lucey
                DC.LuceZ = lucez
                '
                ' Oggetto Attivo=0 --> Non disegna punti intermedi
                OggettoAttivo = Nothing
                ' Hidden faces are kept only when mostraNascoste is set. The remaining faces are
                ' drawn in descending MediaZ order, so faces drawn later cover those drawn
                ' earlier.
                Dim lstFacce = facce3d.Where(Function(f) f.mostraNascoste OrElse f.Visibile).ToList()
                For Each facc As Faccia3D In lstFacce.OrderByDescending(Function(fx) fx.MediaZ)
                    ' A face with fewer than two projected points is skipped.
                    If facc.Punti2D IsNot Nothing AndAlso facc.Punti2D.Length > 1 Then
                        ModD3d25.DisegnaFaccia(facc, DC)
                    End If
                Next
                '
                ' Disegna punti e linee
                OggettoAttivo = Superficie
                ModD3d25.DisegnaScriviVertici(Superficie.Vertici, DC)
                '
                ' Prepara assi
                Dim CentroAssi As New Point3D(0, 0, 0)
                If DC.DisAssi Then    ' Disegna Assi
                    ModD3d25.DisegnaAssi(CentroAssi, 3.0F, DC)
                End If
                '
                ' Disegna una linea da origine a primo vertice
                Dim O As PointF = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(CentroAssi, DC), DC)
                Dim P As PointF = ModD3d25.Proietta(ModD3d25.Ruota3Dglobale(Superficie.Vertici(0), DC), DC)
                DC.Output.DrawLine(Pens.LightGray, O, P)
                '
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A typed dot is replaced with a comma, so decimals are entered with a comma before IsNumeric
    ''' and the text conversions read them.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TxtScalaYImg.KeyPress, TxtScalaXImg.KeyPress, TxtAlfaImg.KeyPress
        If e.KeyChar = "."c Then
            e.KeyChar = ","c
        End If
    End Sub

    'Dichiarazioni di funzioni aggiunte dall'utente
    '
    Private Sub TSMod_Click(sender As Object, e As EventArgs) Handles TSMod.Click
        'pulsante ripulisce i campi, più impostazioni varie
        Dim iR As Integer
        ' A selected row is required. Its index equals the index in Vertici because
        ' MostraDatiSuperficie and BtnRegPunto_Click keep the two in the same order.
        If ListView1.SelectedItems.Count = 0 Then
            'non ci sono elementi nella lista, esce senza far nulla
            MsgBox("Selezionare un vertice da modificare", MsgBoxStyle.Exclamation, "Modifica Vertice " & Text)
            Exit Sub
        Else
            iR = ListView1.SelectedItems(0).Index
        End If
        Label6.Text = iR + 1
        BtnRegPunto.Text = "Modifica"
        ' The format "0.######" shows up to six decimals without trailing zeros, so the values are
        ' shown close to their stored precision for editing.
        TextBox1.Text = Superficie.Vertici(iR).X.ToString("0.######") : TextBox2.Text = Superficie.Vertici(iR).Y.ToString("0.######") : TextBox3.Text = Superficie.Vertici(iR).Z.ToString("0.######")
        Panel5.Visible = True
        AcceptButton = BtnRegPunto
        CancelButton = BtnAnnullaPunto
        TSpunti.Visible = False
        TextBox1.Select()
    End Sub

    Private Sub TSdel_Click(sender As Object, e As EventArgs) Handles TSdel.Click
        Dim iR As Integer
        If ListView1.SelectedItems.Count = 0 Then
            'non ci sono elementi nella lista, esce senza far nulla
            MsgBox("Selezionare un vertice da rimuovere", MsgBoxStyle.Exclamation, "Rimuovi Vertice " & Text)
            Exit Sub
        Else
            iR = ListView1.SelectedItems(0).Index
        End If
        Label6.Text = iR + 1
        BtnRegPunto.Text = "Rimuovi"
        ' Three decimals are enough here because removal uses only the row number from Label6, not
        ' these values.
        TextBox1.Text = Format(Superficie.Vertici(iR).X, "0.000") : TextBox2.Text = Format(Superficie.Vertici(iR).Y, "0.000") : TextBox3.Text = Format(Superficie.Vertici(iR).Z, "0.000")
        Panel5.Visible = True
        AcceptButton = BtnRegPunto
        CancelButton = BtnAnnullaPunto
        TSpunti.Visible = False
        ' Focus goes to the confirm button, so Enter removes the vertex.
        BtnRegPunto.Select()
    End Sub

    Private Sub BtnAnnullaPunto_Click(sender As Object, e As EventArgs) Handles BtnAnnullaPunto.Click
        'chiude il pannello senza far nulla
        Panel5.Visible = False
        TSpunti.Visible = True
        ' Restores Enter and Esc to whichever panel is still open, or to the form's own buttons.
        If PanelImmagine.Visible Then
            AcceptButton = BtnApply : CancelButton = Nothing
        Else
            AcceptButton = Button1 : CancelButton = Button2
        End If
        ' The panel's button is the form's CancelButton, so its press can also start a form close;
        ' this flag makes FormClosing refuse that close.
        MantieniFrmAttivo = True
    End Sub

    Private Sub BtnRegPunto_Click(sender As Object, e As EventArgs) Handles BtnRegPunto.Click
        ' Any box that is not numeric leaves its coordinate at 0, so an empty Z box adds a vertex
        ' with Z = 0.
        Dim X As Decimal, Y As Decimal, Z As Decimal
        datiModificati = True
        If IsNumeric(TextBox1.Text) Then X = TextBox1.Text
        If IsNumeric(TextBox2.Text) Then Y = TextBox2.Text
        If IsNumeric(TextBox3.Text) Then Z = TextBox3.Text
        Dim NumVertice As Integer
        Select Case BtnRegPunto.Text
            Case "Aggiungi", "Inserisci", "Registra"
                Superficie.AggiungiVertice(X, Y, Z)
                ' Label6 is 1-based, so the new row sits at index NumVertice - 1. This matches the
                ' end of the list only because TSadd_Click set Label6 to Count + 1.
                NumVertice = Val(Label6.Text)
                ' ListView
                ListView1.Items.Add(NumVertice)
                ListView1.Items.Item(NumVertice - 1).SubItems.Add(X)
                ListView1.Items.Item(NumVertice - 1).SubItems.Add(Y)
                ListView1.Items.Item(NumVertice - 1).SubItems.Add(Z)
                ' The panel stays open for the next vertex. For example, after adding vertex 3 the
                ' label shows 4 and the boxes are cleared.
                Label6.Text = NumVertice + 1
                TextBox1.Text = "" : TextBox2.Text = "" : TextBox3.Text = "" : TextBox1.Focus()
            Case "Modifica", "Registra Modifica"
                ' Converts the 1-based label to the 0-based index shared by Vertici and ListView1.
                NumVertice = Val(Label6.Text) - 1
                Superficie.ModificaVertice(NumVertice, X, Y, Z)
                'List-view
                ListView1.Items(NumVertice).SubItems.Item(1).Text = X
                ListView1.Items(NumVertice).SubItems.Item(2).Text = Y
                ListView1.Items(NumVertice).SubItems.Item(3).Text = Z
                '
                'chiude il pannello
                Panel5.Visible = False
                TSpunti.Visible = True
            Case "Elimina", "Conferma Elimina", "Rimuovi"
                NumVertice = Val(Label6.Text) - 1
                Superficie.RimuoviVertice(NumVertice)
                ' List-View
                ListView1.Items.RemoveAt(NumVertice)
                ' The rows after the removed one are renumbered. For example, removing row 2 of 5
                ' turns the old rows 3, 4 and 5 into 2, 3 and 4.
                For i As Integer = NumVertice To ListView1.Items.Count - 1
                    ListView1.Items(i).Text = i + 1
                Next
                'chiude il pannello
                Panel5.Visible = False
                TSpunti.Visible = True
            Case Else
                MsgBox("Comando: " & BtnRegPunto.Text & " sconosciuto." & vbLf & "Contattare Delta Soft srl", MsgBoxStyle.Information, Text)
        End Select
        PicSup.Invalidate()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        'chiude il form senza registrare
        MantieniFrmAttivo = False
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' elabora il risultato dell'operazione e chiude
        If Panel5.Visible Then
            MsgBox("Confermare o annullare " & BtnRegPunto.Text & " Punto", MsgBoxStyle.Information, Button1.Text & " " & Text)
            MantieniFrmAttivo = True
        Else  ' se non è in pannello di inserimento e modifica punti chiude regolarmente
            MantieniFrmAttivo = False
            ' The operation comes from Button1's text, which is not set in this class.
            Select Case Button1.Text
                Case "Registra", "Inserisci", "Aggiungi"
                    ' A surface with fewer than 2 vertices is rejected, and the form stays open.
                    If Superficie.Vertici Is Nothing OrElse Superficie.Vertici.Count < 2 Then
                        MsgBox("La Superficie deve avere almeno 2 vertici.", MsgBoxStyle.Exclamation, "Attenzione")
                        Exit Sub
                    End If
                    ' During an undo or redo replay no new undo step is recorded. Otherwise
                    ' BeginRigo opens a step and AddCreatedPost stores the state after the add,
                    ' once the surface is in Superfici and the database.
                    If ModUndoRedo.UndoRedoInCorso Then
                        ModD3d25.Superfici.Add(Superficie)
                        DB_AggiungiSuperficie(Superficie, -1, Nothing)
                    Else
                        BeginRigo("Aggiungi Superficie")
                        ModD3d25.Superfici.Add(Superficie)
                        DB_AggiungiSuperficie(Superficie, -1, Nothing)
                        AddCreatedPost(Superficie)
                    End If
                Case "Modifica", "Registra Modifica"
                    If Superficie.Vertici Is Nothing OrElse Superficie.Vertici.Count < 2 Then
                        MsgBox("La Superficie deve avere almeno 2 vertici.", MsgBoxStyle.Exclamation, "Attenzione")
                        Exit Sub
                    End If
                    ' Property edits are also replayed without recording a step, like undo and
                    ' redo.
                    If ModUndoRedo.UndoRedoInCorso OrElse ModUndoRedo.ProprietaInCorso Then
                        DB_ModificaSuperficie(Superficie, Nothing)
                    Else
                        BeginRigo("Modifica Superficie")
                        ' The earlier state comes from the Load snapshot because Superficie
                        ' already holds the edited values. The current surface is used only if
                        ' there is no snapshot or it cannot be rebuilt.
                        If Not String.IsNullOrWhiteSpace(serAnte) Then
                            Dim ogg As IOggettoDraw = ModUndoRedo.OggettoFromString(serAnte)
                            If ogg IsNot Nothing Then
                                AddModifiedAnte(ogg)
                            Else
                                AddModifiedAnte(Superficie)
                            End If
                        Else
                            AddModifiedAnte(Superficie)
                        End If
                        ' The earlier state is recorded before the database write, and the later
                        ' state after it.
                        DB_ModificaSuperficie(Superficie, Nothing)
                        AddModifiedPost(Superficie)
                    End If
                ' A delete needs no vertex check. The database row is removed by IDSuperficie, and
                ' the earlier state is recorded before removal so that undo can recreate it.
                Case "Elimina", "Conferma Elimina", "Rimuovi"
                    'elimina la Superficie dalla Lista
                    If ModUndoRedo.UndoRedoInCorso Then
                        ModD3d25.Superfici.Remove(Superficie)
                        DB_EliminaSuperficie(IDSuperficie, Nothing)
                    Else
                        BeginRigo("Elimina Superficie")
                        If Not String.IsNullOrWhiteSpace(serAnte) Then
                            Dim ogg As IOggettoDraw = ModUndoRedo.OggettoFromString(serAnte)
                            If ogg IsNot Nothing Then
                                AddDeletedAnte(ogg)
                            Else
                                AddDeletedAnte(Superficie)
                            End If
                        Else
                            AddDeletedAnte(Superficie)
                        End If
                        ModD3d25.Superfici.Remove(Superficie)
                        DB_EliminaSuperficie(IDSuperficie, Nothing)
                    End If
                Case Else
                    MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare Delta Soft srl", MsgBoxStyle.Information, Text)
                    Exit Sub
            End Select
            ' Cleared so that the close below does not ask about unsaved changes.
            datiModificati = False
            Me.Close()
        End If
    End Sub

    Private Sub FrmSuperficie_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Locazione Form
        If My.Settings.FrmOggetti_Left > 0 Then Me.Left = My.Settings.FrmOggetti_Left : Me.Top = My.Settings.FrmOggetti_Top
        ' Locazione Panel
        PanelImmagine.Left = Panel3.Left : PanelImmagine.Top = Panel3.Top
        PanelImmagine.Visible = False
        '
        ' Dati passati nell'oggetto
        If IDSuperficie > -1 Then
            Superficie = Superfici.FirstOrDefault(Function(o As Superficie) o.ID = IDSuperficie)
            Me.Text = Me.Text & " #" & IDSuperficie.ToString
            ' Taken before any control can change the surface, so it holds the state that undo
            ' should restore.
            serAnte = OggettoToString(Superficie)  ' stato precedente (stringa)
        Else
            Superficie = New Superficie
            Me.Text = Me.Text & " #New"
            serAnte = ""   ' stato precedente ON DELETE (stringa)
        End If
        '
        ' ----------------------------------------------------
        ' Ricostruisce la visualizzazione grafica
        ' ----------------------------------------------------
        Dim ForzaAdattaZoom As Single = 30
        With DC
            ' Contesto di disegno
            .Output = Nothing
            .area = PicSup.Size
            .percZoom = ForzaAdattaZoom
            .xMouse = -10.0F
            .yMouse = -10.0F
            .angRotX = 300.0R
            .angRotY = 0.0R
            .angRotZ = 30.0R
            ' Griglia/Assi
            .passoGrid = My.Settings.passoGrid
            .zGrid = My.Settings.zGrid
            .xGridMin = My.Settings.xGridMin  ' Limiti del reticolo
            .yGridMin = My.Settings.yGridMin  ' Limiti del reticolo
            .xGridMax = My.Settings.xGridMax  ' Limiti del reticolo
            .yGridMax = My.Settings.yGridMax  ' Limiti del reticolo
            .DisAssi = My.Settings.DisAssi
        End With
        '
        ' Impostazione trasformazione dell'oggetto nel suo complesso
        Dim anc As Point3D = Ruota3Dglobale(AnchorOggetto(Superficie), DC)
        DC.X0 = 0.5 * PicSup.Width - anc.X * DC.percZoom   ' Sposta Origine
        ' The Y term is added because screen Y grows downward, the same convention the wheel
        ' handler uses.
        DC.Y0 = 0.5 * PicSup.Height + anc.Y * DC.percZoom      ' Sposta Origine

        MostraDatiSuperficie()
        ' Filling the controls fires their change handlers, so the modified flag is cleared only
        ' after that.
        datiModificati = False
    End Sub

    ''' <summary>
    ''' Fills the vertex lists and style controls from Superficie. Rows are numbered from 1 in the
    ''' same order as the underlying lists, which the vertex panels rely on.
    ''' </summary>
    Private Sub MostraDatiSuperficie()
        Dim Pt3Ret As Point3D
        With Superficie
            ' ListView
            ListView1.Items.Clear()
            For i As Integer = 0 To .Vertici.Count - 1
                ListView1.Items.Add(i + 1)
                Pt3Ret = .Vertici(i)
                ListView1.Items(i).SubItems.Add(Pt3Ret.X.ToString("0.######"))
                ListView1.Items(i).SubItems.Add(Pt3Ret.Y.ToString("0.######"))
                ListView1.Items(i).SubItems.Add(Pt3Ret.Z.ToString("0.######"))
            Next
            For i As Integer = 0 To .VerticiInt.Count - 1
                ListView2.Items.Add(i + 1)
                Pt3Ret = .VerticiInt(i)
                ListView2.Items(i).SubItems.Add(Pt3Ret.X.ToString("0.######"))
                ListView2.Items(i).SubItems.Add(Pt3Ret.Y.ToString("0.######"))
                ListView2.Items(i).SubItems.Add(Pt3Ret.Z.ToString("0.######"))
            Next
            CBtipoLin.Text = .TipoLinea
            TextBox5.Text = .SpessoreLinea.ToString("0.######")
            Button3.BackColor = .ColoreLinea
            Button4.BackColor = .ColoreRiempimento
            ' Syncs the fill toggles and the Campitura text to the stored mode.
            ImpostaCampitura(.Campitura)
        End With
    End Sub

    Private Sub FrmSuperficie_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The close is refused here whenever a point panel was last closed with its Chiudi button.
        ' Sotto Mono il Cancel del pulsante Chiudi del pannello (CancelButton) chiude la scheda prima del
        ' suo Click, che poi imposta MantieniFrmAttivo: qui si riconosce dal CancelButton del pannello.
        If MantieniFrmAttivo OrElse (DialogResult = DialogResult.Cancel AndAlso CancelButton IsNot Nothing AndAlso CancelButton IsNot Button2) Then
            ' mantieni attivo sempre, pressionato pulsante ANNULLA
            e.Cancel = True
        Else
            ' Sotto Mono il DialogResult OK del pulsante di registrazione chiude la scheda (FormClosing)
            ' prima del suo Click: chi registra non deve sentirsi chiedere di uscire senza salvare.
            If datiModificati AndAlso DialogResult <> DialogResult.OK Then
                ' Asks only when there are unsaved changes and the close is not an OK result.
                Dim risp As MsgBoxResult = MsgBox("Attenzione!" & vbCrLf & "I dati inseriti non sono stati registrati" & vbCrLf & "Confermare l'uscita senza salvare?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question)
                If risp = MsgBoxResult.No Then
                    e.Cancel = True
                    Exit Sub
                End If
                '
                ' Siccome non ha salvato il record non esiste. Attenzione non cancella nel DB ma rimette il vecchio contenuto in memoria
                If Me.IDSuperficie > -1 Then
                    Dim ObjDB As Superficie = DB_LeggiSuperficie(Me.IDSuperficie, Nothing)
                    If ObjDB IsNot Nothing Then
                        With Superficie
                            .Campitura = ObjDB.Campitura
                            .ColoreLinea = ObjDB.ColoreLinea
                            .ColoreRiempimento = ObjDB.ColoreRiempimento
                            .Immagine = ObjDB.Immagine
                            .SpessoreLinea = ObjDB.SpessoreLinea
                            .TipoLinea = ObjDB.TipoLinea
                            .Vertici = ObjDB.Vertici
                            .VerticiInt = ObjDB.VerticiInt
                        End With
                    Else
                        MsgBox("Attenzione!" & vbCrLf & "La Superficie specificata non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical, "Database Corrupted")
                    End If
                End If
            End If
            ' Salva la posizione del form
            My.Settings.FrmOggetti_Left = Me.Left : My.Settings.FrmOggetti_Top = Me.Top
            My.Settings.Save()
            OggettoAttivo = Nothing  ' Togliere oggetto attivo dalla visualizzazione
        End If
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' The file dialog starts in the image folder with the current file name preselected.
        OpenFileDialog1.InitialDirectory = DirFileImage
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' Only the bare file name is stored. The image is copied into DirFileImage, overwriting a
        ' file of the same name, unless it already comes from there. If the copy fails, the user
        ' is told and the previous name is kept.
        If OpenFileDialog1.FileName = "" Then Exit Sub
        If CopiaInDirFileImage(OpenFileDialog1.FileName, Text) Then TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
    End Sub

    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        ' Builds the spec file;scaleX;scaleY;alpha;layout with two decimals in the current
        ' culture. For example, "a.png" with scales "2" and "0" and an empty alpha gives
        ' "a.png;2,00;1,00;0,00;Stira" when a comma is the decimal separator.
        Dim file As String = TxtFileImmagine.Text
        Dim scX As Single = 1.0F
        Dim scY As Single = 1.0F
        Dim alfa As Single = 0.0F
        Dim layout As String = CmbImageLayout.Text
        If IsNumeric(TxtScalaXImg.Text) Then scX = CSng(TxtScalaXImg.Text)
        If IsNumeric(TxtScalaYImg.Text) Then scY = CSng(TxtScalaYImg.Text)
        If IsNumeric(TxtAlfaImg.Text) Then alfa = CSng(TxtAlfaImg.Text)
        ' As when the panel opens, a zero or negative scale becomes 1.
        If scX <= 0.0F Then scX = 1.0F
        If scY <= 0.0F Then scY = 1.0F
        file = file & ";" & Format(scX, "0.00") & ";" & Format(scY, "0.00") & ";" & Format(alfa, "0.00") & ";" & layout
        Superficie.Immagine = file
        ' Immagine is set first so the description box shows the new spec.
        ImpostaCampitura("Immagine")
        PicSup.Invalidate()
        '
        If Panel5.Visible Then
            AcceptButton = BtnRegPunto : CancelButton = BtnAnnullaPunto
        Else
            AcceptButton = Button1 : CancelButton = Nothing
        End If
        PanelImmagine.Visible = False
        datiModificati = True ' cambiando immagine devo registrare le modifiche.
    End Sub

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        ' Works the same as the modify button, so a selected row is required.
        TSMod_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub PicSup_Click(sender As Object, e As EventArgs) Handles PicSup.Click

    End Sub

    Private Sub CmbImageLayout_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.SelectedIndexChanged
        PicSup.Invalidate()
    End Sub

    Private Sub CmbImageLayout_TextChanged(sender As Object, e As EventArgs) Handles CmbImageLayout.TextChanged
        ' Highlights the scale boxes when the layout is "Stira".
        TxtScalaXImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, SystemColors.Window)
        TxtScalaYImg.BackColor = If(CmbImageLayout.Text = "Stira", Color.Lavender, SystemColors.Window)
    End Sub

    Private Sub TxtFileImmagine_TextChanged(sender As Object, e As EventArgs) Handles TxtFileImmagine.TextChanged
        ' This and the handlers below only repaint; Superficie.Immagine changes only when BtnApply
        ' is pressed.
        PicSup.Invalidate()
    End Sub

    Private Sub TxtScalaXImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaXImg.TextChanged
        PicSup.Invalidate()
    End Sub

    Private Sub TxtScalaYImg_TextChanged(sender As Object, e As EventArgs) Handles TxtScalaYImg.TextChanged
        PicSup.Invalidate()
    End Sub

    Private Sub TxtAlfaImg_TextChanged(sender As Object, e As EventArgs) Handles TxtAlfaImg.TextChanged
        PicSup.Invalidate()
    End Sub

    ''' <summary>
    ''' Works like BtnAnnullaPunto_Click, but for the interior-vertex panel.
    ''' </summary>
    Private Sub BtnAnnullaPint_Click(sender As Object, e As EventArgs) Handles BtnAnnullaPInt.Click
        'chiude il pannello senza far nulla
        Panel1.Visible = False
        TSpuntiInt.Visible = True
        If PanelImmagine.Visible Then
            AcceptButton = BtnApply : CancelButton = Nothing
        Else
            AcceptButton = Button1 : CancelButton = Button2
        End If
        ' Like the outline panel's cancel, this stops the close that the panel's CancelButton can
        ' start.
        MantieniFrmAttivo = True
    End Sub

    ''' <summary>
    ''' Mirrors BtnRegPunto_Click for the interior vertices: Label3 holds the 1-based number and
    ''' BtnRegPint's text chooses the action.
    ''' </summary>
    Private Sub BtnRegPint_Click(sender As Object, e As EventArgs) Handles BtnRegPint.Click
        Dim X As Decimal, Y As Decimal, Z As Decimal
        datiModificati = True
        ' A non-numeric box leaves its coordinate at 0.
        If IsNumeric(TextBox4.Text) Then X = TextBox4.Text
        If IsNumeric(TextBox6.Text) Then Y = TextBox6.Text
        If IsNumeric(TextBox7.Text) Then Z = TextBox7.Text
        Dim NumVertice As Integer
        Select Case BtnRegPint.Text
            Case "Aggiungi", "Inserisci", "Registra"
                Superficie.AggiungiVerticeInt(X, Y, Z)
                ' The new row sits at index NumVertice - 1 only because TSaddPInt_Click set Label3
                ' to Count + 1.
                NumVertice = Val(Label3.Text)
                ' ListView
                ListView2.Items.Add(NumVertice)
                ListView2.Items.Item(NumVertice - 1).SubItems.Add(X)
                ListView2.Items.Item(NumVertice - 1).SubItems.Add(Y)
                ListView2.Items.Item(NumVertice - 1).SubItems.Add(Z)
                ' The panel stays open for the next interior vertex.
                Label3.Text = NumVertice + 1
                TextBox4.Text = "" : TextBox6.Text = "" : TextBox7.Text = "" : TextBox4.Focus()
            Case "Modifica", "Registra Modifica"
                ' Converts the 1-based label to the 0-based index shared by VerticiInt and
                ' ListView2.
                NumVertice = Val(Label3.Text) - 1
                Superficie.ModificaVerticeInt(NumVertice, X, Y, Z)
                'List-view
                ListView2.Items(NumVertice).SubItems.Item(1).Text = X
                ListView2.Items(NumVertice).SubItems.Item(2).Text = Y
                ListView2.Items(NumVertice).SubItems.Item(3).Text = Z
                '
                'chiude il pannello
                Panel1.Visible = False
                TSpuntiInt.Visible = True
            Case "Elimina", "Conferma Elimina", "Rimuovi"
                NumVertice = Val(Label3.Text) - 1
                Superficie.RimuoviVerticeInt(NumVertice)
                ' List-View
                ListView2.Items.RemoveAt(NumVertice)
                ' The rows after the removed one are renumbered so the numbers stay 1-based and
                ' consecutive.
                For i As Integer = NumVertice To ListView2.Items.Count - 1
                    ListView2.Items(i).Text = i + 1
                Next
                'chiude il pannello
                Panel1.Visible = False
                TSpuntiInt.Visible = True
            Case Else
                MsgBox("Comando: " & BtnRegPint.Text & " sconosciuto." & vbLf & "Contattare Delta Soft srl", MsgBoxStyle.Information, Text)
        End Select
        PicSup.Invalidate()
    End Sub

    Private Sub TSaddPInt_Click(sender As Object, e As EventArgs) Handles TSaddPInt.Click
        'pulsante Aggiungi Punto Interno ripulisce i campi, più impostazioni varie
        Label3.Text = ListView2.Items.Count + 1
        BtnRegPint.Text = "Aggiungi"
        Panel1.Visible = True
        AcceptButton = BtnRegPint
        CancelButton = BtnAnnullaPInt
        TSpuntiInt.Visible = False
        TextBox4.Text = "" : TextBox6.Text = "" : TextBox7.Text = "" : TextBox4.Select()
    End Sub

    Private Sub TSmodPInt_Click(sender As Object, e As EventArgs) Handles TSmodPInt.Click
        'pulsante ripulisce i campi, più impostazioni varie
        Dim iR As Integer
        ' A selected row is required. Its index matches VerticiInt because both lists are kept in
        ' the same order.
        If ListView2.SelectedItems.Count = 0 Then
            'non ci sono elementi nella lista, esce senza far nulla
            MsgBox("Selezionare un vertice da modificare", MsgBoxStyle.Exclamation, "Modifica Vertice " & Text)
            Exit Sub
        Else
            iR = ListView2.SelectedItems(0).Index
        End If
        Label3.Text = iR + 1
        BtnRegPint.Text = "Modifica"
        ' Shows up to six decimals without trailing zeros, so the values are shown close to their
        ' stored precision for editing.
        TextBox4.Text = Superficie.VerticiInt(iR).X.ToString("0.######") : TextBox6.Text = Superficie.VerticiInt(iR).Y.ToString("0.######") : TextBox7.Text = Superficie.VerticiInt(iR).Z.ToString("0.######")
        Panel1.Visible = True
        AcceptButton = BtnRegPint
        CancelButton = BtnAnnullaPInt
        TSpuntiInt.Visible = False
        TextBox4.Select()
    End Sub

    Private Sub TSdelPInt_Click(sender As Object, e As EventArgs) Handles TSdelPInt.Click
        Dim iR As Integer
        If ListView2.SelectedItems.Count = 0 Then
            'non ci sono elementi nella lista, esce senza far nulla
            MsgBox("Selezionare un vertice da rimuovere", MsgBoxStyle.Exclamation, "Rimuovi Vertice " & Text)
            Exit Sub
        Else
            iR = ListView2.SelectedItems(0).Index
        End If
        Label3.Text = iR + 1
        BtnRegPint.Text = "Rimuovi"
        ' Three decimals are enough because removal uses only the row number in Label3.
        TextBox4.Text = Format(Superficie.VerticiInt(iR).X, "0.000") : TextBox6.Text = Format(Superficie.VerticiInt(iR).Y, "0.000") : TextBox7.Text = Format(Superficie.VerticiInt(iR).Z, "0.000")
        Panel1.Visible = True
        AcceptButton = BtnRegPint
        CancelButton = BtnAnnullaPInt
        TSpuntiInt.Visible = False
        ' Focus goes to the confirm button, so Enter removes the interior vertex.
        BtnRegPint.Select()
    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged

    End Sub

    Private Sub ListView2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView2.SelectedIndexChanged

    End Sub

    Private Sub ListView2_DoubleClick(sender As Object, e As EventArgs) Handles ListView2.DoubleClick
        ' Works the same as the modify button for interior vertices, so a selected row is
        ' required.
        TSmodPInt_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub TSdelAllPInt_Click(sender As Object, e As EventArgs) Handles TSdelAllPInt.Click
        ' Rimuove tutti i vertici interni
        Dim risp As MsgBoxResult = MsgBox("Confermi la rimozione di tutti i vertici interni alla superficie?", MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, "Rimuovi Tutti i Vertici Interni")
        ' Nothing changes unless the user confirms. Then the interior list and its rows are
        ' cleared together, so their indexes stay aligned.
        If risp = MsgBoxResult.Yes Then
            datiModificati = True
            ' List-View
            Superficie.VerticiInt.Clear()
            ListView2.Items.Clear()
            PicSup.Invalidate()
        End If
    End Sub
End Class
