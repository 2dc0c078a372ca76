' Shows the drawing database as a read-only browser, with one tab per table named in tipiBase plus
' a final OggettiComposti tab. Each tab lists only top-level rows, where IdOggettoPadre is -1, and
' polylines, surfaces, polyhedra and composites get detail grids that reload whenever the master
' selection changes. Selecting a master row passes its ID and the tab caption to
' AggiornaOggettoAttivo and repaints the drawing. Insert, edit and delete go through
' ApriSchedaOggetto, then RefreshTabellaCorrente rebuilds the tab and restores the row while
' bloccaSelectionChanged mutes the shared handler. The tab caption is both the SQL table name and
' the object type name, and all queries share the connection cnn.
Imports System.Data.SQLite
Imports TORSALIN
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModFileDB
Public Class FrmDB
    ' Flag per evitare ricorsione durante la selezione programmatica delle righe
    Private bloccaSelectionChanged As Boolean = False
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
    Private Sub FrmDB_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Keeps this browser above ordinary windows, so the drawing can be watched while rows are
        ' selected here.
        Me.TopMost = True
        CaricaTabelle()
    End Sub

    Private Sub FrmDB_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Size and position are written to user settings and saved on every close, whatever the
        ' close reason.
        My.Settings.FrmDB_Width = Me.Width
        My.Settings.FrmDB_Height = Me.Height
        My.Settings.FrmDB_Left = Me.Left
        My.Settings.FrmDB_Top = Me.Top
        My.Settings.Save()
    End Sub
    Private Sub FrmDB_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Drops any object chosen through the grids; a running command whose Descr is "Evidenzia"
        ' is cancelled, and the drawing is refreshed so it no longer reflects this form's
        ' selection.
        ModD3d25.OggettoAttivo = Nothing
        If ModD3d25.ComandoDisegno.Descr = "Evidenzia" Then
            CancellaComando()
        End If
        refreshDraw()
    End Sub
    ' Carica le tabelle nel TabControl
    Private Sub CaricaTabelle()
        ' Apri connessione se non già aperta
        If cnn.State <> ConnectionState.Open Then
            ' When opening fails, the method exits before the old pages are cleared, so whatever
            ' tabs existed stay on screen.
            If Not ApriConnessione(MsgErr) Then
                MsgBox($"Errore apertura database: {MsgErr}")
                Exit Sub
            End If
        End If
        ' The pages are copied to an array first, because clearing the collection only detaches
        ' them; each detached page is then disposed together with its grids and the handlers
        ' hooked to them.
        Dim vecchiePagine As TabPage() = TabTabelle.TabPages.Cast(Of TabPage)().ToArray()
        TabTabelle.TabPages.Clear()
        For Each p As TabPage In vecchiePagine : p.Dispose() : Next
        ' 1) OggettiBase (semplici)
        For Each sTipo In tipiBase
            Dim tabPage As New TabPage(sTipo)
            Select Case sTipo
                Case "Polilinee"
                    CaricaTabPolilinee(tabPage)
                Case "Superfici"
                    CaricaTabSuperfici(tabPage)
                Case "Poliedri"
                    CaricaTabPoliedri(tabPage)
                Case Else
                    CaricaTabellaSemplice(tabPage, sTipo)
            End Select

            TabTabelle.TabPages.Add(tabPage)
        Next
        ' 2) OggettiComposti
        Dim tabComposti As New TabPage("OggettiComposti")
        ' Added after all base types, so it is always the last tab.
        CaricaTabOggettiComposti(tabComposti)
        TabTabelle.TabPages.Add(tabComposti)

    End Sub
    ''' <summary>
    ''' Top panel holds the polylines, bottom panel their points. The splitter is placed at a tenth
    ''' of the page height, so a page that is already 400 pixels tall gets a splitter 40 pixels
    ''' down.
    ''' </summary>
    Private Sub CaricaTabPolilinee(tabPage As TabPage)
        Dim dt As DataTable = CaricaDatiTabella("Polilinee")
        Dim split As New SplitContainer With {
        .Dock = DockStyle.Fill,
        .Orientation = Orientation.Horizontal,
        .SplitterDistance = CInt(0.1 * tabPage.Height)
    }
        ' DATAGRID 1 — Polilinee
        Dim dgvPolilinee As DataGridView = CreaDataGrid()
        dgvPolilinee.DataSource = dt
        ' Pannello inferiore
        Dim panelPunti As New Panel With {.Dock = DockStyle.Fill}
        Dim labelPunti As New Label With {.Text = "Punti della Polilinea", .Dock = DockStyle.Top, .Height = 20}
        Dim dgvPunti As DataGridView = CreaDataGrid()
        panelPunti.Controls.Add(dgvPunti)
        ' The label is added after the grid, and docking lays out the last-added control first, so
        ' the label takes the top 20 pixels and the Fill grid gets the rest.
        panelPunti.Controls.Add(labelPunti)
        ' Runs in addition to the shared handler that CreaDataGrid attaches. The detail grid is
        ' emptied first, so a missing or placeholder row leaves it blank rather than showing the
        ' previous polyline's points.
        AddHandler dgvPolilinee.SelectionChanged, Sub(s, e)
                                                      Dim rowSel As DataGridViewRow = dgvPolilinee.CurrentRow
                                                      dgvPunti.DataSource = Nothing
                                                      If rowSel IsNot Nothing AndAlso Not rowSel.IsNewRow Then
                                                          Dim idPoly As Integer = CInt(dgvPolilinee.CurrentRow.Cells("ID").Value)
                                                          ' Only points whose IdPolilinea equals the selected
                                                          ' ID are shown; a polyline with ID 7 lists the
                                                          ' PuntiPolilinea rows with IdPolilinea = 7.
                                                          Dim dtPunti = CaricaDatiFiltrati("PuntiPolilinea", "IdPolilinea", idPoly)
                                                          dgvPunti.DataSource = dtPunti
                                                      End If
                                                  End Sub
        ' Preselection happens only when the grid already has rows at this point.
        If dgvPolilinee.Rows.Count > 0 Then dgvPolilinee.Rows(0).Selected = True
        split.Panel1.Controls.Add(dgvPolilinee)
        split.Panel2.Controls.Add(panelPunti)
        tabPage.Controls.Add(split)
    End Sub
    ''' <summary>
    ''' Same master-detail layout as the polyline tab, pairing Superfici with the VerticiSuperficie
    ''' rows whose IdSuperficie matches the selected ID.
    ''' </summary>
    Private Sub CaricaTabSuperfici(tabPage As TabPage)
        Dim dt As DataTable = CaricaDatiTabella("Superfici")
        Dim split As New SplitContainer With {
    .Dock = DockStyle.Fill,
    .Orientation = Orientation.Horizontal,
    .SplitterDistance = CInt(0.1 * tabPage.Height)
}
        ' DATAGRIDVIEW 1: Superfici
        Dim dgvSup As DataGridView = CreaDataGrid()
        dgvSup.DataSource = dt
        ' Panel inferiore: Label + DGV2
        Dim panelVertici As New Panel With {.Dock = DockStyle.Fill}
        Dim labelVertici As New Label With {.Text = "Vertici della Superficie", .Dock = DockStyle.Top, .Height = 20}
        Dim dgvVertici As DataGridView = CreaDataGrid()
        panelVertici.Controls.Add(dgvVertici)
        panelVertici.Controls.Add(labelVertici)
        ' Evento SelectionChanged per la DGV1
        AddHandler dgvSup.SelectionChanged, Sub(senderObj, e)
                                                Dim rowSel As DataGridViewRow = dgvSup.CurrentRow
                                                dgvVertici.DataSource = Nothing
                                                If rowSel IsNot Nothing AndAlso Not rowSel.IsNewRow Then
                                                    Dim idSup As Integer = CInt(dgvSup.CurrentRow.Cells("ID").Value)
                                                    Dim dtVertici = CaricaDatiFiltrati("VerticiSuperficie", "IdSuperficie", idSup)
                                                    dgvVertici.DataSource = dtVertici
                                                End If
                                            End Sub
        If dgvSup.Rows.Count > 0 Then dgvSup.Rows(0).Selected = True
        split.Panel1.Controls.Add(dgvSup)
        split.Panel2.Controls.Add(panelVertici)
        tabPage.Controls.Add(split)
    End Sub

    ''' <summary>
    ''' The three rows share the height as 33, 33 and 34 percent, which adds up to 100. The master
    ''' grid is added first into cell (0,0), and that is what lets TrovaDataGridAttiva find it
    ''' before the two detail grids.
    ''' </summary>
    Private Sub CaricaTabPoliedri(tabPage As TabPage)
        Dim dt As DataTable = CaricaDatiTabella("Poliedri")

        Dim tbl As New TableLayoutPanel With {
        .Dock = DockStyle.Fill,
        .RowCount = 3,
        .ColumnCount = 1
    }
        tbl.RowStyles.Add(New RowStyle(SizeType.Percent, 33.0F))
        tbl.RowStyles.Add(New RowStyle(SizeType.Percent, 33.0F))
        tbl.RowStyles.Add(New RowStyle(SizeType.Percent, 34.0F))
        ' DATAGRIDVIEW 1: Poliedri
        Dim dgvPoliedri As DataGridView = CreaDataGrid()
        dgvPoliedri.DataSource = dt
        ' DATAGRIDVIEW 2 + LABEL
        Dim panelVertici As New Panel With {.Dock = DockStyle.Fill}
        Dim labelVertici As New Label With {.Text = "Vertici Poliedro", .Dock = DockStyle.Top, .Height = 20}
        Dim dgvVertici As DataGridView = CreaDataGrid()
        panelVertici.Controls.Add(dgvVertici)
        panelVertici.Controls.Add(labelVertici)
        ' DATAGRIDVIEW 3 + LABEL
        Dim panelFacce As New Panel With {.Dock = DockStyle.Fill}
        Dim labelFacce As New Label With {.Text = "Facce Poliedro", .Dock = DockStyle.Top, .Height = 20}
        Dim dgvFacce As DataGridView = CreaDataGrid()
        panelFacce.Controls.Add(dgvFacce)
        panelFacce.Controls.Add(labelFacce)
        ' Logica a catena unidirezionale: Poliedro -> Vertici e Facce
        AddHandler dgvPoliedri.SelectionChanged, Sub(senderObj, e)
                                                     Dim rowSel As DataGridViewRow = dgvPoliedri.CurrentRow
                                                     ' Both detail grids are cleared together, so they
                                                     ' never show rows from two different polyhedra.
                                                     dgvVertici.DataSource = Nothing
                                                     dgvFacce.DataSource = Nothing
                                                     If rowSel IsNot Nothing AndAlso Not rowSel.IsNewRow Then
                                                         Dim idPoliedro As Integer = CInt(dgvPoliedri.CurrentRow.Cells("ID").Value)
                                                         ' Vertices and faces are both filtered on the
                                                         ' IDPoliedro column with the same selected ID.
                                                         dgvVertici.DataSource = CaricaDatiFiltrati("VerticiPoliedro", "IDPoliedro", idPoliedro)
                                                         dgvFacce.DataSource = CaricaDatiFiltrati("FaccePoliedro", "IDPoliedro", idPoliedro)
                                                     End If
                                                 End Sub
        If dgvPoliedri.Rows.Count > 0 Then dgvPoliedri.Rows(0).Selected = True
        tbl.Controls.Add(dgvPoliedri, 0, 0)
        tbl.Controls.Add(panelVertici, 0, 1)
        tbl.Controls.Add(panelFacce, 0, 2)
        tabPage.Controls.Add(tbl)
    End Sub
    ''' <summary>
    ''' Unlike the other master-detail tabs, the children here come from many tables, merged by
    ''' CaricaFigliOggettoComposto.
    ''' </summary>
    Private Sub CaricaTabOggettiComposti(tabPage As TabPage)
        Dim dt As DataTable = CaricaDatiTabella("OggettiComposti")
        Dim split As New SplitContainer With {
    .Dock = DockStyle.Fill,
    .Orientation = Orientation.Horizontal, ' SplitContainer mette DataGrid sopra/sotto
    .SplitterDistance = CInt(0.1 * tabPage.Height) ' 10% della tab
}
        ' DATAGRIDVIEW 1: OggettiComposti
        Dim dgvOggettiComposti As DataGridView = CreaDataGrid()
        dgvOggettiComposti.DataSource = dt
        ' Panel inferiore: Label + DGV2
        Dim panelChild As New Panel With {.Dock = DockStyle.Fill}
        Dim labelChild As New Label With {.Text = "Figli Oggetto Composto", .Dock = DockStyle.Top, .Height = 20}
        Dim dgvChild As DataGridView = CreaDataGrid()
        panelChild.Controls.Add(dgvChild)
        panelChild.Controls.Add(labelChild)
        ' Caricamento dei figli dell'oggetto composto selezionato
        AddHandler dgvOggettiComposti.SelectionChanged, Sub(sender As Object, e As EventArgs)
                                                            Dim rowSel As DataGridViewRow = dgvOggettiComposti.CurrentRow
                                                            dgvChild.DataSource = Nothing
                                                            If rowSel IsNot Nothing AndAlso Not rowSel.IsNewRow Then
                                                                Dim idComposto As Integer = CInt(dgvOggettiComposti.CurrentRow.Cells("ID").Value)
                                                                ' The Integer ID is widened to the Long parameter,
                                                                ' which is then bound as an Int64 SQL parameter.
                                                                dgvChild.DataSource = CaricaFigliOggettoComposto(idComposto)
                                                            End If
                                                        End Sub
        If dgvOggettiComposti.Rows.Count > 0 Then dgvOggettiComposti.Rows(0).Selected = True
        split.Panel1.Controls.Add(dgvOggettiComposti)
        split.Panel2.Controls.Add(panelChild)
        tabPage.Controls.Add(split)
    End Sub

    ''' <summary>
    ''' Builds a fixed four-column table, then runs one query per base table plus OggettiComposti
    ''' and appends each result through Fill, which matches columns by name. A query that fails
    ''' shows its SQL and error, and the loop then continues, so the children of the other types
    ''' still appear.
    ''' </summary>
    Private Function CaricaFigliOggettoComposto(idPadre As Long) As DataTable
        Dim dtTotale As New DataTable
        dtTotale.Columns.Add("ID", GetType(Long))
        dtTotale.Columns.Add("Tipo", GetType(String))
        dtTotale.Columns.Add("Descrizione/Info", GetType(String))
        dtTotale.Columns.Add("IdOggettoPadre", GetType(Long))
        ' Unisce array tipiBase con "OggettiComposti" (per figli nidificati)
        Dim tuttiTipi() As String = tipiBase.Concat(New String() {"OggettiComposti"}).ToArray
        For Each sTipoFiglio In tuttiTipi
            Dim campoInfo As String
            Dim sSqlChild As String
            Select Case sTipoFiglio
                Case "Linee"
                    ' SQLite's || joins text. With X1..Z1 = 0,0,0 and X2..Z2 = 1,2,3 the text is
                    ' P1=(0,0,0) P2=(1,2,3). Any NULL operand turns the whole text NULL.
                    campoInfo = "'P1=('||X1||','||Y1||','||Z1||') P2=('||X2||','||Y2||','||Z2||')'"
                Case "Polilinee"
                    ' Correlated subqueries against the outer Polilinee.ID give the point count,
                    ' the lowest-ID point and the highest-ID point. Points with IDs 10, 11 and 12
                    ' produce N=3, P1 from point 10 and PN from point 12. With no points, the P1
                    ' subquery returns no row, so the whole text is NULL.
                    campoInfo = "'N='||(SELECT COUNT(*) FROM PuntiPolilinea WHERE IdPolilinea=Polilinee.ID)" &
        "||' P1='||(SELECT '('||X||','||Y||','||Z||')' " &
        "          FROM PuntiPolilinea WHERE IdPolilinea=Polilinee.ID ORDER BY ID LIMIT 1)" &
        "||' PN='||(SELECT '('||X||','||Y||','||Z||')' " &
        "          FROM PuntiPolilinea WHERE IdPolilinea=Polilinee.ID ORDER BY ID DESC LIMIT 1)"
                Case "Superfici"
                    ' Same count, first and last pattern as for polylines, applied to
                    ' VerticiSuperficie ordered by ID.
                    campoInfo = "'N='||(SELECT COUNT(*) FROM VerticiSuperficie WHERE IdSuperficie=Superfici.ID)" &
        "||' P1='||(SELECT '('||X||','||Y||','||Z||')' " &
        "          FROM VerticiSuperficie WHERE IdSuperficie=Superfici.ID ORDER BY ID LIMIT 1)" &
        "||' PN='||(SELECT '('||X||','||Y||','||Z||')' " &
        "          FROM VerticiSuperficie WHERE IdSuperficie=Superfici.ID ORDER BY ID DESC LIMIT 1)"
                Case "Cerchi"
                    campoInfo = "'Centro=('||CentroX||','||CentroY||','||CentroZ||') R='||Raggio"
                Case "Archi"
                    campoInfo = "'Centro=('||CentroX||','||CentroY||','||CentroZ||') " &
        "PIni=('||PuntoInizioX||','||PuntoInizioY||','||PuntoInizioZ||') " &
        "PFine=('||PuntoFineX||','||PuntoFineY||','||PuntoFineZ||')'"
                Case "Testi"
                    campoInfo = "'Posizione=('||PosizioneX||','||PosizioneY||','||PosizioneZ||')'"
                Case "Immagini"
                    campoInfo = "'Posizione=('||PosX||','||PosY||','||PosZ||')'"
                Case "Cubi"
                    campoInfo = "'Pos=('||PosizioneX||','||PosizioneY||','||PosizioneZ||') Lato='||Lato"
                Case "Sfere"
                    campoInfo = "'Centro=('||CentroX||','||CentroY||','||CentroZ||') R='||Raggio"
                Case "Cilindri"
                    campoInfo = "'P1=('||Punto1X||','||Punto1Y||','||Punto1Z||') P2=('||Punto2X||','||Punto2Y||','||Punto2Z||') R='||Raggio"
                Case "Piramidi"
                    campoInfo = "'CentroBase=('||CentroBaseX||','||CentroBaseY||','||CentroBaseZ||') Vertice=('||VerticeX||','||VerticeY||','||VerticeZ||') Base='||BaseLato"
                Case "Parallelepipedi"
                    campoInfo = "'Pos=('||PosizioneX||','||PosizioneY||','||PosizioneZ||') L='||Lunghezza||' W='||Larghezza||' H='||Altezza"
                Case "Coni"
                    campoInfo = "'CentroBase=('||CentroBaseX||','||CentroBaseY||','||CentroBaseZ||') Vertice=('||VerticeX||','||VerticeY||','||VerticeZ||') R='||Raggio"
                Case "Poliedri"
                    ' COALESCE turns a NULL description into a blank text, so the Info cell is
                    ' never NULL for polyhedra.
                    campoInfo = "COALESCE(Descrizione,'')"
                Case "OggettiComposti"
                    ' The description is coalesced, but a NULL centre coordinate still makes the
                    ' whole text NULL.
                    campoInfo = "COALESCE(Descrizione,'')||' Centro=('||CentroX||','||CentroY||','||CentroZ||')'"
                Case Else
                    ' Types without a summary here still contribute their rows, with a constant
                    ' blank Info text.
                    campoInfo = "''"
            End Select
            ' Table names cannot be SQL parameters, so the type name is bracketed into the FROM
            ' clause and also repeated as the literal Tipo value. Only the parent ID is passed as
            ' a parameter.
            sSqlChild = $"SELECT ID, '{sTipoFiglio}' AS Tipo, {campoInfo} AS [Descrizione/Info], IdOggettoPadre " &
            $"FROM [{sTipoFiglio}] WHERE IdOggettoPadre = @Padre;"
            Try
                Using cmd As New SQLiteCommand(sSqlChild, cnn)
                    cmd.Parameters.Add("@Padre", DbType.Int64).Value = idPadre
                    Using da As New SQLiteDataAdapter(cmd)
                        ' Each Fill appends to the rows already in dtTotale, so the result holds
                        ' children grouped in the order of tuttiTipi.
                        da.Fill(dtTotale)
                    End Using
                End Using
            Catch ex As Exception
                MsgBox($"Errore caricamento Figli Oggetto Composto {sSqlChild} {ex.Message}")
            End Try
        Next
        ' No sort or filter is set on the view, so this returns a copy of the merged rows in the
        ' same order.
        Return dtTotale.DefaultView.ToTable
    End Function
    ' Helper generico per tabelle semplici
    Private Sub CaricaTabellaSemplice(tabPage As TabPage, nomeTabella As String)
        ' The single grid fills the page; the table is assumed to have the IdOggettoPadre column
        ' that CaricaDatiTabella filters on.
        Dim dt As DataTable = CaricaDatiTabella(nomeTabella)
        Dim dgv As DataGridView = CreaDataGrid()
        dgv.DataSource = dt
        tabPage.Controls.Add(dgv)
    End Sub
    ''' <summary>
    ''' Loads only rows with IdOggettoPadre = -1, so objects that belong to a composite are visible
    ''' only in that composite's child grid. On error the message is shown and an empty table comes
    ''' back, giving an empty grid.
    ''' </summary>
    Private Function CaricaDatiTabella(nomeTabella As String) As DataTable
        Dim dt As New DataTable()
        Dim sql As String = ""
        Try
            sql = "Select * FROM [" & nomeTabella & "] WHERE IdOggettoPadre=-1"
            Using da As New SQLiteDataAdapter(sql, cnn)
                da.Fill(dt)
            End Using
        Catch ex As Exception
            MsgBox($"Errore caricamento tabella {nomeTabella} {ex.Message}")
        End Try
        Return dt
    End Function
    ' Helper generico per caricare dati filtrati (relazioni 1:N)
    Private Function CaricaDatiFiltrati(nomeTabella As String, campoFiltro As String, valoreID As Integer) As DataTable
        Dim dt As New DataTable()
        Try
            Dim sql As String = $"Select * FROM [{nomeTabella}] WHERE [{campoFiltro}] = @ValoreID"
            Using cmd As New SQLiteCommand(sql, cnn)
                cmd.Parameters.AddWithValue("@ValoreID", valoreID)
                Using da As New SQLiteDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
        Catch ex As Exception
            MsgBox($"Errore caricamento {nomeTabella} {ex.Message}")
        End Try
        Return dt
    End Function
    ''' <summary>
    ''' Every grid, master or detail, is read-only with single full-row selection, and every one
    ''' gets the same three shared handlers. A selection change or double-click in a detail grid
    ''' therefore also runs the shared handlers, which act on the tab's master grid.
    ''' </summary>
    Private Function CreaDataGrid() As DataGridView
        Dim dgv As New DataGridView With {
        .Dock = DockStyle.Fill,
        .ReadOnly = True,
        .AutoGenerateColumns = True,
        .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
        .MultiSelect = False,
        .ScrollBars = ScrollBars.Both,
        .AllowUserToResizeColumns = True,
        .AllowUserToResizeRows = True,
        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None,
        .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
    }
        AddHandler dgv.SelectionChanged, AddressOf DataGridView_SelectionChanged
        AddHandler dgv.CellDoubleClick, AddressOf DataGridView_CellDoubleClick
        ' NascondiColonne hides IdOggettoPadre in the selected tab's master grid, not necessarily
        ' in the grid that just finished binding.
        AddHandler dgv.DataBindingComplete, Sub() DataGridView_DataBindingComplete()
        ' Columns are fitted to the displayed cells once each binding is complete: under Mono a grid
        ' whose AutoSizeColumnsMode is set fails while binding rows.
        AddHandler dgv.DataBindingComplete, Sub() dgv.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        Return dgv
    End Function
    Private Sub DataGridView_DataBindingComplete()
        NascondiColonne("IdOggettoPadre")
    End Sub
    ''' <summary>
    ''' Ignores the sender and reads the current row of the selected tab's master grid. A
    ''' non-negative ID together with the tab caption becomes the active object, and any other case
    ''' clears it. A redraw is then requested even when nothing changed.
    ''' </summary>
    Private Sub DataGridView_SelectionChanged(sender As Object, e As EventArgs)
        ' Evita ricorsione se chiamato da RefreshTabellaCorrente
        If bloccaSelectionChanged Then Exit Sub
        Dim currentDataGridView As DataGridView = TrovaDataGridAttiva()
        If currentDataGridView IsNot Nothing AndAlso currentDataGridView.CurrentRow IsNot Nothing Then
            Dim currentRow As DataGridViewRow = currentDataGridView.CurrentRow
            ' Se è la riga fittizia di inserimento, nessun oggetto attivo
            If currentRow.IsNewRow Then
                ModD3d25.OggettoAttivo = Nothing
            ElseIf currentDataGridView.Columns.Contains("ID") Then
                Dim idValue As Integer
                ' The cell text must parse as a non-negative integer: "12" on the Cubi tab calls
                ' AggiornaOggettoAttivo(12, "Cubi"), while "-1" or a non-numeric value clears the
                ' active object.
                If currentRow.Cells("ID").Value IsNot Nothing AndAlso
                        Integer.TryParse(currentRow.Cells("ID").Value.ToString(), idValue) AndAlso
                        idValue >= 0 Then
                    Dim tabName As String = TabTabelle.SelectedTab.Text
                    ModDraw3D.AggiornaOggettoAttivo(idValue, tabName)
                Else
                    ModD3d25.OggettoAttivo = Nothing
                End If
            Else
                ModD3d25.OggettoAttivo = Nothing
            End If
        End If
        ModDraw3D.Redraw = True
        FrmDraw.PictureBox1.Invalidate()
    End Sub
    Private Sub DataGridView_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs)
        Dim nomeOggetto As String = TabTabelle.SelectedTab.Text
        ' A double-click on the header row is ignored. Otherwise the edit acts on the master
        ' grid's current row, so a double-click in a detail grid opens the editor of the selected
        ' master object.
        If e.RowIndex < 0 Then Exit Sub
        Modifica_Click(Nothing, EventArgs.Empty, "@")
    End Sub
    Private Sub Inserisci_Click(sender As Object, e As EventArgs) Handles Inserisci.Click
        Dim nomeOggetto As String = TabTabelle.SelectedTab.Text
        ' "Registra" with ID -1 asks the editor for a new object of the tab's type. After
        ' ApriSchedaOggetto returns, the tab is rebuilt and the drawing refreshed.
        ApriSchedaOggetto(nomeOggetto, "Registra", -1)
        RefreshTabellaCorrente()
        refreshDraw()
    End Sub
    Private Sub Modifica_Click(sender As Object, e As EventArgs, Optional scelta As Char = "@") Handles Modifica.Click
        Dim nomeOggetto As String = TabTabelle.SelectedTab.Text
        Dim currentDataGridView As DataGridView = TrovaDataGridAttiva()

        If currentDataGridView Is Nothing OrElse currentDataGridView.CurrentRow Is Nothing Then
            Exit Sub
        End If
        Dim currentRow As DataGridViewRow = currentDataGridView.CurrentRow
        ' Se è la riga fittizia di inserimento, ignora
        If currentRow.IsNewRow Then Exit Sub
        Dim ID As Integer
        ' A Nothing cell becomes text that fails to parse, so no editor opens; parsed IDs below
        ' zero are skipped too.
        If Integer.TryParse(If(currentRow.Cells("ID").Value, "").ToString(), ID) Then
            If ID >= 0 Then
                ' Chiama la scheda specializzata per la modifica
                ApriSchedaOggetto(nomeOggetto, "Modifica", ID)
                RefreshTabellaCorrente()
                refreshDraw()
            End If
        End If
    End Sub
    Private Sub Elimina_Click(sender As Object, e As EventArgs) Handles Elimina.Click
        Dim nomeOggetto As String = TabTabelle.SelectedTab.Text
        Dim currentDataGridView As DataGridView = TrovaDataGridAttiva()
        If currentDataGridView Is Nothing OrElse currentDataGridView.CurrentRow Is Nothing Then Exit Sub
        Dim currentRow As DataGridViewRow = currentDataGridView.CurrentRow
        ' Se è la riga fittizia di inserimento, ignora
        If currentRow.IsNewRow Then Exit Sub
        ' CInt is applied directly to the cell, and the chosen ID goes to the editor in "Elimina"
        ' mode; the grid is then rebuilt from the database.
        Dim ID As Integer = CInt(currentRow.Cells("ID").Value)
        ' Chiama la scheda specializzata per l'eliminazione
        ApriSchedaOggetto(nomeOggetto, "Elimina", ID)
        RefreshTabellaCorrente()
        refreshDraw()
    End Sub
    ''' <summary>
    ''' Depth-first search of the selected tab for its first grid. In every layout built here that
    ''' grid is the master: Panel1 of a SplitContainer, cell (0,0) added first in the polyhedra
    ''' table, or the only grid of a simple tab.
    ''' </summary>
    Private Function TrovaDataGridAttiva() As DataGridView
        Dim tab As TabPage = TabTabelle.SelectedTab
        If tab Is Nothing Then Return Nothing
        Return TrovaDataGridRicorsivo(tab)
    End Function
    Private Function TrovaDataGridRicorsivo(ByVal ctrl As Control) As DataGridView
        If TypeOf ctrl Is DataGridView Then
            Return CType(ctrl, DataGridView)
        End If
        ' Under Mono a SplitContainer lists Panel2 before Panel1; the parent grid is in Panel1.
        If TypeOf ctrl Is SplitContainer Then Return TrovaDataGridRicorsivo(CType(ctrl, SplitContainer).Panel1)
        For Each child As Control In ctrl.Controls
            Dim found As DataGridView = TrovaDataGridRicorsivo(child)
            If found IsNot Nothing Then
                Return found
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Restores the selection by position, not by ID. If row 5 was current and row 2 was deleted,
    ''' index 5 now points to the object that used to be row 6. If the new table has only five rows,
    ''' nothing is selected and the active object stays cleared.
    ''' </summary>
    Public Sub RefreshTabellaCorrente()
        Dim selRowIndex As Integer = -1
        ' Azzera l'oggetto attivo per evitare dati non aggiornati
        OggettoAttivo = Nothing
        Dim page = TabTabelle?.SelectedTab
        If page Is Nothing Then Exit Sub

        Dim tableName = page.Text
        ' Cerca ricorsivamente il DataGrid in qualsiasi container
        Dim dgv As DataGridView = TrovaDataGridAttiva()
        If dgv IsNot Nothing AndAlso dgv.CurrentRow IsNot Nothing Then
            selRowIndex = dgv.CurrentRow.Index
        End If
        ' Set before the rebuild, so the selection events raised while the new grids bind and
        ' preselect rows cannot change the active object.
        bloccaSelectionChanged = True
        Try
            RicaricaTabella()
            ' Ripristina selezione se possibile
            If selRowIndex >= 0 Then
                Dim dgvNew As DataGridView = TrovaDataGridAttiva()
                If dgvNew IsNot Nothing AndAlso selRowIndex < dgvNew.Rows.Count Then
                    Dim riga As DataGridViewRow = dgvNew.Rows(selRowIndex)
                    If Not riga.IsNewRow Then
                        ' Evita SelectionChanged ricorsivo
                        dgvNew.CurrentCell = riga.Cells(0)
                        riga.Selected = True
                        bloccaSelectionChanged = False
                        ' Aggiorna manualmente l'oggetto attivo
                        AggiornaOggettoAttivoDaRigaSel(riga, tableName)
                        ' Scroll visibile
                        Try
                            ' Puts the row just above the selection at the top of the view, for
                            ' example row 4 when row 5 is selected. Math.Max keeps the index at 0
                            ' when row 0 is selected, and any exception from scrolling is ignored.
                            dgvNew.FirstDisplayedScrollingRowIndex = Math.Max(0, riga.Index - 1)
                        Catch : End Try
                    End If
                End If
            End If
        Finally
            ' Runs even if the rebuild throws, so the shared selection handler never stays muted.
            bloccaSelectionChanged = False

        End Try
    End Sub
    ''' <summary>
    ''' A missing, placeholder, null-ID or negative-ID row leaves the active object as it was rather
    ''' than clearing it; callers clear it beforehand when that is needed.
    ''' </summary>
    Private Sub AggiornaOggettoAttivoDaRigaSel(r As DataGridViewRow, tabName As String)
        If r Is Nothing OrElse r.IsNewRow Then Exit Sub

        Dim idValue As Integer = -1
        If r.Cells("ID").Value IsNot Nothing Then
            idValue = CInt(r.Cells("ID").Value)
        End If
        If idValue >= 0 Then
            AggiornaOggettoAttivo(idValue, tabName)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds only the selected tab, reading fresh data through the same dispatch on the caption
    ''' that CaricaTabelle uses. Any other tabs keep their data until they are selected.
    ''' </summary>
    Private Sub RicaricaTabella()
        Dim tab As TabPage = TabTabelle?.SelectedTab
        If tab Is Nothing Then Exit Sub
        Dim tableName As String = tab.Text
        Dim vecchiControlli As Control() = tab.Controls.Cast(Of Control)().ToArray()
        tab.Controls.Clear()
        ' Disposed after the current event returns, since a grid raising it may be among them.
        BeginInvoke(Sub() Array.ForEach(vecchiControlli, Sub(c) c.Dispose()))
        Select Case tableName
            Case "Polilinee"
                CaricaTabPolilinee(tab)

            Case "Superfici"
                CaricaTabSuperfici(tab)
            Case "Poliedri"
                CaricaTabPoliedri(tab)
                'Composti
            Case "OggettiComposti"
                CaricaTabOggettiComposti(tab)
                ' ATTUALI SEMPLICI
            Case Else
                CaricaTabellaSemplice(tab, tableName)
        End Select
    End Sub
    ''' <summary>
    ''' Each tab switch reloads that tab from the database. The guard covers the moment when all
    ''' pages have been cleared during a rebuild.
    ''' </summary>
    Private Sub TabTabelle_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabTabelle.SelectedIndexChanged
        If TabTabelle.TabCount = 0 Then Exit Sub
        ' Ricarica la tabella
        RicaricaTabella()
        ' Aggiorna l'oggetto attivo RIPRISTINANDO l'ID dalla riga selezionata
        Dim tableName As String = TabTabelle.SelectedTab.Text
        Dim dgv As DataGridView = TrovaDataGridAttiva()
        If dgv Is Nothing OrElse dgv.CurrentRow Is Nothing OrElse dgv.CurrentRow.IsNewRow Then
            ModD3d25.OggettoAttivo = Nothing
        Else
            ' The rebuilt master grid provides the row, so the active object follows whatever row
            ' the new grid has made current.
            AggiornaOggettoAttivoDaRigaSel(dgv.CurrentRow, tableName)
        End If
        refreshDraw()
    End Sub
    ' Mappa objType di OggettoDb2 a nome tabella DB
    Private Function MapTipoToTab(objType As String) As String
        Dim tableName As String
        Select Case objType
            Case "Linea"
                tableName = "Linee"
            Case "Polilinea"
                tableName = "Polilinee"
            Case "Superficie"
                tableName = "Superfici"
            Case "Cerchio"
                tableName = "Cerchi"
            Case "Arco"
                tableName = "Archi"
            Case "Testo"
                tableName = "Testi"
            Case "Immagine"
                tableName = "Immagini"
            Case "Cubo"
                tableName = "Cubi"
            Case "Sfera"
                tableName = "Sfere"
            Case "Cilindro"
                tableName = "Cilindri"
            Case "Cono"
                tableName = "Coni"
            Case "Piramide"
                tableName = "Piramidi"
            Case "Parallelepipedo"
                tableName = "Parallelepipedi"
            Case "Poliedro"
                tableName = "Poliedri"
            Case "OggettoComposto"
                tableName = "OggettiComposti"
            Case Else
                tableName = ""
        End Select
        Return tableName
    End Function
    Private Sub ExportExcel_Click(sender As Object, e As EventArgs) Handles ExportExcel.Click
        Try
            ' Nome progetto corrente e directory
            Dim dir As String = IO.Path.GetDirectoryName(NomeProgetto)
            Dim nomeProg As String = IO.Path.GetFileNameWithoutExtension(NomeProgetto)
            ' The proposed file keeps the project's folder and base name with an .xlsx extension,
            ' so a project file named Casa proposes Casa.xlsx in the same folder.
            Dim nomeXlsx As String = IO.Path.Combine(dir, nomeProg & ".xlsx")
            ' Configura SaveFileDialog
            With SaveFileDialog1
                .Title = "Esporta Progetto Draw3D"
                .InitialDirectory = dir
                .FileName = IO.Path.GetFileName(nomeXlsx)
                .Filter = "Excel Files (*.xlsx)|*.xlsx|All Files (*.*)|*.*"
                .FilterIndex = 1
                .OverwritePrompt = True
            End With
            ' Mostra dialog e se confermato esegui export
            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                nomeXlsx = SaveFileDialog1.FileName
                Dim errMsg As String = ""
                ' Usa connessione corrente FileDB (già aperta)
                ' Cursore attesa
                Cursor.Current = Cursors.WaitCursor
                ' The export reads through the shared connection, which is already open; failure
                ' details come back in errMsg.
                If ModD3d25.EsportaXLS(nomeXlsx, cnn, errMsg) Then
                    If MsgBox($"Esportazione completata In {nomeXlsx}{vbCrLf}Vuoi aprire il file?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Try
                            ' UseShellExecute must be True on modern .NET so the document opens in
                            ' its associated application instead of being run as an executable.
                            Process.Start(New ProcessStartInfo(nomeXlsx) With {.UseShellExecute = True})
                        Catch ex As Exception
                            MsgBox("Impossibile aprire il file automaticamente " & ex.Message, MsgBoxStyle.Exclamation, "Errore apertura file")
                        End Try
                    End If
                Else
                    MsgBox($"Errore durante l'esportazione: {errMsg}", MsgBoxStyle.Critical, "Esporta Progetto Draw3D")
                End If
                ' Ripristino cursore
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
            MsgBox($"Errore durante l'esportazione: {ex.Message}", MsgBoxStyle.Critical, "Esporta Progetto Draw3D")
        End Try
    End Sub
    ''' <summary>
    ''' After a successful ImportaXLS on the shared connection, in-memory data is re-read, the
    ''' recent-files list, the drawing and the working directory are updated, and all tabs are
    ''' rebuilt last so they show the imported rows. The Finally block restores the cursor on every
    ''' path.
    ''' </summary>
    Private Sub ImportExcel_Click(sender As Object, e As EventArgs) Handles ImportExcel.Click
        ' === SELEZIONE FILE XLSX ===
        Dim dir As String = IO.Path.GetDirectoryName(NomeProgetto)
        Dim defaultFile As String = ""

        ' Configura OpenFileDialog1
        With OpenFileDialog1
            .Title = "Importa Progetto Draw3D da Excel"
            .InitialDirectory = dir
            .FileName = defaultFile
            .Filter = "Excel Files (*.xlsx)|*.xlsx|Excel Files (*.xls)|*.xls|All Files (*.*)|*.*"
            .FilterIndex = 1
        End With

        Try
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                Dim fileXlsx As String = OpenFileDialog1.FileName

                Cursor.Current = Cursors.WaitCursor

                ' Chiama l'importatore XLS
                Dim msgLog As String = ""
                If ModD3d25.ImportaXLS(fileXlsx, cnn, msgLog, False) Then
                    ' SUCCESSO!
                    MsgBox($"Importazione completata con successo!{vbCrLf}{vbCrLf}{msgLog}", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Importa Progetto Draw3D")

                    ' Aggiorna DB logicamente (senza chiudere la connessione)
                    LeggiFile()  ' Legge dati aggiornati in memoria
                    ' Rinfresca UI
                    AggiornaUltimiFile()
                    refreshDraw()
                    AggiornaDirLavDaProgettoCorrente()  ' Sincronizza DirectoryCorrente
                    ' Any text left in the shared MsgErr is written to the command history.
                    If MsgErr <> "" Then ScriviComandoStorico(MsgErr, Nothing)
                    CaricaTabelle()


                Else
                    MsgBox($"Errore durante l'importazione: {msgLog}", MsgBoxStyle.Critical, "Importa Progetto Draw3D")
                End If

                Cursor.Current = Cursors.Default
            End If

        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox($"Errore durante l'importazione: {ex.Message}", MsgBoxStyle.Critical, "Importa Progetto Draw3D da Excel")
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Same dialog and open-afterwards flow as the Excel export, but EsportaDXF receives only the
    ''' target file and an error string, not the connection.
    ''' </summary>
    Private Sub ExportCad_Click(sender As Object, e As EventArgs) Handles ExportCad.Click
        Try
            ' Nome progetto corrente e directory
            Dim dir As String = IO.Path.GetDirectoryName(NomeProgetto)
            Dim nomeProg As String = IO.Path.GetFileNameWithoutExtension(NomeProgetto)
            Dim nomeDxf As String = IO.Path.Combine(dir, nomeProg & ".dxf")
            ' Configura SaveFileDialog
            With SaveFileDialog1
                .Title = "Esporta Progetto Draw3D"
                .InitialDirectory = dir
                .FileName = IO.Path.GetFileName(nomeDxf)
                .Filter = "Cad Files (*.dxf)|*.dxf|All Files (*.*)|*.*"
                .FilterIndex = 1
                .OverwritePrompt = True
            End With
            ' Mostra dialog e se confermato esegui export
            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                nomeDxf = SaveFileDialog1.FileName
                Dim errMsg As String = ""
                ' Cursore attesa
                Cursor.Current = Cursors.WaitCursor
                If ModD3d25.EsportaDXF(nomeDxf, errMsg) Then
                    If MsgBox($"Esportazione completata in: {nomeDxf}{vbCrLf}Vuoi aprire il file?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Try
                            Process.Start(New ProcessStartInfo(nomeDxf) With {.UseShellExecute = True})
                        Catch ex As Exception
                            MsgBox("Impossibile aprire il file automaticamente: " & ex.Message, MsgBoxStyle.Exclamation, "Errore apertura file")
                        End Try
                    End If
                Else
                    MsgBox($"Errore durante l'esportazione: {errMsg}", MsgBoxStyle.Critical, "Esporta Progetto Draw3D")
                End If
                ' Ripristino cursore
                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception
            MsgBox($"Errore durante l'esportazione: {ex.Message}", MsgBoxStyle.Critical, "Esporta Progetto Draw3D")
        End Try
    End Sub
    ''' <summary>
    ''' Hides columns whose Name or DataPropertyName matches any given name, ignoring case, and only
    ''' in the selected tab's master grid.
    ''' </summary>
    Private Sub NascondiColonne(ParamArray nomi() As String)
        Dim currentDataGridView = TrovaDataGridAttiva()
        If currentDataGridView IsNot Nothing Then
            For Each col As DataGridViewColumn In currentDataGridView.Columns
                For Each nome As String In nomi
                    If String.Equals(col.Name, nome, StringComparison.OrdinalIgnoreCase) OrElse
                       String.Equals(col.DataPropertyName, nome, StringComparison.OrdinalIgnoreCase) Then
                        col.Visible = False
                    End If
                Next
            Next
        End If
    End Sub
    Private Sub Clean_Click(sender As Object, e As EventArgs) Handles Clean.Click
        Cursor.Current = Cursors.WaitCursor
        ' CleanDB returns how many duplicates it removed. The view is rebuilt and the drawing
        ' refreshed only when that number is above zero.
        Dim cont As Integer = CleanDB()
        Cursor.Current = Cursors.Default
        If cont > 0 Then
            MsgBox("Database Pulito" & vbCrLf & "Sono stati rimossi N=" & cont.ToString & " Oggetti duplicati", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Clean DB")
            RefreshTabellaCorrente()
            refreshDraw()
        Else
            MsgBox("Nessun Oggetto duplicato presente nel Database", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Clean DB")
            Return
        End If

    End Sub
    ''' <summary>
    ''' Estimates how many 25-pixel rows the flow panel needs for its three items. With a 600-pixel
    ''' panel and widths 300, 250 and 80, the total of 630 does not fit, but 300+250 = 550 does, so
    ''' two rows give a height of 50. Only the adjacent pairs are tried, and when neither fits the
    ''' result is three rows, giving 75.
    ''' </summary>
    Private Sub FrmDB_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Const buttonHeight As Integer = 25
        'Larghezza dei ToolStrip 
        Dim w1 As Integer = TSoggetti.Width
        Dim w2 As Integer = ToolStrip1.Width
        Dim w3 As Integer = Button1.Width
        Dim necessaryRows As Integer = 1
        If w1 + w2 + w3 <= FlowLayoutPanel1.ClientSize.Width Then
            necessaryRows = 1
        Else
            'Se il flow si restringe deve disporsi su 2 o più righe.
            If w1 + w2 <= FlowLayoutPanel1.ClientSize.Width OrElse w2 + w3 <= FlowLayoutPanel1.ClientSize.Width Then
                necessaryRows = 2
            Else
                necessaryRows = 3
            End If
        End If
        'Aggiorna l'altezza del FlowLayoutPanel per adattarsi alla nuova configurazione
        FlowLayoutPanel1.Height = buttonHeight * Math.Max(1, necessaryRows)
    End Sub
End Class
