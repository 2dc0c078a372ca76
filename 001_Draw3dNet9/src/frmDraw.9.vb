' Turns toolbar and menu clicks into drawing commands and builds the panel that shows the current
' selection. Every TS toolbar handler works the same way: it writes a command description into the
' shared ModD3d25.ComandoDisegno, sets ModDraw3D.clickSin to 0 and calls ModDraw3D.ScriviComando,
' so the command state lives in those modules and not in the form. PopolaComboBoxOggettiSel
' rebuilds the selection combo and the overlay context menu from ModD3d25.OggettiSelezionati. Its
' final index assignment fires the combo handler, which fills TreeViewProprieta and places the
' preview button under the last visible node. NodoComuneAtipiSelezionati tests whether a property
' node name is allowed by every selected type name.
Imports System.Reflection
Imports System.Windows.Forms
Imports TORSALIN
Imports TORSALIN.ModD3d25
Partial Public Class FrmDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Keeps the text box right after the label and stretched to the end of PanelComandi, so a
    ''' label 80 wide in a panel 400 wide gives a box at 80 with width 320.
    ''' </summary>
    Private Sub LblComando_Resize(sender As Object, e As EventArgs) Handles LblComando.Resize
        TxtComando.Left = LblComando.Width
        TxtComando.Width = PanelComandi.Width - TxtComando.Left
    End Sub

    ''' <summary>
    ''' Each toolbar handler clears clickSin to 0 before ScriviComando runs, so no value left by the
    ''' previous command carries into the new one; only the description string differs between
    ''' handlers.
    ''' </summary>
    Private Sub TSsposta_Click(sender As Object, e As EventArgs) Handles TSsposta.Click
        ModD3d25.ComandoDisegno.Descr = "Sposta"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    ''' <summary>
    ''' Exactly "Comando:" is treated as the idle state; any other text, even with extra spaces, is
    ''' shown bold on a light yellow background. A new Font is built each time because Font styles
    ''' cannot be changed in place.
    ''' </summary>
    Private Sub LblComando_TextChanged(sender As Object, e As EventArgs) Handles LblComando.TextChanged
        If LblComando.Text = "Comando:" Then
            LblComando.BackColor = Color.Transparent
            LblComando.Font = New Font(LblComando.Font, FontStyle.Regular)
        Else
            LblComando.BackColor = Color.LightYellow
            LblComando.Font = New Font(LblComando.Font, FontStyle.Bold)
        End If
    End Sub

    Private Sub TScancella_Click(sender As Object, e As EventArgs) Handles TScancella.Click
        ModD3d25.ComandoDisegno.Descr = "Cancella"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TScopia_Click(sender As Object, e As EventArgs) Handles TScopia.Click
        ModD3d25.ComandoDisegno.Descr = "Copia"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSruota_Click(sender As Object, e As EventArgs) Handles TSruota.Click
        ModD3d25.ComandoDisegno.Descr = "Ruota"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSspecchio_Click(sender As Object, e As EventArgs) Handles TSspecchio.Click
        ModD3d25.ComandoDisegno.Descr = "Specchio"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSproprieta_Click(sender As Object, e As EventArgs) Handles TSproprieta.Click
        ModD3d25.ComandoDisegno.Descr = "Proprietà"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    ''' <summary>
    ''' Opening a URL needs UseShellExecute set to True, because on modern .NET it defaults to False
    ''' and the string would be started as an executable. A failure only shows a message box.
    ''' </summary>
    Private Sub HelpToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HelpToolStripMenuItem.Click
        Dim url As String = "https://www.draw3d-vendor.example/prodotti/software-tecnico/draw3d"
        Try
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show("Impossibile aprire il browser: " & ex.Message)
        End Try

        ' The history line is written whether or not the browser opened.
        ScriviComandoStorico("Attivazione Help On Line" & vbCrLf, Nothing)
    End Sub

    Private Sub TSLinea_Click(sender As Object, e As EventArgs) Handles TSLinea.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Linea"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSpolilinea_Click(sender As Object, e As EventArgs) Handles TSpolilinea.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Polilinea"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSsuperficie_Click(sender As Object, e As EventArgs) Handles TSsuperficie.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Superficie"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TScerchio_Click(sender As Object, e As EventArgs) Handles TScerchio.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Cerchio"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSarco_Click(sender As Object, e As EventArgs) Handles TSarco.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Arco"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TStesto_Click(sender As Object, e As EventArgs) Handles TStesto.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Testo"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSimmagine_Click(sender As Object, e As EventArgs) Handles TSimmagine.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Immagine"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub TSquota_Click(sender As Object, e As EventArgs) Handles TSquota.Click
        ModD3d25.ComandoDisegno.Descr = "Disegna Quota"
        ModDraw3D.clickSin = 0
        ModDraw3D.ScriviComando()
    End Sub

    Private Sub SuperficieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SuperficieToolStripMenuItem.Click
        ' The dialog is opened with IDSuperficie set to -1. It is disposed after ShowDialog
        ' returns, because a modal form is not disposed on close, and the drawing is then
        ' refreshed so any changes from the dialog appear.
        Dim FrmSuper As New FrmSuperficie With {
            .IDSuperficie = -1,
            .Text = "Superficie"
        }
        FrmSuper.ShowDialog()
        FrmSuper.Dispose()
        ModDraw3D.refreshDraw()
    End Sub

    Private Sub InfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoToolStripMenuItem.Click
        ' Reuses the default instance of the splash screen as an info box: before the modal show
        ' it makes PicEsci visible, disables Timer1 and restores the normal cursor. The history
        ' line is written only after the dialog closes.
        My.Forms.SplashScreen1.PicEsci.Visible = True
        My.Forms.SplashScreen1.Timer1.Enabled = False
        My.Forms.SplashScreen1.Cursor = Cursors.Default
        My.Forms.SplashScreen1.ShowDialog()
        ScriviComandoStorico("Show Info su" & vbCrLf, Nothing)
    End Sub

    ''' <summary>
    ''' Combo layout: with more than one object selected, index 0 is a summary row and index k is
    ''' object k-1. With one object there is no summary, so index 0 is the object itself. The
    ''' context menu gets a bold title, a separator, up to six object rows, another separator and
    ''' "Esci".
    ''' </summary>
    Public Sub PopolaComboBoxOggettiSel()
        ComboBoxOggettiSel.Items.Clear()
        NumericUpDownEditNodo.Visible = False
        ' When nothing is selected the context menu is emptied.
        If ModD3d25.OggettiSelezionati.Count = 0 Then
            ContextMenuStripPicOverlay.Items.Clear()
            ' "Nessuno" is the placeholder text that ComboBoxOggettiSel_SelectedIndexChanged
            ' checks for to show the sample tree.
            ComboBoxOggettiSel.Items.Add("Nessuno")
            ComboBoxOggettiSel.SelectedIndex = 0
        Else
            Dim primoOggetto = ModD3d25.OggettiSelezionati.First()
            Dim tipoComune = primoOggetto.GetType()
            ' Types are compared with Is on the exact runtime type, so a derived type mixed with
            ' its base type is reported as "vari".
            Dim NomeTipoComune As String = If(ModD3d25.OggettiSelezionati.All(Function(f) f.GetType() Is tipoComune), tipoComune.Name, "vari")
            If ModD3d25.OggettiSelezionati.Count > 1 Then
                ComboBoxOggettiSel.Items.Add($"{ModD3d25.OggettiSelezionati.Count} oggetti selezionati ({NomeTipoComune})")
            End If

            ContextMenuStripPicOverlay.Text = "Proprietà Oggetti"
            ContextMenuStripPicOverlay.Items.Clear()
            ContextMenuStripPicOverlay.Items.Add("Proprietà " & $"{ModD3d25.OggettiSelezionati.Count} oggetti selezionati ({NomeTipoComune})")
            ContextMenuStripPicOverlay.Items(0).ForeColor = Color.Blue
            ContextMenuStripPicOverlay.Items(0).Font = New Font(ContextMenuStripPicOverlay.Items(0).Font, FontStyle.Bold)
            ContextMenuStripPicOverlay.Items.Add("-")

            ' counter starts at 0, so the check against 5 admits six rows; with eight objects
            ' selected only the first six reach the menu, while all eight go into the combo.
            Dim counter As Integer
            For Each og In ModD3d25.OggettiSelezionati
                Dim nome As String = og.GetType().Name
                ' Recupera la proprietà ID
                Dim idOggetto As Integer = -1
                ' ID is read by reflection because the selected objects share no known type. A
                ' missing property, or a value that is not an Integer (such as a Long or Nothing),
                ' leaves the ID at -1.
                Dim prop = og.GetType().GetProperty("ID")
                If prop IsNot Nothing Then
                    Dim val = prop.GetValue(og, Nothing)
                    If TypeOf val Is Integer Then idOggetto = CInt(val)
                End If

                ComboBoxOggettiSel.Items.Add($"{nome} #{idOggetto}")

                If counter <= 5 Then
                    ContextMenuStripPicOverlay.Items.Add($"{nome} #{idOggetto}")
                    counter += 1
                End If
            Next
            With ContextMenuStripPicOverlay
                ' Aggiungi separatore e opzione Esci
                .Items.Add("-")
                .Items.Add("Esci")
            End With

            ' After Items.Clear the index is -1, so setting it to 0 always raises
            ' SelectedIndexChanged and reloads the property tree for the summary row or the single
            ' object.
            ComboBoxOggettiSel.SelectedIndex = 0
        End If
    End Sub

    Private Sub ComboBoxOggettiSel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBoxOggettiSel.SelectedIndexChanged
        ' The raw combo index is passed on, so with several objects selected it still counts the
        ' summary row at index 0.
        If ComboBoxOggettiSel.Text = "Nessuno" Or ComboBoxOggettiSel.Text = "" Then
            CaricaProprietaEsempioInTreeView()
        Else
            CaricaProprietaOggettoInTreeView(ComboBoxOggettiSel.SelectedIndex)
            ImpostaBtnAnteprima()
        End If
    End Sub

    ''' <summary>
    ''' Builds a fixed placeholder tree with zero values and default colours; each child's Tag holds
    ''' the property name the text stands for.
    ''' </summary>
    Private Sub CaricaProprietaEsempioInTreeView()
        TreeViewProprieta.Nodes.Clear()

        Dim nodePosizione As New TreeNode("Posizione")
        nodePosizione.Nodes.Add(New TreeNode("X0 = 0") With {.Tag = "Posizione.X"})
        nodePosizione.Nodes.Add(New TreeNode("Y0 = 0") With {.Tag = "Posizione.Y"})
        nodePosizione.Nodes.Add(New TreeNode("Z0 = 0") With {.Tag = "Posizione.Z"})

        Dim nodeRotazione As New TreeNode("Rotazione")
        nodeRotazione.Nodes.Add(New TreeNode("Alfa = 0") With {.Tag = "Alfa"})
        nodeRotazione.Nodes.Add(New TreeNode("Beta = 0") With {.Tag = "Beta"})
        nodeRotazione.Nodes.Add(New TreeNode("Gamma = 0") With {.Tag = "Gamma"})

        Dim nodeDimensione As New TreeNode("Dimensione")
        nodeDimensione.Nodes.Add(New TreeNode("LatoX = 0") With {.Tag = "LatoX"})
        nodeDimensione.Nodes.Add(New TreeNode("LatoY = 0") With {.Tag = "LatoY"})
        nodeDimensione.Nodes.Add(New TreeNode("LatoZ = 0") With {.Tag = "LatoZ"})

        Dim nodeColori As New TreeNode("Colori")
        nodeColori.Nodes.Add(New TreeNode("Faccia Inferiore = Black") With {.Tag = "ColoreBaseInferiore"})
        nodeColori.Nodes.Add(New TreeNode("Faccia Superiore = Black") With {.Tag = "ColoreBaseSuperiore"})
        nodeColori.Nodes.Add(New TreeNode("Facce Laterali = Yellow") With {.Tag = "ColoreLati"})

        Dim nodeVisualizza As New TreeNode("Visualizza")
        Dim nodeCampitura As New TreeNode("Campitura = Opaco") With {.Tag = "Campitura"}
        nodeVisualizza.Nodes.Add(nodeCampitura)
        ' The text is fixed as "Campitura = Opaco": the split part after "=" is "Opaco", which
        ' lowercases to "opaco". So the Immagine child appears only if that text is changed to
        ' Immagine.
        If nodeCampitura.Text.Split("="c)(1).Trim.ToLower = "immagine" Then
            nodeVisualizza.Nodes.Add(New TreeNode("Immagine = ") With {.Tag = "Immagine"})
        End If
        nodeVisualizza.Nodes.Add(New TreeNode("MostraFacceNascoste = False") With {.Tag = "MostraFacceNascoste"})

        TreeViewProprieta.Nodes.Add(nodePosizione)
        TreeViewProprieta.Nodes.Add(nodeRotazione)
        TreeViewProprieta.Nodes.Add(nodeDimensione)
        TreeViewProprieta.Nodes.Add(nodeColori)
        TreeViewProprieta.Nodes.Add(nodeVisualizza)

        TreeViewProprieta.CollapseAll()

        btnAnteprimaOggetto.Visible = False
    End Sub

    ''' <summary>
    ''' With exactly one object selected, the button always targets it, whatever the combo index.
    ''' With several, index 0 (the summary) hides the button and index k targets object k-1; for
    ''' example, index 2 of three objects opens object 1.
    ''' </summary>
    Private Sub ImpostaBtnAnteprima()
        If ModD3d25.OggettiSelezionati.Count = 1 Then
            Dim oggetto = ModD3d25.OggettiSelezionati(0)
            Dim nome As String = oggetto.GetType().Name
            Dim idOggetto As Integer = -1
            Dim prop = oggetto.GetType().GetProperty("ID")
            If prop IsNot Nothing Then
                Dim val = prop.GetValue(oggetto, Nothing)
                If TypeOf val Is Integer Then idOggetto = CInt(val)
            End If
            btnAnteprimaOggetto.Text = $"Apri Scheda {nome} #{idOggetto}"
            btnAnteprimaOggetto.Visible = True
            btnAnteprimaOggetto.BackColor = Color.SkyBlue
            AggiornaPosizioneBtnAnteprima()
        ElseIf ComboBoxOggettiSel.SelectedIndex > 0 Then
            ' La combo ha indice 0 = riepilogo, da 1 in poi = oggetti effettivi
            Dim idxReale = ComboBoxOggettiSel.SelectedIndex - 1

            ' Guards against a combo index beyond the selection list, which can happen if the
            ' selection changes without the combo being repopulated.
            If idxReale >= 0 AndAlso idxReale < ModD3d25.OggettiSelezionati.Count Then
                Dim oggetto = ModD3d25.OggettiSelezionati(idxReale)
                Dim nome As String = oggetto.GetType().Name
                Dim idOggetto As Integer = -1

                Dim prop = oggetto.GetType().GetProperty("ID")
                If prop IsNot Nothing Then
                    Dim val = prop.GetValue(oggetto, Nothing)
                    If TypeOf val Is Integer Then idOggetto = CInt(val)
                End If
                btnAnteprimaOggetto.Text = $"Apri Scheda {nome} #{idOggetto}"
                btnAnteprimaOggetto.Visible = True
                btnAnteprimaOggetto.BackColor = Color.SkyBlue
                AggiornaPosizioneBtnAnteprima()
            Else
                ' Se per qualche motivo non è valido, nascondi il bottone
                btnAnteprimaOggetto.Visible = False
            End If
        Else
            btnAnteprimaOggetto.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Places the button just under the lowest visible node. The position is computed once per
    ''' call, so it reflects the expansion state at that moment and must be recomputed after nodes
    ''' expand or collapse.
    ''' </summary>
    Private Sub AggiornaPosizioneBtnAnteprima()
        If TreeViewProprieta.Nodes.Count = 0 Then Exit Sub

        Dim lastNode As TreeNode = TreeViewProprieta.Nodes(TreeViewProprieta.Nodes.Count - 1)

        ' Descends through the last child only while the node is expanded, because a collapsed
        ' node's children have no visible bounds.
        Do While lastNode.IsExpanded AndAlso lastNode.LastNode IsNot Nothing
            lastNode = lastNode.LastNode
        Loop

        Dim nodeBounds = lastNode.Bounds

        ' Node bounds are in TreeView client coordinates; 4 pixels are added as a gap below the
        ' node.
        Dim pointOnControl As New Point(0, nodeBounds.Bottom + 4)

        Dim screenPoint = TreeViewProprieta.PointToScreen(pointOnControl)

        ' The point is converted through screen coordinates into Panel1 client coordinates,
        ' because Location is set relative to the button's container. X instead uses
        ' TreeViewProprieta.Left plus 10.
        Dim pointInPanel1 = SplitContainer1.Panel1.PointToClient(screenPoint)

        btnAnteprimaOggetto.Location = New Point(TreeViewProprieta.Left + 10, pointInPanel1.Y)

        btnAnteprimaOggetto.BringToFront()
    End Sub

    ''' <summary>
    ''' Returns True only if nomeNodo is in the allowed list of every type name in tipiPresenti, so
    ''' adding types can only narrow the result. An empty set returns True. For example,
    ''' {"Linea","Quota"} accepts "Punto1", since both list it, but rejects "Stile", which Quota
    ''' does not list.
    ''' </summary>
    Private Function NodoComuneAtipiSelezionati(tipiPresenti As HashSet(Of String), nomeNodo As String) As Boolean

        If nomeNodo = "Hide" Then Return True  'Hide sempre abilitato

        For Each tipo In tipiPresenti

            ' The first type that rejects the name ends the search with False, so the iteration
            ' order of the HashSet cannot change the result.
            Select Case tipo
                Case "Linea"
                    If nomeNodo <> "Punto1" AndAlso nomeNodo <> "Punto2" AndAlso nomeNodo <> "Stile" Then
                        Return False
                    End If

                Case "Polilinea"
                    If nomeNodo <> "Punti" AndAlso nomeNodo <> "Stile" Then
                        Return False
                    End If

                Case "Curva"
                    If nomeNodo <> "Ancora" AndAlso nomeNodo <> "Stile" AndAlso nomeNodo <> "Equazioni" Then
                        Return False
                    End If

                Case "Superficie"
                    If nomeNodo <> "Vertici" AndAlso nomeNodo <> "Bordo" AndAlso nomeNodo <> "Riempimento" Then
                        Return False
                    End If

                Case "Cerchio"
                    If nomeNodo <> "Centro" AndAlso nomeNodo <> "Raggio" AndAlso nomeNodo <> "Rotazione" AndAlso nomeNodo <> "Bordo" AndAlso
                     nomeNodo <> "Riempimento" Then
                        Return False
                    End If
                Case "Arco"
                    If nomeNodo <> "Centro" AndAlso nomeNodo <> "PuntoInizio" AndAlso nomeNodo <> "PuntoFine" AndAlso nomeNodo <> "Bordo" AndAlso
                     nomeNodo <> "Riempimento" Then
                        Return False
                    End If
                Case "Testo"
                    If nomeNodo <> "Posizione" AndAlso nomeNodo <> "Rotazione" AndAlso nomeNodo <> "Carattere" AndAlso nomeNodo <> "Opzioni" Then
                        Return False
                    End If

                Case "Quota"
                    If nomeNodo <> "Punto1" AndAlso nomeNodo <> "Punto2" AndAlso nomeNodo <> "StileQuota" AndAlso nomeNodo <> "Carattere" Then
                        Return False
                    End If

                Case "Cubo"
                    If nomeNodo <> "Posizione" AndAlso nomeNodo <> "Lato" AndAlso nomeNodo <> "Rotazione" AndAlso nomeNodo <> "Visualizza" Then
                        Return False
                    End If

                Case "Sfera"
                    If nomeNodo <> "Centro" AndAlso nomeNodo <> "Raggio" AndAlso nomeNodo <> "Visualizza" Then
                        Return False
                    End If

                Case "Cilindro"
                    If nomeNodo <> "Punto1" AndAlso nomeNodo <> "Punto2" AndAlso nomeNodo <> "Raggio" AndAlso nomeNodo <> "Colori" AndAlso
                     nomeNodo <> "Visualizza" Then
                        Return False
                    End If

                Case "Piramide"
                    If nomeNodo <> "CentroBase" AndAlso nomeNodo <> "Vertice" AndAlso nomeNodo <> "BaseLato" AndAlso nomeNodo <> "AngoloBase" AndAlso
                     nomeNodo <> "Colori" AndAlso nomeNodo <> "Visualizza" Then
                        Return False
                    End If

                Case "Cono"
                    If nomeNodo <> "CentroBase" AndAlso nomeNodo <> "Vertice" AndAlso nomeNodo <> "Raggio" AndAlso nomeNodo <> "Colori" AndAlso
                     nomeNodo <> "Visualizza" Then
                        Return False
                    End If

                Case "Parallelepipedo"
                    If nomeNodo <> "Posizione" AndAlso nomeNodo <> "Dimensioni" AndAlso nomeNodo <> "Rotazione" AndAlso nomeNodo <> "Visualizza" Then
                        Return False
                    End If

                Case "Poliedro"
                    If nomeNodo <> "Rotazione" AndAlso nomeNodo <> "Visualizza" Then
                        Return False
                    End If

                Case "OggettoComposto"

                    If nomeNodo <> "Posizione" AndAlso nomeNodo <> "Rotazione" AndAlso nomeNodo <> "Dimensione" AndAlso nomeNodo <> "Colori" AndAlso
                     nomeNodo <> "Visualizza" Then
                        Return False
                    End If

            End Select
        Next

        ' Reached when no type rejected the name, including when every type name in the set
        ' matches no Case and so imposes no restriction.
        Return True
    End Function
End Class
