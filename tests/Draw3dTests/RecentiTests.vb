Imports System.Collections.Specialized
Imports System.Windows.Forms
Imports Draw3d_Net9
Imports TORSALIN

''' <summary>I progetti recenti sulla finestra Informazioni (SplashScreen1): una card per progetto, che lo apre o lo toglie.</summary>
Public Class RecentiTests

    ''' <summary>
    ''' Con UltimiFile = progetti (e Tutorial = tutorial) apre Informazioni dal menu della finestra principale,
    ''' esegue azione sulla finestra aperta e la chiude se è ancora aperta; rimette le impostazioni com'erano.
    ''' </summary>
    Private Shared Sub ConInformazioni(progetti As String(), azione As Action(Of SplashScreen1), Optional tutorial As String = "")
        Dim f = FinestraConProgetto()
        ' lo splash di avvio si chiude da sé (Timer1): solo dopo Informazioni può aprirlo modale
        Attendi(Function() Not Application.OpenForms.OfType(Of SplashScreen1)().Any())
        Dim impostazioni = Global.Draw3d_Net9.My.MySettings.Default
        Dim prima = impostazioni.UltimiFile, primaTutorial = impostazioni.Tutorial
        Try
            impostazioni.Tutorial = tutorial
            impostazioni.UltimiFile = New StringCollection()
            impostazioni.UltimiFile.AddRange(progetti)
            AlProssimoForm(Of SplashScreen1)(
                Sub(s)
                    Try
                        azione(s)
                    Finally
                        If s.Visible Then s.Close()
                    End Try
                End Sub)
            f.InfoToolStripMenuItem.PerformClick()
        Finally
            impostazioni.UltimiFile = prima
            impostazioni.Tutorial = primaTutorial
            impostazioni.Save()
        End Try
    End Sub

    Private Shared Function Card(s As SplashScreen1) As RecentFileCard()
        Return s.FlpCard.Controls.OfType(Of RecentFileCard)().ToArray()
    End Function

    <Fact>
    Public Sub DueProgettiDueCardUnTutorialUnaCardELaRimozioneLoTogliedaRecenti()
        Dim a = NuovoProgetto(), b = NuovoProgetto()
        Dim viste As String() = Nothing, dopo As Integer = -1, restano As String() = Nothing, video As String() = Nothing

        ConInformazioni({a, b},
            Sub(s)
                viste = Card(s).Select(Function(c) c.FilePath).ToArray()
                video = s.FlpCard.Controls.OfType(Of TutorialCard)().Select(Function(t) t.Title & "/" & t.Info & "/" & t.Url).ToArray()
                Card(s).First(Function(c) c.FilePath = a).ContextMenuStrip.Items(0).PerformClick()
                dopo = Card(s).Length
                restano = Global.Draw3d_Net9.My.MySettings.Default.UltimiFile.Cast(Of String).ToArray()
            End Sub,
            "Primi passi|3 min|http://127.0.0.1:9/video" & vbCrLf & "riga senza campi")   ' non YouTube: nessun download

        Assert.Equal({b, a}, viste)   ' il più recente (l'ultimo dell'elenco) per primo
        Assert.Equal({"Primi passi/3 min/http://127.0.0.1:9/video"}, video)
        Assert.Equal(1, dopo)
        Assert.Equal({b}, restano)
    End Sub

    <Fact>
    Public Sub LaCardApreIlProgettoNellaFinestraPrincipale()
        Dim percorso = NuovoProgetto()
        ModD3d25.Cubi.Add(New Cubo With {.Lato = 2})
        ModFileDB.DB_AggiungiOggetto(ModD3d25.Cubi(0))
        ModFileDB.cnn.Close()
        Dim aperta As Boolean = True

        ConInformazioni({percorso},
            Sub(s)
                ' il clic dell'utente sulla card
                GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(Card(s).Single(), {EventArgs.Empty})
                aperta = s.Visible
            End Sub)

        Assert.False(aperta)
        Assert.Equal(percorso, ModFileDB.NomeProgetto)
        Assert.Equal(1, ModD3d25.Cubi.Count)
    End Sub
End Class
