' Opens modal editing forms for drawing-object kinds and selects the active object that the
' drawing surface highlights. ApriSchedaOggetto maps a kind name to its form, passes it the ID and
' the caption for the confirm button, shows the form, then calls refreshDraw.
' AggiornaOggettoAttivo looks up an object by ID in the matching ModD3d25 collection and stores it
' in the shared OggettoAttivo. When an object is found it sets ComandoDisegno.Descr to
' "Evidenzia", then sets Redraw and invalidates FrmDraw.PictureBox1 so the drawing is painted
' again.
Option Explicit On

Imports Microsoft.VisualBasic.Logging
Imports TORSALIN
Imports System.Net.Mail
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Data.SQLite
Imports Microsoft.VisualBasic.Devices
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Net.Security

Partial Module ModDraw3D

    ''' <summary>
    ''' Takes either the singular or the plural kind name, so "Cubo" and "Cubi" open the same form.
    ''' When id is omitted it is -1. The return value is the result of the form's ShowDialog, or
    ''' DialogResult.None when the kind name is not recognised.
    ''' </summary>
    Public Function ApriSchedaOggetto(nomeOggetto As String, azione As String, Optional id As Integer = -1) As DialogResult
        ' Stays Nothing only on the Case Else path, which returns before it is read.
        Dim scheda As Form = Nothing

        Select Case nomeOggetto
            Case "Linea", "Linee"
                Dim schedaLinea As New FrmLinea() With {.IDLinea = id}
                schedaLinea.Button1.Text = azione
                scheda = schedaLinea
            Case "Polilinea", "Polilinee"
                Dim schedaPolilinea As New FrmPolilinea() With {.IDPolilinea = id}
                schedaPolilinea.Button1.Text = azione
                scheda = schedaPolilinea
            Case "Curva", "Curve"
                Dim schedaCurva As New FrmCurva() With {.IDCurva = id}
                schedaCurva.Button1.Text = azione
                scheda = schedaCurva
            Case "Superficie", "Superfici"
                Dim schedaSuperficie As New FrmSuperficie() With {.IDSuperficie = id}
                schedaSuperficie.Button1.Text = azione
                scheda = schedaSuperficie
            Case "Cerchio", "Cerchi"
                Dim schedaCerchio As New FrmCerchio() With {.IDCerchio = id}
                schedaCerchio.Button1.Text = azione
                scheda = schedaCerchio
            Case "Arco", "Archi"
                Dim schedaArco As New FrmArco() With {.IDArco = id}
                schedaArco.Button1.Text = azione
                scheda = schedaArco
            Case "Testo", "Testi"
                Dim schedaTesto As New FrmTesto() With {.IDTesto = id}
                schedaTesto.Button1.Text = azione
                scheda = schedaTesto
            Case "Immagine", "Immagini"
                Dim schedaImmagine As New FrmImmagine() With {.IDImmagine = id}
                schedaImmagine.BtnRegistra.Text = azione
                scheda = schedaImmagine
            Case "Quota", "Quote"
                Dim schedaQuota As New FrmQuota() With {.IDQuota = id}
                schedaQuota.Button1.Text = azione
                scheda = schedaQuota
            ' FrmCuboP serves both cubes and parallelepipeds. This branch hides the two extra
            ' label and text box pairs and relabels Label7, so the form asks for a single side
            ' length.
            Case "Cubo", "Cubi"
                Dim schedaCubo As New FrmCuboP() With {.IDCubo = id}
                schedaCubo.Button1.Text = azione
                schedaCubo.Text = "Cubo"
                schedaCubo.Icon = My.Resources.CuboI
                schedaCubo.Label11.Visible = False
                schedaCubo.Label12.Visible = False
                schedaCubo.TextBox8.Visible = False
                schedaCubo.TextBox9.Visible = False
                schedaCubo.Label7.Text = "Lato        L"
                scheda = schedaCubo
            Case "Sfera", "Sfere"
                Dim schedaSfera As New FrmSfera() With {.IDSfera = id}
                schedaSfera.Button1.Text = azione
                scheda = schedaSfera
            Case "Cilindro", "Cilindri"
                Dim schedaCilindro As New FrmCilindro() With {.IDCilindro = id}
                schedaCilindro.Button1.Text = azione
                scheda = schedaCilindro
            Case "Cono", "Coni"
                Dim schedaCono As New FrmConoP() With {.IDCono = id}
                schedaCono.Button1.Text = azione
                schedaCono.Text = "Cono"
                scheda = schedaCono
            Case "Piramide", "Piramidi"
                ' Piramide reuses FrmConoP, the same form as Cono. Only the ID property that is
                ' set (IDPiramide instead of IDCono) and the window title differ.
                Dim schedaPiramide As New FrmConoP() With {.IDPiramide = id}
                schedaPiramide.Button1.Text = azione
                schedaPiramide.Text = "Piramide"
                scheda = schedaPiramide
            Case "Parallelepipedo", "Parallelepipedi"
                Dim schedaParallelepipedo As New FrmCuboP() With {.IDParallelepipedo = id}
                schedaParallelepipedo.Button1.Text = azione
                schedaParallelepipedo.Text = "Parallelepipedo"
                schedaParallelepipedo.Icon = My.Resources.ParallelepipedoI
                ' These controls are set back to visible explicitly, so the parallelepiped layout
                ' does not depend on the form designer's defaults.
                schedaParallelepipedo.Label11.Visible = True
                schedaParallelepipedo.Label12.Visible = True
                schedaParallelepipedo.TextBox8.Visible = True
                schedaParallelepipedo.TextBox9.Visible = True
                schedaParallelepipedo.Label7.Text = "Lunghezza"
                scheda = schedaParallelepipedo
            Case "Poliedro", "Poliedri"
                Dim schedaPoliedro As New FrmPoliedro() With {.IDPoliedro = id}
                schedaPoliedro.BtnRegistra.Text = azione
                scheda = schedaPoliedro
            Case "OggettoComposto", "OggettiComposti"
                Dim schedaOggettoComposto As New FrmOggettoComposto() With {.IDOggettoComposto = id}
                schedaOggettoComposto.BtnRegistra.Text = azione
                scheda = schedaOggettoComposto
            ' An unknown kind shows a message and returns at once. No form is shown and
            ' refreshDraw is not called.
            Case Else
                MsgBox("Scheda non definita per " & nomeOggetto)
                Return DialogResult.None
        End Select

        Dim risposta As DialogResult = DialogResult.None

        If Not scheda Is Nothing Then
            ' Using disposes the form as soon as ShowDialog returns, so nothing from the form can
            ' be read after this block.
            Using scheda
                risposta = scheda.ShowDialog()
            End Using
            ' The drawing is refreshed whatever the dialog result, including when the user
            ' cancels.
            refreshDraw()
        End If

        Return risposta

    End Function

    ''' <summary>
    ''' Unlike ApriSchedaOggetto, this accepts only plural kind names. For example, passing "Cubo"
    ''' instead of "Cubi" falls to Case Else.
    ''' </summary>
    Public Sub AggiornaOggettoAttivo(id As Integer, nomeOggetto As String)
        ' An empty name returns without changing OggettoAttivo and without triggering a redraw.
        If nomeOggetto = "" Then
            Exit Sub
        End If

        ' FirstOrDefault returns the first element whose ID matches, or Nothing when there is
        ' none. For example, (7, "Cubi") sets OggettoAttivo to the cube with ID 7, or to Nothing
        ' if no cube has that ID.
        Select Case nomeOggetto
            Case "Linee"
                OggettoAttivo = ModD3d25.Linee.FirstOrDefault(Function(x) x.ID = id)
            Case "Polilinee"
                OggettoAttivo = ModD3d25.Polilinee.FirstOrDefault(Function(x) x.ID = id)
            Case "Curve"
                OggettoAttivo = ModD3d25.Curve.FirstOrDefault(Function(x) x.ID = id)
            Case "Superfici"
                OggettoAttivo = ModD3d25.Superfici.FirstOrDefault(Function(x) x.ID = id)
            Case "Cerchi"
                OggettoAttivo = ModD3d25.Cerchi.FirstOrDefault(Function(x) x.ID = id)
            Case "Archi"
                OggettoAttivo = ModD3d25.Archi.FirstOrDefault(Function(x) x.ID = id)
            Case "Testi"
                OggettoAttivo = ModD3d25.Testi.FirstOrDefault(Function(x) x.ID = id)
            Case "Immagini"
                OggettoAttivo = ModD3d25.Immagini.FirstOrDefault(Function(x) x.ID = id)
            Case "Cubi"
                OggettoAttivo = ModD3d25.Cubi.FirstOrDefault(Function(x) x.ID = id)
            Case "Sfere"
                OggettoAttivo = ModD3d25.Sfere.FirstOrDefault(Function(x) x.ID = id)
            Case "Cilindri"
                OggettoAttivo = ModD3d25.Cilindri.FirstOrDefault(Function(x) x.ID = id)
            Case "Coni"
                OggettoAttivo = ModD3d25.Coni.FirstOrDefault(Function(x) x.ID = id)
            Case "Piramidi"
                OggettoAttivo = ModD3d25.Piramidi.FirstOrDefault(Function(x) x.ID = id)
            Case "Parallelepipedi"
                OggettoAttivo = ModD3d25.Parallelepipedi.FirstOrDefault(Function(x) x.ID = id)
            Case "Poliedri"
                OggettoAttivo = ModD3d25.Poliedri.FirstOrDefault(Function(x) x.ID = id)
            Case "OggettiComposti"
                OggettoAttivo = ModD3d25.OggettiComposti.FirstOrDefault(Function(x) x.ID = id)
            ' An unhandled kind clears the active object and shows a message naming the kind. The
            ' redraw below still runs.
            Case Else
                OggettoAttivo = Nothing
                MsgBox("Messaggio per Programmatore!" & vbCrLf & "Implementare " & nomeOggetto, vbCritical, "AggiornaOggettoAttivo")
        End Select

        ' When no object was found, ComandoDisegno.Descr keeps whatever value it had before.
        If Not IsNothing(OggettoAttivo) Then
            ModD3d25.ComandoDisegno.Descr = "Evidenzia"
        End If

        ' Sets the shared Redraw flag and then invalidates the picture box, so the next paint
        ' redraws with the new active object.
        Redraw = True
        FrmDraw.PictureBox1.Invalidate()
    End Sub

End Module
