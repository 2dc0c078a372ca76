''' <summary>Le regole della vista su cui poggia ogni disegno: rotazione, proiezione, aggancio.</summary>
Public Class VistaTests

    Private Shared Function Contesto() As DrawContext
        ' Screen origin at (400, 300), zoom 2 and no rotation, so tests can predict pixel
        ' positions by hand.
        Return New DrawContext With {.X0 = 400, .Y0 = 300, .percZoom = 2}
    End Function

    <Fact>
    Public Sub ProiettaPortaIlPuntoSulloSchermoConYInvertita()
        ' With these settings the expected values are 400 + 10·2 = 420 and 300 − 5·2 = 290: world
        ' Y grows upward while screen Y grows downward, and Z leaves the result unchanged here.
        Dim p = Proietta(New Point3D(10, 5, 7), Contesto())
        Assert.Equal(420.0F, p.X)
        Assert.Equal(290.0F, p.Y)
    End Sub

    <Fact>
    Public Sub LaRotazioneDiVistaGiraAttornoAZ()
        Dim dc = Contesto()
        dc.angRotZ = 90
        Dim r = Ruota3Dglobale(New Point3D(1, 0, 0), dc)
        ' A 90° turn about Z takes (1, 0, 0) to (0, ±1, 0); Math.Abs leaves the turning direction
        ' unchecked, and six decimals absorb the rounding of cos 90°.
        Assert.Equal(0, r.X, 6)
        Assert.Equal(1, Math.Abs(r.Y), 6)
        Assert.Equal(0, r.Z, 6)
        ' Ruotare non cambia la distanza dall'origine
        dc.angRotX = 30 : dc.angRotY = 45
        Dim q = Ruota3Dglobale(New Point3D(3, 4, 12), dc)
        ' The length of (3, 4, 12) is √(9 + 16 + 144) = 13, so any combined rotation must keep it.
        Assert.Equal(13, Math.Sqrt(q.X * q.X + q.Y * q.Y + q.Z * q.Z), 6)
    End Sub

    <Fact>
    Public Sub WorldToScreenRuotaEProietta()
        Dim dc = Contesto()
        dc.angRotZ = 90
        Dim p As New Point3D(1, 2, 3)
        Dim atteso = Proietta(Ruota3Dglobale(p, dc), dc)
        ' WorldToScreen must give exactly rotation followed by projection.
        Assert.Equal(atteso, dc.WorldToScreen(p))
    End Sub

    <Fact>
    Public Sub OsnapAggancialEstremoVicinoEdIgnoraQuelloLontano()
        ' The test replaces the shared globals DCglobale and FacceVisibili; Finally restores the
        ' context and empties the face list so later tests start clean.
        Dim salvaDC = DCglobale
        Try
            DCglobale = Contesto()
            Dim a As New Point3D(0, 0, 0), b As New Point3D(10, 0, 0)
            FacceVisibili = New List(Of Faccia3D) From {New Faccia3D(a, b)}
            ModOsnap.SetOsnapEnabled(True, True, False, False)

            Dim pb = DCglobale.WorldToScreen(b)
            ' Three pixels right and two up from b's screen point is still inside the snap radius;
            ' Assert.Same requires the very instance b.
            Dim r = ModOsnap.TrovaPuntoOsnap(pb.X + 3, pb.Y - 2)
            Assert.True(r.Ok)
            Assert.Equal(ModOsnap.TipoOsnap.InizioFine, r.Tipo)
            Assert.Same(b, r.Punto3D)

            ' vicino al punto medio vince il medio
            Dim pm = DCglobale.WorldToScreen(New Point3D(5, 0, 0))
            ' At zoom 2 the midpoint lies 10 pixels from each end, so a cursor 1 pixel away picks
            ' Medio.
            r = ModOsnap.TrovaPuntoOsnap(pm.X, pm.Y + 1)
            Assert.Equal(ModOsnap.TipoOsnap.Medio, r.Tipo)
            Assert.Equal(5, r.Punto3D.X, 6)

            ' oltre il raggio di aggancio non c'è snap
            Assert.False(ModOsnap.TrovaPuntoOsnap(pb.X + 40, pb.Y + 40).Ok)
        Finally
            DCglobale = salvaDC
            FacceVisibili = New List(Of Faccia3D)
        End Try
    End Sub

    <Fact>
    Public Sub OsnapIncrocioSoloDoveDueLineeSiToccanoNelloSpazio()
        Dim salvaDC = DCglobale
        Try
            DCglobale = Contesto()
            ' Zoom 10 makes one world unit ten pixels, keeping the crossings far apart on screen.
            DCglobale.percZoom = 10
            Dim a As New Linea With {.ID = 1, .Punto1 = New Point3D(0, 0, 0), .Punto2 = New Point3D(10, 0, 0)}
            Dim b As New Linea With {.ID = 2, .Punto1 = New Point3D(4, -4, 0), .Punto2 = New Point3D(4, 8, 0)}
            ' 5 sopra la prima: dall'alto la incrocia in (7;0) solo sullo schermo
            Dim c As New Linea With {.ID = 3, .Punto1 = New Point3D(7, -4, 5), .Punto2 = New Point3D(7, 8, 5)}
            FacceVisibili = {a, b, c}.SelectMany(Function(l) l.GeneraFacce()).ToList()
            ModOsnap.SetOsnapEnabled(False, False, False, True)

            Dim p = DCglobale.WorldToScreen(New Point3D(4, 0, 0))
            Dim r = ModOsnap.TrovaPuntoOsnap(p.X + 3, p.Y - 2)
            Assert.Equal(ModOsnap.TipoOsnap.Intersezione, r.Tipo)
            ' The intersection is computed, so DoubNear compares with a tolerance.
            Assert.True(DoubNear(New Point3D(4, 0, 0), r.Punto3D))

            p = DCglobale.WorldToScreen(New Point3D(7, 0, 0))
            ' Line c runs at Z = 5, so where it crosses the first line on screen there is no point
            ' in space and nothing snaps.
            Assert.False(ModOsnap.TrovaPuntoOsnap(p.X + 3, p.Y - 2).Ok)
        Finally
            DCglobale = salvaDC
            FacceVisibili = New List(Of Faccia3D)
        End Try
    End Sub
End Class
