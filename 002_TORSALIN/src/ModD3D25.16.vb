' Turns tab-separated lines of a .3d25 drawing into drawing objects, one record per line.
' InternalRead looks at the tag in the first field and fills the matching type from fields at
' fixed positions or at counted positions, converting numbers through ParseF and ParseCount. It
' advances a shared line index that the caller passes by reference, and a composite object takes
' the next N records as its children through recursion. AggiornaPMinInserimento lowers a point,
' one coordinate at a time, toward the smallest corner reached by a set of objects, including
' nested children. SvuotaOggetti empties the module's per-type collections.
Imports System.Globalization

Partial Module ModD3d25
    ' === AGGIUNTA: gestione OggettoComposto (Figli) ===

    ' ==============================
    '  LETTURA 25: parse di un oggetto dalle righe del .3d25
    '  - accetta punto come separatore decimale
    '  - ricostruisce tutte le proprietà dei comandi 25
    '  - per OggettoComposto legge i figli ricorsivamente
    ' ==============================
    Private Function InternalRead(righe As String(), ByRef i As Integer,
                                 inv As IFormatProvider) As IOggettoDraw
        ' At the end of the array this returns Nothing without moving i. Every other path moves i
        ' past at least the current line.
        If i >= righe.Length Then Return Nothing

        ' Fields are separated by tabs. Field 0 is the type tag, and the meaning of each later
        ' field depends on that tag.
        Dim r = righe(i).Split(vbTab)
        If r.Length = 0 Then
            i += 1
            Return Nothing
        End If

        ' Each Case compares the tag with the whole first field, so a tag with a different suffix
        ' or extra text falls to Case Else.
        Select Case r(0)

            ' ---- LINEA ----
            Case "Oggetto:Linea"
                ' fmt: "Oggetto:Linea" TAB P1x P1y P1z TAB P2x P2y P2z TAB TipoTratt TAB Sp TAB Colore TAB ZOrder
                If r.Length < 11 Then
                    ' A record with too few fields is dropped, but i still moves forward one line,
                    ' so a caller looping over the lines never gets stuck on a bad record.
                    i += 1
                    Return Nothing
                End If
                Dim l As New Linea()
                l.Punto1 = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                l.Punto2 = New Point3D(ParseF(r(4), inv), ParseF(r(5), inv), ParseF(r(6), inv))
                l.TipoTratteggio = r(7)
                l.Spessore = ParseF(r(8), inv)
                l.ColoreRifObj = StringToColor(r(9))
                ' ZOrder is read as a float and then converted with CInt, which rounds to the
                ' nearest integer with halves going to even: "3.7" gives 4 and "2.5" gives 2.
                l.ZOrder = CInt(ParseF(r(10), inv))
                i += 1
                Return l

            ' ---- POLILINEA ----
            Case "Oggetto:Polilinea"
                ' fmt: "Oggetto:Polilinea" TAB N TAB [x y z]xN TAB TipoTratt TAB Sp TAB Colore TAB Raccordo TAB DSsample TAB ZOrder
                If r.Length < 2 Then
                    i += 1
                    Return Nothing
                End If
                ' ParseCount returns -1 for a negative, NaN or oversized value, and the check
                ' below rejects it. Text that cannot be parsed becomes 0, which means a line with
                ' no points.
                Dim nPts = ParseCount(r(1), inv)
                ' The first two tests make sure the 3*nPts coordinates fit after the tag and the
                ' count. The third also requires TipoTratt, Spessore and Colore. Example: nPts=2
                ' needs at least 11 fields, with coordinates at 2..7 and the three properties at
                ' 8..10.
                If nPts < 0 OrElse nPts > (r.Length - 2) \ 3 OrElse r.Length < 2 + 3 * nPts + 3 Then
                    i += 1
                    Return Nothing
                End If
                ' ip is a running cursor, so every field after the points is found by its position
                ' relative to the end of the variable-length point list.
                Dim ip = 2
                Dim listPts As New List(Of Point3D)(nPts)
                For k = 1 To nPts
                    Dim px = ParseF(r(ip), inv) : ip += 1
                    Dim py = ParseF(r(ip), inv) : ip += 1
                    Dim pz = ParseF(r(ip), inv) : ip += 1
                    listPts.Add(New Point3D(px, py, pz))
                Next
                ' proprietà base
                Dim tipoTratt = r(ip) : ip += 1
                Dim spess = ParseF(r(ip), inv) : ip += 1
                Dim coleR = StringToColor(r(ip)) : ip += 1
                ' raccordo/campo tollerante a record corti
                Dim rac = If(ip < r.Length, r(ip), "") : If ip < r.Length Then ip += 1
                ' DSsample
                Dim dsVal = If(ip < r.Length, ParseF(r(ip), inv), 0.0F) : If ip < r.Length Then ip += 1
                ' ZOrder
                Dim z = If(ip < r.Length, CInt(ParseF(r(ip), inv)), 0) : ip += 0
                Dim poli As New Polilinea()
                poli.Punti = listPts
                poli.TipoTratteggio = tipoTratt
                poli.Spessore = spess
                poli.ColoreRifObj = coleR
                poli.Raccordo = rac
                poli.DSsample = dsVal
                poli.ZOrder = z
                i += 1
                Return poli

            ' ---- SUPERFICIE ----
            Case "Oggetto:Superficie"
                ' fmt: "Oggetto:Superficie" TAB NV TAB [x y z]NV TAB NVI TAB [x y z]NVI TAB TipoLinea TAB SpessoreLinea TAB ColoreRifObj TAB Campitura TAB ColoreRiempimento TAB Immagine TAB ZOrder
                If r.Length < 2 Then
                    i += 1
                    Return Nothing
                End If
                Dim ip = 1
                Dim nV = ParseCount(r(ip), inv) : ip += 1
                ' The guard makes sure all outer vertices plus the following inner count field are
                ' present. Example: nV=3 needs 12 fields, with coordinates at 2..10 and the inner
                ' count at 11.
                If nV < 0 OrElse nV > (r.Length - 2) \ 3 OrElse r.Length < 2 + 3 * nV + 1 Then
                    i += 1
                    Return Nothing
                End If
                Dim outer As New List(Of Point3D)(nV)
                For k = 1 To nV
                    Dim x = ParseF(r(ip), inv) : ip += 1
                    Dim y = ParseF(r(ip), inv) : ip += 1
                    Dim z = ParseF(r(ip), inv) : ip += 1
                    outer.Add(New Point3D(x, y, z))
                Next
                ' After this read, ip points at the first inner vertex coordinate, and the next
                ' check measures from that point.
                Dim nVi = ParseCount(r(ip), inv) : ip += 1
                ' After the inner ring, seven properties must follow: TipoLinea, SpessoreLinea,
                ' ColoreRifObj, Campitura, ColoreRiempimento, Immagine and ZOrder. Example: nV=3
                ' and nVi=0 give ip=12, so at least 19 fields are needed.
                If nVi < 0 OrElse nVi > (r.Length - ip) \ 3 OrElse r.Length < ip + 3 * nVi + 7 Then
                    i += 1
                    Return Nothing
                End If
                Dim inner As New List(Of Point3D)(nVi)
                If nVi > 0 Then
                    For k = 1 To nVi
                        Dim x = ParseF(r(ip), inv) : ip += 1
                        Dim y = ParseF(r(ip), inv) : ip += 1
                        Dim z = ParseF(r(ip), inv) : ip += 1
                        inner.Add(New Point3D(x, y, z))
                    Next
                End If
                ' prop obj
                Dim ts As New Superficie With {.Vertici = outer, .VerticiInt = inner, .TipoLinea = r(ip)} : ip += 1
                ts.SpessoreLinea = ParseF(r(ip), inv) : ip += 1
                ts.ColoreRifObj = StringToColor(r(ip)) : ip += 1
                ts.Campitura = r(ip) : ip += 1
                ts.ColoreRiempimento = StringToColor(r(ip)) : ip += 1
                ts.Immagine = r(ip) : ip += 1
                ts.ZOrder = CInt(ParseF(r(ip), inv)) : ip += 0
                i += 1
                Return ts

            ' ---- CERCHIO ----
            Case "Oggetto:Cerchio"
                ' fmt: TAB Cx Cy Cz TAB R TAB TipoLinea TAB SpessoreLinea TAB ColoreLinea TAB Alfa TAB Beta TAB Gamma TAB Campitura TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 15 Then
                    i += 1
                    Return Nothing
                End If
                Dim c As New Cerchio()
                c.Centro = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                c.Raggio = ParseF(r(4), inv)
                c.TipoLinea = r(5)
                c.SpessoreLinea = ParseF(r(6), inv)
                c.ColoreLinea = StringToColor(r(7))
                c.Alfa = ParseF(r(8), inv)
                c.Beta = ParseF(r(9), inv)
                c.Gamma = ParseF(r(10), inv)
                c.Campitura = r(11)
                c.ColoreRifObj = StringToColor(r(12))
                c.Immagine = r(13)
                c.ZOrder = CInt(ParseF(r(14), inv))
                i += 1
                Return c

            ' ---- ARCO ----
            Case "Oggetto:Arco"
                ' fmt: TAB Cx Cy Cz TAB Px Py Pz TAB Qx Qy Qz TAB TipoLinea TAB SpessoreLinea TAB ColoreLinea TAB Campitura TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 17 Then
                    i += 1
                    Return Nothing
                End If
                Dim a As New Arco()
                a.Centro = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                a.PuntoInizio = New Point3D(ParseF(r(4), inv), ParseF(r(5), inv), ParseF(r(6), inv))
                a.PuntoFine = New Point3D(ParseF(r(7), inv), ParseF(r(8), inv), ParseF(r(9), inv))
                a.TipoLinea = r(10)
                a.SpessoreLinea = ParseF(r(11), inv)
                a.ColoreLinea = StringToColor(r(12))
                a.Campitura = r(13)
                a.ColoreRifObj = StringToColor(r(14))
                a.Immagine = r(15)
                a.ZOrder = CInt(ParseF(r(16), inv))
                i += 1
                Return a

            ' ---- TESTO ----
            Case "Oggetto:Testo"
                ' fmt: TAB Px Py Pz TAB Alfa TAB Beta TAB Gamma TAB Testo TAB NomeFont TAB SizeFont TAB Style TAB Interlinea TAB nCarRiga TAB FondoOpaco TAB ColoreSfondo TAB Colore TAB ZOrder
                If r.Length < 17 Then
                    i += 1
                    Return Nothing
                End If
                ' The backslash sequences \t and \n, as two literal characters each, are turned
                ' back into a real tab and CRLF. A raw tab would split the record, and a raw line
                ' break would end the line.
                Dim sTmp = r(7) : sTmp = sTmp.Replace("\t", vbTab).Replace("\n", vbCrLf)
                Dim t As New Testo()
                t.Posizione = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                t.Alfa = ParseF(r(4), inv)
                t.Beta = ParseF(r(5), inv)
                t.Gamma = ParseF(r(6), inv)
                t.Contenuto = sTmp
                ' Field 10 holds the FontStyle flags as a number, and the size is in points. The
                ' Font constructor needs a positive size, so an empty or zero SizeFont field
                ' throws from here to the caller.
                t.Carattere = New Font(r(8), ParseF(r(9), inv), CType(CInt(ParseF(r(10), inv)), FontStyle), GraphicsUnit.Point)
                t.Interlinea = ParseF(r(11), inv)
                t.nCarRiga = CInt(ParseF(r(12), inv))
                ' Any value that rounds to a nonzero number, such as "1" or "-1", makes the
                ' background opaque. Only zero makes it transparent.
                t.SfondoOpaco = CBool(CInt(ParseF(r(13), inv)))
                t.ColoreSfondo = StringToColor(r(14))
                t.Colore = StringToColor(r(15))
                t.ZOrder = CInt(ParseF(r(16), inv))
                i += 1
                Return t

            ' ---- IMMAGINE ----
            Case "Oggetto:Immagine"
                If r.Length < 14 Then
                    i += 1
                    Return Nothing
                End If
                Dim im As New Immagine()
                im.Posizione = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                im.Alfa = ParseF(r(4), inv)
                im.Beta = ParseF(r(5), inv)
                im.Gamma = ParseF(r(6), inv)
                im.NomeFile = r(7)
                im.Larghezza = ParseF(r(8), inv)
                im.Altezza = ParseF(r(9), inv)
                im.ScalaX = ParseF(r(10), inv)
                im.ScalaY = ParseF(r(11), inv)
                im.AngTrama = ParseF(r(12), inv)
                im.ZOrder = CInt(ParseF(r(13), inv))
                i += 1
                Return im

            ' ---- CURVA (funzione del 3D25) ----
            Case "Oggetto:Curva"
                ' fmt: vars tra Ancora,S0,S1,DS sono raccolte in "Vars:"
                ' TAB "Vars:" TAB TipoLinea TAB TipoCurva TAB SpessLinea TAB ColoreRifObj TAB
                ' Ancora.X Ancora.Y Ancora.Z TAB S0 TAB S1 TAB DS TAB ExprX TAB ExprY TAB ExprZ TAB Parametri TAB ZOrder
                If r.Length < 17 Then
                    i += 1
                    Return Nothing
                End If
                Dim cf As New Curva()
                ' Field 1 holds the "Vars:" marker, which is not checked. The data starts at index
                ' 2, so the layout needs 17 fields up to ZOrder at index 16.
                cf.TipoLinea = r(2)
                cf.TipoCurva = r(3)
                cf.SpessoreLinea = ParseF(r(4), inv)
                cf.ColoreRifObj = StringToColor(r(5))
                cf.Ancora = New Point3D(ParseF(r(6), inv), ParseF(r(7), inv), ParseF(r(8), inv))
                ' ordine raccolto in Vars: S0, S1, DS
                cf.S0 = ParseF(r(9), inv)
                cf.S1 = ParseF(r(10), inv)
                cf.DS = ParseF(r(11), inv)
                cf.ExprX = r(12)
                cf.ExprY = r(13)
                cf.ExprZ = r(14)
                cf.Parametri = r(15)
                cf.ZOrder = CInt(ParseF(r(16), inv))
                i += 1
                Return cf

            ' ---- CUBO ----
            Case "Oggetto:Cubo"
                ' fmt: TAB Px Py Pz TAB Lato TAB Alfa TAB Beta TAB Gamma TAB Campitura TAB ColoreBaseInf TAB ColoreBaseSup TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 14 Then
                    i += 1
                    Return Nothing
                End If
                Dim cb As New Cubo()
                cb.Posizione = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                cb.Lato = ParseF(r(4), inv)
                cb.Alfa = ParseF(r(5), inv)
                cb.Beta = ParseF(r(6), inv)
                cb.Gamma = ParseF(r(7), inv)
                cb.Campitura = r(8)
                cb.ColoreBaseInferiore = StringToColor(r(9))
                cb.ColoreBaseSuperiore = StringToColor(r(10))
                cb.ColoreRifObj = StringToColor(r(11))
                cb.Immagine = r(12)
                cb.ZOrder = CInt(ParseF(r(13), inv))
                i += 1
                Return cb

            ' ---- SFERA ----
            Case "Oggetto:Sfera"
                ' fmt: TAB Cx Cy Cz TAB R TAB Campitura TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 9 Then
                    i += 1
                    Return Nothing
                End If
                Dim sfe As New Sfera()
                sfe.Centro = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                sfe.Raggio = ParseF(r(4), inv)
                sfe.Campitura = r(5)
                sfe.ColoreRifObj = StringToColor(r(6))
                sfe.Immagine = r(7)
                sfe.ZOrder = CInt(ParseF(r(8), inv))
                i += 1
                Return sfe

            ' ---- CILINDRO ----
            Case "Oggetto:Cilindro"
                ' fmt: TAB P1x P1y P1z TAB P2x P2y P2z TAB R TAB Campitura TAB ColoreBaseInf TAB ColoreBaseSup TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 14 Then
                    i += 1
                    Return Nothing
                End If
                Dim cil As New Cilindro()
                cil.Punto1 = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                cil.Punto2 = New Point3D(ParseF(r(4), inv), ParseF(r(5), inv), ParseF(r(6), inv))
                cil.Raggio = ParseF(r(7), inv)
                cil.Campitura = r(8)
                cil.ColoreBaseInferiore = StringToColor(r(9))
                cil.ColoreBaseSuperiore = StringToColor(r(10))
                cil.ColoreRifObj = StringToColor(r(11))
                cil.Immagine = r(12)
                cil.ZOrder = CInt(ParseF(r(13), inv))
                i += 1
                Return cil

            ' ---- CONO ----
            Case "Oggetto:Cono"
                ' fmt: TAB Vx Vy Vz TAB Cx Cy Cz TAB R TAB Campitura TAB ColoreBase TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 13 Then
                    i += 1
                    Return Nothing
                End If
                Dim con As New Cono()
                con.Vertice = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                con.CentroBase = New Point3D(ParseF(r(4), inv), ParseF(r(5), inv), ParseF(r(6), inv))
                con.Raggio = ParseF(r(7), inv)
                con.Campitura = r(8)
                con.ColoreBase = StringToColor(r(9))
                con.ColoreRifObj = StringToColor(r(10))
                con.Immagine = r(11)
                con.ZOrder = CInt(ParseF(r(12), inv))
                i += 1
                Return con

            ' ---- PARALLELEPIPEDO ----
            Case "Oggetto:Parallelepipedo"
                ' fmt: TAB Px Py Pz TAB Lung TAB Larg TAB Alt TAB Alfa TAB Beta TAB Gamma TAB Campitura TAB ColoreBaseInf TAB ColoreBaseSup TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 16 Then
                    i += 1
                    Return Nothing
                End If
                Dim par As New Parallelepipedo()
                par.Posizione = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                par.Lunghezza = ParseF(r(4), inv)
                par.Larghezza = ParseF(r(5), inv)
                par.Altezza = ParseF(r(6), inv)
                par.Alfa = ParseF(r(7), inv)
                par.Beta = ParseF(r(8), inv)
                par.Gamma = ParseF(r(9), inv)
                par.Campitura = r(10)
                par.ColoreBaseInferiore = StringToColor(r(11))
                par.ColoreBaseSuperiore = StringToColor(r(12))
                par.ColoreRifObj = StringToColor(r(13))
                par.Immagine = r(14)
                par.ZOrder = CInt(ParseF(r(15), inv))
                i += 1
                Return par

            ' ---- PIRAMIDE ----
            Case "Oggetto:Piramide"
                ' fmt: TAB Vx Vy Vz TAB Cx Cy Cz TAB BaseLato TAB Angolo TAB Campitura TAB ColoreBase TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 14 Then
                    i += 1
                    Return Nothing
                End If
                Dim pir As New Piramide()
                pir.Vertice = New Point3D(ParseF(r(1), inv), ParseF(r(2), inv), ParseF(r(3), inv))
                pir.CentroBase = New Point3D(ParseF(r(4), inv), ParseF(r(5), inv), ParseF(r(6), inv))
                pir.BaseLato = ParseF(r(7), inv)
                pir.Angolo = ParseF(r(8), inv)
                pir.Campitura = r(9)
                pir.ColoreBase = StringToColor(r(10))
                pir.ColoreRifObj = StringToColor(r(11))
                pir.Immagine = r(12)
                pir.ZOrder = CInt(ParseF(r(13), inv))
                i += 1
                Return pir

            ' ---- POLIEDRO ----
            Case "Oggetto:Poliedro"
                ' fmt:
                ' "Oggetto:Poliedro" TAB NV TAB [x y z]NV TAB NF TAB [Np, idx...]NF
                ' TAB Descrizione TAB TipoLinea TAB SpessoreLinea TAB ColoreLinea TAB Alfa TAB Beta TAB Gamma TAB Campitura TAB ColoreRifObj TAB Immagine TAB ZOrder
                If r.Length < 2 Then
                    i += 1
                    Return Nothing
                End If
                Dim ipt = 1
                Dim nV = ParseCount(r(ipt), inv) : ipt += 1
                ' This check only makes sure the vertex coordinates fit. The count of fields after
                ' the geometry is checked further down, once the faces have been read.
                If nV < 0 OrElse nV > (r.Length - 2) \ 3 Then
                    i += 1
                    Return Nothing
                End If

                Dim listV As New List(Of Point3D)(nV)
                For k = 1 To nV
                    Dim x = ParseF(r(ipt), inv) : ipt += 1
                    Dim y = ParseF(r(ipt), inv) : ipt += 1
                    Dim z = ParseF(r(ipt), inv) : ipt += 1
                    listV.Add(New Point3D(x, y, z))
                Next
                ' A record that ends right after the vertices has no face count, so it is
                ' rejected.
                If ipt >= r.Length Then
                    i += 1 : Return Nothing
                End If

                Dim nF = ParseCount(r(ipt), inv) : ipt += 1
                ' Each face needs at least its own count field, so nF cannot be larger than the
                ' number of fields left.
                If nF < 0 OrElse nF > r.Length - ipt Then
                    i += 1 : Return Nothing
                End If
                Dim facce As New List(Of Integer())(nF)
                For fI = 1 To nF
                    If ipt >= r.Length Then Exit For
                    ' Each face is stored as a count Np followed by Np vertex indices. Example: "3
                    ' 0 1 2" is a triangle over vertices 0, 1 and 2. The indices are stored
                    ' without being compared to nV.
                    Dim Np = ParseCount(r(ipt), inv) : ipt += 1
                    If Np < 0 OrElse Np > r.Length - ipt Then
                        i += 1 : Return Nothing
                    End If
                    Dim faceIdx As New List(Of Integer)(Np)
                    For iF2 = 1 To Np
                        If ipt >= r.Length Then Exit For
                        faceIdx.Add(CInt(ParseF(r(ipt), inv))) : ipt += 1
                    Next
                    ' A face with Np=0 is still added, as an empty array, so face positions match
                    ' the order in the file.
                    facce.Add(faceIdx.ToArray)
                Next

                ' proprietà minime attese: 11 campi post-geometria
                If r.Length - ipt < 11 Then
                    i += 1 : Return Nothing
                End If
                Dim pld As New Poliedro With {
                .Vertici = listV,
                .Facce = facce,
                .Descrizione = r(ipt)
            } : ipt += 1
                pld.TipoLinea = r(ipt) : ipt += 1
                pld.SpessoreLinea = ParseF(r(ipt), inv) : ipt += 1
                pld.ColoreLinea = StringToColor(r(ipt)) : ipt += 1
                pld.Alfa = ParseF(r(ipt), inv) : ipt += 1
                pld.Beta = ParseF(r(ipt), inv) : ipt += 1
                pld.Gamma = ParseF(r(ipt), inv) : ipt += 1
                pld.Campitura = r(ipt) : ipt += 1
                pld.ColoreRifObj = StringToColor(r(ipt)) : ipt += 1
                pld.Immagine = r(ipt) : ipt += 1
                pld.ZOrder = CInt(ParseF(r(ipt), inv)) : ipt += 0
                i += 1
                Return pld

            ' ---- OGGETTO COMPOSTO (3D25: solo lettura) ----
            Case "Oggetto:OggettoComposto"
                ' header: Oggetto:OggettoComposto <TAB> DESCR <TAB> Cx Cy Cz <TAB> Alfa Beta Gamma <TAB> ZOrder <TAB> N
                Dim nFigli As Integer
                ' The header needs ten fields, and the child count is in field 9.
                If r.Length < 10 Then
                    i += 1
                    Return Nothing
                End If

                ' Figli starts as an empty list, so a composite with no readable children is still
                ' returned with a non-null list.
                Dim og As New OggettoComposto With {
                .Descrizione = r(1),
                .Centro = New Point3D(ParseF(r(2), inv), ParseF(r(3), inv), ParseF(r(4), inv)),
                .Alfa = ParseF(r(5), inv), .Beta = ParseF(r(6), inv), .Gamma = ParseF(r(7), inv),
                .ZOrder = CInt(ParseF(r(8), inv)),
                .Figli = New List(Of IOggettoDraw)()
            }

                ' If the count is -1 because it was invalid, the loop below does not run, and only
                ' the header line is consumed.
                nFigli = ParseCount(r(9), inv)
                ' i has to move past the header before the loop, so that the first recursive call
                ' reads the line that follows it.
                i += 1

                ' Each pass uses one child slot, whether or not the child was readable. A nested
                ' composite consumes its own children inside its call. Example: N=2 over a Linea
                ' and then a composite with one child consumes four lines after the header.
                For k = 1 To nFigli
                    If i >= righe.Length Then Exit For
                    ' Children that were rejected or not recognised come back as Nothing and are
                    ' left out of Figli, but the lines they occupied are still consumed.
                    Dim child = InternalRead(righe, i, inv)
                    If child IsNot Nothing Then og.Figli.Add(child)
                Next

                Return og

            ' Unknown tags are skipped one line at a time, so lines with other content can sit
            ' between records.
            Case Else
                i += 1
                Return Nothing

        End Select
    End Function

    ''' <summary>
    ''' Converts a field to Single. Null, empty or blank text gives 0, and so does text that fails
    ''' to parse, so a bad field is never reported as an error.
    ''' </summary>
    Private Function ParseF(s As String, inv As IFormatProvider) As Single
        If String.IsNullOrWhiteSpace(s) Then Return 0.0F
        Dim v As Double
        ' NumberStyles.Float accepts surrounding blanks, a leading sign, a decimal point and an
        ' exponent, but not thousands separators. The decimal symbol comes from the provider the
        ' caller passes in.
        If Double.TryParse(s, System.Globalization.NumberStyles.Float, inv, v) Then
            ' The value is parsed as Double and then narrowed to Single, so precision is lost and
            ' values beyond the Single range become infinity.
            Return CSng(v)
        Else
            Return 0.0F
        End If
    End Function

    ''' <summary>
    ''' Parses a count for a variable-length section. A result of -1 means the count cannot be used,
    ''' and callers reject the record when they see it.
    ''' </summary>
    Private Function ParseCount(s As String, inv As IFormatProvider) As Integer
        Dim v = ParseF(s, inv)
        ' ParseF never signals failure, so an empty or non-numeric field becomes a count of 0, not
        ' -1. A parsed "NaN" and negative numbers are the cases turned into -1.
        If Single.IsNaN(v) OrElse v < 0.0F OrElse v >= Integer.MaxValue Then Return -1
        ' CInt rounds to the nearest integer with halves going to even, so "2.5" gives a count of
        ' 2 and "3.5" gives 4.
        Return CInt(v)
    End Function
    ''' <summary>
    ''' Lowers Pinser toward the smallest X, Y and Z over a few characteristic points of each
    ''' object, which gives an approximate lower corner. Pinser is passed by value here and in
    ''' AggiornaPins, so the caller sees the result only because the same Point3D instance is
    ''' changed, which requires Point3D to be a class. Pinser is never raised, so its starting value
    ''' also limits the result: if it starts at (0,0,0) and every object lies at positive
    ''' coordinates, it stays at (0,0,0).
    ''' </summary>
    Private Sub AggiornaPMinInserimento(oggettiSel As IEnumerable(Of IOggettoDraw), Pinser As Point3D)
        ' Null entries are skipped. An object whose type matches none of the cases below leaves
        ' Pinser unchanged.
        For Each obj In oggettiSel
            If obj IsNot Nothing Then
                ' Calcola i vertici minimi in base al tipo di oggetto
                Select Case True

                    Case TypeOf obj Is Linea
                        Dim l = DirectCast(obj, Linea)
                        AggiornaPins(Pinser, l.Punto1)
                        AggiornaPins(Pinser, l.Punto2)

                    Case TypeOf obj Is Polilinea
                        Dim p = DirectCast(obj, Polilinea)
                        For Each pt In p.Punti
                            AggiornaPins(Pinser, pt)
                        Next

                    ' Only the outer vertices are checked. The inner ring in VerticiInt is not
                    ' included.
                    Case TypeOf obj Is Superficie
                        Dim s = DirectCast(obj, Superficie)
                        For Each pt In s.Vertici
                            AggiornaPins(Pinser, pt)
                        Next

                    Case TypeOf obj Is Cerchio
                        Dim c = DirectCast(obj, Cerchio)
                        ' The centre minus the radius on all three axes gives a box corner, which
                        ' is not a point on the circle. With centre (5,5,0) and radius 2, this
                        ' gives (3,3,-2).
                        Dim pMin = New Point3D(c.Centro.X - c.Raggio, c.Centro.Y - c.Raggio, c.Centro.Z - c.Raggio)
                        AggiornaPins(Pinser, pMin)

                    Case TypeOf obj Is Arco
                        Dim a = DirectCast(obj, Arco)
                        AggiornaPins(Pinser, a.Centro)
                        AggiornaPins(Pinser, a.PuntoInizio)
                        AggiornaPins(Pinser, a.PuntoFine)

                    Case TypeOf obj Is Testo
                        Dim t = DirectCast(obj, Testo)
                        AggiornaPins(Pinser, t.Posizione)

                    Case TypeOf obj Is Immagine
                        Dim im = DirectCast(obj, Immagine)
                        AggiornaPins(Pinser, im.Posizione)

                    Case TypeOf obj Is Curva
                        Dim c = DirectCast(obj, Curva)
                        For Each pt In c.Vertici()
                            AggiornaPins(Pinser, pt)
                        Next

                    Case TypeOf obj Is Cubo
                        Dim cu = DirectCast(obj, Cubo)
                        For Each pt In cu.Vertici()
                            AggiornaPins(Pinser, pt)
                        Next

                    Case TypeOf obj Is Sfera
                        Dim s = DirectCast(obj, Sfera)
                        Dim pMin = New Point3D(s.Centro.X - s.Raggio, s.Centro.Y - s.Raggio, s.Centro.Z - s.Raggio)
                        AggiornaPins(Pinser, pMin)

                    Case TypeOf obj Is Cilindro
                        Dim cil = DirectCast(obj, Cilindro)
                        ' Only the two axis end points are used. The radius is not subtracted,
                        ' unlike in the Sfera and Cono cases.
                        AggiornaPins(Pinser, cil.Punto1)
                        AggiornaPins(Pinser, cil.Punto2)

                    Case TypeOf obj Is Cono
                        Dim con = DirectCast(obj, Cono)
                        AggiornaPins(Pinser, con.Vertice)
                        ' The vertex and a box corner of the base are checked. Example: base
                        ' centre (0,0,10) with radius 3 gives (-3,-3,7).
                        Dim pMin = New Point3D(con.CentroBase.X - con.Raggio, con.CentroBase.Y - con.Raggio, con.CentroBase.Z - con.Raggio)
                        AggiornaPins(Pinser, pMin)

                    Case TypeOf obj Is Parallelepipedo
                        Dim par = DirectCast(obj, Parallelepipedo)
                        For Each pt In par.Vertici()
                            AggiornaPins(Pinser, pt)
                        Next

                    Case TypeOf obj Is Piramide
                        Dim pir = DirectCast(obj, Piramide)
                        AggiornaPins(Pinser, pir.Vertice)
                        ' Punto minimo approssimato della base
                        Dim pMin = New Point3D(pir.CentroBase.X - pir.BaseLato / 2.0F, pir.CentroBase.Y - pir.BaseLato / 2.0F, pir.CentroBase.Z - pir.BaseLato / 2.0F)
                        ' The box corner lies half a side below the base centre on each axis.
                        ' Example: BaseLato 4 around (2,2,2) gives (0,0,0).
                        AggiornaPins(Pinser, pMin)

                    Case TypeOf obj Is Poliedro
                        Dim p = DirectCast(obj, Poliedro)
                        For Each pt In p.Vertici
                            AggiornaPins(Pinser, pt)
                        Next

                    Case TypeOf obj Is OggettoComposto
                        Dim og = DirectCast(obj, OggettoComposto)
                        ' The composite's own centre counts as one of the points, and then its
                        ' children are walked recursively to any depth.
                        AggiornaPins(Pinser, og.Centro)
                        If og.Figli IsNot Nothing AndAlso og.Figli.Count > 0 Then
                            ' Chiamata ricorsiva per figli annidati
                            AggiornaPMinInserimento(og.Figli, Pinser)
                        End If

                End Select
            End If
        Next
    End Sub
    ''' <summary>
    ''' Keeps the smaller value on each coordinate. Example: P0 (1,5,2) with pt (3,4,-1) becomes
    ''' (1,4,-1).
    ''' </summary>
    Private Sub AggiornaPins(P0 As Point3D, pt As Point3D)
        If pt.X < P0.X Then P0.X = pt.X
        If pt.Y < P0.Y Then P0.Y = pt.Y
        If pt.Z < P0.Z Then P0.Z = pt.Z
    End Sub
    ''' <summary>
    ''' Empties each per-type object collection of the module, including Quote, which the reader
    ''' above never fills.
    ''' </summary>
    Public Sub SvuotaOggetti()
        ' Svuota
        Linee.Clear()
        Polilinee.Clear()
        Curve.Clear()
        Superfici.Clear()
        Cerchi.Clear()
        Archi.Clear()
        Testi.Clear()
        Immagini.Clear()
        Quote.Clear()
        Cubi.Clear()
        Sfere.Clear()
        Cilindri.Clear()
        Parallelepipedi.Clear()
        Coni.Clear()
        Piramidi.Clear()
        Poliedri.Clear()
        OggettiComposti.Clear()
    End Sub

End Module
