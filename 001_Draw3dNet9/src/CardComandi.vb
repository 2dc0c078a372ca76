Imports TORSALIN

''' <summary>
''' Scheda dei comandi Sposta/Copia/Estrudi (ModDraw3D.CardCmd), ospitata sull'overlay del disegno.
''' lblCmd porta il nome del comando e serve da barra per trascinare la scheda (posizione salvata in
''' CardCmdLeft/CardCmdTop). Il vettore di spostamento si indica in tre modi:
'''   Tab 0  spostamento relativo TxtDx/TxtDy/TxtDz;
'''   Tab 1  Punto Base TxtX1/TxtY1/TxtZ1 e Secondo Punto TxtX2/TxtY2/TxtZ2, scritti o presi col mouse
'''          (SetPointCardCmd "1" = si attende il Punto Base, "2" = il Secondo Punto, "3" = punti completi);
'''   Tab 2  distanza TxtDS lungo la direzione di angolo TxtAng sul piano XY (0° = asse X).
''' ApplicaComando esegue il comando sugli oggetti selezionati con le routine della libreria.
''' </summary>
Public Class CardComandi

    Dim trascina As Boolean = False     'Indica se la scheda è in trascinamento da lblCmd
    Dim puntoPresa As Point             'Punto di lblCmd dove è iniziato il trascinamento

    ''' <summary>
    ''' Valore numerico di una casella; testo vuoto o non numerico vale 0.
    ''' </summary>
    Private Function Valore(t As TextBox) As Single
        Return If(IsNumeric(t.Text), CSng(t.Text), 0)
    End Function

    ''' <summary>
    ''' Punto Base e Secondo Punto del comando secondo il tab attivo. Durante la scelta del Secondo
    ''' Punto col mouse (SetPointCardCmd = "2") il Secondo Punto è quello che segue il cursore.
    ''' </summary>
    Private Sub LeggiPunti(ByRef P1 As Point3D, ByRef P2 As Point3D)
        Select Case TabControl1.SelectedIndex
            Case 0
                P1 = New Point3D(0, 0, 0)
                P2 = New Point3D(Valore(TxtDx), Valore(TxtDy), Valore(TxtDz))
            Case 1
                P1 = New Point3D(Valore(TxtX1), Valore(TxtY1), Valore(TxtZ1))
                If SetPointCardCmd = "2" AndAlso ComandoDisegno.Punto2 IsNot Nothing Then
                    P2 = New Point3D(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z)
                Else
                    P2 = New Point3D(Valore(TxtX2), Valore(TxtY2), Valore(TxtZ2))
                End If
            Case Else
                ' Esempio: distanza 10 e angolo 90 danno lo spostamento (0;10;0).
                Dim ds As Double = Valore(TxtDS)
                Dim ang As Double = Valore(TxtAng) * Math.PI / 180
                P1 = New Point3D(0, 0, 0)
                P2 = New Point3D(ds * Math.Cos(ang), ds * Math.Sin(ang), 0)
        End Select
    End Sub

    ''' <summary>
    ''' Esegue il comando (lblCmd: Sposta/Copia/Estrudi) sugli oggetti selezionati con il vettore
    ''' Punto Base → Secondo Punto del tab attivo (Sposta trasla, Copia aggiunge copie traslate,
    ''' Estrudi crea superfici/poliedri), in un rigo di Undo; poi chiude il comando.
    ''' </summary>
    Public Sub ApplicaComando()
        Dim P1 As Point3D = Nothing
        Dim P2 As Point3D = Nothing
        LeggiPunti(P1, P2)

        If OggettiSelezionati.Count = 0 Then
            Beep()
            RichTextBox1.Text = "Nessun Oggetto Selezionato" & vbCrLf & "Selezionare Oggetti" & vbCrLf & "<Esc>: Annulla"
            Exit Sub
        End If
        ' Un vettore nullo non sposta nulla: il comando resta in attesa.
        If P1.X = P2.X AndAlso P1.Y = P2.Y AndAlso P1.Z = P2.Z Then
            Beep()
            RichTextBox1.Text = "Spostamento nullo" & vbCrLf & "<Esc>: Annulla"
            Exit Sub
        End If

        SetPointCardCmd = ""
        ScriviComandoStorico(Space(15) & "Primo Punto:   " & Format(P1.X, "0.00") & ";" & Format(P1.Y, "0.00") & ";" & Format(P1.Z, "0.00") & vbCr)
        ScriviComandoStorico(Space(15) & "Secondo Punto: " & Format(P2.X, "0.00") & ";" & Format(P2.Y, "0.00") & ";" & Format(P2.Z, "0.00") & vbCr)

        ComandoDisegno.Punto1 = P1
        ComandoDisegno.Punto2 = P2
        ComandoDisegno.Descr = lblCmd.Text & "2Fase"
        clickSin = 0

        Dim dx As Single = CSng(P2.X - P1.X)
        Dim dy As Single = CSng(P2.Y - P1.Y)
        Dim dz As Single = CSng(P2.Z - P1.Z)
        Try
            Cursor.Current = Cursors.WaitCursor
            Select Case lblCmd.Text
                Case "Sposta"
                    ' VerticiSelezionati è vuoto (ScriviComando): Stira trasla gli oggetti interi
                    BeginRigo("Sposta")
                    StiraOggettiSelezionati_Core(OggettiSelezionati, dx, dy, dz, True)
                Case "Copia"
                    CopiaOggettiSelezionatiCore(OggettiSelezionati, dx, dy, dz, True, "Copia")
                Case "Estrudi"
                    ' Le routine Estrudi* registrano nel rigo aperto qui; la sorgente resta salvo SourceEstrude
                    BeginRigo("Estrudi")
                    For Each o In OggettiSelezionati.ToList()
                        If TypeOf o Is Linea Then
                            EstrudiLineaInSuperficie(CType(o, Linea), dx, dy, dz, ComandoDisegno.SourceEstrude)
                        ElseIf TypeOf o Is Polilinea Then
                            EstrudiPoliLineaInPoliedro(CType(o, Polilinea), dx, dy, dz, ComandoDisegno.SourceEstrude)
                        ElseIf TypeOf o Is Superficie Then
                            EstrudiSuperficieInPoliedro(CType(o, Superficie), dx, dy, dz, ComandoDisegno.SourceEstrude)
                        ElseIf TypeOf o Is Curva Then
                            EstrudiCurvaInPoliedro(CType(o, Curva), dx, dy, dz, ComandoDisegno.SourceEstrude)
                        ElseIf TypeOf o Is Arco Then
                            EstrudiArcoInPoliedro(CType(o, Arco), dx, dy, dz, ComandoDisegno.SourceEstrude)
                        ElseIf TypeOf o Is Cerchio Then
                            ' Cerchio orizzontale estruso in verticale: diventa un cilindro
                            Dim C As Cerchio = CType(o, Cerchio)
                            If C.Alfa = 0 AndAlso C.Beta = 0 AndAlso dx = 0 AndAlso dy = 0 Then
                                EstrudiCerchioInCilindro(C, dx, dy, dz)
                            Else
                                EstrudiCerchioInPoliedro(C, dx, dy, dz, ComandoDisegno.SourceEstrude)
                            End If
                        End If
                    Next
            End Select
        Finally
            Cursor.Current = Cursors.Default
        End Try

        ScriviComandoStorico(Space(15) & "Comando """ & lblCmd.Text & """ Completato" & vbCr)
        CancellaComando()
        refreshDraw()
    End Sub

    ''' <summary>
    ''' Ridisegna il disegno con l'anteprima degli oggetti selezionati spostati del vettore scritto
    ''' nella scheda: per il solo ridisegno il comando passa alla seconda fase ("Sposta2Fase"...),
    ''' che DisegnaScene mostra in anteprima, e poi torna com'era.
    ''' </summary>
    Public Sub MostraAnteprima()
        Dim descrPrec As String = ComandoDisegno.Descr

        ' Mentre si attende il Punto Base non c'è ancora un vettore da mostrare.
        If OggettiSelezionati.Count > 0 AndAlso SetPointCardCmd <> "1" Then
            Dim P1 As Point3D = Nothing
            Dim P2 As Point3D = Nothing
            LeggiPunti(P1, P2)
            ComandoDisegno.Punto1 = P1
            ComandoDisegno.Punto2 = P2
            ComandoDisegno.Descr = lblCmd.Text & "2Fase"
        End If

        Redraw = True
        FrmDraw.PictureBox1.Refresh()
        FrmDraw.PictureBoxOverlay.Invalidate()

        ComandoDisegno.Descr = descrPrec
    End Sub

    ''' <summary>
    ''' Riceve un punto preso col mouse o scritto nella riga di comando (flag True): con
    ''' SetPointCardCmd "1" è il Punto Base e si passa al Secondo Punto ("2"); con "2" è il Secondo
    ''' Punto e i punti sono completi ("3"), dopo di che il chiamante esegue ApplicaComando.
    ''' Con flag False annulla i punti inseriti, porta il Punto Base in (x;y;z) e lo richiede di nuovo.
    ''' </summary>
    Public Sub SetPoint(x As Single, y As Single, z As Single, flag As Boolean)
        If Not flag Then
            TxtX1.Text = "" : TxtY1.Text = "" : TxtZ1.Text = ""
            TxtX2.Text = "" : TxtY2.Text = "" : TxtZ2.Text = ""
            ComandoDisegno.Punto1 = New Point3D(x, y, z)
            ComandoDisegno.Punto2 = New Point3D(x, y, z)
            SelezPoint(1)
            Exit Sub
        End If

        Select Case SetPointCardCmd
            Case "1"
                TxtX1.Text = x.ToString("0.######")
                TxtY1.Text = y.ToString("0.######")
                TxtZ1.Text = z.ToString("0.######")
                ComandoDisegno.Punto1 = New Point3D(x, y, z)
                ComandoDisegno.Punto2 = New Point3D(x, y, z)
                ScriviComandoStorico(Space(15) & "Primo Punto:   " & Format(x, "0.00") & ";" & Format(y, "0.00") & ";" & Format(z, "0.00") & vbCr)
                SelezPoint(2)
            Case "2"
                TxtX2.Text = x.ToString("0.######")
                TxtY2.Text = y.ToString("0.######")
                TxtZ2.Text = z.ToString("0.######")
                ComandoDisegno.Punto2 = New Point3D(x, y, z)
                TxtX2.BackColor = Color.White : TxtY2.BackColor = Color.White : TxtZ2.BackColor = Color.White
                SetPointCardCmd = "3"
        End Select
    End Sub

    ''' <summary>
    ''' Avvia la scelta col mouse del punto n (1 = Punto Base, 2 = Secondo Punto) nel tab 1: le caselle
    ''' del punto atteso sono evidenziate e i clic sul disegno arrivano a SetPoint.
    ''' </summary>
    Public Sub SelezPoint(n As Integer)
        SetPointCardCmd = CStr(n)
        TabControl1.SelectedIndex = 1

        Dim col1 As Color = If(n = 1, Color.LightYellow, Color.White)
        Dim col2 As Color = If(n = 2, Color.LightYellow, Color.White)
        TxtX1.BackColor = col1 : TxtY1.BackColor = col1 : TxtZ1.BackColor = col1
        TxtX2.BackColor = col2 : TxtY2.BackColor = col2 : TxtZ2.BackColor = col2

        If n = 1 Then
            RichTextBox1.Text = "Specificare Punto Base" & vbCrLf & "<Esc>: Annulla"
            FrmDraw.LblComando.Text = "Primo Punto:"
            ScriviComandoStorico(Space(15) & "→ Specificare Punto Base <Esc>annulla" & vbCr)
        Else
            ' Il Punto Base è quello scritto nel tab 1 (anche a mano), da cui parte l'anteprima.
            ComandoDisegno.Punto1 = New Point3D(Valore(TxtX1), Valore(TxtY1), Valore(TxtZ1))
            RichTextBox1.Text = "Specificare Secondo Punto" & vbCrLf & "<Esc>: Annulla"
            FrmDraw.LblComando.Text = "Secondo Punto:"
            ScriviComandoStorico(Space(15) & "→ Specificare Secondo Punto <Esc>annulla" & vbCr)
        End If
        FrmDraw.TxtComando.Text = ""
    End Sub

    Private Sub BtnApplica_Click(sender As Object, e As EventArgs) Handles BtnApplica.Click
        ApplicaComando()
    End Sub

    Private Sub BtnAnnulla_Click(sender As Object, e As EventArgs) Handles BtnAnnulla.Click
        ' Come <Esc> dalla riga di comando
        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr)
        CancellaComando()
        refreshDraw()
    End Sub

    Private Sub BtnP1_Click(sender As Object, e As EventArgs) Handles BtnP1.Click
        SelezPoint(1)
    End Sub

    Private Sub BtnP2_Click(sender As Object, e As EventArgs) Handles BtnP2.Click
        SelezPoint(2)
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' Lasciando il tab dei punti termina la scelta dei punti col mouse.
        If TabControl1.SelectedIndex <> 1 AndAlso SetPointCardCmd <> "" Then
            SetPointCardCmd = ""
            TxtX1.BackColor = Color.White : TxtY1.BackColor = Color.White : TxtZ1.BackColor = Color.White
            TxtX2.BackColor = Color.White : TxtY2.BackColor = Color.White : TxtZ2.BackColor = Color.White
        End If
        If Me.Visible Then MostraAnteprima()
    End Sub

    Private Sub TxtValori_TextChanged(sender As Object, e As EventArgs) Handles TxtDx.TextChanged, TxtDy.TextChanged, TxtDz.TextChanged, TxtX1.TextChanged, TxtY1.TextChanged, TxtZ1.TextChanged, TxtX2.TextChanged, TxtY2.TextChanged, TxtZ2.TextChanged, TxtDS.TextChanged, TxtAng.TextChanged
        ' Anteprima dei valori scritti; non durante la scelta dei punti col mouse, che ha la sua.
        If Me.Visible AndAlso SetPointCardCmd = "" Then MostraAnteprima()
    End Sub

    Private Sub TxtValori_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtDx.KeyPress, TxtDy.KeyPress, TxtDz.KeyPress, TxtX1.KeyPress, TxtY1.KeyPress, TxtZ1.KeyPress, TxtX2.KeyPress, TxtY2.KeyPress, TxtZ2.KeyPress, TxtDS.KeyPress, TxtAng.KeyPress
        ' Il punto diventa virgola, separatore decimale con cui IsNumeric e CSng leggono i valori.
        If e.KeyChar = "." Then e.KeyChar = ","
        ' Invio esegue il comando con i valori scritti.
        If e.KeyChar = ChrW(13) Then
            e.Handled = True
            ApplicaComando()
        End If
    End Sub

    Private Sub lblCmd_MouseDown(sender As Object, e As MouseEventArgs) Handles lblCmd.MouseDown
        If e.Button = MouseButtons.Left Then
            trascina = True
            puntoPresa = e.Location
        End If
    End Sub

    Private Sub lblCmd_MouseMove(sender As Object, e As MouseEventArgs) Handles lblCmd.MouseMove
        If trascina Then
            Me.Left += e.X - puntoPresa.X
            Me.Top += e.Y - puntoPresa.Y
        End If
    End Sub

    Private Sub lblCmd_MouseUp(sender As Object, e As MouseEventArgs) Handles lblCmd.MouseUp
        If trascina Then
            trascina = False
            ' Posizione ripresa da ScriviComando all'apertura successiva
            My.Settings.CardCmdLeft = Me.Left
            My.Settings.CardCmdTop = Me.Top
            My.Settings.Save()
        End If
    End Sub

End Class
