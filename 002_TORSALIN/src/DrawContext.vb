''' <summary>
''' Stato di vista e di disegno: superficie, trasformazione, cursore, griglia, luce, visibilità per tipo e
''' stili predefiniti. Sono campi pubblici: FrmDraw vi copia le impostazioni del programma per nome
''' (riflessione), quindi nomi e tipi coincidono con quelli di My.Settings.
''' </summary>
Public Class DrawContext
    ' Superficie di disegno
    Public Output As Graphics
    Public area As Size
    Public RichText As System.Windows.Forms.RichTextBox

    ' Trasformazione di vista
    Public X0 As Single
    Public Y0 As Single
    Public Z0 As Single
    Public angRotX As Single
    Public angRotY As Single
    Public angRotZ As Single
    Public percZoom As Single = 20
    Public TipoVista As String = "AssonometriaSW"
    Public Ortho As Boolean

    ' Mouse e cursore
    Public posCursore As PointF
    Public lastMousePos As Point
    Public isDragging As Boolean
    Public shiftPressed As Boolean
    Public ctrlPressed As Boolean
    Public xMouse As Single = -10
    Public yMouse As Single = -10
    Public MuoviOnGrid As Boolean
    Public DimensCursore As Single = 20
    Public ColoreCursore As Color = Color.Black
    Public ImgCursoreRuotaZ As Image
    Public ImgCursoreRuotaMan As Image

    ' Griglia e assi
    Public passoGrid As Single = 1
    Public xGridMin As Single = -30
    Public yGridMin As Single = -30
    Public xGridMax As Single = 30
    Public yGridMax As Single = 30
    Public zGrid As Single
    Public DisGrid As Boolean = True
    Public DisAssi As Boolean = True
    Public ColoreGrid As Color = Color.LightGray
    Public Colore0Grid As Color = Color.Gray

    ' Estensione della scena
    Public xMin As Single
    Public xMax As Single
    Public yMin As Single
    Public yMax As Single
    Public zMin As Single
    Public zMax As Single

    ' Luce e ombre
    Public LuceAttiva As Boolean
    Public LuceX As Single
    Public LuceY As Single
    Public LuceZ As Single
    Public MaxIntensitaLuce As Single = 1
    Public MinIntensitaLuce As Single = 0.1
    Public OmbraTerraAttiva As Boolean
    Public OmbraOggettiAttiva As Boolean
    Public DisPuntoLuce As Boolean
    Public ColoreSfondo As Color = Color.White

    ' Visibilità per tipo
    Public DisLinee As Boolean = True
    Public DisPolilinee As Boolean = True
    Public DisCurve As Boolean = True
    Public DisSuperfici As Boolean = True
    Public DisCerchi As Boolean = True
    Public DisArchi As Boolean = True
    Public DisTesti As Boolean = True
    Public DisImmagini As Boolean = True
    Public DisQuote As Boolean = True
    Public DisCubi As Boolean = True
    Public DisSfere As Boolean = True
    Public DisCilindri As Boolean = True
    Public DisPiramidi As Boolean = True
    Public DisConi As Boolean = True
    Public DisParallelepipedi As Boolean = True
    Public DisPoliedri As Boolean = True
    Public DisOggettiComposti As Boolean = True

    ' Stili predefiniti dei nuovi oggetti
    Public ColoreLinee As Color = Color.Black
    Public SpessoreLinee As Single = 0.05
    Public TipoLinee As String = "Continua"
    Public ColorePolilinee As Color = Color.Black
    Public SpessorePolilinee As Single = 0.05
    Public TipoPolilinee As String = "Continua"
    Public TipoLineaArchi As String = "Continua"
    Public ColoreLineaArchi As Color = Color.Black
    Public SpessoreLineaArchi As Single = 0.05
    Public TipoLineaCerchi As String = "Continua"
    Public ColoreLineaCerchi As Color = Color.Black
    Public SpessoreLineaCerchi As Single = 0.05
    Public TipoLineaCurve As String = "Continua"
    Public ColoreLineaCurve As Color = Color.Black
    Public SpessoreLineaCurve As Single = 0.05
    Public TipoLineaSuperfici As String = "Continua"
    Public ColoreLineaSuperfici As Color = Color.Black
    Public SpessoreLineaSuperfici As Single = 0.05
    Public ColoreFacceLaterali As Color = Color.Yellow
    Public ColoreFacceSuperiori As Color = Color.Black
    Public ColoreFacceInferiori As Color = Color.Black
    Public CampituraOggetti As String = "Opaco"
    Public ImmagineOggetti As String = ""
    Public ImageLayout As String = "Stira"
    Public FacceNonVisibili As Boolean
    Public disLineeCostrOggetti As Boolean

    ' Numeri dei vertici, testo, debug
    Public CarattereNvertici As Font = New Font("Segoe UI", 8)
    Public VisualizzaNvertici As String = "NO"
    Public ScriviCoordVertici As Boolean
    Public ShowDebug As Boolean
    Public TextAlwaysOr As Boolean

    ''' <summary>Ruota il punto con la vista di questo contesto e lo proietta sullo schermo.</summary>
    Public Function WorldToScreen(p As Point3D) As PointF
        Return Proietta(Ruota3Dglobale(p, Me), Me)
    End Function
End Class
