' A clickable card control that shows a title, an info line and a thumbnail, and opens its Url
' with the system's default handler when any part of it is clicked. Setting Url, ThumbAlt or
' PreviewUrl restarts thumbnail loading. The picture box first gets the Draw3D placeholder, then
' YouTube thumbnail sizes are tried using the id found in PreviewUrl or Url, and finally ThumbAlt
' is tried as a web address or a file. A generation counter shared by the async loaders lets a
' newer load make an older one drop its result. Hover state, tracked across all nested children,
' switches the shadow and border drawn in OnPaint.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing.Drawing2D
Imports System.Net.Http
Imports System.Threading.Tasks
Imports System.Windows.Forms

Public Class TutorialCard

    ''' <summary>
    ''' Title and Info only forward to the labels, so the designer-serialized value is stored as the
    ''' label text.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Title As String
        Get
            Return LblTitle.Text
        End Get
        Set(v As String)
            LblTitle.Text = v
        End Set
    End Property

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Info As String
        Get
            Return LblInfo.Text
        End Get
        Set(v As String)
            LblInfo.Text = v
        End Set
    End Property

    ''' <summary>
    ''' The backing fields start as empty strings, so the loader's blank checks treat them as unset
    ''' until a value is assigned.
    ''' </summary>
    Private _url As String = ""

    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property Url As String
        Get
            Return _url
        End Get
        Set(value As String)
            _url = value
            ' The setter returns before any image arrives. If the three thumbnail-related
            ' properties are set one after another, three loads start, and the generation counter
            ' keeps the last one from being overwritten by an earlier one finishing late.
            ApplyThumbnailAsync()                   ' usa ThumbAlt/PreviewUrl/Url (YT e generiche)
        End Set
    End Property

    Private _thumbAlt As String = ""
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property ThumbAlt As String
        Get
            Return _thumbAlt
        End Get
        Set(value As String)
            _thumbAlt = value
            ApplyThumbnailAsync()
        End Set
    End Property

    Private _previewUrl As String = ""
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Property PreviewUrl As String
        Get
            Return _previewUrl
        End Get
        Set(value As String)
            _previewUrl = value
            ApplyThumbnailAsync()
        End Set
    End Property

    Private hovered As Boolean = False
    ''' <summary>
    ''' Incremented on each ApplyThumbnailAsync call. An awaited download compares the value it
    ''' captured with this field to tell whether a newer load has begun.
    ''' </summary>
    Private _thumbGen As Integer = 0
    ''' <summary>
    ''' Shared by every card, so all instances reuse one client for thumbnail downloads.
    ''' </summary>
    Private Shared ReadOnly _http As New HttpClient()

    Public Sub New()
        InitializeComponent()
        ' UserPaint with double buffering lets OnPaint draw the rounded, shadowed frame without
        ' flicker.
        SetStyle(ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.AllPaintingInWmPaint Or
                 ControlStyles.UserPaint, True)
        Me.Cursor = Cursors.Hand
        Me.BackColor = Color.White
        ' Aggancio gli eventi MouseEnter/Leave ai child esistenti
        AddHandler MyBase.MouseEnter, AddressOf OnChildMouseEnter
        AddHandler MyBase.MouseLeave, AddressOf OnChildMouseLeave
        AddHandler MyBase.Click, AddressOf OnAnyClick

        ' Runs after InitializeComponent so the designer's children already exist. Labels and the
        ' picture box receive the mouse themselves, so they must forward hover and click to the
        ' card. Children added later are not wired.
        WireHover(Me)
        WireClicks(Me)

        Dim mnu As New ContextMenuStrip()
        mnu.Items.Add("Apri video", Nothing, Sub() OpenUrl())
        mnu.Items.Add("Copia link", Nothing, Sub()
                                                 If Not String.IsNullOrEmpty(Url) Then Clipboard.SetText(Url)
                                             End Sub)
        Me.ContextMenuStrip = mnu
        ' The menu is owned by this card and shared by the child controls below, so it is disposed
        ' together with the card.
        AddHandler Me.Disposed, Sub() mnu.Dispose()
        PictureBox1.ContextMenuStrip = mnu          ' importantissimo: la PB “inghiotte” il cursore
        LblTitle.ContextMenuStrip = mnu             ' opzionale

        ' Shown until a thumbnail loads, and restored at the start of every load.
        PictureBox1.Image = My.Resources.Draw3D


    End Sub

    Private Sub OnAnyClick(sender As Object, e As EventArgs)
        OpenUrl()
    End Sub

    Private Sub OpenUrl()
        ' A click on a card with a blank Url does nothing.
        If String.IsNullOrWhiteSpace(Url) Then Exit Sub
        Try
            ' UseShellExecute lets a web address open in the default browser instead of being run
            ' as an executable. Failures are shown in a message box rather than thrown to the
            ' click handler.
            Process.Start(New ProcessStartInfo(Url) With {.UseShellExecute = True})
        Catch ex As Exception
            MessageBox.Show("Impossibile aprire il link:" & vbCrLf & Url & vbCrLf & ex.Message,
                        "Video tutorial", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub WireHover(root As Control)
        For Each c As Control In root.Controls
            AddHandler c.MouseEnter, AddressOf OnChildMouseEnter
            AddHandler c.MouseLeave, AddressOf OnChildMouseLeave
            WireHover(c) ' ricorsivo se hai child annidati
        Next
    End Sub

    Private Sub WireClicks(root As Control)
        For Each c As Control In root.Controls
            AddHandler c.Click, AddressOf OnAnyClick
            WireClicks(c)
        Next
    End Sub

    Private Sub OnChildMouseEnter(sender As Object, e As EventArgs)
        ' The guard avoids repainting each time the pointer crosses from one child to another.
        If Not hovered Then
            hovered = True
            Invalidate() ' ridisegna ombra “attiva”
        End If
    End Sub

    Private Sub OnChildMouseLeave(sender As Object, e As EventArgs)
        ' controlliamo se il puntatore è ancora dentro la card (possono scatenarsi più leave/enter mentre passa tra child)
        Dim pt As Point = PointToClient(MousePosition)
        ' Example: moving from the title label onto the card background raises the label's leave,
        ' but the point is still inside ClientRectangle, so the hover state stays on.
        If Not ClientRectangle.Contains(pt) Then
            hovered = False
            Invalidate()
        End If
    End Sub

    Private Function ExtractYouTubeId(u As String) As String
        If String.IsNullOrWhiteSpace(u) Then Return Nothing
        Dim uri As Uri = Nothing
        If Not Uri.TryCreate(u, UriKind.Absolute, uri) Then Return Nothing

        Dim host = uri.Host.ToLowerInvariant()
        ' youtu.be/ID
        If host.EndsWith("youtu.be") Then
            Dim id = uri.AbsolutePath.Trim("/"c)
            ' An id shorter than 6 characters falls through and returns Nothing, unless the host
            ' also contains the longer domain.
            If id.Length >= 6 Then Return id
        End If

        ' youtube.com/watch?v=ID
        If host.Contains("youtube.com") Then
            Dim qs = GetQueryParam(uri.Query, "v")
            If Not String.IsNullOrEmpty(qs) Then Return qs

            ' shorts/ID oppure embed/ID
            Dim parts = uri.AbsolutePath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length >= 2 Then
                If parts(0).Equals("shorts", StringComparison.OrdinalIgnoreCase) OrElse
               parts(0).Equals("embed", StringComparison.OrdinalIgnoreCase) Then
                    Return parts(1)
                End If
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first pair whose key matches case-insensitively, unescaped. Only the text
    ''' between the first and second "=" is taken, and pairs without "=" are skipped.
    ''' </summary>
    Private Function GetQueryParam(query As String, key As String) As String
        If String.IsNullOrEmpty(query) Then Return Nothing
        Dim s = If(query.StartsWith("?"), query.Substring(1), query)
        For Each kv In s.Split("&"c)
            Dim p = kv.Split("="c)
            If p.Length >= 2 AndAlso String.Compare(p(0), key, StringComparison.OrdinalIgnoreCase) = 0 Then
                Return Uri.UnescapeDataString(p(1))
            End If
        Next
        Return Nothing
    End Function


    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)

        Dim g = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.PixelOffsetMode = PixelOffsetMode.HighQuality

        Dim rect As Rectangle = ClientRectangle
        ' Shrinking by one pixel keeps the border stroke inside the client area. The radius is the
        ' size of each corner arc's bounding box.
        rect.Inflate(-1, -1)
        Dim radius As Integer = 8

        ' Path bordo
        Dim path = New GraphicsPath()
        ' The four arcs run clockwise from the top-left corner, and CloseFigure joins the last arc
        ' to the first.
        path.AddArc(rect.Left, rect.Top, radius, radius, 180, 90)
        path.AddArc(rect.Right - radius, rect.Top, radius, radius, 270, 90)
        path.AddArc(rect.Right - radius, rect.Bottom - radius, radius, radius, 0, 90)
        path.AddArc(rect.Left, rect.Bottom - radius, radius, radius, 90, 90)
        path.CloseFigure()

        ' Ombra “a strati” ai margini: più forte in hover
        Dim layers As Integer = If(hovered, 6, 4)
        ' Three layers grow by 1 to 3 px and are shifted down-right by 6 px on hover or 4 px
        ' otherwise. Their alphas are 40, 32, 24 on hover and 28, 22, 16 otherwise. They are drawn
        ' before the white fill, so only the part sticking out below and to the right stays
        ' visible.
        For i = 1 To 3
            Dim alpha As Integer = If(hovered, 40 - (i - 1) * 8, 28 - (i - 1) * 6)
            Dim shadowRect = Rectangle.Inflate(rect, i, i)
            shadowRect.Offset(layers, layers) ' spostamento a destra/basso per effetto “drop”
            Using p = New GraphicsPath()
                p.AddArc(shadowRect.Left, shadowRect.Top, radius, radius, 180, 90)
                p.AddArc(shadowRect.Right - radius, shadowRect.Top, radius, radius, 270, 90)
                p.AddArc(shadowRect.Right - radius, shadowRect.Bottom - radius, radius, radius, 0, 90)
                p.AddArc(shadowRect.Left, shadowRect.Bottom - radius, radius, radius, 90, 90)
                p.CloseFigure()
                Using b = New SolidBrush(Color.FromArgb(alpha, Color.Black))
                    g.FillPath(b, p)
                End Using
            End Using
        Next

        ' Riempimento della card
        Using bg = New SolidBrush(Color.White)
            g.FillPath(bg, path)
        End Using

        ' Bordo esterno
        Using pen = New Pen(If(hovered, Color.FromArgb(60, 120, 255), Color.FromArgb(160, 165, 180)), If(hovered, 2.0F, 1.5F))
            g.DrawPath(pen, path)
        End Using
        ' Disposed by hand because the border path is not in a Using block.
        path.Dispose()

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

    End Sub

    Private Sub TutorialCard_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Async Sub ApplyThumbnailAsync()
        _thumbGen += 1
        Dim gen As Integer = _thumbGen
        ' 1) reset placeholder
        Dim oldImg As Image = PictureBox1.Image
        PictureBox1.Image = My.Resources.Draw3D
        ' The image is swapped before Dispose, so the picture box never paints a disposed image.
        oldImg?.Dispose()

        Dim loaded As Boolean = False

        ' 1) Prova YouTube se c'è previewUrl o url valido
        Dim yt As String = Nothing
        ' PreviewUrl wins. Url is only parsed when PreviewUrl yields no id.
        If Not String.IsNullOrWhiteSpace(_previewUrl) Then
            yt = ExtractYouTubeId(_previewUrl)
        End If
        If String.IsNullOrEmpty(yt) Then
            yt = ExtractYouTubeId(_url)
        End If

        If Not String.IsNullOrEmpty(yt) Then
            ' Sizes are tried from largest to smallest. A failed status or an undecodable body
            ' moves on to the next size.
            Dim candidates As String() = {
            $"https://img.youtube.com/vi/{yt}/maxresdefault.jpg",
            $"https://img.youtube.com/vi/{yt}/hqdefault.jpg",
            $"https://img.youtube.com/vi/{yt}/mqdefault.jpg"
        }
            For Each u In candidates
                loaded = Await TryLoadImageFromUrlAsync(u)
                ' A newer load has started, so this one stops before trying more sizes or
                ' ThumbAlt.
                If gen <> _thumbGen Then Exit Sub
                If loaded Then Exit For
            Next
        End If

        ' 2) Se YouTube non è riuscito / non applicabile, prova URL “non-YT” dichiarato (thumbAlt)
        If Not loaded AndAlso Not String.IsNullOrWhiteSpace(_thumbAlt) Then
            loaded = Await TryLoadImageFromFileOrHttpAsync(_thumbAlt)
        End If
    End Sub

    ' ===== Helpers riusando la stessa HttpClient "_http" già usata sopra =====
    Private Async Function TryLoadImageFromUrlAsync(imgUrl As String) As Task(Of Boolean)
        ' The generation is captured before the download. If it has changed once the bytes arrive,
        ' the result is dropped and the image is left alone.
        Dim gen As Integer = _thumbGen
        Try
            ' ResponseHeadersRead allows the status to be checked before the body is read.
            Using resp = Await _http.GetAsync(imgUrl, HttpCompletionOption.ResponseHeadersRead)
                If Not resp.IsSuccessStatusCode Then Return False
                Dim bytes() As Byte = Await resp.Content.ReadAsByteArrayAsync()
                If gen <> _thumbGen Then Return False
                Using ms As New IO.MemoryStream(bytes)
                    Using img As Image = Image.FromStream(ms)
                        ' The new Bitmap is a copy that no longer depends on the stream. GDI+
                        ' needs a stream-backed image's stream to stay open, and this one is
                        ' closed when the Using ends.
                        Dim bmp As New Bitmap(img)
                        Dim oldImg As Image = PictureBox1.Image
                        PictureBox1.Image = bmp
                        oldImg?.Dispose()
                    End Using
                End Using
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Web addresses reuse the download helper. Anything else is treated as a file path, with
    ''' relative paths resolved against the current directory.
    ''' </summary>
    Private Async Function TryLoadImageFromFileOrHttpAsync(pathOrUrl As String) As Task(Of Boolean)
        ' http(s)
        If pathOrUrl.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse
       pathOrUrl.StartsWith("https://", StringComparison.OrdinalIgnoreCase) Then
            Return Await TryLoadImageFromUrlAsync(pathOrUrl)
        End If

        ' file locale (percorso assoluto o relativo)
        Try
            If IO.File.Exists(pathOrUrl) Then
                Using img As Image = Image.FromFile(pathOrUrl)
                    ' Copying into a new Bitmap and disposing the loaded image releases the file
                    ' that Image.FromFile keeps open.
                    Dim bmp As New Bitmap(img)
                    Dim oldImg As Image = PictureBox1.Image
                    PictureBox1.Image = bmp
                    oldImg?.Dispose()
                End Using
                Return True
            End If
        Catch
            ' ignora; restituisce False sotto
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Uses the same size order as ApplyThumbnailAsync but neither bumps the generation nor resets
    ''' the placeholder, so a later property change discards its result.
    ''' </summary>
    Private Async Sub MaybeAttachYouTubeThumbAsync(u As String)
        Dim id = ExtractYouTubeId(u)
        If String.IsNullOrEmpty(id) Then Exit Sub

        Dim candidates As String() = {
        $"https://img.youtube.com/vi/{id}/maxresdefault.jpg",
        $"https://img.youtube.com/vi/{id}/hqdefault.jpg",
        $"https://img.youtube.com/vi/{id}/mqdefault.jpg"
    }

        For Each img In candidates
            Dim ok = Await TryLoadImageFromUrlAsync(img)
            If ok Then Exit For
        Next
    End Sub


End Class
