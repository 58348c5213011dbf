Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace EnsinoBasico
    ''' <summary>
    ''' Values, texts, dates, tables and SQL text: the helpers that the services call as
    ''' GLOBAL_.UtilService or EnsinoBasico.UtilService (one class, see GLOBAL_/UtilService.vb).
    ''' </summary>
    Partial Public Class UtilService
        Inherits BriteRix.DAL.UtilService

        Private Shared ReadOnly CulturaPortuguesa As New CultureInfo("pt-PT")
        Private Shared ReadOnly Particulas As String() = {"de", "da", "do", "das", "dos", "e", "d'"}

#Region "Conversões"
        ''' <summary>
        ''' A number from a number or from its text, with a comma or a point as the decimal mark
        ''' ("14,5" and "14.5" both give 14.5). Nothing, DBNull and text that is no number give Defeito.
        ''' </summary>
        Public Shared Function CDouble(Valor As Object, Optional Defeito As Double = 0) As Double
            If Valor Is Nothing OrElse Valor Is DBNull.Value Then Return Defeito
            If TypeOf Valor Is Double OrElse TypeOf Valor Is Integer OrElse TypeOf Valor Is Decimal OrElse TypeOf Valor Is Single OrElse TypeOf Valor Is Long OrElse TypeOf Valor Is Short OrElse TypeOf Valor Is Byte Then Return Convert.ToDouble(Valor)
            Dim d As Double
            If Double.TryParse(Trim(CStr(Valor)).Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            Return Defeito
        End Function

        ''' <summary>
        ''' A whole number from a number or from its text; a decimal value is rounded half away
        ''' from zero ("7,5" gives 8). Nothing, DBNull and text that is no number give Defeito.
        ''' </summary>
        Public Shared Function CInteger(Valor As Object, Optional Defeito As Integer = 0) As Integer
            If Valor Is Nothing OrElse Valor Is DBNull.Value Then Return Defeito
            Dim i As Integer
            If Integer.TryParse(Trim(CStr(Valor)), NumberStyles.Integer, CultureInfo.InvariantCulture, i) Then Return i
            Dim d As Double = CDouble(Valor, Double.NaN)
            If Double.IsNaN(d) OrElse d > Integer.MaxValue OrElse d < Integer.MinValue Then Return Defeito
            Return CInt(Math.Round(d, MidpointRounding.AwayFromZero))
        End Function

        ''' <summary>True for True, a non-zero number, "true", "sim", "s" and "x" (any case); False otherwise.</summary>
        Public Shared Function CBoolean(Valor As Object) As Boolean
            If Valor Is Nothing OrElse Valor Is DBNull.Value Then Return False
            If TypeOf Valor Is Boolean Then Return CBool(Valor)
            Dim s As String = Trim(CStr(Valor)).ToLowerInvariant()
            If s = "true" OrElse s = "sim" OrElse s = "s" OrElse s = "x" Then Return True
            Return CDouble(s) <> 0
        End Function

        ''' <summary>True for Nothing, DBNull and a text that is empty or only blanks.</summary>
        Public Shared Function Empty(Valor As Object) As Boolean
            Return Valor Is Nothing OrElse Valor Is DBNull.Value OrElse String.IsNullOrWhiteSpace(CStr(Valor))
        End Function

        ''' <summary>Valor, or Defeito when Valor is empty (see Empty).</summary>
        Public Shared Function GetFilledValue(Of T)(Valor As T, Defeito As T) As T
            Return If(Empty(Valor), Defeito, Valor)
        End Function

        ''' <summary>
        ''' True when Valor is a date, or a text read as one in the Portuguese form, after 1 January
        ''' 1900: Date.MinValue and 1900-01-01 (what SQL Server keeps for an empty date) are no dates.
        ''' </summary>
        Public Shared Function EData(Valor As Object) As Boolean
            Dim d As Date? = CDateMinhaNullable(Valor)
            Return d.HasValue AndAlso d.Value > New Date(1900, 1, 1)
        End Function

        ''' <summary>True for a time of day written "H:mm" or "HH:mm:ss" (from 00:00 to 23:59:59).</summary>
        Public Shared Function EHora(Valor As Object) As Boolean
            If Empty(Valor) Then Return False
            Dim t As TimeSpan
            Return Regex.IsMatch(Trim(CStr(Valor)), "^\d{1,2}:\d{2}(:\d{2})?$") AndAlso TimeSpan.TryParse(Trim(CStr(Valor)), CultureInfo.InvariantCulture, t) AndAlso t < TimeSpan.FromDays(1)
        End Function

        ''' <summary>
        ''' The day of a date or of its text "dd-MM-yyyy" / "dd/MM/yyyy" (the form the pages send),
        ''' without its time; Date.MinValue when there is none.
        ''' </summary>
        Public Shared Function CDateddMMyyyy(Valor As Object) As Date
            If TypeOf Valor Is Date Then Return CDate(Valor).Date
            Dim d As Date? = CDateMinhaNullable(Valor)
            Return If(d.HasValue, d.Value.Date, Date.MinValue)
        End Function

        ''' <summary>
        ''' A date from a Date or from its text: in the Formato given, or else in the Portuguese form.
        ''' Nothing when Valor is empty or is no date.
        ''' </summary>
        Public Shared Function CDateMinhaNullable(Valor As Object, Optional Formato As String = Nothing) As Date?
            If Empty(Valor) Then Return Nothing
            If TypeOf Valor Is Date Then Return CDate(Valor)
            Dim s As String = Trim(CStr(Valor))
            Dim d As Date
            If Not String.IsNullOrEmpty(Formato) Then
                If Date.TryParseExact(s, Formato, CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
                Return Nothing
            End If
            If Date.TryParse(s, CulturaPortuguesa, DateTimeStyles.None, d) Then Return d
            Return Nothing
        End Function

        ''' <summary>"" for an empty value or one that reads as the number 0; otherwise the value as text.</summary>
        Public Shared Function IfZeroReturnEmptyValue(Valor As Object) As String
            If Empty(Valor) Then Return ""
            If CDouble(Valor, -1) = 0 Then Return ""
            Return Convert.ToString(Valor, CulturaPortuguesa)
        End Function
#End Region

#Region "Números"
        ''' <summary>
        ''' A number (or its text, with a comma or a point) with two decimal places after Separador
        ''' and no thousands mark: 1234.5 with "," gives "1234,50".
        ''' </summary>
        Public Shared Function ColocaZerosNasCasasDecimais(Valor As Object, Separador As String) As String
            Return CDouble(Valor).ToString("0.00", CultureInfo.InvariantCulture).Replace(".", If(String.IsNullOrEmpty(Separador), ".", Separador))
        End Function

        ''' <summary>
        ''' The text of a number ("12", "12.75") with one decimal place after a point: "12.0",
        ''' "12.7" (the other places are cut, not rounded).
        ''' </summary>
        Public Shared Function ColocaZerosNasCasasDecimais_1CasaDecimal(Valor As String) As String
            Dim partes() As String = Trim(Valor & "").Replace(DaCaracterSeparadorCentenas(), "").Split("."c)
            Dim inteira As String = If(partes(0) = "", "0", partes(0))
            Dim decimais As String = If(partes.Length > 1, partes(1), "")
            Return inteira & "." & Left(decimais & "0", 1)
        End Function

        Public Shared Function DaCaracterSeparadorDecimal() As String
            Return CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Function

        Public Shared Function DaCaracterSeparadorCentenas() As String
            Return CultureInfo.CurrentCulture.NumberFormat.NumberGroupSeparator
        End Function

        ''' <summary>
        ''' A number in Portuguese words: 14 gives "catorze", 14.5 "catorze vírgula cinco" (at most
        ''' two decimal places are read).
        ''' </summary>
        Public Shared Function PorExtenso(Valor As Double) As String
            Dim v As Double = Math.Round(Math.Abs(Valor), 2, MidpointRounding.AwayFromZero)
            Dim inteira As Integer = CInt(Math.Truncate(v))
            Dim texto As String = If(Valor < 0, "menos ", "") & PorExtenso2(inteira)
            Dim decimais As String = v.ToString("0.##", CultureInfo.InvariantCulture).Split("."c).Skip(1).FirstOrDefault()
            If Not String.IsNullOrEmpty(decimais) Then
                texto &= " vírgula " & If(decimais.StartsWith("0"), "zero ", "") & PorExtenso2(CInt(decimais))
            End If
            Return texto
        End Function

        ''' <summary>A grade in words, rounded to a whole number as it is printed: 13.5 gives "catorze".</summary>
        Public Shared Function DaNotaPorExtenso(Nota As Double) As String
            Return PorExtenso(Arredonda(Nota, 0))
        End Function
#End Region

#Region "Textos"
        ''' <summary>Valor cut to at most Tamanho characters, as the fixed fields of the MISI files take it.</summary>
        Public Shared Function VerificaTamanhoCampo(Valor As String, Tamanho As Integer) As String
            Return Left(Valor & "", Tamanho)
        End Function

        ''' <summary>The digits of a text alone: "+351 912-345" gives "351912345".</summary>
        Public Shared Function RetiraLetrasDosNumeros(Valor As String) As String
            Return New String((Valor & "").Where(Function(c) Char.IsDigit(c)).ToArray())
        End Function

        Public Shared Function RetiraLetrasDaString(Valor As Object) As String
            Return RetiraLetrasDosNumeros(If(Valor Is DBNull.Value, "", CStr(Valor)))
        End Function

        ''' <summary>Valor padded on the left with Caracter to Tamanho characters ("42", 5, "0" gives "00042"); a longer one is cut to Tamanho.</summary>
        Public Shared Function ColocaValoresParaPreencheString_Esquerda(Valor As String, Tamanho As Integer, Caracter As String) As String
            Return Left(Valor & "", Tamanho).PadLeft(Tamanho, If(String.IsNullOrEmpty(Caracter), " "c, Caracter(0)))
        End Function

        ''' <summary>Valor padded on the right with Caracter to Tamanho characters; a longer one is cut to Tamanho.</summary>
        Public Shared Function ColocaValoresParaPreencheString_Direita(Valor As String, Tamanho As Integer, Caracter As String) As String
            Return Left(Valor & "", Tamanho).PadRight(Tamanho, If(String.IsNullOrEmpty(Caracter), " "c, Caracter(0)))
        End Function

        ''' <summary>The text without control characters (tabs and line breaks stay), which XML and JSON refuse.</summary>
        Public Shared Function ReplaceBadChars(Texto As String) As String
            Return New String((Texto & "").Where(Function(c) Not Char.IsControl(c) OrElse c = vbTab OrElse c = vbCr OrElse c = vbLf).ToArray())
        End Function

        Public Shared Function TiraAcentos(Texto As String) As String
            Return StripAccents(Texto)
        End Function

        Public Shared Function EscaparPelicasParaSql(Texto As String) As String
            Return FazTextoSQL(Texto)
        End Function

        ''' <summary>Each word with a capital first letter, the name particles (de, da, dos, e, ...) in small letters.</summary>
        Public Shared Function ToProperCase(Texto As String) As String
            Return CorrigeParticulas(StrConv(Texto & "", VbStrConv.ProperCase))
        End Function

        ''' <summary>The particles of a name in small letters: "Ana Da Silva E Sousa" gives "Ana da Silva e Sousa"; the first word stays.</summary>
        Public Shared Function CorrigeParticulas(Texto As String) As String
            Dim palavras() As String = (Texto & "").Split(" "c)
            For i As Integer = 1 To palavras.Length - 1
                If Particulas.Contains(palavras(i).ToLowerInvariant()) Then palavras(i) = palavras(i).ToLowerInvariant()
            Next
            Return String.Join(" ", palavras)
        End Function

        ''' <summary>The words of a name without its particles.</summary>
        Private Shared Function NomesProprios(Nome As String) As List(Of String)
            Return (Nome & "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries).Where(Function(p) Not Particulas.Contains(p.ToLowerInvariant())).ToList()
        End Function

        ''' <summary>First name, the next Meios middle names, and last name, each with a capital first letter.</summary>
        Private Shared Function NomeCurto(Nomes As List(Of String), Meios As Integer) As String
            If Nomes.Count = 0 Then Return ""
            Dim partes As New List(Of String) From {Nomes(0)}
            partes.AddRange(Nomes.Skip(1).Take(Math.Min(Meios, Math.Max(0, Nomes.Count - 2))))
            If Nomes.Count > 1 Then partes.Add(Nomes(Nomes.Count - 1))
            Return ToProperCase(String.Join(" ", partes))
        End Function

        ''' <summary>First and last name with capital first letters: "ANA MARIA DA SILVA" gives "Ana Silva".</summary>
        Public Shared Function ReduzNomeEColocaPriLetraMaiuscula(Nome As String) As String
            Return NomeCurto(NomesProprios(Nome), 0)
        End Function

        ''' <summary>At most four names (the first two and the last two), with capital first letters.</summary>
        Public Shared Function ReduzPara4NomesEColocaPriLetraMaiuscula(Nome As String) As String
            Dim nomes = NomesProprios(Nome)
            If nomes.Count > 4 Then nomes = {nomes(0), nomes(1), nomes(nomes.Count - 2), nomes(nomes.Count - 1)}.ToList()
            Return ToProperCase(String.Join(" ", nomes))
        End Function

        ''' <summary>
        ''' Each name reduced to first and last name; where two reduced names are the same, their
        ''' middle names are added one by one until they differ or are all shown.
        ''' </summary>
        Public Shared Function ReduzNomesMantendoDiferencasEntreEles(Of T)(Nomes As Dictionary(Of T, String)) As Dictionary(Of T, String)
            Dim palavras = Nomes.ToDictionary(Function(k) k.Key, Function(v) NomesProprios(v.Value))
            Dim meios = Nomes.Keys.ToDictionary(Function(k) k, Function(k) 0)
            Do
                Dim curtos = palavras.ToDictionary(Function(k) k.Key, Function(v) NomeCurto(v.Value, meios(v.Key)))
                Dim iguais = curtos.GroupBy(Function(x) x.Value.ToUpperInvariant()).Where(Function(g) g.Count() > 1).SelectMany(Function(g) g.Select(Function(x) x.Key)).
                    Where(Function(k) meios(k) < palavras(k).Count - 2).ToList()
                If iguais.Count = 0 Then Return curtos
                For Each k In iguais
                    meios(k) += 1
                Next
            Loop
        End Function

        Public Shared Function ReduzNomesMantendoDiferencasEntreEles(Alunos As Dictionary(Of Integer, InovarDal.DALIDENT.IdentAluno)) As Dictionary(Of Integer, String)
            Return ReduzNomesMantendoDiferencasEntreEles(Alunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome))
        End Function

        ''' <summary>The first and the last word of a name (Item1, Item2); a one-word name gives it twice.</summary>
        Public Shared Function GetPrimeiroUltimoNome(Nome As String) As Tuple(Of String, String)
            Dim partes() As String = (Nome & "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            If partes.Length = 0 Then Return Tuple.Create("", "")
            Return Tuple.Create(partes(0), partes(partes.Length - 1))
        End Function

        ''' <summary>The first character that the text repeats more than X times in a row; SemRepeticao when none does.</summary>
        Public Shared Function CharItIsRepetingX(Texto As String, X As Integer, SemRepeticao As Char) As Char
            Dim s As String = Texto & ""
            Dim seguidos As Integer = 0
            For i As Integer = 0 To s.Length - 1
                seguidos = If(i > 0 AndAlso s(i) = s(i - 1), seguidos + 1, 1)
                If seguidos > X Then Return s(i)
            Next
            Return SemRepeticao
        End Function
#End Region

#Region "Documentos e contactos"
        ''' <summary>
        ''' True for a Portuguese tax number: nine digits whose last one is the check digit
        ''' (11 minus the sum of the first eight weighted 9 to 2, modulo 11; 0 when that is 10 or 11).
        ''' </summary>
        Public Shared Function ValidaNIF(NIF As String) As Boolean
            Dim s As String = Trim(NIF & "")
            If Not Regex.IsMatch(s, "^\d{9}$") OrElse s(0) = "0"c Then Return False
            Dim soma As Integer = 0
            For i As Integer = 0 To 7
                soma += (AscW(s(i)) - 48) * (9 - i)
            Next
            Dim controlo As Integer = 11 - soma Mod 11
            If controlo >= 10 Then controlo = 0
            Return controlo = AscW(s(8)) - 48
        End Function

        ''' <summary>
        ''' True for a Citizen Card number ("12345678 9 ZZ1"): eight digits, a check digit, two
        ''' letters or digits and a last check digit, whose values (letters A=10 to Z=35), every second
        ''' one from the right doubled (less 9 above 9), add up to a multiple of 10.
        ''' </summary>
        Public Shared Function VerificaCCValido(Numero As String) As Boolean
            Dim s As String = (Numero & "").Replace(" ", "").ToUpperInvariant()
            If Not Regex.IsMatch(s, "^\d{9}[A-Z0-9]{2}\d$") Then Return False
            Dim soma As Integer = 0
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = s(s.Length - 1 - i)
                Dim v As Integer = If(Char.IsDigit(c), AscW(c) - 48, AscW(c) - 55)
                If i Mod 2 = 1 Then
                    v *= 2
                    If v > 9 Then v -= 9
                End If
                soma += v
            Next
            Return soma Mod 10 = 0
        End Function

        ''' <summary>The document an identification number can be: a valid Citizen Card number, an identity card number (5 to 9 digits), or Outro.</summary>
        Public Shared Function VerificaTipoDocumentoPossivel(NumDoc As String) As TipoIdentificacaoEnum
            Dim s As String = (NumDoc & "").Replace(" ", "")
            If VerificaCCValido(s) Then Return TipoIdentificacaoEnum.CC
            If Regex.IsMatch(s, "^\d{5,9}$") Then Return TipoIdentificacaoEnum.BI
            Return TipoIdentificacaoEnum.Outro
        End Function

        ''' <summary>True for a Portuguese mobile number: nine digits from 91, 92, 93 or 96, after an optional +351 or 00351.</summary>
        Public Shared Function IsCellPhoneNumber(Numero As String) As Boolean
            Dim s As String = Regex.Replace(Numero & "", "[\s\-\.]", "")
            s = Regex.Replace(s, "^(\+|00)351", "")
            Return Regex.IsMatch(s, "^9[1236]\d{7}$")
        End Function
#End Region

#Region "Datas e horas"
        ''' <summary>The time gone from Inicio to Fim as "HH:mm:ss", as the progress messages show it.</summary>
        Public Shared Function GetContagemDiferencaEntreHoras(Inicio As Date, Fim As Date) As String
            Dim d As TimeSpan = Fim - Inicio
            Return CInt(Math.Floor(d.TotalHours)).ToString("00") & ":" & d.Minutes.ToString("00") & ":" & d.Seconds.ToString("00")
        End Function

        ''' <summary>The time from HoraInicio to HoraTermo ("HH:mm"); Zero when either is no time or the end comes first.</summary>
        Public Shared Function CalculaDiferencaEntreHoras(HoraInicio As String, HoraTermo As String) As TimeSpan
            If Not EHora(HoraInicio) OrElse Not EHora(HoraTermo) Then Return TimeSpan.Zero
            Dim d As TimeSpan = TimeSpan.Parse(Trim(HoraTermo), CultureInfo.InvariantCulture) - TimeSpan.Parse(Trim(HoraInicio), CultureInfo.InvariantCulture)
            Return If(d < TimeSpan.Zero, TimeSpan.Zero, d)
        End Function

        ''' <summary>The working days of month Mes of year Ano: Monday to Friday without the national holidays.</summary>
        Public Shared Function DiasUteisMes(Mes As Integer, Ano As Integer) As List(Of Date)
            Return Enumerable.Range(1, Date.DaysInMonth(Ano, Mes)).Select(Function(d) New Date(Ano, Mes, d)).
                Where(Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday AndAlso Not Datas.DiaFeriado(d)).ToList()
        End Function

        ''' <summary>The day of the week numbered as DayOfWeek does (0 Sunday, 1 Monday, ... 6 Saturday).</summary>
        Public Shared Function DaDayOfWeek(Dia As Integer) As DayOfWeek
            Return CType(((Dia Mod 7) + 7) Mod 7, DayOfWeek)
        End Function

        ''' <summary>The Portuguese name of a weekday numbered 1 (Sunday, "domingo") to 7 (Saturday, "sábado"); "" for another number.</summary>
        Public Shared Function DaDiaSemanaTexto(Dia As Integer) As String
            If Dia < 1 OrElse Dia > 7 Then Return ""
            Return CulturaPortuguesa.DateTimeFormat.GetDayName(CType(Dia - 1, DayOfWeek))
        End Function

        ''' <summary>The Portuguese name of the weekday of Data ("segunda-feira"), or its short form ("seg") when Abreviado.</summary>
        Public Shared Function DaDiaSemana(Data As Date, Abreviado As Boolean) As String
            Dim nome As String = If(Abreviado, CulturaPortuguesa.DateTimeFormat.GetAbbreviatedDayName(Data.DayOfWeek), CulturaPortuguesa.DateTimeFormat.GetDayName(Data.DayOfWeek))
            Return nome.TrimEnd("."c)
        End Function

        Public Shared Function DateTo_ddmmyyyy_ComTracos(Data As Date) As String
            Return DaFormatoDataCorrecto(Data)
        End Function

        ''' <summary>The months 1 to 12 and their Portuguese names ("Janeiro" ... "Dezembro").</summary>
        Public Shared Function GetDicionarioMeses() As Dictionary(Of Integer, String)
            Return Enumerable.Range(1, 12).ToDictionary(Function(m) m, Function(m) DaNomeMes(m, False, False))
        End Function

        ''' <summary>
        ''' Start and end of the active period (1, 2 or 3) among the three periods given; any other
        ''' period gives the whole year, from the start of the first to the end of the third.
        ''' </summary>
        Public Shared Function GetDatasPeriodo(PeriodoActivo As Integer, P1Inicio As Object, P1Fim As Object, P2Inicio As Object, P2Fim As Object, P3Inicio As Object, P3Fim As Object) As Tuple(Of Date, Date)
            Select Case PeriodoActivo
                Case 1 : Return Tuple.Create(CDateMinha(P1Inicio), CDateMinha(P1Fim))
                Case 2 : Return Tuple.Create(CDateMinha(P2Inicio), CDateMinha(P2Fim))
                Case 3 : Return Tuple.Create(CDateMinha(P3Inicio), CDateMinha(P3Fim))
                Case Else : Return Tuple.Create(CDateMinha(P1Inicio), CDateMinha(P3Fim))
            End Select
        End Function

        ''' <summary>The school year (its first calendar year; it starts in September) of a date.</summary>
        Public Shared Function DaAnoLetivo(Data As Date) As Integer
            Return If(Data.Month >= 9, Data.Year, Data.Year - 1)
        End Function

        ''' <summary>Every school year from that of the earliest date to that of the latest.</summary>
        Public Shared Function GetSchoolYears(Datas As IEnumerable(Of Date)) As List(Of Integer)
            If Datas Is Nothing OrElse Not Datas.Any() Then Return New List(Of Integer)
            Dim primeiro As Integer = DaAnoLetivo(Datas.Min()), ultimo As Integer = DaAnoLetivo(Datas.Max())
            Return Enumerable.Range(primeiro, ultimo - primeiro + 1).ToList()
        End Function

        ''' <summary>The age until which school is compulsory.</summary>
        Public Shared Function IdadeEscolaridadeObrigatoria() As Integer
            Return 18
        End Function

        ''' <summary>True while a person born on DataNascimento is under the compulsory school age on Data.</summary>
        Public Shared Function VerificaIdade_EscolaridadeObrigatoria(DataNascimento As Date, Data As Date) As Boolean
            Return DataNascimento > Date.MinValue AndAlso CalculaIdade(DataNascimento, Data) < IdadeEscolaridadeObrigatoria()
        End Function
#End Region

#Region "Listas e tabelas"
        ''' <summary>The list in consecutive parts of at most Tamanho items, e.g. for IN lists that SQL Server limits.</summary>
        Public Shared Function GetSplittedList(Of T)(Lista As IEnumerable(Of T), Tamanho As Integer) As List(Of List(Of T))
            Dim partes As New List(Of List(Of T))
            If Lista Is Nothing Then Return partes
            Dim parte As New List(Of T)
            For Each item As T In Lista
                parte.Add(item)
                If parte.Count >= Math.Max(1, Tamanho) Then
                    partes.Add(parte)
                    parte = New List(Of T)
                End If
            Next
            If parte.Count > 0 Then partes.Add(parte)
            Return partes
        End Function

        ''' <summary>The whole numbers from X to Y, both included (none when Y is below X).</summary>
        Public Shared Function ForXtoY(X As Integer, Y As Integer) As List(Of Integer)
            Return Enumerable.Range(X, Math.Max(0, Y - X + 1)).ToList()
        End Function

        ''' <summary>The whole numbers from X to Y, both included, as text.</summary>
        Public Shared Function ForXtoY_String(X As Integer, Y As Integer) As List(Of String)
            Return ForXtoY(X, Y).ConvertAll(Function(n) CStr(n))
        End Function

        ''' <summary>
        ''' A copy of the table with its rows ordered by Coluna: as T where every value of the column
        ''' converts to T (so "10" comes after "9" with T Integer), else as Portuguese text ignoring
        ''' case. Empty cells come first when ascending, last when descending; equal values keep
        ''' their order.
        ''' </summary>
        Public Shared Function SortDT(Of T)(dt As DataTable, Coluna As String, Ascendente As Boolean) As DataTable
            Dim linhas = dt.Rows.Cast(Of DataRow)().ToList()
            Dim valores As New Dictionary(Of DataRow, T)
            Dim tipados As Boolean = True
            For Each r In linhas
                If r.IsNull(Coluna) Then Continue For
                Try
                    valores(r) = CType(Convert.ChangeType(r(Coluna), GetType(T), CulturaPortuguesa), T)
                Catch ex As Exception
                    tipados = False
                    Exit For
                End Try
            Next

            Dim ordem As IOrderedEnumerable(Of DataRow)
            Dim comValor As Func(Of DataRow, Boolean) = Function(r) Not r.IsNull(Coluna)
            If tipados Then
                Dim chave As Func(Of DataRow, T) = Function(r) If(valores.ContainsKey(r), valores(r), Nothing)
                ordem = If(Ascendente, linhas.OrderBy(comValor).ThenBy(chave), linhas.OrderByDescending(comValor).ThenByDescending(chave))
            Else
                Dim texto As Func(Of DataRow, String) = Function(r) Convert.ToString(r(Coluna), CulturaPortuguesa)
                Dim comparador = StringComparer.Create(CulturaPortuguesa, True)
                ordem = If(Ascendente, linhas.OrderBy(comValor).ThenBy(texto, comparador), linhas.OrderByDescending(comValor).ThenByDescending(texto, comparador))
            End If

            Dim resultado As DataTable = dt.Clone()
            For Each r In ordem
                resultado.ImportRow(r)
            Next
            Return resultado
        End Function

        ''' <summary>A view of the table sorted by Coluna (ToTable gives the sorted copy).</summary>
        Public Shared Function SortDataTable(dt As DataTable, Coluna As String, Ascendente As Boolean) As DataView
            Return New DataView(dt) With {.Sort = "[" & Coluna & "]" & If(Ascendente, " ASC", " DESC")}
        End Function

        ''' <summary>
        ''' Fills the empty cells of the rows that match Filtro ("" for every row) with values given
        ''' as "Coluna # Valor" ("Periodo # 0"). A column the table lacks is added (Integer when the
        ''' value is a whole number, else text), so that every row gets the value. Returns the table.
        ''' </summary>
        Public Shared Function SetValueToCellsOn(dt As DataTable, Filtro As String, ParamArray Valores As String()) As DataTable
            Dim linhas As DataRow() = If(String.IsNullOrWhiteSpace(Filtro), dt.Select(), dt.Select(Filtro))
            For Each par As String In Valores
                Dim i As Integer = par.IndexOf("#"c)
                If i < 0 Then Continue For
                Dim coluna As String = Trim(par.Substring(0, i)), valor As String = Trim(par.Substring(i + 1))
                If Not dt.Columns.Contains(coluna) Then
                    Dim n As Integer
                    dt.Columns.Add(coluna, If(Integer.TryParse(valor, n), GetType(Integer), GetType(String)))
                End If
                Dim tipo As Type = dt.Columns(coluna).DataType
                For Each r As DataRow In linhas
                    If r.IsNull(coluna) Then r(coluna) = Convert.ChangeType(valor, tipo, CultureInfo.InvariantCulture)
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Sorts the students: by name when Alfabeticamente, else by process number when
        ''' PorProcesso, else by their number in the class (then by name). The sorted list replaces
        ''' the caller's.
        ''' </summary>
        Public Shared Sub SetStudentsSorted(Of T)(ByRef Students As IEnumerable(Of T), Nome As Func(Of T, String), Numero As Func(Of T, Integer), Processo As Func(Of T, Integer), Alfabeticamente As Boolean, PorProcesso As Boolean)
            Dim comparador = StringComparer.Create(CulturaPortuguesa, True)
            If Alfabeticamente Then
                Students = Students.OrderBy(Nome, comparador).ToList()
            ElseIf PorProcesso Then
                Students = Students.OrderBy(Processo).ThenBy(Nome, comparador).ToList()
            Else
                Students = Students.OrderBy(Numero).ThenBy(Nome, comparador).ToList()
            End If
        End Sub

        ''' <summary>Copies each readable property of De to the writable property of Para of the same name and type; returns Para.</summary>
        Public Shared Function CopyValues(Of T, TT)(De As T, Para As TT) As TT
            Dim destino = GetType(TT).GetProperties().Where(Function(p) p.CanWrite).ToDictionary(Function(p) p.Name)
            For Each p In GetType(T).GetProperties().Where(Function(x) x.CanRead AndAlso x.GetIndexParameters().Length = 0)
                Dim d As Reflection.PropertyInfo = Nothing
                If destino.TryGetValue(p.Name, d) AndAlso d.PropertyType.IsAssignableFrom(p.PropertyType) Then d.SetValue(Para, p.GetValue(De))
            Next
            Return Para
        End Function

        ''' <summary>Copies into the record Para every column of De that Para's table also has, except Para's key.</summary>
        Public Shared Sub CopySubSonicTablesData(Of T As {SubSonic.RecordBase(Of T), New}, TT As {SubSonic.RecordBase(Of TT), New})(De As T, Para As TT)
            Dim origem = SubSonic.RecordBase(Of T).GetSchema().Columns.Select(Function(c) c.ColumnName.ToLowerInvariant()).ToList()
            For Each c In SubSonic.RecordBase(Of TT).GetSchema().Columns
                If c.IsPrimaryKey OrElse Not origem.Contains(c.ColumnName.ToLowerInvariant()) Then Continue For
                Para.SetColumnValue(c.ColumnName, De.GetColumnValue(Of Object)(c.ColumnName))
            Next
        End Sub
#End Region

#Region "Ficheiros"
        ''' <summary>
        ''' One PDF with the pages of every PDF given, in order (PDFsharp); with ComMarcadores each
        ''' document's first page gets an outline entry ("1", "2", ...), with Comprimir the page
        ''' contents are compressed. Nothing when no PDF is given.
        ''' </summary>
        Public Shared Function JuntarVariosPDFsNumSo(Pdfs As List(Of IO.Stream), ComMarcadores As Boolean, Comprimir As Boolean) As Byte()
            If Pdfs Is Nothing OrElse Pdfs.Count = 0 Then Return Nothing
            Using resultado As New PdfSharp.Pdf.PdfDocument()
                resultado.Options.CompressContentStreams = Comprimir
                For i As Integer = 0 To Pdfs.Count - 1
                    If Pdfs(i).CanSeek Then Pdfs(i).Position = 0
                    Using origem = PdfSharp.Pdf.IO.PdfReader.Open(Pdfs(i), PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                        For Each pagina As PdfSharp.Pdf.PdfPage In origem.Pages
                            Dim nova = resultado.AddPage(pagina)
                            If ComMarcadores AndAlso pagina Is origem.Pages(0) Then resultado.Outlines.Add(CStr(i + 1), nova)
                        Next
                    End Using
                Next
                Using ms As New IO.MemoryStream()
                    resultado.Save(ms, False)
                    Return ms.ToArray()
                End Using
            End Using
        End Function
#End Region

#Region "SQL"
        ''' <summary>"@nome" for a parameter written with or without its @ (blanks around it dropped).</summary>
        Private Shared Function NomeParametro(Parametro As String) As String
            Dim p As String = Trim(Parametro & "")
            Return If(p.StartsWith("@"), p, "@" & p)
        End Function

        Private Shared Function DiaDaColuna(Coluna As String) As String
            Return "CONVERT(DATE, " & Coluna & ")"
        End Function

        ''' <summary>The column's day between the days of two date parameters, both included.</summary>
        Public Shared Function SQLIsBetweenParam(Coluna As String, ParamInicio As String, ParamFim As String) As String
            Return SQLIsBetween(Coluna, ParamInicio, ParamFim)
        End Function

        ''' <summary>
        ''' The column's day between the days of two date parameters, both included, and, when Dias
        ''' are given, falling on one of those weekdays (counted the same whatever SET DATEFIRST says).
        ''' </summary>
        Public Overloads Shared Function SQLIsBetween(Coluna As String, ParamInicio As String, ParamFim As String, ParamArray Dias As DayOfWeek()) As String
            Dim sql As String = DiaDaColuna(Coluna) & " BETWEEN CONVERT(DATE, " & NomeParametro(ParamInicio) & ") AND CONVERT(DATE, " & NomeParametro(ParamFim) & ")"
            If Dias IsNot Nothing AndAlso Dias.Length > 0 Then
                sql &= " AND (DATEPART(WEEKDAY, " & Coluna & ") + @@DATEFIRST - 1) % 7 IN (" & String.Join(", ", Dias.Select(Function(d) CInt(d)).Distinct()) & ")"
            End If
            Return sql
        End Function

        Public Overloads Shared Function SQLDateEqual(Coluna As String, Parametro As String) As String
            Return DiaDaColuna(Coluna) & " = CONVERT(DATE, " & NomeParametro(Parametro) & ")"
        End Function

        Public Overloads Shared Function SQLDateLess(Coluna As String, Parametro As String) As String
            Return DiaDaColuna(Coluna) & " < CONVERT(DATE, " & NomeParametro(Parametro) & ")"
        End Function

        Public Overloads Shared Function SQLDateLessOrEqual(Coluna As String, Parametro As String) As String
            Return DiaDaColuna(Coluna) & " <= CONVERT(DATE, " & NomeParametro(Parametro) & ")"
        End Function

        Public Overloads Shared Function SQLDateGreaterOrEqual(Coluna As String, Parametro As String) As String
            Return DiaDaColuna(Coluna) & " >= CONVERT(DATE, " & NomeParametro(Parametro) & ")"
        End Function

        Public Shared Function SQLDateGreater(Coluna As String, Parametro As String) As String
            Return DiaDaColuna(Coluna) & " > CONVERT(DATE, " & NomeParametro(Parametro) & ")"
        End Function

        ''' <summary>The column containing the text of a parameter: "Coluna LIKE '%' + @p + '%'".</summary>
        Public Shared Function BuildLikeParam(Coluna As String, Parametro As String) As String
            Return Coluna & " LIKE '%' + " & NomeParametro(Parametro) & " + '%'"
        End Function

        ''' <summary>True when the database of the connection string has the table.</summary>
        Public Shared Function VerificaExisteTabela(ConnectionString As String, Tabela As String) As Boolean
            Return MilaLia.Core.SQL.Q(ConnectionString, "SELECT 1 FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @Tabela", MilaLia.Core.SQL.Parameter("@Tabela", Tabela)).Rows.Count > 0
        End Function

        ''' <summary>True when the table of the database of the connection string has the column.</summary>
        Public Shared Function VerificaExisteCampoTabela(ConnectionString As String, Tabela As String, Campo As String) As Boolean
            Return MilaLia.Core.SQL.Q(ConnectionString, "SELECT 1 FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @Tabela AND COLUMN_NAME = @Campo",
                                      MilaLia.Core.SQL.Parameter("@Tabela", Tabela), MilaLia.Core.SQL.Parameter("@Campo", Campo)).Rows.Count > 0
        End Function

        ''' <summary>The name of the (first) primary key column of the table; "" when it has none.</summary>
        Public Shared Function GetIDColumnName(ConnectionString As String, Tabela As String) As String
            Dim dt As DataTable = MilaLia.Core.SQL.Q(ConnectionString,
                "SELECT k.COLUMN_NAME FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS c INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE k ON k.CONSTRAINT_NAME = c.CONSTRAINT_NAME AND k.TABLE_NAME = c.TABLE_NAME " &
                "WHERE c.CONSTRAINT_TYPE = 'PRIMARY KEY' AND c.TABLE_NAME = @Tabela ORDER BY k.ORDINAL_POSITION", MilaLia.Core.SQL.Parameter("@Tabela", Tabela))
            Return If(dt.Rows.Count = 0, "", CStr(dt.Rows(0)(0)))
        End Function
#End Region

    End Class
End Namespace
