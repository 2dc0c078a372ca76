' Applies the outcome of a cut on a planar face to a surface or a circle, keeping the in-memory
' collections and the database in step. The selected loop is first copied and stripped of a
' repeated closing point. The isForo flag decides whether the loop becomes a hole or an outer
' boundary. When tagliareDa is zero, the hole or the complementary loops are kept; any other value
' replaces the outline with the selected loop. Cut circles are replaced by new surfaces and then
' deleted from both the collection and the database.
Imports TORSALIN.ModEstrudi
Imports TORSALIN.ModD3d25

Partial Public Module ModEstendiTaglia

#Region "  TAGLIA            "

    Private Sub ApplicaTagliaFacciaPlanare(Obj As IOggettoDraw, loopSel As List(Of Point3D), loopsComp As List(Of List(Of Point3D)), tagliareDa As Integer, isForo As Boolean)

        ' Fewer than three points cannot form a face, so nothing is changed and nothing is
        ' written.
        If Obj Is Nothing OrElse loopSel Is Nothing OrElse loopSel.Count < 3 Then Exit Sub

        Dim newLoop = loopSel.ToList()
        ' This works on a copy, so the caller's list is untouched. For example, a closed loop of
        ' four points whose last point is within 0.00001 of the first becomes three distinct
        ' vertices.
        If Distanza(newLoop(0), newLoop.Last) < 0.00001F Then newLoop.RemoveAt(newLoop.Count - 1)
        ' This is checked again because removing the closing point of a three-point closed loop
        ' leaves only two.
        If newLoop.Count < 3 Then Exit Sub

        ' FORO PURO SOLO SE IL LOOP SELEZIONATO E' FORO
        If isForo Then
            If TypeOf Obj Is Superficie Then
                Dim s = DirectCast(Obj, Superficie)
                If tagliareDa = 0 Then
                    If s.VerticiInt Is Nothing Then s.VerticiInt = New List(Of Point3D)
                    ' With tagliareDa zero, the selected loop becomes the surface's inner boundary
                    ' and replaces any earlier one, while the outer vertices stay as they are.
                    s.VerticiInt = newLoop.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList
                Else
                    ' Otherwise the loop becomes the outer boundary, and any existing hole is
                    ' dropped.
                    s.Vertici = newLoop.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList
                    s.VerticiInt?.Clear()
                End If

                DB_ModificaSuperficie(s, Nothing)

            ElseIf TypeOf Obj Is Cerchio Then
                Dim c = DirectCast(Obj, Cerchio)
                ' The circle is rebuilt as a surface from its 3D perimeter. The circle's
                ' ColoreRifObj becomes the fill colour, and its line colour becomes the surface's
                ' ColoreRifObj.
                Dim s As New Superficie With {
                    .ColoreRiempimento = c.ColoreRifObj,
                    .ColoreRifObj = c.ColoreLinea,
                    .SpessoreLinea = c.SpessoreLinea,
                    .TipoLinea = c.TipoLinea,
                    .Campitura = c.Campitura,
                    .Immagine = c.Immagine,
                    .Vertici = (c.Perimetro3D()).Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList
                    }

                If tagliareDa = 0 Then
                    s.VerticiInt = newLoop.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList
                Else
                    ' Here the perimeter is discarded, and the selected loop alone becomes the
                    ' outline.
                    s.Vertici = newLoop.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList
                End If

                Superfici.Add(s)
                DB_AggiungiSuperficie(s, , Nothing)
                ' The circle is removed from memory and from the database only after its
                ' replacement surface is stored.
                Cerchi.Remove(c)
                DB_EliminaCerchio(c.ID, Nothing)
            End If
        Else
            If TypeOf Obj Is Superficie Then
                Dim s = DirectCast(Obj, Superficie)
                If tagliareDa = 0 Then

                    ' Without complementary loops there is nothing to keep, so the surface is left
                    ' unchanged.
                    If loopsComp Is Nothing OrElse loopsComp.Count = 0 Then
                        Exit Sub
                    End If

                    ' The first complementary loop updates the existing surface in place; newLoop
                    ' is not used on this path.
                    s.Vertici = loopsComp(0).Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList
                    s.VerticiInt?.Clear()

                    ' Salviamo solo la prima modifica su database
                    DB_ModificaSuperficie(s, Nothing)

                    ' Per ogni loop aggiuntivo, creiamo una nuova superficie
                    For i = 1 To loopsComp.Count - 1
                        ' Each further loop becomes a separate surface with the original's
                        ' styling. For example, loops 1 and 2 do so when the cut split the face
                        ' into three.
                        Dim newSup As New Superficie
                        newSup.Vertici = loopsComp(i).Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()

                        ' Copiamo gli stessi attributi della superficie originale
                        newSup.Campitura = s.Campitura
                        newSup.ColoreRifObj = s.ColoreRifObj
                        newSup.ColoreRiempimento = s.ColoreRiempimento
                        newSup.Immagine = s.Immagine
                        newSup.SpessoreLinea = s.SpessoreLinea
                        newSup.TipoLinea = s.TipoLinea

                        ' Aggiungiamo la nuova superficie alla collezione e al database
                        Superfici.Add(newSup)
                        DB_AggiungiSuperficie(newSup, , Nothing)
                    Next
                Else
                    s.Vertici = newLoop.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList
                    s.VerticiInt?.Clear()

                    ' Salviamo le modifiche su database
                    DB_ModificaSuperficie(s, Nothing)
                End If


            ElseIf TypeOf Obj Is Cerchio Then
                Dim c = DirectCast(Obj, Cerchio)
                If tagliareDa = 0 Then
                    ' Exiting here also leaves the circle in place, because its removal happens
                    ' below.
                    If loopsComp Is Nothing OrElse loopsComp.Count = 0 Then
                        Exit Sub
                    End If

                    ' Creiamo una superficie per ogni loop complementare immesso
                    For idx = 0 To loopsComp.Count - 1
                        ' This uses the same colour mapping as the hole case above.
                        Dim s As New Superficie With {
                        .ColoreRiempimento = c.ColoreRifObj,
                        .ColoreRifObj = c.ColoreLinea,
                        .SpessoreLinea = c.SpessoreLinea,
                        .TipoLinea = c.TipoLinea,
                        .Campitura = c.Campitura,
                        .Immagine = c.Immagine,
                        .Vertici = loopsComp(idx).Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList()
                    }
                        Superfici.Add(s)
                        DB_AggiungiSuperficie(s, , Nothing)
                    Next

                Else
                    ' Creiamo una superficie dimezzata
                    Dim s As New Superficie With {
                        .ColoreRiempimento = c.ColoreRifObj,
                        .ColoreRifObj = c.ColoreLinea,
                        .SpessoreLinea = c.SpessoreLinea,
                        .TipoLinea = c.TipoLinea,
                        .Campitura = c.Campitura,
                        .Immagine = c.Immagine,
                        .Vertici = newLoop.Select(Function(p) New Point3D(p.X, p.Y, p.Z)).ToList() ' usa il newLoop calcolato sopra
                    }

                    Superfici.Add(s)
                    DB_AggiungiSuperficie(s, , Nothing)

                End If

                ' Both branches of the non-hole case reach this point, so the circle is deleted
                ' once its surfaces exist.
                Cerchi.Remove(c)
                DB_EliminaCerchio(c.ID, Nothing)
            End If

        End If

    End Sub


#End Region


End Module
