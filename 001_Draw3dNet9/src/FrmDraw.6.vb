' Lets the user edit the selected drawing object's properties directly in the property tree, and
' opens the dialogs that create new shapes. A click on a "Name = Value" node is routed by its
' parent node's caption and the property name to one of five floating editors: text box, combo
' box, color list, image panel or up-down counter. Each editor is placed over the node in
' SplitContainer1.Panel1 coordinates, hides any other editor first, and keeps the node in its Tag
' so the commit step knows which node to rewrite. The image panel rebuilds a semicolon-separated
' value, and only rewrites the node and redraws when AggiornaValoreCampo accepts it. The menu
' handlers open each shape form modally with its ID at -1, dispose it, then redraw.
Imports TORSALIN.ModD3d25
Partial Public Class FrmDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks an editor for the clicked node. Nodes without '=' are captions and open no value
    ''' editor, but the "Punto N." check at the end still runs for them.
    ''' </summary>
    Private Sub TreeViewProprieta_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeViewProprieta.NodeMouseClick
        'se clicco sul nome e' solo lettura altrimenti sono editabili
        If ComboBoxOggettiSel.Text = "Nessuno" Or ComboBoxOggettiSel.Text = "" Then Exit Sub

        Dim NodoPadre As String

        If e.Node.Text.Contains("="c) Then
            'read proprietà 
            Dim Proprieta As String = e.Node.Text.Split("="c)(0).Trim
            Dim Valore As String = e.Node.Text.Split("="c)(1).Trim
            ' Child nodes are routed by their group, which is the parent's caption. Root nodes
            ' have no parent and are routed by property name alone.
            If e.Node.Level > 0 Then
                NodoPadre = e.Node.Parent.Text

                ' The same property name opens different editors in different groups. For example,
                ' "Tipo" under "StileQuota" offers arrow styles, while under "Stile" it offers
                ' line types.
                Select Case NodoPadre
                    Case "Colori"
                        ' ColorDialog1.Color carries the parsed current color into the color list,
                        ' which receives it as the value to start from.
                        ColorDialog1.Color = StringToColor(Valore)
                        MostraListViewColore(e.Node, ColorDialog1.Color, Proprieta)

                    Case "Visualizza", "Riempimento"

                        If Proprieta = "MostraFacceNascoste" Then
                            MostraComboBoxEditNodo(e.Node, Valore, {"True", "False"})
                        ElseIf Proprieta = "Campitura" Then
                            MostraComboBoxEditNodo(e.Node, Valore, {"Trasparente", "Semitrasparente", "Opaco", "Immagine"})
                        ElseIf Proprieta = "Colore" Then
                            ColorDialog1.Color = StringToColor(Valore)
                            MostraListViewColore(e.Node, ColorDialog1.Color, Proprieta)
                        ElseIf Proprieta = "Immagine" Then
                            MostraPanelImmagine(e.Node, Valore)
                        End If


                    ' All coordinate-like groups use a free text box, so the typed value is only
                    ' checked when it is committed.
                    Case "Posizione", "Ancora", "Angoli", "Rotazione", "Dimensioni", "Punto1", "Punto2", "Centro", "Raggio", "PuntoInizio", "PuntoFine", "CentroBase", "Vertice"
                        MostraTextBoxEditNodo(e.Node, Valore)

                    Case "Stile", "Bordo"
                        If Proprieta = "Colore" Then
                            ColorDialog1.Color = StringToColor(Valore)
                            MostraListViewColore(e.Node, ColorDialog1.Color, Proprieta)
                        ElseIf Proprieta = "Spessore" Then
                            MostraTextBoxEditNodo(e.Node, Valore)
                        ElseIf Proprieta = "Tipo" OrElse Proprieta = "TipoLinea" OrElse Proprieta = "TipoBordo" Then
                            MostraComboBoxEditNodo(e.Node, Valore, {"Continua", "Tratteggiata", "Punteggiata", "Tratto-Punto", "Semitrasparente"})
                        ElseIf Proprieta = "Raccordo" Then '---- > POLILINEA
                            MostraComboBoxEditNodo(e.Node, Valore, {"Lineare", "Bezier", "Catmull", "Spline"})
                        End If

                    Case "StileQuota"
                        If Proprieta = "Tipo" Then
                            MostraComboBoxEditNodo(e.Node, Valore, {"Freccia Chiusa", "Freccia Aperta", "Anello", "Obliquo"})
                        ElseIf Proprieta = "Dimensione" OrElse Proprieta = "Angolo" Then
                            MostraTextBoxEditNodo(e.Node, Valore)
                        ElseIf Proprieta = "Colore" Then
                            ColorDialog1.Color = StringToColor(Valore)
                            MostraListViewColore(e.Node, ColorDialog1.Color, Proprieta)
                        End If
                    Case "Equazioni"
                        Select Case Proprieta
                            Case "X(s)", "Y(s)", "Z(s)", "S0", "S1", "DS"
                                MostraTextBoxEditNodo(e.Node, Valore)
                            Case "Tipo"
                                MostraComboBoxEditNodo(e.Node, Valore, {"Polilinea", "Bezier", "Catmull", "Spline"})
                        End Select
                    Case "Carattere"
                        If Proprieta = "Colore" Then
                            ColorDialog1.Color = StringToColor(Valore)
                            MostraListViewColore(e.Node, ColorDialog1.Color, Proprieta)
                        ElseIf Proprieta = "Font" Then
                            ' Fonts use the modal FontDialog instead of an inline editor. On OK,
                            ' the short font string goes into the hidden text box with the node as
                            ' Tag and is committed at once through the text-box commit path. On
                            ' cancel, nothing changes.
                            If FontDialog1.ShowDialog() = DialogResult.OK Then
                                TextBoxEditNodo.Text = FontToShortString(FontDialog1.Font)
                                TextBoxEditNodo.Tag = e.Node
                                AggiornaValoreCampoDaTextEdit()
                            End If
                        End If

                    Case "Opzioni"
                        Select Case Proprieta
                            Case "nCarRiga", "Interlinea", "Ridimensiona L", "Ridimensiona H"
                                MostraTextBoxEditNodo(e.Node, Valore)

                            Case "SfondoOpaco"
                                MostraComboBoxEditNodo(e.Node, Valore, {"True", "False"})
                            Case "ColoreSfondo"
                                ColorDialog1.Color = StringToColor(Valore)
                                MostraListViewColore(e.Node, ColorDialog1.Color, Proprieta)
                            Case "Layout"
                                MostraComboBoxEditNodo(e.Node, Valore, {"Nessuna", "Ripeti", "Ripeti Specchiando", "Stira"})
                        End Select
                End Select

                ' Children of "Punto N." or "Vertice N." nodes always get a text box. This check
                ' runs after the Select, so it also covers parents that match none of the cases.
                If e.Node.Parent.Text.Contains("Punto N.") Or e.Node.Parent.Text.Contains("Vertice N.") Then
                    MostraTextBoxEditNodo(e.Node, Valore)
                End If
            Else
                '   root
                Select Case Proprieta
                    Case "File"
                        ' The dialog opens in DirFileImage with the current file preselected.
                        ' Cancelling leaves the node untouched.
                        OpenFileDialog2.InitialDirectory = DirFileImage
                        OpenFileDialog2.FileName = Valore

                        If OpenFileDialog2.ShowDialog() <> DialogResult.OK Then Exit Sub
                        ' Only the bare file name is stored, so the image has to end up in
                        ' DirFileImage. That is why the copy comes before the commit.
                        TextBoxEditNodo.Text = OpenFileDialog2.SafeFileName
                        TextBoxEditNodo.Tag = e.Node
                        If (OpenFileDialog2.FileName <> "") Then
                            ' A failed copy is told and leaves the node as it was.
                            If Not CopiaInDirFileImage(OpenFileDialog2.FileName, Me.Text) Then Exit Sub
                        End If

                        AggiornaValoreCampoDaTextEdit()
                    ' These root properties are plain values edited as text.
                    Case "Raggio", "Lato", "BaseLato", "AngoloBase", "Descrizione"
                        MostraTextBoxEditNodo(e.Node, Valore)
                    Case "Hide"
                        MostraComboBoxEditNodo(e.Node, Valore, {"True", "False"})
                End Select
            End If
        End If

        ' The counter belongs to the "Punto N." and "Vertice N." nodes themselves. If another
        ' editor was also queued for the same click, whichever runs last hides the other through
        ' NascondiEditorNodo.
        If e.Node.Text.Contains("Punto N.") OrElse e.Node.Text.Contains("Vertice N.") Then
            MostraUpDownEditNodo(e.Node)
        End If
    End Sub

    ''' <summary>
    ''' Picks a new image file for the open image panel and commits the whole panel value at once.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        'selezione path immagine
        OpenFileDialog2.InitialDirectory = DirFileImage
        OpenFileDialog2.FileName = TxtFileImmagine.Text

        If OpenFileDialog2.ShowDialog() <> DialogResult.OK Then Exit Sub
        ' As in the tree handler, a failed copy is told and leaves the panel as it was.
        If OpenFileDialog2.FileName <> "" AndAlso Not CopiaInDirFileImage(OpenFileDialog2.FileName, Me.Text) Then Exit Sub
        ' The text box changes only after a successful copy, so the panel never names a file that
        ' is missing from DirFileImage.
        TxtFileImmagine.Text = OpenFileDialog2.SafeFileName


        AggiornaValoreCampoDaPanelImage()
    End Sub

    ''' <summary>
    ''' Rebuilds "File;ScalaX;ScalaY;Angolo;Layout" from the panel. Non-numeric fields fall back to
    ''' 1, 1 and 0, and a scale of zero or less becomes 1. For example, file "a.png", scale X "abc",
    ''' scale Y "-2", angle "30" and layout "Stira" give "a.png;1.00;1.00;30.00;Stira".
    ''' </summary>
    Private Sub AggiornaValoreCampoDaPanelImage()
        '"File;ScalaX;ScalaY;Angolo;Layout" 

        Dim sFile As String = TxtFileImmagine.Text
        Dim sScalaX As Single = 1
        Dim sScalaY As Single = 1

        Dim sAngolo As Single = 0
        Dim sLayout As String = DCglobale.ImageLayout

        If IsNumeric(TxtScalaXImg.Text) Then
            sScalaX = CSng(TxtScalaXImg.Text)
        End If

        If IsNumeric(TxtScalaYImg.Text) Then
            sScalaY = CSng(TxtScalaYImg.Text)
        End If
        If IsNumeric(TxtAlfaImg.Text) Then
            sAngolo = CSng(TxtAlfaImg.Text)
        End If

        If sScalaX <= 0 Then sScalaX = 1
        If sScalaY <= 0 Then sScalaY = 1

        sLayout = CmbImageLayout.Text

        Dim NewValore = sFile & ";" & Format(sScalaX, "0.00") & ";" & Format(sScalaY, "0.00") &
                    ";" & Format(sAngolo, "0.00") & ";" & sLayout

        ' The node comes from PanelImmagine.Tag, which MostraPanelImmagine sets, so the panel must
        ' have been opened from a node before this runs.
        Dim NodoGenitore As TreeNode = CType(PanelImmagine.Tag, TreeNode)
        Dim NomeGenitore As String = ""
        ' The parent caption, for example "Riempimento" or "Visualizza", tells AggiornaValoreCampo
        ' which group owns the "Immagine" field.
        If Not IsNothing(NodoGenitore.Parent) Then
            NomeGenitore = NodoGenitore.Parent.Text
        End If

        Dim lValore = NodoGenitore.Text.Split("="c)(1).Trim
        Dim AggiornaNodo As Boolean = False

        ' An unchanged value skips the update entirely. The node text and the drawing change only
        ' when AggiornaValoreCampo returns True.
        If lValore <> NewValore Then AggiornaNodo = AggiornaValoreCampo(NomeGenitore, "Immagine", NewValore)
        If AggiornaNodo Then
            NodoGenitore.Text = "Immagine = " + NewValore
            refreshDraw()
        End If
    End Sub

    ''' <summary>
    ''' Shows a counter that selects which point of the object's list the node refers to.
    ''' </summary>
    Public Sub MostraUpDownEditNodo(ByVal nodo As TreeNode)

        Dim boundsFinale As Rectangle = nodo.Bounds
        ' Converting through screen coordinates turns the node's position in the tree into a
        ' position in Panel1, where the editors live.
        Dim ptTopLeft As Drawing.Point = TreeViewProprieta.PointToScreen(New Point(boundsFinale.X, boundsFinale.Y))
        Dim Ptposizione As Point = SplitContainer1.Panel1.PointToClient(ptTopLeft)

        ' BeginInvoke defers the work until the click event has returned, so the editor appears
        ' after the tree has finished handling the click.
        BeginInvoke(Sub()
                        ' le frecce scelgono quale punto dell'elenco mostra il nodo
                        Dim indice As Integer
                        Dim elenco As IList = ElencoPuntiNodo(OggettoSelCorrente(), nodo, indice)
                        ' A missing or empty point list leaves whatever editor is already showing.
                        If elenco Is Nothing OrElse elenco.Count = 0 Then Return
                        NascondiEditorNodo()
                        ' The flag is raised around the programmatic Minimum, Maximum and Value
                        ' changes so they can be told apart from user edits.
                        CaricamentoEditor = True
                        NumericUpDownEditNodo.Minimum = 1
                        NumericUpDownEditNodo.Maximum = elenco.Count
                        ' The counter is 1-based and the index is not. An index of 2 in a 5-point
                        ' list shows 3, and an index past the end is clamped to the count.
                        NumericUpDownEditNodo.Value = Math.Min(indice + 1, elenco.Count)
                        CaricamentoEditor = False
                        NumericUpDownEditNodo.Tag = nodo
                        ' The counter sits just right of the node text but inside the tree. With
                        ' node X 30, node width 80, tree width 200 and counter width 60: Min(114,
                        ' 136) = 114, and Max(30, 114) = 114.
                        NumericUpDownEditNodo.Location = New Point(Math.Max(Ptposizione.X, Math.Min(Ptposizione.X + boundsFinale.Width + 4, TreeViewProprieta.Width - NumericUpDownEditNodo.Width - 4)), Ptposizione.Y)
                        NumericUpDownEditNodo.Visible = True
                        NumericUpDownEditNodo.BringToFront()
                        NumericUpDownEditNodo.Focus()
                    End Sub)
    End Sub

    ''' <summary>
    ''' Opens a free text editor over the node, with the current value selected so typing replaces
    ''' it.
    ''' </summary>
    Public Sub MostraTextBoxEditNodo(ByVal nodo As TreeNode, ByVal valore As String)


        Dim boundsFinale As Rectangle = nodo.Bounds
        Dim ptTopLeft As Drawing.Point = TreeViewProprieta.PointToScreen(New Point(boundsFinale.X, boundsFinale.Y))
        Dim ptDown As Drawing.Point = SplitContainer1.Panel1.PointToClient(ptTopLeft)
        ' The width stretches the box to 10 pixels short of the tree's right edge. With a tree
        ' width of 250 and a node X of 40, the box is 200 wide.
        Dim newX As Integer = TreeViewProprieta.Width - ptDown.X - 10


        BeginInvoke(Sub()
                        NascondiEditorNodo()
                        TextBoxEditNodo.Location = ptDown
                        TextBoxEditNodo.Width = newX
                        TextBoxEditNodo.Text = valore
                        TextBoxEditNodo.Tag = nodo
                        TextBoxEditNodo.Visible = True
                        TextBoxEditNodo.BringToFront()
                        TextBoxEditNodo.Focus()
                        TextBoxEditNodo.SelectAll()
                    End Sub)
    End Sub

    ''' <summary>
    ''' Opens a drop-down with fixed choices. The list is opened straight away, so one more click
    ''' picks a value.
    ''' </summary>
    Public Sub MostraComboBoxEditNodo(ByVal nodo As TreeNode, ByVal valore As String, ByVal opzioni As String())
        Dim boundsFinale As Rectangle = nodo.Bounds
        Dim ptTopLeft As Drawing.Point = TreeViewProprieta.PointToScreen(New Point(boundsFinale.X, boundsFinale.Y))
        Dim ptDown As Drawing.Point = SplitContainer1.Panel1.PointToClient(ptTopLeft)
        Dim newX As Integer = TreeViewProprieta.Width - ptDown.X - 10

        BeginInvoke(Sub()
                        NascondiEditorNodo()
                        CaricamentoEditor = True
                        ComboBoxEditNodo.Items.Clear()
                        ComboBoxEditNodo.Items.AddRange(opzioni)
                        ' A value that is not among the options gives IndexOf -1, which leaves the
                        ' combo with no selection.
                        ComboBoxEditNodo.SelectedIndex = Array.IndexOf(opzioni, valore)
                        CaricamentoEditor = False
                        ComboBoxEditNodo.Location = ptDown
                        ComboBoxEditNodo.Width = newX
                        ComboBoxEditNodo.Tag = nodo
                        ComboBoxEditNodo.Visible = True
                        ComboBoxEditNodo.BringToFront()
                        ComboBoxEditNodo.Focus()
                        ComboBoxEditNodo.DroppedDown = True
                    End Sub)

    End Sub

    ''' <summary>
    ''' Opens the color list for one property. The property name becomes the column header.
    ''' </summary>
    Private Sub MostraListViewColore(ByVal nodo As TreeNode, ByVal valoreAttuale As Color, ByVal nomeProprieta As String)


        Dim boundsFinale As Rectangle = nodo.Bounds
        Dim ptTopLeft As Drawing.Point = TreeViewProprieta.PointToScreen(New Point(boundsFinale.X, boundsFinale.Y))
        Dim ptDown As Drawing.Point = SplitContainer1.Panel1.PointToClient(ptTopLeft)

        BeginInvoke(Sub()
                        NascondiEditorNodo()
                        CaricaColoriListViewEditNodo(valoreAttuale)
                        ColumnHeader1.Text = nomeProprieta
                        ' The list is at least 100 pixels wide even when the node sits near the
                        ' right edge of the tree.
                        ListViewEditNodo.Width = Math.Max(TreeViewProprieta.Width - ptDown.X - 10, 100)
                        ' The column leaves room for the vertical scroll bar, so long lists do not
                        ' also need a horizontal one.
                        ColumnHeader1.Width = ListViewEditNodo.ClientSize.Width - SystemInformation.VerticalScrollBarWidth
                        ' righe da 20 pixel (SmallImageList 1x20), al più 10 visibili
                        ListViewEditNodo.Height = Math.Min(ListViewEditNodo.Items.Count, 10) * 20 + 4
                        ' se non sta sotto il nodo la lista sale fin dove serve
                        ListViewEditNodo.Location = New Point(ptDown.X, Math.Max(0, Math.Min(ptDown.Y, SplitContainer1.Panel1.ClientSize.Height - ListViewEditNodo.Height)))
                        ListViewEditNodo.Tag = nodo
                        ListViewEditNodo.Visible = True
                        ListViewEditNodo.BringToFront()
                        ListViewEditNodo.Focus()
                    End Sub)
    End Sub

    ''' <summary>
    ''' Loads the image value into the panel fields and places the panel over the node.
    ''' </summary>
    Public Sub MostraPanelImmagine(ByVal nodo As TreeNode, ByVal valore As String)
        Dim boundsFinale As Rectangle = nodo.Bounds
        Dim ptTopLeft As Drawing.Point = TreeViewProprieta.PointToScreen(New Point(boundsFinale.X, boundsFinale.Y))
        Dim ptDown As Drawing.Point = SplitContainer1.Panel1.PointToClient(ptTopLeft)
        Dim newX As Integer = TreeViewProprieta.Width - ptDown.X - 5

        BeginInvoke(Sub()
                        NascondiEditorNodo()
                        '"File;ScalaX;ScalaY;Angolo;Layout"
                        Dim campi() As String = valore.Split(";"c)
                        TxtFileImmagine.Text = If(campi.Length > 0, campi(0).Trim, "")
                        TxtScalaXImg.Text = If(campi.Length > 1, campi(1).Trim, Format(1, "0.00"))
                        TxtScalaYImg.Text = If(campi.Length > 2, campi(2).Trim, Format(1, "0.00"))
                        TxtAlfaImg.Text = If(campi.Length > 3, campi(3).Trim, Format(0, "0.00"))
                        CmbImageLayout.Text = If(campi.Length > 4, campi(4).Trim, DCglobale.ImageLayout)
                        ' non più stretto delle caselle che contiene; sale se non sta sotto il nodo
                        PanelImmagine.Width = Math.Max(newX, TxtFileImmagine.Right + 4)
                        ' Both coordinates are clamped so the whole panel stays inside Panel1, and
                        ' neither drops below 0.
                        PanelImmagine.Location = New Point(Math.Max(0, Math.Min(ptDown.X, SplitContainer1.Panel1.ClientSize.Width - PanelImmagine.Width)),
                                                           Math.Max(0, Math.Min(ptDown.Y, SplitContainer1.Panel1.ClientSize.Height - PanelImmagine.Height)))
                        PanelImmagine.Tag = nodo
                        PanelImmagine.Visible = True
                        PanelImmagine.BringToFront()
                        TxtScalaXImg.Focus()
                    End Sub)
    End Sub

    ''' <summary>
    ''' Weights the channels by perceived brightness on a 0 to 255 scale. Pure red (255,0,0) gives
    ''' about 54.2, so it is dark; pure green (0,255,0) gives about 182.4, so it is not.
    ''' </summary>
    Private Function IsColorScuro(ByVal colore As Color) As Boolean
        ' Formula per calcolare la luminosità percepita
        Dim luminosita As Double = (0.2126 * colore.R + 0.7152 * colore.G + 0.0722 * colore.B)

        ' Se la luminosità è sotto una certa soglia, è "scuro"
        Return luminosita < 128
    End Function


    ''' <summary>
    ''' Each creation handler creates its dialog with ID -1, shows it modally, disposes it, and
    ''' redraws so any change the dialog made appears.
    ''' </summary>
    Private Sub LineaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LineaToolStripMenuItem.Click
        Dim Linea As New FrmLinea With {.IDLinea = -1}
        Linea.ShowDialog()
        Linea.Dispose()
        refreshDraw()
    End Sub

    Private Sub PolilineaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PolilineaToolStripMenuItem.Click
        Dim polilinea As New FrmPolilinea With {.IDPolilinea = -1}
        polilinea.ShowDialog()
        polilinea.Dispose()
        refreshDraw()
    End Sub

    Private Sub CerchioToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CerchioToolStripMenuItem.Click
        Dim cerchio As New FrmCerchio With {.IDCerchio = -1, _
                                            .Text = "Cerchio"}
        cerchio.ShowDialog()
        cerchio.Dispose()
        refreshDraw()
    End Sub

    Private Sub ArcoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ArcoToolStripMenuItem.Click
        Dim arco As New FrmArco With {.IDArco = -1, _
                                      .Text = "Arco"}
        arco.ShowDialog()
        arco.Dispose()
        refreshDraw()
    End Sub

    Private Sub CuboToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CuboToolStripMenuItem.Click
        ' FrmCuboP serves both cube and parallelepiped. For a cube it hides the second and third
        ' size inputs and relabels the single side.
        Dim cubo As New FrmCuboP With {.IDCubo = -1, _
                                       .Text = "Cubo", _
                                       .Icon = My.Resources.CuboI}
        cubo.Label11.Visible = False
        cubo.Label12.Visible = False
        cubo.TextBox8.Visible = False
        cubo.TextBox9.Visible = False
        cubo.Label7.Text = "Lato        L"
        cubo.ShowDialog()
        cubo.Dispose()
        refreshDraw()
    End Sub

    Private Sub SferaToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SferaToolStripMenuItem.Click
        Dim sfera As New FrmSfera With {.IDSfera = -1}
        sfera.ShowDialog()
        sfera.Dispose()
        refreshDraw()
    End Sub

    Private Sub ParallelepipedoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParallelepipedoToolStripMenuItem.Click
        ' The same form shows those inputs explicitly, since the form instance could otherwise
        ' keep whatever its designer set.
        Dim inst As New FrmCuboP With {.IDCubo = -1, _
                                       .Text = "Parallelepipedo", _
                                       .Icon = My.Resources.ParallelepipedoI}
        inst.Label11.Visible = True
        inst.Label12.Visible = True
        inst.TextBox8.Visible = True
        inst.TextBox9.Visible = True
        inst.Label7.Text = "Lunghezza"
        inst.ShowDialog()
        inst.Dispose()
        refreshDraw()
    End Sub

    Private Sub CilindroToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CilindroToolStripMenuItem.Click
        Dim cilindro As New FrmCilindro With {.IDCilindro = -1}
        cilindro.ShowDialog()
        cilindro.Dispose()
        refreshDraw()
    End Sub

    Private Sub PiramideToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PiramideToolStripMenuItem.Click
        ' FrmConoP serves both pyramid and cone. Which ID property is set to -1 picks the shape.
        Dim piramide As New FrmConoP With {.IDPiramide = -1, _
                                           .Text = "Piramide"}
        piramide.ShowDialog()
        piramide.Dispose()
        refreshDraw()
    End Sub

    Private Sub ConoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConoToolStripMenuItem.Click
        Dim cono As New FrmConoP With {.IDCono = -1, _
                                       .Text = "Cono"}
        cono.ShowDialog()
        cono.Dispose()
        refreshDraw()
    End Sub

    Private Sub PoliedroToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PoliedroToolStripMenuItem.Click
        Dim poliedro As New FrmPoliedro With {.IDPoliedro = -1}
        poliedro.ShowDialog()
        poliedro.Dispose()
        refreshDraw()
    End Sub
End Class
