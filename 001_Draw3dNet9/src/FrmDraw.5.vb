' Handles the drawing form's file commands (new, open, save as, exit), keeps the settings
' toolstrip at the top right of the drawing area, and refreshes the title bar, toolbars and panel
' layout. ModFileDB.NomeProgetto holds the shared state, and an empty string means no project is
' open. Before a new or open command replaces the current project, it saves a preview of that
' project. ImpostaMenu runs after each command so that the title and the enabled buttons match the
' new NomeProgetto. Save as copies the current project file, then reopens the connection on the
' copy and falls back to the old path if that fails.
Imports System.IO
Imports TORSALIN
Imports System.Drawing.Image
Imports System.Environment

Partial Public Class FrmDraw
    Inherits System.Windows.Forms.Form

    Private Sub PictureBox1_SizeChanged(sender As Object, e As EventArgs) Handles PictureBox1.SizeChanged

        ' Scorr is the width taken by the vertical scrollbar, and only when it is visible, so the
        ' toolstrip is not placed under it. For example, Left 0, Width 800, toolstrip 300 and
        ' scrollbar 17 give Left = 0+800-300-17-2 = 481.
        Dim Scorr As Single = 0
        If VScrollBarVert.Visible Then Scorr = VScrollBarVert.Width

        TSImpostazioni.Left = PictureBox1.Left + PictureBox1.Width - TSImpostazioni.Width - Scorr - 2 ' allinea a destra + alto la toolstrip impostazioni
        TSImpostazioni.Top = PictureBox1.Top + 1
    End Sub

    Private Sub TSnuovo_Click(sender As Object, e As EventArgs) Handles TSnuovo.Click
        ' The preview is saved only when a project is open, and before CreaNuovoProgetto replaces
        ' it.
        If ModFileDB.NomeProgetto <> "" Then SalvaPreviewProgetto(PictureBox1)

        CreaNuovoProgetto(SaveFileDialog1)
        ImpostaMenu()
    End Sub

    Private Sub TSapri_Click(sender As Object, e As EventArgs) Handles TSapri.Click

        If ModFileDB.NomeProgetto <> "" Then SalvaPreviewProgetto(PictureBox1)

        ApriFileProgetto(OpenFileDialog1)
        ImpostaMenu()

    End Sub

    Private Sub TSsalvaConNome_Click(sender As Object, e As EventArgs) Handles TSsalvaConNome.Click
        If ModFileDB.NomeProgetto <> "" Then SalvaPreviewProgetto(PictureBox1)

        ScriviComandoStorico(vbCr & "Comando:       Salva Con Nome Progetto Draw3D" & vbCr)

        SaveFileDialog1.Title = "Salva Con Nome Progetto Draw3D"
        SaveFileDialog1.InitialDirectory = DirLav
        SaveFileDialog1.FileName = ""
        ' Clearing FileName keeps the dialog from proposing a name left over from an earlier use.
        SaveFileDialog1.FilterIndex = 0

        If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
            Dim nuovoPercorso As String = SaveFileDialog1.FileName


            ' The path comparison ignores case, so "C:\A.db" and "c:\a.db" count as the same file
            ' and the command is cancelled.
            If String.Equals(ModFileDB.NomeProgetto, nuovoPercorso, StringComparison.OrdinalIgnoreCase) Then
                MsgBox("Il nome del nuovo file coincide con quello attualmente in uso." & vbCrLf &
               "Operazione annullata per sicurezza.",
               MsgBoxStyle.Exclamation, "Salva con Nome")
                ScriviComandoStorico("FileUGUALE:    Operazione annullata" & vbCr)
                ScriviComandoStorico("File corrente: " & ModFileDB.NomeProgetto & vbCr)
                Exit Sub
            End If


            ' Save as works by copying the current file on disk, so that file's path must be
            ' non-blank and must exist.
            If String.IsNullOrWhiteSpace(ModFileDB.NomeProgetto) OrElse Not File.Exists(ModFileDB.NomeProgetto) Then
                MsgBox("File corrente non valido: impossibile eseguire 'Salva con nome'.", MsgBoxStyle.Critical)
                ScriviComandoStorico("FileNONvalido: " & ModFileDB.NomeProgetto & vbCr)
                ScriviComandoStorico("File corrente: " & ModFileDB.NomeProgetto & vbCr)
                Exit Sub
            End If


            Try
                Dim vecchioPercorso As String = ModFileDB.NomeProgetto

                ' Opening the target for read/write and closing it at once tests whether another
                ' process holds it. If it fails, the command stops before File.Copy can overwrite
                ' the file.
                If File.Exists(nuovoPercorso) Then
                    Try
                        Using fs = File.Open(nuovoPercorso, FileMode.Open, FileAccess.ReadWrite)
                        End Using
                    Catch
                        MsgBox("Il file selezionato è già aperto in un altro programma." & vbCrLf &
                       "Operazione annullata.", MsgBoxStyle.Critical)
                        ScriviComandoStorico("FileGiàAperto: " & nuovoPercorso & vbCr)
                        ScriviComandoStorico("File corrente: " & ModFileDB.NomeProgetto & vbCr)
                        Exit Sub
                    End Try
                End If

                ' The third argument True lets the copy replace a file that already exists at the
                ' target path.
                File.Copy(vecchioPercorso, nuovoPercorso, True)


                ' The current connection is closed and released before NomeProgetto changes, so
                ' the next ApriConnessione call starts without it.
                If Not ModFileDB.cnn Is Nothing Then
                    If ModFileDB.cnn.State Then
                        ModFileDB.cnn.Close()
                        ModFileDB.cnn.Dispose()
                        ModFileDB.cnn = Nothing
                    End If
                End If

                ModFileDB.NomeProgetto = nuovoPercorso

                ' If the copy cannot be opened, the old path is restored and reopened. If that
                ' also fails, NomeProgetto is cleared and the form shows no project.
                If ModFileDB.ApriConnessione(ModFileDB.MsgErr) = False Then
                    MsgBox("Errore durante il salvataggio con nome:" & vbCrLf & ModFileDB.MsgErr, MsgBoxStyle.Critical)
                    ScriviComandoStorico("ErroreINsalva: " & ModFileDB.MsgErr & vbCr)

                    ModFileDB.NomeProgetto = vecchioPercorso
                    'carico vecchio progetto
                    If ModFileDB.ApriConnessione(ModFileDB.MsgErr) = False Then
                        ModFileDB.NomeProgetto = ""
                        ScriviComandoStorico("File corrente: Nessuno" & vbCr)
                        ImpostaMenu()
                    Else
                        ScriviComandoStorico("File corrente: " & ModFileDB.NomeProgetto & vbCr)
                    End If
                Else

                    ImpostaMenu()
                    ScriviComandoStorico("File corrente: " & ModFileDB.NomeProgetto & vbCr)
                End If

            Catch ex As Exception
                MsgBox("Errore durante il salvataggio con nome:" & vbCrLf & ex.Message, MsgBoxStyle.Critical)
                ScriviComandoStorico("ErroreINsalva: " & ex.Message & vbCr)
            End Try
        Else
            ' When the dialog is cancelled, the project stays unchanged and only the menu is
            ' refreshed.
            ImpostaMenu()
            ScriviComandoStorico("Nome File:     Non specificato" & vbCr)
        End If
    End Sub

    Private Sub TSesci_Click(sender As Object, e As EventArgs) Handles TSesci.Click
        ' The preview is saved before the form closes, without the non-empty NomeProgetto check
        ' the other commands use.
        SalvaPreviewProgetto(PictureBox1)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the title and toolbar state from NomeProgetto and My.Settings. Each file command
    ''' calls it after it changes the project.
    ''' </summary>
    Public Sub ImpostaMenu()


        ' Inside this method the local File hides System.IO.File. It is True when a project is
        ' open.
        Dim File As Boolean

        File = If(ModFileDB.NomeProgetto <> "", True, False)

        ' With a licence set, version 2.1.5 and project C:\p.db, the title becomes "Draw3D
        ' Versione 2.1.5 - Progetto: C:\p.db". Without a licence, "Dimostrativa" takes the place
        ' of the version.
        Text = "Draw3D Versione "
        If My.Settings.Licenza <> "" Then
            Text = Text & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & " - "
        Else
            Text = Text & "Dimostrativa - "
        End If

        If File Then
            Text = Text & "Progetto: " & ModFileDB.NomeProgetto
        Else
            Text = Text & "Progetto: Nessuno"
        End If

        'imposta impostazioni
        Try
            ' "0.00" shows two decimals, so a grid step of 5 appears as "5.00" with the current
            ' culture's separator. Any exception inside this Try silently skips every assignment
            ' after it.
            TSpassoGrid.Text = Format(My.Settings.passoGrid, "0.00")
            TSzgrid.Text = Format(My.Settings.zGrid, "0.00")
            TSpercZoom.Text = Format(DCglobale.percZoom, "0.00")

            TSluce.Checked = My.Settings.LuceAttiva
            TSassi.Checked = My.Settings.DisAssi
            TSgriglia.Checked = My.Settings.DisGrid
            TSorto.Checked = My.Settings.Ortho
            TSsnap.Checked = My.Settings.MuoviOnGrid

            ' Drawing, editing, snap, order and inquiry commands are enabled only while a project
            ' is open.
            TSoggetti.Enabled = File

            TSsalvaConNome.Enabled = File
            TSchiudi.Enabled = File

            TSdraw.Enabled = File
            TSedita.Enabled = File
            TSosnap.Enabled = File

            TSorder.Enabled = File
            TSinquiry.Enabled = File

            'vedi se forzare a vedere
            PanelFile.Visible = My.Settings.ShowBarraFile
            PanelObjDraw.Visible = My.Settings.ShowBarraObjDraw
            PanelVisualizza.Visible = My.Settings.ShowBarraVisualizza
            PanelVista.Visible = My.Settings.ShowBarraVista
            PanelCoordinate.Visible = My.Settings.ShowBarraCoordinate
            PanelDraw.Visible = My.Settings.ShowBarraComandiDraw
            PanelEdita.Visible = My.Settings.ShowBarraEdita
            PanelOsnap.Visible = My.Settings.ShowBarraOsnap
            PanelOrder.Visible = My.Settings.ShowBarraOrder
            PanelComandiStoria.Visible = My.Settings.ShowBarraElencoComandi
            PanelBarraScorrOriz.Visible = My.Settings.ShowBarraScorrOriz
            VScrollBarVert.Visible = My.Settings.ShowBarraScorrVert

            FlowLayoutPanel1.Height = My.Settings.HeightBarraSup

            If My.Settings.ShowBarraProprietà Then


                ' A saved width of 0 would leave the properties panel collapsed, so it defaults to
                ' 200 and that value is written back to the settings.
                If My.Settings.WidthBarraLat = 0 Then My.Settings.WidthBarraLat = 200


                SplitContainer1.SplitterDistance = My.Settings.WidthBarraLat
                SplitContainer1.IsSplitterFixed = False
                'allinea il tasto che nasconde la finestra a sx 
                BtnPropr.Left = SplitContainer1.SplitterDistance - BtnPropr.Width - 2
            Else
                ' A distance of 0 collapses the properties panel, and fixing the splitter stops
                ' the user from dragging it open.
                SplitContainer1.SplitterDistance = 0
                SplitContainer1.IsSplitterFixed = True
            End If

            SplitContainer2.SplitterDistance = My.Settings.HeightAreaDis
            SplitContainer2.IsSplitterFixed = False

            ' When the command history is hidden, the splitter moves to the form's height so the
            ' drawing area fills the space, and it is locked there.
            If Not My.Settings.ShowBarraElencoComandi Then
                SplitContainer2.SplitterDistance = Me.Height
                SplitContainer2.IsSplitterFixed = True
            End If

        Catch
        End Try
    End Sub


End Class
