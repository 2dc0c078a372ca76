' Holds module-wide state shared across the program (a redraw flag, a click counter, a single
' CardComandi instance, a string and a zoom threshold) plus UI helpers. AggiornaColoriControlli
' walks a control tree recursively, recoloring common controls, tool strips and grids. It hands
' nested menu items to AggiornaColoriDropDownItems, which recurses through dropdown levels.
' CopiaInDirFileImage brings a chosen image into the DirFileImage folder and reports failures
' through a message box.
Partial Module ModDraw3D

    Public Redraw As Boolean = True
    Public clickSin As Integer = 0
    Public CardCmd As New CardComandi
    Public SetPointCardCmd As String = ""

    Public percZoomMin As Double = 0.01 'soglia di percentZoom
    Public Sub AggiornaColoriControlli(ByVal parent As Control, ByVal bgColor As Color, ByVal fgColor As Color)
        ' This is checked on every recursive call, so any CardComandi met in the tree has all its
        ' descendants left with their own colors.
        If TypeOf parent Is CardComandi Then Exit Sub
        For Each ctrl As Control In parent.Controls
            ' Select Case True runs only the first matching branch; a control matching none, such
            ' as a Panel, is not recolored, but its children still are by the recursion below.
            Select Case True
                Case TypeOf ctrl Is TextBox,
                     TypeOf ctrl Is Label,
                     TypeOf ctrl Is Button,
                     TypeOf ctrl Is ComboBox,
                     TypeOf ctrl Is CheckBox,
                     TypeOf ctrl Is RadioButton,
                     TypeOf ctrl Is ListBox,
                     TypeOf ctrl Is ScrollBar,
                     TypeOf ctrl Is GroupBox,
                     TypeOf ctrl Is TreeView,
                     TypeOf ctrl Is System.Windows.Forms.RichTextBox

                    ctrl.BackColor = bgColor
                    ctrl.ForeColor = fgColor

                Case TypeOf ctrl Is ToolStrip
                    Dim ts As ToolStrip = CType(ctrl, ToolStrip)
                    ts.BackColor = bgColor
                    ts.ForeColor = fgColor

                    For Each item As ToolStripItem In ts.Items
                        ' Top-level tool strip items get only ForeColor and inherit the strip's
                        ' background, while nested dropdown items get both colors.
                        item.ForeColor = fgColor
                        If TypeOf item Is ToolStripDropDownItem Then
                            AggiornaColoriDropDownItems(CType(item, ToolStripDropDownItem).DropDownItems, bgColor, fgColor)
                        End If
                    Next

                Case TypeOf ctrl Is DataGridView
                    Dim dgv As DataGridView = CType(ctrl, DataGridView)
                    dgv.BackgroundColor = bgColor
                    dgv.DefaultCellStyle.BackColor = bgColor
                    dgv.DefaultCellStyle.ForeColor = fgColor
                    ' Selection colors equal the normal ones, so selected cells look the same as
                    ' unselected cells.
                    dgv.DefaultCellStyle.SelectionBackColor = bgColor
                    dgv.DefaultCellStyle.SelectionForeColor = fgColor
                    dgv.ColumnHeadersDefaultCellStyle.BackColor = bgColor
                    dgv.ColumnHeadersDefaultCellStyle.ForeColor = fgColor
                    dgv.RowHeadersDefaultCellStyle.BackColor = bgColor
                    dgv.RowHeadersDefaultCellStyle.ForeColor = fgColor
                    dgv.AlternatingRowsDefaultCellStyle.BackColor = bgColor
                    dgv.AlternatingRowsDefaultCellStyle.ForeColor = fgColor
                    dgv.AlternatingRowsDefaultCellStyle.SelectionBackColor = bgColor
                    dgv.AlternatingRowsDefaultCellStyle.SelectionForeColor = fgColor
                    ' Without this, visual styles would override the header colors set above.
                    dgv.EnableHeadersVisualStyles = False

            End Select

            ' Recursion runs after recoloring, so a GroupBox is colored first and then its
            ' children.
            If ctrl.HasChildren Then
                AggiornaColoriControlli(ctrl, bgColor, fgColor)
            End If
        Next
    End Sub

    Private Sub AggiornaColoriDropDownItems(ByVal items As ToolStripItemCollection, ByVal bgColor As Color, ByVal fgColor As Color)

        For Each item As ToolStripItem In items
            item.BackColor = bgColor
            item.ForeColor = fgColor
            If TypeOf item Is ToolStripDropDownItem Then
                AggiornaColoriDropDownItems(CType(item, ToolStripDropDownItem).DropDownItems, bgColor, fgColor)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies an image picked in a file dialog into DirFileImage under its bare name, overwriting a
    ''' file of that name, unless it already is that file. A failed copy is shown to the user and
    ''' gives False, so the caller keeps its previous image name.
    ''' </summary>
    Public Function CopiaInDirFileImage(fileScelto As String, titolo As String) As Boolean
        ' Plain concatenation, so DirFileImage must end with a separator, e.g. "C:\img\" +
        ' "a.png".
        Dim destinazione As String = DirFileImage + IO.Path.GetFileName(fileScelto)
        Try
            ' GetFullPath resolves relative forms, and the comparison ignores case, so
            ' "..\IMG\A.PNG" still matches the destination.
            If Not String.Equals(IO.Path.GetFullPath(fileScelto), IO.Path.GetFullPath(destinazione), StringComparison.OrdinalIgnoreCase) Then
                My.Computer.FileSystem.CopyFile(fileScelto, destinazione, True)
            End If
            ' True is returned whether or not a copy actually took place.
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, titolo)
            Return False
        End Try
    End Function

End Module
