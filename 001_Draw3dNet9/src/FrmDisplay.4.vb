' Builds and paints a preview scene of a line, a cube, a cylinder and a pyramid, and handles the
' form's controls that change how it looks. The preview reads its settings from text boxes, check
' boxes, color buttons and row 1 of DgvParam, and falls back to My.Settings where a field is not
' numeric or is empty. Each object's faces are projected into one shared set against DCdisplay,
' filtered, sorted on MediaZ and painted in that order, with optional shadows below or above and
' optional vertex labels. Most event handlers only request a repaint of PictureBox1, and many also
' show Button1. The grid handlers turn "." into the current culture's decimal separator in the
' "Spessore" column and open a color picker for "Colore" cells.
Imports System.Drawing.Drawing2D
Imports TORSALIN.ModD3d25
Imports Microsoft.VisualBasic.FileIO
Imports System.IO

Imports System.Globalization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Runtime.CompilerServices
Imports TORSALIN


Partial Public Class FrmDisplay
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Collects the current settings, places the four objects at fixed positions on the plane z =
    ''' zGrid, and paints them into DCdisplay: ground shadows first, then the faces in sorted order,
    ''' then shadows on objects, then vertices.
    ''' </summary>
    Private Sub DisegnaAnteprimaOggetti()

        Dim campitura As String
        campitura = TxtCampituraOggetti.Text


        Dim lucex As Single
        Dim lucey As Single
        Dim lucez As Single

        ' Each light coordinate comes from its text box when that text is numeric, otherwise from
        ' the saved setting.
        If IsNumeric(TxtLuceX.Text) Then lucex = Single.Parse(TxtLuceX.Text) Else lucex = My.Settings.LuceX
        If IsNumeric(TxtLuceY.Text) Then lucey = Single.Parse(TxtLuceY.Text) Else lucey = My.Settings.LuceY
        If IsNumeric(TxtLuceZ.Text) Then lucez = Single.Parse(TxtLuceZ.Text) Else lucez = My.Settings.LuceZ
        ' A light at the origin is taken to mean "follow the view": the position is derived from
        ' DCdisplay's three rotation angles with 100 as each distance, so entering 0, 0, 0 ties
        ' the light to the camera.
        If lucex = 0 AndAlso lucey = 0 AndAlso lucez = 0 Then
            Dim p3d As Point3D = TORSALIN.ModD3d25.CalcolaPosizioneLuceDallaVista(DCdisplay.angRotX, DCdisplay.angRotY, DCdisplay.angRotZ, 100, 100, 100)
            lucex = p3d.X
            lucey = p3d.Y
            lucez = p3d.Z
        End If

        ' The light is stored on DCdisplay rather than passed on, so the projection and shadow
        ' routines called later read it from there.
        DCdisplay.LuceX = lucex
        DCdisplay.LuceY = lucey
        DCdisplay.LuceZ = lucez

        DCdisplay.LuceAttiva = ChkLuce.Checked

        Dim mostraomb As Boolean = False
        ' Hidden faces are shown only for a "Trasparente" or "Semitrasparente" fill, and only
        ' while Label2's text starts with the 7 characters "Disegna".
        If (campitura = "Trasparente" Or campitura = "Semitrasparente") AndAlso (Strings.Left(Label2.Text, 7) = "Disegna") Then
            mostraomb = True
        End If
        If Strings.Left(Label18.Text, 7) = "Disegna" Then
        End If

        Dim zGrid As Single
        ' The string is assigned straight to a Single through VB's implicit conversion, once
        ' IsNumeric has accepted it.
        If IsNumeric(TextBox2.Text) Then zGrid = TextBox2.Text Else zGrid = My.Settings.zGrid

        Dim linespessore As Single
        ' Row 1 of DgvParam holds the line style: column 1 is thickness, column 2 is color as
        ' text, and column 3 is dash type.
        If IsNumeric(DgvParam.Rows(1).Cells(1).Value) Then linespessore = DgvParam.Rows(1).Cells(1).Value Else linespessore = My.Settings.SpessoreLinee
        Dim linecolore As Color
        If DgvParam.Rows(1).Cells(2).Value <> "" Then linecolore = TORSALIN.ModD3d25.StringToColor(DgvParam.Rows(1).Cells(2).Value) Else linecolore = My.Settings.ColoreLinee

        Dim linetipo As String
        If DgvParam.Rows(1).Cells(3).Value <> "" Then linetipo = DgvParam.Rows(1).Cells(3).Value Else linetipo = My.Settings.TipoLinee

        ' Fixed layout in grid units: the line runs from (0,4) to (3,5), the cube has side 1 at
        ' (1,1), the cylinder has radius 0.5 and height 1 on axis (3.5,1.5), and the pyramid has
        ' base 1 and height 1 centred on (5.5,1.5). All of them start at zGrid, so they sit on the
        ' grid plane.
        Dim l As New Linea With {.Punto1 = New Point3D(0, 4, zGrid), .Punto2 = New Point3D(3, 5, zGrid), .Colore = linecolore, .Spessore = linespessore, .TipoTratteggio = linetipo}
        Dim cubo As New Cubo With {.Posizione = New Point3D(1, 1, zGrid), .Lato = 1, .ColoreBaseInferiore = Button3.BackColor, .ColoreBaseSuperiore = Button11.BackColor, .ColoreLati = Button12.BackColor, .Campitura = campitura, .Immagine = DCdisplay.ImmagineOggetti, .MostraFacceNascoste = mostraomb}
        Dim cilindro As New Cilindro With {.Punto1 = New Point3D(3.5, 1.5, zGrid), .Punto2 = New Point3D(3.5, 1.5, zGrid + 1), .Raggio = 0.5, .ColoreBaseInferiore = Button3.BackColor, .ColoreBaseSuperiore = Button11.BackColor, .ColoreLati = Button12.BackColor, .Campitura = campitura, .Immagine = DCdisplay.ImmagineOggetti, .MostraFacceNascoste = mostraomb}
        Dim piramide As New Piramide With {.CentroBase = New Point3D(5.5, 1.5, zGrid), .Vertice = New Point3D(5.5, 1.5, zGrid + 1), .BaseLato = 1, .ColoreLati = Button12.BackColor, .ColoreBase = Button3.BackColor, .Campitura = campitura, .Immagine = DCdisplay.ImmagineOggetti, .MostraFacceNascoste = mostraomb}
        ' Any exception during projection or drawing is caught and ignored, so the preview simply
        ' ends at the step that threw.
        Try
            ' One set gathers the projected faces of all four objects, so the sort below orders
            ' faces across objects and not just within each one.
            Dim facce As New HashSet(Of Faccia3D)

            TORSALIN.ModD3d25.ProiettaFacce(facce, l.GeneraFacce(-1), DCdisplay)
            TORSALIN.ModD3d25.ProiettaFacce(facce, cubo.GeneraFacce(-1), DCdisplay)
            TORSALIN.ModD3d25.ProiettaFacce(facce, cilindro.GeneraFacce(-1), DCdisplay)
            TORSALIN.ModD3d25.ProiettaFacce(facce, piramide.GeneraFacce(-1), DCdisplay)

            ' Keeps only the faces that are visible or flagged to show hidden faces.
            Dim faccepreordinate As HashSet(Of Faccia3D) = facce.Where(Function(f) (f.mostraNascoste OrElse f.Visibile)).ToHashSet

            ' Sorted by descending MediaZ, so faces with larger MediaZ are painted first and those
            ' with smaller MediaZ are drawn over them.
            faccepreordinate = faccepreordinate.OrderByDescending(Function(fx) fx.MediaZ).ToHashSet

            'Disegna Ombre (se devono stare sotto)
            If ChkLuce.Checked And Me.chkOmbraT.Checked Then
                ' Drawn before any face so the ground shadows end up beneath the objects.
                TORSALIN.Ombra.DisegnaOmbreATerra(faccepreordinate, DCdisplay)
            End If

            'Disegna facce
            For Each f As Faccia3D In faccepreordinate

                ' A face with two 3D points is a segment. It takes its color from a Linea or
                ' Polilinea origin and is black otherwise. When Punti3D is Nothing, the ?. yields
                ' Nothing and the test is false.
                If f.Punti3D?.Length = 2 Then
                    Dim c = Color.Black
                    If TypeOf f.OggettoOrigine Is Linea Then c = CType(f.OggettoOrigine, Linea).Colore Else If TypeOf f.OggettoOrigine Is Polilinea Then c = CType(f.OggettoOrigine, Polilinea).Colore
                    TORSALIN.ModD3d25.DisegnaLinea(f, c, DCdisplay, 0, 0)
                ElseIf Not f.Punti2D Is Nothing Then

                    ' Faces whose 2D bounding box misses the drawing area entirely are skipped.
                    ' For example, a box lying wholly at negative X never reaches DisegnaFaccia.
                    If TORSALIN.ModD3d25.BoundingBox(f.Punti2D).IntersectsWith(New RectangleF(0, 0, DCdisplay.area.Width, DCdisplay.area.Height)) Then
                        TORSALIN.ModD3d25.DisegnaFaccia(f, DCdisplay)
                    End If

                End If
            Next

            'Disegna Ombre (se devono stare sopra )
            If ChkLuce.Checked And Me.ChkOmbraO.Checked Then
                ' Drawn after the faces so these shadows lie on top of the objects.
                TORSALIN.Ombra.DisegnaOmbreSuOggetti(faccepreordinate, DCdisplay, Nothing)
            End If

            'gestione vertici

            If RadioButtonVertYes.Checked Or RadioButtonVertOnlySel.Checked Then
                ' Vertices are shown for both "yes" and "only selected". Each object's reference
                ' points go in a fresh list: the line's endpoints, every cube vertex, and the axis
                ' endpoints for the cylinder and pyramid.
                Dim verticil As New List(Of Point3D) From {l.Punto1, l.Punto2}
                TORSALIN.ModD3d25.DisegnaScriviVertici(verticil, DCdisplay)

                TORSALIN.ModD3d25.DisegnaScriviVertici(verticil, DCdisplay)

                verticil = New List(Of Point3D)
                For Each pv As Point3D In cubo.Vertici
                    verticil.Add(pv)
                Next
                TORSALIN.ModD3d25.DisegnaScriviVertici(verticil, DCdisplay)

                verticil = New List(Of Point3D)
                verticil.Add(cilindro.Punto1)
                verticil.Add(cilindro.Punto2)
                TORSALIN.ModD3d25.DisegnaScriviVertici(verticil, DCdisplay)

                verticil = New List(Of Point3D)
                verticil.Add(piramide.CentroBase)
                verticil.Add(piramide.Vertice)
                TORSALIN.ModD3d25.DisegnaScriviVertici(verticil, DCdisplay)

            End If

        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' The dialog opens preset to the label's font. The result is copied back after any outcome, so
    ''' a cancel leaves the font as it was. The text box gets a string such as "Arial; 9 pt;
    ''' Regular".
    ''' </summary>
    Private Sub BtnVertici_Click(sender As System.Object, e As System.EventArgs) Handles BtnVertici.Click
        Me.FontDialog1.Font = Me.lblCarattereVertici.Font
        FontDialog1.ShowDialog()
        Me.lblCarattereVertici.Font = FontDialog1.Font
        txtCarattereVertici.Text = FontDialog1.Font.Name & "; " & FontDialog1.Font.Size & " pt; " & FontDialog1.Font.Style.ToString
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub RadioButtonVertYes_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonVertYes.CheckedChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub RadioButtonVertNO_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonVertNO.CheckedChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub RadioButtonVertOnlySel_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButtonVertOnlySel.CheckedChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    ''' <summary>
    ''' The percentage maps linearly onto MaxLuce between 0.1 and 1.0. For example, 50 gives 0.1 +
    ''' 0.9 × 0.5 = 0.55. The repaint happens only while the light is on, because otherwise these
    ''' values have no effect.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NUpDown1.ValueChanged, NUpDown1.TextChanged
        Dim intensita_ombre As Single = (Convert.ToSingle(NUpDown1.Value)) / 100
        MinLuce = 0.1F 'Luce minima (non 0 per evitare completa oscurità)
        MaxLuce = 0.1F + 0.9F * intensita_ombre
        If ChkLuce.Checked = True Then
            PictureBox1.Invalidate()
        End If
        Me.Button1.Visible = True
    End Sub

    ''' <summary>
    ''' The editing control can be reused across cells, so the KeyPress handler is always removed
    ''' first and then added back only for the "Spessore" column. This stops handlers from stacking
    ''' up and keeps other columns unaffected.
    ''' </summary>
    Private Sub DgvParam_EditingControlShowing(sender As Object, e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DgvParam.EditingControlShowing
        Dim txt As DataGridViewTextBoxEditingControl = TryCast(e.Control, DataGridViewTextBoxEditingControl)
        If txt IsNot Nothing Then
            RemoveHandler txt.KeyPress, AddressOf Spessore_KeyPress
            If DgvParam.CurrentCell IsNot Nothing Then
                If DgvParam.CurrentCell.OwningColumn.HeaderText = "Spessore" Then AddHandler txt.KeyPress, AddressOf Spessore_KeyPress
            End If
        End If
    End Sub
    ''' <summary>
    ''' A typed "." becomes the culture's decimal separator, for example "," in an Italian culture,
    ''' so the value later passes IsNumeric and parses as a number.
    ''' </summary>
    Private Sub Spessore_KeyPress(sender As Object, e As KeyPressEventArgs)
        If e.KeyChar = "."c Then
            Dim dec As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            e.KeyChar = If(dec.Length > 0, dec(0), ","c)
        End If
    End Sub
    ''' <summary>
    ''' Catches dots that reach the cell without a keypress, such as pasted text, by replacing them
    ''' after editing ends.
    ''' </summary>
    Private Sub DgvParam_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvParam.CellEndEdit
        If DgvParam.Columns(e.ColumnIndex).HeaderText = "Spessore" Then
            Dim cell = DgvParam.Rows(e.RowIndex).Cells(e.ColumnIndex)
            cell.Value = Replace(cell.Value.ToString, ".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        End If
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub
    ''' <summary>
    ''' Cells in the "Colore" column open a color dialog instead of a text editor. Other cells are
    ''' selected and put straight into edit mode.
    ''' </summary>
    Private Sub DgvParam_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DgvParam.CellMouseDown
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            Dim cell = DgvParam.Rows(e.RowIndex).Cells(e.ColumnIndex)

            If DgvParam.Columns(e.ColumnIndex).HeaderText = "Colore" Then
                Dim col As Color = TORSALIN.ModD3d25.StringToColor(cell.Value)  ' Il tuo StringToColor gestisce sia "R;G;B" sia "ColorName"
                Using colorDialog As New ColorDialog
                    colorDialog.FullOpen = True
                    colorDialog.Color = col
                    If colorDialog.ShowDialog(Me) = DialogResult.OK Then
                        ' The color is stored as text through ColorToString, which the preview
                        ' reads back with StringToColor. The cell is painted in that color, with
                        ' white text on dark colors so the value stays readable.
                        cell.Value = TORSALIN.ModD3d25.ColorToString(colorDialog.Color)
                        cell.Style.BackColor = colorDialog.Color
                        cell.Style.SelectionBackColor = colorDialog.Color
                        cell.Style.ForeColor = If(TORSALIN.ModD3d25.IsColorDark(colorDialog.Color), Color.White, Color.Black)
                        cell.Style.SelectionForeColor = cell.Style.ForeColor
                        DgvParam.InvalidateCell(cell)
                    End If
                End Using
                PictureBox1.Invalidate()
                Me.Button1.Visible = True

            Else
                cell.Selected = True
                DgvParam.CurrentCell = cell
                ' 3. Se è TipoLinea, apri subito il dropdown
                If DgvParam.Columns(e.ColumnIndex).HeaderText = "TipoLinea" Then
                    ' SendKeys only queues F4, so the key is processed after BeginEdit below has
                    ' created the dropdown editor, which then opens.
                    System.Windows.Forms.SendKeys.Send("{F4}")
                End If

                DgvParam.BeginEdit(True)
            End If
        End If
    End Sub


    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub


    ''' <summary>
    ''' Missing or non-numeric image parameters are reset to neutral values: scale 1 and angle 0.
    ''' The fill becomes "Immagine: " plus the file name, and that is the fill text the preview
    ''' passes to each object.
    ''' </summary>
    Private Sub BtnApplyImg_Click(sender As System.Object, e As System.EventArgs) Handles BtnApplyImg.Click
        Me.PanelImmagine.Visible = False
        Me.Button1.Visible = True
        If Not IsNumeric(TxtScalaXImg.Text) Then TxtScalaXImg.Text = "1"
        If Not IsNumeric(TxtScalaYImg.Text) Then TxtScalaYImg.Text = "1"
        If Not IsNumeric(TxtAngImg.Text) Then TxtAngImg.Text = "0"
        TxtCampituraOggetti.Text = "Immagine: " & Me.TxtFileImmagine.Text
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' Image parameter changes only repaint and, unlike most handlers here, do not show Button1.
    ''' </summary>
    Private Sub TxtScalaXImg_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtScalaXImg.TextChanged
        PictureBox1.Invalidate()
    End Sub

    Private Sub TxtFileImmagine_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtFileImmagine.TextChanged
        PictureBox1.Invalidate()
    End Sub

    Private Sub TxtScalaYImg_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtScalaYImg.TextChanged
        PictureBox1.Invalidate()
    End Sub

    Private Sub TxtAngImg_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtAngImg.TextChanged
        PictureBox1.Invalidate()
    End Sub

    Private Sub CmbImageLayout_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CmbImageLayout.SelectedIndexChanged
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' The picked file is first copied into DirFileImage. Only after a successful copy is its bare
    ''' name, without the path, stored, because the file is then expected in that directory.
    ''' </summary>
    Private Sub Button16_Click(sender As System.Object, e As System.EventArgs) Handles Button16.Click
        Me.OpenFileDialog1.InitialDirectory = TORSALIN.ModD3d25.DirFileImage
        Me.OpenFileDialog1.FileName = Me.TxtFileImmagine.Text

        Dim result As DialogResult = Me.OpenFileDialog1.ShowDialog

        If result = DialogResult.OK Then
            If Not CopiaInDirFileImage(Me.OpenFileDialog1.FileName, Me.Text) Then Exit Sub
            Me.TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
        End If
    End Sub

    Private Sub chkOmbra_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkOmbraT.CheckedChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub ChkDrawPluce_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChkDrawPluce.CheckedChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub ChkOmbraO_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles ChkOmbraO.CheckedChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub TextBox3_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox3.TextChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub TextBox4_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox4.TextChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub TextBox5_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox5.TextChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub TextBox6_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox6.TextChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub TextBox2_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox2.TextChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    Private Sub TextBox7_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox7.TextChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

    ''' <summary>
    ''' Like the other option controls, toggling vertex coordinates repaints the preview and shows
    ''' Button1.
    ''' </summary>
    Private Sub CheckVertCoord_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckVertCoord.CheckedChanged
        PictureBox1.Invalidate()
        Me.Button1.Visible = True
    End Sub

End Class
