' Imports a saved project file as a new group of objects placed at a chosen base point, and
' rebuilds the parent-child links between composite objects and the drawable items they hold.
' ImportaOggettoComposto reads everything into a temporary holder and creates a fresh root
' composite named after the file. It recreates each imported composite under a unique name and
' only then, in a second pass, resolves which composite is the parent of which, falling back to
' the root. Each primitive type is then copied, shifted by the base point, added to its model
' collection, written to the database and appended to its parent's Figli list.
' AssociaFigliAComposti separately regenerates every Figli list from the IdOggettoPadre values
' already present in the model.
Imports System.IO
Imports TORSALIN.ModD3d25

Partial Public Module ModFileDB

    ''' <summary>
    ''' Positions in the file are relative to its own origin, so every absolute point is translated
    ''' by PuntoBase, while sizes, angles, colours and styles are copied unchanged. Items go into
    ''' the model collections and the database as each loop runs, with no rollback, so an exception
    ''' partway leaves everything created before it in place.
    ''' </summary>
    Public Sub ImportaOggettoComposto(ByVal NomeFile As String, ByVal PuntoBase As Point3D)

        Dim success As Boolean

        Dim tmpImport As New TmpImport
        ' LeggiOggettiDaFile fills the lists of tmpImport, and when it returns False the method
        ' throws before anything is added to the model or the database.
        success = LeggiOggettiDaFile(NomeFile, tmpImport)

        If success = False Then

            'throw exception
            Throw New ApplicationException("Impossibile leggere il file di progetto: " & NomeFile)

        End If


        'creo un nuovo oggetto composto di livello root e lo aggiungo al modello, ad esso aggancerò gli elementi di primo livello
        Dim ocRoot As New OggettoComposto() With {
            .Descrizione = CreaNomeUnicoOC(IO.Path.GetFileNameWithoutExtension(NomeFile)),
            .Centro = PuntoBase,
            .Alfa = 0,
            .Beta = 0,
            .Gamma = 0,
            .ZOrder = 0,
            .Hide = False,
            .Figli = New List(Of IOggettoDraw)
        }
        ' The root is named after the file (made unique), centred on PuntoBase with zero rotation
        ' and given no parent; it is the fallback parent for any item whose parent composite is
        ' not among those in the file.
        OggettiComposti.Add(ocRoot)


        'gli oggetti compsiti restituiti dall'import sono solo i figli diretti del compsito root
        'quindi salvo root come oggetto padre di tutti gli oggetti compsiti ripristinati

        'salvo l'oggetto in database
        DB_AggiungiOggettoComposto(ocRoot, -1, Nothing)

        'memorizzo in un dictionary i riferimenti associati all ID degli oggetti compsiti ricreati (utile per ristabilire l'eventuale relazione di parentela tra oggetti compsiti)
        Dim DictOggettiCompsiti As New Dictionary(Of Integer, OggettoComposto)

        ' First pass: create every composite without linking it. A parent may be listed after its
        ' children, so links are resolved only once all composites are in DictOggettiCompsiti.
        ' Example: a file centre of (2,3,0) with PuntoBase (10,0,5) becomes (12,3,5).
        For Each ocTmp In tmpImport.OggettiComposti1

            'creo, importo e riaggancio l'oggetto composto all'oggetto composto di livello superiore (cioè padre del compsito importato root)
            'questo mi garantisce che tutti gli oggetti compsiti ripristinati, meno root siano associati ad un padre
            'root al contrario non ha nessun riferimento su cui fare riferimento come padre

            Dim ocImportato = _
                New OggettoComposto() With{
                    .Descrizione = CreaNomeUnicoOC(ocTmp.Descrizione),
                    .Centro = PuntoBase + ocTmp.Centro,
                    .Alfa = ocTmp.Alfa,
                    .Beta = ocTmp.Beta,
                    .Gamma = ocTmp.Gamma,
                    .ZOrder = ocTmp.ZOrder,
                    .Hide = ocTmp.Hide,
                    .Figli = New List(Of IOggettoDraw)
                }
            ' The composite is inserted with IdOggettoPadre not yet set; the second pass sets it
            ' and writes it again through DB_ModificaOggettoComposto.
            OggettiComposti.Add(ocImportato)

            'salvo l'oggetto in database
            DB_AggiungiOggettoComposto(ocImportato, -1, Nothing)

            ' The key is the ID read from the file, not the new object's ID; a duplicate file ID
            ' overwrites the earlier entry, so later lookups resolve to the last composite
            ' carrying that ID.
            DictOggettiCompsiti(ocTmp.ID) = ocImportato

        Next


        'ricostruisco relazioni di parentela tra gli oggetti compsiti (ad esclusione di root, che non ha padre)
        Dim GetOC = Function(idOC As Integer) If(DictOggettiCompsiti.ContainsKey(idOC), DictOggettiCompsiti(idOC), ocRoot)

        ' GetOC maps a file-side parent ID to the recreated composite, or to ocRoot for any ID not
        ' among the imported composites, so the file's top-level items land under the root and no
        ' imported object is left without a parent.
        For Each ocTmp In tmpImport.OggettiComposti1

            ' This lookup cannot miss, because every ocTmp.ID was added in the first pass.
            Dim ocImportato As OggettoComposto = DictOggettiCompsiti.Item(ocTmp.ID)
            ' ocPadre.ID is read from an object that has already been through
            ' DB_AggiungiOggettoComposto, either here or for the root above.
            Dim ocPadre As OggettoComposto = GetOC.Invoke(ocTmp.IdOggettoPadre)

            'ridefinisco relazione figlio - padre
            ocImportato.IdOggettoPadre = ocPadre.ID

            'salvo l'oggetto in database
            DB_ModificaOggettoComposto(ocImportato, Nothing)

            'ridefinisco relazione padre - figlio (oggetto composto al tipo IOggettoDraw)

            If ocPadre.Figli.Contains(ocImportato) = False Then
                ' The Contains guard keeps a composite from being listed twice under the same
                ' parent, which can happen when two file entries share an ID and map to one
                ' object.
                ocPadre.Figli.Add(ocImportato)
            End If

        Next

        'aggancio i poliedri agli oggetti compsiti importati
        For Each polTmp As Poliedro In tmpImport.Poliedri1

            ' Polyhedra resolve their parent the same way, so one whose parent ID is not among the
            ' imported composites goes under the root.
            Dim ocPadre As OggettoComposto = GetOC.Invoke(polTmp.IdOggettoPadre)

            Dim polImportato As Poliedro
            ' Among the primitives only polyhedra carry a Descrizione, made unique through
            ' CreaNomeUnicoOU. Vertices are shifted by PuntoBase, and each face goes through
            ' ToArray, so the new polyhedron holds its own face arrays rather than those in
            ' tmpImport.
            polImportato = New Poliedro() With {
                .Descrizione = CreaNomeUnicoOU(polTmp.Descrizione),
                .Alfa = polTmp.Alfa,
                .Beta = polTmp.Beta,
                .Gamma = polTmp.Gamma,
                .ColoreRifObj = polTmp.ColoreRifObj,
                .Campitura = polTmp.Campitura,
                .Immagine = polTmp.Immagine,
                .MostraFacceNascoste = polTmp.MostraFacceNascoste,
                .ZOrder = polTmp.ZOrder,
                .Hide = polTmp.Hide,
                .IdOggettoPadre = ocPadre.ID,
                .Vertici = polTmp.Vertici.Select(Function(v) v + PuntoBase).ToList,
                .Facce = polTmp.Facce.Select(Function(f) f.ToArray).ToList
            }


            ' The polyhedron is added to the model collection before the database insert and
            ' before it is linked to its parent, the same order the other loops follow.
            Poliedri.Add(polImportato)

            'aggiungo in database
            DB_AggiungiPoliedro(polImportato, -1, Nothing)

            'imposto le relazioni di parentela tra i componenti
            If ocPadre.Figli.Contains(polImportato) = False Then
                ocPadre.Figli.Add(polImportato)
            End If

        Next

        ' AppendiFiglioAOC does the same duplicate-free append as the polyhedron loop and also
        ' creates Figli when it is Nothing; every parent returned by GetOC in this method was
        ' built with an empty list.
        Dim AppendiFiglioAOC = Sub(Figlio As IOggettoDraw, ocPadre As OggettoComposto)
                                   If ocPadre.Figli Is Nothing Then
                                       ocPadre.Figli = New List(Of IOggettoDraw)
                                   End If

                                   If ocPadre.Figli.Contains(Figlio) = False Then
                                       ocPadre.Figli.Add(Figlio)
                                   End If
                               End Sub


        'aggancio gli altri oggetti compsiti importati

        'LINEE
        For Each entTmp As Linea In tmpImport.Linee1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Both endpoints are translated, so the segment's length and direction stay the same.
            Dim newOggetto As New Linea() With {
                .Punto1 = entTmp.Punto1 + PuntoBase,
                .Punto2 = entTmp.Punto2 + PuntoBase,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Spessore = entTmp.Spessore,
                .TipoTratteggio = entTmp.TipoTratteggio,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Linee.Add(newOggetto)
            'aggiungo in database
            DB_AggiungiLinea(newOggetto, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(newOggetto, ocPadre)
        Next

        'POLILINEE
        For Each entTmp As Polilinea In tmpImport.Polilinee1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            Dim npl As New Polilinea() With {
                .ColoreRifObj = entTmp.ColoreRifObj,
                .TipoTratteggio = entTmp.TipoTratteggio,
                .Spessore = entTmp.Spessore,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            ' Polyline points are rebuilt component by component into new Point3D values; for
            ' example (1,2,0) with PuntoBase (10,0,5) becomes (11,2,5).
            For Each pt As Point3D In entTmp.Punti
                npl.Punti.Add(New Point3D(pt.X + PuntoBase.X, pt.Y + PuntoBase.Y, pt.Z + PuntoBase.Z))
            Next
            Polilinee.Add(npl)
            'aggiungo in database
            DB_AggiungiPolilinea(npl, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(npl, ocPadre)
        Next

        'CURVE
        For Each entTmp As Curva In tmpImport.Curve1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Only Ancora is translated; ExprX, ExprY, ExprZ, S0, S1, DS and Parametri are copied
            ' as they are, so the curve keeps its shape and moves with its anchor.
            Dim ncv As New Curva() With {
                .ColoreRifObj = entTmp.ColoreRifObj,
                .TipoLinea = entTmp.TipoLinea,
                .SpessoreLinea = entTmp.SpessoreLinea,
                .Ancora = entTmp.Ancora + PuntoBase,
                .ExprX = entTmp.ExprX,
                .ExprY = entTmp.ExprY,
                .ExprZ = entTmp.ExprZ,
                .S0 = entTmp.S0,
                .S1 = entTmp.S1,
                .DS = entTmp.DS,
                .TipoCurva = entTmp.TipoCurva,
                .Parametri = entTmp.Parametri,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Curve.Add(ncv)
            'aggiungo in database
            DB_AggiungiCurva(ncv, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ncv, ocPadre)
        Next

        'SUPERFICI
        For Each entTmp As Superficie In tmpImport.Superfici1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            Dim ent1 As New Superficie() With {
                .TipoLinea = entTmp.TipoLinea,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .SpessoreLinea = entTmp.SpessoreLinea,
                .Campitura = entTmp.Campitura,
                .ColoreRiempimento = entTmp.ColoreRiempimento,
                .Immagine = entTmp.Immagine,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            ' Outer Vertici and inner VerticiInt are shifted by the same offset, which keeps inner
            ' outlines aligned with the outer one.
            For Each pt As Point3D In entTmp.Vertici
                ent1.Vertici.Add(New Point3D(pt.X + PuntoBase.X, pt.Y + PuntoBase.Y, pt.Z + PuntoBase.Z))
            Next
            For Each pt As Point3D In entTmp.VerticiInt
                ent1.VerticiInt.Add(New Point3D(pt.X + PuntoBase.X, pt.Y + PuntoBase.Y, pt.Z + PuntoBase.Z))
            Next
            Superfici.Add(ent1)
            'aggiungo in database
            DB_AggiungiSuperficie(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'CERCHI
        For Each entTmp As Cerchio In tmpImport.Cerchi1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Only the centre moves; Raggio and the three angles are kept, so the circle keeps its
            ' size and orientation.
            Dim ent1 As New Cerchio() With {
                .Centro = entTmp.Centro + PuntoBase,
                .Raggio = entTmp.Raggio,
                .Alfa = entTmp.Alfa,
                .Beta = entTmp.Beta,
                .Gamma = entTmp.Gamma,
                .TipoLinea = entTmp.TipoLinea,
                .ColoreLinea = entTmp.ColoreLinea,
                .SpessoreLinea = entTmp.SpessoreLinea,
                .Campitura = entTmp.Campitura,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Immagine = entTmp.Immagine,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Cerchi.Add(ent1)
            'aggiungo in database
            DB_AggiungiCerchio(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'ARCHI
        For Each entTmp As Arco In tmpImport.Archi1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Centre, start and end points all move by the same vector, so the arc's radius and
            ' sweep are unchanged.
            Dim ent1 As New Arco() With {
                .Centro = entTmp.Centro + PuntoBase,
                .PuntoInizio = entTmp.PuntoInizio + PuntoBase,
                .PuntoFine = entTmp.PuntoFine + PuntoBase,
                .TipoLinea = entTmp.TipoLinea,
                .ColoreLinea = entTmp.ColoreLinea,
                .SpessoreLinea = entTmp.SpessoreLinea,
                .Campitura = entTmp.Campitura,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Immagine = entTmp.Immagine,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Archi.Add(ent1)
            'aggiungo in database
            DB_AggiungiArco(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'TESTI
        For Each txtTmp As Testo In tmpImport.Testi1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(txtTmp.IdOggettoPadre)
            ' If() coalesces on Nothing: when the file holds no font, Arial 8.25 pt Regular is
            ' used.
            Dim f As Font = If(txtTmp.Carattere, New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point))
            ' A new Font is built from name, SizeInPoints and style with unit Point, so the
            ' imported text never shares a Font instance with tmpImport, and a font stored in
            ' another unit is expressed in points.
            Dim txt As New Testo() With {
                .Posizione = txtTmp.Posizione + PuntoBase,
                .Carattere = New Font(f.Name, f.SizeInPoints, f.Style, GraphicsUnit.Point),
                .Alfa = txtTmp.Alfa,
                .Beta = txtTmp.Beta,
                .Gamma = txtTmp.Gamma,
                .Colore = txtTmp.Colore,
                .SfondoOpaco = txtTmp.SfondoOpaco,
                .ColoreSfondo = txtTmp.ColoreSfondo,
                .Contenuto = txtTmp.Contenuto,
                .Interlinea = txtTmp.Interlinea,
                .nCarRiga = txtTmp.nCarRiga,
                .ZOrder = txtTmp.ZOrder,
                .Hide = txtTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Testi.Add(txt)
            'aggiungo in database
            DB_AggiungiTesto(txt, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(txt, ocPadre)
        Next

        'IMMAGINI
        For Each entTmp As Immagine In tmpImport.Immagini1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' NomeFile is copied unchanged; only Posizione is translated, while size, scale, hatch
            ' angle and layout are kept.
            Dim ent1 As New Immagine() With {
                .NomeFile = entTmp.NomeFile,
                .Posizione = entTmp.Posizione + PuntoBase,
                .Alfa = entTmp.Alfa,
                .Beta = entTmp.Beta,
                .Gamma = entTmp.Gamma,
                .Larghezza = entTmp.Larghezza,
                .Altezza = entTmp.Altezza,
                .ScalaX = entTmp.ScalaX,
                .ScalaY = entTmp.ScalaY,
                .AngTrama = entTmp.AngTrama,
                .Layout = entTmp.Layout,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Immagini.Add(ent1)
            'aggiungo in database
            DB_AggiungiImmagine(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'QUOTE
        For Each entTmp As Quota In tmpImport.Quote1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Dimensions use the same default font and the same rebuild of the Font in points as
            ' texts.
            Dim f As Font = If(entTmp.Carattere, New Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point))
            Dim ent1 As New Quota() With {
                .Punto1 = entTmp.Punto1 + PuntoBase,
                .Punto2 = entTmp.Punto2 + PuntoBase,
                .TestoQuota = entTmp.TestoQuota,
                .Stile = entTmp.Stile,
                .Dimensione = entTmp.Dimensione,
                .Angolo = entTmp.Angolo,
                .Colore = entTmp.Colore,
                .Carattere = New Font(f.Name, f.SizeInPoints, f.Style, GraphicsUnit.Point),
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Quote.Add(ent1)
            'aggiungo in database
            DB_AggiungiQuota(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'CUBI
        For Each entTmp As Cubo In tmpImport.Cubi1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Only Posizione is translated; Lato and the rotation angles keep the cube's size and
            ' orientation.
            Dim ent1 As New Cubo() With {
                .Posizione = entTmp.Posizione + PuntoBase,
                .Alfa = entTmp.Alfa,
                .Beta = entTmp.Beta,
                .Gamma = entTmp.Gamma,
                .Lato = entTmp.Lato,
                .ColoreBaseInferiore = entTmp.ColoreBaseInferiore,
                .ColoreBaseSuperiore = entTmp.ColoreBaseSuperiore,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Campitura = entTmp.Campitura,
                .Immagine = entTmp.Immagine,
                .MostraFacceNascoste = entTmp.MostraFacceNascoste,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Cubi.Add(ent1)
            'aggiungo in database
            DB_AggiungiCubo(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'SFERE
        For Each entTmp As Sfera In tmpImport.Sfere1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Only the centre moves; Raggio and the drawing flags are copied unchanged.
            Dim ent1 As New Sfera() With {
                .Centro = entTmp.Centro + PuntoBase,
                .Raggio = entTmp.Raggio,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Campitura = entTmp.Campitura,
                .Immagine = entTmp.Immagine,
                .MostraFacceNascoste = entTmp.MostraFacceNascoste,
                .DisegnaLineeCostruzione = entTmp.DisegnaLineeCostruzione,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Sfere.Add(ent1)
            'aggiungo in database
            DB_AggiungiSfera(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'CILINDRI
        For Each entTmp As Cilindro In tmpImport.Cilindri1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Both axis endpoints move by the same vector, so the cylinder's length, axis
            ' direction and radius are preserved.
            Dim ent1 As New Cilindro() With {
                .Punto1 = entTmp.Punto1 + PuntoBase,
                .Punto2 = entTmp.Punto2 + PuntoBase,
                .Raggio = entTmp.Raggio,
                .ColoreBaseInferiore = entTmp.ColoreBaseInferiore,
                .ColoreBaseSuperiore = entTmp.ColoreBaseSuperiore,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Campitura = entTmp.Campitura,
                .Immagine = entTmp.Immagine,
                .DisegnaLineeCostruzione = entTmp.DisegnaLineeCostruzione,
                .MostraFacceNascoste = entTmp.MostraFacceNascoste,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Cilindri.Add(ent1)
            'aggiungo in database
            DB_AggiungiCilindro(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'PIRAMIDI
        For Each entTmp As Piramide In tmpImport.Piramidi1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Base centre and apex are shifted together, so the pyramid's height and axis
            ' direction are unchanged.
            Dim ent1 As New Piramide() With {
                .CentroBase = entTmp.CentroBase + PuntoBase,
                .Vertice = entTmp.Vertice + PuntoBase,
                .BaseLato = entTmp.BaseLato,
                .Angolo = entTmp.Angolo,
                .ColoreBase = entTmp.ColoreBase,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Campitura = entTmp.Campitura,
                .Immagine = entTmp.Immagine,
                .MostraFacceNascoste = entTmp.MostraFacceNascoste,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Piramidi.Add(ent1)
            'aggiungo in database
            DB_AggiungiPiramide(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'CONI
        For Each entTmp As Cono In tmpImport.Coni1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' As with the pyramid, base centre and apex move together while Raggio is kept.
            Dim ent1 As New Cono() With {
                .CentroBase = entTmp.CentroBase + PuntoBase,
                .Vertice = entTmp.Vertice + PuntoBase,
                .Raggio = entTmp.Raggio,
                .ColoreBase = entTmp.ColoreBase,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Campitura = entTmp.Campitura,
                .Immagine = entTmp.Immagine,
                .DisegnaLineeCostruzione = entTmp.DisegnaLineeCostruzione,
                .MostraFacceNascoste = entTmp.MostraFacceNascoste,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            Coni.Add(ent1)
            'aggiungo in database
            DB_AggiungiCono(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

        'PARALLELEPIPEDI
        For Each entTmp As Parallelepipedo In tmpImport.Parallelepipedi1

            Dim ocPadre As OggettoComposto = GetOC.Invoke(entTmp.IdOggettoPadre)
            ' Only Posizione is translated; the three dimensions and angles are copied as they
            ' are.
            Dim ent1 As New Parallelepipedo() With {
                .Posizione = entTmp.Posizione + PuntoBase,
                .Lunghezza = entTmp.Lunghezza,
                .Larghezza = entTmp.Larghezza,
                .Altezza = entTmp.Altezza,
                .Alfa = entTmp.Alfa,
                .Beta = entTmp.Beta,
                .Gamma = entTmp.Gamma,
                .ColoreBaseInferiore = entTmp.ColoreBaseInferiore,
                .ColoreBaseSuperiore = entTmp.ColoreBaseSuperiore,
                .ColoreRifObj = entTmp.ColoreRifObj,
                .Campitura = entTmp.Campitura,
                .Immagine = entTmp.Immagine,
                .MostraFacceNascoste = entTmp.MostraFacceNascoste,
                .ZOrder = entTmp.ZOrder,
                .Hide = entTmp.Hide,
                .IdOggettoPadre = ocPadre.ID
            }
            ' Parallelepipeds are the last type handled; after this loop each imported item is in
            ' its model collection, in the database and in its parent's Figli.
            Parallelepipedi.Add(ent1)
            'aggiungo in database
            DB_AggiungiParallelepipedo(ent1, -1, Nothing)
            'imposto le relazioni di parentela tra i componenti
            AppendiFiglioAOC.Invoke(ent1, ocPadre)
        Next

    End Sub

    ''' <summary>
    ''' Returns baseName, or "Oggetto Composto" when blank, adding " - Import n" from n = 2 until no
    ''' composite in OggettiComposti has that Descrizione. Example: if "Tavolo" exists the result is
    ''' "Tavolo - Import 2", and if that exists too, "Tavolo - Import 3". Because the root is added
    ''' to OggettiComposti before the imported composites are named, they cannot take the root's
    ''' name.
    ''' </summary>
    Private Function CreaNomeUnicoOC(baseName As String) As String

        Dim idx As Integer = 1

        Dim nome As String = If(String.IsNullOrWhiteSpace(baseName), "Oggetto Composto", baseName)
        ' Only OggettiComposti is searched; names of other object types are not considered.
        While OggettiComposti.Any(Function(oc) oc.Descrizione = nome)
            idx += 1
            nome = If(String.IsNullOrWhiteSpace(baseName), "Oggetto Composto", baseName) & " - Import " & idx.ToString
            ' Once idx passes 200 the loop stops and returns the last candidate, "... - Import
            ' 201", without checking it, which bounds the search.
            If idx > 200 Then
                Exit While
            End If
        End While
        Return nome

    End Function

    ''' <summary>
    ''' Rebuilds every composite's Figli from scratch from the IdOggettoPadre values, discarding
    ''' whatever the lists held before. Every collection is scanned once per composite, so the cost
    ''' grows with composites times objects.
    ''' </summary>
    Public Sub AssociaFigliAComposti()
        For Each oc In OggettiComposti
            ' Figli is created when Nothing, so the Add calls below never hit a missing list.
            If oc.Figli Is Nothing Then
                oc.Figli = New List(Of IOggettoDraw)
            Else
                oc.Figli.Clear()
            End If

            ' Popola da TUTTE le collezioni che hanno IdOggettoPadre
            For Each t In tipiBase
                ' tipiBase and GetCollezioneByTipo supply the per-type collections; Nothing
                ' entries are skipped.
                For Each o In GetCollezioneByTipo(t)
                    If o IsNot Nothing AndAlso o.IdOggettoPadre = oc.ID Then
                        oc.Figli.Add(o)
                    End If
                Next
            Next
            ' Child composites are appended after the primitives, so each Figli lists primitives
            ' first, in tipiBase order, then composites in OggettiComposti order.
            For Each child In OggettiComposti
                ' ReferenceEquals stops a composite whose IdOggettoPadre equals its own ID from
                ' becoming its own child. An object whose IdOggettoPadre matches no composite ends
                ' up in no Figli list.
                If child IsNot Nothing AndAlso child.IdOggettoPadre = oc.ID AndAlso Not ReferenceEquals(child, oc) Then
                    oc.Figli.Add(child)
                End If
            Next
        Next
    End Sub

End Module
