' Edits one parametric curve. On load the form either finds the existing curve by IDCurva and
' saves a serialized snapshot of it, or creates a new curve. It then fills the controls and sets
' up the 3D view state DC, centred on the curve's anchor. The text box and colour handlers write
' straight into the shared Curva object, set datiModificati and repaint the previews. Button1
' commits the edit according to its caption, updating both the Curve list and the database and
' recording undo/redo entries unless an undo/redo or properties operation is already running.
Imports System.Math
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModFileDB
Imports TORSALIN.ModUndoRedo
Imports System.Data.SQLite
Imports TORSALIN

Partial Public Class FrmCurva
    Inherits System.Windows.Forms.Form

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The cancellation is written to the history only when the form was opened by the "Disegna
        ' Curva" drawing command.
        If ComandoDisegno.Descr = "Disegna Curva" Then
            ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr, Nothing)
        End If
        Me.Close()
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The button caption chooses the operation; an unknown caption shows a message and exits
        ' without closing the form or clearing datiModificati.
        Select Case Button1.Text
            Case "Inserisci", "Aggiungi", "Registra"
                ' While undo/redo is replaying, the list and database are updated without opening
                ' a new undo record, so the replay itself is not recorded again.
                If UndoRedoInCorso Then
                    Curve.Add(Curva)
                    DB_AggiungiCurva(Curva, -1, Nothing)
                Else
                    ' BeginRigo opens the undo record before anything changes, and AddCreatedPost
                    ' stores the curve only after it is in the list and database.
                    BeginRigo("Aggiungi Curva")
                    Curve.Add(Curva)
                    DB_AggiungiCurva(Curva, -1, Nothing)
                    AddCreatedPost(Curva)
                End If
            Case "Modifica", "Registra Modifica"
                ' A properties operation in progress also skips undo recording, just like
                ' undo/redo replay.
                If UndoRedoInCorso OrElse ProprietaInCorso Then
                    DB_ModificaCurva(Curva, Nothing)
                Else
                    BeginRigo("Modifica Curva")
                    ' Curva has already been changed live by the text handlers, so the pre-edit
                    ' state comes from the serAnte snapshot taken at load. If the snapshot is
                    ' empty or cannot be parsed, the current curve is used, and the before and
                    ' after states are then identical.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim o As IOggettoDraw = OggettoFromString(serAnte)
                        If o IsNot Nothing Then
                            AddModifiedAnte(o)
                        Else
                            AddModifiedAnte(Curva)
                        End If
                    Else
                        AddModifiedAnte(Curva)
                    End If
                    DB_ModificaCurva(Curva, Nothing)
                    AddModifiedPost(Curva)
                End If
            Case "Rimuovi", "Elimina", "Conferma Elimina"
                If UndoRedoInCorso Then
                    Curve.Remove(Curva)
                    DB_EliminaCurva(IDCurva, Nothing)
                Else
                    BeginRigo("Elimina Curva")
                    ' The before state is recorded before Remove, so undoing the delete restores
                    ' the values from before this form's edits.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim o As IOggettoDraw = OggettoFromString(serAnte)
                        If o IsNot Nothing Then
                            AddDeletedAnte(o)
                        Else
                            AddDeletedAnte(Curva)
                        End If
                    Else
                        AddDeletedAnte(Curva)
                    End If
                    ' The list removal is by object reference, while the database row is deleted
                    ' by IDCurva.
                    Curve.Remove(Curva)
                    DB_EliminaCurva(IDCurva, Nothing)
                End If
            Case Else
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare Vertexa srl", MsgBoxStyle.Information, Me.Text)
                Exit Sub
        End Select

        ' This is reached only after a recognised caption, so the flag is cleared only when the
        ' change was actually applied.
        datiModificati = False
        If ComandoDisegno.Descr = "Disegna Curva" Then
            ScriviComandoStorico(Space(15) & "Comando Completato" & vbCr, Nothing)
        End If
        Me.Close()
    End Sub
    Private Sub FrmCurva_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Only Left is tested: a value of zero or less keeps the designer position for both Left
        ' and Top.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If
        Me.Height = Panel3.Top + Panel3.Height + 50
        ' PanelEqTipo is placed exactly over Panel4 and brought in front of it.
        PanelEqTipo.Top = Panel4.Top
        PanelEqTipo.Left = Panel4.Left
        PanelEqTipo.BringToFront()
        PicAnteprima.Dock = DockStyle.Fill
        If IDCurva > -1 Then
            Curva = Curve.FirstOrDefault(Function(o) o.ID = IDCurva)
            Text = Text & " #" & IDCurva.ToString
            ' The snapshot is taken here, before MostraDatiCurva fires any TextChanged handler,
            ' and Button1 later uses it as the undo before state.
            serAnte = OggettoToString(Curva)
        Else
            Curva = New Curva
            Text = Text & " #New"
            serAnte = ""
        End If
        ' Filling the text boxes fires their TextChanged handlers, which set datiModificati; the
        ' flag is reset at the end of Load for that reason.
        MostraDatiCurva()

        With DC
            .Output = Nothing
            .area = PicCurva.Size
            .percZoom = 20
            .xMouse = -10
            .yMouse = -10
            .angRotX = 300
            .angRotY = 0
            .angRotZ = 30
            .passoGrid = My.Settings.passoGrid
            .zGrid = My.Settings.zGrid
            .xGridMin = My.Settings.xGridMin
            .yGridMin = My.Settings.yGridMin
            .xGridMax = My.Settings.xGridMax
            .yGridMax = My.Settings.yGridMax
            .DisAssi = My.Settings.DisAssi
            Dim R As Point3D
            R = Ruota3Dglobale(Curva.Ancora, DC)
            ' The origin is set so that the rotated anchor lands at the picture centre. For
            ' example, width 400, R.X 2 and zoom 20 give X0 = 200 - 40 = 160. Y0 adds R.Y times
            ' the zoom, the opposite sign to X0.
            .X0 = PicCurva.Width * 0.5 - R.X * .percZoom
            .Y0 = PicCurva.Height * 0.5 + R.Y * .percZoom
        End With

        datiModificati = False
    End Sub
    Private Sub MostraDatiCurva()
        ' IDCurva is compared with the string "-1" through implicit conversion. A new curve
        ' started by the draw command shows the command's first point, and the TxtXa/Ya/Za
        ' handlers then copy that point into Curva.Ancora.
        If IDCurva = "-1" And ComandoDisegno.Descr = "Disegna Curva" Then
            TxtXa.Text = ComandoDisegno.Punto1.X.ToString("0.###")
            TxtYa.Text = ComandoDisegno.Punto1.Y.ToString("0.###")
            TxtZa.Text = ComandoDisegno.Punto1.Z.ToString("0.###")
        Else
            TxtXa.Text = Curva.Ancora.X.ToString("0.######")
            TxtYa.Text = Curva.Ancora.Y.ToString("0.######")
            TxtZa.Text = Curva.Ancora.Z.ToString("0.######")
        End If
        TxtSpessore.Text = Curva.SpessoreLinea.ToString("0.######")
        BtnColore.BackColor = Curva.ColoreLinea
        ImpostaTratteggio(Curva.TipoLinea)
        txtXs.Text = Curva.ExprX
        txtYs.Text = Curva.ExprY
        txtZs.Text = Curva.ExprZ
        TxtS0.Text = Curva.S0.ToString("0.######")
        TxtS1.Text = Curva.S1.ToString("0.######")
        TxtDS.Text = Curva.DS.ToString("0.######")
        CmbTipoCurva.Text = Curva.TipoCurva
    End Sub
    Private Sub TxtXa_TextChanged(sender As Object, e As EventArgs) Handles TxtXa.TextChanged
        ' The IsNumeric guard ignores partial input such as "" or "-", so the anchor keeps its
        ' last valid value; the text is converted implicitly on assignment.
        If IsNumeric(TxtXa.Text) Then
            datiModificati = True
            Curva.Ancora.X = TxtXa.Text
            PicCurva.Invalidate()
        End If
    End Sub
    Private Sub TxtYa_TextChanged(sender As Object, e As EventArgs) Handles TxtYa.TextChanged
        If IsNumeric(TxtYa.Text) Then
            datiModificati = True
            Curva.Ancora.Y = TxtYa.Text
            PicCurva.Invalidate()
        End If
    End Sub
    Private Sub TxtZa_TextChanged(sender As Object, e As EventArgs) Handles TxtZa.TextChanged
        If IsNumeric(TxtZa.Text) Then
            datiModificati = True
            Curva.Ancora.Z = TxtZa.Text
            PicCurva.Invalidate()
        End If
    End Sub
    Private Sub TxtSpessore_TextChanged(sender As Object, e As EventArgs) Handles TxtSpessore.TextChanged
        ' A thickness change repaints the five line-style samples, but not PicCurva.
        If IsNumeric(TxtSpessore.Text) Then
            datiModificati = True
            Curva.SpessoreLinea = TxtSpessore.Text
            PictureBox1.Invalidate()
            PictureBox2.Invalidate()
            PictureBox3.Invalidate()
            PictureBox4.Invalidate()
            PictureBox5.Invalidate()
        End If
    End Sub

    Private Sub BtnColore_Click(sender As Object, e As EventArgs) Handles BtnColore.Click
        ' The dialog opens with the current colour; Cancel leaves both the curve and the previews
        ' unchanged.
        ColorDialog1.Color = BtnColore.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog = DialogResult.OK Then
            datiModificati = True
            BtnColore.BackColor = ColorDialog1.Color
            Curva.ColoreLinea = ColorDialog1.Color
            PictureBox1.Invalidate()
            PictureBox2.Invalidate()
            PictureBox3.Invalidate()
            PictureBox4.Invalidate()
            PictureBox5.Invalidate()
            PicCurva.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Each sample box selects its style by a fixed name, the same name its Paint handler draws.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ImpostaTratteggio("Continua")
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ImpostaTratteggio("Tratteggiata")
    End Sub

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        ImpostaTratteggio("Punteggiata")
    End Sub

    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        ImpostaTratteggio("Tratto-Punto")
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        ImpostaTratteggio("Semitrasparente")
    End Sub

    ''' <summary>
    ''' The sample boxes repaint through the Invalidate calls made when the thickness or colour
    ''' changes.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        DisegnaTratteggio("Continua", e.Graphics, PictureBox1.Size)
    End Sub

    Private Sub PictureBox2_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox2.Paint
        DisegnaTratteggio("Tratteggiata", e.Graphics, PictureBox2.Size)
    End Sub

End Class
