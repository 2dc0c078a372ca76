Imports System.Data.SQLite
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Partial Public Module ModD3d25

    ''' <summary> Calcola quanto dista un punto da un segmento </summary>
    Public Function DistanzaPuntoSegmento3D(P As Point3D, A As Point3D, B As Point3D) As Single
        Dim Dx As Double = B.X - A.X
        Dim Dy As Double = B.Y - A.Y
        Dim Dz As Double = B.Z - A.Z
        Dim T1 As Double = P.X - A.X
        Dim T2 As Double = P.Y - A.Y
        Dim T3 As Double = P.Z - A.Z
        Dim Denom As Double = Dx * Dx + Dy * Dy + Dz * Dz
        ' Denom is the squared length, so segments shorter than 0.01 are measured from A alone,
        ' which also avoids dividing by zero.
        If Denom < 0.0001 Then ' Segmento degenere in punto
            Return CSng(Math.Sqrt(T1 * T1 + T2 * T2 + T3 * T3))
        End If
        ' U locates the projection of P on line AB, with 0 at A and 1 at B. Example: A=(0,0,0),
        ' B=(10,0,0), P=(4,3,0) gives U=0.4, nearest point (4,0,0), distance 3.
        Dim U As Double = (T1 * Dx + T2 * Dy + T3 * Dz) / Denom
        If U < 0 Then ' P è più vicino ad A che ai punti interni al segmento
            Return CSng(Math.Sqrt(T1 * T1 + T2 * T2 + T3 * T3))
        ElseIf U > 1 Then ' P è più vicino a B che ai punti interni al segmento
            T1 = P.X - B.X
            T2 = P.Y - B.Y
            T3 = P.Z - B.Z
            Return CSng(Math.Sqrt(T1 * T1 + T2 * T2 + T3 * T3))
        End If
        ' Trova il punto sul segmento più vicino a P e restituisci la distanza
        Dim BackX As Double = A.X + Dx * U
        Dim BackY As Double = A.Y + Dy * U
        Dim BackZ As Double = A.Z + Dz * U
        T1 = P.X - BackX
        T2 = P.Y - BackY
        T3 = P.Z - BackZ
        Return CSng(Math.Sqrt(T1 * T1 + T2 * T2 + T3 * T3))
    End Function

    Public Function FunctionValore(Of T)(oggetti As IEnumerable(Of IOggettoDraw), selector As Func(Of IOggettoDraw, T)) As String
        ' Estrae i valori unici
        Dim primo = selector(oggetti.First())
        If oggetti.All(Function(o) selector(o).Equals(primo)) Then
            Return primo.ToString()
        Else
            Return "vari"
        End If
    End Function

    ''' <summary> Disegna il numero di ciascun vertice </summary>
    Public Sub DisegnaScriviVertici(ByVal Vertici As List(Of Point3D), DC As DrawContext)
        Dim fontBase As Font = DC.CarattereNvertici
        Dim dimFont As Single = fontBase.Size * 2
        ' Zoom only shrinks labels. Example: base size 8 at 50% gives 16 * 0.5 = 8, while above
        ' 100% it stays 16.
        If DC.percZoom < 100 Then
            dimFont *= DC.percZoom / 100
        End If
        Dim fontFinal As New Font(fontBase.FontFamily, dimFont, fontBase.Style)
        Dim nColor As SolidBrush
        If IsColorDark(DC.ColoreSfondo) Then
            nColor = New SolidBrush(Color.White)
        Else
            nColor = New SolidBrush(Color.Black)
        End If
        Dim TextSize As SizeF = Nothing
        Dim PrevPos As PointF? = Nothing ' Posizione dell'ultimo numero disegnato
        Dim nPos As PointF
        For I As Integer = 0 To Vertici.Count - 1
            TextSize = DC.Output.MeasureString((I + 1).ToString(), fontFinal)
            Dim W As Integer = CInt(TextSize.Width)
            Dim H As Integer = CInt(TextSize.Height)
            nPos = Proietta(Ruota3Dglobale(Vertici(I), DC), DC)
            ' Labels are checked only against the last one drawn, and the box is measured from the
            ' number alone even when coordinates are written too.
            If PrevPos.HasValue AndAlso Math.Abs(nPos.X - PrevPos.Value.X) < W AndAlso
                    Math.Abs(nPos.Y - PrevPos.Value.Y) < H Then Continue For
            If DC.ScriviCoordVertici Then ' Scrive anche le coordinate..
                DC.Output.DrawString((I + 1).ToString() & " (" & Vertici(I).X.ToString("0.00") & "; " & Vertici(I).Y.ToString("0.00") & "; " & Vertici(I).Z.ToString("0.00") & ")", fontFinal, nColor, nPos.X, nPos.Y)
            Else ' Scrive solo il numero del vertice
                DC.Output.DrawString((I + 1).ToString(), fontFinal, nColor, nPos.X, nPos.Y)
            End If
            ' Only drawn labels update PrevPos, so a skipped label does not move the reference.
            PrevPos = nPos
        Next
        nColor.Dispose()
        fontFinal.Dispose()
    End Sub

    ''' <summary> Converte una Stringa in un colore: accetta sia la rappresentazione in esadecimale che il nome del colore.. </summary>
    Public Function StringToColor(s As String) As Color
        Dim result As Color
        ' Rimuovi eventuali spazi iniziali e finali
        s = s.Trim()
        Try
            ' Controllo per il formato HTML (es. "#FF5733")
            If s.StartsWith("#"c) OrElse (s.Length = 6 AndAlso Not s.Contains(","c)) Then
                ' Prova a convertire da formato HTML
                If Not s.StartsWith("#"c) AndAlso s.All(AddressOf Uri.IsHexDigit) Then s = "#" & s
                result = ColorTranslator.FromHtml(s)
                Return result
            End If
            ' Controllo se il formato è "255,0,0"
            If s.Contains(","c) Then
                Dim rgb As String = s ' Es: "255,0,0"
                Dim parts() As String = rgb.Split({","c}, StringSplitOptions.None)
                ' At least three parts are needed and extra parts are ignored. Non-numeric parts
                ' or values outside 0-255 throw, and the Catch turns that into Black.
                result = Color.FromArgb(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
                Return result
            End If
            ' Altrimenti, prova a interpretarlo come nome di colore (es. "Red", "Green")
            result = Color.FromName(s)
        Catch
            ' Se fallisce qualsiasi tentativo, restituisce il colore nero
            result = Color.Black
        End Try
        Return result
    End Function

    ''' <summary> Converte un Color in una stringa, preferibilmente col nome del colore (se esiste) o col codice esadecimale: </summary>
    Public Function ColorToString(c As Color) As String
        Dim result As String
        ' Se il colore ha un nome, lo usiamo..
        If c.IsNamedColor Then
            result = c.Name ' Nome del colore (es. "Red", "Green", "Blue")
        Else
            ' Altrimenti, convertilo in formato esadecimale
            result = ColorTranslator.ToHtml(c) ' Es: "#FF5733" ' (formato HTML)
        End If
        Return result
    End Function

#Region "Generazione facce"

    ''' <summary> Genera tutte le facce dell'ambiente 3D ... serve per determinare quali parti nascondere in modo "diverso" </summary>
    Private Function CreaTutteLeFacce() As List(Of Faccia3D)
        ' Every list must be assigned before this runs, or the loop throws. Faces are appended in
        ' the order of the loops below.
        Dim Tutte As New List(Of Faccia3D)
        For Each L In Linee
            Tutte.AddRange(L.GeneraFacce(-1))
        Next
        For Each PL In Polilinee
            Tutte.AddRange(PL.GeneraFacce(-1))
        Next
        For Each C In Curve
            Tutte.AddRange(C.GeneraFacce(-1))
        Next
        For Each S In Superfici
            Tutte.AddRange(S.GeneraFacce(-1))
        Next
        For Each C In Cerchi
            Tutte.AddRange(C.GeneraFacce(-1))
        Next
        For Each A In Archi
            Tutte.AddRange(A.GeneraFacce(-1))
        Next
        For Each T In Testi
            Tutte.AddRange(T.GeneraFacce(-1))
        Next
        For Each I In Immagini
            Tutte.AddRange(I.GeneraFacce(-1))
        Next
        For Each C In Cubi
            Tutte.AddRange(C.GeneraFacce(-1))
        Next
        For Each S In Sfere
            Tutte.AddRange(S.GeneraFacce(-1))
        Next
        For Each C In Cilindri
            Tutte.AddRange(C.GeneraFacce(-1))
        Next
        For Each P In Piramidi
            Tutte.AddRange(P.GeneraFacce(-1))
        Next
        For Each P In Parallelepipedi
            Tutte.AddRange(P.GeneraFacce(-1))
        Next
        For Each P In Coni
            Tutte.AddRange(P.GeneraFacce(-1))
        Next
        For Each P In Poliedri
            Tutte.AddRange(P.GeneraFacce(-1))
        Next
        ' I figli di un composto vengono dal composto (che applica la sua rotazione), non due volte
        Tutte.RemoveAll(Function(f) f.OggettoOrigine IsNot Nothing AndAlso f.OggettoOrigine.IdOggettoPadre <> -1)
        For Each OC In OggettiComposti
            If OC.IdOggettoPadre <> -1 Then Continue For
            Tutte.AddRange(OC.GeneraFacce(-1))
        Next
        Return Tutte
    End Function

#End Region

End Module
