' Edits one parametric 3D curve in a form: small swatches preview each line style, and a main
' preview draws the curve, which the user can rotate by dragging and zoom with the wheel. The
' shared state is the Curva object, the drawing context DC (rotation angles, zoom, screen origin,
' output Graphics) and the datiModificati flag. Every edit handler writes the new value into
' Curva, sets datiModificati and invalidates PicCurva, so PicCurva_Paint redraws through
' DisegnaCurvaInAnteprima. The helix panel builds arc-length equations and writes them into the
' main expression boxes. On close, unsaved edits can be undone by reloading the curve from the
' database.
Imports System.Drawing.Drawing2D
Imports TORSALIN
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModFileDB

Partial Public Class FrmCurva
    Inherits System.Windows.Forms.Form

#Region "Disegno linea/tratteggio"
    ''' <summary>
    ''' Each swatch paints its own sample of one dash style, using the current colour and thickness.
    ''' </summary>
    Private Sub PictureBox3_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox3.Paint
        DisegnaTratteggio("Punteggiata", e.Graphics, PictureBox3.Size)
    End Sub
    Private Sub PictureBox4_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox4.Paint
        DisegnaTratteggio("Tratto-Punto", e.Graphics, PictureBox4.Size)
    End Sub
    Private Sub PictureBox5_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox5.Paint
        DisegnaTratteggio("Semitrasparente", e.Graphics, PictureBox5.Size)
    End Sub
    ''' <summary>
    ''' Stores the style, clears the background of all five swatches, then highlights only the one
    ''' that matches Tipo; an unknown Tipo leaves none highlighted.
    ''' </summary>
    Private Sub ImpostaTratteggio(Tipo As String)
        Curva.TipoLinea = Tipo
        datiModificati = True
        PicCurva.Invalidate()
        PictureBox1.BackColor = Color.Transparent
        PictureBox2.BackColor = Color.Transparent
        PictureBox3.BackColor = Color.Transparent
        PictureBox4.BackColor = Color.Transparent
        PictureBox5.BackColor = Color.Transparent
        Select Case Tipo
            Case "Continua" : PictureBox1.BackColor = My.Settings.ColoreSfondo
            Case "Tratteggiata" : PictureBox2.BackColor = My.Settings.ColoreSfondo
            Case "Punteggiata" : PictureBox3.BackColor = My.Settings.ColoreSfondo
            Case "Tratto-Punto" : PictureBox4.BackColor = My.Settings.ColoreSfondo
            Case "Semitrasparente" : PictureBox5.BackColor = My.Settings.ColoreSfondo
        End Select
    End Sub
    Private Sub DisegnaTratteggio(Tipo As String, g As Graphics, area As Size)
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' Height/2 is a Double rounded into an Integer, so an odd height such as 25 gives 12.5,
        ' which rounds to 12.
        Dim Y0 As Integer = area.Height / 2
        Dim spess As Single
        ' Text that is not numeric leaves spess at 0. The value is scaled by 20 and floored at
        ' 1.3, so "0,05" gives 1.0, which becomes 1.3, and "0,1" gives 2.
        If IsNumeric(TxtSpessore.Text) Then spess = TxtSpessore.Text
        spess *= 20
        If spess < 1.3 Then spess = 1.3
        Dim pen As New Pen(BtnColore.BackColor, spess)
        ' The semitransparent sample uses a colour derived from the button colour by
        ' ModificaLuminositaColore with factor 1.2, at the same width.
        Dim penAlpha As New Pen(ModificaLuminositaColore(BtnColore.BackColor, 1.2), spess)
        Select Case Tipo
            ' The line runs to twice the width so it always crosses the whole box; the surplus is
            ' clipped.
            Case "Continua" : g.DrawLine(pen, 0, Y0, 2 * area.Width, Y0)
            Case "Tratteggiata" : pen.DashStyle = Drawing2D.DashStyle.Dash : g.DrawLine(pen, 0, Y0, 2 * area.Width, Y0)
            Case "Punteggiata" : pen.DashStyle = Drawing2D.DashStyle.Dot : g.DrawLine(pen, 0, Y0, 2 * area.Width, Y0)
            Case "Tratto-Punto" : pen.DashStyle = Drawing2D.DashStyle.DashDot : g.DrawLine(pen, 0, Y0, 2 * area.Width, Y0)
            Case "Semitrasparente" : g.DrawLine(penAlpha, 0, Y0, 2 * area.Width, Y0)
        End Select
        pen.Dispose()
        penAlpha.Dispose()
    End Sub
#End Region

#Region "Disegno curve"
    ''' <summary>
    ''' Records where the drag starts so MouseMove can measure deltas from it.
    ''' </summary>
    Private Sub PicCurva_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PicCurva.MouseDown
        If e.Button = MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub PicCurva_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PicCurva.MouseMove
        If DC.isDragging Then
            ' Deltas are taken from the previous event, not from the drag start, so each move adds
            ' only its own step: 0.5 degrees per pixel, horizontal to Y rotation and vertical to X
            ' rotation.
            Dim dx As Integer = e.X - DC.lastMousePos.X
            Dim dy As Integer = e.Y - DC.lastMousePos.Y
            ' Accumula la rotazione invece di sovrascriverla
            DC.angRotY += dx * 0.5
            DC.angRotX += dy * 0.5
            ' Se necessario, normalizza gli angoli tra 0 e 360
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360
            DC.lastMousePos = e.Location
            PicCurva.Invalidate()
        End If
    End Sub
    Private Sub PicCurva_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PicCurva.MouseUp
        If e.Button = MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    Private Sub PicCurva_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles PicCurva.MouseWheel
        ' Zoom is anchored on the cursor. dx0/dy0 are the cursor's offsets from the screen origin
        ' (Y flipped), and the origin is moved so the same point stays under the cursor.
        Dim Zoom0 As Double = DC.percZoom
        Dim dx0 As Double = e.X - DC.X0
        Dim dy0 As Double = DC.Y0 - e.Y
        If e.Delta > 0 Then
            ' Rotazione verso l’alto → zoom in
            DC.percZoom *= 1.1F
        Else
            ' Rotazione verso il basso → zoom out
            DC.percZoom *= 0.9F
        End If
        'Limita lo Zoom
        If DC.percZoom <= percZoomMin Then
            Beep()
            DC.percZoom = percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000
        End If
        ' Example: X0=100, e.X=200, zoom 100 to 110 gives dx0=100 and a new X0 of 200-100*1.1=90.
        DC.X0 = e.X - dx0 * (DC.percZoom / Zoom0)
        DC.Y0 = e.Y + dy0 * (DC.percZoom / Zoom0)
        PicCurva.Invalidate()
    End Sub

    Private Sub PicCurva_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PicCurva.Paint
        Dim area As Size = PicCurva.Size
        ' DC carries this paint's Graphics, so routines that receive only DC (grid, axes) draw on
        ' the same surface.
        DC.Output = e.Graphics
        ' The background is cleared only when the step is a valid non-zero number, which is the
        ' same test that gates the curve drawing below.
        If IsNumeric(TxtDS.Text) AndAlso CSng(TxtDS.Text) <> 0 Then e.Graphics.Clear(My.Settings.ColoreSfondo)
        DisegnaCurvaInAnteprima(e.Graphics, area)
    End Sub
    Private Sub DisegnaCurvaInAnteprima(g As Graphics, area As Size)
        ' The grid and faces need a valid step. If it is zero or non-numeric, only the axes, the
        ' anchor label and the anchor line are drawn.
        If IsNumeric(TxtDS.Text) AndAlso CSng(TxtDS.Text) <> 0 Then
            DisegnaGrigliaPianoZ(DC)  'Griglia sul piano XY alla QuotaZ=0
            Dim Facce As List(Of Faccia3D)
            Try
                ' If face generation throws, the message is shown in yellow and GoTo skips the
                ' face loop, so axes and anchor still draw.
                Facce = Curva.GeneraFacce(-1)
            Catch ex As Exception
                txtErr.Text = ex.Message
                txtErr.BackColor = Color.Yellow
                GoTo Prosegui1
            End Try
            For Each F In Facce
                ' DrawLines needs at least two points, hence the length test; only visible faces
                ' flagged for border drawing are traced.
                If F.Visibile AndAlso F.disBordo AndAlso F.Punti3D IsNot Nothing AndAlso F.Punti3D.Length >= 2 Then
                    Dim NumPT As Integer = F.Punti3D.Length
                    Dim p2d(NumPT - 1) As PointF
                    For i As Integer = 0 To NumPT - 1
                        ' Each 3D point is rotated by the global view angles, then projected; the
                        ' 2D result is also stored in F.Punti2D.
                        Dim Pr As PointF = Proietta(Ruota3Dglobale(F.Punti3D(i), DC), DC)
                        p2d(i) = Pr
                    Next
                    F.Punti2D = p2d
                    Using Pen = CreaPen(F.ColBordo, F.Spessore, F.TipoTratteggio)
                        g.DrawLines(Pen, p2d)
                    End Using
                End If
            Next
        End If
Prosegui1:
        Dim O As New Point3D(0, 0, 0)
        If DC.DisAssi Then DisegnaAssi(O, 3, DC)

        ' Mostra Coordinate Centro
        Dim Ut = Curva.Ancora
        ' Labels the anchor point at its projected position, then links it to the projected origin
        ' with a light grey line.
        Dim pt As PointF = Proietta(Ruota3Dglobale(Ut, DC), DC)
        Using font = New Font("Arial", 8)
            g.DrawString("P0 (" & Format(Ut.X, "0.00") & ";" & Format(Ut.Y, "0.00") & ";" & Format(Ut.Z, "0.00") & ")", font, Brushes.Black, pt)
        End Using
        Dim O1 As PointF = Proietta(Ruota3Dglobale(O, DC), DC)
        Dim O2 As PointF = Proietta(Ruota3Dglobale(Ut, DC), DC)
        g.DrawLine(Pens.LightGray, O1, O2)
    End Sub
    Private Sub txtXs_TextChanged(sender As Object, e As EventArgs) Handles txtXs.TextChanged
        ' Returning on unchanged text keeps a programmatic assignment of the same value from
        ' marking the curve as modified.
        If Curva.ExprX = txtXs.Text Then Exit Sub
        Curva.ExprX = txtXs.Text
        datiModificati = True
        ControllaDatiCurva()
        PicCurva.Invalidate()
    End Sub
    Private Sub txtYs_TextChanged(sender As Object, e As EventArgs) Handles txtYs.TextChanged
        If Curva.ExprY = txtYs.Text Then Exit Sub
        Curva.ExprY = txtYs.Text
        datiModificati = True
        ControllaDatiCurva()
        PicCurva.Invalidate()
    End Sub
    Private Sub txtZs_TextChanged(sender As Object, e As EventArgs) Handles txtZs.TextChanged
        If Curva.ExprZ = txtZs.Text Then Exit Sub
        Curva.ExprZ = txtZs.Text
        datiModificati = True
        ControllaDatiCurva()
        PicCurva.Invalidate()
    End Sub
    ''' <summary>
    ''' Non-numeric text is ignored, so Curva keeps its last valid S0. The string is converted
    ''' implicitly on assignment.
    ''' </summary>
    Private Sub TxtS0_TextChanged(sender As Object, e As EventArgs) Handles TxtS0.TextChanged
        If IsNumeric(TxtS0.Text) Then
            Curva.S0 = TxtS0.Text
            datiModificati = True
            ControllaDatiCurva()
            PicCurva.Invalidate()
        End If
    End Sub
    Private Sub TxtS1_TextChanged(sender As Object, e As EventArgs) Handles TxtS1.TextChanged
        ' For a conic helix, a changed S1 first re-runs the two equation handlers while Curva.S1
        ' still holds the old value, and only then is the new S1 stored.
        If CStr(Estrai_Valore("|EqTipo=", Curva.Parametri)) = "Elica Conica" Then
            If IsNumeric(TxtS1.Text) AndAlso Curva.S1 <> CSng(TxtS1.Text) Then
                BtnEqTipo_Click(Nothing, Nothing)
                BtnElica2_Click(Nothing, Nothing)
            End If
        End If
        If IsNumeric(TxtS1.Text) Then
            Curva.S1 = TxtS1.Text
            datiModificati = True
            ControllaDatiCurva()
            PicCurva.Invalidate()
        End If
    End Sub
    Private Sub TxtDS_TextChanged(sender As Object, e As EventArgs) Handles TxtDS.TextChanged
        ' A zero step is rejected as well as non-numeric text, matching the gate in the paint
        ' routine.
        If IsNumeric(TxtDS.Text) AndAlso CSng(TxtDS.Text) <> 0 Then
            Curva.DS = TxtDS.Text
            datiModificati = True
            ControllaDatiCurva()
            PicCurva.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Changing the curve type does not call ControllaDatiCurva, unlike the text handlers.
    ''' </summary>
    Private Sub CmbTipoCurva_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbTipoCurva.SelectedIndexChanged
        Curva.TipoCurva = CmbTipoCurva.Text
        datiModificati = True
        PicCurva.Invalidate()
    End Sub
    Private Sub FrmCurva_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Sotto Mono il DialogResult OK del pulsante di registrazione chiude la scheda (FormClosing)
        ' prima del suo Click: chi registra non deve sentirsi chiedere di uscire senza salvare.
        If datiModificati AndAlso DialogResult <> DialogResult.OK Then
            Dim Scelta As MsgBoxResult = MsgBox("Attenzione!" & vbCrLf &
                                            "I dati inseriti non sono stati registrati" & vbCrLf &
                                            "Confermare l'uscita senza salvare?", vbQuestion + vbYesNo + vbCritical)
            ' Choosing No cancels the close and returns before the form position is saved.
            If Scelta = vbNo Then e.Cancel = True : Return
            If IDCurva > -1 Then        'Ripristina i dati precedentemente modificati
                ' The text handlers already changed Curva as the user typed, so abandoning the
                ' edits copies each stored field back into the same Curva instance.
                Dim Curva0 As Curva = DB_LeggiCurva(IDCurva, Nothing)
                If Curva0 IsNot Nothing Then
                    With Curva
                        .Ancora = Curva0.Ancora
                        .ColoreLinea = Curva0.ColoreLinea : .DS = Curva0.DS
                        .ExprX = Curva0.ExprX : .ExprY = Curva0.ExprY : .ExprZ = Curva0.ExprZ
                        .S0 = Curva0.S0 : .S1 = Curva0.S1
                        .SpessoreLinea = Curva0.SpessoreLinea
                        .TipoCurva = Curva0.TipoCurva : .TipoLinea = Curva0.TipoLinea
                        .Parametri = Curva0.Parametri
                    End With
                Else
                    MsgBox("Attenzione!" & vbCrLf &
                           "La Curva specificata non esiste nel database." & vbCrLf &
                           "Si consiglia di chiudere e riaprire il file.", vbCritical, "Database Corrupted")
                End If
            Else
                ' For a curve not yet in the database (IDCurva -1), the only trace is a
                ' cancellation line in the command history, written when the active command is the
                ' curve drawing one.
                If ComandoDisegno.Descr = "Disegna Curva" Then
                    ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr, Nothing)
                End If
            End If
        End If
        ' This runs on every close that is not cancelled. The position is saved under the
        ' FrmOggetti keys and the active object is cleared.
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        OggettoAttivo = Nothing
    End Sub
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDS.KeyPress, TxtS0.KeyPress, TxtS1.KeyPress, TxtSpessore.KeyPress,
                    TxtXa.KeyPress, TxtYa.KeyPress, TxtZa.KeyPress
        ' Turns a typed period into a comma, so decimals typed with a period parse under a
        ' comma-decimal culture.
        If e.KeyChar = "."c Then e.KeyChar = ","c
    End Sub

#Region "Elica Cilindrica"
    Private Sub TxtPassoElica1_TextChanged(sender As Object, e As EventArgs) Handles TxtPassoElica1.TextChanged
        'Per p=0 sviluppa una circonferenza (Porre S1<=2πR)
        ScriviEquazioniElica1()
    End Sub

    Private Sub TxtRaggioElica1_TextChanged(sender As Object, e As EventArgs) Handles TxtRaggioElica1.TextChanged
        ScriviEquazioniElica1()
    End Sub
    ''' <summary>
    ''' Builds a helix of radius R that starts at the origin: -R+R*cos(0)=0. P is pitch/(2π) and
    ''' w=√(R²+P²), so s/w turns arc length into angle and s measures length along the helix.
    ''' Example: R=3 and a pitch of about 25.13 give P≈4 and w=5, producing "-3+3*cos(s/5)",
    ''' "3*sin(s/5)" and "4*(s/5)".
    ''' </summary>
    Private Sub ScriviEquazioniElica1()
        ' Does nothing while the panel is hidden, so radio or text events fired elsewhere leave
        ' the boxes untouched.
        If PanelEqTipo.Visible = False Then Exit Sub
        ' A missing or non-numeric radius counts as 0, which disables the apply button.
        Dim R As Single = If(IsNumeric(TxtRaggioElica1.Text), TxtRaggioElica1.Text, 0)
        If R = 0 Then
            txtMsgElica1.Text = "Specificare Raggio >0"
            BtnEqTipo1.Enabled = False : Exit Sub
        End If
        Dim P As Double = CSng(If(IsNumeric(TxtPassoElica1.Text), TxtPassoElica1.Text, 0)) / (2 * Math.PI)
        If P = 0 Then
            txtMsgElica1.Text = "p=0 → circonferenza: Porre S1<=2πR=" & (2 * Math.PI * R).ToString("0.###")
        End If
        Dim w As Double = Math.Sqrt(R ^ 2 + P ^ 2)
        txtMsgElica1.Text = ""
        Dim Expr11 As String = -R.ToString("0.#####") & "+" & R.ToString("0.#####") & "*cos(s/" & w.ToString("0.#####") & ")"
        Dim Expr12 As String = R.ToString("0.#####") & "*sin(s/" & w.ToString("0.#####") & ")"
        Dim Expr13 As String = P.ToString("0.#####") & "*(s/" & w.ToString("0.#####") & ")"
        ' With a negative value the concatenation yields "+-", which is collapsed to "-".
        Expr11 = Replace(Expr11, "+-", "-")
        Expr12 = Replace(Expr12, "+-", "-")
        Expr13 = Replace(Expr13, "+-", "-")
        BtnEqTipo1.Enabled = True
        ' The axial term goes on the chosen axis. The cosine term goes on X, or on Y when X is the
        ' axis, and the sine term fills the remaining box.
        If RdbZElica1.Checked Then
            TxtEqXElica1.Text = Expr11 : TxtEqYElica1.Text = Expr12 : TxtEqZElica1.Text = Expr13
        ElseIf RdbXElica1.Checked Then
            TxtEqXElica1.Text = Expr13 : TxtEqYElica1.Text = Expr11 : TxtEqZElica1.Text = Expr12
        ElseIf RdbYElica1.Checked Then
            TxtEqXElica1.Text = Expr11 : TxtEqYElica1.Text = Expr13 : TxtEqZElica1.Text = Expr12
        End If
    End Sub
    ''' <summary>
    ''' Writing the main boxes fires their TextChanged handlers, which copy the expressions into
    ''' Curva; an empty equation becomes "0".
    ''' </summary>
    Private Sub BtnElica1_Click(sender As Object, e As EventArgs) Handles BtnEqTipo1.Click
        If txtMsgElica1.Text <> "" Then
            MsgBox(txtMsgElica1.Text, vbCritical, "Seleziona Equazioni Tipo") : Exit Sub
        End If
        txtXs.Text = If(TxtEqXElica1.Text <> "", TxtEqXElica1.Text, 0)
        txtYs.Text = If(TxtEqYElica1.Text <> "", TxtEqYElica1.Text, 0)
        txtZs.Text = If(TxtEqZElica1.Text <> "", TxtEqZElica1.Text, 0)
        ' Parametri is a pipe-delimited key=value string, for example "|EqTipo=Elica
        ' Cilindrica|R=3|H=25|Asse=Z|X(s)=...|". Its EqTipo value is read back by Estrai_Valore in
        ' TxtS1_TextChanged.
        Curva.Parametri = "|EqTipo=Elica Cilindrica|R=" & TxtRaggioElica1.Text & "|H=" & TxtPassoElica1.Text & "|Asse="
        If RdbXElica1.Checked Then
            Curva.Parametri &= "X"
        ElseIf RdbYElica1.Checked Then
            Curva.Parametri &= "Y"
        Else
            Curva.Parametri &= "Z"
        End If
        Curva.Parametri &= "|X(s)=" & txtXs.Text & "|Y(s)=" & txtYs.Text & "|Z(s)=" & txtZs.Text & "|"
        datiModificati = True
        PanelEqTipo.Visible = False : PicCurva.Invalidate()
    End Sub
    ''' <summary>
    ''' Switching the axis rebuilds the three equations at once.
    ''' </summary>
    Private Sub RdbElica1_CheckedChanged(sender As Object, e As EventArgs) Handles RdbXElica1.CheckedChanged, RdbYElica1.CheckedChanged, RdbZElica1.CheckedChanged
        ScriviEquazioniElica1()
    End Sub
    ''' <summary>
    ''' Hides the panel without applying the equations shown in it.
    ''' </summary>
    Private Sub PicCloseEqTipo_Click(sender As Object, e As EventArgs) Handles PicCloseEqTipo.Click
        PanelEqTipo.Visible = False
    End Sub
#End Region
#End Region
End Class
