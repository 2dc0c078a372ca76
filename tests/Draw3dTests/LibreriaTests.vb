Imports TORSALIN.ModFileDB
Imports TORSALIN.ModUndoRedo

''' <summary>
''' I lavori della libreria sul file di progetto: lettura di ritorno, esportazione DXF ed Excel,
''' annulla/ripeti, e le regole su cui poggiano.
''' </summary>
Public Class LibreriaTests

    ''' <summary>Tutti gli oggetti in memoria, scritti con la serializzazione della libreria e ordinati.</summary>
    Private Shared Function Istantanea() As List(Of String)
        Dim righe As New List(Of String)
        For Each t In tipiBase.Concat({"OggettiComposti"})
            For Each o In GetCollezioneByTipo(t)
                righe.Add(OggettoToString(o))
            Next
        Next
        righe.Sort(StringComparer.Ordinal)
        Return righe
    End Function

    ''' <summary>Un piccolo disegno aggiunto come lo aggiungono i dialoghi: lista del modulo + DB_Aggiungi.</summary>
    Private Shared Sub DisegnoDiProva()
        Dim l As New Linea With {.Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(10, 5, 0), .Colore = Color.Red}
        Linee.Add(l) : DB_AggiungiLinea(l, -1, Nothing)

        Dim pl As New Polilinea With {.Punti = New List(Of Point3D) From {New Point3D(0, 0, 1), New Point3D(4, 0, 1), New Point3D(4, 3, 2)}}
        Polilinee.Add(pl) : DB_AggiungiPolilinea(pl, -1, Nothing)

        Dim s As New Superficie With {
            .Vertici = New List(Of Point3D) From {New Point3D(0, 0, 0), New Point3D(8, 0, 0), New Point3D(8, 8, 0), New Point3D(0, 8, 0)},
            .VerticiInt = New List(Of Point3D) From {New Point3D(2, 2, 0), New Point3D(4, 2, 0), New Point3D(4, 4, 0)}}
        Superfici.Add(s) : DB_AggiungiSuperficie(s, -1, Nothing)

        Dim pd As New Poliedro With {.Descrizione = "tetra",
            .Vertici = New List(Of Point3D) From {New Point3D(0, 0, 0), New Point3D(1, 0, 0), New Point3D(0, 1, 0), New Point3D(0, 0, 1)},
            .Facce = New List(Of Integer()) From {({0, 2, 1}), ({0, 1, 3}), ({1, 2, 3}), ({0, 3, 2})}}
        Poliedri.Add(pd) : DB_AggiungiPoliedro(pd, -1, Nothing)

        Dim figlio As New Cubo With {.Posizione = New Point3D(20, 0, 0), .Lato = 2}
        Cubi.Add(figlio) : DB_AggiungiCubo(figlio, -1, Nothing)
        Dim oc As New OggettoComposto With {.Descrizione = "gruppo", .Centro = New Point3D(20, 0, 0)}
        oc.Figli.Add(figlio)
        DB_AggiungiOggettoComposto(oc, -1, Nothing)
        figlio.IdOggettoPadre = oc.ID
        DB_ModificaOggetto(figlio)
        OggettiComposti.Add(oc)
    End Sub

    <Fact>
    Public Sub IlFileDiProgettoRileggeGliStessiOggetti()
        NuovoProgetto()
        DisegnoDiProva()
        Dim prima = Istantanea()

        LeggiFile()

        IO.File.WriteAllLines("/tmp/lib4/snap.txt", Istantanea())
        Assert.Equal(prima, Istantanea())
        Assert.Equal(1, OggettiComposti.Single().Figli.Count)
        Assert.Same(Cubi.Single(), OggettiComposti.Single().Figli(0))
    End Sub

End Class
