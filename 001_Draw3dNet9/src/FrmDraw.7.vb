' Handlers for the drawing form's toolbar toggles, its visibility menu and its database window.
' Each toggle follows the same path: it takes the new value from the control's checked state, or
' by flipping the saved setting, writes it to My.Settings and saves it, copies it into DCglobale,
' then usually calls refreshDraw so the view reflects it. The CheckedChanged handlers only rewrite
' tooltip text, so button state and tooltip stay in step. The form also carries FrmDB along when
' it moves, using oldLocation as the previous position.
Imports System.Windows.Forms.ToolStripItem
Imports System.Windows.Forms.ToolStripButton
Imports System.Windows.Forms.ToolStripComboBox

Imports System.Data.Common
Imports System.Xml.Serialization

Imports System.IO.Ports

Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.SQLite

Imports Microsoft.VisualBasic.Devices
Imports TORSALIN.ModD3d25
Imports TORSALIN.ModFileDB


Partial Public Class FrmDraw
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads Checked after the click has already toggled it, saves it, then copies the saved value
    ''' into DCglobale so the persisted and in-memory flags match before the redraw.
    ''' </summary>
    Private Sub ViewConi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewConi.Click
        My.Settings.DisConi = ViewConi.Checked
        My.Settings.Save()

        DCglobale.DisConi = My.Settings.DisConi

        ' Reopens the visibility dropdown so the user can toggle further object types without
        ' navigating back to the menu.
        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    ''' <summary>
    ''' Same save, copy, reopen and redraw sequence as ViewConi_Click, for the parallelepiped flag.
    ''' </summary>
    Private Sub ViewParallelepipedi_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewParallelepipedi.Click
        My.Settings.DisParallelepipedi = ViewParallelepipedi.Checked
        My.Settings.Save()

        DCglobale.DisParallelepipedi = My.Settings.DisParallelepipedi

        TSvisibilita.ShowDropDown()

        refreshDraw()
    End Sub

    ''' <summary>
    ''' Same sequence again, for the polyhedron flag.
    ''' </summary>
    Private Sub ViewPoliedri_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ViewPoliedri.Click
        My.Settings.DisPoliedri = ViewPoliedri.Checked
        My.Settings.Save()

        DCglobale.DisPoliedri = My.Settings.DisPoliedri

        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub


    ''' <summary>
    ''' Sets every visibility item checked first, so the menu matches the flags written below once
    ''' the dropdown reopens.
    ''' </summary>
    Private Sub VisualizzaTutto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles VisualizzaTutto.Click

        ViewLinee.Checked = True
        ViewPolilinee.Checked = True
        ViewCurve.Checked = True
        ViewSuperfici.Checked = True
        ViewCerchi.Checked = True
        ViewArchi.Checked = True
        ViewTesti.Checked = True
        ViewImmagini.Checked = True
        ViewCubi.Checked = True
        ViewSfere.Checked = True
        ViewCilindri.Checked = True
        ViewPiramidi.Checked = True
        ViewConi.Checked = True
        ViewParallelepipedi.Checked = True
        ViewPoliedri.Checked = True
        ViewOggettiComposti.Checked = True

        ' The settings block also sets DisQuote, which has no menu item in the list above, so it
        ' changes here without any check mark showing it.
        My.Settings.DisLinee = True
        My.Settings.DisPolilinee = True
        My.Settings.DisCurve = True
        My.Settings.DisSuperfici = True
        My.Settings.DisCerchi = True
        My.Settings.DisArchi = True
        My.Settings.DisTesti = True
        My.Settings.DisImmagini = True
        My.Settings.DisQuote = True
        My.Settings.DisCubi = True
        My.Settings.DisSfere = True
        My.Settings.DisCilindri = True
        My.Settings.DisPiramidi = True
        My.Settings.DisConi = True
        My.Settings.DisParallelepipedi = True
        My.Settings.DisPoliedri = True
        My.Settings.DisOggettiComposti = True

        My.Settings.Save()

        ' DCglobale is loaded from My.Settings only after Save, the same order the single-item
        ' handlers use.
        DCglobale.DisLinee = My.Settings.DisLinee
        DCglobale.DisPolilinee = My.Settings.DisPolilinee
        DCglobale.DisCurve = My.Settings.DisCurve
        DCglobale.DisSuperfici = My.Settings.DisSuperfici
        DCglobale.DisCerchi = My.Settings.DisCerchi
        DCglobale.DisArchi = My.Settings.DisArchi
        DCglobale.DisTesti = My.Settings.DisTesti
        DCglobale.DisImmagini = My.Settings.DisImmagini
        DCglobale.DisQuote = My.Settings.DisQuote
        DCglobale.DisCubi = My.Settings.DisCubi
        DCglobale.DisSfere = My.Settings.DisSfere
        DCglobale.DisCilindri = My.Settings.DisCilindri
        DCglobale.DisPiramidi = My.Settings.DisPiramidi
        DCglobale.DisConi = My.Settings.DisConi
        DCglobale.DisParallelepipedi = My.Settings.DisParallelepipedi
        DCglobale.DisPoliedri = My.Settings.DisPoliedri
        DCglobale.DisOggettiComposti = My.Settings.DisOggettiComposti

        ' Only the show-all path calls RimuoviHideAllObject, and it runs before refreshDraw, so
        ' whatever it changes is in place for the redraw.
        RimuoviHideAllObject()
        TSvisibilita.ShowDropDown()

        refreshDraw()

    End Sub

    ''' <summary>
    ''' Mirror of VisualizzaTutto with every flag False; unlike show-all it does not call
    ''' RimuoviHideAllObject.
    ''' </summary>
    Private Sub NascondiTutto_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NascondiTutto.Click

        ViewLinee.Checked = False
        ViewPolilinee.Checked = False
        ViewCurve.Checked = False
        ViewSuperfici.Checked = False
        ViewCerchi.Checked = False
        ViewArchi.Checked = False
        ViewTesti.Checked = False
        ViewImmagini.Checked = False
        ViewCubi.Checked = False
        ViewSfere.Checked = False
        ViewCilindri.Checked = False
        ViewPiramidi.Checked = False
        ViewConi.Checked = False
        ViewParallelepipedi.Checked = False
        ViewPoliedri.Checked = False
        ViewOggettiComposti.Checked = False

        My.Settings.DisLinee = False
        My.Settings.DisPolilinee = False
        My.Settings.DisCurve = False
        My.Settings.DisSuperfici = False
        My.Settings.DisCerchi = False
        My.Settings.DisArchi = False
        My.Settings.DisTesti = False
        My.Settings.DisImmagini = False
        My.Settings.DisQuote = False
        My.Settings.DisCubi = False
        My.Settings.DisSfere = False
        My.Settings.DisCilindri = False
        My.Settings.DisPiramidi = False
        My.Settings.DisConi = False
        My.Settings.DisParallelepipedi = False
        My.Settings.DisPoliedri = False
        My.Settings.DisOggettiComposti = False

        My.Settings.Save()

        DCglobale.DisLinee = My.Settings.DisLinee
        DCglobale.DisPolilinee = My.Settings.DisPolilinee
        DCglobale.DisCurve = My.Settings.DisCurve
        DCglobale.DisSuperfici = My.Settings.DisSuperfici
        DCglobale.DisCerchi = My.Settings.DisCerchi
        DCglobale.DisArchi = My.Settings.DisArchi
        DCglobale.DisTesti = My.Settings.DisTesti
        DCglobale.DisImmagini = My.Settings.DisImmagini
        DCglobale.DisQuote = My.Settings.DisQuote
        DCglobale.DisCubi = My.Settings.DisCubi
        DCglobale.DisSfere = My.Settings.DisSfere
        DCglobale.DisCilindri = My.Settings.DisCilindri
        DCglobale.DisPiramidi = My.Settings.DisPiramidi
        DCglobale.DisConi = My.Settings.DisConi
        DCglobale.DisParallelepipedi = My.Settings.DisParallelepipedi
        DCglobale.DisPoliedri = My.Settings.DisPoliedri
        DCglobale.DisOggettiComposti = My.Settings.DisOggettiComposti

        TSvisibilita.ShowDropDown()
        refreshDraw()
    End Sub

    Private Sub TSDatabase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSDatabase.Click
        ' An empty NomeProgetto means no project is open, so the database window is not shown at
        ' all.
        If NomeProgetto = "" Then
            MessageBox.Show("Prima di aprire il Database, devi aprire o creare un progetto.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Making this form the owner keeps FrmDB above it and minimizes it along with it.
        FrmDB.Owner = Me

        ' A saved width of zero is taken as no stored geometry, so a default is computed over the
        ' left panel. For example, with SplitContainer1.Left 0 and SplitterDistance 300 the width
        ' is 325, and the top sits 30 pixels plus the FlowLayoutPanel1 offset and height below
        ' this form's top.
        If My.Settings.FrmDB_Width = 0 Then
            FrmDB.Left = Me.Left
            FrmDB.Width = SplitContainer1.Left + SplitContainer1.SplitterDistance + 25
            FrmDB.Top = Me.Top + 30 + FlowLayoutPanel1.Top + FlowLayoutPanel1.Height
            FrmDB.Height = Me.Height - FlowLayoutPanel1.Height - 30
        Else
            ' Otherwise the last saved bounds are restored exactly.
            FrmDB.Left = My.Settings.FrmDB_Left
            FrmDB.Top = My.Settings.FrmDB_Top
            FrmDB.Width = My.Settings.FrmDB_Width
            FrmDB.Height = My.Settings.FrmDB_Height
        End If

        ' Negative coordinates are raised to 0 so the window does not open partly off the left or
        ' top screen edge; right and bottom are not clamped.
        If FrmDB.Left < 0 Then FrmDB.Left = 0
        If FrmDB.Top < 0 Then FrmDB.Top = 0

        FrmDB.Show()

    End Sub

    Private Sub FrmDraw_LocationChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.LocationChanged

        ' Moves FrmDB by the same amount this form moved, but only when an FrmDB instance is open.
        ' For example, moving from (100,50) to (130,40) gives a shift of (30,-10), which is added
        ' to FrmDB's location.
        If My.Application.OpenForms.OfType(Of FrmDB).Any Then
            Dim spostamentoX = Me.Location.X - oldLocation.X
            Dim spostamentoY = Me.Location.Y - oldLocation.Y
            FrmDB.Location = New Point(FrmDB.Location.X + spostamentoX, FrmDB.Location.Y + spostamentoY)
        End If

        ' Updated on every move, even with FrmDB closed, so the next shift is measured from the
        ' current position.
        oldLocation = Me.Location
    End Sub

    Private Sub FrmDraw_ResizeBegin(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.ResizeBegin
        ' Stores the size at the start of an interactive resize in the shared oldSize field.
        oldSize = Me.Size
    End Sub

    Private Sub FrmDraw_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Deactivate
        ' Clears TopMost on an open FrmDB when this form loses focus, so it stops covering other
        ' applications' windows.
        If My.Application.OpenForms.OfType(Of FrmDB).Any Then
            FrmDB.TopMost = False
        End If
    End Sub

    Private Sub TSluce_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSluce.Click
        ' Light toggle, same save-copy-redraw pattern as the visibility items.
        My.Settings.LuceAttiva = TSluce.Checked
        My.Settings.Save()

        DCglobale.LuceAttiva = My.Settings.LuceAttiva

        refreshDraw()
    End Sub

    Private Sub TSluce_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TSluce.CheckStateChanged
        Dim tooltips As String = "Luce "

        ' Coordinates are added only when all three are nonzero, so a light at (10;0;5) shows no
        ' position. A light at (1;2;3) that is on gives "Luce P(1;2;3) (ON) [F5]" followed by a
        ' line break.
        If My.Settings.LuceX <> 0 AndAlso My.Settings.LuceY <> 0 AndAlso My.Settings.LuceZ <> 0 Then
            tooltips += "P(" & My.Settings.LuceX & ";" & My.Settings.LuceY & ";" & My.Settings.LuceZ & ") "
        End If

        If TSluce.Checked Then
            tooltips += "(ON) "
        Else
            tooltips += "(OFF) "
        End If

        tooltips += "[F5]"

        TSluce.ToolTipText = tooltips & vbCrLf
    End Sub

    Private Sub TSassi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSassi.Click
        ' Axes toggle, same pattern.
        My.Settings.DisAssi = TSassi.Checked
        My.Settings.Save()

        DCglobale.DisAssi = My.Settings.DisAssi

        refreshDraw()
    End Sub


    Private Sub TSassi_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TSassi.CheckedChanged
        If TSassi.Checked Then
            TSassi.ToolTipText = "Assi (ON) [F6]"
        Else
            TSassi.ToolTipText = "Assi (OFF) [F6]"
        End If
    End Sub

    Private Sub TSgriglia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSgriglia.Click
        ' Grid toggle; the history line is written after the redraw and follows the saved value.
        My.Settings.DisGrid = TSgriglia.Checked
        My.Settings.Save()

        DCglobale.DisGrid = My.Settings.DisGrid

        refreshDraw()

        If My.Settings.DisGrid Then
            ScriviComandoStorico("GRID IS ON" & vbCrLf, Nothing)
        Else
            ScriviComandoStorico("GRID IS OFF" & vbCrLf, Nothing)
        End If
    End Sub


    Private Sub TSgriglia_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TSgriglia.CheckedChanged
        If TSgriglia.Checked Then
            TSgriglia.ToolTipText = "Griglia (ON) [F7]"
        Else
            TSgriglia.ToolTipText = "Griglia (OFF) [F7]"
        End If
    End Sub

    Private Sub TSorto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSorto.Click
        ' Flips the saved setting rather than reading TSorto.Checked, so every click inverts Ortho
        ' whatever the button shows. No redraw follows, and only DCglobale and the history log
        ' change.
        My.Settings.Ortho = Not My.Settings.Ortho()
        My.Settings.Save()

        DCglobale.Ortho = My.Settings.Ortho()
        If My.Settings.Ortho Then
            ScriviComandoStorico("ORTHO IS ON" & vbCrLf, Nothing)
        Else
            ScriviComandoStorico("ORTHO IS OFF" & vbCrLf, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' The tooltip follows the button's Checked state, not My.Settings.Ortho.
    ''' </summary>
    Private Sub TSorto_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TSorto.CheckedChanged
        If TSorto.Checked Then
            TSorto.ToolTipText = "Orto (ON) [F8]"
        Else
            TSorto.ToolTipText = "Orto (OFF) [F8]"
        End If
    End Sub

    Private Sub TSsnap_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSsnap.Click
        ' Snap is flipped from the saved value like Ortho, and the history line reports the grid
        ' step used for snapping when it turns on.
        My.Settings.MuoviOnGrid = Not My.Settings.MuoviOnGrid
        My.Settings.Save()

        DCglobale.MuoviOnGrid = My.Settings.MuoviOnGrid

        If My.Settings.MuoviOnGrid Then
            ScriviComandoStorico("SNAP IS ON (Step is = PassoGriglia = " & My.Settings.passoGrid.ToString & ")" & vbCrLf, Nothing)
        Else
            ScriviComandoStorico("Snap IS OFF" & vbCrLf, Nothing)
        End If

    End Sub


    Private Sub TSsnap_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TSsnap.CheckedChanged
        ' The tooltip follows TSsnap.Checked, not the MuoviOnGrid setting.
        If TSsnap.Checked Then
            TSsnap.ToolTipText = "Snap (ON) [F9]"
        Else
            TSsnap.ToolTipText = "Snap (OFF) [F9]"
        End If
    End Sub

    Private Sub SplitContainer2_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles SplitContainer2.Resize
        ' Keeps the horizontal scrollbar from running under the vertical one. For example, a
        ' 800-pixel container with a 17-pixel vertical bar gives 800 - 17 - 2 = 781.
        HScrollBarOriz.Width = SplitContainer2.Width - VScrollBarVert.Width - 2
    End Sub


End Class
