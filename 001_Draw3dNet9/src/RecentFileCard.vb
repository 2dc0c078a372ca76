Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.IO
Imports TORSALIN

Public Class RecentFileCard
    '-----------------------------------------------------------------
    '  EVENTI
    '-----------------------------------------------------------------
    Public Event OpenRequested(ByVal path As String)

    Private hovered As Boolean = False
    Private _path As String = ""

    <Browsable(False)>
    <EditorBrowsable(EditorBrowsableState.Never)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property FilePath() As String
        Get
            Return _path
        End Get
        Set(ByVal value As String)
            ' Nothing becomes "", so _path is never Nothing. Every assignment rebinds the labels
            ' and preview.
            _path = If(value, "")
            BindFromPath()
        End Set
    End Property

    Public Sub New()
        ' Inizializzazione componenti
        InitializeComponent()

        ' Abilita DoubleBuffering e altre proprietà di stile
        SetStyle(ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.UserPaint, True)

        ' Cursore a mano
        Cursor = Cursors.Hand

        ' Colore di sfondo predefinito
        BackColor = Color.White

        ' Collega gli eventi del mouse (ingresso/uscita) e del click
        AddHandler MouseEnter, AddressOf OnChildMouseEnter
        AddHandler MouseLeave, AddressOf OnChildMouseLeave
        AddHandler Click, AddressOf OnAnyClick

        ' Collega l'hover ricorsivamente per gestire anche i figli
        WireHover(Me)

        ' Collega il click ricorsivamente per gestire anche i figli
        WireClicks(Me)

        Dim cms As New ContextMenuStrip()

        cms.Items.Add("Rimuovi dai recenti", Nothing, Sub()
                                                          RequestRemove()
                                                      End Sub)

        ' The same menu is set on each child so right-clicking anywhere on the card shows it.
        ContextMenuStrip = cms              ' sulla card stessa
        PictureBox1.ContextMenuStrip = cms  ' sull'immagine
        LblName.ContextMenuStrip = cms      ' sulla label del nome
        LblMeta.ContextMenuStrip = cms      ' sulla label meta
        AddHandler Disposed, Sub() cms.Dispose()


    End Sub

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        MyBase.OnMouseEnter(e)
        hovered = True
        Invalidate()
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)
        hovered = False
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.PixelOffsetMode = PixelOffsetMode.HighQuality

        ' Calcola DPI
        Dim scale As Single = g.DpiX / 96.0F ' DpiX del Graphics: DeviceDpi manca sotto Mono

        Dim rc As Rectangle = ClientRectangle
        ' Shrinking by one pixel keeps most of the centered border stroke inside the client area.
        rc.Inflate(-1, -1)

        ' This is the arc diameter: 8 at 96 DPI and 12 at 144 DPI.
        Dim radius As Integer = CInt(8 * scale)

        ' --- PATH (Card, uguale per ombra e sfondo) ---
        Dim path As New GraphicsPath()
        path.AddArc(rc.Left, rc.Top, radius, radius, 180, 90)
        path.AddArc(rc.Right - radius, rc.Top, radius, radius, 270, 90)
        path.AddArc(rc.Right - radius, rc.Bottom - radius, radius, radius, 0, 90)
        path.AddArc(rc.Left, rc.Bottom - radius, radius, radius, 90, 90)
        path.CloseFigure()

        ' --- OMBRA MORBIDA ---
        ' Il parametro hovered decide se l'offset e l'intensità sono maggiori
        Dim shadowOffset As Integer = If(hovered, CInt(6 * scale), CInt(4 * scale))

        ' Intensità: più alta in hover (40) rispetto a normale (28)
        ' Partiamo da 3 livelli di offset per un effetto più diffuso
        For i As Integer = 1 To 3
            ' Alphas are 40, 32, 24 on hover and 28, 22, 16 otherwise. Each layer grows by i
            ' pixels and the layers overlap.
            Dim alpha As Integer = If(hovered, 40 - (i - 1) * 8, 28 - (i - 1) * 6)
            Dim shRect As Rectangle = Rectangle.Inflate(rc, i, i)
            shRect.Offset(shadowOffset, shadowOffset)

            Using shPath As New GraphicsPath()
                shPath.AddArc(shRect.Left, shRect.Top, radius, radius, 180, 90)
                shPath.AddArc(shRect.Right - radius, shRect.Top, radius, radius, 270, 90)
                shPath.AddArc(shRect.Right - radius, shRect.Bottom - radius, radius, radius, 0, 90)
                shPath.AddArc(shRect.Left, shRect.Bottom - radius, radius, radius, 90, 90)
                shPath.CloseFigure()

                Using shBrush As New SolidBrush(Color.FromArgb(alpha, Color.Black))
                    g.FillPath(shBrush, shPath)
                End Using
            End Using
        Next

        ' --- FILL SFONDO CARD ---
        Using bg As New SolidBrush(Color.White)
            ' The white fill covers the shadow under the card, so only the offset edge stays
            ' visible.
            g.FillPath(bg, path)
        End Using

        ' --- BORDO SOTTILE ---
        Dim borderWidth As Single = If(hovered, 2.0F * scale, 1.5F * scale)
        Dim bdColor As Color = If(hovered, Color.FromArgb(60, 120, 255), Color.FromArgb(160, 165, 180))
        Using p As New Pen(bdColor, borderWidth)
            g.DrawPath(p, path)
        End Using

        ' --- HIGHLIGHT SUPERIORE ---
        Using hl As New Pen(Color.FromArgb(70, Color.White), 1.0F)
            Dim r2 As Rectangle = rc
            r2.Height = CInt(10 * scale)
            ' The line is inset by radius so it stays on the straight top edge.
            g.DrawLine(hl, rc.Left + radius, rc.Top + 1, rc.Right - radius, rc.Top + 1)
        End Using
        path.Dispose()
    End Sub

    ' Gestore click uniforme per tutta la card
    Private Sub OnAnyClick(ByVal sender As Object, ByVal e As EventArgs)
        ' A click opens only a file that exists right now. A missing file makes the click do
        ' nothing.
        If Not String.IsNullOrEmpty(_path) AndAlso File.Exists(_path) Then
            RaiseEvent OpenRequested(_path)
        End If
    End Sub

    Private Sub BindFromPath()
        LblName.Text = ""
        LblMeta.Text = ""

        If Not String.IsNullOrWhiteSpace(_path) Then
            If File.Exists(_path) Then
                Dim fi As New FileInfo(_path)
                LblName.Text = fi.Name
                ' Size uses integer division, so 1536 bytes shows "1 KB" and anything under 1024
                ' bytes shows "0 KB".
                LblMeta.Text = $"{fi.LastWriteTime:dd/MM/yyyy HH:mm}  •  {fi.Length \ 1024} KB"
            Else
                LblName.Text = Path.GetFileName(_path)
                LblMeta.Text = "File non trovato"
            End If

            ' Errors here are swallowed. The labels are already set, so a bad preview path never
            ' blocks the card.
            Try
                Dim fileName As String = Path.GetFileNameWithoutExtension(_path)
                Dim pngPath As String = Path.Combine(CStr(ModD3d25.DirFileImage), fileName & ".png")
                Dim jpgPath As String = Path.Combine(CStr(ModD3d25.DirFileImage), fileName & ".jpg")
                Dim jpegPath As String = Path.Combine(CStr(ModD3d25.DirFileImage), fileName & ".jpeg")

                Dim img As Image = Nothing
                ' The preview is matched by base name only: png wins over jpg, and jpg over jpeg.
                ' If none is found, the empty-drawing placeholder is shown.
                If File.Exists(pngPath) Then
                    img = LoadImageNoLock(pngPath)
                ElseIf File.Exists(jpgPath) Then
                    img = LoadImageNoLock(jpgPath)
                ElseIf File.Exists(jpegPath) Then
                    img = LoadImageNoLock(jpegPath)
                End If

                If img Is Nothing Then img = My.Resources.DrawVuota
                Dim oldImg As Image = PictureBox1.Image
                PictureBox1.Image = img
                If oldImg IsNot Nothing AndAlso oldImg IsNot img Then oldImg.Dispose()
            Catch
            End Try
        End If
    End Sub

    Private Function LoadImageNoLock(ByVal path As String) As Image
        Try
            ' Copying into a new Bitmap lets the stream close, so the preview file stays unlocked.
            ' FileShare.ReadWrite allows the file to be opened while another process is writing
            ' it. Any failure yields Nothing.
            Using fs As New FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Using img As Image = Image.FromStream(fs)
                    Return New Bitmap(img)
                End Using
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' Attacca gli eventi hover ad ogni controllo figlio, ricorsivamente
    Private Sub WireHover(ByVal root As Control)
        ' Only children present at construction are wired; controls added later get no hover or
        ' click handling.
        For Each c As Control In root.Controls
            AddHandler c.MouseEnter, AddressOf OnChildMouseEnter
            AddHandler c.MouseLeave, AddressOf OnChildMouseLeave
            WireHover(c) ' ricorsioni
        Next
    End Sub

    ' Attacca l'evento click ad ogni controllo figlio, ricorsivamente
    Private Sub WireClicks(ByVal root As Control)
        For Each c As Control In root.Controls
            AddHandler c.Click, AddressOf OnAnyClick ' Usa la stessa funzione base per il click sui figli
            WireClicks(c) ' ricorsioni
        Next
    End Sub

    ' Gestione MouseEnter/Leave anche sui figli
    Private Sub OnChildMouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        ' Skips the repaint when the card is already hovered.
        If Not hovered Then
            hovered = True
            Invalidate()
        End If
    End Sub

    Private Sub OnChildMouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        ' Verifica se il mouse è ancora dentro il controllo, non solo il figlio
        Dim p As Point = PointToClient(Control.MousePosition)
        ' A child's MouseLeave also fires when the pointer moves onto a sibling or back to the
        ' card, so hover clears only once the pointer is outside the card.
        If Not ClientRectangle.Contains(p) Then
            hovered = False
            Invalidate()
        End If
    End Sub


    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

    Private Sub RequestRemove()
        ' Removal is reported through OpenRequested as the path prefixed with "#REMOVE#", so
        ' handlers must check for the prefix before treating the argument as a file path. It is
        ' raised even when the file no longer exists.
        RaiseEvent OpenRequested("#REMOVE#" & _path)
    End Sub

End Class
