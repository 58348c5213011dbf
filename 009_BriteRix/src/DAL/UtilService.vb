Imports System.Data.SqlClient
Imports System.Globalization
Imports System.IO
Imports System.Drawing
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' The helpers the services share: plain SQL against a connection string, the SQL text of
    ''' date comparisons and IN lists, dates read in the Portuguese form (dd-MM-yyyy), names,
    ''' numbers in words, rounding, and a few lookups in the school databases.
    ''' </summary>
    Public Class UtilService

        Private Shared ReadOnly CulturaPT As CultureInfo = New CultureInfo("pt-PT")

        Public Enum ClassesEventos
            Falta = 0
            Comportamento = 1
            Agenda = 2
            Notificacoes = 3
        End Enum

#Region "SQL"
        Public Shared Function GetDataSet(ByVal connectionString As String, ByVal query As String) As DataSet
            Dim ds As New DataSet
            Using da As New SqlDataAdapter(query, connectionString)
                da.Fill(ds)
            End Using
            Return ds
        End Function

        Public Shared Sub ExecuteSQL(ByVal connectionString As String, ByVal query As String)
            Using conn As New SqlConnection(connectionString), cmd As New SqlCommand(query, conn)
                conn.Open()
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>
        ''' "(1, 2, 3)" for an IN clause. An empty list gives "(Vazio)" where Vazio is the value
        ''' given for it, or "(0)" when that is empty too, so the SQL stays valid and matches no key.
        ''' </summary>
        Public Shared Function BuildIN(Of T)(ByVal Lista As IEnumerable(Of T), Optional ByVal Vazio As String = "") As String
            Dim valores As New List(Of String)
            For Each v As T In Lista
                valores.Add(ValorSQL(v))
            Next
            If valores.Count = 0 Then valores.Add(If(String.IsNullOrEmpty(Vazio), "0", Vazio))
            Return "(" & String.Join(", ", valores) & ")"
        End Function

        ''' <summary>
        ''' "(@Nome0, @Nome1, ...)" for an IN clause of new SQL, adding one parameter per value to
        ''' Parametros; an empty list gives "(NULL)", which matches nothing.
        ''' </summary>
        Friend Shared Function ParametrosIN(Of T)(ByVal Nome As String, ByVal Valores As IEnumerable(Of T), ByVal Parametros As List(Of SqlParameter)) As String
            Dim nomes As New List(Of String)
            For Each v As T In Valores
                Dim n As String = "@" & Nome & nomes.Count
                nomes.Add(n)
                Parametros.Add(MilaLia.Core.SQL.Parameter(n, v))
            Next
            Return "(" & If(nomes.Count = 0, "NULL", String.Join(", ", nomes)) & ")"
        End Function

        Private Shared Function ValorSQL(ByVal v As Object) As String
            If TypeOf v Is String Then Return "'" & FazTextoSQL(CStr(v)) & "'"
            If TypeOf v Is Date Then Return "'" & ToYYYYMMDD(CDate(v)) & "'"
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Doubles the single quotes of a text that goes between quotes in SQL.</summary>
        Public Shared Function FazTextoSQL(ByVal Texto As String) As String
            Return (Texto & "").Replace("'", "''")
        End Function

        ''' <summary>yyyyMMdd, the date form SQL Server reads the same under every language.</summary>
        Public Shared Function ToYYYYMMDD(ByVal Data As Date) As String
            Return Data.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function DiaSQL(ByVal Coluna As String) As String
            Return "CONVERT(DATE, " & Coluna & ")"
        End Function

        ''' <summary>The column's day (its time dropped) between both days, both included.</summary>
        Public Shared Function SQLIsBetween(ByVal Coluna As String, ByVal DataInicio As Date, ByVal DataFim As Date) As String
            Return DiaSQL(Coluna) & " BETWEEN '" & ToYYYYMMDD(DataInicio) & "' AND '" & ToYYYYMMDD(DataFim) & "'"
        End Function

        ''' <summary>The column between both moments, times included.</summary>
        Public Shared Function SQLIsBetweenComHoras(ByVal Coluna As String, ByVal DataInicio As Date, ByVal DataFim As Date) As String
            Return Coluna & " BETWEEN '" & DataInicio.ToString("yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture) & "' AND '" & DataFim.ToString("yyyyMMdd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        Public Shared Function SQLDateEqual(ByVal Coluna As String, ByVal Data As Date) As String
            Return DiaSQL(Coluna) & " = '" & ToYYYYMMDD(Data) & "'"
        End Function

        Public Shared Function SQLDateLess(ByVal Coluna As String, ByVal Data As Date) As String
            Return DiaSQL(Coluna) & " < '" & ToYYYYMMDD(Data) & "'"
        End Function

        Public Shared Function SQLDateLessOrEqual(ByVal Coluna As String, ByVal Data As Date) As String
            Return DiaSQL(Coluna) & " <= '" & ToYYYYMMDD(Data) & "'"
        End Function

        Public Shared Function SQLDateGreaterOrEqual(ByVal Coluna As String, ByVal Data As Date) As String
            Return DiaSQL(Coluna) & " >= '" & ToYYYYMMDD(Data) & "'"
        End Function

        ''' <summary>The name of the database behind a SubSonic provider.</summary>
        Public Shared Function DaNomeBaseDados(ByVal NomeProvider As String) As String
            Return New SqlConnectionStringBuilder(SubSonic.DataService.GetInstance(NomeProvider).DefaultConnectionString).InitialCatalog
        End Function

        ''' <summary>
        ''' The connection string of the MISI database, named "InovarMISI" in the program's config;
        ''' "" when the config has none.
        ''' </summary>
        Public Shared Function DaConnectionStringInovarMISI() As String
            Dim cs = System.Configuration.ConfigurationManager.ConnectionStrings("InovarMISI")
            Return If(cs Is Nothing, "", cs.ConnectionString)
        End Function

        Public Shared Function ToTypedList(Of T As New)(ByVal dt As DataTable) As List(Of T)
            Return dt.ToTypedList(Of T)()
        End Function
#End Region

#Region "Valores"
        ''' <summary>The value, or Defeito when it is Nothing, DBNull or does not convert to T.</summary>
        Public Shared Function TryGetValue(Of T)(ByVal Valor As Object, ByVal Defeito As T) As T
            If Valor Is Nothing OrElse Valor Is DBNull.Value Then Return Defeito
            Try
                Return CType(Convert.ChangeType(Valor, GetType(T), CulturaPT), T)
            Catch ex As Exception
                Return Defeito
            End Try
        End Function

        ''' <summary>
        ''' A date from a Date or from its text in the Portuguese form ("31-07-2021",
        ''' "31/07/2021 10:30"), whatever the culture of the machine. SoData drops the time.
        ''' Nothing, DBNull and "" give Date.MinValue.
        ''' </summary>
        Public Shared Function CDateMinha(ByVal Valor As Object, Optional ByVal SoData As Boolean = False) As Date
            Dim d As Date
            If Valor Is Nothing OrElse Valor Is DBNull.Value Then Return Date.MinValue
            If TypeOf Valor Is Date Then
                d = CDate(Valor)
            Else
                Dim s As String = Trim(CStr(Valor))
                If s = "" Then Return Date.MinValue
                d = Date.Parse(s, CulturaPT)
            End If
            Return If(SoData, d.Date, d)
        End Function

        ''' <summary>True when Data falls between Inicio and Fim, both included.</summary>
        Public Shared Function DataEntreLimites(ByVal Data As Date, ByVal Inicio As Date, ByVal Fim As Date) As Boolean
            Return Data >= Inicio AndAlso Data <= Fim
        End Function

        ''' <summary>
        ''' Data inside Inicio..Fim stays; before Inicio it becomes Inicio; after Fim it becomes
        ''' DataLimite, a day past every period, so that the period is left out.
        ''' </summary>
        Public Shared Function GetDataEntreLimites(ByVal Data As Date, ByVal Inicio As Date, ByVal Fim As Date, ByVal DataLimite As Date) As Date
            If Data < Inicio Then Return Inicio
            If Data > Fim Then Return DataLimite
            Return Data
        End Function

        ''' <summary>"dd-MM-yyyy", the form SQL Server reads with CONVERT style 105.</summary>
        Public Shared Function DaFormatoDataCorrecto(ByVal Data As Date) As String
            Return Data.ToString("dd-MM-yyyy", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>"HH:mm" from a time given as "9:5", "09:05:00" or a date with its time.</summary>
        Public Shared Function ListarHora(ByVal Hora As String) As String
            If String.IsNullOrEmpty(Hora) Then Return ""
            Dim d As Date
            If Date.TryParse(Hora, CulturaPT, DateTimeStyles.NoCurrentDateDefault, d) Then Return d.ToString("HH:mm")
            Return Hora
        End Function

        ''' <summary>Age in whole years on Data.</summary>
        Public Shared Function CalculaIdade(ByVal DataNascimento As Date, ByVal Data As Date) As Integer
            Dim idade As Integer = Data.Year - DataNascimento.Year
            If Data.Month < DataNascimento.Month OrElse (Data.Month = DataNascimento.Month AndAlso Data.Day < DataNascimento.Day) Then idade -= 1
            Return Math.Max(idade, 0)
        End Function

        Public Shared Function DaNomeMes(ByVal Mes As Integer, Optional ByVal Abreviado As Boolean = False, Optional ByVal Maiusculas As Boolean = False) As String
            If Mes < 1 OrElse Mes > 12 Then Return ""
            Dim nome As String = If(Abreviado, CulturaPT.DateTimeFormat.GetAbbreviatedMonthName(Mes), CulturaPT.DateTimeFormat.GetMonthName(Mes))
            nome = If(Maiusculas, nome.ToUpper(CulturaPT), CulturaPT.TextInfo.ToTitleCase(nome))
            Return nome
        End Function

        ''' <summary>
        ''' The day numbers ("1" to "31") of month Mes of year Ano, without Saturdays and Sundays
        ''' when SoDiasUteis, then "0" (a blank day) up to the 23 day columns of the monthly maps.
        ''' </summary>
        Public Shared Function ConstroiListaDiasMes(ByVal Mes As Integer, ByVal Ano As Integer, ByVal SoDiasUteis As Boolean) As List(Of String)
            Dim dias As New List(Of String)
            For d As Integer = 1 To Date.DaysInMonth(Ano, Mes)
                Dim dia As New Date(Ano, Mes, d)
                If SoDiasUteis AndAlso (dia.DayOfWeek = DayOfWeek.Saturday OrElse dia.DayOfWeek = DayOfWeek.Sunday) Then Continue For
                dias.Add(CStr(d))
            Next
            Do While dias.Count < 23
                dias.Add("0")
            Loop
            Return dias
        End Function

        ''' <summary>Monday to Friday of Data's week, and Saturday when ComSabado.</summary>
        Public Shared Function DaDatasSemana(ByVal Data As Date, ByVal ComSabado As Boolean) As List(Of Date)
            Dim segunda As Date = Data.Date.AddDays(-((CInt(Data.DayOfWeek) + 6) Mod 7))
            Dim dias As New List(Of Date)
            For i As Integer = 0 To If(ComSabado, 5, 4)
                dias.Add(segunda.AddDays(i))
            Next
            Return dias
        End Function

        ''' <summary>The days of the first week after Data's that has no holiday on a working day.</summary>
        Public Shared Function DaDatasSemanaPosteriorMaisProximaSemFeriados(ByVal Data As Date, ByVal ComSabado As Boolean) As List(Of Date)
            Dim semana As List(Of Date) = DaDatasSemana(Data.AddDays(7), ComSabado)
            Do While semana.Any(Function(d) Datas.DiaFeriado(d))
                semana = DaDatasSemana(semana(0).AddDays(7), ComSabado)
            Loop
            Return semana
        End Function

        Public Shared ReadOnly Property Datas As New Calendario

        Public Shared Function DiaFeriado(ByVal Data As Date) As Boolean
            Return Datas.DiaFeriado(Data)
        End Function

        ''' <summary>The national holidays of Portugal.</summary>
        Public Class Calendario
            Public Function DiaFeriado(ByVal Data As Date) As Boolean
                Dim d As Date = Data.Date
                Dim fixos() As Integer = {101, 425, 501, 610, 815, 1005, 1101, 1201, 1208, 1225}
                If fixos.Contains(d.Month * 100 + d.Day) Then Return True
                Dim pascoa As Date = DomingoPascoa(d.Year)
                Return d = pascoa OrElse d = pascoa.AddDays(-2) OrElse d = pascoa.AddDays(60)
            End Function

            ''' <summary>Easter Sunday (Gregorian calendar, anonymous algorithm).</summary>
            Public Function DomingoPascoa(ByVal Ano As Integer) As Date
                Dim a As Integer = Ano Mod 19, b As Integer = Ano \ 100, c As Integer = Ano Mod 100
                Dim h As Integer = (19 * a + b - b \ 4 - (b - (b + 8) \ 25 + 1) \ 3 + 15) Mod 30
                Dim l As Integer = (32 + 2 * (b Mod 4) + 2 * (c \ 4) - h - c Mod 4) Mod 7
                Dim m As Integer = (a + 11 * h + 22 * l) \ 451
                Dim mes As Integer = (h + l - 7 * m + 114) \ 31
                Dim dia As Integer = (h + l - 7 * m + 114) Mod 31 + 1
                Return New Date(Ano, mes, dia)
            End Function
        End Class
#End Region

#Region "Números"
        Public Shared Function Arredonda(ByVal Valor As Double, ByVal CasasDecimais As Integer) As Double
            Return Math.Round(Valor, CasasDecimais, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>Hours as the FSE forms take them: two decimal places.</summary>
        Public Shared Function ArredondaParaValoresFSE(ByVal Valor As Double) As Double
            Return Arredonda(Valor, 2)
        End Function

        ''' <summary>Cuts (does not round) Valor to CasasDecimais places: 13.79 at 1 gives 13.7.</summary>
        Public Shared Function F_Truncate(ByVal Valor As Double, ByVal CasasDecimais As Integer) As Double
            Dim f As Double = Math.Pow(10, CasasDecimais)
            Return Math.Truncate(Math.Round(Valor * f, 9)) / f
        End Function

        Private Shared ReadOnly Unidades() As String = {"zero", "um", "dois", "três", "quatro", "cinco", "seis", "sete", "oito", "nove", "dez", "onze", "doze", "treze", "catorze", "quinze", "dezasseis", "dezassete", "dezoito", "dezanove"}
        Private Shared ReadOnly Dezenas() As String = {"", "", "vinte", "trinta", "quarenta", "cinquenta", "sessenta", "setenta", "oitenta", "noventa"}
        Private Shared ReadOnly Centenas() As String = {"", "cento", "duzentos", "trezentos", "quatrocentos", "quinhentos", "seiscentos", "setecentos", "oitocentos", "novecentos"}

        ''' <summary>A whole number from 0 to 999 999 in Portuguese words: 14 gives "catorze", 121 "cento e vinte e um", 1999 "mil novecentos e noventa e nove".</summary>
        Public Shared Function PorExtenso2(ByVal Numero As Integer) As String
            If Numero < 0 OrElse Numero > 999999 Then Return CStr(Numero)
            If Numero >= 1000 Then
                Dim milhares As String = If(Numero \ 1000 = 1, "mil", PorExtenso2(Numero \ 1000) & " mil")
                Dim resto As Integer = Numero Mod 1000
                If resto = 0 Then Return milhares
                ' "e" before a last group under a hundred or of whole hundreds: "dois mil e vinte e quatro", "mil e cem", "mil cento e um".
                Return milhares & If(resto < 100 OrElse resto Mod 100 = 0, " e ", " ") & PorExtenso2(resto)
            End If
            If Numero < 20 Then Return Unidades(Numero)
            If Numero = 100 Then Return "cem"
            If Numero >= 100 Then
                Return Centenas(Numero \ 100) & If(Numero Mod 100 = 0, "", " e " & PorExtenso2(Numero Mod 100))
            End If
            Return Dezenas(Numero \ 10) & If(Numero Mod 10 = 0, "", " e " & Unidades(Numero Mod 10))
        End Function
#End Region

#Region "Textos"
        ''' <summary>The name without accents (StripAccents of MilaLia.Core).</summary>
        Public Shared Function StripAccents(ByVal Texto As String) As String
            Return MilaLia.Core.Extensions.StringExt.StripAccents(Texto & "")
        End Function

        ''' <summary>First and last name: "Ana Maria Costa Silva" gives "Ana Silva".</summary>
        Public Shared Function DaPrimeiroUltimoNome(ByVal Nome As String) As String
            Dim partes() As String = Split(Trim(Nome & ""), " ").Where(Function(p) p <> "").ToArray()
            If partes.Length <= 1 Then Return Trim(Nome & "")
            Return partes(0) & " " & partes(partes.Length - 1)
        End Function

        ''' <summary>The short form of a name shown in lists and prints: its first and last name.</summary>
        Public Shared Function DaNomeReduzido(ByVal Nome As String) As String
            Return DaPrimeiroUltimoNome(Nome)
        End Function

        ''' <summary>The author of a change as SubSonic keeps it: "user ip", at most Tamanho characters.</summary>
        Public Shared Function BuildBy(ByVal Utilizador As String, ByVal IP As String, ByVal Tamanho As Integer) As String
            Dim nome As String = Left(Utilizador & "", Math.Max(0, Tamanho - (IP & "").Length - 2))
            Return Left(nome & " " & IP, Tamanho)
        End Function

        Public Shared Function EmailValido(ByVal Email As String) As Boolean
            If String.IsNullOrWhiteSpace(Email) Then Return False
            Return System.Text.RegularExpressions.Regex.IsMatch(Trim(Email), "^[^@\s;,]+@[^@\s;,]+\.[^@\s;,]+$")
        End Function

        ''' <summary>The MD5 hash of a text (UTF-8), in lower-case hexadecimal.</summary>
        Public Shared Function ToMD5(ByVal Texto As String) As String
            Using md5 = Security.Cryptography.MD5.Create()
                Return String.Concat(md5.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Texto & "")).Select(Function(b) b.ToString("x2")))
            End Using
        End Function

        ''' <summary>
        ''' The maintenance password of the day: a hash of the date keyed by appSettings
        ''' "PasswordDiariaChave". Without that key no password is made and nothing matches it.
        ''' </summary>
        Public Shared Function GeraPasswordDiaria() As String
            Dim chave As String = System.Configuration.ConfigurationManager.AppSettings("PasswordDiariaChave")
            If String.IsNullOrEmpty(chave) Then Return Guid.NewGuid().ToString("N")
            Using h As New Security.Cryptography.HMACSHA256(System.Text.Encoding.UTF8.GetBytes(chave))
                Dim b = h.ComputeHash(System.Text.Encoding.UTF8.GetBytes(Date.Today.ToString("yyyyMMdd", CultureInfo.InvariantCulture)))
                Return Convert.ToBase64String(b).Substring(0, 10)
            End Using
        End Function
#End Region

#Region "Imagens e ficheiros"
        Public Shared Function ByteArrayToStream(ByVal Dados As Byte()) As Stream
            Return New MemoryStream(If(Dados, New Byte() {}))
        End Function

        ''' <summary>The image held in Dados; Nothing when there is none.</summary>
        Public Shared Function ConvertByteArrayToImage(ByVal Dados As Byte()) As Image
            If Dados Is Nothing OrElse Dados.Length = 0 Then Return Nothing
            Using ms As New MemoryStream(Dados)
                Return New Bitmap(Image.FromStream(ms))
            End Using
        End Function

        ''' <summary>Appends the error to the file "LogErros.txt" of the folder Caminho.</summary>
        Public Shared Sub WriteLogErros(ByVal Caminho As String, ByVal Erro As Exception, ByVal Origem As String)
            Try
                Dim ficheiro As String = Path.Combine(If(String.IsNullOrEmpty(Caminho), Path.GetTempPath(), Caminho), "LogErros.txt")
                File.AppendAllText(ficheiro, Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Origem & ": " & Erro.ToString() & Environment.NewLine)
            Catch ex As Exception
                ' A log that cannot be written must not hide the caller's own error handling.
            End Try
        End Sub
#End Region

#Region "Consultas"
        ''' <summary>"Codigo#CP3#Localidade" of a postal code; "##" when it is unknown.</summary>
        Public Shared Function DaDadosCodigoPostal(ByVal IDCodigoPostal As Integer) As String
            Dim cp As New T_Codigos_Postai(IDCodigoPostal)
            If cp.IsNew Then Return "##"
            Return cp.Codigo & "#" & cp.CP3 & "#" & cp.Localidade
        End Function

        ''' <summary>The MISI code of a parish (district, council and parish digits); "0" when unknown.</summary>
        Public Shared Function DaCodFreguesia(ByVal IDFreguesia As Long) As String
            Dim f As New FreguesiasMISI(CInt(IDFreguesia))
            If f.IsNew OrElse String.IsNullOrEmpty(f.CodFreg) Then Return "0"
            Return f.CodFreg
        End Function

        ''' <summary>The name of an identity document type; Abreviado gives its short form.</summary>
        Public Shared Function DaTipoIdentificacao(ByVal IDTipoDocIdent As Integer, ByVal Abreviado As Boolean) As String
            Select Case IDTipoDocIdent
                Case 1 : Return If(Abreviado, "BI", "Bilhete de Identidade")
                Case 2 : Return If(Abreviado, "CC", "Cartão de Cidadão")
                Case 3 : Return If(Abreviado, "Pass.", "Passaporte")
                Case 4 : Return If(Abreviado, "AR", "Autorização de Residência")
                Case 5 : Return If(Abreviado, "Outro", "Outro Documento")
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>The identification records of the students given, by their key.</summary>
        Public Shared Function DaIdentAlunos(ByVal IDsAlunos As List(Of Integer)) As Dictionary(Of Integer, IdentAluno)
            Dim d As New Dictionary(Of Integer, IdentAluno)
            If IDsAlunos Is Nothing OrElse IDsAlunos.Count = 0 Then Return d
            Dim lista As IdentAlunoCollection = DALIDENT.DB.Select().From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(IDsAlunos.Cast(Of Object).ToArray()).ExecuteAsCollection(Of IdentAlunoCollection)()
            For Each a As IdentAluno In lista
                d(a.Pk_IdentAluno) = a
            Next
            Return d
        End Function

        ''' <summary>
        ''' The annotations (D_Averbamento) an enrolment can hold (M_Matricula.FK_Averbamento): each
        ''' key, as number and as text, and its text; CodigoInterno 0 gives them all.
        ''' </summary>
        Public Shared Function GetListaValoresAverbamento(ByVal CodigoInterno As Integer) As List(Of DTOGenericoPK_Valor)
            Dim sql As String = "SELECT PK_Averbamento, CodigoInterno, Abreviatura, Averbamento FROM " & Tables.Averbamento &
                " WHERE @Codigo = 0 OR CodigoInterno = @Codigo ORDER BY CodigoInterno"
            Dim lista As New List(Of DTOGenericoPK_Valor)
            For Each r As DataRow In MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql, MilaLia.Core.SQL.Parameter("@Codigo", CodigoInterno)).Rows
                Dim pk As Integer = r.Try(Of Integer)("PK_Averbamento", 0)
                lista.Add(New DTOGenericoPK_Valor(pk, pk, CStr(pk), r.Try(Of String)("Averbamento", "")))
            Next
            Return lista
        End Function

        ''' <summary>
        ''' Hours per lesson time of each school year of the school: its NumMinutosTempoLetivo / 60
        ''' (45 minutes when unset), or 1 when the school counts summaries by start and end time.
        ''' </summary>
        Public Shared Function ConstroiValorFormulaParaMinutosTempoLectivo(ByVal IDEscola As Integer) As Dictionary(Of Integer, Double)
            Dim cnn As String = SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            Dim porHoras As Boolean = False
            Dim ds As DataSet = GetDataSet(cnn, "SELECT DISTINCT SumariosPorHoraInicioFim FROM D_Configuracao")
            If ds.Tables(0).Rows.Count > 0 Then porHoras = ds.Tables(0).Rows(0).Try(Of Boolean)("SumariosPorHoraInicioFim", False)

            Dim valores As New Dictionary(Of Integer, Double)
            For Each r As DataRow In MilaLia.Core.SQL.Q(cnn, "SELECT Ano, NumMinutosTempoLetivo FROM D_AnoLectivo WHERE FK_Escola = @Escola", MilaLia.Core.SQL.Parameter("@Escola", IDEscola)).Rows
                Dim ano As Integer = r.Try(Of Integer)("Ano", 0)
                Dim minutos As Double = r.Try(Of Double)("NumMinutosTempoLetivo", 0)
                If minutos = 0 Then minutos = 45
                If Not valores.ContainsKey(ano) Then valores.Add(ano, If(porHoras, 1, minutos / 60))
            Next
            Return valores
        End Function

        ''' <summary>
        ''' The same for the school of the agrupamento whose MISI code is CodigoEscolaMISI (the
        ''' D_Escola of that D_EscolasMISI entry); IDEscola when the code is "" or names none.
        ''' </summary>
        Public Shared Function ConstroiValorFormulaParaMinutosTempoLectivo(ByVal IDEscola As Integer, ByVal CodigoEscolaMISI As String) As Dictionary(Of Integer, Double)
            If String.IsNullOrWhiteSpace(CodigoEscolaMISI) Then Return ConstroiValorFormulaParaMinutosTempoLectivo(IDEscola)
            Dim idEscolaMISI As Integer = MilaLia.Core.SQL.S(Of Integer)(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                "SELECT TOP 1 D_Escola.PK_Escola FROM D_Escola INNER JOIN D_EscolasMISI ON D_Escola.FK_EscolaMISI = D_EscolasMISI.PK_EscolaMISI WHERE D_EscolasMISI.Cod_Escola = @Codigo ORDER BY D_Escola.PK_Escola",
                MilaLia.Core.SQL.Parameter("@Codigo", CodigoEscolaMISI.Trim()))
            Return ConstroiValorFormulaParaMinutosTempoLectivo(If(idEscolaMISI = 0, IDEscola, idEscolaMISI))
        End Function

        ''' <summary>True when the school counts the summaries by their start and end time (D_Configuracao.SumariosPorHoraInicioFim).</summary>
        Public Shared Function GetSumariosPorHoraInicioFim() As Boolean
            Dim ds As DataSet = GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, "SELECT DISTINCT SumariosPorHoraInicioFim FROM D_Configuracao")
            Return ds.Tables(0).Rows.Count > 0 AndAlso ds.Tables(0).Rows(0).Try(Of Boolean)("SumariosPorHoraInicioFim", False)
        End Function

        ''' <summary>
        ''' The name of a curricular year of the professional courses, from its id (14, 15, 16, or
        ''' AnoCurricular's 5, 6, 7: "10º Ano" to "12º Ano"; another id N gives year N - 4). With
        ''' AnoCurricular123 the course's own years are named: "1º Ano" to "3º Ano" (11 to 13 too).
        ''' </summary>
        Public Shared Function GetDescricaoAnoCurricular(ByVal IDAno As Integer, ByVal AnoCurricular123 As Boolean) As String
            Dim ano As Integer
            If AnoCurricular123 Then
                Select Case IDAno
                    Case 5, 11, 14 : ano = 1
                    Case 6, 12, 15 : ano = 2
                    Case 7, 13, 16 : ano = 3
                    Case Else : Return ""
                End Select
            Else
                Select Case IDAno
                    Case 5, 6, 7 : ano = IDAno + 5
                    Case Else : ano = IDAno - 4
                End Select
            End If
            Return ano & "º Ano"
        End Function

        ''' <summary>The value of the class's school year in Valores, or Defeito (0 unless given, as every caller passes it).</summary>
        Public Shared Function DaValorFormulaParaMinutosTempoLectivo(ByVal IDTurma As Integer, ByVal Valores As Dictionary(Of Integer, Double), Optional ByVal Defeito As Double = 0) As Double
            Dim t As New Turma(IDTurma)
            Dim v As Double
            If Not t.IsNew AndAlso Valores IsNot Nothing AndAlso Valores.TryGetValue(t.AnoLectivo, v) Then Return v
            Return Defeito
        End Function

        ''' <summary>Records an exchange with SIGE in D_InteracaoSIGELOG.</summary>
        Public Shared Sub GravaLOGSige(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal Tipo As String, ByVal Utilizador As String, ByVal EnderecoIP As String)
            MilaLia.Core.SQL.X(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                "INSERT INTO " & Tables.InteracaoSIGELOG & " (FK_Turma, AnoLectivo, Tipo, DataInteracao, Utilizador, EnderecoIP) VALUES (@Turma, @Ano, @Tipo, GETDATE(), @Utilizador, @IP)",
                MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Ano", AnoLectivo), MilaLia.Core.SQL.Parameter("@Tipo", Tipo),
                MilaLia.Core.SQL.Parameter("@Utilizador", Utilizador & ""), MilaLia.Core.SQL.Parameter("@IP", EnderecoIP & ""))
        End Sub
#End Region

    End Class
End Namespace
