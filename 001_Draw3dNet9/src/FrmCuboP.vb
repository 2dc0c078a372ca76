Imports TORSALIN

''' <summary>
''' Scheda di un cubo o di un parallelepipedo. La parte del titolo prima di "#" sceglie il tipo: il
''' chiamante imposta Text a "Cubo" o "Parallelepipedo" (con Icon, Label7 e la visibilità di
''' Label11/Label12/TextBox8/TextBox9) e Button1.Text all'azione prima del caricamento; il titolo di
''' progetto "Cubo/Parallelepipedo" non corrisponde a nessun tipo.
''' TextBox1-3 Posizione, TextBox7 Lato (Cubo) o Lunghezza, TextBox8 Larghezza, TextBox9 Altezza,
''' TextBox4-6 angoli Alfa/Beta/Gamma; Button3/4/5 colori faccia inferiore/superiore/laterali.
''' </summary>
Public Class FrmCuboP
    ''' <summary>
    ''' -1 indica un cubo nuovo; altrimenti l'ID di un elemento di Cubi.
    ''' </summary>
    Public IDCubo As Integer = -1
    Dim Cubo As New Cubo
    ''' <summary>
    ''' -1 indica un parallelepipedo nuovo; altrimenti l'ID di un elemento di Parallelepipedi.
    ''' </summary>
    Public IDParallelepipedo As Integer = -1
    Dim Parallelepipedo As New Parallelepipedo

    Dim datiModificati As Boolean = False   'Indica se ci sono dati modificati
    Dim DC As New DrawContext
    Dim serAnte As String = ""              'Memorizza l'oggetto prima delle modifiche per il Redo

    ''' <summary>
    ''' Tipo di oggetto della scheda, dal titolo: "Cubo" o "Parallelepipedo".
    ''' </summary>
    Private Function Tipo() As String
        Return Trim(Split(Me.Text, "#")(0))
    End Function

    ''' <summary>
    ''' Oggetto in modifica secondo il tipo della scheda.
    ''' </summary>
    Private Function Oggetto() As IOggettoDraw
        If Tipo() = "Cubo" Then Return Cubo
        Return Parallelepipedo
    End Function

    ''' <summary>
    ''' Dimensione maggiore dell'oggetto: il lato del cubo o la maggiore delle tre del parallelepipedo.
    ''' </summary>
    Private Function DimensioneMax() As Single
        If Tipo() = "Cubo" Then Return Cubo.Lato
        Return Math.Max(Parallelepipedo.Lunghezza, Math.Max(Parallelepipedo.Larghezza, Parallelepipedo.Altezza))
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FrmCuboP_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'ripristina posizione
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If

        ' Il pannello immagine si apre sopra Panel4.
        PanelImmagine.Left = Panel4.Left
        PanelImmagine.Top = Panel4.Top
        PanelImmagine.Visible = False

        'Carica i dati del Cubo/Parallelepipedo
        Select Case Tipo()
            Case "Cubo"
                If IDCubo > -1 Then
                    ' È l'oggetto stesso della lista Cubi: le modifiche si vedono subito nel disegno.
                    Cubo = Cubi.FirstOrDefault(Function(o) o.ID = IDCubo)
                    Me.Text &= " #" & IDCubo.ToString
                    serAnte = OggettoToString(Cubo)
                Else
                    Cubo = New Cubo
                    Me.Text &= " #New"
                    serAnte = ""
                End If
            Case "Parallelepipedo"
                If IDParallelepipedo > -1 Then
                    Parallelepipedo = Parallelepipedi.FirstOrDefault(Function(o) o.ID = IDParallelepipedo)
                    Me.Text &= " #" & IDParallelepipedo.ToString
                    serAnte = OggettoToString(Parallelepipedo)
                Else
                    Parallelepipedo = New Parallelepipedo
                    Me.Text &= " #New"
                    serAnte = ""
                End If
        End Select

        MostraOggetto()

        'Imposta il pannello grafico
        With DC
            .Output = Nothing
            .area = PicCuboP.Size
            ' La dimensione maggiore occupa circa 80 pixel: lato 2 dà zoom 40; dimensioni nulle 30.
            If DimensioneMax() > 0 Then
                .percZoom = 80 / DimensioneMax()
            Else
                .percZoom = 30
            End If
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
        End With

        'Centra l'anteprima sul centro dell'oggetto (senza rotazioni)
        Dim pMezzo As Point3D
        If Tipo() = "Cubo" Then
            pMezzo = New Point3D(Cubo.Posizione.X + Cubo.Lato / 2, Cubo.Posizione.Y + Cubo.Lato / 2, Cubo.Posizione.Z + Cubo.Lato / 2)
        Else
            pMezzo = New Point3D(Parallelepipedo.Posizione.X + Parallelepipedo.Lunghezza / 2, Parallelepipedo.Posizione.Y + Parallelepipedo.Larghezza / 2, Parallelepipedo.Posizione.Z + Parallelepipedo.Altezza / 2)
        End If
        Dim pCentro As Point3D = Ruota3Dglobale(pMezzo, DC)
        DC.X0 = 0.5 * PicCuboP.Width - pCentro.X * DC.percZoom
        DC.Y0 = 0.5 * PicCuboP.Height + pCentro.Y * DC.percZoom

        ' Il riempimento dei controlli ha già segnato dati modificati: si azzera, così la sola
        ' apertura non chiede conferma all'uscita.
        datiModificati = False
        TextBox1.Select()
    End Sub

    Private Sub MostraOggetto()
        Dim mostraNascoste As Boolean
        Dim campitura As String
        If Tipo() = "Cubo" Then
            With Cubo
                TextBox1.Text = .Posizione.X.ToString("0.######")
                TextBox2.Text = .Posizione.Y.ToString("0.######")
                TextBox3.Text = .Posizione.Z.ToString("0.######")
                TextBox7.Text = .Lato.ToString("0.######")
                TextBox4.Text = .Alfa.ToString("0.######")
                TextBox5.Text = .Beta.ToString("0.######")
                TextBox6.Text = .Gamma.ToString("0.######")
                Button3.BackColor = .ColoreBaseInferiore
                Button4.BackColor = .ColoreBaseSuperiore
                Button5.BackColor = .ColoreRifObj
                mostraNascoste = .MostraFacceNascoste
                campitura = .Campitura
            End With
        Else
            With Parallelepipedo
                TextBox1.Text = .Posizione.X.ToString("0.######")
                TextBox2.Text = .Posizione.Y.ToString("0.######")
                TextBox3.Text = .Posizione.Z.ToString("0.######")
                TextBox7.Text = .Lunghezza.ToString("0.######")
                TextBox8.Text = .Larghezza.ToString("0.######")
                TextBox9.Text = .Altezza.ToString("0.######")
                TextBox4.Text = .Alfa.ToString("0.######")
                TextBox5.Text = .Beta.ToString("0.######")
                TextBox6.Text = .Gamma.ToString("0.######")
                Button3.BackColor = .ColoreBaseInferiore
                Button4.BackColor = .ColoreBaseSuperiore
                Button5.BackColor = .ColoreRifObj
                mostraNascoste = .MostraFacceNascoste
                campitura = .Campitura
            End With
        End If

        ImpostaCampitura(campitura)

        If mostraNascoste Then
            ToolStripButton5.Image = My.Resources.Cubo0
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Cubo
            Label9.Text = "Non Disegnare Facce non visibili"
        End If
    End Sub

    Private Sub DisegnaOggetto()

        ' Facce e griglia solo con una dimensione non nulla; assi e posizione sempre.
        If DimensioneMax() > 0 Then
            DisegnaGrigliaPianoZ(DC)

            Dim facce As New HashSet(Of Faccia3D)
            'Zoom del disegno attivo scambiato con quello dell'anteprima solo per la proiezione
            Dim Zoom As Double = DCglobale.percZoom
            DCglobale.percZoom = DC.percZoom
            ProiettaFacce(facce, Oggetto().GeneraFacce(-1), DC)
            DCglobale.percZoom = Zoom

            'gestione luce: tutte le componenti a 0 = luce che segue la vista
            Dim LuceX As Single = My.Settings.LuceX
            Dim LuceY As Single = My.Settings.LuceY
            Dim LuceZ As Single = My.Settings.LuceZ
            If LuceX = 0 And LuceY = 0 And LuceZ = 0 Then
                Dim vp As Point3D = CalcolaPosizioneLuceDallaVista(DC.angRotX, DC.angRotY, DC.angRotZ, 100, 100, 100)
                LuceX = vp.X
                LuceY = vp.Y
                LuceZ = vp.Z
            End If
            DC.LuceX = LuceX
            DC.LuceY = LuceY
            DC.LuceZ = LuceZ

            OggettoAttivo = Nothing

            ' Facce visibili, dalla più lontana alla più vicina
            Dim facceVisibili = facce.Where(Function(f) f.mostraNascoste OrElse f.Visibile).ToList()
            For Each F As Faccia3D In facceVisibili.OrderByDescending(Function(fx) fx.MediaZ)
                If F.Punti2D Is Nothing OrElse F.Punti2D.Length = 0 Then Continue For
                DisegnaFaccia(F, DC)
            Next

            OggettoAttivo = Oggetto()
        End If

        'disegna gli assi
        Dim o As New Point3D(0, 0, 0)
        If DC.DisAssi Then
            DisegnaAssi(o, 3, DC)
        End If

        'Coordinate della Posizione e linea Origine - Posizione
        Dim pb As Point3D = If(Tipo() = "Cubo", Cubo.Posizione, Parallelepipedo.Posizione)
        Dim pt1 As PointF = Proietta(Ruota3Dglobale(pb, DC), DC)
        Using fB As New Font("Arial", 8)
            DC.Output.DrawString("(" & Format(pb.X, "0.00") & ";" & Format(pb.Y, "0.00") & ";" & Format(pb.Z, "0.00") & ")", fB, Brushes.Black, pt1)
        End Using
        Dim ptO As PointF = Proietta(Ruota3Dglobale(o, DC), DC)
        DC.Output.DrawLine(Pens.LightGray, ptO, pt1)

    End Sub

    Private Sub PicCuboP_Paint(sender As Object, e As PaintEventArgs) Handles PicCuboP.Paint
        DC.Output = e.Graphics
        ' Senza dimensioni resta visibile l'immagine di fondo della PictureBox.
        If DimensioneMax() > 0 Then e.Graphics.Clear(My.Settings.ColoreSfondo)
        DisegnaOggetto()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress, TextBox8.KeyPress, TextBox9.KeyPress, TxtScalaXImg.KeyPress, TxtScalaYImg.KeyPress, TxtAlfaImg.KeyPress
        ' Il punto diventa virgola, separatore decimale con cui IsNumeric e CDbl leggono i valori.
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub

    ''' <summary>
    ''' Un testo non numerico (casella vuota, "-" isolato) lascia l'ultimo valore valido.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        If IsNumeric(TextBox1.Text) Then
            If Tipo() = "Cubo" Then Cubo.Posizione.X = CDbl(TextBox1.Text) Else Parallelepipedo.Posizione.X = CDbl(TextBox1.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        If IsNumeric(TextBox2.Text) Then
            If Tipo() = "Cubo" Then Cubo.Posizione.Y = CDbl(TextBox2.Text) Else Parallelepipedo.Posizione.Y = CDbl(TextBox2.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        If IsNumeric(TextBox3.Text) Then
            If Tipo() = "Cubo" Then Cubo.Posizione.Z = CDbl(TextBox3.Text) Else Parallelepipedo.Posizione.Z = CDbl(TextBox3.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        If IsNumeric(TextBox4.Text) Then
            If Tipo() = "Cubo" Then Cubo.Alfa = CSng(TextBox4.Text) Else Parallelepipedo.Alfa = CSng(TextBox4.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If IsNumeric(TextBox5.Text) Then
            If Tipo() = "Cubo" Then Cubo.Beta = CSng(TextBox5.Text) Else Parallelepipedo.Beta = CSng(TextBox5.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged
        If IsNumeric(TextBox6.Text) Then
            If Tipo() = "Cubo" Then Cubo.Gamma = CSng(TextBox6.Text) Else Parallelepipedo.Gamma = CSng(TextBox6.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        ' La stessa casella è il Lato del cubo o la Lunghezza del parallelepipedo.
        If IsNumeric(TextBox7.Text) Then
            If Tipo() = "Cubo" Then Cubo.Lato = CSng(TextBox7.Text) Else Parallelepipedo.Lunghezza = CSng(TextBox7.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox8_TextChanged(sender As Object, e As EventArgs) Handles TextBox8.TextChanged
        ' Larghezza e Altezza esistono solo per il parallelepipedo (caselle nascoste per il cubo).
        If IsNumeric(TextBox8.Text) AndAlso Tipo() = "Parallelepipedo" Then
            Parallelepipedo.Larghezza = CSng(TextBox8.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox9_TextChanged(sender As Object, e As EventArgs) Handles TextBox9.TextChanged
        If IsNumeric(TextBox9.Text) AndAlso Tipo() = "Parallelepipedo" Then
            Parallelepipedo.Altezza = CSng(TextBox9.Text)
            PicCuboP.Invalidate()
            datiModificati = True
        End If
    End Sub

    ''' <summary>
    ''' Sceglie un colore partendo da quello del pulsante; True se confermato (il pulsante lo prende).
    ''' </summary>
    Private Function ScegliColore(btn As Button) As Boolean
        ColorDialog1.Color = btn.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            btn.BackColor = ColorDialog1.Color
            datiModificati = True
            Return True
        End If
        Return False
    End Function

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If ScegliColore(Button3) Then
            If Tipo() = "Cubo" Then Cubo.ColoreBaseInferiore = Button3.BackColor Else Parallelepipedo.ColoreBaseInferiore = Button3.BackColor
            PicCuboP.Invalidate()
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If ScegliColore(Button4) Then
            If Tipo() = "Cubo" Then Cubo.ColoreBaseSuperiore = Button4.BackColor Else Parallelepipedo.ColoreBaseSuperiore = Button4.BackColor
            PicCuboP.Invalidate()
        End If
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        If ScegliColore(Button5) Then
            If Tipo() = "Cubo" Then Cubo.ColoreRifObj = Button5.BackColor Else Parallelepipedo.ColoreRifObj = Button5.BackColor
            PicCuboP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Seleziona un solo pulsante di campitura e la scrive nell'oggetto. Ogni valore diverso dalle tre
    ''' campiture con nome, "Immagine" compreso, seleziona il pulsante immagine; la scelta delle facce
    ''' nascoste si vede solo per le campiture trasparenti.
    ''' </summary>
    Private Sub ImpostaCampitura(TipoCampitura As String)
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False
        Select Case TipoCampitura
            Case "Trasparente" : ToolStripButton1.Checked = True : Panel5.Visible = True
            Case "Semitrasparente" : ToolStripButton2.Checked = True : Panel5.Visible = True
            Case "Opaco" : ToolStripButton3.Checked = True : Panel5.Visible = False
            Case Else : ToolStripButton4.Checked = True : Panel5.Visible = False
        End Select

        If Tipo() = "Cubo" Then
            Cubo.Campitura = TipoCampitura
        Else
            Parallelepipedo.Campitura = TipoCampitura
        End If

        If TipoCampitura = "Immagine" Then
            TxtCampituraOggetti.Text = TipoCampitura & " (" & If(Tipo() = "Cubo", Cubo.Immagine, Parallelepipedo.Immagine) & ")"
        Else
            TxtCampituraOggetti.Text = TipoCampitura
        End If

        PicCuboP.Invalidate()
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ImpostaCampitura("Trasparente")
        datiModificati = True
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ImpostaCampitura("Semitrasparente")
        datiModificati = True
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ImpostaCampitura("Opaco")
        datiModificati = True
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        datiModificati = True

        '--- stringa immagine: file;scalaX;scalaY;alfa;layout
        Dim tmpImage As String = If(Tipo() = "Cubo", Cubo.Immagine, Parallelepipedo.Immagine)
        If Not String.IsNullOrEmpty(tmpImage) Then
            Dim Scala_X As Single = 1.0
            Dim Scala_Y As Single = 1.0
            Dim Alfa As Single = 0
            Dim Layout As String = ""
            Dim Elem() As String = tmpImage.Split(";"c)
            If Elem.Length > 0 Then TxtFileImmagine.Text = Elem(0)
            If Elem.Length > 1 Then Scala_X = CSng(Elem(1))
            If Elem.Length > 2 Then Scala_Y = CSng(Elem(2))
            If Elem.Length > 3 Then Alfa = CSng(Elem(3))
            If Elem.Length > 4 Then Layout = Elem(4)
            If Scala_X <= 0 Then Scala_X = 1
            If Scala_Y <= 0 Then Scala_Y = 1
            TxtScalaXImg.Text = Scala_X
            TxtScalaYImg.Text = Scala_Y
            TxtAlfaImg.Text = Alfa
            CmbImageLayout.Text = Layout
        End If

        ' Con il pannello immagine aperto Invio applica l'immagine ed Esc non chiude la scheda.
        Me.AcceptButton = BtnApply
        Me.CancelButton = Nothing
        PanelImmagine.Visible = True
    End Sub

    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        ' Lo stato è il testo di Label9, che deve coincidere con quello scritto in MostraOggetto.
        If Label9.Text = "Non Disegnare Facce non visibili" Then
            ToolStripButton5.Image = My.Resources.Cubo0
            Label9.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Cubo
            Label9.Text = "Non Disegnare Facce non visibili"
        End If
        If Tipo() = "Cubo" Then
            Cubo.MostraFacceNascoste = (Label9.Text = "Disegna Facce non visibili")
        Else
            Parallelepipedo.MostraFacceNascoste = (Label9.Text = "Disegna Facce non visibili")
        End If
        datiModificati = True
        PicCuboP.Invalidate()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        OpenFileDialog1.InitialDirectory = DirFileImage
        OpenFileDialog1.FileName = TxtFileImmagine.Text
        If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
        If Not OpenFileDialog1.FileName = "" Then
            'copia l'immagine nella directory delle immagini
            If CopiaInDirFileImage(OpenFileDialog1.FileName, Me.Text) Then TxtFileImmagine.Text = OpenFileDialog1.SafeFileName
        End If
    End Sub

    Private Sub BtnApply_Click(sender As Object, e As EventArgs) Handles BtnApply.Click
        Dim tmpImage As String = TxtFileImmagine.Text
        Dim tmpScalaX As Single = 1
        Dim tmpScalaY As Single = 1
        Dim tmpAlfa As Single = 0
        Dim tmpLayout As String = CmbImageLayout.Text
        If IsNumeric(TxtScalaXImg.Text) Then tmpScalaX = CSng(TxtScalaXImg.Text)
        If IsNumeric(TxtScalaYImg.Text) Then tmpScalaY = CSng(TxtScalaYImg.Text)
        If IsNumeric(TxtAlfaImg.Text) Then tmpAlfa = CSng(TxtAlfaImg.Text)
        If tmpScalaX <= 0 Then tmpScalaX = 1
        If tmpScalaY <= 0 Then tmpScalaY = 1
        tmpImage = tmpImage & ";" & Format(tmpScalaX, "0.00") & ";" & Format(tmpScalaY, "0.00") & ";" & Format(tmpAlfa, "0.00") & ";" & tmpLayout

        If Tipo() = "Cubo" Then
            Cubo.Immagine = tmpImage
        Else
            Parallelepipedo.Immagine = tmpImage
        End If
        ImpostaCampitura("Immagine")

        'Riabilita i tasti di uscita
        Me.AcceptButton = Button1
        Me.CancelButton = Button2
        PanelImmagine.Visible = False
        datiModificati = True
    End Sub

    ''' <summary>
    ''' Stato dell'oggetto prima delle modifiche, per l'annullamento: la copia presa al caricamento,
    ''' oppure l'oggetto stesso se la copia manca o non si ricostruisce.
    ''' </summary>
    Private Function OggettoPrima() As IOggettoDraw
        If Not String.IsNullOrWhiteSpace(serAnte) Then
            Dim X As IOggettoDraw = OggettoFromString(serAnte)
            If X IsNot Nothing Then Return X
        End If
        Return Oggetto()
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim tipoOgg As String = Tipo()
        ' L'azione viene dal testo di Button1, impostato dal chiamante.
        Select Case Button1.Text
            Case "Registra", "Inserisci", "Aggiungi"
                ' Durante Undo/Redo si registra senza aprire un nuovo passo di annullamento.
                If Not UndoRedoInCorso Then BeginRigo("Aggiungi " & tipoOgg)
                If tipoOgg = "Cubo" Then
                    Cubi.Add(Cubo)
                    DB_AggiungiCubo(Cubo, -1, Nothing)
                Else
                    Parallelepipedi.Add(Parallelepipedo)
                    DB_AggiungiParallelepipedo(Parallelepipedo, -1, Nothing)
                End If
                If Not UndoRedoInCorso Then AddCreatedPost(Oggetto())

            Case "Modifica", "Registra Modifica"
                Dim tracciare As Boolean = Not (UndoRedoInCorso OrElse ProprietaInCorso)
                If tracciare Then
                    BeginRigo("Modifica " & tipoOgg)
                    AddModifiedAnte(OggettoPrima())
                End If
                If tipoOgg = "Cubo" Then
                    DB_ModificaCubo(Cubo, Nothing)
                Else
                    DB_ModificaParallelepipedo(Parallelepipedo, Nothing)
                End If
                If tracciare Then AddModifiedPost(Oggetto())

            Case "Elimina", "Conferma Elimina"
                If Not UndoRedoInCorso Then
                    BeginRigo("Elimina " & tipoOgg)
                    AddDeletedAnte(OggettoPrima())
                End If
                If tipoOgg = "Cubo" Then
                    Cubi.Remove(Cubo)
                    DB_EliminaCubo(IDCubo, Nothing)
                Else
                    Parallelepipedi.Remove(Parallelepipedo)
                    DB_EliminaParallelepipedo(IDParallelepipedo, Nothing)
                End If

            Case Else
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare l'assistenza", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
        End Select

        ' Azzerato prima di Close, così FormClosing non chiede conferma né rilegge dal DB.
        datiModificati = False
        Me.Close()
    End Sub

    Private Sub PicCuboP_MouseDown(sender As Object, e As MouseEventArgs) Handles PicCuboP.MouseDown
        If e.Button = MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub PicCuboP_MouseMove(sender As Object, e As MouseEventArgs) Handles PicCuboP.MouseMove
        If DC.isDragging Then
            Dim dx As Integer = e.X - DC.lastMousePos.X
            Dim dy As Integer = e.Y - DC.lastMousePos.Y
            ' Mezzo grado di rotazione per pixel di trascinamento
            DC.angRotY += dx * 0.5F
            DC.angRotX += dy * 0.5F
            DC.angRotX = (DC.angRotX + 360) Mod 360
            DC.angRotY = (DC.angRotY + 360) Mod 360
            DC.angRotZ = (DC.angRotZ + 360) Mod 360
            DC.lastMousePos = e.Location
            PicCuboP.Invalidate()
        End If
    End Sub

    Private Sub PicCuboP_MouseUp(sender As Object, e As MouseEventArgs) Handles PicCuboP.MouseUp
        If e.Button = MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    Private Sub PicCuboP_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicCuboP.MouseWheel
        Dim oldZoom As Double = DC.percZoom
        Dim vx As Double = e.X - DC.X0
        Dim vy As Double = DC.Y0 - e.Y
        If e.Delta > 0 Then
            DC.percZoom *= 1.1F ' Aumenta lo zoom del 10%
        Else
            DC.percZoom *= 0.9F ' Diminuisce lo zoom del 10%
        End If
        If DC.percZoom <= ModDraw3D.percZoomMin Then Call Beep() : DC.percZoom = ModDraw3D.percZoomMin
        If DC.percZoom > 100000 Then Call Beep() : DC.percZoom = 100000
        'riposiziona il punto Origine in modo da tenere fermo il punto sotto al Mouse
        DC.X0 = e.X - (vx * (DC.percZoom / oldZoom))
        DC.Y0 = e.Y + (vy * (DC.percZoom / oldZoom))
        PicCuboP.Invalidate()
    End Sub

    Private Sub FrmCuboP_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Sotto Mono il DialogResult di Button1 chiude la scheda (FormClosing) prima di Button1_Click:
        ' chi registra non deve sentirsi chiedere di uscire senza salvare.
        If datiModificati AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            If MsgBox("Attenzione!" & vbCrLf & "I dati inseriti non sono stati registrati" & vbCrLf & "Confermare l'uscita senza salvare?", MsgBoxStyle.Question + MsgBoxStyle.Critical + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
                Exit Sub
            Else
                ' Le modifiche sono state scritte direttamente nell'oggetto della lista: si
                ' rileggono i valori registrati. Un oggetto nuovo (ID -1) non è in lista.
                Select Case Tipo()
                    Case "Cubo"
                        If IDCubo > -1 Then
                            Dim cubo0 As Cubo = DB_LeggiCubo(IDCubo, Nothing)
                            If cubo0 IsNot Nothing Then
                                With Cubo
                                    .Posizione = cubo0.Posizione
                                    .Lato = cubo0.Lato
                                    .Alfa = cubo0.Alfa
                                    .Beta = cubo0.Beta
                                    .Gamma = cubo0.Gamma
                                    .ColoreBaseInferiore = cubo0.ColoreBaseInferiore
                                    .ColoreBaseSuperiore = cubo0.ColoreBaseSuperiore
                                    .ColoreRifObj = cubo0.ColoreRifObj
                                    .Campitura = cubo0.Campitura
                                    .Immagine = cubo0.Immagine
                                    .MostraFacceNascoste = cubo0.MostraFacceNascoste
                                End With
                            Else
                                MsgBox("Attenzione!" & vbCrLf & "Il Cubo specificato non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Database Corrupted")
                            End If
                        End If
                    Case "Parallelepipedo"
                        If IDParallelepipedo > -1 Then
                            Dim par0 As Parallelepipedo = DB_LeggiParallelepipedo(IDParallelepipedo, Nothing)
                            If par0 IsNot Nothing Then
                                With Parallelepipedo
                                    .Posizione = par0.Posizione
                                    .Lunghezza = par0.Lunghezza
                                    .Larghezza = par0.Larghezza
                                    .Altezza = par0.Altezza
                                    .Alfa = par0.Alfa
                                    .Beta = par0.Beta
                                    .Gamma = par0.Gamma
                                    .ColoreBaseInferiore = par0.ColoreBaseInferiore
                                    .ColoreBaseSuperiore = par0.ColoreBaseSuperiore
                                    .ColoreRifObj = par0.ColoreRifObj
                                    .Campitura = par0.Campitura
                                    .Immagine = par0.Immagine
                                    .MostraFacceNascoste = par0.MostraFacceNascoste
                                End With
                            Else
                                MsgBox("Attenzione!" & vbCrLf & "Il Parallelepipedo specificato non esiste nel database." & vbCrLf & "Si consiglia di chiudere e riaprire il file.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "Database Corrupted")
                            End If
                        End If
                End Select
            End If
        End If

        'memorizza posizione
        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        OggettoAttivo = Nothing
    End Sub

End Class
