' Writes 3DFACE entities in DXF text format and maps colours to AutoCAD colour indices, and
' exports SQLite tables into a new Excel workbook through COM interop. EsportaXLS opens Excel and
' runs EsportaSingolaTabella once per table name. That routine loads rows with CaricaDatiTabella,
' cleans the sheet name with RendiNomeFoglioValido and writes the data. A ByRef sheet counter,
' shared across these calls, decides whether a table reuses the workbook's first sheet or appends
' a new one. COM objects are released and a garbage collection is forced at the end.
Imports SIG_CLASS_2025
Imports System.Data.SQLite
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Globalization

Partial Public Module ModD3d25



    '--------------------------------------------------------------------------------
    ' HELPER: Scrittura Faccia 3D (per esportazione)
    '--------------------------------------------------------------------------------
    Private Sub Esporta3DFace(sw As StreamWriter, layer As String, colore As Color,
                             v1 As Point3D, v2 As Point3D, v3 As Point3D, v4 As Point3D)
        ' Group code 0 starts the entity, 8 carries the layer name and 62 carries the colour
        ' index.
        sw.WriteLine("0")
        sw.WriteLine("3DFACE")
        sw.WriteLine("8")
        sw.WriteLine(layer)
        sw.WriteLine("62")
        sw.WriteLine(ColoreToACI(colore))

        ' Vertice 1
        sw.WriteLine("10")
        ' Invariant culture keeps a dot as the decimal separator whatever the machine's locale,
        ' and the output is rounded to three decimals; codes 10/20/30 carry the first corner.
        sw.WriteLine(v1.X.ToString("0.000", CultureInfo.InvariantCulture))
        sw.WriteLine("20")
        sw.WriteLine(v1.Y.ToString("0.000", CultureInfo.InvariantCulture))
        sw.WriteLine("30")
        sw.WriteLine(v1.Z.ToString("0.000", CultureInfo.InvariantCulture))

        ' Vertice 2
        sw.WriteLine("11")
        ' Codes 11/21/31 carry the second corner; the third and fourth use 12-32 and 13-33 in the
        ' same pattern.
        sw.WriteLine(v2.X.ToString("0.000", CultureInfo.InvariantCulture))
        sw.WriteLine("21")
        sw.WriteLine(v2.Y.ToString("0.000", CultureInfo.InvariantCulture))
        sw.WriteLine("31")
        sw.WriteLine(v2.Z.ToString("0.000", CultureInfo.InvariantCulture))

        ' Vertice 3
        sw.WriteLine("12")
        sw.WriteLine(v3.X.ToString("0.000", CultureInfo.InvariantCulture))
        sw.WriteLine("22")
        sw.WriteLine(v3.Y.ToString("0.000", CultureInfo.InvariantCulture))
        sw.WriteLine("32")
        sw.WriteLine(v3.Z.ToString("0.000", CultureInfo.InvariantCulture))

        ' Vertice 4
        sw.WriteLine("13")
        sw.WriteLine(v4.X.ToString("0.000", CultureInfo.InvariantCulture))
        sw.WriteLine("23")
        sw.WriteLine(v4.Y.ToString("0.000", CultureInfo.InvariantCulture))
        sw.WriteLine("33")
        sw.WriteLine(v4.Z.ToString("0.000", CultureInfo.InvariantCulture))
    End Sub


    '--------------------------------------------------------------------------------
    ' 4. LOGICA ESPORTAZIONE EXCEL
    '--------------------------------------------------------------------------------
    Private Function ColoreToACI(c As Color) As Integer
        ' An empty colour falls back to index 7, the same as white and black.
        If c.IsEmpty Then Return 7 ' Bianco/Nero

        ' Mapping base colori standard
        ' 1=Rosso, 2=Giallo, 3=Verde, 4=Ciano, 5=Blu, 6=Magenta, 7=Bianco
        If c.ToArgb() = Color.White.ToArgb() Then Return 7
        ' Exact matches against the named colours are tried first, so pure primaries get their
        ' fixed indices before any approximation.
        If c.ToArgb() = Color.Black.ToArgb() Then Return 7 ' In AutoCAD 7 è bianco (visibile su sfondo nero)
        If c.ToArgb() = Color.Red.ToArgb() Then Return 1
        If c.ToArgb() = Color.Yellow.ToArgb() Then Return 2
        If c.ToArgb() = Color.Green.ToArgb() Then Return 3
        If c.ToArgb() = Color.Cyan.ToArgb() Then Return 4
        If c.ToArgb() = Color.Blue.ToArgb() Then Return 5
        If c.ToArgb() = Color.Magenta.ToArgb() Then Return 6

        ' Mapping colori personalizzati con approssimazione
        Dim r As Double = c.R : Dim g As Double = c.G : Dim b As Double = c.B

        ' Tonalità con rosso e blu prevalenti
        If r > 200 AndAlso b > 120 AndAlso g < 100 Then Return 183
        ' This is checked after the narrower 183 rule, so a colour with r above 200, b above 120
        ' and g below 100 never reaches it.
        If r > 100 AndAlso b > 100 AndAlso g < 100 Then Return 211

        ' Palette rosa/viola
        If b > 200 AndAlso r < 100 AndAlso g < 100 Then Return 151 ' Viola chiaro approx

        ' Scala di grigi (RGB uguali)
        If Math.Abs(r - g) < 10 AndAlso Math.Abs(r - b) < 10 Then
            ' I grigi in AutoCAD vanno da 250 a 255
            If r > 200 Then Return 254
            ' Only r picks the grey band: above 200 gives 254, 151-200 gives 252, 101-150 gives
            ' 250, and anything lower gives 8.
            If r > 150 Then Return 252
            If r > 100 Then Return 250
            Return 8 ' Grigio scuro
        End If

        ' Fallback: luminosità media dei tre canali
        Dim lum As Integer = CInt(CInt(r + g + b) / 3)
        ' Mappa luminosità 0-255 su ACI 8-255
        Dim aciVal As Integer = 8 + CInt(lum * 0.9686274509803922) ' circa
        ' The scale maps luminosity 0-255 onto 8-255. Example: RGB(200,50,80) misses every branch
        ' above, its mean is 110, 110 times the factor is about 106.5, which rounds to 107, giving
        ' 115.
        If aciVal < 8 Then aciVal = 8
        If aciVal > 255 Then aciVal = 255

        Return aciVal
    End Function

    ''' <summary>
    ''' Esporta tutte le tabelle del database in un file Excel (xlsx).
    ''' </summary>
    Public Function EsportaXLS(ByVal filePath As String, ByVal cnn As SQLiteConnection, ByRef msg As String) As Boolean

        ' 1. Inizializza Excel
        Dim appExcel As Excel.Application = New Excel.Application()
        ' Workbooks.Add creates a workbook that already has a first sheet; EsportaSingolaTabella
        ' reuses that sheet while the counter is 1.
        Dim wb As Excel.Workbook = appExcel.Workbooks.Add()
        Dim foglioIndex As Integer = 1
        Dim oldAlerts As Boolean = appExcel.DisplayAlerts
        ' Alerts are off so that the save and close run without dialogs; the original setting is
        ' restored in Finally.
        appExcel.DisplayAlerts = False

        Try
            ' --- ESPORTAZIONE ELEMENTI DINAMICI ---
            ' Prima esportiamo le tabelle generate per ogni tipo (Punti, Vertici, Facce...)
            For Each baseType As String In tipiBase.Distinct()
                ' Distinct stops a repeated base type from being exported twice.
                EsportaSingolaTabella(baseType, wb, cnn, foglioIndex)
            Next

            ' --- ESPORTAZIONE TABELLE FISSE ---
            ' Tabelle legacy o utility che rimangono nel DB
            Dim tabelleFisse As String() = {"PuntiPolilinea", "VerticiSuperficie", "VerticiPoliedro", "FaccePoliedro"}

            For Each t As String In tabelleFisse
                EsportaSingolaTabella(t, wb, cnn, foglioIndex)
            Next

            ' AGGIUNTA TABELLA OGGETTI COMPOSTI
            EsportaSingolaTabella("OggettiComposti", wb, cnn, foglioIndex)

            ' 2. Salva file
            If File.Exists(filePath) Then File.Delete(filePath)
            ' The existing file is deleted first, so SaveAs writes a new xlsx rather than
            ' overwriting one in place.
            wb.SaveAs(filePath, Excel.XlFileFormat.xlOpenXMLWorkbook, AccessMode:=Excel.XlSaveAsAccessMode.xlNoChange)
            wb.Close(False)
            appExcel.Quit()
            msg = "Esportazione completata In: " & filePath
            Return True

        Catch ex As Exception
            msg = "Errore esportazione: " & ex.Message
            ' Each cleanup call is wrapped on its own so that a failing Close cannot prevent Quit.
            Try : wb.Close(False) : Catch : End Try
            Try : appExcel.Quit() : Catch : End Try
            Return False
        Finally
            appExcel.DisplayAlerts = oldAlerts
            ' Releasing the COM references and then forcing a collection and waiting for
            ' finalizers lets the Excel process end instead of lingering.
            Try : Marshal.ReleaseComObject(wb) : Catch : End Try
            Try : Marshal.ReleaseComObject(appExcel) : Catch : End Try
            wb = Nothing
            appExcel = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try
    End Function

    Private Sub EsportaSingolaTabella(ByVal nomeTabellaRaw As String, ByVal wb As Excel.Workbook, ByVal cnn As SQLiteConnection, ByRef foglioIndex As Integer)
        ' Carica dati tramite funzione precedente
        Dim dt As DataTable = CaricaDatiTabella(nomeTabellaRaw, cnn)
        ' Tables that are empty or fail to load get no sheet and do not advance the counter, so
        ' the next table can still take sheet 1.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

        Dim ws As Excel.Worksheet
        If foglioIndex = 1 Then
            ws = CType(wb.Sheets(1), Excel.Worksheet)
        Else
            ' Each sheet after the first is added after the current last sheet, so sheets follow
            ' the export order.
            ws = CType(wb.Sheets.Add(After:=wb.Sheets(wb.Sheets.Count)), Excel.Worksheet)
        End If

        ' Assegna ID foglio
        Dim safeName As String = RendiNomeFoglioValido(nomeTabellaRaw)
        ' If the rename fails, for example because of a duplicate name, the sheet keeps the name
        ' Excel gave it.
        On Error Resume Next ' Ignora errore se il foglio esiste già o nome duplicato
        ws.Name = safeName
        On Error GoTo 0

        ' Header
        For i As Integer = 0 To dt.Columns.Count - 1
            ' Excel cells are 1-based, so DataTable column i goes in column i+1 of row 1.
            ws.Cells(1, i + 1).Value = dt.Columns(i).ColumnName
        Next

        ' Dati (Scrittura bulk per velocità)
        Dim rowCount = dt.Rows.Count
        Dim colCount = dt.Columns.Count

        If rowCount > 0 AndAlso colCount > 0 Then
            ' Copying into a 2D array first lets all rows be sent in one COM assignment instead of
            ' one call per cell.
            Dim arr(rowCount - 1, colCount - 1) As Object
            For r As Integer = 0 To rowCount - 1
                For c As Integer = 0 To colCount - 1
                    Dim val = dt.Rows(r)(c)
                    ' Gestione DBNull
                    arr(r, c) = If(val Is DBNull.Value, Nothing, val)
                Next
            Next
            ' Data starts below the header. Example: 3 rows and 4 columns fill A2:D4.
            Dim rng As Excel.Range = ws.Range(ws.Cells(2, 1), ws.Cells(rowCount + 1, colCount))
            rng.Value2 = arr
        End If

        ws.Columns.AutoFit()
        ' The counter is ByRef, so the next call sees that sheet 1 is taken.
        foglioIndex += 1

        On Error Resume Next : Marshal.ReleaseComObject(ws)
    End Sub

    Private Function RendiNomeFoglioValido(ByVal nome As String) As String
        ' Excel proibisce: : \ / ? * [ ]
        Dim invalidChars = Path.GetInvalidFileNameChars()
        For Each c In invalidChars
            ' Characters invalid in file names are replaced with underscores first; slashes are
            ' then replaced as well, and ? and * are removed.
            nome = nome.Replace(c, "_"c)
        Next
        nome = nome.Replace("/", "_").Replace("\", "_").Replace("?", "").Replace("*", "")

        ' Max 31 char
        If nome.Length > 31 Then nome = nome.Substring(0, 31)
        ' Names over 31 characters keep their first 31 characters.
        Return nome
    End Function

    Public Function CaricaDatiTabella(ByVal nomeTabella As String, ByVal cnn As SQLiteConnection) As DataTable
        Dim dt As New DataTable()
        Try
            ' The name is wrapped in brackets with any ] doubled, so the whole name is read as one
            ' identifier.
            Using dtAdp As New SQLiteDataAdapter("SELECT * FROM [" & nomeTabella.Replace("]", "]]") & "]", cnn)
                dtAdp.Fill(dt)
            End Using
        Catch ex As Exception
            ' On failure the error is shown and the table is returned as far as it was filled,
            ' possibly empty, so callers must check the row count.
            MsgBox("Errore caricamento tabella " & nomeTabella & ": " & ex.Message)
        End Try
        Return dt
    End Function

End Module
