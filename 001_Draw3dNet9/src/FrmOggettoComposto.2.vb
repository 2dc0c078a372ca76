Imports TORSALIN

Partial Public Class FrmOggettoComposto
    Inherits System.Windows.Forms.Form

    Private Sub FrmOggettoComposto_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.KeyPreview = True
        ' The saved position is used only when Left is positive. Otherwise the designer position
        ' is kept.
        If My.Settings.FrmOggetti_Left > 0 Then
            Me.Left = My.Settings.FrmOggetti_Left
            Me.Top = My.Settings.FrmOggetti_Top
        End If
        ' region formatta il Panel della scheda Oggetto Base
        Panel4.Parent = Panel6
        Panel4.Visible = False
        Panel4.Left = 0
        Panel4.Top = Label11.Top + Label11.Height
        Panel4.Height = Panel6.Height - Panel4.Top
        ' Docking comes after the size is set, so the computed height is kept and the panel fills
        ' the space below Label11. Example: Panel6 height 500 and Label11 ending at 30 give a
        ' height of 470.
        Panel4.Dock = DockStyle.Bottom
        ' formatta il lisview Base
        ListViewTipiBase.Top = BtnSel.Top + BtnSel.Height
        ' This depends on Panel4.Height, so it must come after Panel4 is sized.
        ListViewTipiBase.Height = Panel4.Height - ListViewTipiBase.Top
        ListViewTipiBase.Dock = DockStyle.Bottom
        ' endregion

        ' formatta il Panel della scheda Immagiine
        Panel5.Parent = Panel6
        Panel5.Visible = False
        Panel5.Left = 0
        Panel5.Top = Label11.Top + Label11.Height
        Panel5.Height = Panel6.Height - Panel5.Top
        Panel5.Dock = DockStyle.Bottom

        PanelImmagine.Parent = Panel5
        PanelImmagine.Visible = False
        PanelImmagine.Left = 0
        PanelImmagine.Top = ToolStrip4.Top


        CmbTipiBase.Items.Clear()
        CmbTipiBase.Items.AddRange(tipiBase)
        ' An extra entry after the base types, so composite objects can be picked too.
        CmbTipiBase.Items.Add("OggettiComposti")

        ' An ID of -1 marks a new object that is not yet in the database.
        If IDOggettoComposto > -1 Then
            ' This is Nothing when no loaded object has this ID.
            Oggetto = ModD3d25.OggettiComposti.FirstOrDefault(Function(o As OggettoComposto) o.ID = IDOggettoComposto)
            Text = Text & " #" & IDOggettoComposto.ToString
            ' A snapshot of the object as loaded. It is empty for a new object.
            serAnte = OggettoToString(Oggetto)
        Else
            Oggetto = New OggettoComposto
            Text = Text & " #New"
            serAnte = ""
        End If

        MostraOggettoComposto()


        With DC
            .Output = Nothing
            .area = PicOggetto.Size
            .percZoom = 30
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

        ' DC is passed in, so it must be filled before this call.
        Dim c = Ruota3Dglobale(Oggetto.Centro, DC)
        ' Places the object's rotated centre in the middle of PicOggetto. The Y term is added, not
        ' subtracted, so a positive c.Y moves the origin down. Example: width 400, height 300, c =
        ' (2, 2), zoom 30 gives X0 = 200 - 60 = 140 and Y0 = 150 + 60 = 210.
        DC.X0 = 0.5 * PicOggetto.Width - c.X * DC.percZoom
        DC.Y0 = 0.5 * PicOggetto.Height + c.Y * DC.percZoom


        ' This is reset last, so the form opens unmodified whatever the loading steps set.
        datiModificati = False
        TxtDescr.Select()
    End Sub

    Private Sub FrmOggettoComposto_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Logica di chiusura check delle modifiche ai dati
        ' Sotto Mono il DialogResult OK del pulsante di registrazione chiude la scheda (FormClosing)
        ' prima del suo Click: chi registra non deve sentirsi chiedere di uscire senza salvare.
        If Me.datiModificati AndAlso DialogResult <> DialogResult.OK Then
            If MsgBox("Attenzione!" & vbNewLine &
                          "I dati inseriti non sono stati registrati" _
                          & vbNewLine & "Confermare l'uscita senza salvare?",
                      MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                'e.Cancel = True --> cancella l'evento in corso (click su <X>)
                e.Cancel = True
                ' Returning here skips saving the position and keeps OggettoAttivo set, because
                ' the form stays open.
                Exit Sub
            Else
                '------------------------------------
                'alla chiusura effettiva del Form
                '------------------------------------
                'riporto tutti i figli dell'oggetto a -1 perché dopo il REDO questi 
                'hanno riferimenti spuri perchè sono figli di un oggetfto senza ID
                'dopo aver rifatto il CHANGE viceversa aggiorno tutti gli oggetto col padre ed il nuovo id
                If IDOggettoComposto = -1 Then
                    ' solo in caso di oggetto appena creato 
                    For Each fig In Oggetto.Figli
                        ' A new object has no ID, so its children are detached rather than left
                        ' pointing at it.
                        fig.IdOggettoPadre = -1
                    Next
                Else
                    ' in tutti gli altri casi
                    Dim MapFigli = CaricaMappaFigliDaDb(IDOggettoComposto)

                    ' Parent links of every shape kind are rebuilt from the database mapping, one
                    ' collection per kind.
                    FixPadri(Linee, MapFigli("Linee"), IDOggettoComposto)
                    FixPadri(Polilinee, MapFigli("Polilinee"), IDOggettoComposto)
                    FixPadri(Superfici, MapFigli("Superfici"), IDOggettoComposto)
                    FixPadri(Cerchi, MapFigli("Cerchi"), IDOggettoComposto)
                    FixPadri(Archi, MapFigli("Archi"), IDOggettoComposto)
                    FixPadri(Cubi, MapFigli("Cubi"), IDOggettoComposto)
                    FixPadri(Sfere, MapFigli("Sfere"), IDOggettoComposto)
                    FixPadri(Cilindri, MapFigli("Cilindri"), IDOggettoComposto)
                    FixPadri(Piramidi, MapFigli("Piramidi"), IDOggettoComposto)
                    FixPadri(Parallelepipedi, MapFigli("Parallelepipedi"), IDOggettoComposto)
                    FixPadri(Coni, MapFigli("Coni"), IDOggettoComposto)
                    FixPadri(Poliedri, MapFigli("Poliedri"), IDOggettoComposto)
                    FixPadri(OggettiComposti, MapFigli("OggettiComposti"), IDOggettoComposto)

                    'verifico che l'oggeto che sto uscendo esista ancora dopo l'Undo 
                    'che puo' averlo cancellato
                    Dim ocdb = DB_LeggiOggettoComposto(IDOggettoComposto, Nothing)

                    ' An Undo may have deleted the object, so values are copied back only when it
                    ' still exists.
                    If ocdb IsNot Nothing Then
                        'rifaccio il binding delle figure  solo se esiste ancora l'oggetto altrimenti eccezione
                        With Oggetto
                            ' Only these five fields are restored from the database.
                            .Alfa = ocdb.Alfa
                            .Beta = ocdb.Beta
                            .Centro = ocdb.Centro
                            .Descrizione = ocdb.Descrizione
                            .Gamma = ocdb.Gamma
                        End With
                    Else
                        MsgBox(
                        "L'Oggetto Composto non esiste più nel DB." _
                        & vbNewLine & "Chiudere e riaprire il file." _
                        , MsgBoxStyle.Critical, "Database Corrotto")
                    End If
                End If
                '----------------------------------

            End If
        End If
        ' This runs on every close that is not cancelled, whether or not data changed.
        My.Settings.FrmOggetti_Left = Left
        My.Settings.FrmOggetti_Top = Top
        My.Settings.Save()
        ModD3d25.OggettoAttivo = Nothing
    End Sub

End Class
