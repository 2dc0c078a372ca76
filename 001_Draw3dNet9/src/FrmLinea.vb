Imports TORSALIN

''' <summary>
''' Scheda di una linea: Punto Iniziale, Punto Finale, tipo, colore e spessore della linea, con
''' anteprima 3D. IDLinea -1 crea una linea nuova; un altro valore modifica la linea con quell'ID in
''' Linee. Il testo di Button1 sceglie l'azione alla registrazione.
''' </summary>
Public Class FrmLinea
    Public IDLinea As Integer = -1  'Id Linea da Editare. Se -1 è un insert
    Dim Linea As New Linea          'Linea in memoria da modificare/aggiungere
    Dim datiModificati As Boolean = False   'Indica se ci sono dati modificati
    Dim DC As New DrawContext
    Dim serAnte As String = ""      'Memorizza l'oggetto prima delle modifiche per il Redo

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub FrmLinea_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If

        If IDLinea > -1 Then
            ' È l'oggetto stesso della lista Linee: le modifiche si vedono subito nel disegno.
            Linea = Linee.FirstOrDefault(Function(o) o.ID = IDLinea)
            Me.Text = Me.Text & " #" & IDLinea.ToString
            serAnte = OggettoToString(Linea) 'Memorizza l'oggetto prima delle modifiche per il Redo
        Else
            Linea = New Linea
            Me.Text = Me.Text & " #New"
            serAnte = ""
        End If

        MostraDatiLinea()

        With DC
            .Output = Nothing
            .area = PicLinea.Size
            .percZoom = 30
            .xMouse = -10
            .yMouse = -10
            .angRotX = 300
            .angRotY = 0
            .angRotZ = 30

            'Carica Griglia
            .passoGrid = My.Settings.passoGrid
            .zGrid = My.Settings.zGrid
            .xGridMin = My.Settings.xGridMin
            .yGridMin = My.Settings.yGridMin
            .xGridMax = My.Settings.xGridMax
            .yGridMax = My.Settings.yGridMax

            .DisAssi = My.Settings.DisAssi
        End With

        'Centra la Linea: il suo punto medio va al centro dell'anteprima
        Dim pMedio As New Point3D((Linea.Punto1.X + Linea.Punto2.X) / 2, (Linea.Punto1.Y + Linea.Punto2.Y) / 2, (Linea.Punto1.Z + Linea.Punto2.Z) / 2)
        Dim pCentro As Point3D = Ruota3Dglobale(pMedio, DC)
        DC.X0 = 0.5 * PicLinea.Width - pCentro.X * DC.percZoom
        DC.Y0 = 0.5 * PicLinea.Height + pCentro.Y * DC.percZoom

        ' Il riempimento dei controlli ha già segnato dati modificati: si azzera, così la sola
        ' apertura non chiede conferma all'uscita.
        datiModificati = False
        TextBox1.Select()
    End Sub

    Private Sub MostraDatiLinea()
        TextBox1.Text = Linea.Punto1.X.ToString("0.######")
        TextBox2.Text = Linea.Punto1.Y.ToString("0.######")
        TextBox3.Text = Linea.Punto1.Z.ToString("0.######")
        TextBox4.Text = Linea.Punto2.X.ToString("0.######")
        TextBox5.Text = Linea.Punto2.Y.ToString("0.######")
        TextBox6.Text = Linea.Punto2.Z.ToString("0.######")
        CBtipoLin.Text = Linea.TipoTratteggio
        Button3.BackColor = Linea.ColoreRifObj
        TextBox7.Text = Linea.Spessore.ToString("0.######")
    End Sub

    Private Sub DisegnaLineaInAnteprima()
        DisegnaGrigliaPianoZ(DC)

        ' Una linea di lunghezza nulla non ha nulla da disegnare.
        If Linea.Punto1 <> Linea.Punto2 Then
            Dim facce As New HashSet(Of Faccia3D)
            'Zoom del disegno attivo scambiato con quello dell'anteprima solo per la proiezione
            Dim Zoom As Double = DCglobale.percZoom
            DCglobale.percZoom = DC.percZoom
            ProiettaFacce(facce, Linea.GeneraFacce(-1), DC)
            DCglobale.percZoom = Zoom

            OggettoAttivo = Nothing
            ' La faccia di una linea ha due punti e si disegna come linea.
            For Each f As Faccia3D In facce
                If f.Punti2D IsNot Nothing AndAlso f.Punti2D.Length > 0 Then ModD3d25.DisegnaLinea(f, Linea.ColoreRifObj, DC, 0, 0)
            Next
            OggettoAttivo = Linea
        End If

        'Disegna assi
        Dim o As New Point3D(0, 0, 0)
        If DC.DisAssi Then
            DisegnaAssi(o, 3, DC)
        End If

        'Coordinate dei due punti e linea Origine - Punto Iniziale
        Dim p2D_o As PointF = Proietta(Ruota3Dglobale(o, DC), DC)
        Dim p2D_1 As PointF = Proietta(Ruota3Dglobale(Linea.Punto1, DC), DC)
        Dim p2D_2 As PointF = Proietta(Ruota3Dglobale(Linea.Punto2, DC), DC)
        DC.Output.DrawLine(Pens.LightGray, p2D_o, p2D_1)
        Using arial8 As New Font("Arial", 8.0)
            DC.Output.DrawString($"({Format(Linea.Punto1.X, "0.00")};{Format(Linea.Punto1.Y, "0.00")};{Format(Linea.Punto1.Z, "0.00")})", arial8, Brushes.Black, p2D_1)
            DC.Output.DrawString($"({Format(Linea.Punto2.X, "0.00")};{Format(Linea.Punto2.Y, "0.00")};{Format(Linea.Punto2.Z, "0.00")})", arial8, Brushes.Black, p2D_2)
        End Using
    End Sub

    Private Sub PicLinea_Paint(sender As Object, e As PaintEventArgs) Handles PicLinea.Paint
        DC.Output = e.Graphics 'Assegna la grafica da usare dalla PictureBox
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        e.Graphics.Clear(My.Settings.ColoreSfondo)
        DisegnaLineaInAnteprima()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress, TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress
        ' Il punto diventa virgola, separatore decimale con cui IsNumeric e CDbl leggono i valori.
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub

    ''' <summary>
    ''' Un testo non numerico (casella vuota, "-" isolato) lascia l'ultimo valore valido.
    ''' </summary>
    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        If IsNumeric(TextBox1.Text) Then
            Linea.Punto1.X = CDbl(TextBox1.Text)
            PicLinea.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles TextBox2.TextChanged
        If IsNumeric(TextBox2.Text) Then
            Linea.Punto1.Y = CDbl(TextBox2.Text)
            PicLinea.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox3_TextChanged(sender As Object, e As EventArgs) Handles TextBox3.TextChanged
        If IsNumeric(TextBox3.Text) Then
            Linea.Punto1.Z = CDbl(TextBox3.Text)
            PicLinea.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox4_TextChanged(sender As Object, e As EventArgs) Handles TextBox4.TextChanged
        If IsNumeric(TextBox4.Text) Then
            Linea.Punto2.X = CDbl(TextBox4.Text)
            PicLinea.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox5_TextChanged(sender As Object, e As EventArgs) Handles TextBox5.TextChanged
        If IsNumeric(TextBox5.Text) Then
            Linea.Punto2.Y = CDbl(TextBox5.Text)
            PicLinea.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs) Handles TextBox6.TextChanged
        If IsNumeric(TextBox6.Text) Then
            Linea.Punto2.Z = CDbl(TextBox6.Text)
            PicLinea.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub TextBox7_TextChanged(sender As Object, e As EventArgs) Handles TextBox7.TextChanged
        If IsNumeric(TextBox7.Text) Then
            Linea.Spessore = CSng(TextBox7.Text)
            PicLinea.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub CBtipoLin_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBtipoLin.SelectedIndexChanged
        Linea.TipoTratteggio = CBtipoLin.Text
        PicLinea.Invalidate()
        datiModificati = True
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.FullOpen = True
        If ColorDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Linea.ColoreRifObj = ColorDialog1.Color
            Button3.BackColor = Linea.ColoreRifObj
            PicLinea.Invalidate()
            datiModificati = True
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Select Case Button1.Text

            Case "Registra", "Inserisci", "Aggiungi"        'INSERT Nuova Linea
                If UndoRedoInCorso Then
                    Linee.Add(Linea)
                    DB_AggiungiLinea(Linea, -1, Nothing)
                Else
                    BeginRigo("Aggiungi Linea")
                    Linee.Add(Linea)
                    DB_AggiungiLinea(Linea, -1, Nothing)
                    AddCreatedPost(Linea)
                End If

            Case "Modifica", "Registra Modifica"            'UPDATE Linea
                If UndoRedoInCorso OrElse ProprietaInCorso Then
                    DB_ModificaLinea(Linea, Nothing)
                Else
                    BeginRigo("Modifica Linea")
                    ' Lo stato "prima" viene dalla copia presa al caricamento: Linea contiene già
                    ' le modifiche.
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim prima As IOggettoDraw = OggettoFromString(serAnte)
                        If prima IsNot Nothing Then
                            AddModifiedAnte(prima)
                        Else
                            AddModifiedAnte(Linea)
                        End If
                    Else
                        AddModifiedAnte(Linea)
                    End If
                    DB_ModificaLinea(Linea, Nothing)
                    AddModifiedPost(Linea)
                End If

            Case "Elimina", "Conferma Elimina"              'DELETE Linea
                If UndoRedoInCorso Then
                    Linee.Remove(Linea)
                    DB_EliminaLinea(IDLinea, Nothing)
                Else
                    BeginRigo("Elimina Linea")
                    If Not String.IsNullOrWhiteSpace(serAnte) Then
                        Dim prima As IOggettoDraw = OggettoFromString(serAnte)
                        If prima IsNot Nothing Then
                            AddDeletedAnte(prima)
                        Else
                            AddDeletedAnte(Linea)
                        End If
                    Else
                        AddDeletedAnte(Linea)
                    End If
                    Linee.Remove(Linea)
                    DB_EliminaLinea(IDLinea, Nothing)
                End If

            Case Else
                MsgBox("Comando: " & Button1.Text & " sconosciuto." & vbLf & "Contattare l'assistenza", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub

        End Select

        ' Azzerato prima di Close, così FormClosing non chiede conferma né rilegge dal DB.
        datiModificati = False
        Me.Close()

    End Sub

    Private Sub PicLinea_MouseDown(sender As Object, e As MouseEventArgs) Handles PicLinea.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DC.isDragging = True
            DC.lastMousePos = e.Location
        End If
    End Sub

    Private Sub PicLinea_MouseMove(sender As Object, e As MouseEventArgs) Handles PicLinea.MouseMove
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
            PicLinea.Invalidate()
        End If
    End Sub

    Private Sub PicLinea_MouseUp(sender As Object, e As MouseEventArgs) Handles PicLinea.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DC.isDragging = False
        End If
    End Sub

    Private Sub PicLinea_MouseWheel(sender As Object, e As MouseEventArgs) Handles PicLinea.MouseWheel
        Dim precZoom As Double = DC.percZoom
        Dim dxO As Double = e.X - DC.X0       'distanza di X0 dal punto
        Dim dyO As Double = DC.Y0 - e.Y       'distanza di Y0 dal punto

        If e.Delta > 0 Then
            DC.percZoom *= 1.1F
        Else
            DC.percZoom *= 0.9F
        End If

        'Controllo valori minimo e Massimo Zoom
        If DC.percZoom <= percZoomMin Then
            Beep()
            DC.percZoom = percZoomMin
        End If
        If DC.percZoom > 100000 Then
            Beep()
            DC.percZoom = 100000
        End If

        'Centra sul Cursore
        DC.X0 = e.X - dxO * (DC.percZoom / precZoom)
        DC.Y0 = e.Y + dyO * (DC.percZoom / precZoom)

        PicLinea.Invalidate()
    End Sub

    Private Sub FrmLinea_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Sotto Mono il DialogResult di Button1 chiude la scheda (FormClosing) prima di Button1_Click:
        ' chi registra non deve sentirsi chiedere di uscire senza salvare.
        If datiModificati AndAlso Me.DialogResult <> Windows.Forms.DialogResult.OK Then
            If MsgBox("Attenzione!" & vbCrLf &
                   "I dati inseriti non sono stati registrati" & vbCrLf &
                   "Confermare l'uscita senza salvare?", vbExclamation + vbYesNo) = vbNo Then
                e.Cancel = True
                Exit Sub
            Else
                'Ripristina i dati dal DB (le modifiche sono state scritte direttamente nella Linea)
                If IDLinea > -1 Then
                    Dim LinDB As Linea = DB_LeggiLinea(IDLinea, Nothing)
                    If LinDB IsNot Nothing Then
                        With Linea
                            .Punto1 = LinDB.Punto1
                            .Punto2 = LinDB.Punto2
                            .ColoreRifObj = LinDB.ColoreRifObj
                            .Spessore = LinDB.Spessore
                            .TipoTratteggio = LinDB.TipoTratteggio
                        End With
                    Else
                        MsgBox("Attenzione!" & vbCrLf &
                               "La Linea specificata non esiste nel database." & vbCrLf &
                               "Si consiglia di chiudere e riaprire il file.", vbCritical, "Database Corrupted")
                    End If
                End If
            End If
        End If

        My.Settings.FrmOggetti_Left = Me.Left
        My.Settings.FrmOggetti_Top = Me.Top
        My.Settings.Save()
        OggettoAttivo = Nothing
    End Sub

End Class
