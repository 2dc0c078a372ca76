' Settings dialog code. On load it seeds the shared DCdisplay view state and every control from
' My.Settings. The handlers then let the user change fill mode, face and grid colours, light and
' toolbar options, while the preview in PictureBox1 is redrawn through Invalidate. Most handlers
' keep the chosen value only on a control (a button's BackColor, a label's or text box's text) and
' reveal Button1, which starts hidden; the two visibility toggles write My.Settings at once.
' Controlladati checks the numeric text boxes and reports every problem in one message box, and
' right-button dragging over the preview turns DCdisplay's rotation angles, sharing isDragging and
' lastMousePos across MouseDown, MouseMove and MouseUp.
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D
Imports System.Net.Security
Imports System.Runtime.InteropServices.ComTypes
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports TORSALIN.ModD3d25
Imports TORSALIN.TORSALIN
Imports VB = Microsoft.VisualBasic

Partial Public Class FrmDisplay
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs each time the form loads. DCdisplay is filled first and the grid text boxes then read
    ''' passoGrid and the grid limits back from it; the remaining controls read My.Settings
    ''' directly.
    ''' </summary>
    Private Sub FrmDisplay_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        TabControl1.SelectedIndex = 0

        ' The preview origin sits at the horizontal centre and 80% of the way down the picture
        ' box, so a 400×300 box gives X0 = 200 and Y0 = 240. Mouse coordinates start at -10,
        ' outside the box, and the starting view is 300° about X and 30° about Z.
        With DCdisplay
            .area = PictureBox1.Size
            .X0 = PictureBox1.Width / 2
            .Y0 = 0.8 * PictureBox1.Height
            .percZoom = 40
            .xMouse = -10
            .yMouse = -10
            .angRotX = 300
            .angRotY = 0
            .angRotZ = 30

            .passoGrid = My.Settings.passoGrid
            .zGrid = My.Settings.zGrid
            .xGridMin = My.Settings.xGridMin
            .yGridMin = My.Settings.yGridMin
            .xGridMax = My.Settings.xGridMax
            .yGridMax = My.Settings.yGridMax
            .CarattereNvertici = My.Settings.CarattereNvertici

            .ColoreSfondo = My.Settings.ColoreSfondo
            .LuceAttiva = My.Settings.LuceAttiva
            .LuceX = My.Settings.LuceX
            .LuceY = My.Settings.LuceY
            .LuceZ = My.Settings.LuceZ
            .MaxIntensitaLuce = My.Settings.MaxIntensitaLuce
            .MinIntensitaLuce = My.Settings.MinIntensitaLuce
        End With

        ' These grid values are later checked by Controlladati, which requires numeric text and a
        ' minimum strictly below the maximum.
        TextBox1.Text = DCdisplay.passoGrid
        TextBox2.Text = DCdisplay.zGrid

        TextBox3.Text = DCdisplay.xGridMin
        TextBox4.Text = DCdisplay.yGridMin
        TextBox5.Text = DCdisplay.xGridMax
        TextBox6.Text = DCdisplay.yGridMax


        Button4.BackColor = My.Settings.ColoreGrid
        Button5.BackColor = My.Settings.ColoreSfondo
        Button6.BackColor = My.Settings.Colore0Grid

        Button7.BackColor = My.Settings.ColoreBarraSup
        Button8.BackColor = My.Settings.ColoreBarraLat
        Button9.BackColor = My.Settings.ColoreBarraInf

        ' The stored cursor size is twenty times the value shown, so a stored 60 appears as 3.
        TextBox7.Text = My.Settings.DimensCursore / 20.0F
        Button14.BackColor = My.Settings.ColoreCursore

        ChkLuce.Checked = My.Settings.LuceAttiva
        TxtLuceX.Text = My.Settings.LuceX.ToString
        TxtLuceY.Text = My.Settings.LuceY.ToString
        TxtLuceZ.Text = My.Settings.LuceZ.ToString

        MinLuce = My.Settings.MinIntensitaLuce
        MaxLuce = My.Settings.MaxIntensitaLuce
        ' Maps the light intensity range 0.1..1 onto 0..100 percent: MaxLuce 1 gives 100, 0.55
        ' gives 50 and 0.1 gives 0, and the Integer conversion rounds. NumericUpDown.Value throws
        ' if the result lies outside the control's Minimum..Maximum.
        Dim percLuce As Integer = 100 * (MaxLuce - 0.1) / 0.9
        NUpDown1.Value = percLuce

        chkOmbraT.Checked = My.Settings.OmbraTerraAttiva
        ChkOmbraO.Checked = My.Settings.OmbraOggettiAttiva

        ChkDrawPluce.Checked = My.Settings.DisPuntoLuce
        ChkAssi.Checked = My.Settings.DisAssi
        ChkGrid.Checked = My.Settings.DisGrid
        ChkSnap.Checked = My.Settings.MuoviOnGrid
        ChkOrtho.Checked = My.Settings.Ortho

        ' Load torna a ogni ShowDialog dell'istanza predefinita: le righe di prima si scartano.
        DgvParam.Rows.Clear()
        DgvParam.Rows.Add("Linee", My.Settings.SpessoreLinee, ColorToString(My.Settings.ColoreLinee), My.Settings.TipoLinee)
        DgvParam.Rows.Add("Polilinee", My.Settings.SpessorePolilinee, ColorToString(My.Settings.ColorePolilinee), My.Settings.TipoPolilinee)
        DgvParam.Rows.Add("Curve", My.Settings.SpessoreLineaCurve, ColorToString(My.Settings.ColoreLineaCurve), My.Settings.TipoLineaCurve)
        DgvParam.Rows.Add("Superfici", My.Settings.SpessoreLineaSuperfici, ColorToString(My.Settings.ColoreLineaSuperfici), My.Settings.TipoLineaSuperfici)
        DgvParam.Rows.Add("Cerchi", My.Settings.SpessoreLineaCerchi, ColorToString(My.Settings.ColoreLineaCerchi), My.Settings.TipoLineaCerchi)
        DgvParam.Rows.Add("Archi", My.Settings.SpessoreLineaArchi, ColorToString(My.Settings.ColoreLineaArchi), My.Settings.TipoLineaArchi)

        ' Column 2 holds the colour as text, and each cell is painted with the colour it names.
        ' The selection colours are set equal to the normal ones so a selected row still shows its
        ' colour, and white or black text keeps the name readable on dark or light backgrounds.
        For Each row As Object In DgvParam.Rows
            Dim cel As DataGridViewCell = row.Cells(2)
            cel.Style.BackColor = StringToColor(cel.Value)
            cel.Style.SelectionBackColor = cel.Style.BackColor
            cel.Style.ForeColor = If(IsColorDark(cel.Style.BackColor), Color.White, Color.Black)
            cel.Style.SelectionForeColor = cel.Style.ForeColor
        Next


        Button3.BackColor = My.Settings.ColoreFacceInferiori
        Button11.BackColor = My.Settings.ColoreFacceSuperiori
        Button12.BackColor = My.Settings.ColoreFacceLaterali

        ' GroupBox6 is made as tall as GroupBox5, and PanelImmagine is placed over GroupBox6, 10
        ' pixels lower, so the image options take the same spot when the image fill mode is
        ' chosen.
        GroupBox6.Top = GroupBox5.Top
        GroupBox6.Height = GroupBox5.Height
        TxtCampituraOggetti.Text = My.Settings.CampituraOggetti

        PanelImmagine.Left = GroupBox6.Left
        PanelImmagine.Top = GroupBox6.Top + 10


        ' The four tool buttons act as one exclusive choice, and Panel2 shows only for the two
        ' transparent modes. Any other stored value leaves the buttons as the designer set them.
        ' In image mode the text box shows the whole ImmagineOggetti string after the prefix.
        Select Case My.Settings.CampituraOggetti
            Case "Trasparente"
                ToolStripButton1.Checked = True
                ToolStripButton2.Checked = False
                ToolStripButton3.Checked = False
                ToolStripButton4.Checked = False
                Panel2.Visible = True

            Case "Semitrasparente"
                ToolStripButton1.Checked = False
                ToolStripButton2.Checked = True
                ToolStripButton3.Checked = False
                ToolStripButton4.Checked = False
                Panel2.Visible = True

            Case "Opaco"
                ToolStripButton1.Checked = False
                ToolStripButton2.Checked = False
                ToolStripButton3.Checked = True
                ToolStripButton4.Checked = False
                Panel2.Visible = False

            Case "Immagine"
                ToolStripButton1.Checked = False
                ToolStripButton2.Checked = False
                ToolStripButton3.Checked = False
                ToolStripButton4.Checked = True
                TxtCampituraOggetti.Text = "Immagine: " & My.Settings.ImmagineOggetti
                Panel2.Visible = False

        End Select

        ' Toggle state lives in the label text, which ToolStripButton5_Click and
        ' ToolStripButton6_Click compare against these exact strings, so the wording here and
        ' there must stay identical.
        If My.Settings.disLineeCostrOggetti Then
            ToolStripButton6.Image = My.Resources.Resources.Cilindro4
            Label18.Text = "Disegna Linee Costruzione"
        Else
            ToolStripButton6.Image = My.Resources.Resources.Cilindro3
            Label18.Text = "Non Disegnare Linee Costruzione"
        End If

        If My.Settings.FacceNonVisibili Then
            ToolStripButton5.Image = My.Resources.Resources.Cubo0
            Label2.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Resources.Cubo
            Label2.Text = "Non Disegnare Facce non visibili"
        End If

        Dim TestoScal() As String = {}
        Dim ImmagineFile As String = ""
        Dim scalaX As Single = 1
        Dim scalaY As Single = 1
        Dim rotaz As Single = 0
        Dim imageLayout As String = ""

        ' ImmagineOggetti is a semicolon list: file, X scale, Y scale, rotation, layout. Missing
        ' trailing fields keep the defaults above, so "a.png;2" gives a scale of 2 by 1 and
        ' rotation 0. CSng throws on a non-numeric field.
        TestoScal = My.Settings.ImmagineOggetti.Split(";"c)
        If TestoScal.Length > 0 Then
            TxtFileImmagine.Text = TestoScal(0)
        End If
        If TestoScal.Length > 1 Then
            scalaX = CSng(TestoScal(1))
        End If
        If TestoScal.Length > 2 Then
            scalaY = CSng(TestoScal(2))
        End If
        If TestoScal.Length > 3 Then
            rotaz = CSng(TestoScal(3))
        End If
        If TestoScal.Length > 4 Then
            imageLayout = TestoScal(4)
        End If
        ' A zero or negative scale becomes 1, so "a.png;0;-3" shows 1 and 1.
        If scalaX <= 0 Then scalaX = 1
        If scalaY <= 0 Then scalaY = 1

        TxtScalaXImg.Text = scalaX
        TxtScalaYImg.Text = scalaY
        TxtAngImg.Text = rotaz
        CmbImageLayout.Text = imageLayout

        ' Any value other than SI or NO, including an empty setting, selects the only-selected
        ' option.
        Select Case My.Settings.VisualizzaNvertici
            Case "SI"
                RadioButtonVertYes.Checked = True
            Case "NO"
                RadioButtonVertNO.Checked = True
            Case Else 'Only Sel.
                RadioButtonVertOnlySel.Checked = True
        End Select
        CheckVertCoord.Checked = My.Settings.ScriviCoordVertici

        lblCarattereVertici.Font = My.Settings.CarattereNvertici
        txtCarattereVertici.Text = My.Settings.CarattereNvertici.Name _
        & "; " & My.Settings.CarattereNvertici.Size _
        & " pt; " & My.Settings.CarattereNvertici.Style.ToString

        ChkBarraFile.Checked = My.Settings.ShowBarraFile
        ChkBarraObjDraw.Checked = My.Settings.ShowBarraObjDraw
        ChkBarraVisualizza.Checked = My.Settings.ShowBarraVisualizza
        ChkBarraVista.Checked = My.Settings.ShowBarraVista
        ChkBarraCoordinate.Checked = My.Settings.ShowBarraCoordinate
        ChkBarraProprietà.Checked = My.Settings.ShowBarraProprietà
        ChkBarraComandiDraw.Checked = My.Settings.ShowBarraComandiDraw
        ChkBarraEdita.Checked = My.Settings.ShowBarraEdita
        ChkBarraOsnap.Checked = My.Settings.ShowBarraOsnap
        ChkBarraOrder.Checked = My.Settings.ShowBarraOrder
        ChkBarraElencoComandi.Checked = My.Settings.ShowBarraElencoComandi
        ChkBarraOriz.Checked = My.Settings.ShowBarraScorrOriz
        ChkBarraVert.Checked = My.Settings.ShowBarraScorrVert

        txtDirLav.Text = DirLav
        TxtDirImmagini.Text = DirFileImage
        ' Button1 starts hidden and is revealed by the change handlers below, so it appears only
        ' after the user alters something.
        Button1.Visible = False

    End Sub

    ''' <summary>
    ''' The three fill-mode handlers share one pattern. Each makes the clicked button the only
    ''' checked one, writes the mode name that Load also recognises, hides the image panel and
    ''' redraws the preview.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        ToolStripButton1.Checked = True
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False

        TxtCampituraOggetti.Text = "Trasparente"
        Panel2.Visible = True
        PanelImmagine.Visible = False
        PictureBox1.Invalidate()
        Button1.Visible = True

    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = True
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = False

        TxtCampituraOggetti.Text = "Semitrasparente"
        Panel2.Visible = True
        PanelImmagine.Visible = False
        PictureBox1.Invalidate()
        Button1.Visible = True

    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = True
        ToolStripButton4.Checked = False

        TxtCampituraOggetti.Text = "Opaco"
        Panel2.Visible = False
        PanelImmagine.Visible = False
        PictureBox1.Invalidate()
        Button1.Visible = True

    End Sub

    ''' <summary>
    ''' Image mode only opens PanelImmagine. It leaves TxtCampituraOggetti and the preview
    ''' unchanged, and it hides Button1 rather than showing it.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        ToolStripButton1.Checked = False
        ToolStripButton2.Checked = False
        ToolStripButton3.Checked = False
        ToolStripButton4.Checked = True

        PanelImmagine.Visible = True
        Button1.Visible = False
    End Sub

    ''' <summary>
    ''' Flips the hidden-faces label and image, then writes My.Settings.FacceNonVisibili immediately
    ''' from the new text, so the setting changes before any other confirmation.
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        If Label2.Text = "Non Disegnare Facce non visibili" Then
            ToolStripButton5.Image = My.Resources.Resources.Cubo2
            Label2.Text = "Disegna Facce non visibili"
        Else
            ToolStripButton5.Image = My.Resources.Resources.Cubo3
            Label2.Text = "Non Disegnare Facce non visibili"
        End If
        My.Settings.FacceNonVisibili = Label2.Text = "Disegna Facce non visibili"
        PictureBox1.Invalidate()
        Button1.Visible = True


    End Sub

    ''' <summary>
    ''' The setting is derived from the label at the end, after the flip, so its final value depends
    ''' only on the new label text.
    ''' </summary>
    Private Sub ToolStripButton6_Click(sender As Object, e As EventArgs) Handles ToolStripButton6.Click

        If Label18.Text = "Non Disegnare Linee Costruzione" Then  'diventerà Disegna Linee Costruzione
            ToolStripButton6.Image = My.Resources.Resources.Cilindro4
            Label18.Text = "Disegna Linee Costruzione"
        Else 'diventerà Non Disegnare Linee Costruzione 
            ToolStripButton6.Image = My.Resources.Resources.Cilindro3
            Label18.Text = "Non Disegnare Linee Costruzione"
            My.Settings.disLineeCostrOggetti = False
        End If
        My.Settings.disLineeCostrOggetti = (Label18.Text = "Disegna Linee Costruzione")
        PictureBox1.Invalidate()
        Button1.Visible = True


    End Sub

    ''' <summary>
    ''' Collects one line per invalid field so the user sees every problem at once. It returns False
    ''' if any check failed and shows no message when all checks pass.
    ''' </summary>
    Private Function Controlladati() As Boolean
        Dim esito As Boolean = True
        Dim messaggio As String = ""
        If Not IsNumeric(TextBox1.Text) Then
            messaggio &= "Il passo della griglia deve essere numerico" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(TextBox2.Text) Then
            messaggio &= "La quota della griglia deve essere numerica" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(TextBox3.Text) Then
            messaggio &= "La coordinata X1 della griglia deve essere numerica" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(TextBox4.Text) Then
            messaggio &= "La coordinata Y1 della griglia deve essere numerica" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(TextBox5.Text) Then
            messaggio &= "La coordinata X2 della griglia deve essere numerica" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(TextBox6.Text) Then
            messaggio &= "La coordinata Y2 della griglia deve essere numerica" & vbCrLf
            esito = False
        End If

        ' AndAlso skips the comparison unless both texts are numeric, so CSng never sees bad input
        ' here. Equal limits also fail: X1 = 5 with X2 = 5 is rejected, while 4 and 5 pass.
        If IsNumeric(TextBox3.Text) AndAlso IsNumeric(TextBox5.Text) AndAlso CSng(TextBox3.Text) >= CSng(TextBox5.Text) Then
            messaggio &= "Limits Griglia La coordinata X1 deve essere minore della coordinata X2" & vbCrLf
            esito = False
        End If

        If IsNumeric(TextBox4.Text) AndAlso IsNumeric(TextBox6.Text) AndAlso CSng(TextBox4.Text) >= CSng(TextBox6.Text) Then
            messaggio &= "Limits Griglia: La coordinata Y1 deve essere minore della coordinata Y2" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(TxtLuceX.Text) Then
            messaggio &= "La coordinata X della Sorgente luminosa deve essere numerica" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(TxtLuceY.Text) Then
            messaggio &= "La coordinata Y della Sorgente luminosa deve essere numerica" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(TxtLuceZ.Text) Then
            messaggio &= "La coordinata Z della Sorgente luminosa deve essere numerica" & vbCrLf
            esito = False
        End If

        ' Only the numeric form is checked, so zero or negative values pass.
        If Not IsNumeric(TextBox7.Text) Then
            messaggio &= "Il raggio del cursore deve essere numerico" & vbCrLf
            esito = False
        End If

        If Not IsNumeric(NUpDown1.Value) Then
            messaggio &= "L'intensità della luce deve essere numerica" & vbCrLf
            esito = False
        End If

        If Not esito Then
            MsgBox(messaggio, MsgBoxStyle.Critical, Me.Text)
        End If

        Return esito

    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each colour button pre-loads the dialog with its own colour, so cancelling leaves the colour
    ''' as it was. The preview is still redrawn and Button1 still shown, because the dialog result
    ''' is not checked.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ColorDialog1.Color = Button3.BackColor
        ColorDialog1.ShowDialog()
        Button3.BackColor = ColorDialog1.Color
        PictureBox1.Invalidate()
        Button1.Visible = True

    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        ColorDialog1.Color = Button11.BackColor
        ColorDialog1.ShowDialog()
        Button11.BackColor = ColorDialog1.Color
        PictureBox1.Invalidate()
        Button1.Visible = True
    End Sub

    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        ColorDialog1.Color = Button12.BackColor
        ColorDialog1.ShowDialog()
        Button12.BackColor = ColorDialog1.Color
        PictureBox1.Invalidate()
        Button1.Visible = True
    End Sub

    ''' <summary>
    ''' IsNumeric and CSng parse with the current culture, and a typed period is turned into a comma
    ''' as the keystroke arrives, so these fields receive the comma as decimal separator.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) _
        Handles NUpDown1.KeyPress, TextBox1.KeyPress, TextBox2.KeyPress, TextBox3.KeyPress,
        TextBox4.KeyPress, TextBox5.KeyPress, TextBox6.KeyPress, TextBox7.KeyPress,
        TxtLuceX.KeyPress, TxtLuceY.KeyPress, TxtLuceZ.KeyPress, TxtScalaXImg.KeyPress,
        TxtScalaYImg.KeyPress, TxtAngImg.KeyPress
        If e.KeyChar = "."c Then
            e.KeyChar = ","c
        End If
    End Sub ' Impediamo l'inserimento del punto nei campi numerici

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ColorDialog1.Color = Button4.BackColor
        ColorDialog1.ShowDialog()
        Button4.BackColor = ColorDialog1.Color
        Button1.Visible = True
        PictureBox1.Invalidate()

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ColorDialog1.Color = Button5.BackColor
        ColorDialog1.ShowDialog()
        Button5.BackColor = ColorDialog1.Color
        Button1.Visible = True
        PictureBox1.Invalidate()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ColorDialog1.Color = Button6.BackColor
        ColorDialog1.ShowDialog()
        Button6.BackColor = ColorDialog1.Color
        Button1.Visible = True
        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' Unlike the grid and face colour handlers, these three bar-colour handlers do not invalidate
    ''' the preview; they only reveal Button1.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ColorDialog1.Color = Button7.BackColor
        ColorDialog1.ShowDialog()
        Button7.BackColor = ColorDialog1.Color
        Button1.Visible = True
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ColorDialog1.Color = Button8.BackColor
        ColorDialog1.ShowDialog()
        Button8.BackColor = ColorDialog1.Color
        Button1.Visible = True
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        ColorDialog1.Color = Button9.BackColor
        ColorDialog1.ShowDialog()
        Button9.BackColor = ColorDialog1.Color
        Button1.Visible = True
    End Sub

    ''' <summary>
    ''' Only the right button starts a rotation drag. The start point is kept so that MouseMove can
    ''' measure the movement.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = MouseButtons.Right Then  'roteare
            DCdisplay.isDragging = True
            DCdisplay.lastMousePos = e.Location
        End If

    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        '   vedi PictureBox1_MouseDown
    End Sub

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If DCdisplay.isDragging Then
            ' Deltas are measured from the last handled position, not from where the drag started,
            ' and lastMousePos is updated below, so each move adds only its own step.
            Dim deltaX As Integer = e.X - DCdisplay.lastMousePos.X
            Dim deltaY As Integer = e.Y - DCdisplay.lastMousePos.Y


            ' Each pixel of movement turns the view by half a degree: a 40-pixel move to the right
            ' adds 20° about Y.
            DCdisplay.angRotY += deltaX * 0.5F ' Ruota attorno a Y (sinistra/destra)
            DCdisplay.angRotX += deltaY * 0.5F ' Ruota attorno a X (su/giù)

            ' Adding 360 before Mod keeps a small negative step in range: 350 + 20 gives 730 Mod
            ' 360 = 10, and -5 gives 355. Dragging does not change angRotZ, but it is normalised
            ' the same way.
            DCdisplay.angRotX = (DCdisplay.angRotX + 360) Mod 360
            DCdisplay.angRotY = (DCdisplay.angRotY + 360) Mod 360
            DCdisplay.angRotZ = (DCdisplay.angRotZ + 360) Mod 360

            DCdisplay.lastMousePos = e.Location

            PictureBox1.Invalidate() ' Ridisegna l'immagine
        End If

    End Sub

    ''' <summary>
    ''' Releasing the right button ends the drag. Releasing any other button leaves the drag
    ''' running.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        If e.Button = MouseButtons.Right Then
            DCdisplay.isDragging = False
        End If
    End Sub

End Class
