' Stand-in for the MYOB AccountRight API: the query options the API server applies to a list
' ($filter, $orderby, $top, $skip, $expand, and the named parameters of the reports), and the
' paging of the answer through NextPageLink.
Imports System.Reflection
Imports MYOB.AccountRight.SDK.Contracts.Version2
Imports MYOB.AccountRight.SDK.Exceptions
Imports MYOB.AccountRight.SDK.Services.Filter

Namespace MYOB.AccountRight.SDK.Services.Filtering

    Public Class QueryOptions
        ''' <summary>Records in a page when the query gives no $top, and the most it may ask for.</summary>
        Public Const DefaultPageSize As Integer = 400
        Public Const MaxPageSize As Integer = 1000

        Private ReadOnly Names As New List(Of String)
        Private ReadOnly Values As New List(Of String)

        Public Property Filter As FilterExpression
        Public Property OrderBy As New List(Of KeyValuePair(Of String, Boolean))    ' path, descending
        Public Property Top As Integer?
        Public Property Skip As Integer
        Public Property Expand As String = ""

        ''' <summary>
        ''' Reads "?name=value&amp;..." (with or without the "?", escaped or not). An "&amp;" inside a
        ''' quoted literal belongs to the literal.
        ''' </summary>
        Public Shared Function Parse(query As String) As QueryOptions
            Dim Options As New QueryOptions
            Dim Text As String = If(query, "").Trim
            If Text.StartsWith("?") Then Text = Text.Substring(1)
            Dim Parts As New List(Of String)
            Dim Start As Integer = 0, InQuote As Boolean = False
            For I As Integer = 0 To Text.Length
                If I = Text.Length OrElse (Text(I) = "&"c And Not InQuote) Then
                    If I > Start Then Parts.Add(Text.Substring(Start, I - Start))
                    Start = I + 1
                ElseIf Text(I) = "'"c Then
                    InQuote = Not InQuote
                End If
            Next
            For Each Part In Parts
                Dim Eq As Integer = Part.IndexOf("="c)
                Dim Name As String = Uri.UnescapeDataString(If(Eq < 0, Part, Part.Substring(0, Eq))).Trim
                Dim Value As String = If(Eq < 0, "", Uri.UnescapeDataString(Part.Substring(Eq + 1)).Trim)
                Options.Names.Add(Name)
                Options.Values.Add(Value)
                Select Case Name.ToLowerInvariant
                    Case "$filter" : Options.Filter = FilterExpression.Parse(Value)
                    Case "$orderby" : Options.ParseOrderBy(Value)
                    Case "$top" : Options.Top = WholeNumber(Name, Value)
                    Case "$skip" : Options.Skip = WholeNumber(Name, Value)
                    Case "$expand" : Options.Expand = Value
                    Case Else
                        ' Only $select and $format get past this check, and neither is acted on,
                        ' so every property of each record comes back; in OData, $select limits
                        ' the properties returned. Any other $ option, including OData's
                        ' $inlinecount and $skiptoken, is refused as a bad request.
                        If Name.StartsWith("$") And Name.ToLowerInvariant <> "$select" And Name.ToLowerInvariant <> "$format" Then
                            Throw BadRequest("The query option '" & Name & "' is not supported.")
                        End If
                End Select
            Next
            Return Options
        End Function

        Private Sub ParseOrderBy(value As String)
            For Each Item In value.Split(","c)
                Dim Words = Item.Trim.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                If Words.Length = 0 Or Words.Length > 2 Then Throw BadRequest("The $orderby '" & value & "' is not valid.")
                Dim Descending As Boolean = False
                If Words.Length = 2 Then
                    If Words(1).ToLowerInvariant = "desc" Then
                        Descending = True
                    ElseIf Words(1).ToLowerInvariant <> "asc" Then
                        Throw BadRequest("The $orderby '" & value & "' is not valid.")
                    End If
                End If
                OrderBy.Add(New KeyValuePair(Of String, Boolean)(Words(0), Descending))
            Next
        End Sub

        Private Shared Function WholeNumber(name As String, value As String) As Integer
            Dim N As Integer
            If Not Integer.TryParse(value, NumberStyles.None, CultureInfo.InvariantCulture, N) Then
                Throw BadRequest("The value of " & name & " must be a whole number, not '" & value & "'.")
            End If
            Return N
        End Function

        ''' <summary>A named parameter of the query (not a $ option), Nothing when not given.</summary>
        Public Function Parameter(name As String) As String
            For I As Integer = 0 To Names.Count - 1
                If String.Equals(Names(I), name, StringComparison.OrdinalIgnoreCase) Then Return Values(I)
            Next
            Return Nothing
        End Function

        ''' <summary>A date parameter (yyyy-MM-dd, a time may follow); a missing one is a bad request.</summary>
        Public Function DateParameter(name As String) As DateTime
            Dim Value = Parameter(name)
            If Value Is Nothing OrElse Value = "" Then Throw BadRequest("The parameter " & name & " is required.")
            Dim D As DateTime
            If Not DateTime.TryParse(Value, CultureInfo.InvariantCulture, DateTimeStyles.None, D) Then
                Throw BadRequest("The parameter " & name & " is not a date: '" & Value & "'.")
            End If
            Return D
        End Function

        Public Function BooleanParameter(name As String, defaultValue As Boolean) As Boolean
            Dim Value = Parameter(name)
            If Value Is Nothing OrElse Value = "" Then Return defaultValue
            If Value.ToLowerInvariant = "true" Then Return True
            If Value.ToLowerInvariant = "false" Then Return False
            Throw BadRequest("The parameter " & name & " must be true or false, not '" & Value & "'.")
        End Function

        Public Function Expands(name As String) As Boolean
            Return Expand.Split(","c).Any(Function(E) String.Equals(E.Trim, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Filters, orders and pages the records; the page's NextPageLink (under pageBase) carries
        ''' the same query with $skip moved on, while records remain after the page.
        ''' </summary>
        Public Function Apply(Of T)(records As IEnumerable(Of T), pageBase As Uri) As PagedCollection(Of T)
            If Filter IsNot Nothing Then Filter.Check(GetType(T))
            For Each Key In OrderBy
                FilterExpression.CheckPath(GetType(T), Key.Key)
            Next
            Dim Matched As IEnumerable(Of T) = records
            If Filter IsNot Nothing Then Matched = Matched.Where(Function(R) Filter.Matches(R))
            Dim Sorted As List(Of T) = Matched.ToList
            If OrderBy.Count > 0 Then
                Dim Keys = OrderBy
                ' List.Sort is not stable, so ties keep their order through their first position.
                Dim Indexed = Sorted.Select(Function(R, I) New KeyValuePair(Of Integer, T)(I, R)).ToList
                Indexed.Sort(Function(A, B)
                                 For Each Key In Keys
                                     Dim C As Integer = FilterExpression.CompareForOrder(
                                         FilterExpression.ValueAt(A.Value, Key.Key),
                                         FilterExpression.ValueAt(B.Value, Key.Key))
                                     If C <> 0 Then Return If(Key.Value, -C, C)
                                 Next
                                 Return A.Key.CompareTo(B.Key)
                             End Function)
                Sorted = Indexed.Select(Function(P) P.Value).ToList
            End If
            Dim PageSize As Integer = Math.Min(If(Top, DefaultPageSize), MaxPageSize)
            Dim Page As New PagedCollection(Of T)
            Page.Count = Sorted.Count
            Page.Items = Sorted.Skip(Skip).Take(PageSize).ToList
            If PageSize > 0 AndAlso Skip + PageSize < Sorted.Count AndAlso pageBase IsNot Nothing Then
                Page.NextPageLink = New Uri(pageBase.AbsoluteUri & NextQuery(PageSize))
            End If
            Return Page
        End Function

        Private Function NextQuery(pageSize As Integer) As String
            Dim Parts As New List(Of String)
            For I As Integer = 0 To Names.Count - 1
                Dim Lower = Names(I).ToLowerInvariant
                If Lower <> "$top" And Lower <> "$skip" Then Parts.Add(Uri.EscapeDataString(Names(I)) & "=" & Uri.EscapeDataString(Values(I)))
            Next
            Parts.Add("$top=" & pageSize)
            Parts.Add("$skip=" & (Skip + pageSize))
            Return "?" & String.Join("&", Parts)
        End Function

        Friend Shared Function BadRequest(message As String) As ApiCommunicationException
            Return New ApiCommunicationException(HttpStatusCode.BadRequest, Nothing,
                New List(Of ApiErrorMessage) From {New ApiErrorMessage With {.Name = "InvalidQuery", .Message = message}})
        End Function
    End Class

End Namespace

Namespace MYOB.AccountRight.SDK.Services.Filter

    ''' <summary>
    ''' A $filter condition: comparisons (eq, ne, gt, ge, lt, le) of a property path such as
    ''' Account/DisplayID with a literal ('text', guid'...', datetime'...', a number, true, false,
    ''' null), joined by and / or, with not and brackets.
    ''' </summary>
    Public MustInherit Class FilterExpression

        Public MustOverride Function Matches(record As Object) As Boolean
        Friend MustOverride Sub Check(recordType As System.Type)

        Public Shared Function Parse(text As String) As FilterExpression
            Dim P As New Parser(text)
            Dim Expr = P.ParseOr()
            If Not P.AtEnd Then Throw Filtering.QueryOptions.BadRequest("The $filter '" & text & "' is not valid near '" & P.Rest & "'.")
            Return Expr
        End Function

        ''' <summary>The value at a path of a record; Nothing when a step on the way is Nothing.</summary>
        Public Shared Function ValueAt(record As Object, path As String) As Object
            Dim Value As Object = record
            For Each Name In path.Split("/"c)
                If Value Is Nothing Then Return Nothing
                Dim Prop = Value.GetType.GetProperty(Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                Value = Prop.GetValue(Value, Nothing)
            Next
            Return Value
        End Function

        ''' <summary>Fails as a bad request when the path names no property of the record type.</summary>
        Friend Shared Sub CheckPath(recordType As System.Type, path As String)
            Dim T As System.Type = recordType
            For Each Name In path.Split("/"c)
                ' Property names are matched here without regard to case, as they are in ValueAt,
                ' while OData matches property names exactly.
                Dim Prop = T.GetProperty(Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If Prop Is Nothing Then
                    Throw Filtering.QueryOptions.BadRequest("Could not find a property named '" & Name & "' on type '" & T.Name & "'.")
                End If
                T = Prop.PropertyType
            Next
        End Sub

        ''' <summary>Compares a property value with a literal; a bad request when they cannot be compared.</summary>
        Friend Shared Function CompareValues(value As Object, literal As Object) As Integer
            If TypeOf value Is [Enum] Then
                If TypeOf literal Is String Then Return String.Compare(value.ToString, CStr(literal), StringComparison.OrdinalIgnoreCase)
                Return Convert.ToInt64(value).CompareTo(Convert.ToInt64(literal))
            End If
            If TypeOf value Is Guid Then
                Dim G As Guid
                If TypeOf literal Is Guid Then Return CType(value, Guid).CompareTo(CType(literal, Guid))
                If TypeOf literal Is String AndAlso Guid.TryParse(CStr(literal), G) Then Return CType(value, Guid).CompareTo(G)
                Throw Mismatch(value, literal)
            End If
            If TypeOf value Is DateTime Then
                Dim D As DateTime
                If TypeOf literal Is DateTime Then Return CType(value, DateTime).CompareTo(CType(literal, DateTime))
                If TypeOf literal Is String AndAlso DateTime.TryParse(CStr(literal), CultureInfo.InvariantCulture, DateTimeStyles.None, D) Then Return CType(value, DateTime).CompareTo(D)
                Throw Mismatch(value, literal)
            End If
            If TypeOf value Is Boolean Then
                If TypeOf literal Is Boolean Then Return CType(value, Boolean).CompareTo(CType(literal, Boolean))
                Throw Mismatch(value, literal)
            End If
            If IsNumber(value) Then
                If IsNumber(literal) Then Return Convert.ToDecimal(value).CompareTo(Convert.ToDecimal(literal))
                Dim N As Decimal
                If TypeOf literal Is String AndAlso Decimal.TryParse(CStr(literal), NumberStyles.Float, CultureInfo.InvariantCulture, N) Then Return Convert.ToDecimal(value).CompareTo(N)
                Throw Mismatch(value, literal)
            End If
            If TypeOf value Is String Then
                If TypeOf literal Is String Then Return String.Compare(CStr(value), CStr(literal), StringComparison.OrdinalIgnoreCase)
                Throw Mismatch(value, literal)
            End If
            Throw Filtering.QueryOptions.BadRequest("A " & value.GetType.Name & " cannot be compared in a $filter.")
        End Function

        ''' <summary>Ordering: Nothing first, then as CompareValues, text in ordinal order.</summary>
        Friend Shared Function CompareForOrder(a As Object, b As Object) As Integer
            If a Is Nothing And b Is Nothing Then Return 0
            If a Is Nothing Then Return -1
            If b Is Nothing Then Return 1
            If TypeOf a Is String Then Return String.CompareOrdinal(CStr(a), CStr(b))
            If TypeOf a Is [Enum] Then Return String.CompareOrdinal(a.ToString, b.ToString)
            Return CompareValues(a, b)
        End Function

        Private Shared Function IsNumber(value As Object) As Boolean
            Return TypeOf value Is Decimal Or TypeOf value Is Double Or TypeOf value Is Single Or TypeOf value Is Integer Or
                   TypeOf value Is Long Or TypeOf value Is Short Or TypeOf value Is Byte
        End Function

        Private Shared Function Mismatch(value As Object, literal As Object) As Exception
            Return Filtering.QueryOptions.BadRequest("A " & value.GetType.Name & " cannot be compared with " & If(TypeOf literal Is String, "'" & CStr(literal) & "'", CStr(literal)) & ".")
        End Function

        Private Class AndOr
            Inherits FilterExpression
            Public IsAnd As Boolean
            Public Left, Right As FilterExpression
            Public Overrides Function Matches(record As Object) As Boolean
                If IsAnd Then Return Left.Matches(record) AndAlso Right.Matches(record)
                Return Left.Matches(record) OrElse Right.Matches(record)
            End Function
            Friend Overrides Sub Check(recordType As System.Type)
                Left.Check(recordType) : Right.Check(recordType)
            End Sub
        End Class

        Private Class NotExpression
            Inherits FilterExpression
            Public Inner As FilterExpression
            Public Overrides Function Matches(record As Object) As Boolean
                Return Not Inner.Matches(record)
            End Function
            Friend Overrides Sub Check(recordType As System.Type)
                Inner.Check(recordType)
            End Sub
        End Class

        Private Class Comparison
            Inherits FilterExpression
            Public Path As String
            Public Op As String
            Public Literal As Object
            Public Overrides Function Matches(record As Object) As Boolean
                Dim Value = ValueAt(record, Path)
                If Value Is Nothing Or Literal Is Nothing Then
                    Dim Same As Boolean = Value Is Nothing And Literal Is Nothing
                    If Op = "eq" Then Return Same
                    If Op = "ne" Then Return Not Same
                    Return False
                End If
                Dim C As Integer = CompareValues(Value, Literal)
                Select Case Op
                    Case "eq" : Return C = 0
                    Case "ne" : Return C <> 0
                    Case "gt" : Return C > 0
                    Case "ge" : Return C >= 0
                    Case "lt" : Return C < 0
                    Case Else : Return C <= 0
                End Select
            End Function
            Friend Overrides Sub Check(recordType As System.Type)
                CheckPath(recordType, Path)
            End Sub
        End Class

        ''' <summary>Reads the filter text from left to right.</summary>
        Private Class Parser
            Private ReadOnly Text As String
            Private Pos As Integer

            Public Sub New(text As String)
                Me.Text = If(text, "")
            End Sub

            Public ReadOnly Property AtEnd As Boolean
                Get
                    SkipSpaces()
                    Return Pos >= Text.Length
                End Get
            End Property

            Public ReadOnly Property Rest As String
                Get
                    Return Text.Substring(Math.Min(Pos, Text.Length))
                End Get
            End Property

            Private Sub SkipSpaces()
                Do While Pos < Text.Length AndAlso Char.IsWhiteSpace(Text(Pos))
                    Pos += 1
                Loop
            End Sub

            Private Function Fail() As Exception
                Return Filtering.QueryOptions.BadRequest("The $filter '" & Text & "' is not valid near '" & Rest & "'.")
            End Function

            ''' <summary>The next word (letters, digits, _ / . -), not taken.</summary>
            Private Function PeekWord() As String
                SkipSpaces()
                Dim E As Integer = Pos
                Do While E < Text.Length AndAlso (Char.IsLetterOrDigit(Text(E)) Or "_/.-+:".Contains(Text(E)))
                    E += 1
                Loop
                Return Text.Substring(Pos, E - Pos)
            End Function

            Private Function TakeWord() As String
                Dim W = PeekWord()
                Pos += W.Length
                Return W
            End Function

            Public Function ParseOr() As FilterExpression
                Dim Left = ParseAnd()
                Do While PeekWord().ToLowerInvariant = "or"
                    TakeWord()
                    Left = New AndOr With {.IsAnd = False, .Left = Left, .Right = ParseAnd()}
                Loop
                Return Left
            End Function

            Private Function ParseAnd() As FilterExpression
                Dim Left = ParseTerm()
                Do While PeekWord().ToLowerInvariant = "and"
                    TakeWord()
                    Left = New AndOr With {.IsAnd = True, .Left = Left, .Right = ParseTerm()}
                Loop
                Return Left
            End Function

            Private Function ParseTerm() As FilterExpression
                SkipSpaces()
                If Pos < Text.Length AndAlso Text(Pos) = "("c Then
                    Pos += 1
                    Dim Inner = ParseOr()
                    SkipSpaces()
                    If Pos >= Text.Length OrElse Text(Pos) <> ")"c Then Throw Fail()
                    Pos += 1
                    Return Inner
                End If
                If PeekWord().ToLowerInvariant = "not" Then
                    TakeWord()
                    Return New NotExpression With {.Inner = ParseTerm()}
                End If
                ' A term can only be a path, an operator and a literal. OData's functions, such as
                ' startswith, endswith and substringof, and its arithmetic operators add, sub,
                ' mul, div and mod reach Fail here as bad requests.
                Dim Path = TakeWord()
                If Path = "" OrElse Not Char.IsLetter(Path(0)) Then Throw Fail()
                Dim Op = TakeWord().ToLowerInvariant
                If Not {"eq", "ne", "gt", "ge", "lt", "le"}.Contains(Op) Then Throw Fail()
                Return New Comparison With {.Path = Path, .Op = Op, .Literal = ParseLiteral()}
            End Function

            Private Function QuotedText() As String
                ' At the opening quote; '' inside stands for one quote.
                Pos += 1
                Dim Sb As New System.Text.StringBuilder
                Do
                    If Pos >= Text.Length Then Throw Fail()
                    If Text(Pos) = "'"c Then
                        If Pos + 1 < Text.Length AndAlso Text(Pos + 1) = "'"c Then
                            Sb.Append("'"c) : Pos += 2
                        Else
                            Pos += 1
                            Exit Do
                        End If
                    Else
                        Sb.Append(Text(Pos)) : Pos += 1
                    End If
                Loop
                Return Sb.ToString
            End Function

            Private Function ParseLiteral() As Object
                SkipSpaces()
                If Pos >= Text.Length Then Throw Fail()
                If Text(Pos) = "'"c Then Return QuotedText()
                Dim Word = PeekWord()
                Dim Lower = Word.ToLowerInvariant
                If (Lower = "guid" Or Lower = "datetime" Or Lower = "datetimeoffset") AndAlso Pos + Word.Length < Text.Length AndAlso Text(Pos + Word.Length) = "'"c Then
                    Pos += Word.Length
                    Dim Inner = QuotedText()
                    If Lower = "guid" Then
                        Dim G As Guid
                        If Not Guid.TryParse(Inner, G) Then Throw Filtering.QueryOptions.BadRequest("'" & Inner & "' is not a guid.")
                        Return G
                    End If
                    Dim D As DateTime
                    If Not DateTime.TryParse(Inner, CultureInfo.InvariantCulture, DateTimeStyles.None, D) Then
                        Throw Filtering.QueryOptions.BadRequest("'" & Inner & "' is not a datetime (yyyy-MM-ddTHH:mm:ss).")
                    End If
                    Return D
                End If
                TakeWord()
                If Lower = "true" Then Return True
                If Lower = "false" Then Return False
                If Lower = "null" Then Return Nothing
                Dim Number As String = Word.TrimEnd("m"c, "M"c, "d"c, "D"c, "l"c, "L"c, "f"c, "F"c)
                Dim N As Decimal
                If Decimal.TryParse(Number, NumberStyles.Float, CultureInfo.InvariantCulture, N) Then Return N
                Throw Fail()
            End Function
        End Class

    End Class

End Namespace
