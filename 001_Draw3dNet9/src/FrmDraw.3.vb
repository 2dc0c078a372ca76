' Startup and command-line opening for the main drawing form. Load puts the command card on the
' overlay and runs ImpostaDatiAvvio. On the first run that routine writes default settings; on
' later runs it restores the saved window and copies the settings into DCglobale through
' AggiornaDCGlobale. It then clamps the values and syncs the toolbar with the settings.
' ApriFileDaCommandLine loads a project through ModFileDB and sets OpenByCommandLine, which Shown
' reads, so the flag only has an effect when that call comes before the form is shown.
Imports Draw3d_Net9.ModDraw3D
Imports TORSALIN

Partial Public Class FrmDraw
    Inherits System.Windows.Forms.Form

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Making CardCmd a child of the overlay draws it above the drawing area; it starts hidden.
        PictureBoxOverlay.Controls.Add(CardCmd)
        CardCmd.Hide()
        ImpostaDatiAvvio()
    End Sub

    Private Sub FrmDraw_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' When ApriFileDaCommandLine has already run, the home view is skipped so the project it
        ' loaded stays on screen.
        If OpenByCommandLine = False Then
            TShome_Click(Nothing, Nothing)
        End If
        ControllaAggiornamenti(False)
    End Sub

    Public Sub ApriFileDaCommandLine(NomeFile As String)
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        ' LeggiFile takes no argument, so the path reaches it through ModFileDB.NomeProgetto,
        ' which has to be set first.
        ModFileDB.NomeProgetto = NomeFile
        ModFileDB.LeggiFile()
        ModD3d25.ScriviComandoStorico("Nome File:     " & ModFileDB.NomeProgetto & vbCrLf, Nothing)
        ' A non-empty MsgErr is logged after the file-name line, and the refresh steps below run
        ' either way.
        If ModFileDB.MsgErr <> "" Then
            ModD3d25.ScriviComandoStorico(ModFileDB.MsgErr, Nothing)
        End If
        AggiornaUltimiFile()
        RefreshDraw()
        AggiornaDirLavDaProgettoCorrente()
        ImpostaMenu()
        Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
        OpenByCommandLine = True
    End Sub

    Private Sub ImpostaDatiAvvio()

        Me.DoubleBuffered = True

        ' DoEvents lets the splash screen paint before the rest of the setup runs on the UI
        ' thread.
        SplashScreen1.Show()
        My.Application.DoEvents()

#Region "Imposta Controlli"
        PictureBox1.Dock = DockStyle.Fill
        PictureBoxOverlay.BackColor = Color.Transparent
        ' In WinForms a transparent background shows the parent control, so parenting the overlay
        ' to PictureBox1 lets the drawing show through it.
        PictureBoxOverlay.Parent = PictureBox1
        PictureBoxOverlay.BringToFront()
        PictureBoxOverlay.Dock = DockStyle.Fill
        ContextMenuStripPicOverlay.Items.Clear()

        Me.KeyPreview = True
        ComboBoxOggettiSel.Text = "Nessuno"

        TreeViewProprieta.ExpandAll()

#End Region

        ' On the first run the window fills the primary working area less a 20-pixel margin; a
        ' 1920×1040 area gives a 1880×1000 window at (20,20). HeightAreaDis is that height minus
        ' the two flow panels and the lower panel of SplitContainer2.
        If My.Settings.PrimoAvvio Then
            Me.Left = 20
            Me.Top = 20
            Me.Width = Screen.PrimaryScreen.WorkingArea.Width - 40
            Me.Height = Screen.PrimaryScreen.WorkingArea.Height - 40
            My.Settings.HeightAreaDis = Me.Height - FlowLayoutPanel1.Height - SplitContainer2.Panel2.Height - FlowLayoutPanel2.Height
            My.Settings.ShowBarraProprietà = False

#Region "Init Valori Draw"

            With DCglobale
                ' The view origin starts at the centre of PictureBox1, with X/Y/Z rotations of
                ' 300/0/30 degrees in the AssonometriaSW view.
                .X0 = PictureBox1.Width / 2
                .Y0 = PictureBox1.Height / 2
                .Z0 = 0
                .TipoVista = "AssonometriaSW"

                .percZoom = 50
                .angRotX = 300
                .angRotY = 0
                .angRotZ = 30
                .RichText = RichTextComandi
            End With

            My.Settings.LuceAttiva = False
            My.Settings.OmbraTerraAttiva = False
            My.Settings.OmbraOggettiAttiva = False
            My.Settings.ShowBarraScorrOriz = False
            My.Settings.ShowBarraScorrVert = False
            My.Settings.DisPuntoLuce = False

            My.Settings.DirLav = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DRAMEREL-SRL\Draw3D\Progetti\")
            My.Settings.DirFileImage = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DRAMEREL-SRL\Draw3D\Image\")
            ' Saving PrimoAvvio as False means this branch runs only once per settings store.
            My.Settings.PrimoAvvio = False
            My.Settings.Save()

#End Region
        Else
            Me.Left = My.Settings.FrmDraw_Left
            Me.Top = My.Settings.FrmDraw_Top
            Me.Width = My.Settings.FrmDraw_Width
            Me.Height = My.Settings.FrmDraw_Height
            ModD3d25.DirLav = My.Settings.DirLav
            ModD3d25.DirFileImage = My.Settings.DirFileImage
            ' Later runs copy every setting whose name matches a DCglobale field into that field.
            AggiornaDCGlobale()
        End If
        ' The first-run branch only fills My.Settings, so this block is also where ModD3d25.DirLav
        ' gets a value while it is still empty.
        If ModD3d25.DirLav = "" Or My.Settings.DirLav = "" Then
            My.Settings.DirLav = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DRAMEREL-SRL\Draw3D\Progetti\")
            My.Settings.Save()
            ModD3d25.DirLav = My.Settings.DirLav
        End If
        If ModD3d25.DirFileImage = "" Or My.Settings.DirFileImage = "" Then
            My.Settings.DirFileImage = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "DRAMEREL-SRL\Draw3D\Image\")
            My.Settings.Save()
            ModD3d25.DirFileImage = My.Settings.DirFileImage
        End If
        ' Saved geometry can be off-screen or too small; a saved width of 800 becomes 1000, and a
        ' Left of -8 becomes 0.
        If Me.Left < 0 Then Me.Left = 0
        If Me.Top < 0 Then Me.Top = 0
        If Me.Width < 1000 Then Me.Width = 1000
        If Me.Height < 300 Then Me.Height = 300
        ' oldLocation is taken after clamping, so it holds the position the window really starts
        ' at.
        oldLocation = Me.Location
        If ModD3d25.DCglobale.percZoom < percZoomMin Then ModD3d25.DCglobale.percZoom = percZoomMin

        ModD3d25.DCglobale.ImgCursoreRuotaZ = My.Resources.ruotaZ
        ModD3d25.DCglobale.ImgCursoreRuotaMan = My.Resources.Vista_3Dmanuale
        TSpassoGrid.Text = Format(My.Settings.passoGrid, "0.00")
        TSzgrid.Text = Format(My.Settings.zGrid, "0.00")
        TSpercZoom.Text = Format((ModD3d25.DCglobale.percZoom), "0.00")
        ' CInt rounds rather than truncates, so an angle of 29.6 shows as 30.
        TxtAngX.Text = CInt(ModD3d25.DCglobale.angRotX)
        TxtAngY.Text = CInt(ModD3d25.DCglobale.angRotY)
        TxtAngZ.Text = CInt(ModD3d25.DCglobale.angRotZ)
        ChangeTipoVista(My.Settings.TipoVista)

        TSluce.Checked = My.Settings.LuceAttiva
        TSassi.Checked = My.Settings.DisAssi
        TSgriglia.Checked = My.Settings.DisGrid
        TSorto.Checked = My.Settings.Ortho
        TSsnap.Checked = My.Settings.MuoviOnGrid
        ViewLinee.Checked = My.Settings.DisLinee
        ViewPolilinee.Checked = My.Settings.DisPolilinee
        ViewCurve.Checked = My.Settings.DisCurve
        ViewSuperfici.Checked = My.Settings.DisSuperfici
        ViewCerchi.Checked = My.Settings.DisCerchi
        ViewArchi.Checked = My.Settings.DisArchi
        ViewTesti.Checked = My.Settings.DisTesti
        ViewImmagini.Checked = My.Settings.DisImmagini
        ViewQuote.Checked = My.Settings.DisQuote
        ViewCubi.Checked = My.Settings.DisCubi
        ViewSfere.Checked = My.Settings.DisSfere
        ViewCilindri.Checked = My.Settings.DisCilindri
        ViewPiramidi.Checked = My.Settings.DisPiramidi
        ViewConi.Checked = My.Settings.DisConi
        ViewParallelepipedi.Checked = My.Settings.DisParallelepipedi
        ViewPoliedri.Checked = My.Settings.DisPoliedri
        ' The same four settings go to ModOsnap and to the toolbar buttons, so snapping and button
        ' state start out in agreement.
        ModOsnap.SetOsnapEnabled(My.Settings.OsnapEnd, My.Settings.OsnapMid, My.Settings.OsnapCenter, My.Settings.OsnapInters)
        TSosnapEnd.Checked = My.Settings.OsnapEnd
        TSosnapMid.Checked = My.Settings.OsnapMid
        TSosnapCenter.Checked = My.Settings.OsnapCenter
        TSosnapInters.Checked = My.Settings.OsnapInters

        ' An image list with 1×20 images makes every ListViewEditNodo row at least 20 pixels tall
        ' without showing any picture.
        Dim imgListRows As New ImageList With {
            .ImageSize = New Size(1, 20)
        }
        ListViewEditNodo.SmallImageList = imgListRows

        ModD3d25.ComandoDisegno.Descr = ""

        ImpostaScroll()
        ApplicaTema()
        ImpostaMenu()

        ' CancellaComando runs after scrollbars, theme and menu are set, leaving no command in
        ' progress when the form appears.
        CancellaComando()
    End Sub

    ''' <summary>
    ''' Settings are matched by name to public instance fields of DCglobale, ignoring case. A field
    ''' is written only when its current value is not Nothing and differs; for example, a stored
    ''' percZoom of 75 replaces a field value of 50. A setting with no matching field is ignored. A
    ''' failed SetValue, such as a type mismatch, is caught silently and leaves the field unchanged.
    ''' </summary>
    Public Sub AggiornaDCGlobale()
        Dim ST = DCglobale.GetType()
        Dim ApplicationSettingsProperties As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        ApplicationSettingsProperties.Add("PrimoAvvio")
        ApplicationSettingsProperties.Add("FrmDraw")
        ApplicationSettingsProperties.Add("FrmDB")
        ApplicationSettingsProperties.Add("FrmOggetti")
        ApplicationSettingsProperties.Add("Dirlav")
        ApplicationSettingsProperties.Add("DirFileImage")
        ApplicationSettingsProperties.Add("HeightArea")
        ApplicationSettingsProperties.Add("HeightBarra")
        ApplicationSettingsProperties.Add("WidthBarra")
        ApplicationSettingsProperties.Add("ShowBarra")
        ApplicationSettingsProperties.Add("ColoreBarra")
        ApplicationSettingsProperties.Add("CardCmdLeft")
        ApplicationSettingsProperties.Add("CardCmdTop")
        ApplicationSettingsProperties.Add("Ortho")
        ApplicationSettingsProperties.Add("Osnap")
        ApplicationSettingsProperties.Add("ControllaAggiornamenti")
        ApplicationSettingsProperties.Add("URL_Acquisto")
        ApplicationSettingsProperties.Add("UltimiFile")
        ApplicationSettingsProperties.Add("ChekCloseCopia")
        ApplicationSettingsProperties.Add("ShowDebug")
        ApplicationSettingsProperties.Add("TextAlwaysOr")
        ApplicationSettingsProperties.Add("Nome")
        ApplicationSettingsProperties.Add("Indirizzo")
        ApplicationSettingsProperties.Add("Citta")
        ApplicationSettingsProperties.Add("CAP")
        ApplicationSettingsProperties.Add("Provincia")
        ApplicationSettingsProperties.Add("CodiceFiscale")
        ApplicationSettingsProperties.Add("PartitaIva")
        ApplicationSettingsProperties.Add("Mail")
        ApplicationSettingsProperties.Add("CodiceSDI")
        ApplicationSettingsProperties.Add("Telefono")
        ApplicationSettingsProperties.Add("Licenza")
        For Each Proprieta In My.Settings.Properties
            Dim Nome As String = Proprieta.Name
            Dim Campo1 = ST.GetField(Nome, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
            If Campo1 IsNot Nothing Then
                Try
                    If Campo1.GetValue(DCglobale) IsNot Nothing AndAlso
                                       Not Campo1.GetValue(DCglobale).Equals(My.Settings(Nome)) Then
                        Campo1.SetValue(DCglobale, My.Settings(Nome))
                    End If
                Catch ex As Exception
                End Try
            End If
        Next

        ' RichText is assigned after the loop so that DCglobale always writes to this form's
        ' command box, whatever the loop copied.
        DCglobale.RichText = RichTextComandi
    End Sub
End Class
