' Interprets keystrokes in the command box of the drawing form as a small command line. While a
' drawing command is active, Enter or Space turns the typed text into data for the current phase
' counted by clickSin: a length, a height, a scale ratio, or an X;Y;Z point that is passed to
' MouseClickSX as if the user had clicked. With no active command, Enter or Space looks the text
' up as a keyword and calls the matching toolbar or menu handler. Escape steps back or cancels the
' running command. ComandoDisegno, clickSin, LblComando and SetPointCardCmd are shared with the
' form's other handlers, so the phase numbers set here must match what EseguiComando and the mouse
' handlers expect.
Imports System.IO
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Drawing.Imaging
Imports TORSALIN
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModFileDB
Imports TORSALIN.ModDB
Imports TORSALIN.ModUtility
Imports TORSALIN.ModEstendiTaglia
Imports TORSALIN.ModModificaObJ


Partial Public Class FrmDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for every key typed. Only Enter (char 13), Space and Escape trigger an action. Every
    ''' other key reaches the text box unchanged, except '.', which is rewritten first.
    ''' </summary>
    Private Sub TxtComando_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles TxtComando.KeyPress

        'qui se comando input non è un comando ma config oggetto
        Dim NumTxt As String = ""
        ' A typed point becomes a comma so decimals match the comma separator that IsNumeric and
        ' CSng are fed below. The later Replace calls do the same for pasted text.
        If e.KeyChar = "." Then e.KeyChar = ","
        ' A non-empty Descr means a drawing command is running, so the text is data for that
        ' command and not a new keyword.
        If ComandoDisegno.Descr <> "" Then

            ' Space confirms just like Enter, so a space cannot be typed into the box from the
            ' keyboard while a command is active.
            If e.KeyChar = Char.ConvertFromUtf32(13) Or e.KeyChar = " " Then
                ' Handled keeps the Enter or Space character out of the text box.
                e.Handled = True

                ' clickSin = 1 means the first point is fixed, so the next number is the first
                ' dimension measured from Punto1.
                If clickSin = 1 Then
                    NumTxt = TxtComando.Text.Trim
                    NumTxt = Replace(NumTxt, ".", ",")

                    Select Case ComandoDisegno.Descr
                        ' For these shapes the number is a distance along X from Punto1. For
                        ' example, Punto1 = (10,5,0) and the text "2,5" give Punto2 = (12.5,5,0).
                        Case "Disegna Cerchio", "Disegna Sfera", "Disegna Cilindro", "Disegna Piramide", "Disegna Cono", "Disegna Parallelepipedo"

                            If IsNumeric(NumTxt) Then
                                ' Zero and negative values are refused. IsNumeric has already
                                ' ensured that CSng will not throw.
                                If CSng(NumTxt) > 0 Then
                                    ' Adding the String to a number makes VB convert it
                                    ' implicitly, which relies on the comma normalisation above.
                                    ComandoDisegno.Punto2.X = ComandoDisegno.Punto1.X + NumTxt
                                    ComandoDisegno.Punto2.Y = ComandoDisegno.Punto1.Y
                                    ComandoDisegno.Punto2.Z = ComandoDisegno.Punto1.Z
                                    ' The phase is advanced before EseguiComando so the command
                                    ' step and the next keystroke both see the new phase.
                                    clickSin = 2
                                    EseguiComando(True)
                                    refreshDraw()
                                Else
                                    MsgBox("Inserisci " & LblComando.Text & " > 0.", MsgBoxStyle.Information, ComandoDisegno.Descr)
                                End If
                            Else
                                MsgBox("Inserisci " & LblComando.Text & " con formato numerico corretto.", MsgBoxStyle.Information, ComandoDisegno.Descr)
                            End If
                            ' Exiting here keeps the same text from also being parsed as an X;Y;Z
                            ' coordinate further down.
                            Exit Sub
                        ' In the second phase of scaling, the number is a ratio rather than a
                        ' distance, and clickSin is left unchanged.
                        Case "Scala2Fase"
                            If IsNumeric(NumTxt) Then
                                If CSng(NumTxt) > 0 Then
                                    ' Punto2 carries the raw ratio in X with Y and Z zeroed. For
                                    ' example, "0,5" gives Punto2 = (0.5,0,0).
                                    ComandoDisegno.Punto2.X = NumTxt
                                    ComandoDisegno.Punto2.Y = 0
                                    ComandoDisegno.Punto2.Z = 0
                                    EseguiComando(True)
                                    refreshDraw()
                                Else
                                    MsgBox("Inserisci Rapporto Scala > 0.", MsgBoxStyle.Information, ComandoDisegno.Descr)
                                End If
                            Else
                                MsgBox("Inserisci Rapporto Scala con formato numerico corretto.", MsgBoxStyle.Information, ComandoDisegno.Descr)
                            End If
                            Exit Sub
                    End Select
                End If

                ' At phase 2 the solids that have a height take a vertical value. The number is
                ' added to Punto1.Z, and X and Y are copied unchanged.
                If clickSin = 2 Then
                    Select Case ComandoDisegno.Descr
                        ' Cerchio and Sfera have no case here, so at phase 2 their text goes on to
                        ' coordinate parsing below.
                        Case "Disegna Cilindro", "Disegna Piramide", "Disegna Cono", "Disegna Parallelepipedo"
                            NumTxt = TxtComando.Text.Trim
                            NumTxt = Replace(NumTxt, ".", ",")

                            If IsNumeric(NumTxt) Then
                                If CSng(NumTxt) > 0 Then
                                    ComandoDisegno.Punto2.X = ComandoDisegno.Punto1.X
                                    ComandoDisegno.Punto2.Y = ComandoDisegno.Punto1.Y
                                    ' For example, Punto1.Z = 0 and the text "3" give Punto2 =
                                    ' (Punto1.X, Punto1.Y, 3).
                                    ComandoDisegno.Punto2.Z = ComandoDisegno.Punto1.Z + NumTxt
                                    clickSin = 3
                                    EseguiComando(True)
                                    refreshDraw()
                                Else
                                    MsgBox("Inserisci " & LblComando.Text & " > 0.", MsgBoxStyle.Information, ComandoDisegno.Descr)
                                End If
                            Else
                                MsgBox("Inserisci " & LblComando.Text & " con formato numerico corretto.", MsgBoxStyle.Information, ComandoDisegno.Descr)
                            End If
                            Exit Sub
                        ' In the second phase of mirroring, Enter or Space acts exactly like a
                        ' right click, whatever text was typed.
                        Case "Specchio2Fase"
                            MouseClickDX(DCglobale)
                            refreshDraw()
                            Exit Sub
                        ' In the second phase of properties, Enter opens the sheet of the selected
                        ' object.
                        Case "Proprietà2Fase"
                            ' When the list holds more than the first entry and that first entry
                            ' is selected, selection moves to index 1 before the sheet opens.
                            If ComboBoxOggettiSel.Items.Count > 1 Then

                                If ComboBoxOggettiSel.SelectedIndex = 0 Then
                                    ComboBoxOggettiSel.SelectedIndex = 1
                                End If
                            End If
                            ' The preview button's visibility decides whether the sheet can be
                            ' opened. Otherwise the user is sent to the side bar or told to press
                            ' Esc.
                            If btnAnteprimaOggetto.Visible Then
                                ApriSchedaOggettoSel()
                            Else
                                MsgBox("Modificare Proprietà da Barra Laterale o premere <Esc> per annullare comando.", MsgBoxStyle.Information)
                            End If
                            Exit Sub
                    End Select
                End If

                ' Only Parallelepipedo takes a third value. It is again added to Punto1.Z and
                ' moves the command to phase 4. Mirroring still confirms like a right click.
                If clickSin = 3 Then
                    Select Case ComandoDisegno.Descr
                        Case "Disegna Parallelepipedo"
                            NumTxt = TxtComando.Text.Trim
                            NumTxt = Replace(NumTxt, ".", ",")

                            If IsNumeric(NumTxt) Then
                                If CSng(NumTxt) > 0 Then
                                    ComandoDisegno.Punto2.X = ComandoDisegno.Punto1.X
                                    ComandoDisegno.Punto2.Y = ComandoDisegno.Punto1.Y
                                    ComandoDisegno.Punto2.Z = ComandoDisegno.Punto1.Z + NumTxt
                                    clickSin = 4
                                    EseguiComando(True)
                                    refreshDraw()
                                Else
                                    MsgBox("Inserisci " & LblComando.Text & " > 0.", MsgBoxStyle.Information, ComandoDisegno.Descr)
                                End If
                            Else
                                MsgBox("Inserisci " & LblComando.Text & " con formato numerico corretto.", MsgBoxStyle.Information, ComandoDisegno.Descr)
                            End If
                            Exit Sub
                        Case "Specchio2Fase"
                            MouseClickDX(DCglobale)
                            refreshDraw()
                            Exit Sub
                    End Select
                End If

                ' Invio a riga vuota, fra una selezione e l'altra, conferma come il clic destro ("<Invio>,<ClickDX>conferma").
                If TxtComando.Text.Trim = "" AndAlso clickSin = 0 Then MouseClickDX(DCglobale) : refreshDraw() : Exit Sub
                ' Start point for typed coordinates. Z defaults to the grid height from the
                ' settings, which is used when only X;Y is given.
                Dim p3 As New Point3D(0, 0, My.Settings.zGrid)
                NumTxt = TxtComando.Text.Trim
                ' Fields are split on ';' because ',' is the decimal separator. For example,
                ' "10,5;3" gives X = 10.5, Y = 3 and Z = zGrid. Fields past the third are ignored.
                Dim numTxtList() As String = NumTxt.Split(";")
                ' Fewer than two fields, such as a lone number at a phase with no matching case,
                ' ends in the format message below.
                If numTxtList.Length >= 2 Then
                    numTxtList(0) = Replace(numTxtList(0), ".", ",")
                    If IsNumeric(numTxtList(0)) Then
                        ' Each field is checked with IsNumeric before the implicit
                        ' String-to-number assignment, so the conversion cannot throw.
                        p3.X = numTxtList(0)
                    Else
                        MsgBox("Inserisci X con formato numerico corretto.", MsgBoxStyle.Information, ComandoDisegno.Descr)

                        Exit Sub
                    End If
                    numTxtList(1) = Replace(numTxtList(1), ".", ",")
                    If IsNumeric(numTxtList(1)) Then
                        p3.Y = numTxtList(1)
                    Else
                        MsgBox("Inserisci Y con formato numerico corretto.", MsgBoxStyle.Information, ComandoDisegno.Descr)

                        Exit Sub
                    End If
                    If numTxtList.Length > 2 Then
                        numTxtList(2) = Replace(numTxtList(2), ".", ",")
                        If IsNumeric(numTxtList(2)) Then
                            p3.Z = numTxtList(2)
                        Else
                            MsgBox("Inserisci Z con formato numerico corretto.", MsgBoxStyle.Information, ComandoDisegno.Descr)

                            Exit Sub
                        End If
                    End If
                    ' Feeds the parsed point into the left-click handler, so typed and clicked
                    ' points follow the same path, including the Z value.
                    MouseClickSX(p3.X, p3.Y, PictureBoxOverlay, TSpercZoom, DCglobale, p3.Z, True)
                    ' Only the overlay is invalidated here, not the full redraw used by the other
                    ' branches.
                    PictureBoxOverlay.Invalidate()

                Else
                    MsgBox("Inserisci X;Y;Z separati da ;" & vbLf & " Z(facoltativo)", MsgBoxStyle.Information, ComandoDisegno.Descr)

                End If



                ' Every Enter or Space during an active command stops here, so the keyword
                ' interpreter below is only reached when no command is running.
                Exit Sub
            End If
        End If

        'qui se comando input è un comando
        If e.KeyChar = Char.ConvertFromUtf32(13) Or e.KeyChar = " " Then
            ' From here on no drawing command is active, and the text is treated as a keyword.
            e.Handled = True

            Dim ris As String = ""

            ' Keywords are matched on the untrimmed text, and only the spellings listed in each
            ' Case are accepted. Any other text, including one with stray spaces, ends in the Beep
            ' of Case Else.
            Select Case TxtComando.Text

                'se comando input vuoto; il return è un clic dx
                Case ""
                    ' An empty line confirms, in the same way as a right click.
                    MouseClickDX(DCglobale)


                ' Help writes the echoed command and then the list of keywords to the history box,
                ' and resets the prompt.
                Case "AIUTO", "Aiuto", "aiuto", "HELP", "Help", "help", "?"
                    'Mostra descrizione e info sui comandi disponibili
                    ris = vbCr & "Comando:       " & TxtComando.Text & vbCr
                    ScriviComandoStorico(ris, Nothing)
                    ris = Space(15) & "Comandi disponibili:" & vbCr
                    ris &= Space(15) & "AIUTO, Aiuto, HELP, ?:        Mostra questo messaggio di aiuto" & vbCr
                    ris &= Space(15) & "COMANDI FILE/PROGETTO" & vbCr
                    ris &= Space(15) & "New, new, Nuovo, nuovo:       Crea un Nuovo Progetto" & vbCr
                    ris &= Space(15) & "Open, open, Apri, apri:       Apri un Progetto" & vbCr
                    ris &= Space(15) & "Save, save, Salva, salva:     Salva il Progetto" & vbCr
                    ris &= Space(15) & "Close, close, Chiudi, chiudi: Chiude il Progetto corrente" & vbCr
                    ris &= Space(15) & "Exit, exit, Esci, esci:       Esci da Draw3D" & vbCr
                    ris &= Space(15) & "COMANDI ZOOM" & vbCr
                    ris &= Space(15) & "ZoomArea, zoomarea, ZA, za:   Zoom su un'area selezionata" & vbCr
                    ris &= Space(15) & "ZoomPrec, zoomprec, ZP, zp:   Zoom precedente" & vbCr
                    ris &= Space(15) & "ZoomTutto, zoomtutto, ZT, zt: Zoom tutto" & vbCr
                    ris &= Space(15) & "COMANDI OGGETTI DRAW" & vbCr
                    ris &= Space(15) & "i, I, Insert, insert:         Inserisci Oggetto" & vbCr
                    ris &= Space(15) & "d, D, Draw, draw:             Disegna Oggetto" & vbCr
                    ris &= Space(15) & "L, l, Linea, linea:           Linea" & vbCr
                    ris &= Space(15) & "P, p, Polilinea:              Polilinea" & vbCr
                    ris &= Space(15) & "C, c, Cubo, cubo:             Cubo" & vbCr
                    ris &= Space(15) & "S, s, Sfera, sfera:           Sfera" & vbCr
                    ris &= Space(15) & "CIL, cil, Cilindro:           Cilindro" & vbCr
                    ris &= Space(15) & "PIR, pir, Piramide:           Piramide" & vbCr
                    ris &= Space(15) & "CON, con, Cono, cono:         Cono" & vbCr
                    ris &= Space(15) & "PAR, par, Parallelepipedo:    Parallelepipedo" & vbCr
                    ris &= Space(15) & "OU, ou, Poliedro:        Poliedro" & vbCr
                    ris &= Space(15) & "OC, oc, OggettoComposto:      Oggetto Composto" & vbCr
                    ScriviComandoStorico(ris, Nothing)
                    LblComando.Text = "Comando:"
                    TxtComando.Text = ""

                Case "Open", "open", "OPEN", "Apri", "apri", "APRI"
                    ' File commands reuse the toolbar click handlers with no sender, then restore
                    ' the "Comando:" prompt and clear the box.
                    TSapri_Click(Nothing, EventArgs.Empty)
                    LblComando.Text = "Comando:"
                    TxtComando.Text = ""
                    Exit Sub

                Case "New", "new", "NEW", "Nuovo", "nuovo", "NUOVO"
                    'Mostra descrizione e info
                    ris = vbCr & "Nuovo:       Crea un Nuovo Progetto" & vbCr
                    ScriviComandoStorico(ris, Nothing)
                    TSnuovo_Click(Nothing, EventArgs.Empty)
                    LblComando.Text = "Comando:"
                    TxtComando.Text = ""
                    Exit Sub

                Case "Exit", "exit", "EXIT", "Esci", "esci", "ESCI"
                    'Esce dal programma Draw3D
                    ris = vbCr & "Esci:        Chiude il Programma" & vbCr
                    ScriviComandoStorico(ris, Nothing)
                    Me.Close()
                    Exit Sub


                ' Saving needs a project name, and it goes through the save-as handler.
                Case "Save", "save", "SAVE", "Salva", "salva", "SALVA"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di salvare il progetto, devi crearlo o aprirne uno esistente.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    ris = vbCr & "Salva:       Salva il Progetto corrente" & vbCr
                    ScriviComandoStorico(ris, Nothing)
                    TSsalvaConNome_Click(Nothing, EventArgs.Empty)
                    LblComando.Text = "Comando:"
                    TxtComando.Text = ""
                    Exit Sub

                ' Closing also requires a project to be open first.
                Case "Close", "close", "CLOSE", "Chiudi", "chiudi", "CHIUDI"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di chiudere il progetto, devi crearlo o aprirne uno esistente.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If

                    ris = vbCr & "Chiudi:      Chiude il Progetto corrente" & vbCr
                    ScriviComandoStorico(ris, Nothing)
                    TSchiudi_Click(Nothing, EventArgs.Empty)
                    LblComando.Text = "Comando:"
                    TxtComando.Text = ""
                    Exit Sub

                Case "ZoomArea", "zoomarea", "ZA", "za"
                    ' Zoom area hands off to the toolbar handler and leaves the prompt and the
                    ' text as they are.
                    TSzoomArea_Click(Nothing, EventArgs.Empty)

                ' Insert only changes the label to "Inserisci:". The object keywords below test
                ' that label text, so the label also holds the mode.
                Case "i", "I", "Insert", "insert", "INSERT"
                    ris = vbCr & "Inserisci:     Specificare Tipo  di Oggetto" & vbCr
                    ris &= Space(15) & "Linea (L), Polilinea (P), Cubo (C), Sfera (S), Cilindro (CIL), Piramide (PIR)" & vbCr
                    ris &= Space(15) & "Cono (CON), Parallelepipedo (PAR), Poliedro (OU), OggettoComposto (OC)" & vbCr

                    ScriviComandoStorico(ris, Nothing)
                    LblComando.Text = "Inserisci:"
                    TxtComando.Text = ""


                ' Draw sets the label to "Disegna:". Of the object keywords below, only Linea acts
                ' when the label is anything other than "Inserisci:".
                Case "d", "D", "Draw", "draw", "DRAW"
                    ris = vbCr & "Disegna:       Specificare Tipo  di Oggetto" & vbCr
                    ris &= Space(15) & "Linea (L), Polilinea (P), Cubo (C), Sfera (S), Cilindro (CIL), Piramide (PIR)" & vbCr
                    ris &= Space(15) & "Cono (CON), Parallelepipedo (PAR), Poliedro (OU), OggettoComposto (OC)" & vbCr
                    ScriviComandoStorico(ris, Nothing)
                    LblComando.Text = "Disegna:"
                    TxtComando.Text = ""

                Case "L", "l", "Linea", "linea", "LINEA"
                    ' Every object keyword first requires a project name, and stops with a warning
                    ' otherwise.
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare una linea, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' In insert mode the menu item runs and PulisciComando resets the prompt. In
                    ' any other mode the toolbar line tool is started directly.
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Linea" & vbCr, Nothing)
                            LineaToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                        Case Else

                            TSLinea_Click(Nothing, EventArgs.Empty)
                    End Select

                ' This keyword, like the ones after it, acts only in "Inserisci:" mode. Under any
                ' other label the text is left in the box and nothing happens.
                Case "P", "p", "Polilinea", "polilinea", "POLILINEA"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare una polilinea, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Polilinea" & vbCr, Nothing)
                            PolilineaToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                    End Select

                Case "C", "c", "Cubo", "cubo", "CUBO"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare un cubo, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Cubo" & vbCr, Nothing)
                            CuboToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                    End Select

                Case "S", "s", "Sfera", "sfera", "SFERA"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare una sfera, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Sfera" & vbCr, Nothing)
                            SferaToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                    End Select

                Case "CIL", "cil", "Cilindro", "cilindro", "CILINDRO"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare un cilindro, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Cilindro" & vbCr, Nothing)
                            CilindroToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                    End Select

                Case "PIR", "pir", "Piramide", "piramide", "PIRAMIDE"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare una piramide, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Piramide" & vbCr, Nothing)
                            PiramideToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                    End Select

                Case "CON", "con", "Cono", "cono", "CONO"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare un cono, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Cono" & vbCr, Nothing)
                            ConoToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                    End Select

                Case "PAR", "par", "Parallelepipedo", "parallelepipedo", "PARALLELEPIPEDO"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare un parallelepipedo, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Parallelepipedo" & vbCr, Nothing)
                            ParallelepipedoToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                    End Select


                ' Poliedro accepts only these three spellings.
                Case "OU", "ou", "Poliedro"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare un Poliedro, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Poliedro" & vbCr, Nothing)
                            PoliedroToolStripMenuItem_Click(Nothing, EventArgs.Empty)
                            PulisciComando()
                    End Select

                Case "OC", "oc", "OggettoComposto", "oggettoComposto", "OGGETTOCOMPOSTO"
                    If NomeProgetto = "" Then

                        MessageBox.Show("Prima di creare un oggetto composto, devi aprire o creare un progetto.",
                                                            "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Select Case LblComando.Text
                        Case "Inserisci:"
                            ScriviComandoStorico("Specifica:     Oggetto Composto" & vbCr, Nothing)
                            ' Unlike the other menu handlers, this one receives Nothing for its
                            ' event arguments as well.
                            CreaOggettoComposto_Click(Nothing, Nothing)
                            PulisciComando()
                    End Select


                Case Else     'comando sconosciuto
                    ' An unknown keyword only beeps, leaving the text in the box so it can be
                    ' edited.
                    Beep()
            End Select
        End If


        ' Escape is swallowed in every state. With no active command it does nothing else.
        If e.KeyChar = Char.ConvertFromUtf32(27) Then

            'termina comando in corso
            e.Handled = True
            If ComandoDisegno.Descr <> "" Then 'comando diverso da nessuno
                'o input errato di dati o comando in corso, provoca l'uscita dal comando in corso

                'resetta il primo punto di base se nell'inpis e' stato fissato
                If SetPointCardCmd = "1" OrElse SetPointCardCmd = "2" Then
                    ' When a base point has been fixed, Escape clears it and asks for the first
                    ' point again, keeping the command alive instead of cancelling it.
                    CardCmd.SetPoint(0, 0, 0, False)

                    LblComando.Text = "Primo Punto:"

                    Exit Sub       'rimane in input comando
                ElseIf clickSin = 1 AndAlso ComandoDisegno.Descr = "Taglia2Fase" Then

                    ' In the first phase of cutting, Escape returns to phase 0 and turns off the
                    ' preview, without calling CancellaComando.
                    clickSin = 0
                    ObjPreviewAttivo = False

                Else

                    ' The cancellation message is written only at phases 0 and 1, or at phase 2 of
                    ' properties. Later phases are cancelled silently.
                    If clickSin <= 1 Or (ComandoDisegno.Descr = "Proprietà2Fase" And clickSin = 2) Then

                        ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr, Nothing)

                    End If
                    'resetta il comando in corso
                    CancellaComando()


                End If

                ' Redraws so that previews of the dropped step or command disappear.
                refreshDraw()
            End If

            ' Exiting here keeps Escape from reaching any later handling.
            Exit Sub

        End If


    End Sub

End Class
