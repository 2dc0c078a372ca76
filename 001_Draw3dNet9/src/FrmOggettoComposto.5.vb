' Lets the composite-object form read and change the visual style of its child drawing objects:
' border line, fill, image and hidden-face drawing. LeggiPropVisFiglio looks a child up by type
' name and id and copies the fields that apply to its kind into a PropVisFiglio snapshot.
' BtnApplyVisFigli_Click works the other way, writing the editor controls onto every child
' selected in ListViewFigli and saving each through DB_ModificaOggetto. Image settings move
' between panel and editor as one semicolon string in lblImmagine,
' "file;scaleX;scaleY;alpha;layout", which BtnApply_Click builds and ToolStripButton4_Click parses
' back. Color buttons keep the chosen color in BackColor, and the handlers set datiModificati when
' something changes.
Imports TORSALIN
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModFileDB

Partial Public Class FrmOggettoComposto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snapshot of one child's style. UsaBordo and UsaRiempimento say which field groups the
    ''' object's kind has; fields of a group the kind lacks keep these defaults.
    ''' </summary>
    Private Class PropVisFiglio
        Public UsaBordo As Boolean = False
        Public TipoBordo As String = ""
        Public ColoreLinea As Color = SystemColors.ControlText
        Public Spessore As Single = 0
        Public UsaRiempimento As Boolean = False
        Public Campitura As String = ""
        Public Colore As Color = SystemColors.Control
        Public Immagine As String = ""
        Public UsaModalitaFacce As Boolean = False
        Public MostraFacceNascoste As Boolean = False
        Public TipoOggetto As String = ""
        ''' <summary>
        ''' Starts at -1 but is always overwritten with the requested id in LeggiPropVisFiglio.
        ''' </summary>
        Public IdOggetto As Integer = -1
    End Class

    ''' <summary>
    ''' Returns Nothing only when no object matches tipo and idSel. A tipo matching none of the
    ''' cases still returns a snapshot, with just TipoOggetto, IdOggetto and the defaults. For
    ''' example "Cubo" gives UsaRiempimento True and UsaBordo False, with Colore taken from
    ''' ColoreLati.
    ''' </summary>
    Private Function LeggiPropVisFiglio(ByVal tipo As String, ByVal idSel As Integer) As PropVisFiglio
        Dim res As New PropVisFiglio
        res.TipoOggetto = tipo
        res.IdOggetto = idSel
        ' The type string is used both for the lookup and for the Select Case below, so both must
        ' use the same spelling.
        Dim oggetto As IOggettoDraw = TrovaOggettoPerTipoEId(tipo, idSel)
        If oggetto Is Nothing Then
            Return Nothing
        End If
        Select Case tipo
            Case "Linea"
                ' CType throws InvalidCastException if the object found under this type name is
                ' not of the matching class; each case relies on the name and the class agreeing.
                Dim l As Linea = CType(oggetto, Linea)
                res.UsaBordo = True
                res.TipoBordo = l.TipoTratteggio
                res.ColoreLinea = l.Colore
                res.Spessore = l.Spessore
            Case "Polilinea"
                Dim l As Polilinea = CType(oggetto, Polilinea)
                res.UsaBordo = True
                res.TipoBordo = l.TipoTratteggio
                res.ColoreLinea = l.Colore
                res.Spessore = l.Spessore
            ' Curva, Superficie, Cerchio, Arco and Poliedro keep their border in TipoLinea,
            ' ColoreLinea and SpessoreLinea. Linea and Polilinea use TipoTratteggio, Colore and
            ' Spessore, so the snapshot maps both naming sets to the same fields.
            Case "Curva"
                Dim l As Curva = CType(oggetto, Curva)
                res.UsaBordo = True
                res.TipoBordo = l.TipoLinea
                res.ColoreLinea = l.ColoreLinea
                res.Spessore = l.SpessoreLinea
            Case "Superficie"
                Dim l As Superficie = CType(oggetto, Superficie)
                res.UsaBordo = True
                res.TipoBordo = l.TipoLinea
                res.ColoreLinea = l.ColoreLinea
                res.Spessore = l.SpessoreLinea

                res.UsaRiempimento = True
                res.Campitura = l.Campitura
                res.Colore = l.ColoreRiempimento
                res.Immagine = l.Immagine
            Case "Cerchio"
                Dim c As Cerchio = CType(oggetto, Cerchio)
                res.UsaBordo = True
                res.TipoBordo = c.TipoLinea
                res.ColoreLinea = c.ColoreLinea
                res.Spessore = c.SpessoreLinea

                res.UsaRiempimento = True
                res.Campitura = c.Campitura
                res.Colore = c.ColoreRiempimento
                res.Immagine = c.Immagine
            Case "Arco"
                Dim a As Arco = CType(oggetto, Arco)
                res.UsaBordo = True
                res.TipoBordo = a.TipoLinea
                res.ColoreLinea = a.ColoreLinea
                res.Spessore = a.SpessoreLinea

                res.UsaRiempimento = True
                res.Campitura = a.Campitura
                res.Colore = a.ColoreRiempimento
                res.Immagine = a.Immagine
            ' Solids other than Poliedro have no border, so UsaBordo stays False. Where base and
            ' side colors exist, only ColoreLati is read, so a differing base color is not shown.
            Case "Cubo"
                Dim c As Cubo = CType(oggetto, Cubo)
                res.UsaRiempimento = True
                res.Campitura = c.Campitura
                res.Colore = c.ColoreLati
                res.Immagine = c.Immagine
                res.MostraFacceNascoste = c.MostraFacceNascoste
            Case "Parallelepipedo"
                Dim p As Parallelepipedo = CType(oggetto, Parallelepipedo)
                res.UsaRiempimento = True
                res.Campitura = p.Campitura
                res.Colore = p.ColoreLati
                res.Immagine = p.Immagine
                res.MostraFacceNascoste = p.MostraFacceNascoste
            ' Sfera has one Colore instead of separate face colors.
            Case "Sfera"
                Dim s As Sfera = CType(oggetto, Sfera)
                res.UsaRiempimento = True
                res.Campitura = s.Campitura
                res.Colore = s.Colore
                res.Immagine = s.Immagine
                res.MostraFacceNascoste = s.MostraFacceNascoste
            Case "Cilindro"
                Dim c As Cilindro = CType(oggetto, Cilindro)
                res.UsaRiempimento = True
                res.Campitura = c.Campitura
                res.Colore = c.ColoreLati
                res.Immagine = c.Immagine
                res.MostraFacceNascoste = c.MostraFacceNascoste
            ' Cono keeps its side color in ColoreLaterale, not ColoreLati.
            Case "Cono"
                Dim c As Cono = CType(oggetto, Cono)
                res.UsaRiempimento = True
                res.Campitura = c.Campitura
                res.Colore = c.ColoreLaterale
                res.Immagine = c.Immagine
                res.MostraFacceNascoste = c.MostraFacceNascoste
            Case "Piramide"
                Dim p As Piramide = CType(oggetto, Piramide)
                res.UsaRiempimento = True
                res.Campitura = p.Campitura
                res.Colore = p.ColoreLati
                res.Immagine = p.Immagine
                res.MostraFacceNascoste = p.MostraFacceNascoste
            ' Poliedro is the only solid that fills both the border group and the fill group.
            Case "Poliedro"
                Dim p As Poliedro = CType(oggetto, Poliedro)
                res.UsaBordo = True
                res.TipoBordo = p.TipoLinea
                res.ColoreLinea = p.ColoreLinea
                res.Spessore = p.SpessoreLinea

                res.UsaRiempimento = True
                res.Campitura = p.Campitura
                res.Colore = p.Colore

                res.Immagine = p.Immagine
                res.MostraFacceNascoste = p.MostraFacceNascoste
        End Select
        Return res
    End Function

    ''' <summary>
    ''' The three fill buttons differ only in the fill mode name they pass to ImpostaCampitura;
    ''' BtnApply_Click passes "Immagine" the same way.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ImpostaCampitura("Trasparente")
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ImpostaCampitura("Semitrasparente")
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ImpostaCampitura("Opaco")
    End Sub

    ''' <summary>
    ''' Opens the image panel, pre-filled from the string in lblImmagine. Example:
    ''' "tex.png;2.00;0.50;0.30;Tile" puts tex.png in the file box, 2 and 0.5 in the scale boxes,
    ''' 0.3 in alpha and Tile in the layout combo. Missing trailing fields keep 1, 1, 0 and "".
    ''' datiModificati is set on opening, even if the panel is then closed without applying.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        datiModificati = True
        Dim items() As String = {}
        Dim parti = lblImmagine.Text
        If String.IsNullOrEmpty(parti) = False Then
            Dim ScalaX = 1.0!
            Dim ScalaY = 1.0!
            Dim alfa = 0.0!
            Dim imageLayer = ""
            ' CSng reads items 1 and 2 in the current culture. The matching Format calls in
            ' BtnApply_Click write them in the same culture, so the round trip agrees.
            items = parti.Split(";"c)
            If items.Length > 0 Then
                TxtFileImmagine.Text = items(0)
            End If
            If items.Length > 1 Then
                ScalaX = CSng(items(1))
            End If
            If items.Length > 2 Then
                ScalaY = CSng(items(2))
            End If
            If items.Length > 3 Then
                alfa = items(3)
            End If
            If items.Length > 4 Then
                imageLayer = items(4)
            End If
            ' A scale of zero or below would make the image vanish or flip, so it is reset to 1;
            ' "0" or "-2" both become 1.
            If ScalaX <= 0 Then ScalaX = 1
            If ScalaY <= 0 Then ScalaY = 1

            TxtScalaXImg.Text = ScalaX
            TxtScalaYImg.Text = ScalaY
            TxtAlfaImg.Text = alfa
            CmbImageLayout.Text = imageLayer
        End If
        ' While the panel is open Enter runs BtnApply, and no Cancel button is set, so Escape does
        ' not close the form.
        Me.AcceptButton = BtnApply
        Me.CancelButton = Nothing
        PanelImmagine.Visible = True
        PanelImmagine.BringToFront()
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' The label text holds the toggle state. From "Non Disegnare Facce non visibili" it
        ' switches to "Disegna Facce non visibili" with Tag True; any other text takes the Else
        ' branch. BtnApplyVisFigli_Click reads Tag as the MostraFacceNascoste value.
        If Label23.Text = "Non Disegnare Facce non visibili" Then
            ToolStripButton5.Image = My.Resources.Cubo2
            Label23.Text = "Disegna Facce non visibili"
            ToolStripButton5.Tag = True
        Else
            ToolStripButton5.Image = My.Resources.Cubo3
            Label23.Text = "Non Disegnare Facce non visibili"
            ToolStripButton5.Tag = False
        End If
        datiModificati = True
        ' Invalidate makes the preview redraw with the new setting.
        PicOggetto.Invalidate()
    End Sub

    ''' <summary>
    ''' Clicking the label acts like clicking the button. Passing Nothing as sender works because
    ''' the handler never reads it.
    ''' </summary>
    Private Sub Label23_Click(sender As Object, e As EventArgs) Handles Label23.Click
        ToolStripButton5_Click(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Button7 holds the border line color in its BackColor. BtnApplyVisFigli_Click treats
    ''' SystemColors.Control as "not chosen", so that exact color can never be applied. The dialog
    ''' opens on the current color.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ColorDialog1.Color = Button7.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Button7.BackColor = ColorDialog1.Color
            PicOggetto.Invalidate()
            datiModificati = True
        End If
    End Sub

    ''' <summary>
    ''' Button8 does the same for the fill color, with the same SystemColors.Control rule.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ColorDialog1.Color = Button8.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Button8.BackColor = ColorDialog1.Color
            PicOggetto.Invalidate()
            datiModificati = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the image string from the panel. A non-numeric box falls back to 1, 1 or 0, and
    ''' scales of zero or below become 1. Format "0.00" rounds to two decimals: scale 1.234 and
    ''' alpha 0.5 give "img.png;1.23;1.00;0.50;Stretch".
    ''' </summary>
    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        Dim fileImage = TxtFileImmagine.Text
        Dim ScalaX = 1.0!
        Dim ScalaY = 1.0!
        Dim alfa = 0.0!
        Dim imageLayer = CmbImageLayout.Text
        If IsNumeric(TxtScalaXImg.Text) Then ScalaX = CSng(TxtScalaXImg.Text)
        If IsNumeric(TxtScalaYImg.Text) Then ScalaY = CSng(TxtScalaYImg.Text)
        If IsNumeric(TxtAlfaImg.Text) Then alfa = TxtAlfaImg.Text
        If ScalaX <= 0 Then ScalaX = 1
        If ScalaY <= 0 Then ScalaY = 1
        fileImage = fileImage & ";" & Format(ScalaX, "0.00") & ";" & Format(ScalaY, "0.00") & ";" & Format(alfa, "0.00") & ";" & imageLayer
        lblImmagine.Text = fileImage
        ' The string is stored in lblImmagine before the fill mode is switched to "Immagine". That
        ' string is what BtnApplyVisFigli_Click later copies into each child's Immagine.
        ImpostaCampitura("Immagine")
        PanelImmagine.Visible = False
    End Sub

    ''' <summary>
    ''' Browsing starts in DirFileImage. Only the bare file name (SafeFileName) is kept, so the
    ''' image is looked up by name in that folder, not by its original path.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        OpenFileDialog1.InitialDirectory = DirFileImage
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        If OpenFileDialog1.FileName <> "" Then
            ' A failed copy keeps the previous name. An existing file of the same name is
            ' overwritten.
            If CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
        End If
    End Sub

    ''' <summary>
    ''' Applies the editor to every selected child. Each group is written only when its control
    ''' shows a choice: a combo selection, a color other than SystemColors.Control, a numeric
    ''' thickness, a visible non-empty lblCampitura, or a non-Nothing Tag. With no selection nothing
    ''' happens and the panel stays open.
    ''' </summary>
    Private Sub BtnApplyVisFigli_Click(sender As Object, e As EventArgs) Handles BtnApplyVisFigli.Click
        If ListViewFigli.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim newLineType As String = ""
        Dim newLineColor As Color = SystemColors.Control
        Dim newLineThick As Single = 0
        Dim newCampitura As String = ""
        Dim newFillColor As Color = SystemColors.Control
        ' Read once before the loop, so every selected child gets the same image string.
        Dim newImageFileName As String = lblImmagine.Text.Trim

        Dim newFacce As Boolean = False

        Dim newModLine As Boolean = False
        Dim newModLineColor As Boolean = False
        Dim newModLineThick As Boolean = False
        Dim newModCampitura As Boolean = False
        Dim newModFillColor As Boolean = False
        Dim newModFacce As Boolean = False

        If ComboBox1.SelectedIndex >= 0 Then
            newLineType = ComboBox1.SelectedItem.ToString
            newModLine = True
        End If

        If Button7.BackColor <> SystemColors.Control Then
            newLineColor = Button7.BackColor
            newModLineColor = True
        End If
        ' IsNumeric accepts "0", so a thickness of 0 is applied. Text that is not a number leaves
        ' each child's thickness unchanged.
        If IsNumeric(TextBox1.Text) Then
            newLineThick = CSng(TextBox1.Text)
            newModLineThick = True
        End If
        If lblCampitura.Visible AndAlso lblCampitura.Text <> "" Then
            newCampitura = lblCampitura.Text
            newModCampitura = True
        End If
        If Button8.BackColor <> SystemColors.Control Then
            newFillColor = Button8.BackColor
            newModFillColor = True
        End If
        ' Tag must be a Boolean or a string CBool accepts, such as "True" or "False". The face
        ' button's click handler sets Tag on every toggle.
        If ToolStripButton5.Tag IsNot Nothing Then
            newModFacce = True
            newFacce = CBool(ToolStripButton5.Tag)
        End If

        ' The id comes from column 0 through Val, which reads the leading digits ("12" gives 12;
        ' text with no leading digits gives 0). The type comes from column 1 and must match one of
        ' the case labels. A child that the lookup cannot find is skipped silently.
        For Each item As ListViewItem In ListViewFigli.SelectedItems
            Dim idOggetto As Integer = Val(item.SubItems(0).Text)
            Dim tipoOggetto As String = item.SubItems(1).Text
            Dim oggetto As IOggettoDraw = TrovaOggettoPerTipoEId(tipoOggetto, idOggetto)
            If oggetto IsNot Nothing Then
                Select Case tipoOggetto
                    Case "Linea"
                        Dim l As Linea = CType(oggetto, Linea)
                        If newModLine = True Then l.TipoTratteggio = newLineType
                        If newModLineColor = True Then l.Colore = newLineColor
                        If newModLineThick Then l.Spessore = newLineThick
                    Case "Polilinea"
                        Dim l As Polilinea = CType(oggetto, Polilinea)
                        If newModLine = True Then l.TipoTratteggio = newLineType
                        If newModLineColor = True Then l.Colore = newLineColor
                        If newModLineThick Then l.Spessore = newLineThick
                    Case "Curva"
                        Dim l As Curva = CType(oggetto, Curva)
                        If newModLine = True Then l.TipoLinea = newLineType
                        If newModLineColor = True Then l.ColoreLinea = newLineColor
                        If newModLineThick Then l.SpessoreLinea = newLineThick
                    Case "Superficie"
                        Dim l As Superficie = CType(oggetto, Superficie)
                        If newModLine = True Then l.TipoLinea = newLineType
                        If newModLineColor = True Then l.ColoreLinea = newLineColor
                        If newModLineThick Then l.SpessoreLinea = newLineThick
                        If newModCampitura Then
                            l.Campitura = newCampitura
                            ' Changing the fill mode to anything but "Immagine" clears the image
                            ' name. If the fill mode is not changed, Immagine is left as it was
                            ' even when lblImmagine differs.
                            If newCampitura = "Immagine" Then
                                l.Immagine = newImageFileName
                            Else
                                l.Immagine = ""
                            End If
                        End If
                        If newModFillColor = True Then l.ColoreRiempimento = newFillColor
                    Case "Cerchio"
                        Dim c As Cerchio = CType(oggetto, Cerchio)
                        If newModLine = True Then c.TipoLinea = newLineType
                        If newModLineColor = True Then c.ColoreLinea = newLineColor
                        If newModLineThick Then c.SpessoreLinea = newLineThick
                        If newModCampitura Then
                            c.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                c.Immagine = newImageFileName
                            Else
                                c.Immagine = ""
                            End If
                        End If
                        If newModFillColor = True Then c.ColoreRiempimento = newFillColor
                    Case "Arco"
                        Dim a As Arco = CType(oggetto, Arco)
                        If newModLine = True Then a.TipoLinea = newLineType
                        If newModLineColor = True Then a.ColoreLinea = newLineColor
                        If newModLineThick Then a.SpessoreLinea = newLineThick
                        If newModCampitura Then
                            a.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                a.Immagine = newImageFileName
                            Else
                                a.Immagine = ""
                            End If
                        End If
                        If newModFillColor = True Then a.ColoreRiempimento = newFillColor
                    Case "Cubo"
                        Dim c As Cubo = CType(oggetto, Cubo)
                        If newModCampitura Then
                            c.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                c.Immagine = newImageFileName
                            Else
                                c.Immagine = ""
                            End If
                        End If
                        ' A solid's single fill color goes to every face color it has: three for
                        ' Cubo, Parallelepipedo and Cilindro, two for Cono and Piramide.
                        If newModFillColor = True Then
                            c.ColoreBaseInferiore = newFillColor
                            c.ColoreLati = newFillColor
                            c.ColoreBaseSuperiore = newFillColor
                        End If
                        If newModFacce Then
                            c.MostraFacceNascoste = newFacce
                        End If
                    Case "Parallelepipedo"
                        Dim p As Parallelepipedo = CType(oggetto, Parallelepipedo)
                        If newModCampitura Then
                            p.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                p.Immagine = newImageFileName
                            Else
                                p.Immagine = ""
                            End If
                        End If
                        If newModFillColor = True Then
                            p.ColoreBaseSuperiore = newFillColor
                            p.ColoreLati = newFillColor
                            p.ColoreBaseInferiore = newFillColor
                        End If
                        If newModFacce Then
                            p.MostraFacceNascoste = newFacce
                        End If
                    Case "Sfera"
                        Dim s As Sfera = CType(oggetto, Sfera)
                        If newModCampitura Then
                            s.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                s.Immagine = newImageFileName
                            Else
                                s.Immagine = ""
                            End If
                        End If
                        ' Sfera has only one color, so the fill color replaces it directly.
                        If newModFillColor = True Then s.Colore = newFillColor
                        If newModFacce Then
                            s.MostraFacceNascoste = newFacce
                        End If
                    Case "Cilindro"
                        Dim c As Cilindro = CType(oggetto, Cilindro)
                        If newModCampitura Then
                            c.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                c.Immagine = newImageFileName
                            Else
                                c.Immagine = ""
                            End If
                        End If
                        If newModFillColor = True Then
                            c.ColoreBaseSuperiore = newFillColor
                            c.ColoreLati = newFillColor
                            c.ColoreBaseInferiore = newFillColor
                        End If
                        If newModFacce Then
                            c.MostraFacceNascoste = newFacce
                        End If
                    Case "Cono"
                        Dim c As Cono = CType(oggetto, Cono)
                        If newModCampitura Then
                            c.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                c.Immagine = newImageFileName
                            Else
                                c.Immagine = ""
                            End If
                        End If
                        If newModFillColor = True Then
                            c.ColoreLaterale = newFillColor
                            c.ColoreBase = newFillColor
                        End If
                        If newModFacce Then
                            c.MostraFacceNascoste = newFacce
                        End If
                    Case "Piramide"
                        Dim p As Piramide = CType(oggetto, Piramide)
                        If newModCampitura Then
                            p.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                p.Immagine = newImageFileName
                            Else
                                p.Immagine = ""
                            End If
                        End If
                        If newModFillColor = True Then
                            p.ColoreLati = newFillColor
                            p.ColoreBase = newFillColor
                        End If
                        If newModFacce Then
                            p.MostraFacceNascoste = newFacce
                        End If
                    ' Poliedro takes both the border group and the fill group, like the flat
                    ' filled shapes, plus the hidden-face setting of the solids.
                    Case "Poliedro"
                        Dim p As Poliedro = CType(oggetto, Poliedro)
                        If newModLine = True Then p.TipoLinea = newLineType
                        If newModLineColor = True Then p.ColoreLinea = newLineColor
                        If newModLineThick Then p.SpessoreLinea = newLineThick
                        If newModCampitura Then
                            p.Campitura = newCampitura
                            If newCampitura = "Immagine" Then
                                p.Immagine = newImageFileName
                            Else
                                p.Immagine = ""
                            End If
                        End If
                        If newModFillColor = True Then
                            p.Colore = newFillColor
                        End If
                        If newModFacce Then
                            p.MostraFacceNascoste = newFacce
                        End If
                End Select
                ' Every child that was found is saved, even one whose type matched no case or
                ' whose fields were all left unchanged.
                If tipoOggetto <> "" Then
                    DB_ModificaOggetto(oggetto, Nothing)
                End If
            End If
        Next
        ' The list and preview are refreshed only after all children are updated and saved. The
        ' style panel (Panel5) then closes and the child toolbar (TSfigli) shows again.
        AggiornaListViewFigli()
        PicOggetto.Invalidate()
        Panel5.Visible = False
        TSfigli.Visible = True
    End Sub

End Class
