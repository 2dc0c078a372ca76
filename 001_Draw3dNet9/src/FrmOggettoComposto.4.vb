' Part of the composite-object form that manages the object's children. The two DB_ helpers work
' on the shared connection cnn without a transaction: one sets IdOggettoPadre to -1 in every table
' that can hold children, and the other sends one object to its type-specific save routine. The
' toolbar handlers attach children (BtnSel) and detach them (TSdelOggettoFiglio) in memory on
' Oggetto.Figli, set datiModificati, and refresh the lists and the preview. In both list views, a
' child is found from the numeric ID in column 0 and, in the children list, the type name in
' column 1. TSVisFigli merges the visual properties of the selected children into Panel5, and
' Button5 closes that panel again.
Imports TORSALIN

Partial Public Class FrmOggettoComposto
    Inherits System.Windows.Forms.Form

    ' ============================================================
    '  Contesto
    ' ============================================================

    ' ============================================================
    '  DB — Gestione figli base
    ' ============================================================

    ''' <summary>
    ''' Dissocia (IdOggettoPadre = -1) tutti i figli base collegati
    ''' al padre, direttamente nel DB senza transazione.
    ''' </summary>
    Private Sub DB_DissociaTuttiFigliBase(ByVal idPadre As Integer)

        ' The table list is every base type name plus the composite table, so nested composites
        ' are detached too. For example, if tipiBase held two names, three UPDATE statements would
        ' run, one per table.
        Dim tipi As String() = tipiBase.Concat(New String() {"OggettiComposti"}).ToArray()

        For Each tipo As String In tipi

            ' The table name can only be spliced into the text because SQL parameters cannot stand
            ' for identifiers. The brackets keep names with spaces or reserved words valid, while
            ' the parent ID still goes through a parameter.
            Dim sql As String =
                $"UPDATE [{tipo}] SET IdOggettoPadre = -1 WHERE IdOggettoPadre = @P"

            Using cmd As New SQLite.SQLiteCommand(sql, cnn)
                cmd.Parameters.AddWithValue("@P", idPadre)
                ' ExecuteNonQuery changes every row pointing at idPadre, including zero rows when
                ' a table has no such children. An error in one table stops the loop and leaves
                ' the earlier tables already updated.
                cmd.ExecuteNonQuery()
            End Using

        Next

    End Sub

    ''' <summary>
    ''' Salva nel DB un singolo oggetto (base o composto) già modificato
    ''' in memoria, senza transazione.
    ''' </summary>
    Private Sub DB_ModificaOggettoBase(ByVal o As IOggettoDraw)

        ' The first matching TypeOf branch picks the save routine. Each call passes Nothing as its
        ' second argument, in line with the no-transaction mode of this method. An object matching
        ' no branch is not written at all.
        If TypeOf o Is Linea Then
            DB_ModificaLinea(CType(o, Linea), Nothing)
        ElseIf TypeOf o Is Polilinea Then
            DB_ModificaPolilinea(CType(o, Polilinea), Nothing)
        ElseIf TypeOf o Is Curva Then
            DB_ModificaCurva(CType(o, Curva), Nothing)
        ElseIf TypeOf o Is Superficie Then
            DB_ModificaSuperficie(CType(o, Superficie), Nothing)
        ElseIf TypeOf o Is Cerchio Then
            DB_ModificaCerchio(CType(o, Cerchio), Nothing)
        ElseIf TypeOf o Is Arco Then
            DB_ModificaArco(CType(o, Arco), Nothing)
        ElseIf TypeOf o Is Immagine Then
            DB_ModificaImmagine(CType(o, Immagine), Nothing)
        ElseIf TypeOf o Is Testo Then
            DB_ModificaTesto(CType(o, Testo), Nothing)
        ElseIf TypeOf o Is Quota Then
            DB_ModificaQuota(CType(o, Quota), Nothing)
        ElseIf TypeOf o Is Cubo Then
            DB_ModificaCubo(CType(o, Cubo), Nothing)
        ElseIf TypeOf o Is Sfera Then
            DB_ModificaSfera(CType(o, Sfera), Nothing)
        ElseIf TypeOf o Is Cilindro Then
            DB_ModificaCilindro(CType(o, Cilindro), Nothing)
        ElseIf TypeOf o Is Piramide Then
            DB_ModificaPiramide(CType(o, Piramide), Nothing)
        ElseIf TypeOf o Is Parallelepipedo Then
            DB_ModificaParallelepipedo(CType(o, Parallelepipedo), Nothing)
        ElseIf TypeOf o Is Cono Then
            DB_ModificaCono(CType(o, Cono), Nothing)
        ElseIf TypeOf o Is Poliedro Then
            DB_ModificaPoliedro(CType(o, Poliedro), Nothing)
        ElseIf TypeOf o Is OggettoComposto Then
            DB_ModificaOggettoComposto(CType(o, OggettoComposto), Nothing)
        End If

    End Sub

    ' ============================================================
    '  Formattazione testo informativo
    ' ============================================================

    ''' <summary>
    ''' Restituisce una stringa descrittiva dell'oggetto in base al suo tipo reale.
    ''' </summary>
    Private Function GetInfoText(ByVal o As IOggettoDraw) As String

        ' Each coordinate is shown with exactly three decimals through Format, so the decimal
        ' separator follows the current culture. With an Italian culture, (1, 2.5, -0.1234)
        ' becomes "(1,000;2,500;-0,123)", and the semicolons keep the comma decimals readable.
        Dim fmt = Function(p As Point3D) $"({Format(p.X, "0.000")};{Format(p.Y, "0.000")};{Format(p.Z, "0.000")})"

        If TypeOf o Is Linea Then
            Dim l = CType(o, Linea)
            Return $"P1={fmt(l.Punto1)}  P2={fmt(l.Punto2)}"

        ElseIf TypeOf o Is Polilinea Then
            Dim pl = CType(o, Polilinea)
            ' This guard comes before the indexing below; without it, Punti(0) on an empty list
            ' would throw.
            If pl.Punti.Count = 0 Then Return "(0 punti)"
            ' Only the count and the first and last points are shown. A 5-point polyline reads
            ' "N=5  P1=(...)  PN=(...)" with Punti(4) as PN.
            Return $"N={pl.Punti.Count}  P1={fmt(pl.Punti(0))}  PN={fmt(pl.Punti(pl.Punti.Count - 1))}"

        ElseIf TypeOf o Is Superficie Then
            Dim s = CType(o, Superficie)
            ' Same empty guard as for polylines, applied to the vertex list.
            If s.Vertici.Count = 0 Then Return "(0 vertici)"
            Return $"N={s.Vertici.Count}  P1={fmt(s.Vertici(0))}  PN={fmt(s.Vertici(s.Vertici.Count - 1))}"

        ElseIf TypeOf o Is Cerchio Then
            Dim c = CType(o, Cerchio)
            ' The radius uses default number formatting, not the three-decimal coordinate format.
            Return $"Centro={fmt(c.Centro)}  R={c.Raggio}"

        ElseIf TypeOf o Is Arco Then
            Dim a = CType(o, Arco)
            Return $"Centro={fmt(a.Centro)}  PIni={fmt(a.PuntoInizio)}  PFine={fmt(a.PuntoFine)}"

        ElseIf TypeOf o Is Cubo Then
            Dim cb = CType(o, Cubo)
            Return $"Pos={fmt(cb.Posizione)}  Lato={cb.Lato}"

        ElseIf TypeOf o Is Sfera Then
            Dim s = CType(o, Sfera)
            Return $"Centro={fmt(s.Centro)}  R={s.Raggio}"

        ElseIf TypeOf o Is Cilindro Then
            Dim c = CType(o, Cilindro)
            Return $"P1={fmt(c.Punto1)}  P2={fmt(c.Punto2)}  R={c.Raggio}"

        ElseIf TypeOf o Is Piramide Then
            Dim p = CType(o, Piramide)
            Return $"CentroBase={fmt(p.CentroBase)}  Vertice={fmt(p.Vertice)}  Base={p.BaseLato}"

        ElseIf TypeOf o Is Parallelepipedo Then
            Dim par = CType(o, Parallelepipedo)
            Return $"Pos={fmt(par.Posizione)}  L={par.Lunghezza}  W={par.Larghezza}  H={par.Altezza}"

        ElseIf TypeOf o Is Cono Then
            Dim c = CType(o, Cono)
            Return $"CentroBase={fmt(c.CentroBase)}  Vertice={fmt(c.Vertice)}  R={c.Raggio}"

        ElseIf TypeOf o Is Poliedro Then
            Dim p = CType(o, Poliedro)
            ' Solids described by mesh only report their vertex and face counts, not their
            ' coordinates.
            Return $"{p.Descrizione}  V={p.Vertici.Count}  F={p.Facce.Count}"

        ElseIf TypeOf o Is OggettoComposto Then
            Dim oc = CType(o, OggettoComposto)
            Return $"{oc.Descrizione}  Centro={fmt(oc.Centro)}  Figli={oc.Figli.Count}"

        Else
            ' Types with no branch here (for example Curva, Testo, Quota, Immagine) get an empty
            ' string.
            Return ""
        End If

    End Function

    ' ============================================================
    '  Toolbar figli
    ' ============================================================

    Private Sub TSdelOggettoFiglio_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSdelOggettoFiglio.Click

        ' Nothing can be removed when no composite is loaded.
        If Oggetto Is Nothing Then Exit Sub

        If ListViewFigli.SelectedItems.Count = 0 Then
            MsgBox("Selezionare un Oggetto Figlio da Rimuovere", vbExclamation, "Rimuovi Figlio " & Text)
            Exit Sub
        End If

        If MsgBox("Rimuovere l'oggetto/i selezionato/i dai figli?",
                  MsgBoxStyle.Question + MsgBoxStyle.YesNo,
                  "Rimuovi figlio") = MsgBoxResult.No Then Exit Sub

        Dim modificato As Boolean = False

        For Each li As ListViewItem In ListViewFigli.SelectedItems

            Dim idFiglio As Integer
            ' Rows whose ID column is not a whole number are skipped instead of raising an error.
            If Integer.TryParse(li.SubItems(0).Text, idFiglio) = False Then Continue For

            Dim tipoFiglio As String = li.SubItems(1).Text
            Dim figlio As IOggettoDraw = Nothing

            ' The child is first looked up in the collection for its type. If that fails, the
            ' composite's own Figli list is searched, so a child missing from the global
            ' collections can still be removed.
            Dim lista = GetCollezioneByTipo(tipoFiglio)
            If lista IsNot Nothing Then
                figlio = lista.FirstOrDefault(Function(x) x.ID = idFiglio)
            End If

            If figlio Is Nothing Then
                figlio = Oggetto.Figli.FirstOrDefault(Function(x) x.ID = idFiglio)
            End If

            If figlio IsNot Nothing Then
                ' Dissocia dal padre (memoria)
                If figlio.IdOggettoPadre = Oggetto.ID Then
                    figlio.IdOggettoPadre = -1
                End If
                ' RemoveAll matches on ID, so duplicate entries with that ID are removed together.
                ' Only in-memory objects change here, and datiModificati below records that.
                Oggetto.Figli.RemoveAll(Function(x) x.ID = idFiglio)
                modificato = True
            End If

        Next

        If modificato Then
            datiModificati = True
            AggiornaListViewFigli()
            PicOggetto.Invalidate()
        End If

    End Sub

    Private Sub ListViewTipiBase_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListViewTipiBase.SelectedIndexChanged
        If ListViewTipiBase.SelectedItems.Count > 0 Then
            ' The tooltip shows column 1 of the first selected base object; with several selected,
            ' only the first is reflected.
            ToolTip1.SetToolTip(ListViewTipiBase, ListViewTipiBase.SelectedItems(0).SubItems(1).Text)
        Else
            ToolTip1.SetToolTip(ListViewTipiBase, "")
        End If
    End Sub

    Private Sub TSmodOggettoFiglio_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSmodOggettoFiglio.Click

        If Oggetto Is Nothing Then Exit Sub

        If ListViewFigli.SelectedItems.Count = 0 Then
            MsgBox("Selezionare un Oggetto Figlio da Modificare",
                   vbExclamation, "Modifica Figlio " & Text)
            Exit Sub
        End If

        Dim li As ListViewItem = ListViewFigli.SelectedItems(0)
        ' CInt expects column 0 to hold a numeric ID; unlike the remove handler, there is no
        ' TryParse guard.
        Dim idFiglio As Integer = CInt(li.SubItems(0).Text)
        Dim tipoFiglio As String = li.SubItems(1).Text

        ' Only the first selected child is edited. The list and preview are refreshed only when
        ' the editor closes with OK.
        If ApriSchedaOggetto(tipoFiglio, "Modifica", idFiglio) = DialogResult.OK Then
            AggiornaListViewFigli()
            PicOggetto.Invalidate()
        End If

    End Sub

    Private Sub ListViewFigli_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListViewFigli.SelectedIndexChanged
        If ListViewFigli.SelectedItems.Count > 0 Then
            ' For the children list the tooltip uses column 2, after the ID and type columns.
            ToolTip1.SetToolTip(ListViewFigli, ListViewFigli.SelectedItems(0).SubItems(2).Text)
        Else
            ToolTip1.SetToolTip(ListViewFigli, "")
        End If
    End Sub

    Private Sub BtnSel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSel.Click

        If Oggetto Is Nothing Then Exit Sub
        If ListViewTipiBase.SelectedItems.Count = 0 Then Exit Sub

        datiModificati = True
        ' Every selected row is treated as the type currently shown in CmbTipiBase, not a per-row
        ' type.
        Dim tipoBase As String = CmbTipiBase.Text

        For Each li As ListViewItem In ListViewTipiBase.SelectedItems

            Dim idFiglio As Integer
            If Not Integer.TryParse(li.SubItems(0).Text, idFiglio) Then Continue For

            Dim figlio As IOggettoDraw = TrovaOggettoPerTipoEId(tipoBase, idFiglio)

            If figlio Is Nothing Then Continue For
            ' This stops a composite from being added as its own child.
            If TypeOf figlio Is OggettoComposto AndAlso ReferenceEquals(figlio, Oggetto) Then Continue For

            ' Only free objects (IdOggettoPadre = -1) are attached; objects already owned by any
            ' parent, including this one, are skipped. The Contains check keeps Figli free of
            ' duplicate references.
            If figlio.IdOggettoPadre = -1 Then
                figlio.IdOggettoPadre = Oggetto.ID
                If Not Oggetto.Figli.Contains(figlio) Then
                    Oggetto.Figli.Add(figlio)
                End If
            End If

        Next

        AggiornaListViewFigli()
        ' Refreshing the base-object list afterwards lets the newly parented objects drop out of
        ' or update in the available list.
        AggiornaListaOggettiBase()

    End Sub

    Private Sub PicOggetto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PicOggetto.Click

    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click

        ' Hides Panel4 and brings back the children toolbar.
        Panel4.Visible = False
        TSfigli.Visible = True
    End Sub

    Private Sub ListViewFigli_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListViewFigli.DoubleClick
        ' The modify handler ignores its arguments, so passing Nothing as the sender is enough for
        ' a double-click to open the selected child.
        TSmodOggettoFiglio_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub TSVisFigli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSVisFigli.Click

        If ListViewFigli.SelectedItems.Count = 0 Then
            MsgBox("Selezionare Oggetti Figli di cui Modificare Proprietà", vbExclamation, "Modifica Proprietà Figli " & Text)
            Exit Sub
        End If
        lblImmagine.Text = ""

        ' -------------------------------------------------------
        '  Legge le proprietà dagli oggetti selezionati
        ' -------------------------------------------------------
        Dim listaProp As New List(Of PropVisFiglio)()

        For Each li As ListViewItem In ListViewFigli.SelectedItems
            ' Val returns 0 for non-numeric text, so a bad ID cannot throw here; it just leads to
            ' a lookup that may fail.
            Dim idFiglio As Integer = CInt(Val(li.SubItems(0).Text))
            Dim tipoFiglio As String = li.SubItems(1).Text
            Dim pv = LeggiPropVisFiglio(tipoFiglio, idFiglio)
            ' Entries for which LeggiPropVisFiglio returns Nothing are dropped, so listaProp may
            ' be shorter than the selection.
            If pv IsNot Nothing Then listaProp.Add(pv)
        Next

        If listaProp.Count = 0 Then
            MsgBox("Nessun oggetto valido selezionato.", vbExclamation, "Modifica Proprietà Figli " & Text)
            Exit Sub
        End If

        ' -------------------------------------------------------
        '  Inizializza flag molteplici
        ' -------------------------------------------------------
        Dim tuttiBordoStessoTipo As Boolean = True
        ' Each flag starts True and is cleared as soon as one object differs from the reference
        ' value of its group.
        Dim tuttiBordoStessoColore As Boolean = True
        Dim tuttiBordoStessoSpessore As Boolean = True

        Dim tuttiFillStessaCampitura As Boolean = True
        Dim tuttiFillStessoColore As Boolean = True
        Dim tuttiFillStessaImmagine As Boolean = True

        Dim tuttiFacceNascosteStesso As Boolean = True

        ' Valori di riferimento (primo oggetto con valor significativo)
        Dim tipoBordoRif As String = ""
        Dim coloreBordoRif As Color = SystemColors.Control
        Dim spessoreRif As Single = 0
        Dim campituraRif As String = ""
        Dim coloreFillRif As Color = SystemColors.Control
        Dim immagineRif As String = ""
        Dim facceNascosteRif As Boolean = False

        ' These mark whether any selected object takes part in the group at all. Objects without a
        ' border or fill do not count toward the comparison.
        Dim haBordo As Boolean = False
        Dim haFill As Boolean = False
        Dim haPoliedro As Boolean = False

        ' -------------------------------------------------------
        '  Analizza tutte le proprietà
        ' -------------------------------------------------------
        For Each pv As PropVisFiglio In listaProp

            ' --- BORDO ---
            If pv.UsaBordo Then
                ' The first object with a border supplies the reference values, and each later one
                ' is compared with it.
                If Not haBordo Then
                    tipoBordoRif = pv.TipoBordo
                    coloreBordoRif = pv.ColoreLinea
                    spessoreRif = pv.Spessore
                    haBordo = True
                Else
                    If pv.TipoBordo <> tipoBordoRif Then tuttiBordoStessoTipo = False
                    If pv.ColoreLinea <> coloreBordoRif Then tuttiBordoStessoColore = False
                    ' Thickness is compared with a 0.0001 tolerance: 1.0 and 1.00005 count as
                    ' equal, while 1.0 and 1.5 make the thickness mixed.
                    If Math.Abs(pv.Spessore - spessoreRif) > 0.0001F Then tuttiBordoStessoSpessore = False
                End If
            End If

            ' --- RIEMPIMENTO ---
            If pv.UsaRiempimento Then
                ' Fill is handled the same way as the border: the first filled object sets the
                ' reference pattern, colour and image.
                If Not haFill Then
                    campituraRif = pv.Campitura
                    coloreFillRif = pv.Colore
                    immagineRif = pv.Immagine
                    haFill = True
                Else
                    If pv.Campitura <> campituraRif Then tuttiFillStessaCampitura = False
                    If pv.Colore <> coloreFillRif Then tuttiFillStessoColore = False
                    If pv.Immagine <> immagineRif Then tuttiFillStessaImmagine = False
                End If
            End If

            ' --- POLIEDRO (facce nascoste) ---
            If pv.TipoOggetto = "Cubo" OrElse pv.TipoOggetto = "Parallelepipedo" OrElse pv.TipoOggetto = "Sfera" OrElse pv.TipoOggetto = "Cilindro" OrElse pv.TipoOggetto = "Cono" OrElse pv.TipoOggetto = "Piramide" OrElse pv.TipoOggetto = "Poliedro" Then
                ' Only the seven solid types listed by name take part in the hidden-faces
                ' comparison.
                If Not haPoliedro Then
                    facceNascosteRif = pv.MostraFacceNascoste
                    haPoliedro = True
                ElseIf pv.MostraFacceNascoste <> facceNascosteRif Then
                    tuttiFacceNascosteStesso = False
                End If
            End If

        Next


        ' -------------------------------------------------------
        '  Imposta UI
        ' -------------------------------------------------------
        Panel5.Visible = True
        Panel5.BringToFront()
        TSfigli.Visible = False

        ' With no CancelButton, pressing Escape no longer triggers a button while the properties
        ' panel is open.
        CancelButton = Nothing

        ' BORDO
        If haBordo Then
            If tuttiBordoStessoTipo Then
                ComboBox1.SelectedItem = tipoBordoRif
            Else
                ' A mixed border type leaves the combo with no selection.
                ComboBox1.SelectedIndex = -1
            End If

            If tuttiBordoStessoColore Then
                Button7.BackColor = coloreBordoRif
            Else
                Button7.BackColor = SystemColors.Control
            End If

            If tuttiBordoStessoSpessore Then
                ' When all thicknesses agree, the value is shown with up to two decimals, so 1.5
                ' becomes "1.5" and 2 becomes "2". When they differ, "0" is shown.
                TextBox1.Text = spessoreRif.ToString("0.##")
            Else
                TextBox1.Text = "0"
            End If

        Else
            ComboBox1.SelectedIndex = -1
            Button7.BackColor = SystemColors.Control
            TextBox1.Text = ""
        End If

        ' RIEMPIMENTO
        If haFill Then
            If tuttiFillStessaCampitura Then
                ' When all fills share one pattern, the buttons are set by ImpostaCampitura. That
                ' call also changes Panel8's visibility, which the faces section below sets again.
                ImpostaCampitura(campituraRif)
            Else
                ' With mixed patterns, no pattern button stays checked and the pattern label is
                ' blank.
                ToolStripButton1.Checked = False
                ToolStripButton2.Checked = False
                ToolStripButton3.Checked = False
                ToolStripButton4.Checked = False
                lblCampitura.Text = ""
            End If

            If tuttiFillStessoColore Then
                Button8.BackColor = coloreFillRif
            Else
                Button8.BackColor = SystemColors.Control
            End If

            If tuttiFillStessaImmagine Then
                lblImmagine.Text = immagineRif
            Else
                lblImmagine.Text = ""
            End If

        Else
            ToolStripButton1.Checked = False
            ToolStripButton2.Checked = False
            ToolStripButton3.Checked = False
            ToolStripButton4.Checked = False
            Button8.BackColor = SystemColors.Control
            lblCampitura.Text = ""
            lblImmagine.Text = ""
        End If

        ' FACCE
        If haPoliedro Then
            ' This assignment decides Panel8's final visibility, after any change made by
            ' ImpostaCampitura above.
            Panel8.Visible = True

            If tuttiFacceNascosteStesso Then
                ' Both the icon and the label state the current setting. The Tag stores the shared
                ' Boolean for later use.
                If facceNascosteRif Then
                    ToolStripButton5.Image = My.Resources.Cubo0
                    Label23.Text = "Disegna Facce non visibili"
                Else
                    ToolStripButton5.Image = My.Resources.Cubo
                    Label23.Text = "Non Disegnare Facce non visibili"

                End If
                ' When the solids disagree, neither the Tag nor the icon is set, so both keep
                ' their previous values.
                ToolStripButton5.Tag = facceNascosteRif
            End If
        Else
            Panel8.Visible = False

        End If

    End Sub

    Private Sub TSselFigli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSselFigli.Click

        For Each li As ListViewItem In ListViewFigli.Items
            ' Each item is selected one by one, so SelectedIndexChanged can fire for each one.
            li.Selected = True
        Next
    End Sub

    Private Sub TSdeselFigli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSdeselFigli.Click

        If ListViewFigli.SelectedItems.Count > 0 Then
            ' Clearing only when something is selected avoids an unneeded selection-change event.
            ListViewFigli.SelectedItems.Clear()
        End If
    End Sub

    Private Sub ImpostaCampitura(ByVal Tipo As String)
        ' The four pattern buttons work as a radio group: all are cleared first, then exactly one
        ' is checked.
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False

        lblImmagine.Visible = False

        Select Case Tipo
            Case "Trasparente"
                ToolStripButton1.Checked = True
                ' Panel8 is shown only for transparent or semi-transparent fills, where hidden
                ' faces can be seen.
                Panel8.Visible = True

            Case "Semitrasparente"
                ToolStripButton2.Checked = True
                Panel8.Visible = True

            Case "Opaco"
                ToolStripButton3.Checked = True
                Panel8.Visible = False

            ' Any other name, including "Immagine", checks the fourth button.
            Case Else
                ToolStripButton4.Checked = True
                Panel8.Visible = False

        End Select

        lblCampitura.Text = Tipo


        If Tipo = "Immagine" Then
            lblImmagine.Visible = True
            ' The image name is placed one pixel to the right of the pattern label.
            lblImmagine.Left = lblCampitura.Left + lblCampitura.Width + 1

        End If

    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click


        ' Closing the properties panel brings back the children toolbar, reversing what TSVisFigli
        ' does.
        Panel5.Visible = False
        TSfigli.Visible = True

    End Sub
End Class
