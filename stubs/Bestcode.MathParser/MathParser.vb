' Bestcode MathParser stand-in, not the real library: variables, Expression, Parse, GetVariables and
' IsVariableUsed as EP150010 calls them, over a small scanner and recursive-descent evaluator.
Imports System.Globalization

Namespace Bestcode.MathParser
    ''' <summary>
    ''' Parses and evaluates an arithmetic expression over named variables: numbers (with "." as the
    ''' decimal point), variables, + - * / ^, unary + and -, parentheses and the functions ABS, SQRT,
    ''' ROUND(x[, digits]), INT, MIN(a, b, ...), MAX(a, b, ...), EXP, LN, LOG (base 10). Names are not
    ''' case-sensitive. Parse raises ParserException for a syntax error or a name that is neither a
    ''' variable nor a function.
    ''' </summary>
    Public Class MathParser
        Private ReadOnly m_Variables As New Dictionary(Of String, Variable)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_Names As New List(Of String)
        Private ReadOnly m_Used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Private m_Expression As String = ""
        Private m_Tokens As List(Of Token)
        Private m_Position As Integer

        Private NotInheritable Class Variable
            Public Value As Double
            Public UserData As Object
        End Class

        Private Enum TokenKind
            Number
            Name
            Op
            Comma
            LeftParen
            RightParen
            [End]
        End Enum

        Private NotInheritable Class Token
            Public Kind As TokenKind
            Public Text As String
            Public Number As Double
            Public Position As Integer
        End Class

        ''' <summary>The expression Parse reads.</summary>
        Public Property Expression As String
            Get
                Return m_Expression
            End Get
            Set(ByVal value As String)
                m_Expression = If(value, "")
            End Set
        End Property

        ''' <summary>
        ''' Defines (or redefines) a variable with its value; userData is kept with it. A blank name
        ''' defines nothing (no expression can refer to it).
        ''' </summary>
        Public Sub CreateVar(ByVal name As String, ByVal value As Double, ByVal userData As Object)
            If String.IsNullOrWhiteSpace(name) Then Return
            name = name.Trim()
            If Not IsValidName(name) Then Throw New ArgumentException("Nombre de variable no válido: " & name, NameOf(name))
            If Not m_Variables.ContainsKey(name) Then m_Names.Add(name)
            m_Variables(name) = New Variable With {.Value = value, .UserData = userData}
        End Sub

        ''' <summary>Removes every variable (and what the last Parse found used).</summary>
        Public Sub DeleteAllVars()
            m_Variables.Clear()
            m_Names.Clear()
            m_Used.Clear()
        End Sub

        ''' <summary>The names of the defined variables, in the order they were created.</summary>
        Public Function GetVariables() As String()
            Return m_Names.ToArray()
        End Function

        ''' <summary>True when the expression of the last Parse refers to the variable.</summary>
        Public Function IsVariableUsed(ByVal name As String) As Boolean
            Return name IsNot Nothing AndAlso m_Used.Contains(name.Trim())
        End Function

        ''' <summary>
        ''' Reads Expression, records the variables it uses and returns its value with the variables'
        ''' current values.
        ''' </summary>
        Public Function Parse() As Double
            m_Used.Clear()
            m_Tokens = Scan(m_Expression)
            m_Position = 0
            If m_Tokens(0).Kind = TokenKind.End Then Throw New ParserException("La expresión está vacía.", 0)
            Dim result As Double = ParseSum()
            If Current.Kind <> TokenKind.End Then Throw New ParserException("Se esperaba un operador en la posición " & (Current.Position + 1) & ".", Current.Position)
            Return result
        End Function

        Private ReadOnly Property Current As Token
            Get
                Return m_Tokens(m_Position)
            End Get
        End Property

        Private Function Accept(ByVal kind As TokenKind, Optional ByVal text As String = Nothing) As Boolean
            If Current.Kind = kind AndAlso (text Is Nothing OrElse Current.Text = text) Then
                m_Position += 1
                Return True
            End If
            Return False
        End Function

        Private Sub Expect(ByVal kind As TokenKind, ByVal what As String)
            If Not Accept(kind) Then Throw New ParserException("Se esperaba " & what & " en la posición " & (Current.Position + 1) & ".", Current.Position)
        End Sub

        ' sum := product (("+" | "-") product)*
        Private Function ParseSum() As Double
            Dim value As Double = ParseProduct()
            Do
                If Accept(TokenKind.Op, "+") Then
                    value += ParseProduct()
                ElseIf Accept(TokenKind.Op, "-") Then
                    value -= ParseProduct()
                Else
                    Return value
                End If
            Loop
        End Function

        ' product := unary (("*" | "/") unary)*
        Private Function ParseProduct() As Double
            Dim value As Double = ParseUnary()
            Do
                If Accept(TokenKind.Op, "*") Then
                    value *= ParseUnary()
                ElseIf Accept(TokenKind.Op, "/") Then
                    value /= ParseUnary()
                Else
                    Return value
                End If
            Loop
        End Function

        ' unary := ("+" | "-") unary | power
        Private Function ParseUnary() As Double
            If Accept(TokenKind.Op, "-") Then Return -ParseUnary()
            If Accept(TokenKind.Op, "+") Then Return ParseUnary()
            Return ParsePower()
        End Function

        ' power := primary ("^" unary)?   (right-associative)
        Private Function ParsePower() As Double
            Dim value As Double = ParsePrimary()
            If Accept(TokenKind.Op, "^") Then Return Math.Pow(value, ParseUnary())
            Return value
        End Function

        ' primary := number | variable | function "(" sum ("," sum)* ")" | "(" sum ")"
        Private Function ParsePrimary() As Double
            Dim token As Token = Current
            Select Case token.Kind
                Case TokenKind.Number
                    m_Position += 1
                    Return token.Number
                Case TokenKind.LeftParen
                    m_Position += 1
                    Dim value As Double = ParseSum()
                    Expect(TokenKind.RightParen, "')'")
                    Return value
                Case TokenKind.Name
                    m_Position += 1
                    If Current.Kind = TokenKind.LeftParen Then
                        m_Position += 1
                        Dim args As New List(Of Double) From {ParseSum()}
                        While Accept(TokenKind.Comma)
                            args.Add(ParseSum())
                        End While
                        Expect(TokenKind.RightParen, "')'")
                        Return CallFunction(token, args)
                    End If
                    Dim variable As Variable = Nothing
                    If Not m_Variables.TryGetValue(token.Text, variable) Then
                        Throw New ParserException("Variable no definida: " & token.Text, token.Position)
                    End If
                    m_Used.Add(token.Text)
                    Return variable.Value
                Case Else
                    Throw New ParserException("Expresión incompleta o símbolo inesperado en la posición " & (token.Position + 1) & ".", token.Position)
            End Select
        End Function

        Private Shared Function CallFunction(ByVal name As Token, ByVal args As List(Of Double)) As Double
            Dim count As Integer = args.Count
            Select Case name.Text.ToUpperInvariant()
                Case "ABS" : If count = 1 Then Return Math.Abs(args(0))
                Case "SQRT" : If count = 1 Then Return Math.Sqrt(args(0))
                Case "INT" : If count = 1 Then Return Math.Floor(args(0))
                Case "EXP" : If count = 1 Then Return Math.Exp(args(0))
                Case "LN" : If count = 1 Then Return Math.Log(args(0))
                Case "LOG" : If count = 1 Then Return Math.Log10(args(0))
                Case "ROUND"
                    If count = 1 Then Return Math.Round(args(0), MidpointRounding.AwayFromZero)
                    If count = 2 Then Return Math.Round(args(0), CInt(args(1)), MidpointRounding.AwayFromZero)
                Case "MIN" : Return args.Min()
                Case "MAX" : Return args.Max()
                Case Else
                    Throw New ParserException("Función desconocida: " & name.Text, name.Position)
            End Select
            Throw New ParserException("Número de argumentos incorrecto para " & name.Text, name.Position)
        End Function

        Private Shared Function IsValidName(ByVal name As String) As Boolean
            If name.Length = 0 OrElse Not (Char.IsLetter(name(0)) OrElse name(0) = "_"c) Then Return False
            Return name.All(Function(ch) Char.IsLetterOrDigit(ch) OrElse ch = "_"c)
        End Function

        Private Shared Function Scan(ByVal text As String) As List(Of Token)
            Dim tokens As New List(Of Token)
            Dim i As Integer = 0
            While i < text.Length
                Dim ch As Char = text(i)
                If Char.IsWhiteSpace(ch) Then
                    i += 1
                ElseIf Char.IsDigit(ch) OrElse (ch = "."c AndAlso i + 1 < text.Length AndAlso Char.IsDigit(text(i + 1))) Then
                    Dim start As Integer = i
                    While i < text.Length AndAlso (Char.IsDigit(text(i)) OrElse text(i) = "."c)
                        i += 1
                    End While
                    If i < text.Length AndAlso (text(i) = "e"c OrElse text(i) = "E"c) Then
                        Dim j As Integer = i + 1
                        If j < text.Length AndAlso (text(j) = "+"c OrElse text(j) = "-"c) Then j += 1
                        If j < text.Length AndAlso Char.IsDigit(text(j)) Then
                            i = j
                            While i < text.Length AndAlso Char.IsDigit(text(i))
                                i += 1
                            End While
                        End If
                    End If
                    Dim number As Double
                    If Not Double.TryParse(text.Substring(start, i - start), NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                        Throw New ParserException("Número no válido: " & text.Substring(start, i - start), start)
                    End If
                    tokens.Add(New Token With {.Kind = TokenKind.Number, .Number = number, .Text = text.Substring(start, i - start), .Position = start})
                ElseIf Char.IsLetter(ch) OrElse ch = "_"c Then
                    Dim start As Integer = i
                    While i < text.Length AndAlso (Char.IsLetterOrDigit(text(i)) OrElse text(i) = "_"c)
                        i += 1
                    End While
                    tokens.Add(New Token With {.Kind = TokenKind.Name, .Text = text.Substring(start, i - start), .Position = start})
                ElseIf "+-*/^".IndexOf(ch) >= 0 Then
                    tokens.Add(New Token With {.Kind = TokenKind.Op, .Text = ch.ToString(), .Position = i})
                    i += 1
                ElseIf ch = "("c Then
                    tokens.Add(New Token With {.Kind = TokenKind.LeftParen, .Text = "(", .Position = i})
                    i += 1
                ElseIf ch = ")"c Then
                    tokens.Add(New Token With {.Kind = TokenKind.RightParen, .Text = ")", .Position = i})
                    i += 1
                ElseIf ch = ","c Then
                    tokens.Add(New Token With {.Kind = TokenKind.Comma, .Text = ",", .Position = i})
                    i += 1
                Else
                    Throw New ParserException("Símbolo no válido '" & ch & "' en la posición " & (i + 1) & ".", i)
                End If
            End While
            tokens.Add(New Token With {.Kind = TokenKind.End, .Text = "", .Position = text.Length})
            Return tokens
        End Function
    End Class

    ''' <summary>A syntax error in the expression, at a 0-based position.</summary>
    Public Class ParserException
        Inherits Exception

        Public ReadOnly Property Position As Integer

        Public Sub New(ByVal message As String, ByVal position As Integer)
            MyBase.New(message)
            Me.Position = position
        End Sub
    End Class
End Namespace
