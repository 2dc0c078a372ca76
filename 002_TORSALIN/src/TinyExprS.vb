Imports System.Globalization
Imports System.Collections.Generic

''' <summary>
''' Compiles a formula in the single variable s to reverse Polish order once, in the constructor.
''' Eval then replays that list for each value of s without parsing again.
''' </summary>
Public Class TinyExprS
    ' Dati runtime: RPN + flag
    Private ReadOnly rpn As List(Of Token)

    ' --- Tokenizer & Parser/Compiler ---
    Private Enum TokType
        NumberLit
        VarS
        ConstPI
        ConstE
        Op
        Func1
        Func2
        LParen
        RParen
        Comma
    End Enum

    ''' <summary>
    ''' S holds the operator symbol or the identifier as typed. V is used only by NumberLit.
    ''' </summary>
    Private Structure Token
        Public T As TokType
        Public S As String
        Public V As Double
        Public Sub New(typ As TokType, txt As String, Optional value As Double = 0.0R)
            Me.T = typ : Me.S = txt : Me.V = value
        End Sub
    End Structure

    Private Structure OpInfo
        Public Prec As Integer
        Public RightAssoc As Boolean
        Public Sub New(p As Integer, r As Boolean)
            Prec = p : RightAssoc = r
        End Sub
    End Structure

    ''' <summary>
    ''' Precedence is 1 for + and -, 2 for * and /, and 3 for ^, which alone is right-associative.
    ''' So 2^3^2 is 2^9 = 512, while 8-3-2 is 3.
    ''' </summary>
    Private Shared ReadOnly Ops As New Dictionary(Of String, OpInfo)(StringComparer.OrdinalIgnoreCase) From {
        {"+", New OpInfo(1, False)},
        {"-", New OpInfo(1, False)},
        {"*", New OpInfo(2, False)},
        {"/", New OpInfo(2, False)},
        {"^", New OpInfo(3, True)}
    }

    ''' <summary>
    ''' Lookups ignore case, so SIN(s) and sin(s) both resolve. neg also carries the unary minus
    ''' that Lex produces.
    ''' </summary>
    Private Shared ReadOnly Fun1 As New Dictionary(Of String, Func(Of Double, Double))(StringComparer.OrdinalIgnoreCase) From {
        {"sin", AddressOf Math.Sin},
        {"cos", AddressOf Math.Cos},
        {"tan", AddressOf Math.Tan},
        {"asin", AddressOf Math.Asin},
        {"acos", AddressOf Math.Acos},
        {"atan", AddressOf Math.Atan},
        {"asinh", Function(a) Math.Log(a + Math.Sqrt(a * a + 1.0))},
        {"sqrt", AddressOf Math.Sqrt},
        {"abs", AddressOf Math.Abs},
        {"exp", AddressOf Math.Exp},
        {"log", Function(a) Math.Log(a)},
        {"log10", AddressOf Math.Log10},
        {"floor", AddressOf Math.Floor},
        {"ceil", AddressOf Math.Ceiling},
        {"round", Function(a) Math.Round(a)},
        {"neg", Function(a) -a}
    }

    Private Shared ReadOnly Fun2 As New Dictionary(Of String, Func(Of Double, Double, Double))(StringComparer.OrdinalIgnoreCase) From {
        {"pow", Function(a, b) Math.Pow(a, b)},
        {"min", Function(a, b) Math.Min(a, b)},
        {"max", Function(a, b) Math.Max(a, b)},
        {"atan2", Function(y, x) Math.Atan2(y, x)}
    }

    ' Questi sono i SOLI operatori nella stringa che lascerò inserire all'utente per le funzioni ...
    Private Shared ReadOnly AllowedOps As String =
            "+ - * / ^ ( ) ," ' separati da spazio

    ' referenza istanza class ...
    Public Sub New(expr As String)
        ' Tokenize → RPN
        Dim toks = Lex(expr)
        ' The constructor runs no ValidateExpr. An unknown identifier or an unbalanced parenthesis
        ' throws here, and the other checks apply only through Expression and TryExpression.
        rpn = ToRpn(toks)
    End Sub

    ' ELABORO I TOKEN PER OTTENERE IL VALORE DI "s" --> NE RITORNO IL VALORE NEL PUNTO "S" della funzione
    Public Function Eval(s As Double) As Double
        Dim st As New Stack(Of Double)()
        For Each tk In rpn
            Select Case tk.T
                Case TokType.NumberLit
                    st.Push(tk.V)
                Case TokType.VarS
                    st.Push(s)
                Case TokType.ConstPI
                    st.Push(Math.PI)
                Case TokType.ConstE
                    st.Push(Math.E)
                Case TokType.Op
                    If st.Count < 2 Then Throw New Exception("Operatore senza abbastanza operandi.")
                    ' b is popped first, so a - b and a / b keep their written order.
                    Dim b = st.Pop(), a = st.Pop()
                    Select Case tk.S
                        Case "+" : st.Push(a + b)
                        Case "-" : st.Push(a - b)
                        Case "*" : st.Push(a * b)
                        Case "/" : st.Push(a / b)
                        Case "^" : st.Push(Math.Pow(a, b))
                        Case Else : Throw New Exception("Operatore sconosciuto: " & tk.S)
                    End Select
                Case TokType.Func1
                    If st.Count < 1 Then Throw New Exception($"Funzione '{tk.S}' richiede 1 argomento.")
                    Dim a = st.Pop()
                    st.Push(Fun1(tk.S)(a))
                Case TokType.Func2
                    If st.Count < 2 Then Throw New Exception($"Funzione '{tk.S}' richiede 2 argomenti.")
                    ' Same order for two-argument functions, so atan2(y, x) receives y first.
                    Dim b = st.Pop(), a = st.Pop()
                    st.Push(Fun2(tk.S)(a, b))
            End Select
        Next
        ' An empty expression leaves nothing on the stack and one like "s s" leaves two values;
        ' both are rejected here.
        If st.Count <> 1 Then Throw New Exception("Espressione non valida (stack residuo).")
        Return st.Pop()
    End Function

    Private Shared Function Lex(s As String) As List(Of Token)
        Dim res As New List(Of Token)()
        Dim i As Integer = 0, n As Integer = s.Length
        ' -- NESSUNA VARIABILE '% possibile"
        ' -- 1) A PROPOSITO,INVECE SI PUO PASSARE 's" su cui valutare
        ' -- 2) PUO' PASSARE 'pi' e 'e' opzionalmente
        ' -- 3) PUO' PASSARE numeri con o senza il punto...tipo 3.14 ed anche funzioni del tipo "sin(s)".
        ' tokenizzo..

        Dim prev As TokType? = Nothing
        While i < n
            Dim ch = s(i)
            If Char.IsWhiteSpace(ch) Then i += 1 : Continue While
            ' A plus sign is folded into the number only at the start or after an operator, '(' or
            ' ',', and only when a digit or '.' follows. Otherwise + and - fall through to the
            ' operator branch.
            If Char.IsDigit(ch) OrElse ch = "."c OrElse
               (ch = "+"c AndAlso (prev Is Nothing OrElse
                 prev = TokType.Op OrElse prev = TokType.LParen OrElse prev = TokType.Comma) AndAlso
               (i + 1) < n AndAlso (Char.IsDigit(s(i + 1)) OrElse s(i + 1) = "."c)) Then

                ' numero (consente segni iniziali solo se inizio/dopo operatore o '(' o ',')
                Dim start = i
                i += 1
                While i < n AndAlso (Char.IsDigit(s(i)) OrElse s(i) = "."c)
                    i += 1
                End While
                Dim valStr = s.Substring(start, i - start)
                ' Invariant culture makes '.' the decimal mark whatever the system locale. A
                ' second dot, as in 1.2.3, makes Double.Parse throw.
                Dim val As Double = Double.Parse(valStr, CultureInfo.InvariantCulture)
                res.Add(New Token(TokType.NumberLit, "", val))
                prev = TokType.NumberLit

            ElseIf Char.IsLetter(ch) OrElse ch = "_"c Then
                ' identificatore
                Dim start = i
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(s(i)) OrElse s(i) = "_"c)
                    i += 1
                End While
                Dim idn = s.Substring(start, i - start)
                ' s, pi and e match in any case and are checked before the function tables.
                If String.Equals(idn, "s", StringComparison.OrdinalIgnoreCase) Then
                    res.Add(New Token(TokType.VarS, idn))
                    prev = TokType.VarS
                ElseIf String.Equals(idn, "pi", StringComparison.OrdinalIgnoreCase) Then
                    res.Add(New Token(TokType.ConstPI, idn))
                    prev = TokType.ConstPI
                ElseIf String.Equals(idn, "e", StringComparison.OrdinalIgnoreCase) Then
                    res.Add(New Token(TokType.ConstE, idn))
                    prev = TokType.ConstE
                ElseIf Fun1.ContainsKey(idn) Then
                    res.Add(New Token(TokType.Func1, idn))
                    prev = TokType.Func1
                ElseIf Fun2.ContainsKey(idn) Then
                    res.Add(New Token(TokType.Func2, idn))
                    prev = TokType.Func2
                Else
                    Throw New Exception($"Identificatore non riconosciuto: {idn}")
                End If

            ElseIf ch = "("c Then
                res.Add(New Token(TokType.LParen, "(")) : prev = TokType.LParen : i += 1
            ElseIf ch = ")"c Then
                res.Add(New Token(TokType.RParen, ")")) : prev = TokType.RParen : i += 1
            ElseIf ch = ","c Then
                res.Add(New Token(TokType.Comma, ",")) : prev = TokType.Comma : i += 1

            Else
                Select Case ch
                    Case "+"c, "-"c, "*"c, "/"c, "^"c
                        ' Unary minus → tratto come funzione neg()
                        If ch = "-"c AndAlso (prev Is Nothing OrElse prev = TokType.Op OrElse prev = TokType.LParen OrElse prev = TokType.Comma) Then
                            ' A minus that cannot be binary becomes neg. For example, -s^2
                            ' compiles to s 2 ^ neg, which is -(s^2), because ^ outranks neg.
                            res.Add(New Token(TokType.Func1, "neg")) : prev = TokType.Func1 : i += 1
                        Else
                            res.Add(New Token(TokType.Op, CStr(ch))) : prev = TokType.Op : i += 1
                        End If

                    Case Else
                        Throw New Exception($"Carattere non valido: {ch}")

                End Select

            End If
        End While
        Return res
    End Function

    ''' <summary>
    ''' Shunting-yard: a function waits on the stack until its closing parenthesis is reached.
    ''' Argument counts are not checked here; Eval checks them through its stack-depth tests.
    ''' </summary>
    Private Shared Function ToRpn(tokens As List(Of Token)) As List(Of Token)
        Dim output As New List(Of Token)()
        Dim stack As New Stack(Of Token)()

        For Each tk In tokens
            Select Case tk.T
                Case TokType.NumberLit, TokType.VarS, TokType.ConstPI, TokType.ConstE
                    output.Add(tk)

                Case TokType.Func1, TokType.Func2
                    stack.Push(tk)

                Case TokType.Op
                    While stack.Count > 0 AndAlso (stack.Peek().T = TokType.Op OrElse (stack.Peek().T = TokType.Func1 AndAlso stack.Peek().S = "neg"))
                        Dim t2 = stack.Peek()
                        Dim p1 = Ops(tk.S).Prec, r1 = Ops(tk.S).RightAssoc
                        ' il meno unario (neg) ha la stessa precedenza di * e /
                        Dim p2 = If(t2.T = TokType.Op, Ops(t2.S).Prec, 2)
                        If (r1 AndAlso p1 < p2) OrElse (Not r1 AndAlso p1 <= p2) Then
                            output.Add(stack.Pop())
                        Else
                            Exit While
                        End If
                    End While
                    stack.Push(tk)

                Case TokType.Comma
                    ' A comma flushes the first argument but leaves '(' in place, so the function
                    ' below it is still found at ')'.
                    While stack.Count > 0 AndAlso stack.Peek().T <> TokType.LParen
                        output.Add(stack.Pop())
                    End While
                    If stack.Count = 0 Then Throw New Exception("Virgola fuori da una funzione.")

                Case TokType.LParen
                    stack.Push(tk)

                Case TokType.RParen
                    While stack.Count > 0 AndAlso stack.Peek().T <> TokType.LParen
                        output.Add(stack.Pop())
                    End While
                    If stack.Count = 0 Then Throw New Exception("Parentesi non bilanciate.")
                    stack.Pop()
                    ' Only a function sitting directly under '(' is emitted, so plain grouping
                    ' such as (s+1) adds nothing extra.
                    If stack.Count > 0 AndAlso (stack.Peek().T = TokType.Func1 OrElse stack.Peek().T = TokType.Func2) Then
                        output.Add(stack.Pop())
                    End If
            End Select
        Next

        While stack.Count > 0
            Dim t = stack.Pop()
            ' A '(' still on the stack means it was never closed.
            If t.T = TokType.LParen OrElse t.T = TokType.RParen Then
                Throw New Exception("Parentesi non bilanciate.")
            End If
            output.Add(t)
        End While

        Return output
    End Function

    ' ------ FUNZIONI DI CONVALIDA e CONTROLLO DEI DATI DI LAVORO delle expression ------

    ''' <summary>
    ''' Ritorna True se l'espressione è valida e usa solo la variabile 's'.
    ''' </summary>
    Public Shared Function CheckExprForS(expr As String) As Boolean
        ' No preprocessing happens here, so 2s returns False even though Expression would accept
        ' it.
        Dim dummy As String = Nothing
        Dim te As TinyExprS = Nothing
        Return TryExpression(expr, te, dummy, False)
    End Function

    ''' <summary>
    ''' Checks run in order and stop at the first failure, leaving its message in err. The text is
    ''' not lexed, so an unknown name such as foo passes here and fails later in the constructor.
    ''' </summary>
    Public Shared Function ValidateExpr(expr As String, ByRef err As String) As Boolean
        err = Nothing
        If String.IsNullOrWhiteSpace(expr) Then
            err = "Espressione vuota."
            Return False
        End If

        Dim e = expr.Trim()

        ' 1) Solo caratteri ammessi
        If Not System.Text.RegularExpressions.Regex.IsMatch(e, "^[0-9A-Za-z_\.\+\-\*\/\^\(\)\,\s]+$") Then
            err = "Caratteri non ammessi."
            Return False
        End If

        ' 2) Niente '='
        If e.Contains("="c) Then
            err = "Non usare '=' nelle espressioni."
            Return False
        End If

        ' 2-bis) Vietiamo la virgola tra cifre (es. 3,14): usa il punto (non quella fra gli argomenti di pow(2,3))
        If System.Text.RegularExpressions.Regex.Matches(e, "(?<=\d),(?=\d)").Cast(Of System.Text.RegularExpressions.Match).Any(Function(m) Not InArgomentiFun2(e, m.Index)) Then
            err = "Usa il punto come separatore decimale (es. 3.14, non 3,14)."
            Return False
        End If

        ' 3) Parentesi bilanciate
        Dim depth = 0
        For Each ch In e
            If ch = "("c Then depth += 1
            If ch = ")"c Then depth -= 1
            If depth < 0 Then
                err = "Parentesi non bilanciate."
                Return False
            End If
        Next
        If depth <> 0 Then
            err = "Parentesi non bilanciate."
            Return False
        End If

        ' 4) Vietate variabili diverse da 's' (designazione richiesta)
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?i)(^|\W)x(\W|$)") Then
            err = "Variabile non ammessa: x."
            Return False
        End If
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?i)(^|\W)y(\W|$)") Then
            err = "Variabile non ammessa: y."
            Return False
        End If
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?i)(^|\W)z(\W|$)") Then
            err = "Variabile non ammessa: z."
            Return False
        End If
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?i)(^|\W)t(\W|$)") Then
            err = "Variabile non ammessa: t."
            Return False
        End If

        ' 5) Mancanze frequenti: aggiungere moltiplicazioni
        ' 5a) numero/')' seguito direttamente da 's', 'pi' o '('  → es: 2s, 2(s+1), 2pi
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?<=[0-9\)])(?<![A-Za-z_][0-9A-Za-z_]*)\s*(?=(s|pi|\())", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            err = "Manca '*' dopo un numero o ')'. Esempi corretti: 2*s, 3*(s+1), 2*pi."
            Return False
        End If

        ' 5b) s seguita direttamente da cifra o '(' → es: s2, s(s+1)
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?i)(?<=\bs)\s*(?=(\d|\())") Then
            err = "Manca '*' prima di '(' o di un numero. Esempi: s*(s+1), s*2."
            Return False
        End If
        ' 5c) ')' seguita da cifra o '('  → es: )2  ,  )(
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?<=\))\s*(?=(\d|\())") Then
            err = "Manca '*' dopo ')'. Esempi: (s+1)*2, (s)*cos(s)."
            Return False
        End If
        ' 5d) pi seguito da cifra o '('  → es: pi2, pi(s)
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?<=pi)\s*(?=(\d|\())", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            err = "Manca '*' dopo 'pi'. Esempi corretti: 2*pi, pi*(s/2)."
            Return False
        End If

        ' 5e) numero/')' seguito direttamente da 'e' → es: 2e, (s+1)e
        If System.Text.RegularExpressions.Regex.IsMatch(e, "(?<=[0-9\)])\s*(?=e(\W|$))", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            err = "Manca '*' prima di 'e'. Esempi corretti: 2*e, (s+1)*e."
            Return False
        End If

        ' 6) Funzione senza parentesi  → es: sin s → richiedi sin(s)
        Dim fun1Only = String.Join("|", {"sin", "cos", "tan", "asin", "acos", "atan", "sqrt", "abs", "exp", "log", "log10", "floor", "ceil", "round"})
        Dim fun2Only = String.Join("|", {"pow", "min", "max", "atan2"})
        ' \b keeps sin from matching inside asin, and log from matching inside log10.
        If System.Text.RegularExpressions.Regex.IsMatch(e, $"(?i)\b({fun1Only}|{fun2Only})\b(?!\s*\()", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            err = "Dopo il nome di una funzione usa le parentesi: es. sin(s), pow(a,b)."
            Return False
        End If
        Return True
    End Function

    Private Shared Function AllowedFuncsList() As String
        ' The list includes neg because it is in Fun1.
        Dim ks = Fun1.Keys.Concat(Fun2.Keys).OrderBy(Function(k) k).ToArray()
        Return String.Join(" ", ks)
    End Function

    ''' <summary>
    ''' True when the comma at pos stands directly inside the parentheses of a two-argument
    ''' function (pow, min, max, atan2), where it separates the arguments.
    ''' </summary>
    Private Shared Function InArgomentiFun2(e As String, pos As Integer) As Boolean
        Dim livello As Integer = 0
        For i = pos - 1 To 0 Step -1
            If e(i) = ")"c Then livello += 1
            If e(i) = "("c Then
                If livello > 0 Then
                    livello -= 1
                Else
                    Dim prima = e.Substring(0, i).TrimEnd()
                    Return Fun2.Keys.Any(Function(k) prima.EndsWith(k, StringComparison.OrdinalIgnoreCase))
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Null becomes empty. π is replaced before the rules, so 2π ends as 2*pi. A comma between
    ''' digits becomes a point: 3,14 gives 3.14, but pow(2,3) keeps the comma that separates its
    ''' arguments (also min, max, atan2). The rules run in order, each on the previous
    ''' result: 2s(s) becomes 2*s(s) and then 2*s*(s). Rule 1 also inserts '*' before e, so 2e and
    ''' 2exp(s) become 2*e and 2*exp(s).
    ''' </summary>
    Private Shared Function Preprocess(expr As String) As String
        Dim e = If(expr, "").Trim()
        e = e.Replace("π", "pi")
        ' Comodità didattica |> decimale con virgola impropriamente usato è forzato come punto decimale
        ' ...ma non la virgola che separa gli argomenti di pow, min, max, atan2: pow(2,3) resta pow(2,3)
        e = System.Text.RegularExpressions.Regex.Replace(e, "(?<=\d),(?=\d)", Function(m) If(InArgomentiFun2(e, m.Index), ",", "."))
        ' NIENTE PANICO se scordassi il moltiplicatore....se lo aggiungo io ...
        ' ...così, per comodità, posso passare $2S$ oppure 2 * s* oppure pi oppure PI, ecc, dando per scontato che ci vada
        ' un moltiplicazione esplicita per operazione...io lo metto in automatico. In tal senso LEGGIBILITA' prima di tutto.
        ' 1) numero/')' + ident/"(" →  2 * s, 3 * (…), 4 * pi
        e = System.Text.RegularExpressions.Regex.Replace(
            e, "(?<=[0-9\)])(?<![A-Za-z_][0-9A-Za-z_]*)\s*(?=(s|pi|e|\())", "*",
            System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' 1b) Moltiplicazione implicita da s e parentesi
        ' - s seguita da cifra      →  s*2
        ' - s seguita da '('       →  s*(…)
        e = System.Text.RegularExpressions.Regex.Replace(
            e, "(?i)(?<=\bs)\s*(?=(\d|\())", "*")
        ' 1c) ')' seguita da cifra o '('   →  (…)*2,  (…)*(…)
        e = System.Text.RegularExpressions.Regex.Replace(
            e, "(?<=\))\s*(?=(\d|\())", "*")
        ' 1d) pi seguita da cifra o '(' →  pi*2,  pi*(…)
        e = System.Text.RegularExpressions.Regex.Replace(
            e, "(?<=pi)\s*(?=(\d|\())", "*",
            System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Return e
    End Function


    ''' <summary>
    ''' Espressione matematica ammessa in 2D: qualsiasi forma con solo la variabile 's' è ammessa --> s+2, s^2+cos(s), ...
    ''' Deve però passare in fase di convalida grazie a ValidateExpr (altrimenti genera eccezione).
    ''' </summary>
    Public Shared Function Expression(text As String, Optional doPreprocess As Boolean = True) As TinyExprS
        Dim expr As String = If(text, String.Empty)
        ' Without preprocessing only surrounding spaces are trimmed, so 2s is rejected with the
        ' missing '*' message.
        If doPreprocess Then expr = Preprocess(expr) Else expr = expr.Trim()

        Dim err As String = Nothing
        ' On failure this throws with the reason plus the operator and function lists. An unknown
        ' identifier passes this check and throws from the constructor instead.
        If Not ValidateExpr(expr, err) Then
            Throw New Exception($"Espressione non valida: {err}" & vbCrLf &
                                "Usa solo la variabile 's'." & vbCrLf &
                                "Operatori consentiti: " & AllowedOps & vbCrLf &
                                "Funzioni consentite: " & AllowedFuncsList())
        End If

        Return New TinyExprS(expr)
    End Function

    ''' <summary>
    ''' Overload comodo: ritorna True/False e un errore parlante.
    ''' </summary>
    Public Shared Function TryExpression(text As String,
                                         ByRef te As TinyExprS,
                                         ByRef err As String,
                                         Optional doPreprocess As Boolean = True) As Boolean
        te = Nothing : err = Nothing
        Dim expr As String = If(text, String.Empty)
        If doPreprocess Then expr = Preprocess(expr) Else expr = expr.Trim()

        ' Validation failures and constructor exceptions both end as False with a message in err,
        ' so this overload does not throw for a bad formula.
        If Not ValidateExpr(expr, err) Then Return False
        Try
            te = New TinyExprS(expr)
            Return True
        Catch ex As Exception
            err = ex.Message
            Return False
        End Try
    End Function


End Class
