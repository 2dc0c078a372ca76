' Lets the user fill a curve's parametric equations X(s), Y(s), Z(s) from three templates (a
' cylindrical helix, a conical helix and a sinusoid), list its vertices, check its range data and
' copy it to the clipboard. BtnEqTipo_Click reloads the template panel from the pipe-delimited
' Curva.Parametri string. The TextChanged and axis-radio handlers then rebuild the equation
' strings through ScriviEquazioniElica2/3, which work only while PanelEqTipo is visible. Bad input
' makes them write a message and disable the apply button. The apply buttons copy the equations
' into txtXs/txtYs/txtZs, rewrite Curva.Parametri with the same keys the loader reads, set
' datiModificati and repaint PicCurva.
Imports TORSALIN
Imports TORSALIN.ModD3d25
Imports System.Math
Imports Draw3d_Net9.ScriptSimula

Partial Public Class FrmCurva
    Inherits System.Windows.Forms.Form

#Region "Equazioni Tipo"


    ''' <summary>
    ''' Opens the template panel prefilled from the curve's stored parameters, then highlights,
    ''' enables and scrolls to the panel that matches the stored template. An unknown or missing
    ''' template name fills nothing and highlights no panel, but the panel is still shown.
    ''' </summary>
    Private Sub BtnEqTipo_Click(sender As Object, e As EventArgs) Handles BtnEqTipo.Click
        ' Curva.Parametri holds "|Key=value" pairs written by BtnElica2_Click and BtnElica3_Click.
        ' EqTipo picks which group of controls is refilled.
        Dim EqTipo As String = Estrai_Valore("|EqTipo=", Curva.Parametri)

        Select Case EqTipo
            Case "Elica Cilindrica"
                Dim Raggio As String
                Dim Passo As String
                Dim Asse As String

                Raggio = Estrai_Valore("|R=", Curva.Parametri)
                Passo = Estrai_Valore("|H=", Curva.Parametri)
                Asse = Estrai_Valore("|Asse=", Curva.Parametri)

                ' A missing or non-numeric stored value is shown as "0" rather than left blank.
                ' The same holds for every numeric field below.
                If IsNumeric(Raggio) Then
                    TxtRaggioElica1.Text = Raggio
                Else
                    TxtRaggioElica1.Text = 0
                End If

                If IsNumeric(Passo) Then
                    TxtPassoElica1.Text = Passo
                Else
                    TxtPassoElica1.Text = 0
                End If

                ' Any axis other than "X" or "Y", including an empty one, selects Z.
                If Asse = "X" Then
                    RdbXElica1.Checked = True
                ElseIf Asse = "Y" Then
                    RdbYElica1.Checked = True
                Else
                    RdbZElica1.Checked = True
                End If


                ' The stored equations are written after the parameter boxes. If a parameter's
                ' TextChanged handler did rebuild the equations, these lines still leave the saved
                ' text on screen.
                TxtEqXElica1.Text = Estrai_Valore("|X(s)=", Curva.Parametri)
                TxtEqYElica1.Text = Estrai_Valore("|Y(s)=", Curva.Parametri)
                TxtEqZElica1.Text = Estrai_Valore("|Z(s)=", Curva.Parametri)

            Case "Elica Conica"
                Dim Raggio0 As String
                Dim Raggio1 As String
                Dim Passo As String
                Dim Asse As String

                Raggio0 = Estrai_Valore("|R0=", Curva.Parametri)
                Raggio1 = Estrai_Valore("|R1=", Curva.Parametri)
                Passo = Estrai_Valore("|H=", Curva.Parametri)
                Asse = Estrai_Valore("|Asse=", Curva.Parametri)

                If IsNumeric(Raggio0) Then
                    TxtRaggio0Elica2.Text = Raggio0
                Else
                    TxtRaggio0Elica2.Text = 0
                End If

                If IsNumeric(Raggio1) Then
                    TxtRaggio1Elica2.Text = Raggio1
                Else
                    TxtRaggio1Elica2.Text = 0
                End If

                If IsNumeric(Passo) Then
                    TxtPassoElica2.Text = Passo
                Else
                    TxtPassoElica2.Text = 0
                End If

                If Asse = "X" Then
                    RdbXElica2.Checked = True
                ElseIf Asse = "Y" Then
                    RdbYElica2.Checked = True
                Else
                    RdbZElica2.Checked = True
                End If

                ' The conical formula divides by s1, so it starts from the curve's current upper
                ' bound S1.
                txtS1elica2.Text = TxtS1.Text

                TxtEqXElica2.Text = Estrai_Valore("|X(s)=", Curva.Parametri)
                TxtEqYElica2.Text = Estrai_Valore("|Y(s)=", Curva.Parametri)
                TxtEqZElica2.Text = Estrai_Valore("|Z(s)=", Curva.Parametri)


            Case "Sinusoidale"
                Dim A As String
                Dim B As String
                Dim L As String
                Dim Asse As String

                A = Estrai_Valore("|A=", Curva.Parametri)
                B = Estrai_Valore("|B=", Curva.Parametri)
                L = Estrai_Valore("|L=", Curva.Parametri)
                Asse = Estrai_Valore("|Asse=", Curva.Parametri)

                If IsNumeric(A) Then
                    TxtAelica3.Text = A
                Else
                    TxtAelica3.Text = 0
                End If

                If IsNumeric(B) Then
                    TxtBelica3.Text = B
                Else
                    TxtBelica3.Text = 0
                End If

                If IsNumeric(L) Then
                    TxtLelica3.Text = L
                Else
                    TxtLelica3.Text = 0
                End If

                If Asse = "X" Then
                    RdbXElica3.Checked = True
                ElseIf Asse = "Y" Then
                    RdbYElica3.Checked = True
                Else
                    RdbZElica3.Checked = True
                End If

                TxtEqXElica3.Text = Estrai_Valore("|X(s)=", Curva.Parametri)
                TxtEqYElica3.Text = Estrai_Valore("|Y(s)=", Curva.Parametri)
                TxtEqZElica3.Text = Estrai_Valore("|Z(s)=", Curva.Parametri)


        End Select
        ' Filling the boxes above fires their TextChanged handlers while the panel is still
        ' hidden. Those handlers return at once, so the saved equations are not regenerated during
        ' the load.
        PanelEqTipo.Visible = True

        FlowLayoutPanel1.PerformLayout()
        ' All three panels are reset first, so only the current template keeps the highlight.
        PanelEqTipo1.BackColor = Color.Transparent
        PanelEqTipo2.BackColor = Color.Transparent
        PanelEqTipo3.BackColor = Color.Transparent


        Select Case EqTipo
            Case "Elica Cilindrica"
                BtnEqTipo1.Enabled = True
                FlowLayoutPanel1.ScrollControlIntoView(PanelEqTipo1)
                PanelEqTipo1.BackColor = Color.LightYellow
            Case "Elica Conica"
                BtnEqTipo2.Enabled = True
                FlowLayoutPanel1.ScrollControlIntoView(PanelEqTipo2)
                PanelEqTipo2.BackColor = Color.LightYellow
            Case "Sinusoidale"
                BtnEqTipo3.Enabled = True
                FlowLayoutPanel1.ScrollControlIntoView(PanelEqTipo3)
                PanelEqTipo3.BackColor = Color.LightYellow

        End Select


    End Sub

#Region "Elica Cilindrica"

    ''' <summary>
    ''' This is a press-and-hold preview: the thumbnail's image fills PicAnteprima until the mouse
    ''' button is released.
    ''' </summary>
    Private Sub PicElica1_MouseDown(sender As Object, e As MouseEventArgs) Handles PicElica1.MouseDown
        PicAnteprima.BackgroundImage = PicElica1.BackgroundImage
        PicAnteprima.Visible = True
    End Sub

    Private Sub PicElica1_Click(sender As Object, e As EventArgs) Handles PicElica1.Click

    End Sub

    Private Sub PicElica1_MouseUp(sender As Object, e As MouseEventArgs) Handles PicElica1.MouseUp
        PicAnteprima.Visible = False
    End Sub



#End Region


    ''' <summary>
    ''' The border gives hover feedback on the close icon and is removed on leave.
    ''' </summary>
    Private Sub PicCloseEqTipo_MouseLeave(sender As Object, e As EventArgs) Handles PicCloseEqTipo.MouseLeave
        PicCloseEqTipo.BorderStyle = BorderStyle.None
    End Sub


    Private Sub PicCloseEqTipo_MouseHover(sender As Object, e As EventArgs) Handles PicCloseEqTipo.MouseHover
        PicCloseEqTipo.BorderStyle = BorderStyle.FixedSingle
    End Sub


#Region "Elica Conica"

    Private Sub TxtRaggio0Elica2_TextChanged(sender As Object, e As EventArgs) Handles TxtRaggio0Elica2.TextChanged
        ScriviEquazioniElica2()
    End Sub

    Private Sub TxtRaggio1Elica2_TextChanged(sender As Object, e As EventArgs) Handles TxtRaggio1Elica2.TextChanged
        ScriviEquazioniElica2()
    End Sub

    Private Sub TxtPassoElica2_TextChanged(sender As Object, e As EventArgs) Handles TxtPassoElica2.TextChanged
        ScriviEquazioniElica2()
    End Sub

    Private Sub txtS1elica2_TextChanged(sender As Object, e As EventArgs) Handles txtS1elica2.TextChanged
        ScriviEquazioniElica2()
    End Sub


    ''' <summary>
    ''' One handler serves all three axis radios. Each call rebuilds from the current state, so
    ''' repeated calls during a switch end on the final selection.
    ''' </summary>
    Private Sub RdbXElica2_CheckedChanged(sender As Object, e As EventArgs) Handles RdbXElica2.CheckedChanged, RdbYElica2.CheckedChanged, RdbZElica2.CheckedChanged
        ScriviEquazioniElica2()
    End Sub


    ''' <summary>
    ''' Builds the conical-helix equations. The radius grows linearly with s from R(s0)=r0 to
    ''' R(s1)=r1, the height rises by H for each full turn, and the curve starts at the origin.
    ''' Checks run in a fixed order: the first failure writes its message, disables BtnEqTipo2 and
    ''' leaves the equation boxes unchanged.
    ''' </summary>
    Private Sub ScriviEquazioniElica2()

        ' The guard keeps the rebuild from running while BtnEqTipo_Click is loading values into a
        ' hidden panel.
        If PanelEqTipo.Visible Then
            ' Non-numeric text counts as 0, so an empty box is reported as zero.
            Dim r0 As Single = If(IsNumeric(TxtRaggio0Elica2.Text), TxtRaggio0Elica2.Text, 0)
            If r0 = 0 Then
                txtMsgElica2.Text = "Specificare R(s0) <> 0"
                BtnEqTipo2.Enabled = False
                Exit Sub
            End If

            Dim r1 As Single = If(IsNumeric(TxtRaggio1Elica2.Text), TxtRaggio1Elica2.Text, 0)
            If r1 = 0 Then
                txtMsgElica2.Text = "Specificare R(s1) <> 0"
                BtnEqTipo2.Enabled = False
                Exit Sub
            End If

            ' With equal radii M would be 0, and the angle formula divides by M.
            If r0 = r1 Then
                txtMsgElica2.Text = "Specificare R(s0) <> R(s1)"
                BtnEqTipo2.Enabled = False
                Exit Sub
            End If

            Dim H As Single = If(IsNumeric(TxtPassoElica2.Text), TxtPassoElica2.Text, 0)
            If H = 0 Then
                txtMsgElica2.Text = "Specificare H <> 0"
                BtnEqTipo2.Enabled = False
                Exit Sub
            End If

            Dim s1 As Single = If(IsNumeric(txtS1elica2.Text), txtS1elica2.Text, 0)
            If s1 = 0 Then
                txtMsgElica2.Text = "Specificare s1 <> 0"
                BtnEqTipo2.Enabled = False
                Exit Sub
            End If

            ' K is the rise per radian, so Z = K*rho climbs by exactly H whenever the angle rho
            ' grows by 2π.
            Dim K As Double = H / (2 * PI)
            ' M is the radius change per unit of s. For example, r0=1, r1=2 and s1=2 give M=0.5.
            Dim M = (r1 - r0) / s1
            ' |M| must stay below 1 because the angle uses Sqrt(1 - M^2). For example, r0=1, r1=4
            ' and s1=2 give M=1.5 and are rejected.
            If Abs(M) >= 1 Then
                txtMsgElica2.Text = "Specificare |R(s1) - R(s0)| < s1"
                BtnEqTipo2.Enabled = False
                Exit Sub
            End If

            ' With r0=1 and M=0.5 this becomes "(1+0.5*s)". A negative M yields "+-", which is
            ' collapsed below.
            Dim raggioS As String = "(" & r0.ToString("0.#####") & "+" & M.ToString("0.#####") & "*s)"
            ' With r0=1, M=0.5 and H=2π (so K=1), this becomes
            ' "1.7321*(asinh((1+0.5*s)/1)-asinh(1/1))". The coefficient is rounded to four
            ' decimals, and the other values to five.
            Dim rho As String = (Math.Sqrt(1 - M ^ 2) / M).ToString("0.####") & "*(asinh(" & raggioS & "/" & K.ToString("0.#####") & ")-asinh(" & r0.ToString("0.#####") & "/" & K.ToString("0.#####") & "))"

            txtMsgElica2.Text = ""

            ' -r0 shifts the start to the origin. At s = 0, raggioS = r0 and rho = k*(asinh(r0/K) -
            ' asinh(r0/K)) = 0, so X = -r0 + r0*cos(0) = 0, Y = 0 and Z = 0. r0 goes through the
            ' same "0.#####" rounding as in raggioS so the two terms cancel exactly.
            Dim ParamX As String = CStr(-CDbl(r0.ToString("0.#####"))) & "+" & raggioS & "*cos(" & rho & ")"
            Dim ParamY As String = raggioS & "*sin(" & rho & ")"
            ' The height is the rise per radian times the accumulated angle.
            Dim ParamZ As String = K.ToString("0.#####") & "*" & rho

            ' These replacements remove the "+-" left wherever a negative number follows a literal
            ' plus sign.
            ParamX = Replace(ParamX, "+-", "-")
            ParamY = Replace(ParamY, "+-", "-")
            ParamZ = Replace(ParamZ, "+-", "-")

            BtnEqTipo2.Enabled = True

            ' ParamZ always goes on the chosen axis, so the helix winds around that axis. If no
            ' radio is checked, the equation boxes keep their old text.
            If RdbZElica2.Checked Then
                TxtEqXElica2.Text = ParamX
                TxtEqYElica2.Text = ParamY
                TxtEqZElica2.Text = ParamZ
            ElseIf RdbXElica2.Checked Then
                TxtEqXElica2.Text = ParamZ
                TxtEqYElica2.Text = ParamX
                TxtEqZElica2.Text = ParamY
            Else
                If RdbYElica2.Checked Then
                    TxtEqXElica2.Text = ParamX
                    TxtEqYElica2.Text = ParamZ
                    TxtEqZElica2.Text = ParamY
                End If
            End If
        End If
    End Sub


    Private Sub TxtEqXElica2_TextChanged(sender As Object, e As EventArgs) Handles TxtEqXElica2.TextChanged

    End Sub


    ''' <summary>
    ''' Applies the conical template. It is blocked while a validation message is pending.
    ''' </summary>
    Private Sub BtnElica2_Click(sender As Object, e As EventArgs) Handles BtnEqTipo2.Click

        If txtMsgElica2.Text <> "" Then
            MsgBox(txtMsgElica2.Text, MsgBoxStyle.Critical, "Seleziona Equazioni Tipo")
            Exit Sub
        End If

        ' An empty equation box is written as "0", so the curve never receives a blank expression.
        txtXs.Text = If(TxtEqXElica2.Text <> "", TxtEqXElica2.Text, 0)
        txtYs.Text = If(TxtEqYElica2.Text <> "", TxtEqYElica2.Text, 0)
        txtZs.Text = If(TxtEqZElica2.Text <> "", TxtEqZElica2.Text, 0)

        ' The keys written here (R0, R1, H, Asse, X(s), Y(s), Z(s)) are the ones the "Elica
        ' Conica" case of BtnEqTipo_Click reads back. The string starts and ends with a pipe.
        Curva.Parametri = "|EqTipo=Elica Conica|R0=" & TxtRaggio0Elica2.Text & "|R1=" & TxtRaggio1Elica2.Text & "|H=" & TxtPassoElica2.Text & "|Asse="

        If RdbXElica2.Checked Then
            Curva.Parametri &= "X"
        ElseIf RdbYElica2.Checked Then
            Curva.Parametri &= "Y"
        Else
            Curva.Parametri &= "Z"
        End If

        Curva.Parametri &= "|X(s)=" & txtXs.Text & "|Y(s)=" & txtYs.Text & "|Z(s)=" & txtZs.Text & "|"

        ' datiModificati marks the curve as changed, and Invalidate makes PicCurva repaint with
        ' the new equations.
        datiModificati = True
        PanelEqTipo.Visible = False
        ' The s1 used to build the formula becomes the curve's upper bound, so the curve ends
        ' where its radius equals R(s1).
        TxtS1.Text = txtS1elica2.Text
        PicCurva.Invalidate()
    End Sub

    Private Sub PicElica2_MouseDown(sender As Object, e As MouseEventArgs) Handles PicElica2.MouseDown
        PicAnteprima.BackgroundImage = PicElica2.BackgroundImage
        PicAnteprima.Visible = True
    End Sub


    Private Sub PicElica2_MouseUp(sender As Object, e As MouseEventArgs) Handles PicElica2.MouseUp
        PicAnteprima.Visible = False
    End Sub
#End Region

    ''' <summary>
    ''' A typed period is turned into a comma, so numbers in these boxes are entered with a comma as
    ''' the decimal mark.
    ''' </summary>
    Private Sub TxtRaggioElica1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtRaggioElica1.KeyPress, TxtPassoElica1.KeyPress
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub


    Private Sub TxtRaggio0Elica2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TxtPassoElica2.KeyPress, TxtRaggio0Elica2.KeyPress, TxtRaggio1Elica2.KeyPress, txtS1elica2.KeyPress
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub


#End Region

    ''' <summary>
    ''' Lists the vertices Curva.Vertici returns, numbered from 1. Each one is labelled with s = S0
    ''' + i*DS, so S0=0 and DS=0.5 label the third vertex s=1.00. A DS of zero or non-numeric text
    ''' does nothing.
    ''' </summary>
    Private Sub BtnVert_Click(sender As Object, e As EventArgs) Handles BtnVert.Click
        Dim DS1 = If(IsNumeric(TxtDS.Text), TxtDS.Text, 0)
        If DS1 = 0 Then Exit Sub
        Dim S0 = If(IsNumeric(TxtS0.Text), TxtS0.Text, 0)
        Dim s As Single = 0

        Try
            Dim VArray = Curva.Vertici()
            If VArray.Count > 0 Then
                txtErr.Text = "Vertici" & vbNewLine
                For i As Integer = 0 To VArray.Count - 1
                    s = S0 + i * DS1
                    txtErr.AppendText((i + 1).ToString & "> " & "(" & VArray(i).X.ToString("0.00") & ";" & VArray(i).Y.ToString("0.00") & ";" & VArray(i).Z.ToString("0.00") & ")" & " s=" & s.ToString("0.00") & vbNewLine)
                Next
            End If
        Catch ex As Exception
            ' Any failure while computing or listing the vertices is shown in txtErr with a yellow
            ' background instead of being raised.
            txtErr.Text = ex.Message
            txtErr.BackColor = Color.Yellow
        End Try
    End Sub


    ''' <summary>
    ''' Checks the curve's range data and then compiles it. The first failing check wins and is
    ''' shown in yellow in txtErr.
    ''' </summary>
    Sub ControllaDatiCurva()
        ' The error box is reset to the panel's colour first, so a stale error does not survive a
        ' successful check.
        txtErr.Text = ""
        txtErr.BackColor = Panel4.BackColor
        ' Only an exact zero is rejected for DS and S1 here. S1 is then compared with S0.
        If Curva.DS = 0 Then
            txtErr.Text = "Specificare DS >0"
            txtErr.BackColor = Color.Yellow
            Exit Sub
        End If

        If Curva.S1 = 0 Then
            txtErr.Text = "Specificare S1 >0"
            txtErr.BackColor = Color.Yellow
            Exit Sub
        End If

        If Curva.S1 <= Curva.S0 Then
            txtErr.Text = "S1 deve essere maggiore di S0"
            txtErr.BackColor = Color.Yellow
            Exit Sub
        End If

        ' Compilation is attempted only after the range checks pass, and its own LastError text is
        ' shown on failure.
        If Not Curva.Compila Then
            txtErr.Text = Curva.LastError
            txtErr.BackColor = Color.Yellow
        End If


    End Sub

    Private Sub txtErr_TextChanged(sender As Object, e As EventArgs) Handles txtErr.TextChanged

    End Sub

#Region "Elica Default 1"
#End Region

#Region "Sinusoidale"

    Private Sub TxtAelica3_TextChanged(sender As Object, e As EventArgs) Handles TxtAelica3.TextChanged
        ScriviEquazioniElica3()
    End Sub

    Private Sub TxtBelica3_TextChanged(sender As Object, e As EventArgs) Handles TxtBelica3.TextChanged
        ScriviEquazioniElica3()
    End Sub

    Private Sub TxtLelica3_TextChanged(sender As Object, e As EventArgs) Handles TxtLelica3.TextChanged
        ScriviEquazioniElica3()
    End Sub


    ''' <summary>
    ''' Builds the sinusoid template: s runs along the chosen axis while the two other coordinates
    ''' oscillate with period L, with amplitude A and amplitude B. A zero or non-numeric A, B or L
    ''' writes a message and disables BtnEqTipo3.
    ''' </summary>
    Private Sub ScriviEquazioniElica3()

        If PanelEqTipo.Visible Then
            Dim A As Single = If(IsNumeric(TxtAelica3.Text), TxtAelica3.Text, 0)
            If A = 0 Then
                TxtMsgElica3.Text = "Specificare Ampliezza Laterale <> 0"
                BtnEqTipo3.Enabled = False
                Exit Sub
            End If

            Dim B As Single = If(IsNumeric(TxtBelica3.Text), TxtBelica3.Text, 0)
            If B = 0 Then
                TxtMsgElica3.Text = "Specificare Ampiezza Verticale <> 0"
                BtnEqTipo3.Enabled = False
                Exit Sub
            End If

            Dim L As Single = If(IsNumeric(TxtLelica3.Text), TxtLelica3.Text, 0)
            If L = 0 Then
                TxtMsgElica3.Text = "Specificare Lunghezza d'Onda"
                BtnEqTipo3.Enabled = False
                Exit Sub
            End If

            TxtMsgElica3.Text = ""

            ' With A=2, B=1 and L=4 this gives Y "2*sin(6.28319*s/4)" and X "1*cos(6.28319*s/4)",
            ' printed in the current culture's number format.
            Dim ParamZ As String = "s"
            Dim ParamY As String = A.ToString("0.#####") & "*sin(" & (2 * PI).ToString("0.#####") & "*s/" & L.ToString("0.#####") & ")"
            Dim ParamX As String = B.ToString("0.#####") & "*cos(" & (2 * PI).ToString("0.#####") & "*s/" & L.ToString("0.#####") & ")"

            ParamX = Replace(ParamX, "+-", "-")
            ParamY = Replace(ParamY, "+-", "-")
            ParamZ = Replace(ParamZ, "+-", "-")

            BtnEqTipo3.Enabled = True

            ' "s" always goes on the chosen axis. With axis Z or Y, A drives X; with axis X, A
            ' drives Y. B takes the remaining coordinate.
            If RdbZElica3.Checked Then
                TxtEqXElica3.Text = ParamY
                TxtEqYElica3.Text = ParamX
                TxtEqZElica3.Text = ParamZ
            ElseIf RdbXElica3.Checked Then
                TxtEqXElica3.Text = ParamZ
                TxtEqYElica3.Text = ParamY
                TxtEqZElica3.Text = ParamX
            Else
                If RdbYElica3.Checked Then
                    TxtEqXElica3.Text = ParamY
                    TxtEqYElica3.Text = ParamZ
                    TxtEqZElica3.Text = ParamX
                End If
            End If
        End If
    End Sub


    Private Sub PicElica3_MouseDown(sender As Object, e As MouseEventArgs) Handles PicElica3.MouseDown
        PicAnteprima.BackgroundImage = PicElica3.BackgroundImage
        PicAnteprima.Visible = True
    End Sub

    Private Sub PicElica3_MouseUp(sender As Object, e As MouseEventArgs) Handles PicElica3.MouseUp
        PicAnteprima.Visible = False
    End Sub


    ''' <summary>
    ''' Applies the sinusoid template in the same way as BtnElica2_Click, writing the keys A, B, L
    ''' and Asse that the "Sinusoidale" loader reads. Unlike the conical case, it leaves TxtS1
    ''' unchanged.
    ''' </summary>
    Private Sub BtnElica3_Click(sender As Object, e As EventArgs) Handles BtnEqTipo3.Click
        If TxtMsgElica3.Text <> "" Then
            MsgBox(TxtMsgElica3.Text, MsgBoxStyle.Critical, "Seleziona Equazioni Tipo")
            Exit Sub
        End If

        txtXs.Text = If(TxtEqXElica3.Text <> "", TxtEqXElica3.Text, 0)
        txtYs.Text = If(TxtEqYElica3.Text <> "", TxtEqYElica3.Text, 0)
        txtZs.Text = If(TxtEqZElica3.Text <> "", TxtEqZElica3.Text, 0)

        Curva.Parametri = "|EqTipo=Sinusoidale|A=" & TxtAelica3.Text & "|B=" & TxtBelica3.Text & "|L=" & TxtLelica3.Text & "|Asse="

        If RdbXElica3.Checked Then
            Curva.Parametri &= "X"
        ElseIf RdbYElica3.Checked Then
            Curva.Parametri &= "Y"
        Else
            Curva.Parametri &= "Z"
        End If

        Curva.Parametri &= "|X(s)=" & txtXs.Text & "|Y(s)=" & txtYs.Text & "|Z(s)=" & txtZs.Text & "|"

        datiModificati = True
        PanelEqTipo.Visible = False
        PicCurva.Invalidate()
    End Sub

    Private Sub RdbXElica3_CheckedChanged(sender As Object, e As EventArgs) Handles RdbXElica3.CheckedChanged
        ScriviEquazioniElica3()
    End Sub

    Private Sub RdbYElica3_CheckedChanged(sender As Object, e As EventArgs) Handles RdbYElica3.CheckedChanged
        ScriviEquazioniElica3()
    End Sub

    Private Sub RdbZElica3_CheckedChanged(sender As Object, e As EventArgs) Handles RdbZElica3.CheckedChanged
        ScriviEquazioniElica3()
    End Sub
#End Region

    ''' <summary>
    ''' Copies this curve to the clipboard as text.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        ' CopiaNegliAppunti takes a set of drawable objects, so the single curve is wrapped in a
        ' one-element set.
        Dim Lista As New HashSet(Of IOggettoDraw) From {Curva}
        Dim Txt As String = ModD3d25.CopiaNegliAppunti(Lista)

        If Not String.IsNullOrWhiteSpace(Txt) Then

            Try

                ' Text containing "Oggetto:" is treated as a valid serialisation. Any other
                ' non-blank result is shown as the error text instead.
                If Txt.Contains("Oggetto:") Then
                    Clipboard.SetText(Txt, TextDataFormat.UnicodeText)
                    MsgBox("Ok., La Curva è stata copiata negli appunti", MsgBoxStyle.Information, "Copia Curva")
                Else
                    MsgBox("Ko., Errore nella copia della Curva" & vbNewLine & Txt, MsgBoxStyle.Information, "Copia Curva")
                End If

            Catch ex As Exception
                ' Clipboard access can throw, for example when another process holds the
                ' clipboard. The exception is reported and not raised.
                MsgBox("Ko. Errore accesso Clipboard: " & ex.Message, MsgBoxStyle.Critical, "Copia Curva")
            End Try

        Else
            MsgBox("Ko. Errore nella copia della Curva.", MsgBoxStyle.Exclamation, "Copia Curva")
        End If


    End Sub

    Private Sub PicCurva_Click(sender As Object, e As EventArgs) Handles PicCurva.Click


    End Sub
End Class
