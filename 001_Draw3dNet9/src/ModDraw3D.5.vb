' Aborts the current drawing command: hides the command card, ends any property edit, saves the
' command as the previous one, then clears its points, the selections, previews and the prompt.
Imports TORSALIN

Partial Module ModDraw3D

    Public Sub CancellaComando()

        If SetPointCardCmd <> "" Then
            SetPointCardCmd = ""
        End If

        'nasconde la cardcommand
        CardCmd.Hide()

        ' Chiudi tuttociò che riguarda le proprietà 
        If TORSALIN.ModUndoRedo.ProprietaInCorso OrElse ComandoDisegno.Descr.StartsWith("Proprietà") Then
            TORSALIN.ModUndoRedo.EndProprieta()
        End If

        ' NaN marks the last info position as unset.
        lastPosInfo = New PointF(Single.NaN, Single.NaN)
        Redraw = True

        ' 'Evidenzia' and empty commands are not saved; points are copied into new objects so the
        ' reset below leaves the saved copy intact.
        If ComandoDisegno.Descr <> "" And ComandoDisegno.Descr <> "Evidenzia" Then
            ComandoDisegnoPrec.Descr = ComandoDisegno.Descr
            ComandoDisegnoPrec.Punto1 = New Point3D(ComandoDisegno.Punto1.X, ComandoDisegno.Punto1.Y, ComandoDisegno.Punto1.Z)
            ComandoDisegnoPrec.Punto2 = New Point3D(ComandoDisegno.Punto2.X, ComandoDisegno.Punto2.Y, ComandoDisegno.Punto2.Z)
        End If
        ' Reset only after the copy, or the previous command would get blank values.
        ComandoDisegno.Descr = ""
        ComandoDisegno.Punto1 = New Point3D(0, 0, 0)
        ComandoDisegno.Punto2 = New Point3D(0, 0, 0)
        ComandoDisegno.Punto3 = New Point3D(0, 0, 0)
        OggettiSelezionati.Clear()
        VerticiSelezionati.Clear()
        TORSALIN.ModEstendiTaglia.ObjPreview.Clear()
        TORSALIN.ModEstendiTaglia.FacceTarget.Clear()
        TORSALIN.ModIntersect.SegmentiIntersezione.Clear()
        TORSALIN.ModIntersect.SegmentiIntersezionePreview.Clear()
        TORSALIN.ModEstendiTaglia.CentroTaglio = Nothing
        PulisciComando()
        FrmDraw.PopolaComboBoxOggettiSel()
        FrmDraw.ContextMenuStripPicOverlay.Items.Clear()
    End Sub

    Public Sub PulisciComando()
        FrmDraw.LblComando.Text = "Comando:"
        FrmDraw.TxtComando.Text = ""
        ' Focus returns to the text box for the next command.
        FrmDraw.TxtComando.Select()
    End Sub


End Module
