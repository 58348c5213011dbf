' Compares electronic enrolment import requests with the existing student records and, for each
' request key, reports where name, birth date or requested school level disagree. Valida filters
' the requests and loads name and birth date per student. Only when at least one request yields a
' level does it also load each student's latest enrolment, from the basic-school database and,
' when present, the professional one. DaMotivos then builds the list of differences for each
' request. Every query runs through LePorLotes in batches of ids, and TextoBloqueio turns a
' resulting block into display text.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Text
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports BriteRix

Namespace Importacao.MatriculaElectronica
    Public NotInheritable Class ValidacaoCoerenciaAlunoImportacao

        ''' <summary>
        ''' Basic-school enrolment rows whose situation column equals this value are left out of the
        ''' latest-enrolment search; a null situation becomes 0 and is kept.
        ''' </summary>
        Private Const SituacaoMatriculaAnulada As Integer = 2
        ''' <summary>
        ''' Maximum number of ids per IN list; for example 2500 ids run as three queries of 1000,
        ''' 1000 and 500.
        ''' </summary>
        Private Const TamanhoLote As Integer = 1000

        ''' <summary>
        ''' Tried in order with the invariant culture before ParseData falls back to culture-based
        ''' parsing.
        ''' </summary>
        Private Shared ReadOnly FormatosData() As String = {
            "dd-MM-yyyy", "dd/MM/yyyy", "yyyy-MM-dd",
            "dd-MM-yyyy HH:mm:ss", "dd/MM/yyyy HH:mm:ss", "yyyy-MM-ddTHH:mm:ss", "yyyy-MM-ddTHH:mm:ss.fff", "yyyy-MM-ddTHH:mm:ssZ"}

        ''' <summary>
        ''' One import request. Chave is the key of the result dictionary and PkAluno is the matched
        ''' student; Valida ignores requests with PkAluno &lt;= 0 or an empty Chave.
        ''' </summary>
        Public Class Pedido
            Public Property Chave As String
            Public Property PkAluno As Integer
            Public Property NomePortal As String
            Public Property DataNascimentoPortal As String
            Public Property AnoEscolaridadePortal As String
            Public Property Identificacao As String
            Public Property Processo As Integer
        End Class

        ''' <summary>
        ''' Result for one request. Valida leaves ErroValidacao false; TextoBloqueio uses it only to
        ''' choose the opening sentence.
        ''' </summary>
        Public Class Bloqueio
            Public Property Cabecalho As String
            Public Property Motivos As New List(Of String)

            Public Property ErroValidacao As Boolean

        End Class

        ''' <summary>
        ''' Latest enrolment kept per student: starting school year, level (0 for pre-school,
        ''' otherwise the year number) and class designation.
        ''' </summary>
        Public Class RegistoPercurso
            Public Property AnoLetivo As Integer
            Public Property Nivel As Integer
            Public Property Turma As String
        End Class

        ''' <summary>
        ''' Nascimento is Nothing when the database column is null, which makes DaMotivos skip the
        ''' date check.
        ''' </summary>
        Private Class DadosAluno
            Public Property Nome As String
            Public Property Nascimento As Date?
        End Class

        ''' <summary>
        ''' Returns entries only for requests with at least one difference, and an empty dictionary
        ''' for null or fully filtered input. When two requests share a Chave, the later one
        ''' overwrites the earlier one.
        ''' </summary>
        Public Shared Function Valida(pedidos As IEnumerable(Of Pedido),
                                      fkAnoImportacao As Integer,
                                      anoLetivo As Integer) As Dictionary(Of String, Bloqueio)

            Dim bloqueios As New Dictionary(Of String, Bloqueio)

            If pedidos Is Nothing Then Return bloqueios

            Dim items = pedidos.Where(Function(x) x IsNot Nothing AndAlso x.PkAluno > 0 AndAlso Not String.IsNullOrEmpty(x.Chave)).ToList()
            If Not items.Any() Then Return bloqueios

            Dim pks As List(Of Integer) = items.Select(Function(x) x.PkAluno).Distinct().ToList()

            ' Students missing from this dictionary are skipped in the loop below, so they never
            ' produce a block.
            Dim dadosAlunos As Dictionary(Of Integer, DadosAluno) = DaDadosAlunos(pks)
            Dim ultimasMatriculas As New Dictionary(Of Integer, RegistoPercurso)

            ' The enrolment queries are avoided when no request can give a level. For example,
            ' with fkAnoImportacao 17 and only non-numeric portal years, ultimasMatriculas stays
            ' empty.
            If items.Any(Function(p) NivelDaImportacao(p.AnoEscolaridadePortal, fkAnoImportacao).HasValue) Then
                ultimasMatriculas = DaUltimasMatriculas(pks, anoLetivo)
            End If

            For Each p As Pedido In items

                Dim aluno As DadosAluno = Nothing
                If Not dadosAlunos.TryGetValue(p.PkAluno, aluno) OrElse aluno Is Nothing Then Continue For

                Dim ultima As RegistoPercurso = Nothing
                ' ultima stays Nothing when the student has no qualifying enrolment, and the level
                ' check in DaMotivos is then skipped.
                ultimasMatriculas.TryGetValue(p.PkAluno, ultima)

                Dim motivos As List(Of String) = DaMotivos(aluno, p, ultima, fkAnoImportacao)
                If Not motivos.Any() Then Continue For

                bloqueios(p.Chave) = New Bloqueio() With {
                    .Cabecalho = DaCabecalho(p),
                    .Motivos = motivos
                }

            Next

            Return bloqueios

        End Function

        ''' <summary>
        ''' Each check adds a reason only when both sides have data. The level check flags only a
        ''' lower requested level: request 7 against a last level of 8 adds a reason, while request
        ''' 9 does not.
        ''' </summary>
        Private Shared Function DaMotivos(aluno As DadosAluno, p As Pedido, ultima As RegistoPercurso, fkAnoImportacao As Integer) As List(Of String)

            Dim motivos As New List(Of String)

            If Not NomesIguais(aluno.Nome, p.NomePortal) Then
                motivos.Add($"Nome: na importação está ""{Trim(p.NomePortal)}"" e no processo do aluno está ""{Trim(aluno.Nome)}"".")
            End If

            Dim nascimentoPortal As Date? = ParseData(p.DataNascimentoPortal)
            ' Only the date parts are compared, so a time parsed from the portal text never causes
            ' a difference.
            If aluno.Nascimento.HasValue AndAlso nascimentoPortal.HasValue AndAlso aluno.Nascimento.Value.Date <> nascimentoPortal.Value.Date Then
                motivos.Add($"Data de nascimento: na importação está {nascimentoPortal.Value:dd-MM-yyyy} e no processo do aluno está {aluno.Nascimento.Value:dd-MM-yyyy}.")
            End If

            Dim nivelImportacao As Integer? = NivelDaImportacao(p.AnoEscolaridadePortal, fkAnoImportacao)

            If nivelImportacao.HasValue AndAlso ultima IsNot Nothing AndAlso nivelImportacao.Value < ultima.Nivel Then
                ' AnoLetivo holds the starting year and is shown as N/N+1. The class is appended
                ' only when its designation is not blank.
                motivos.Add($"Ano de escolaridade: na importação pede matrícula no {DescricaoNivel(nivelImportacao.Value)}, " & $"mas a última matrícula do aluno correspondido é no {DescricaoNivel(ultima.Nivel)}" & $"{If(String.IsNullOrWhiteSpace(ultima.Turma), "", ", turma " & Trim(ultima.Turma))}, em {ultima.AnoLetivo}/{ultima.AnoLetivo + 1}.")
            End If

            Return motivos

        End Function


        ''' <summary>
        ''' Returns, for example, "Ana corresponde 123, ao processo n.º 45." when Identificacao is "
        ''' 123 ", or "Ana corresponde ao processo n.º 45." when it is blank.
        ''' </summary>
        Public Shared Function DaCabecalho(p As Pedido) As String

            If p Is Nothing Then Return ""

            Dim identificacao As String = If(String.IsNullOrWhiteSpace(p.Identificacao), "", " " & p.Identificacao.Trim() & ",")

            Return $"{Trim(p.NomePortal)} corresponde{identificacao} ao processo n.º {p.Processo}."

        End Function

        ''' <summary>
        ''' Lines are joined with CRLF. A blank line precedes the header and the reasons, each
        ''' reason gets a "- " prefix, and blank reasons are dropped.
        ''' </summary>
        Public Shared Function TextoBloqueio(bloqueio As Bloqueio) As String

            If bloqueio Is Nothing Then Return ""

            Dim linhas As New List(Of String)

            If bloqueio.ErroValidacao Then
                linhas.Add("Não foi possível comparar os dados a importar com os da ficha existente:")
            Else
                linhas.Add("Foram identificadas diferenças entre os dados a importar e os da ficha existente:")
            End If

            If Not String.IsNullOrWhiteSpace(bloqueio.Cabecalho) Then
                linhas.Add("")
                linhas.Add(bloqueio.Cabecalho)
            End If

            If bloqueio.Motivos IsNot Nothing AndAlso bloqueio.Motivos.Any() Then
                linhas.Add("")
                linhas.AddRange(bloqueio.Motivos.Where(Function(x) Not String.IsNullOrWhiteSpace(x)).Select(Function(x) "- " & x))
            End If

            Return String.Join(vbCrLf, linhas)

        End Function

        ''' <summary>
        ''' Returns True when either name is empty after normalisation, so a missing name never
        ''' blocks. Otherwise the comparison ignores case, accents and repeated whitespace.
        ''' </summary>
        Public Shared Function NomesIguais(nome1 As String, nome2 As String) As Boolean

            Dim n1 As String = NormalizaNome(nome1)
            Dim n2 As String = NormalizaNome(nome2)

            If n1 = "" OrElse n2 = "" Then Return True

            Return n1 = n2

        End Function

        Public Shared Function NormalizaNome(nome As String) As String

            If String.IsNullOrWhiteSpace(nome) Then Return ""

            Dim sb As New StringBuilder(nome.Length)
            ' FormD splits accented letters into a base letter plus combining marks, and dropping
            ' NonSpacingMark removes the accents; for example "José" becomes "JOSE" after
            ' upper-casing.
            For Each c As Char In nome.Normalize(NormalizationForm.FormD)
                If CharUnicodeInfo.GetUnicodeCategory(c) <> UnicodeCategory.NonSpacingMark Then
                    sb.Append(c)
                End If
            Next

            Dim semAcentos As String = sb.ToString().Normalize(NormalizationForm.FormC).ToUpperInvariant()

            ' Splitting with RemoveEmptyEntries and rejoining with single spaces collapses runs of
            ' whitespace, so "  ana \t maria" becomes "ANA MARIA".
            Dim partes() As String = semAcentos.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Return String.Join(" ", partes)

        End Function

        ''' <summary>
        ''' Returns Nothing for blank or unparseable text. Exact formats are tried first, then
        ''' general parsing with the pt-PT culture, so day-first order wins for ambiguous text.
        ''' </summary>
        Public Shared Function ParseData(valor As String) As Date?

            If String.IsNullOrWhiteSpace(valor) Then Return Nothing

            Dim resultado As Date
            If Date.TryParseExact(valor.Trim(), FormatosData, CultureInfo.InvariantCulture, DateTimeStyles.None, resultado) Then
                Return resultado
            End If
            If Date.TryParse(valor.Trim(), New CultureInfo("pt-PT"), DateTimeStyles.None, resultado) Then
                Return resultado
            End If

            Return Nothing

        End Function

        ''' <summary>
        ''' Maps a year foreign key to a level: 1-4 give 0, 5-16 give 1-12 (for example 9 gives 5),
        ''' 101-103 give 10-12, and anything else, including 0, gives Nothing.
        ''' </summary>
        Public Shared Function NivelPorFkAno(fkAno As Integer) As Integer?

            If fkAno >= 1 AndAlso fkAno <= 4 Then Return 0
            If fkAno >= 5 AndAlso fkAno <= 16 Then Return fkAno - 4
            If fkAno >= 101 AndAlso fkAno <= 103 Then Return fkAno - 91

            Return Nothing

        End Function

        Public Shared Function NivelDaImportacao(anoEscolaridadePortal As String, fkAnoImportacao As Integer) As Integer?

            ' For 17 and 101 the level comes from the portal text and is accepted only between 10
            ' and 12, so "11" gives 11 and "9" gives Nothing. For any other key the portal text is
            ' ignored.
            If fkAnoImportacao = 17 OrElse fkAnoImportacao = 101 Then

                Dim anoNumerico As Integer = 0
                If Integer.TryParse(If(anoEscolaridadePortal, "").Trim(), anoNumerico) AndAlso anoNumerico >= 10 AndAlso anoNumerico <= 12 Then
                    Return anoNumerico
                End If

                Return Nothing

            End If

            Return NivelPorFkAno(fkAnoImportacao)

        End Function

        ''' <summary>
        ''' For example, 0 gives "pré-escolar" and 7 gives "7.º ano".
        ''' </summary>
        Public Shared Function DescricaoNivel(nivel As Integer) As String

            If nivel = 0 Then Return "pré-escolar"
            Return nivel & ".º ano"

        End Function

        Private Shared Function DaDadosAlunos(pks As List(Of Integer)) As Dictionary(Of Integer, DadosAluno)

            Dim dados As New Dictionary(Of Integer, DadosAluno)

            ' FormatWith fills in the column and table names, and the doubled braces leave a
            ' literal {0} that LePorLotes replaces with each batch of ids. Reader columns: 0 id, 1
            ' name, 2 birth date.
            Dim consulta As String = "SELECT {0}, {1}, {2} FROM {3} WHERE {0} IN ({{0}})".FormatWith(InovarDal.DALIDENT.IdentAluno.Columns.Pk_IdentAluno, InovarDal.DALIDENT.IdentAluno.Columns.Nome, InovarDal.DALIDENT.IdentAluno.Columns.Nascimento, InovarDal.DALIDENT.IdentAluno.Schema.TableName)

            LePorLotes(SQL.GetConnectionString(BdItem.Ident), consulta, pks, Sub(rd)
                                                                                  ' If a student id appears in more than one row, the
                                                                                  ' last row read wins.
                                                                                  dados(ToInt(rd, 0)) = New DadosAluno() With {
                                                                                      .Nome = If(rd.IsDBNull(1), "", Convert.ToString(rd.GetValue(1))),
                                                                                      .Nascimento = If(rd.IsDBNull(2), CType(Nothing, Date?), New Date?(Convert.ToDateTime(rd.GetValue(2))))
                                                                                  }
                                                                              End Sub)
            Return dados

        End Function

        ''' <summary>
        ''' For each student, keeps the enrolment with the highest school year not after anoLetivo,
        ''' and within that year the highest level.
        ''' </summary>
        Public Shared Function DaUltimasMatriculas(pks As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, RegistoPercurso)

            Dim ultimas As New Dictionary(Of Integer, RegistoPercurso)

            ' Rows without a level are ignored. With a stored (N, 8), a row (N, 7) is ignored, (N,
            ' 9) replaces it and (N+1, 3) also replaces it, because the year is compared first.
            Dim aplicaUltima As System.Action(Of Integer, Integer, Integer?, String) = Sub(pkAluno, ano, nivel, turma)
                                                                                          If Not nivel.HasValue Then Return
                                                                                          Dim atual As RegistoPercurso = Nothing
                                                                                          If ultimas.TryGetValue(pkAluno, atual) Then
                                                                                              If atual.AnoLetivo > ano OrElse (atual.AnoLetivo = ano AndAlso atual.Nivel >= nivel.Value) Then Return
                                                                                          End If
                                                                                          ultimas(pkAluno) = New RegistoPercurso() With {.AnoLetivo = ano, .Nivel = nivel.Value, .Turma = turma}
                                                                                      End Sub


            Dim connInovar As String = SQL.GetConnectionString(BdItem.Inovar)

            ' ISNULL turns a null level into 0, which NivelPorFkAno maps to Nothing; that triggers
            ' the fallback to the class year key below. Columns: 0 student, 1 year, 2 enrolment
            ' level, 3 class year, 4 designation.
            Dim sqlEb As String = ("SELECT DISTINCT m.{0}, t.{1}, ISNULL(m.{2}, 0), ISNULL(t.{3}, 0), t.{9} FROM {4} m INNER JOIN {5} t ON t.{6} = m.{7} WHERE t.{1} <= " & anoLetivo & " AND ISNULL(m.{8}, 0) <> " & SituacaoMatriculaAnulada & " AND m.{0} IN ({{0}})").FormatWith(
                DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                DALENSINOBASICO.Turma.Columns.AnoLectivo,
                DALENSINOBASICO.Matricula.Columns.Fk_Nivel,
                DALENSINOBASICO.Turma.Columns.Fk_Ano,
                DALENSINOBASICO.Matricula.Schema.TableName,
                DALENSINOBASICO.Turma.Schema.TableName,
                DALENSINOBASICO.Turma.Columns.Pk_Turma,
                DALENSINOBASICO.Matricula.Columns.Fk_Turma,
                DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula,
                DALENSINOBASICO.Turma.Columns.Designacao)

            LePorLotes(connInovar, sqlEb, pks, Sub(rd)
                                                   Dim nivel As Integer? = NivelPorFkAno(ToInt(rd, 2))
                                                   ' NivelPorFkAno is applied to both keys, so a key
                                                   ' outside its ranges also falls back to the class
                                                   ' year.
                                                   If Not nivel.HasValue Then nivel = NivelPorFkAno(ToInt(rd, 3))
                                                   aplicaUltima.Invoke(ToInt(rd, 0), ToInt(rd, 1), nivel, ToStr(rd, 4))
                                               End Sub)


            ' Professional rows merge into the same dictionary through aplicaUltima, so the latest
            ' year from either source wins.
            If SubSistema.TemProfissional(False) Then

                ' Reaches the class through enrolment line, offer turn and curricular offer.
                ' Unlike the basic-school query, it applies no situation filter. Columns: 0
                ' student, 1 year, 2 year key, 3 designation.
                Dim sqlPro As String = ("SELECT DISTINCT m.{0}, t.{1}, ISNULL(t.{2}, 0), t.{16} FROM {3} m INNER JOIN {4} lm ON lm.{5} = m.{6} INNER JOIN {7} ot ON ot.{8} = lm.{9} INNER JOIN {10} oc ON oc.{11} = ot.{12} INNER JOIN {13} t ON t.{14} = oc.{15} WHERE t.{1} <= " & anoLetivo & " AND m.{0} IN ({{0}})").FormatWith(
                    DAL.Matricula.Columns.Fk_Aluno,
                    DAL.Turma.Columns.AnoLectivo,
                    DAL.Turma.Columns.Fk_Ano,
                    DAL.Matricula.Schema.TableName,
                    DAL.LinhaMatricula.Schema.TableName,
                    DAL.LinhaMatricula.Columns.Fk_Matricula,
                    DAL.Matricula.Columns.Pk_Matricula,
                    DAL.OfertaTurno.Schema.TableName,
                    DAL.OfertaTurno.Columns.Pk_OfertaTurno,
                    DAL.LinhaMatricula.Columns.Fk_OfertaTurno,
                    DAL.OfertaCurricular.Schema.TableName,
                    DAL.OfertaCurricular.Columns.Pk_OfertaCurricular,
                    DAL.OfertaTurno.Columns.Fk_OfertaCurricular,
                    DAL.Turma.Schema.TableName,
                    DAL.Turma.Columns.Pk_Turma,
                    DAL.OfertaCurricular.Columns.Fk_Turma,
                    DAL.Turma.Columns.Designacao)
                LePorLotes(SQL.GetConnectionString(BdItem.Profissional), sqlPro, pks, Sub(rd)
                                                                                          aplicaUltima.Invoke(ToInt(rd, 0), ToInt(rd, 1), NivelPorFkAno(ToInt(rd, 2)), ToStr(rd, 3))
                                                                                      End Sub)
            End If

            Return ultimas

        End Function

        ''' <summary>
        ''' Opens one connection for all batches and calls leLinha once per row read. A null or
        ''' empty id list returns before connecting. Because the template goes through
        ''' String.Format, any other literal braces in it must be doubled.
        ''' </summary>
        Friend Shared Sub LePorLotes(connString As String,
                                     sqlComIn As String,
                                     pks As List(Of Integer),
                                     leLinha As Action(Of SqlDataReader))

            If pks Is Nothing OrElse Not pks.Any() Then Exit Sub

            Using conn As New SqlConnection(connString)
                conn.Open()
                ' ini takes the values 0, 1000, 2000 and so on, and Take cuts the last batch
                ' short.
                For ini As Integer = 0 To pks.Count - 1 Step TamanhoLote
                    Dim blocoIds As String = String.Join(",", pks.Skip(ini).Take(TamanhoLote))
                    Dim comando As String = String.Format(sqlComIn, blocoIds)
                    Using cmd As New SqlCommand(comando, conn)
                        Using rd As SqlDataReader = cmd.ExecuteReader()
                            While rd.Read()
                                leLinha.Invoke(rd)
                            End While
                        End Using
                    End Using
                Next
            End Using

        End Sub

        ''' <summary>
        ''' Database nulls become 0 here and "" in ToStr, so callers never see DBNull.
        ''' </summary>
        Private Shared Function ToInt(rd As SqlDataReader, i As Integer) As Integer
            If rd.IsDBNull(i) Then Return 0
            Return Convert.ToInt32(rd.GetValue(i))
        End Function

        Private Shared Function ToStr(rd As SqlDataReader, i As Integer) As String
            If rd.IsDBNull(i) Then Return ""
            Return Convert.ToString(rd.GetValue(i))
        End Function

    End Class
End Namespace
