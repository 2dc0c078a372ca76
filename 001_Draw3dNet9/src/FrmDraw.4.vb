' Renders the 3D scene into an off-screen bitmap that is copied onto the picture box, and keeps
' the view state in DCglobale (origin X0/Y0, rotation angles, zoom) in step with the scroll bars,
' the angle and zoom boxes and the view menu. A full render happens only on a Paint where Redraw
' is set; the flag is then cleared and the scroll thumbs are moved to match the origin, while the
' scroll handlers map thumb positions back onto the origin. A view change first samples the world
' point under the picture-box centre, applies the new angles, then shifts the origin so that point
' is centred again. Keyboard handlers track Shift/Ctrl in DCglobale, trigger toolbar buttons,
' toggle saved options and drive undo/redo.
Imports TORSALIN
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModUndoRedo

Partial Public Class FrmDraw
    Inherits Form

    ''' <summary>
    ''' Cursor built from a 1x1 bitmap on the first render and reused for every later render; it is
    ''' assigned to the picture box once drawing finishes.
    ''' </summary>
    Private BlankCursor As Cursor

    ''' <summary>
    ''' Re-renders only when Redraw is True; any other Paint just copies the cached bitmap, so
    ''' repaints such as uncovering the window cost no scene drawing.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint

        Try

            If Redraw Then
                PictureBox1.Cursor = Cursors.WaitCursor

                ' The bitmap is replaced only when missing or when its size differs from the
                ' picture box, e.g. after a resize from 800x600 to 1024x768; the old one is
                ' disposed first so its memory is released.
                If bmpDraw Is Nothing OrElse bmpDraw.Width <> PictureBox1.Width OrElse bmpDraw.Height <> PictureBox1.Height Then
                    bmpDraw?.Dispose()
                    bmpDraw = New Bitmap(PictureBox1.Width, PictureBox1.Height)
                End If

                ' DisegnaScene draws through DCglobale.Output and DCglobale.area, so both must be
                ' set before it is called.
                DCglobale.Output = Graphics.FromImage(bmpDraw)
                DCglobale.area = PictureBox1.Size

                DisegnaScene()

                If BlankCursor Is Nothing Then
                    ' Using disposes only the temporary bitmap; the Cursor is built from the icon
                    ' handle returned by GetHicon.
                    Using bmpCur As New Bitmap(1, 1)
                        BlankCursor = New Cursor(bmpCur.GetHicon)
                    End Using
                End If
                PictureBox1.Cursor = BlankCursor
            End If

        Catch ex As Exception
            PictureBox1.Cursor = Cursors.Default
            ' On any drawing error the default cursor is restored and the message shown; the
            ' Finally block still runs, so whatever the bitmap holds is painted.
            MessageBox.Show("Errore durante il disegno: " & ex.Message & vbCrLf & vbCrLf & "Provare a nascondere tutto e visualizzare 1 oggetto alla volta, per aiutarci ad individuare il problema." & vbCrLf & "Contattare Nordvale Software e se possibile inviare file.", "Errore in DisegnaScena", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Cleared even after an error, so the next Paint only copies the bitmap until
            ' something sets Redraw again.
            Redraw = False


            ' Moves the scroll thumbs to the current X0/Y0 after every Paint, which picks up
            ' origin changes made by zoom or recentring.
            If HScrollBarOriz.Visible OrElse VScrollBarVert.Visible Then
                ImpostaScroll()
            End If

            'Disegno l'immagine sul picturebox
            If Not bmpDraw Is Nothing Then e.Graphics.DrawImage(bmpDraw, 0, 0)
        End Try

    End Sub

    ''' <summary>
    ''' Linear map from thumb position to Y0: Y0 = (NewValue - Min) * H / (Max - Min); with Min 0,
    ''' Max 100, H 400 and NewValue 25, Y0 = 100. EndScroll and First events return at once without
    ''' touching the origin or redrawing.
    ''' </summary>
    Private Sub VScrollBarVert_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBarVert.Scroll
        If e.Type = ScrollEventType.EndScroll Or e.Type = ScrollEventType.First Then Return
        Dim H As Single = PictureBox1.Height
        Dim MinInput As Single = VScrollBarVert.Minimum
        Dim diffInput As Single = VScrollBarVert.Maximum - MinInput
        DCglobale.Y0 = (e.NewValue - MinInput) * (H) / (diffInput)

        ' While CardCmd is shown, MostraAnteprima is called instead of refreshDraw.
        If CardCmd.Visible = True Then
            CardCmd.MostraAnteprima()
        Else
            refreshDraw()
        End If

    End Sub
    ''' <summary>
    ''' Same mapping as the vertical bar, using the picture-box width and X0.
    ''' </summary>
    Private Sub HScrollBarOriz_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBarOriz.Scroll
        If e.Type = ScrollEventType.EndScroll Or e.Type = ScrollEventType.First Then Return
        Dim W As Single = PictureBox1.Width
        Dim MinInput As Single = HScrollBarOriz.Minimum
        Dim diffInput As Single = HScrollBarOriz.Maximum - MinInput
        DCglobale.X0 = (e.NewValue - MinInput) * (W) / (diffInput)

        If CardCmd.Visible = True Then
            CardCmd.MostraAnteprima()
        Else
            refreshDraw()
        End If

    End Sub

    ''' <summary>
    ''' Inverse of the scroll handlers: V = Min + X0 * (Max - Min) / W, rounded by CInt and clamped
    ''' to [Min, Max]; with Min 0, Max 100, W 500, X0 = 125 gives 25, while X0 = 800 gives 160 and
    ''' is clamped to 100. Assigning Value in code does not raise the Scroll event, so this does not
    ''' feed back into X0/Y0.
    ''' </summary>
    Private Sub ImpostaScroll()

        Try
            If HScrollBarOriz.Visible Then
                Dim Wd As Single = PictureBox1.Width
                Dim ScMinOriz As Single = HScrollBarOriz.Minimum
                Dim ScMaxOriz As Single = HScrollBarOriz.Maximum
                Dim Dsc As Single = ScMaxOriz - ScMinOriz
                Dim V As Single = CInt(ScMinOriz + DCglobale.X0 * Dsc / Wd)
                ' Value is written only when it differs, avoiding needless updates on every Paint.
                If V <> HScrollBarOriz.Value Then
                    Select Case V
                        Case < ScMinOriz
                            HScrollBarOriz.Value = CInt(ScMinOriz)
                        Case > ScMaxOriz
                            HScrollBarOriz.Value = CInt(ScMaxOriz)
                        Case Else
                            HScrollBarOriz.Value = CInt(V)
                    End Select
                End If
            End If
            If VScrollBarVert.Visible Then
                Dim H As Single = PictureBox1.Height
                Dim ScMinVert As Single = VScrollBarVert.Minimum
                Dim ScMaxVert As Single = VScrollBarVert.Maximum
                Dim Dsc As Single = ScMaxVert - ScMinVert
                Dim V As Single = CInt(ScMinVert + DCglobale.Y0 * Dsc / H)
                If V <> VScrollBarVert.Value Then
                    Select Case V
                        Case < ScMinVert
                            VScrollBarVert.Value = CInt(ScMinVert)
                        Case > ScMaxVert
                            VScrollBarVert.Value = CInt(ScMaxVert)
                        Case Else
                            VScrollBarVert.Value = CInt(V)
                    End Select
                End If
            End If

        Catch
            ' Any exception in the mapping resets both thumbs to 0.
            HScrollBarOriz.Value = 0
            VScrollBarVert.Value = 0
        End Try
    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize


        ' Cerco FrmDb se presente alzo se stesso e dimensiono Frm figlio che dovrà essere dockato

        If My.Application.OpenForms.OfType(Of FrmDB)().Any() Then
            ' oldSize holds the size from the previous Resize; when FrmDB is open its height
            ' changes by the same amount, e.g. 600 to 700 makes FrmDB 100 taller.
            Dim delta As Integer = Me.Height - oldSize.Height      'Get the size difference
            My.Forms.FrmDB.Height += delta                'Apply the Valute to the ctr
            ' Minimising this form minimises FrmDB; Normal or Maximized both put FrmDB back to
            ' Normal.
            If Me.WindowState = FormWindowState.Minimized Then
                My.Forms.FrmDB.WindowState = FormWindowState.Minimized
            ElseIf Me.WindowState = FormWindowState.Normal OrElse Me.WindowState = FormWindowState.Maximized Then
                My.Forms.FrmDB.WindowState = FormWindowState.Normal
            End If
        End If
        oldSize = Me.Size                            ' Save the new Size
        refreshDraw()

    End Sub

    Private Sub Form1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Shift and Ctrl are tracked before the ElseIf chain and independently of it; KeyUp clears
        ' them, so DCglobale reflects whether each key is held.
        If e.KeyCode = Keys.ShiftKey Then
            DCglobale.shiftPressed = True
        End If


        If e.KeyCode = Keys.ControlKey Then
            DCglobale.ctrlPressed = True
        End If


        ' Function keys call PerformClick so the toolbar buttons' own Click handlers do the work.
        If e.KeyCode = Keys.F5 Then
            TSluce.PerformClick()

        ElseIf e.KeyCode = Keys.F6 Then
            TSassi.PerformClick()

        ElseIf e.KeyCode = Keys.F7 Then
            TSgriglia.PerformClick()

        ElseIf e.KeyCode = Keys.F8 Then
            TSorto.PerformClick()

        ElseIf e.KeyCode = Keys.F9 Then
            TSsnap.PerformClick()

        ElseIf e.KeyCode = Keys.F11 Then
            ' Selects the text of TSzgrid and focuses it so a new value can be typed at once.
            TSzgrid.SelectAll()
            TSzgrid.Focus()
        ElseIf e.Control AndAlso e.KeyCode = Keys.N Then
            ' SuppressKeyPress keeps the keystroke from reaching the focused control; the toggled
            ' option is saved to settings immediately and the scene redrawn.
            e.SuppressKeyPress = True
            e.Handled = True
            DCglobale.ShowDebug = Not DCglobale.ShowDebug
            My.Settings.ShowDebug = DCglobale.ShowDebug
            My.Settings.Save()
            refreshDraw()
        ElseIf e.Control AndAlso e.KeyCode = Keys.T Then
            e.SuppressKeyPress = True
            e.Handled = True
            DCglobale.TextAlwaysOr = Not DCglobale.TextAlwaysOr
            My.Settings.TextAlwaysOr = DCglobale.TextAlwaysOr
            My.Settings.Save()
            refreshDraw()

        ElseIf e.Control AndAlso e.KeyCode = Keys.Z AndAlso Not e.Shift Then
            e.SuppressKeyPress = True
            e.Handled = True

            ' Undo receives ComUndo; the history line is written whenever ComUndo comes back
            ' non-empty, independently of the redraw done when Undo returns True.
            Dim ComUndo = ""

            If Undo(ComUndo) Then
                refreshDraw()
            End If

            If ComUndo <> "" Then
                ScriviComandoStorico(vbCrLf & "Comando:       " & ComUndo & vbCrLf, Nothing)
            End If

        ElseIf (e.Control AndAlso e.KeyCode = Keys.Y) OrElse (e.Control AndAlso e.Shift AndAlso e.KeyCode = Keys.Z) Then
            e.SuppressKeyPress = True
            e.Handled = True

            Dim ComRedo = ""
            If Redo(ComRedo) Then
                refreshDraw()
            End If
            If ComRedo <> "" Then
                ScriviComandoStorico(vbCrLf & "Comando:       " & ComRedo & vbCrLf, Nothing)
            End If
        End If

    End Sub
    Private Sub Form1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = Keys.ShiftKey Then
            DCglobale.shiftPressed = False
        End If

        If e.KeyCode = Keys.ControlKey Then
            DCglobale.ctrlPressed = False
        End If


    End Sub

    ''' <summary>
    ''' Each angle assignment below raises that box's TextChanged, which applies the angle through
    ''' the manual path (re-entering this method with "Manuale"). The If guards skip text that
    ''' already matches so no event fires, and once the assignments finish the outer call sets the
    ''' preset icon, tooltip and setting.
    ''' </summary>
    Private Sub ChangeTipoVista(Tipo As String)
        ' per mantenere la vista centrata rispetto ad un certo punto MIO
        ' serve a rendere fisso il centro della vista nel nuovo sistema di
        ' riferimento. Lo uso per mantenere la vista centrata sul layer 
        ' corrente. Posso anche usarlo quando invece della vista ortogonale 
        ' passo a quella obliqua



        Dim P As Point3D = CentroVista()

        ' Each preset is a fixed X/Y/Z triple, e.g. "Fronte" sets 270/0/0 and "Retro" sets
        ' 270/180/0.
        Select Case Tipo
            Case "Alto"
                If TxtAngX.Text <> "0" Then TxtAngX.Text = "0"
                If TxtAngY.Text <> "0" Then TxtAngY.Text = "0"
                If TxtAngZ.Text <> "0" Then TxtAngZ.Text = "0"
                TSvista.Image = AltoToolStripMenuItem.Image

            Case "Basso"
                If TxtAngX.Text <> "180" Then TxtAngX.Text = "180"
                If TxtAngY.Text <> "0" Then TxtAngY.Text = "0"
                If TxtAngZ.Text <> "0" Then TxtAngZ.Text = "0"
                TSvista.Image = BassoToolStripMenuItem.Image

            Case "Fronte"
                If TxtAngX.Text <> "270" Then TxtAngX.Text = "270"
                If TxtAngY.Text <> "0" Then TxtAngY.Text = "0"
                If TxtAngZ.Text <> "0" Then TxtAngZ.Text = "0"
                TSvista.Image = FronteToolStripMenuItem.Image

            Case "Retro"
                If TxtAngX.Text <> "270" Then TxtAngX.Text = "270"
                If TxtAngY.Text <> "180" Then TxtAngY.Text = "180"
                If TxtAngZ.Text <> "0" Then TxtAngZ.Text = "0"
                TSvista.Image = RetroToolStripMenuItem.Image

            Case "FacciaDX"
                If TxtAngX.Text <> "270" Then TxtAngX.Text = "270"
                If TxtAngY.Text <> "270" Then TxtAngY.Text = "270"
                If TxtAngZ.Text <> "0" Then TxtAngZ.Text = "0"
                TSvista.Image = FacciaDXToolStripMenuItem.Image

            Case "FacciaSX"
                If TxtAngX.Text <> "270" Then TxtAngX.Text = "270"
                If TxtAngY.Text <> "90" Then TxtAngY.Text = "90"
                If TxtAngZ.Text <> "0" Then TxtAngZ.Text = "0"
                TSvista.Image = FacciaSXToolStripMenuItem.Image

            Case "AssonometriaSW"
                If TxtAngX.Text <> "300" Then TxtAngX.Text = "300"
                If TxtAngY.Text <> "0" Then TxtAngY.Text = "0"
                If TxtAngZ.Text <> "30" Then TxtAngZ.Text = "30"
                TSvista.Image = SWToolStripMenuItem.Image

            Case "AssonometriaSE"
                If TxtAngX.Text <> "300" Then TxtAngX.Text = "300"
                If TxtAngY.Text <> "0" Then TxtAngY.Text = "0"
                If TxtAngZ.Text <> "300" Then TxtAngZ.Text = "300"
                TSvista.Image = SEToolStripMenuItem.Image

            Case "AssonometriaNE"
                If TxtAngX.Text <> "300" Then TxtAngX.Text = "300"
                If TxtAngY.Text <> "0" Then TxtAngY.Text = "0"
                If TxtAngZ.Text <> "210" Then TxtAngZ.Text = "210"
                TSvista.Image = NEToolStripMenuItem.Image

            Case "AssonometriaNO"
                If TxtAngX.Text <> "300" Then TxtAngX.Text = "300"
                If TxtAngY.Text <> "0" Then TxtAngY.Text = "0"
                If TxtAngZ.Text <> "120" Then TxtAngZ.Text = "120"
                TSvista.Image = NOToolStripMenuItem.Image

            ' Any other name, including "Manuale", changes only the icon and no angle text, which
            ' is what ends the re-entry coming from the TextChanged handlers.
            Case Else
                TSvista.Image = My.Resources.Vista_3Dmanuale

        End Select

        TSvista.ToolTipText = "Vista:  " & Tipo

        ' The setting is saved and DCglobale.TipoVista updated only when the saved name differs
        ' from Tipo.
        If My.Settings.TipoVista <> Tipo Then
            My.Settings.TipoVista = Tipo
            My.Settings.Save()
            DCglobale.TipoVista = Tipo
        End If

        ' Re-project the sampled point with the new angles and move the origin by the gap.
        RicentraVista(P)

    End Sub

    ''' <summary>The world point under the centre of the picture box, in the current view.</summary>
    Private Function CentroVista() As Point3D
        ' Inverts the screen centre through the current DCglobale state, so it must run before the
        ' angles change.
        Return InvertiCoordinate(PictureBox1.Width / 2, PictureBox1.Height / 2, Nothing)
    End Function

    ''' <summary>
    ''' Moves X0/Y0 so that P, projected with the current angles, lies at the centre of the picture
    ''' box. Example: in a 500x400 box, P projected at (300,180) gives X0 -= 50 and Y0 += 20.
    ''' </summary>
    Private Sub RicentraVista(P As Point3D)
        ' The point is rotated with the global angles and projected, then the gap to the centre is
        ' added once to the origin.
        Dim P2 = Proietta(Ruota3Dglobale(P, DCglobale), DCglobale)
        DCglobale.X0 += (PictureBox1.Width / 2 - P2.X)
        DCglobale.Y0 += (PictureBox1.Height / 2 - P2.Y)
    End Sub

    Private Sub AltoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AltoToolStripMenuItem.Click
        ChangeTipoVista("Alto")
    End Sub

    Private Sub BassoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BassoToolStripMenuItem.Click
        ChangeTipoVista("Basso")
    End Sub

    Private Sub FronteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FronteToolStripMenuItem.Click
        ChangeTipoVista("Fronte")
    End Sub

    Private Sub RetroToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RetroToolStripMenuItem.Click
        ChangeTipoVista("Retro")
    End Sub

    Private Sub FacciaDXToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FacciaDXToolStripMenuItem.Click
        ChangeTipoVista("FacciaDX")
    End Sub

    Private Sub FacciaSXToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FacciaSXToolStripMenuItem.Click
        ChangeTipoVista("FacciaSX")
    End Sub
    Private Sub AssonometriaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AssonometriaToolStripMenuItem.Click
    End Sub

    ''' <summary>
    ''' Runs on every keystroke, so typing "45" applies 4 and then 45; non-numeric text such as "-"
    ''' is ignored.
    ''' </summary>
    Private Sub TxtAngX_TextChanged(sender As Object, e As EventArgs) Handles TxtAngX.TextChanged
        If IsNumeric(TxtAngX.Text) Then
            Dim Ang As Single = TxtAngX.Text
            ' Comparing at two decimals skips text that matches the current angle, such as "0"
            ' written by ChangeTipoVista while angRotX is 0.00.
            If Format(DCglobale.angRotX, "0.00") <> Format(Ang, "0.00") Then
                ' Range is -360 to 360 inclusive; out-of-range input shows the message and leaves
                ' the angle unchanged.
                If Ang < -360 Or Ang > 360 Then
                    MessageBox.Show("L'angolo deve essere compreso tra -360 e 360 gradi.", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Dim P As Point3D = CentroVista()
                    ' The nested call recentres with the old angle, leaving the centre where it
                    ' was; the recentring that matters comes after the new angle is set.
                    ChangeTipoVista("Manuale")
                    DCglobale.angRotX = Ang
                    RicentraVista(P)
                    refreshDraw()
                End If
            End If
        End If
    End Sub

    Private Sub TxtAngY_TextChanged(sender As Object, e As EventArgs) Handles TxtAngY.TextChanged
        If IsNumeric(TxtAngY.Text) Then
            Dim Ang As Single = TxtAngY.Text
            If Format(DCglobale.angRotY, "0.00") <> Format(Ang, "0.00") Then
                If Ang < -360 Or Ang > 360 Then
                    MessageBox.Show("L'angolo deve essere compreso tra -360 e 360 gradi.", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Dim P As Point3D = CentroVista()
                    ChangeTipoVista("Manuale")
                    DCglobale.angRotY = Ang
                    RicentraVista(P)
                    refreshDraw()
                End If
            End If
        End If
    End Sub

    Private Sub TxtAngZ_TextChanged(sender As Object, e As EventArgs) Handles TxtAngZ.TextChanged
        If IsNumeric(TxtAngZ.Text) Then
            Dim Ang As Single = TxtAngZ.Text
            If Format(DCglobale.angRotZ, "0.00") <> Format(Ang, "0.00") Then
                If Ang < -360 Or Ang > 360 Then
                    MessageBox.Show("L'angolo deve essere compreso tra -360 e 360 gradi.", "Errore", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Else
                    Dim P As Point3D = CentroVista()
                    ChangeTipoVista("Manuale")
                    DCglobale.angRotZ = Ang
                    RicentraVista(P)

                    ' Unlike X and Y, the Z angle goes to CardCmd.MostraAnteprima while CardCmd is
                    ' shown, like the scroll handlers.
                    If CardCmd.Visible Then
                        CardCmd.MostraAnteprima()
                    Else
                        refreshDraw()
                    End If

                End If
            End If
        End If
    End Sub

    Private Sub TSpercZoom_TextChanged(sender As Object, e As EventArgs) Handles TSpercZoom.TextChanged
        If IsNumeric(TSpercZoom.Text) Then
            Dim Prz As Single = TSpercZoom.Text
            ' Zoom is accepted in (0, 100000]; "0" or "-5" beeps and keeps the old value, and a
            ' value equal at two decimals causes no redraw.
            If Prz > 0 And Prz <= 100000 Then
                If Format(DCglobale.percZoom, "0.00") <> Format(Prz, "0.00") Then
                    DCglobale.percZoom = Prz
                    refreshDraw()
                End If
            Else
                Beep()
            End If
        End If
    End Sub

    Private Sub EntityToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EntityToolStripMenuItem.Click
        ShowEntityDisplay()
    End Sub

    Private Sub TSEntityDisplay_Click(sender As Object, e As EventArgs) Handles TSEntityDisplay.Click
        ShowEntityDisplay()
    End Sub

    Public Sub ShowEntityDisplay()
        ' The current origin, angles and zoom are written to settings and saved before the modal
        ' dialog opens.
        My.Settings.X0 = DCglobale.X0
        My.Settings.Y0 = DCglobale.Y0
        My.Settings.Z0 = DCglobale.Z0
        My.Settings.AngRotX = DCglobale.angRotX
        My.Settings.AngRotY = DCglobale.angRotY
        My.Settings.AngRotZ = DCglobale.angRotZ
        My.Settings.PercZoom = DCglobale.percZoom
        My.Settings.Save()

        ' The current command description is kept so it can be restored once the dialog closes.
        Dim ComPrec = ComandoDisegno.Descr
        ComandoDisegno.Descr = NameOf(ShowEntityDisplay)
        ScriviComandoStorico("Modify Entity Display" & vbCrLf, Nothing)

        My.Forms.FrmDisplay.ShowDialog()

        ' After the dialog DCglobale is refreshed, the TSluce handler is run with Nothing
        ' arguments to reapply its state, and the scene is redrawn.
        AggiornaDCGlobale()
        TSluce_CheckStateChanged(Nothing, Nothing)
        refreshDraw()

        ' The previous command is restored only if one existed and was not this same display
        ' command; otherwise CancellaComando is called.
        If ComPrec <> "" AndAlso ComPrec <> NameOf(ShowEntityDisplay) Then
            ComandoDisegno.Descr = ComPrec
        Else
            CancellaComando()
        End If
    End Sub

End Class
