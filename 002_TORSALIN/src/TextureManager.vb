Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic

Public Module TextureManager
    ''' <summary>
    ''' Restituisce un TextureBrush pronto all'uso per il path specificato; la cache tiene un brush per ogni percentuale di zoom.
    ''' La percentuale viene arrotondata al 10% più vicino.
    ''' </summary>
    ''' <param name="path">Path completo dell'immagine</param>
    ''' <param name="percZoom">Percentuale di zoom (es: 158)</param>
    Public Function GetTextureBrushClone(path As String, percZoom As Integer) As TextureBrush
        ' A blank path or a missing file returns Nothing without throwing, and nothing is cached
        ' for it.
        If String.IsNullOrWhiteSpace(path) OrElse Not IO.File.Exists(path) Then Return Nothing

        ' Arrotonda la percentuale al multiplo di 10 più vicino
        Dim percZoomRounded = CInt(percZoom / 10) * 10
        ' The key joins the path and the rounded zoom. With OrdinalIgnoreCase, paths that differ
        ' only in case share one entry.
        Dim key = $"{path}|z{percZoomRounded}"

        SyncLock BrushCache
            If Not BrushCache.ContainsKey(key) Then
                ' Carica il bitmap base (sempre a risoluzione nativa)
                Dim baseImg As Bitmap = GetBitmap(path)
                ' A file that exists but cannot be loaded returns Nothing and caches no brush, so
                ' the next call tries again.
                If baseImg Is Nothing Then Return Nothing

                Dim wrapMode As System.Drawing.Drawing2D.WrapMode = System.Drawing.Drawing2D.WrapMode.Tile
                Dim tb As New TextureBrush(baseImg, wrapMode)

                BrushCache(key) = tb
            End If
            ' Restituisci sempre un clone per l'uso
            Return CType(BrushCache(key).Clone(), TextureBrush)
        End SyncLock
    End Function


    Private ReadOnly ImgCache As New Dictionary(Of String, Bitmap)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly BrushCache As New Dictionary(Of String, TextureBrush)(StringComparer.OrdinalIgnoreCase)
    Private Function GetBitmap(path As String) As Bitmap
        SyncLock ImgCache
            If ImgCache.ContainsKey(path) Then
                Return ImgCache(path)
            End If
        End SyncLock
        Try
            ' The pixels are copied into a new bitmap and the loaded Image is disposed, so the
            ' cached bitmap does not keep the file that Image.FromFile opened.
            Using baseImg As Image = Image.FromFile(path)
                Dim bmp As New System.Drawing.Bitmap(
            baseImg.Width, baseImg.Height,
            System.Drawing.Imaging.PixelFormat.Format32bppPArgb
        )
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.DrawImage(baseImg, 0, 0, baseImg.Width, baseImg.Height)
                End Using
                ' Salva tutto in cache qui dentro:
                SyncLock ImgCache
                    ImgCache(path) = bmp
                End SyncLock
                Return bmp
            End Using
        Catch
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Rilascia tutte le texture e tutti i brush caricati (da chiamare se serve liberare la memoria).
    ''' </summary>
    ''' <remarks>
    ''' Tutti i TextureBrush/Bitmap in cache vengono sbloccati e la cache svuotata: da richiamare
    ''' solo se serve davvero liberare memoria, di solito non è necessario in ciclo principale.
    ''' </remarks>
    Public Sub ClearAll()
        ' Brushes cloned out earlier belong to their callers and are not disposed here. Later
        ' calls reload the images from disk.
        SyncLock ImgCache
            For Each img In ImgCache.Values
                img.Dispose()
            Next
            ImgCache.Clear()
        End SyncLock
        SyncLock BrushCache
            For Each kvp In BrushCache.Values
                kvp.Dispose()
            Next
            BrushCache.Clear()
        End SyncLock
    End Sub

End Module
