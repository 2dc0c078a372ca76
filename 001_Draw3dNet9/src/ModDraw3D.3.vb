' Handles a right-click in the drawing according to the active command held in
' ComandoDisegno.Descr. A right-click either confirms the command with the current selection,
' advances it to its "2Fase" step, or falls through to the shared tail. In the tail, an active
' command is cancelled, except that during a trim it only resets the click count. With no active
' command, the previous command is restarted. The counter clickSin and the selection list
' OggettiSelezionati are shared with the other command handlers, which read them on later clicks.
Imports TORSALIN

Partial Module ModDraw3D

    ''' <summary>
    ''' Every Case that completes its work returns early; any Case left without a Return, including
    ''' "Zoom" or an empty selection, reaches the cancel/restart logic after End Select.
    ''' </summary>
    Public Sub MouseClickDX(dc As DrawContext)
        Dim Faccia As Faccia3D
        Select Case ComandoDisegno.Descr

            Case "Zoom"

            Case "Sposta", "Copia", "Estrudi"
                If OggettiSelezionati.Count > 0 Then
                    ' The command card tab picks the input mode: tab 0 uses a typed vector, tab 1
                    ' picks points, tab 2 uses a typed distance.
                    If CardCmd.TabControl1.SelectedIndex = 0 Then
                        Dim dx As Single = If(IsNumeric(CardCmd.TxtDx.Text), CSng(CardCmd.TxtDx.Text), 0)
                        Dim dy As Single = If(IsNumeric(CardCmd.TxtDy.Text), CSng(CardCmd.TxtDy.Text), 0)
                        Dim dz As Single = If(IsNumeric(CardCmd.TxtDz.Text), CSng(CardCmd.TxtDz.Text), 0)
                        ' A vector that is entirely zero, or text that is not numeric (read as 0),
                        ' does not apply the command, so execution falls through and the command
                        ' is cancelled.
                        If dx <> 0 Or dy <> 0 Or dz <> 0 Then
                            CardCmd.ApplicaComando()
                            Return
                        End If

                    ElseIf CardCmd.TabControl1.SelectedIndex = 1 Then
                        ' The point pick starts only if no point has been set yet; otherwise the
                        ' right-click cancels.
                        If SetPointCardCmd = "" Then
                            CardCmd.SelezPoint(1)
                            Return
                        End If
                    ElseIf CardCmd.TabControl1.SelectedIndex = 2 Then
                        ' A distance that is not numeric is read as 0, so only a positive distance
                        ' applies the command.
                        If CSng(If(IsNumeric(CardCmd.TxtDS.Text), CardCmd.TxtDS.Text, 0)) > 0 Then
                            CardCmd.ApplicaComando()
                            Return
                        End If
                    End If
                End If

            Case "Ruota", "Specchio", "Stira", "Scala"
                If OggettiSelezionati.Count > 0 Then
                    clickSin = 0
                    ' The "2Fase" suffix moves these commands to their base-point step, and the
                    ' points are zeroed for the clicks that follow.
                    ComandoDisegno.Descr &= "2Fase"
                    ComandoDisegno.Punto1 = New Point3D(0, 0, 0)
                    ComandoDisegno.Punto2 = New Point3D(0, 0, 0)
                    FrmDraw.LblComando.Text = "Punto Base:"
                    ScriviComandoStorico(Space(15) & "→ Specificare PuntoBase <Esc>annulla" & vbCr, Nothing)
                    Return
                End If

            Case "Estendi", "Taglia"
                If OggettiSelezionati.Count > 0 Then
                    'Faccio click Destro su uno o piu Oggetti Target e può essere: Estendi o Taglia
                    PreparaFacceTarget()
                    ComandoDisegno.Punto1 = New Point3D(0, 0, 0)
                    ComandoDisegno.Punto2 = New Point3D(0, 0, 0)
                    ' The header counts all targets but lists only some of them: with 10 targets,
                    ' items n=0 to 6 are appended, then at n=6 "...)" closes the text and the loop
                    ' exits.
                    Dim Valori As String = "<" & OggettiSelezionati.Count & "> Oggetti Target Selezionati"
                    For n = 0 To OggettiSelezionati.Count - 1
                        If n = 0 Then Valori &= " ("
                        Valori &= OggettiSelezionati(n).GetType().Name & "#" & OggettiSelezionati(n).ID
                        If n < OggettiSelezionati.Count - 1 Then Valori &= "; "
                        If n = OggettiSelezionati.Count - 1 Then Valori &= ")"
                        If n > 5 AndAlso n < OggettiSelezionati.Count - 1 Then
                            Valori &= "...)" : Exit For
                        End If
                    Next


                    '*****************************************
                    'Qui verifico se ho Facce NON Planari
                    For Each Faccia In FacceTarget
                        If ComandoDisegno.Descr = "Taglia" Then
                            ' Trimming needs planar faces within a tolerance of 0.0005. The first
                            ' face that is not planar removes its source object from the selection
                            ' and returns, leaving the command in its selection step so the user
                            ' can pick again.
                            If FacciaIsPlanare(Faccia, 0.0005) = False Then
                                ScriviComandoStorico(Space(15) & String.Format("[ATTENZIONE] Faccia NON planare: {0} # {1}", Faccia.OggettoOrigine.GetType().Name, Faccia.IdOggetto) & " → Impossibile determinare Intersezioni" & vbNewLine, Nothing)

                                OggettiSelezionati.Remove(Faccia.OggettoOrigine)
                                refreshDraw()
                                clickSin = 0
                                ScriviComandoStorico(Space(15) & "→ Selezionare altri Oggetti oppure <ClickDX>, <Esc> annulla" & vbCr, Nothing)
                                Return
                            End If
                        End If
                    Next
                    '**************************************************

                    ScriviComandoStorico(Space(15) & Valori & vbCr, Nothing)
                    If ComandoDisegno.Descr = "Estendi" Then ScriviComandoStorico(Space(15) & "→ Selezionare Oggetti da Estendere <Esc>annulla" & vbCr, Nothing)
                    If ComandoDisegno.Descr = "Taglia" Then ScriviComandoStorico(Space(15) & "→ Selezionare Oggetti da Tagliare <Esc>annulla" & vbCr, Nothing)
                    FrmDraw.LblComando.Text = "Primo Punto:"
                    clickSin = 0
                    ' The command text becomes "Estendi2Fase" or "Taglia2Fase", so later clicks
                    ' treat the selected objects as targets and select the objects to act on.
                    ComandoDisegno.Descr &= "2Fase"
                    Return
                End If

            Case "Copia Negli Appunti"
                If OggettiSelezionati.Count > 0 Then
                    EseguiComando(False)
                    Return
                End If

            Case "Disegna Poliedro", "Disegna OggettoComposto", "Cancella",
                 "Porta Avanti", "Porta Indietro", "Porta in Primo Piano", "Porta in Secondo Piano",
                "Porta a Piano 0", "Nascondi"
                If OggettiSelezionati.Count > 0 Then
                    EseguiComando(False)
                    Return
                End If

            Case "Proprietà", "Esplodi"
                If OggettiSelezionati.Count > 0 Then
                    ' The click count is raised to at least 1 before execution, presumably for the
                    ' executor to read.
                    If clickSin = 0 Then clickSin = 1
                    EseguiComando(False)
                    Return
                End If

            Case "Specchio2Fase"
                ' The mirror runs only after both axis points are picked (clickSin = 2).
                If clickSin = 2 And OggettiSelezionati.Count > 0 Then
                    EseguiComando(False)
                    Return
                End If

        End Select

        If ComandoDisegno.Descr <> "" And ComandoDisegno.Descr <> "Evidenzia" Then
            ' During the second trim step, a right-click after one click only resets the count and
            ' the preview, and keeps the command active.
            If clickSin = 1 AndAlso ComandoDisegno.Descr = "Taglia2Fase" Then
                clickSin = 0
                ObjPreviewAttivo = False
            Else
                ' The cancel message is printed only when at most one click was made.
                If clickSin <= 1 Then ScriviComandoStorico(Space(15) & "Comando Annullato" & vbCr, Nothing)
                CancellaComando()
            End If
            refreshDraw()
        Else
            'SELEZIONE OGGETTO
            If ComandoDisegnoPrec.Descr <> "" Then
                ' A previous command saved in its second step is cut back to its base name; for
                ' example, "Ruota2Fase" becomes "Ruota", so it restarts from object selection.
                If Right(ComandoDisegnoPrec.Descr, 5) = "2Fase" Then
                    Dim pos As Integer = ComandoDisegnoPrec.Descr.IndexOf("2Fase")
                    If pos > -1 Then ComandoDisegno.Descr = ComandoDisegnoPrec.Descr.Substring(0, pos)
                Else
                    ComandoDisegno.Descr = ComandoDisegnoPrec.Descr
                End If
                clickSin = 0
                ScriviComando()
            End If
        End If
    End Sub


End Module
