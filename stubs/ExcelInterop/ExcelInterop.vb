' Stand-in for Microsoft Office's Excel interop (Microsoft.Office.Interop.Excel): there is no Office
' here, so these classes carry the same type and member names that the program calls, and write and
' read real .xlsx files through the NuGet package ClosedXML.
' Only what the callers use is here: EsportaXLS (ModD3d25.12.vb) writes a workbook, and ImportaXLS
' reads it back. Rows and columns are 1-based, as in Excel.
' The objects are managed, not COM: Marshal.ReleaseComObject on them throws ArgumentException, so
' callers keep that call where an error is ignored (Try, or On Error Resume Next).

Imports ClosedXML.Excel

Public Enum XlFileFormat
    xlOpenXMLWorkbook
End Enum

Public Enum XlSaveAsAccessMode
    xlNoChange
End Enum

' How a Range is seen: as cells, rows or columns (Count counts these).
Friend Enum TipoRange
    Celle
    Righe
    Colonne
End Enum

Friend Module Limiti
    ' Size of a sheet in Excel's .xlsx format.
    Friend Const MaxRighe As Integer = 1048576
    Friend Const MaxColonne As Integer = 16384
End Module

''' <summary>
''' Excel itself: holds the open workbooks.
''' </summary>
<System.Runtime.InteropServices.ProgId("Excel.Application")>
Public Class Application
    Public ReadOnly Property Workbooks As New Workbooks()

    ' Nothing here shows a prompt, so the value is only kept for the caller to read back.
    Public Property DisplayAlerts As Boolean = True

    ''' <summary>
    ''' Closes every workbook still open, without saving.
    ''' </summary>
    Public Sub Quit()
        Workbooks.ChiudiTutti()
    End Sub
End Class

''' <summary>
''' The workbooks open in an Application.
''' </summary>
Public Class Workbooks
    Private ReadOnly aperti As New List(Of Workbook)

    ''' <summary>
    ''' A new workbook, with one empty sheet as Excel gives it.
    ''' </summary>
    Public Function Add(Optional Template As Object = Nothing) As Workbook
        Dim wb As New Workbook(Me, New XLWorkbook())
        wb.Sheets.Add()
        aperti.Add(wb)
        Return wb
    End Function

    ''' <summary>
    ''' Opens an .xlsx file (ClosedXML reads the whole file into memory and does not keep it locked).
    ''' </summary>
    Public Function Open(Filename As String, Optional UpdateLinks As Object = Nothing, Optional [ReadOnly] As Object = Nothing) As Workbook
        Dim wb As New Workbook(Me, New XLWorkbook(Filename))
        aperti.Add(wb)
        Return wb
    End Function

    Friend Sub Rimuovi(wb As Workbook)
        aperti.Remove(wb)
    End Sub

    Friend Sub ChiudiTutti()
        For Each wb In aperti.ToArray()
            wb.Close(False)
        Next
    End Sub
End Class

''' <summary>
''' One workbook, kept in a ClosedXML XLWorkbook.
''' </summary>
Public Class Workbook
    Friend ReadOnly Libro As XLWorkbook
    Private ReadOnly elenco As Workbooks

    Public ReadOnly Property Sheets As Sheets

    Friend Sub New(elenco As Workbooks, libro As XLWorkbook)
        Me.elenco = elenco
        Me.Libro = libro
        Sheets = New Sheets(libro)
    End Sub

    ''' <summary>
    ''' Writes the workbook as .xlsx to Filename (the only format here; FileFormat and AccessMode are
    ''' accepted as the callers pass them).
    ''' </summary>
    Public Sub SaveAs(Filename As Object, Optional FileFormat As Object = Nothing, Optional AccessMode As Object = Nothing)
        Libro.SaveAs(CStr(Filename))
    End Sub

    ''' <summary>
    ''' Closes the workbook; with SaveChanges True it is first saved to its own file.
    ''' </summary>
    Public Sub Close(Optional SaveChanges As Object = Nothing)
        If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then Libro.Save()
        Libro.Dispose()
        elenco.Rimuovi(Me)
    End Sub
End Class

''' <summary>
''' The sheets of a workbook, by position (1-based) or by name.
''' </summary>
Public Class Sheets
    Implements IEnumerable

    Private ReadOnly Libro As XLWorkbook

    Friend Sub New(libro As XLWorkbook)
        Me.Libro = libro
    End Sub

    Default Public ReadOnly Property Item(Index As Object) As Worksheet
        Get
            If TypeOf Index Is String Then Return New Worksheet(Libro.Worksheet(CStr(Index)))
            Return New Worksheet(Libro.Worksheet(CInt(Index)))
        End Get
    End Property

    Public ReadOnly Property Count As Integer
        Get
            Return Libro.Worksheets.Count
        End Get
    End Property

    ''' <summary>
    ''' Adds an empty sheet named SheetN, just before Before or just after After (at the end when
    ''' neither is given).
    ''' </summary>
    Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing) As Worksheet
        Dim posizione As Integer = Libro.Worksheets.Count + 1
        If Before IsNot Nothing Then
            posizione = CType(Before, Worksheet).Foglio.Position
        ElseIf After IsNot Nothing Then
            posizione = CType(After, Worksheet).Foglio.Position + 1
        End If

        ' Excel's default name: the first SheetN not yet taken.
        Dim n As Integer = Libro.Worksheets.Count + 1
        Do While Libro.Worksheets.Contains("Sheet" & n)
            n += 1
        Loop
        Return New Worksheet(Libro.Worksheets.Add("Sheet" & n, posizione))
    End Function

    Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        For Each f In Libro.Worksheets
            Yield New Worksheet(f)
        Next
    End Function
End Class

''' <summary>
''' One sheet, over a ClosedXML IXLWorksheet.
''' </summary>
Public Class Worksheet
    Friend ReadOnly Foglio As IXLWorksheet

    Friend Sub New(foglio As IXLWorksheet)
        Me.Foglio = foglio
    End Sub

    ''' <summary>
    ''' The sheet's name; ClosedXML refuses (throws) an empty, too long, invalid or duplicate name,
    ''' as Excel does.
    ''' </summary>
    Public Property Name As String
        Get
            Return Foglio.Name
        End Get
        Set(value As String)
            Foglio.Name = value
        End Set
    End Property

    ''' <summary>
    ''' All the cells of the sheet: Cells(row, col) is one cell.
    ''' </summary>
    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Foglio, 1, 1, MaxRighe, MaxColonne, TipoRange.Celle)
        End Get
    End Property

    ''' <summary>
    ''' All the columns of the sheet (for Columns.AutoFit()).
    ''' </summary>
    Public ReadOnly Property Columns As Range
        Get
            Return New Range(Foglio, 1, 1, MaxRighe, MaxColonne, TipoRange.Colonne)
        End Get
    End Property

    ''' <summary>
    ''' The block from the first to the last cell that holds something (A1 alone on an empty sheet).
    ''' </summary>
    Public ReadOnly Property UsedRange As Range
        Get
            Dim usata = Foglio.RangeUsed()
            If usata Is Nothing Then Return New Range(Foglio, 1, 1, 1, 1, TipoRange.Celle)
            Dim a = usata.RangeAddress
            Return New Range(Foglio, a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber,
                             a.LastAddress.RowNumber, a.LastAddress.ColumnNumber, TipoRange.Celle)
        End Get
    End Property

    ''' <summary>
    ''' The block spanning Cell1 and Cell2 (each a Range or an address such as "A1" or "A1:D4").
    ''' </summary>
    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
        Get
            Dim a = InRange(Cell1)
            If Cell2 Is Nothing Then Return a
            Dim b = InRange(Cell2)
            Return New Range(Foglio, Math.Min(a.Riga1, b.Riga1), Math.Min(a.Colonna1, b.Colonna1),
                             Math.Max(a.Riga2, b.Riga2), Math.Max(a.Colonna2, b.Colonna2), TipoRange.Celle)
        End Get
    End Property

    Private Function InRange(cella As Object) As Range
        If TypeOf cella Is Range Then Return CType(cella, Range)
        Dim a = Foglio.Range(CStr(cella)).RangeAddress
        Return New Range(Foglio, a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber,
                         a.LastAddress.RowNumber, a.LastAddress.ColumnNumber, TipoRange.Celle)
    End Function
End Class

''' <summary>
''' A block of cells (rows Riga1..Riga2, columns Colonna1..Colonna2), seen as cells, rows or columns.
''' </summary>
Public Class Range
    Private ReadOnly Foglio As IXLWorksheet
    Friend ReadOnly Riga1 As Integer
    Friend ReadOnly Colonna1 As Integer
    Friend ReadOnly Riga2 As Integer
    Friend ReadOnly Colonna2 As Integer
    Private ReadOnly vista As TipoRange

    Friend Sub New(foglio As IXLWorksheet, riga1 As Integer, colonna1 As Integer, riga2 As Integer, colonna2 As Integer, vista As TipoRange)
        Me.Foglio = foglio
        Me.Riga1 = riga1
        Me.Colonna1 = colonna1
        Me.Riga2 = riga2
        Me.Colonna2 = colonna2
        Me.vista = vista
    End Sub

    ''' <summary>
    ''' The cell at (RowIndex, ColumnIndex), counted from the block's top-left cell.
    ''' </summary>
    Default Public ReadOnly Property Item(RowIndex As Integer, ColumnIndex As Integer) As Range
        Get
            Dim r = Riga1 + RowIndex - 1
            Dim c = Colonna1 + ColumnIndex - 1
            Return New Range(Foglio, r, c, r, c, TipoRange.Celle)
        End Get
    End Property

    ''' <summary>
    ''' The rows of the block: Rows.Count is their number.
    ''' </summary>
    Public ReadOnly Property Rows As Range
        Get
            Return New Range(Foglio, Riga1, Colonna1, Riga2, Colonna2, TipoRange.Righe)
        End Get
    End Property

    ''' <summary>
    ''' The columns of the block: Columns.Count is their number.
    ''' </summary>
    Public ReadOnly Property Columns As Range
        Get
            Return New Range(Foglio, Riga1, Colonna1, Riga2, Colonna2, TipoRange.Colonne)
        End Get
    End Property

    ''' <summary>
    ''' Rows, columns or cells, as the block is seen.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Dim nr = Riga2 - Riga1 + 1
            Dim nc = Colonna2 - Colonna1 + 1
            Select Case vista
                Case TipoRange.Righe : Return nr
                Case TipoRange.Colonne : Return nc
                Case Else : Return nr * nc
            End Select
        End Get
    End Property

    ''' <summary>
    ''' One cell: its value (Nothing when empty, Double for a number, String, Boolean, Date).
    ''' A larger block: an Object(,) with bounds 1..rows, 1..columns.
    ''' Setting it with an Object(,) (any lower bounds) fills the block from the array's first element;
    ''' with a single value it fills every cell of the block.
    ''' </summary>
    Public Property Value As Object
        Get
            Return Leggi(False)
        End Get
        Set(value As Object)
            Scrivi(value)
        End Set
    End Property

    ''' <summary>
    ''' As Value, but a date comes back as a Double (its OLE Automation date).
    ''' </summary>
    Public Property Value2 As Object
        Get
            Return Leggi(True)
        End Get
        Set(value As Object)
            Scrivi(value)
        End Set
    End Property

    ''' <summary>
    ''' Widens the block's columns to fit their contents (the used columns, for a whole sheet).
    ''' </summary>
    Public Sub AutoFit()
        If Colonna1 = 1 AndAlso Riga1 = 1 AndAlso Colonna2 = MaxColonne AndAlso Riga2 = MaxRighe Then
            Foglio.ColumnsUsed().AdjustToContents()
        Else
            Foglio.Columns(Colonna1, Colonna2).AdjustToContents()
        End If
    End Sub

    Private Function Leggi(dataComeNumero As Boolean) As Object
        If Riga1 = Riga2 AndAlso Colonna1 = Colonna2 Then
            Return DaCella(Foglio.Cell(Riga1, Colonna1).Value, dataComeNumero)
        End If
        Dim nr = Riga2 - Riga1 + 1
        Dim nc = Colonna2 - Colonna1 + 1
        Dim arr = CType(Array.CreateInstance(GetType(Object), {nr, nc}, {1, 1}), Object(,))
        For r As Integer = 1 To nr
            For c As Integer = 1 To nc
                arr(r, c) = DaCella(Foglio.Cell(Riga1 + r - 1, Colonna1 + c - 1).Value, dataComeNumero)
            Next
        Next
        Return arr
    End Function

    Private Sub Scrivi(valore As Object)
        Dim arr = TryCast(valore, Array)
        If arr IsNot Nothing AndAlso arr.Rank = 2 Then
            ' Only the part that both the block and the array cover is written.
            Dim nr = Math.Min(Riga2 - Riga1 + 1, arr.GetLength(0))
            Dim nc = Math.Min(Colonna2 - Colonna1 + 1, arr.GetLength(1))
            Dim r0 = arr.GetLowerBound(0)
            Dim c0 = arr.GetLowerBound(1)
            For r As Integer = 0 To nr - 1
                For c As Integer = 0 To nc - 1
                    Foglio.Cell(Riga1 + r, Colonna1 + c).Value = InCella(arr.GetValue(r0 + r, c0 + c))
                Next
            Next
        Else
            Dim v = InCella(valore)
            For r As Integer = Riga1 To Riga2
                For c As Integer = Colonna1 To Colonna2
                    Foglio.Cell(r, c).Value = v
                Next
            Next
        End If
    End Sub

    ' A .NET value as a cell's content: numbers are stored as Double, as Excel keeps them.
    Private Shared Function InCella(v As Object) As XLCellValue
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return Blank.Value
        Select Case Type.GetTypeCode(v.GetType())
            Case TypeCode.String, TypeCode.Char : Return CStr(v)
            Case TypeCode.Boolean : Return CBool(v)
            Case TypeCode.DateTime : Return CDate(v)
            Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                 TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return CDbl(v)
            Case Else : Return v.ToString()
        End Select
    End Function

    ' A cell's content as Excel hands it back: Nothing when empty, Double for any number.
    Private Shared Function DaCella(v As XLCellValue, dataComeNumero As Boolean) As Object
        Select Case v.Type
            Case XLDataType.Blank : Return Nothing
            Case XLDataType.Boolean : Return v.GetBoolean()
            Case XLDataType.Number : Return v.GetNumber()
            Case XLDataType.Text : Return v.GetText()
            Case XLDataType.DateTime
                If dataComeNumero Then Return v.GetDateTime().ToOADate()
                Return v.GetDateTime()
            Case XLDataType.TimeSpan : Return v.GetTimeSpan().TotalDays
            Case Else : Return v.ToString()
        End Select
    End Function
End Class
