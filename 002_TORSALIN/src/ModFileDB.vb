' Manages the SQLite project file: it opens a shared connection to the file named by NomeProgetto
' and can build the full drawing schema inside that file. ApriConnessione replaces the module-wide
' cnn with a freshly opened connection. CreaDatabaseProgetto works on its own short-lived
' connection and leaves cnn untouched, so the two routines can be called in either order.
' NomeProgetto must hold the file path before either routine runs, since both put it directly into
' the connection string. Neither routine lets an exception escape: the opener reports failure
' through a Boolean and a ByRef message, and the creator through a message box.
Imports System.Data.SQLite

Partial Public Module ModFileDB

    ''' <summary>
    ''' Module-wide message field. Inside ApriConnessione, the ByRef parameter of the same name
    ''' hides this field, so the function writes this field only when a caller passes it as the
    ''' argument.
    ''' </summary>
    Public MsgErr As String

    ''' <summary>
    ''' Path of the SQLite file, inserted as-is after "Data Source=" by both routines. For example,
    ''' C:\Progetti\casa.db gives "Data Source=C:\Progetti\casa.db;Version=3;". It has to be
    ''' assigned before either routine is called.
    ''' </summary>
    Public NomeProgetto As String
    ''' <summary>
    ''' Shared connection for the rest of the program. It starts with no connection string, so it
    ''' becomes usable only after ApriConnessione replaces it with an opened connection to
    ''' NomeProgetto.
    ''' </summary>
    Public cnn As New SQLiteConnection

    ''' <summary>
    ''' Returns True once cnn refers to a newly opened connection to NomeProgetto. Returns False
    ''' with the exception text placed in the caller's MsgErr argument. On success the argument is
    ''' not cleared, so a message left from an earlier failure is still there after a True result.
    ''' </summary>
    Public Function ApriConnessione(ByRef MsgErr As String) As Boolean
        ' Every failure is caught below, from closing the previous connection to opening the new
        ' one. Callers must therefore check the Boolean result rather than wait for an exception.
        Try
            ' 1. Costruisce la stringa di connessione SQLite
            Dim connStr As String = "Data Source=" & NomeProgetto & ";Version=3;"

            ' 2. Se già connesso, chiudilo e rilascia la risorsa
            If Not cnn Is Nothing Then
                ' Closing the previous connection releases the file it held. Switching
                ' NomeProgetto to another project and calling again therefore does not leave the
                ' old file open alongside the new one.
                cnn.Close()
                ' A disposed connection cannot be opened again. That is why a new SQLiteConnection
                ' is constructed below instead of reusing the old object with a different
                ' connection string.
                cnn.Dispose()
                ' With the reference cleared, an exception from the constructor below leaves cnn
                ' as Nothing rather than pointing at a disposed object. An exception from Close or
                ' Dispose leaves cnn on the old object.
                cnn = Nothing
            End If

            ' 3. Ricrea e apre la connessione
            cnn = New SQLiteConnection(connStr)
            ' cnn is assigned before Open runs. If Open throws, cnn therefore holds the new but
            ' unopened connection, and after a False result it must not be used for queries. With
            ' System.Data.SQLite's default settings, a missing file is created here rather than
            ' reported as an error.
            cnn.Open()

            ' Connessione riuscita
            Return True

        Catch ex As Exception
            ' In caso di errore, salva il messaggio e ritorna False
            MsgErr = ex.Message
            ' This is the only place a message is written, and it goes to the ByRef parameter. The
            ' value returns to the caller's variable only when the function exits.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates every drawing table in the file named by NomeProgetto. Each drawable kind has its
    ''' own table with an autoincrement ID, an IdOggettoPadre column, its geometry and style
    ''' columns, and ZOrder and Hide defaulting to 0. Point lists are kept in child tables
    ''' (PuntiPolilinea, VerticiSuperficie, VerticiPoliedro) with an owner ID column and an Indice
    ''' column. FaccePoliedro keeps each face's vertices in one TEXT column. No foreign keys are
    ''' declared, so rows that belong together are linked only by the values the program writes.
    ''' </summary>
    Public Sub CreaDatabaseProgetto()
        ' The statements use plain CREATE TABLE without IF NOT EXISTS. Run against a file that
        ' already holds the schema, the first statement (Linee) throws, the error dialog appears,
        ' and no later statement runs. Existing tables are neither altered nor recreated.
        Try
            ' Stringa SQL con tutte le tabelle da creare
            Dim sqlCreateDb As String = "CREATE TABLE Linee (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    X1 REAL," & vbCrLf &
            "    Y1 REAL," & vbCrLf &
            "    Z1 REAL," & vbCrLf &
            "    X2 REAL," & vbCrLf &
            "    Y2 REAL," & vbCrLf &
            "    Z2 REAL," & vbCrLf &
            "    Colore TEXT," & vbCrLf &
            "    Spessore REAL," & vbCrLf &
            "    TipoTratteggio TEXT," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0,    " & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0    " & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Polilinee (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    Colore TEXT," & vbCrLf &
            "    Spessore REAL," & vbCrLf &
            "    TipoTratteggio TEXT," & vbCrLf &
            "    Raccordo TEXT," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE PuntiPolilinea (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdPolilinea Integer," & vbCrLf &
            "    Indice INTEGER," & vbCrLf &
            "    X REAL," & vbCrLf &
            "    Y REAL," & vbCrLf &
            "    Z REAL" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Curve (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    ColoreLinea TEXT," & vbCrLf &
            "    TipoLinea Text," & vbCrLf &
            "    SpessoreLinea REAL," & vbCrLf &
            "    TipoCurva Text," & vbCrLf &
            "    Xa REAL," & vbCrLf &
            "    Ya REAL," & vbCrLf &
            "    Za REAL," & vbCrLf &
            "    ExprX Text," & vbCrLf &
            "    ExprY Text," & vbCrLf &
            "    ExprZ Text," & vbCrLf &
            "    S0 REAL," & vbCrLf &
            "    S1 REAL," & vbCrLf &
            "    DS REAL," & vbCrLf &
            "    Parametri STRING," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Superfici (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    ColoreLinea TEXT," & vbCrLf &
            "    TipoLinea Text," & vbCrLf &
            "    SpessoreLinea REAL," & vbCrLf &
            "    Campitura Text," & vbCrLf &
            "    ColoreRiempimento TEXT," & vbCrLf &
            "    Immagine Text," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE VerticiSuperficie (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdSuperficie Integer," & vbCrLf &
            "    Indice INTEGER," & vbCrLf &
            "    X REAL," & vbCrLf &
            "    Y REAL," & vbCrLf &
            "    Z REAL," & vbCrLf &
            "    isInterno INTEGER" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Cerchi (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    CentroX REAL," & vbCrLf &
            "    CentroY REAL," & vbCrLf &
            "    CentroZ REAL," & vbCrLf &
            "    Raggio REAL," & vbCrLf &
            "    Alfa REAL," & vbCrLf &
            "    Beta REAL," & vbCrLf &
            "    Gamma REAL," & vbCrLf &
            "    TipoLinea Text," & vbCrLf &
            "    ColoreLinea TEXT," & vbCrLf &
            "    SpessoreLinea REAL," & vbCrLf &
            "    Campitura TEXT," & vbCrLf &
            "    ColoreRiempimento Text," & vbCrLf &
            "    Immagine TEXT," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Archi (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    CentroX REAL," & vbCrLf &
            "    CentroY REAL," & vbCrLf &
            "    CentroZ REAL," & vbCrLf &
            "    PuntoInizioX REAL," & vbCrLf &
            "    PuntoInizioY REAL," & vbCrLf &
            "    PuntoInizioZ REAL," & vbCrLf &
            "    PuntoFineX REAL," & vbCrLf &
            "    PuntoFineY REAL," & vbCrLf &
            "    PuntoFineZ REAL," & vbCrLf &
            "    TipoLinea Text," & vbCrLf &
            "    ColoreLinea TEXT," & vbCrLf &
            "    SpessoreLinea REAL," & vbCrLf &
            "    Campitura TEXT," & vbCrLf &
            "    ColoreRiempimento Text," & vbCrLf &
            "    Immagine TEXT," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Testi (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    PosizioneX REAL," & vbCrLf &
            "    PosizioneY REAL," & vbCrLf &
            "    PosizioneZ REAL," & vbCrLf &
            "    Alfa REAL," & vbCrLf &
            "    Beta REAL," & vbCrLf &
            "    Gamma REAL," & vbCrLf &
            "    nCarRiga        INTEGER NOT NULL DEFAULT 0,   " & vbCrLf &
            "    Interlinea      REAL    NOT NULL DEFAULT 0," & vbCrLf &
            "    FontName        TEXT    NOT NULL DEFAULT 'Arial'," & vbCrLf &
            "    FontSize        REAL    NOT NULL DEFAULT 8.0," & vbCrLf &
            "    FontStyle       INTEGER NOT NULL DEFAULT 0,     " & vbCrLf &
            "    Contenuto TEXT," & vbCrLf &
            "    Colore TEXT," & vbCrLf &
            "    SfondoOpaco INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ColoreSfondo TEXT," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Immagini (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    NomeFile TEXT," & vbCrLf &
            "    PosX REAL," & vbCrLf &
            "    PosY REAL," & vbCrLf &
            "    PosZ REAL," & vbCrLf &
            "    Alfa REAL," & vbCrLf &
            "    Beta REAL," & vbCrLf &
            "    Gamma REAL," & vbCrLf &
            "    ScalaX REAL," & vbCrLf &
            "    ScalaY REAL," & vbCrLf &
            "    AngTrama REAL," & vbCrLf &
            "    Larghezza REAL," & vbCrLf &
            "    Altezza REAL," & vbCrLf &
            "    Layout TEXT," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Quote (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    X1 REAL," & vbCrLf &
            "    Y1 REAL," & vbCrLf &
            "    Z1 REAL," & vbCrLf &
            "    X2 REAL," & vbCrLf &
            "    Y2 REAL," & vbCrLf &
            "    Z2 REAL," & vbCrLf &
            "    TestoQuota TEXT," & vbCrLf &
            "    Stile TEXT," & vbCrLf &
            "    Dimensione REAL NOT NULL DEFAULT 1.0," & vbCrLf &
            "    Angolo REAL NOT NULL DEFAULT 0," & vbCrLf &
            "    Colore TEXT," & vbCrLf &
            "    FontName TEXT NOT NULL DEFAULT 'Arial'," & vbCrLf &
            "    FontSize REAL NOT NULL DEFAULT 8.25," & vbCrLf &
            "    FontStyle INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Cubi (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    PosizioneX REAL," & vbCrLf &
            "    PosizioneY REAL," & vbCrLf &
            "    PosizioneZ REAL," & vbCrLf &
            "    Alfa REAL," & vbCrLf &
            "    Beta REAL," & vbCrLf &
            "    Gamma REAL," & vbCrLf &
            "    Lato REAL," & vbCrLf &
            "    ColoreBaseInferiore Text," & vbCrLf &
            "    ColoreBaseSuperiore TEXT," & vbCrLf &
            "    ColoreLati Text," & vbCrLf &
            "    Campitura TEXT," & vbCrLf &
            "    Immagine Text," & vbCrLf &
            "    MostraFacceNascoste INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Sfere (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    CentroX REAL," & vbCrLf &
            "    CentroY REAL," & vbCrLf &
            "    CentroZ REAL," & vbCrLf &
            "    Raggio REAL," & vbCrLf &
            "    Colore TEXT," & vbCrLf &
            "    Campitura Text," & vbCrLf &
            "    Immagine TEXT," & vbCrLf &
            "    MostraFacceNascoste INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    DisegnaLineeCostruzione INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Cilindri (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    Punto1X REAL," & vbCrLf &
            "    Punto1Y REAL," & vbCrLf &
            "    Punto1Z REAL," & vbCrLf &
            "    Punto2X REAL," & vbCrLf &
            "    Punto2Y REAL," & vbCrLf &
            "    Punto2Z REAL," & vbCrLf &
            "    Raggio REAL," & vbCrLf &
            "    ColoreBaseInferiore Text," & vbCrLf &
            "    ColoreBaseSuperiore TEXT," & vbCrLf &
            "    ColoreLati Text," & vbCrLf &
            "    Campitura TEXT," & vbCrLf &
            "    Immagine Text," & vbCrLf &
            "    DisegnaLineeCostruzione INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    MostraFacceNascoste INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Parallelepipedi (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    PosizioneX REAL," & vbCrLf &
            "    PosizioneY REAL," & vbCrLf &
            "    PosizioneZ REAL," & vbCrLf &
            "    Lunghezza REAL," & vbCrLf &
            "    Larghezza REAL," & vbCrLf &
            "    Altezza REAL," & vbCrLf &
            "    Alfa REAL," & vbCrLf &
            "    Beta REAL," & vbCrLf &
            "    Gamma REAL," & vbCrLf &
            "    ColoreBaseInferiore Text," & vbCrLf &
            "    ColoreBaseSuperiore TEXT," & vbCrLf &
            "    ColoreLati Text," & vbCrLf &
            "    Campitura TEXT," & vbCrLf &
            "    Immagine Text," & vbCrLf &
            "    MostraFacceNascoste INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Piramidi (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    CentroBaseX REAL," & vbCrLf &
            "    CentroBaseY REAL," & vbCrLf &
            "    CentroBaseZ REAL," & vbCrLf &
            "    VerticeX REAL," & vbCrLf &
            "    VerticeY REAL," & vbCrLf &
            "    VerticeZ REAL," & vbCrLf &
            "    BaseLato REAL," & vbCrLf &
            "    Angolo REAL," & vbCrLf &
            "    ColoreBase Text," & vbCrLf &
            "    ColoreLati TEXT," & vbCrLf &
            "    Campitura Text," & vbCrLf &
            "    Immagine TEXT," & vbCrLf &
            "    MostraFacceNascoste INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Coni (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    CentroBaseX REAL," & vbCrLf &
            "    CentroBaseY REAL," & vbCrLf &
            "    CentroBaseZ REAL," & vbCrLf &
            "    VerticeX REAL," & vbCrLf &
            "    VerticeY REAL," & vbCrLf &
            "    VerticeZ REAL," & vbCrLf &
            "    Raggio REAL," & vbCrLf &
            "    ColoreBase Text," & vbCrLf &
            "    ColoreLaterale TEXT," & vbCrLf &
            "    Campitura Text," & vbCrLf &
            "    Immagine TEXT," & vbCrLf &
            "    DisegnaLineeCostruzione INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    MostraFacceNascoste INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE Poliedri (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    Descrizione Text," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    Alfa REAL," & vbCrLf &
            "    Beta REAL," & vbCrLf &
            "    Gamma REAL," & vbCrLf &
            "    Colore TEXT," & vbCrLf &
            "    Campitura Text," & vbCrLf &
            "    Immagine TEXT," & vbCrLf &
            "    MostraFacceNascoste INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE VerticiPoliedro (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdPoliedro Integer," & vbCrLf &
            "    Indice INTEGER," & vbCrLf &
            "    X REAL," & vbCrLf &
            "    Y REAL," & vbCrLf &
            "    Z REAL" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE FaccePoliedro (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    IdPoliedro Integer," & vbCrLf &
            "    Vertici TEXT" & vbCrLf &
            ");" & vbCrLf &
            "CREATE TABLE OggettiComposti (" & vbCrLf &
            "    ID Integer PRIMARY KEY AUTOINCREMENT," & vbCrLf &
            "    Descrizione Text," & vbCrLf &
            "    IdOggettoPadre Integer," & vbCrLf &
            "    CentroX REAL," & vbCrLf &
            "    CentroY REAL," & vbCrLf &
            "    CentroZ REAL," & vbCrLf &
            "    Alfa REAL," & vbCrLf &
            "    Beta REAL," & vbCrLf &
            "    Gamma REAL," & vbCrLf &
            "    ZOrder INTEGER NOT NULL DEFAULT 0," & vbCrLf &
            "    Hide INTEGER NOT NULL DEFAULT 0" & vbCrLf &
            ");" & vbCrLf

            ' Apertura della connessione e creazione del database/tabelle
            Using conn As New SQLiteConnection("Data Source=" & NomeProgetto & ";Version=3;")
                ' A local connection is used instead of cnn, so this routine does not depend on
                ' ApriConnessione having succeeded. The Using block closes the file when the block
                ' ends or an exception leaves it, and cnn is neither opened nor changed here.
                conn.Open()

                ' Esegue ogni istruzione separatamente (split per ';')
                Dim commands As String() = sqlCreateDb.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
                ' Statements run one at a time with no enclosing transaction. If statement five
                ' fails, for example, the four tables created before it stay in the file, and the
                ' remaining statements are skipped when control jumps to Catch.
                For Each cmdText As String In commands
                    ' Splitting on ';' keeps each CREATE TABLE whole because no text inside a
                    ' statement contains a semicolon of its own. The split gives 21 statements
                    ' plus a final piece that holds only the trailing vbCrLf.
                    Dim trimmedCmd As String = cmdText.Trim()
                    ' RemoveEmptyEntries drops only zero-length pieces, so the trailing piece made
                    ' of vbCrLf survives the split. After Trim that piece becomes empty, and this
                    ' check skips it instead of sending a blank command to SQLite.
                    If trimmedCmd <> "" Then
                        ' Each command is built on the same local connection and disposed as soon
                        ' as its statement has run, so only one command object exists at a time.
                        Using cmd As New SQLiteCommand(trimmedCmd, conn)
                            ' The returned row count is ignored. A CREATE TABLE statement reports
                            ' no changed rows, and any failure surfaces as an exception instead.
                            cmd.ExecuteNonQuery()
                        End Using
                    End If
                Next
            End Using


        Catch ex As Exception
            ' The exception is shown and then swallowed, and the Sub returns normally with no
            ' result. The caller can therefore learn about a failed creation only through this
            ' dialog; MsgErr is not set on this path.
            MsgBox("Errore: " & ex.Message, vbCritical, "Creazione File")
        End Try
    End Sub

End Module
