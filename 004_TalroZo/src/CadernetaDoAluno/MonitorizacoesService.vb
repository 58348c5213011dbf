' Reads and writes student monitoring data. It builds lists of descriptors grouped by teaching
' level, subject, domain and content, and pairs each descriptor with the student's observation
' text and a monitoring record that carries its daily assessments. It also handles the age-range
' transitions stored for the level 22 domains. Most public methods follow the same path: read the
' observation configuration for the level and school year, run one query for the descriptor rows,
' fetch the observation row at the configured granularity (descriptor, content or domain), build a
' DtoDescritoresPorNivelDisciplina, and attach a monitoring DTO. That DTO is fetched either per
' row or from a map filled in one batch. The Creche methods read the MonitorizacaoCreche tables,
' while the others read Monitorizacao and MonitorizacaoDium. Where no record exists, both attach a
' placeholder DtoMonitorizacao with id 0 rather than Nothing.
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.CadernetaDoAluno.BusinessLayer
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace CadernetaDoAluno
''' <summary>
''' Holds no fields, so instance and Shared methods differ only in how they are called. Every Shared
''' method here calls only other Shared members, and that lets them run without an instance. Each
''' method creates its own UtilService or other service objects and queries through DB, so nothing
''' is cached between calls.
''' </summary>
Public Class MonitorizacoesService

    ''' <summary>
    ''' Maps each given student id to its guardian's (name, email) pair in three passes. First it
    ''' reads the enrolment rows of the students to learn each guardian id. Then it loads those
    ''' guardian rows from the DALMISI identity schema. Finally it joins the two maps in the order
    ''' of LIDALuno. Each id in LIDALuno must have an enrolment whose guardian row exists; otherwise
    ''' the lookups in the last loop throw KeyNotFoundException.
    ''' </summary>
    Public Function GetDicIDAlunoEmailEE(LIDALuno As List(Of Integer), anoLetivo As Int32) As Dictionary(Of Int32, KeyValuePair(Of String, String))
        ' Keyed by student id, with the guardian id from that student's enrolment as the value.
        Dim dictionaryIDEE_IDAluno As New Dictionary(Of Int32, Int32)()
        ' Keyed by guardian id. Value.Key holds the guardian name and Value.Value holds the email.
        Dim dictionaryIDEE_EmailEE As New Dictionary(Of Int32, KeyValuePair(Of String, String))()
        Dim dictionaryIDALuo_EmailEE As New Dictionary(Of Int32, KeyValuePair(Of String, String))()

        ' A student with several enrolment rows keeps only the guardian of the last row read,
        ' because the indexer assignment overwrites earlier entries instead of throwing on a
        ' duplicate key.
        For Each objMatricula In DB.Select().From(DALENSINOBASICO.Matricula.Schema).
                Where(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).In(LIDALuno).ExecuteAsCollection(Of DALENSINOBASICO.MatriculaCollection)()

            ' The indexer setter is used instead of Add so that repeated students do not raise an
            ' ArgumentException.
            dictionaryIDEE_IDAluno.Item(objMatricula.Fk_Aluno) = objMatricula.Fk_EncarregadoEducacao
        Next

        ' Guardian ids can repeat when siblings share a guardian. The IN clause tolerates
        ' duplicates, and the dictionary below again overwrites rather than adding twice.
        For Each objEE In DALMISI.DB.Select().From(DALIDENT.EncarregadoEducacao.Schema).
                Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).In(dictionaryIDEE_IDAluno.Values.ToList()).
                    ExecuteAsCollection(Of DALIDENT.EncarregadoEducacaoCollection)()

            ' The pair is built as (Nome, Email), so callers read the name from Key and the
            ' address from Value.
            dictionaryIDEE_EmailEE.Item(objEE.Pk_EncarregadoEducacao) = New KeyValuePair(Of String, String)(objEE.Nome, objEE.Email)
        Next

        ' Iterates the caller's list, not the enrolment map, so the output has one entry per
        ' requested id, and a repeated id simply rewrites the same entry.
        For Each Id_Aluno In LIDALuno
            ' Two chained lookups: student id to guardian id, then guardian id to (name, email).
            ' Either lookup throws if its key is absent.
            dictionaryIDALuo_EmailEE(Id_Aluno) = dictionaryIDEE_EmailEE(dictionaryIDEE_IDAluno(Id_Aluno))
        Next

        Return dictionaryIDALuo_EmailEE
    End Function

    ''' <summary>
    ''' Concatenates every assessment scale entry defined for a teaching level into one display
    ''' string of the form "Sigla - Texto ". For two rows ("B", "Bom") and ("S", "Satisfaz") the
    ''' result is "B - Bom S - Satisfaz ", with a trailing space. A level with no rows yields an
    ''' empty string.
    ''' </summary>
    Public Function GetAvaliacoesMonitorizacao(ByVal idNivel As Int32) As String
        Dim avaliacoes As DALENSINOBASICO.AvaliacoCollection = DB.Select().From(DALENSINOBASICO.Avaliaco.Schema).
            Where(DALENSINOBASICO.Avaliaco.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).ExecuteAsCollection(Of DALENSINOBASICO.AvaliacoCollection)()

        ' Starts empty so that a level with no assessments returns "" rather than Nothing.
        Dim avaliacoesStr As String = ""

        For Each avaliaco In avaliacoes
            ' Each entry ends with a space, so the returned string carries one trailing space
            ' whenever at least one row exists.
            avaliacoesStr &= avaliaco.Sigla & " - " & avaliaco.Texto & " "
        Next
        ' Assigning to the function name sets the return value; the function then ends normally at
        ' End Function.
        GetAvaliacoesMonitorizacao = avaliacoesStr
    End Function


    ''' <summary>
    ''' Lists the descriptors of one domain for a level, subject and year name (idAno) as bare DTOs.
    ''' The observation id is always 0 and all the observation texts are empty, so callers get the
    ''' structure without any student data. Each query row becomes one DTO, and the order of the
    ''' list is the order in which the database returns the rows.
    ''' </summary>
    Public Function FetchListOfDtoDescritoresPorNivelDisciplina(ByVal idNivel As Int32, ByVal idDisciplina As Int32, ByVal ano As Int32, ByVal idAno As Int32, ByVal idDominio As Int32) As List(Of DtoDescritoresPorNivelDisciplina)

        ' The function name doubles as the result variable, and the loop below appends to it
        ' directly.
        FetchListOfDtoDescritoresPorNivelDisciplina = New List(Of DtoDescritoresPorNivelDisciplina)

        Dim util As New GLOBAL_.UtilService

        ' Walks domain → content → descriptor → AnosDescritore with inner joins, so a descriptor
        ' without a year link is left out. DISTINCT spans all four selected columns, which
        ' collapses the duplicates produced when a descriptor has several AnosDescritore rows for
        ' the same year. The conditions are chained with And right after the joins, and they
        ' filter on level, year name, domain and subject.
        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno).
                                             And(DALENSINOBASICO.Dominio.Columns.Pk_Dominio).IsEqualTo(idDominio).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).
                                             ExecuteDataSet.Tables(0)


        ' Each row becomes a DTO with observation id 0 and empty observation strings. Try falls
        ' back to 0 for a missing or null key column. The subject and level come from the
        ' arguments rather than from the row.
        For Each rDescritor As DataRow In rDescritores.Rows
            FetchListOfDtoDescritoresPorNivelDisciplina.Add(New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, idDisciplina, rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), 0, "", rDescritor.Try("Descritor"), "", "", ""))
        Next


    End Function

    ''' <summary>
    ''' Returns the domains of teaching level 22 for one subject as age-range DTOs. Domains whose
    ''' minimum or maximum age is missing or zero are left out. The order is the order of the query
    ''' result.
    ''' </summary>
    Public Function GetAnosCreche(idDisciplina As Int32) As List(Of DtoIdadesCreche)
        Dim util As New GLOBAL_.UtilService
        Dim anosCreche = New List(Of DtoIdadesCreche)

        ' The level is fixed to 22 here rather than taken from a parameter, so this method only
        ' ever reads that level's domains.
        Dim idadesNivelCreche As DALENSINOBASICO.DominioCollection = DB.Select().From(DALENSINOBASICO.Dominio.Schema).
                      Where(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(22).And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).ExecuteAsCollection(Of DALENSINOBASICO.DominioCollection)()

        For Each DominioIdade As DALENSINOBASICO.Dominio In idadesNivelCreche

            Dim sDescription = DominioIdade.Descricao
            ' TryGetValue returns the fallback 0 when the stored age cannot be read as an Integer.
            ' The checks below rely on that 0.
            Dim idadeMinimo As Int32 = util.TryGetValue(Of Integer)(DominioIdade.IdadeMinima, 0)
            Dim idadeMaximo As Int32 = util.TryGetValue(Of Integer)(DominioIdade.IdadeMaxima, 0)
            ' A domain is kept only when both bounds are non-zero. For example, a range 0–12 is
            ' dropped because its minimum is 0, and a range 12–24 is kept.
            If idadeMinimo = 0 Then Continue For
            If idadeMaximo = 0 Then Continue For
            ' The third constructor argument is always an empty string here; only the id,
            ' description and the two bounds carry data.
            anosCreche.Add(New DtoIdadesCreche(DominioIdade.Pk_Dominio, sDescription, "", idadeMinimo, idadeMaximo))

        Next

        Return anosCreche

    End Function

    ''' <summary>
    ''' Normalises a "left-right" range string by trimming each side, and returns "" unless both
    ''' sides are numeric. For example, " 12 - 24 " becomes "12-24", "a-6" becomes "", and "12"
    ''' becomes "" because there is no separator. Parts after a second '-' are ignored, so "1-2-3"
    ''' becomes "1-2".
    ''' </summary>
    Private Function LRTrim(expre As String) As String
        ' VB's Split never returns an empty array for a non-empty separator, so the Count check
        ' below is enough to guard the indexing.
        Dim partes As [String]() = Split(expre, "-")
        ' Fewer than two parts means there was no '-' in the input, so there is no range to
        ' rebuild.
        If partes.Count < 2 Then
            Return ""
        End If
        Dim l As String = Trim(partes(0))
        Dim r As String = Trim(partes(1))

        ' IsNumeric accepts anything VB can convert to a number, so values such as "1.5" or " 3"
        ' also pass this check.
        Dim isValueValid = IsNumeric(l) AndAlso IsNumeric(r)
        If Not isValueValid Then
            Return ""
        End If
        Return l & "-" & r
    End Function


    ''' <summary>
    ''' Builds the list of age-range steps a student is shown for one subject. It starts from every
    ''' level 22 domain of that subject (via GetAnosCreche), drops the ranges whose maximum is below
    ''' the student's age at enrolment, and attaches any saved transition date and id for each
    ''' remaining range. It then sets the current age on every entry. The final linked-list pass
    ''' marks every entry editable and copies the entries to the result in the order GetAnosCreche
    ''' returned them.
    ''' </summary>
    Public Function GetTransicoesAluno(idAluno As Int32, idDisciplina As Int32) As List(Of DtoIdadesTransicoesCrecheAluno)
        Dim util As New GLOBAL_.UtilService
        Dim serviceMatricula As New MatriculasService

        ' This fixes the set and order of the ranges in the result; the saved transitions only
        ' fill in data for ranges listed here.
        Dim idadesNivelCreche As List(Of DtoIdadesCreche) = GetAnosCreche(idDisciplina)

        ' Keyed by domain id, so each domain holds at most one saved transition.
        Dim hasMapTransicoesAluno As New Dictionary(Of Integer, DtoIdadesTransicoesCrecheAluno)
        Dim lIdadesTransicoes As New List(Of DtoIdadesTransicoesCrecheAluno)

        Dim listValidasNaoEditaveis As New List(Of DtoIdadesTransicoesCrecheAluno)

        ' Loads the student's saved transitions together with their domain's description and age
        ' bounds. The inner join drops any transition whose domain row no longer exists, and the
        ' subject filter is applied on the domain.
        Dim RTransicoes As DataTable = DB.Select(New String() {DALENSINOBASICO.TransicoesCreche.Columns.Fk_DominioIdade,
                                                               DALENSINOBASICO.TransicoesCreche.Columns.DataTransicao,
                                                               DALENSINOBASICO.TransicoesCreche.Columns.Pk_TransicoesCreche,
                                                               DALENSINOBASICO.Dominio.Columns.Descricao,
                                                               DALENSINOBASICO.Dominio.Columns.IdadeMinima,
                                                               DALENSINOBASICO.Dominio.Columns.IdadeMaxima
                                                               }).
                                                               From(DALENSINOBASICO.TransicoesCreche.Schema).
                                                   InnerJoin(DALENSINOBASICO.Dominio.Pk_DominioColumn, DALENSINOBASICO.TransicoesCreche.Fk_DominioIdadeColumn).
                                                               Where(DALENSINOBASICO.TransicoesCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).ExecuteDataSet.Tables(0)

        For Each RTransicao As DataRow In RTransicoes.Rows

            ' TryGetValue yields 0 when a bound is null or unreadable, and the checks below treat
            ' 0 as missing.
            Dim idadeMinimo As Int32 = util.TryGetValue(Of Integer)(RTransicao(DALENSINOBASICO.Dominio.Columns.IdadeMinima), 0)
            Dim idadeMaximo As Int32 = util.TryGetValue(Of Integer)(RTransicao(DALENSINOBASICO.Dominio.Columns.IdadeMaxima), 0)

            ' Transitions whose domain has a zero bound are ignored, in the same way GetAnosCreche
            ' drops such domains.
            If idadeMaximo = 0 Then Continue For
            If idadeMinimo = 0 Then Continue For
            ' When the student has two transitions for the same domain, the first row returned
            ' wins and the later ones are skipped. Without this check, Dictionary.Add would throw
            ' on the duplicate key.
            If hasMapTransicoesAluno.ContainsKey(RTransicao.Try(DALENSINOBASICO.TransicoesCreche.Columns.Fk_DominioIdade, 0)) Then Continue For
            hasMapTransicoesAluno.Add(RTransicao.Try(DALENSINOBASICO.TransicoesCreche.Columns.Fk_DominioIdade, 0), New DtoIdadesTransicoesCrecheAluno(RTransicao.Try(DALENSINOBASICO.TransicoesCreche.Columns.Fk_DominioIdade, 0), RTransicao.Try(DALENSINOBASICO.Dominio.Columns.Descricao), RTransicao.Try(DALENSINOBASICO.TransicoesCreche.Columns.DataTransicao), idAluno, RTransicao.Try(DALENSINOBASICO.TransicoesCreche.Columns.Pk_TransicoesCreche, 0), idadeMinimo, idadeMaximo))
        Next

        ' Both ages come from MatriculasService and are compared with the domain bounds, so they
        ' must use the same unit as IdadeMinima and IdadeMaxima.
        Dim ageOnMatricula As Int32 = serviceMatricula.GetIdadeOnMAtricula(idAluno)
        Dim ageNow As Int32 = serviceMatricula.GetIdadeOnNow(idAluno)

        Dim aCabeListaEditavel As Boolean = True
        ' Iterates the domains in GetAnosCreche order, which becomes the order of the returned
        ' list.
        For Each DomainIdadeOnTurma As DtoIdadesCreche In idadesNivelCreche

            Dim anos As String() = Split(DomainIdadeOnTurma.Descricao, "-")

            Dim ageMini As Int32 = DomainIdadeOnTurma.IdadeMinima
            Dim ageMax As Int32 = DomainIdadeOnTurma.IdadeMaxima

            ' Only ranges the student had already passed at enrolment are skipped. For example,
            ' with an age at enrolment of 14, a range 0–12 is skipped, while 12–24 and 24–36 are
            ' kept, even if the student is now older.
            If ageOnMatricula > ageMax Then Continue For
            Dim dataConclusao As String = ""
            Dim idTansicao As Int32 = 0

            ' Without a saved transition, the date stays "" and the id stays 0. Callers can use id
            ' 0 to tell a range that has not yet been saved.
            If hasMapTransicoesAluno.ContainsKey(DomainIdadeOnTurma.IdDominio) Then
                dataConclusao = hasMapTransicoesAluno(DomainIdadeOnTurma.IdDominio).DataConclusao
                idTansicao = hasMapTransicoesAluno(DomainIdadeOnTurma.IdDominio).IdTansicao
            End If

            ' The description and bounds come from the domain list, not from the saved row, so
            ' later edits to a domain show up here.
            Dim transicaoAluno = New DtoIdadesTransicoesCrecheAluno(DomainIdadeOnTurma.IdDominio, DomainIdadeOnTurma.Descricao, dataConclusao, idAluno, idTansicao, DomainIdadeOnTurma.IdadeMinima, DomainIdadeOnTurma.IdadeMaxima)
            transicaoAluno.IdadeActualEmMeses = ageNow
            ' Marked not editable at first; the linked-list pass below decides the final flag.
            transicaoAluno.Editavel = False

            listValidasNaoEditaveis.Add(transicaoAluno)

        Next


        ' The linked list is a copy, so the nodes can be removed from it without touching
        ' listValidasNaoEditaveis.
        Dim lActualTransicoesAluno As New LinkedList(Of DtoIdadesTransicoesCrecheAluno)(listValidasNaoEditaveis)

        Dim nPosition As Int32 = 0
        ' When no range survives the age filter, the empty result list is returned at once.
        If lActualTransicoesAluno.First Is Nothing Then
            Return lIdadesTransicoes
        End If

        Dim lSize As Int32 = lActualTransicoesAluno.Count
        Dim cNode As LinkedListNode(Of DtoIdadesTransicoesCrecheAluno) = lActualTransicoesAluno.First
        ' Each pass marks the current node editable, appends it, advances, and then removes the
        ' head. The pointer must be advanced before RemoveFirst, because removing a node from a
        ' .NET LinkedList clears that node's Next and would end the loop after the first item.
        ' Every entry therefore ends up with Editavel = True, in the original order.
        While Not (cNode Is Nothing)

            Dim cmpB As Boolean = (cNode.Previous Is Nothing) OrElse (cNode.Previous.Value.DataConclusao <> "")

            Dim cmpF As Boolean = (cNode.Next Is Nothing) OrElse (cNode.Next.Value.DataConclusao <> "")

            cNode.Value.Editavel = True

            lIdadesTransicoes.Add(cNode.Value)
            cNode = cNode.Next
            lActualTransicoesAluno.RemoveFirst()
        End While
        Return lIdadesTransicoes
    End Function

    ''' <summary>
    ''' Returns True when the student has no daily assessment rows in any descriptor under the given
    ''' domain. The joins run day row → monitoring → descriptor → content → domain, so a single day
    ''' row anywhere in that domain makes the result False.
    ''' </summary>
    Private Function HasNoAvaliacoes(idAluno As Int32, idDominio As Int32) As Boolean
        Dim RtransicoesComAvacaliacoes = DB.Select().From(DALENSINOBASICO.MonitorizacaoCrecheDium.Schema).
            InnerJoin(DALENSINOBASICO.MonitorizacaoCreche.Pk_MonitorizacaoCrecheColumn, DALENSINOBASICO.MonitorizacaoCrecheDium.Fk_MonitorizacaoCrecheColumn).
            InnerJoin(DALENSINOBASICO.Descritore.Pk_DescritorColumn, DALENSINOBASICO.MonitorizacaoCreche.Fk_DescritorColumn).
            InnerJoin(DALENSINOBASICO.Conteudo.Pk_ConteudoColumn, DALENSINOBASICO.Descritore.Fk_ConteudoColumn).
            InnerJoin(DALENSINOBASICO.Dominio.Pk_DominioColumn, DALENSINOBASICO.Conteudo.Fk_DominioColumn).Where(DALENSINOBASICO.Dominio.Columns.Pk_Dominio).IsEqualTo(idDominio).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteDataSet.Tables(0)

        Return RtransicoesComAvacaliacoes.Rows.Count = 0
    End Function

    ''' <summary>
    ''' Returns the "min - max" text of the range in the list that contains the given age i, with
    ''' both bounds inclusive. Each Descricao must have the form "min-max" with integer parts, or
    ''' the Int32 conversion throws InvalidCastException. When several ranges contain i, the last
    ''' one in the list wins, and when none does, the result is "".
    ''' </summary>
    Private Function GetThisAgeRange(l As List(Of DtoIdadesCreche), i As Integer) As String
        Dim rangeFinded = ""
        For Each rangeDescr As DtoIdadesCreche In l
            Dim anos As String() = Split(rangeDescr.Descricao, "-")

            ' These assignments rely on implicit String-to-Int32 conversion, and a description
            ' with a single part makes anos(1) throw IndexOutOfRangeException.
            Dim idadeMinima As Int32 = anos(0)
            Dim idadeMaxima As Int32 = anos(1)
            ' Both ends are inclusive. For example, with "12-24" and i = 24 the check passes and
            ' the result is "12 - 24", while i = 25 fails.
            If i >= idadeMinima AndAlso Not i > idadeMaxima Then
                rangeFinded = idadeMinima & " - " & idadeMaxima
            End If
        Next
        Return rangeFinded
    End Function

    ''' <summary>
    ''' Writes one age-range transition back to TransicoesCreche. The record object is built from
    ''' dto.IdTansicao, its student, domain and date are overwritten with the DTO values, and then
    ''' it is saved. The DTO's IdTansicao therefore chooses which record is written.
    ''' </summary>
    Public Sub SaveIdadesDominioCreche(dto As DtoIdadesTransicoesCrecheAluno)
        Dim Rtransicao As New DALENSINOBASICO.TransicoesCreche(dto.IdTansicao)
        Rtransicao.Fk_Aluno = dto.IdAluno
        Rtransicao.Fk_DominioIdade = dto.IdDominio
        Rtransicao.DataTransicao = dto.DataConclusao
        Rtransicao.Save()
    End Sub

    ''' <summary>
    ''' Returns the descriptors of one domain for a level and year name, each with the student's
    ''' observation at the configured granularity and the student's creche monitoring for the given
    ''' month and year. The descriptor query does not filter on idDisciplina; that value is only
    ''' copied into each DTO. Each row costs one observation query and one monitoring query, plus
    ''' one more query to load the days when a record exists.
    ''' </summary>
    Public Function GetListOFDescritoresMonitorizacaoCreche(ByVal idNivel As Int32, ByVal idDisciplina As Int32, ByVal idAluno As Int32, mes As Int32, ByVal ano As Int32, ByVal idAno As Int32, ByVal idDominio As Int32) As List(Of DtoDescritoresPorNivelDisciplina)

        Dim lsDescritores As New List(Of DtoDescritoresPorNivelDisciplina)

        Dim util As New GLOBAL_.UtilService

        ' This is read once before the loop so that every row uses the same granularity choice.
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, ano)

        ' The inner join to PlanificacaoMensal requires at least one planning row, but it places
        ' no condition on MesActivo or Mes. DISTINCT collapses the rows that repeat because of
        ' several planning rows.
        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.Dominio.Columns.Pk_Dominio).IsEqualTo(idDominio).
                                             And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno).
                                             ExecuteDataSet.Tables(0)

        For Each rDescritor As DataRow In rDescritores.Rows

            Dim filterCollumnPK As String = ""
            Dim filterValuePK As String = ""

            ' The precedence is descriptor first, then content, then domain. Only the first flag
            ' that is True is used, even if both are set.
            If ConfigsMonitorizacao.ObsPorDescritor Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0).ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0).ToString()
            Else
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0).ToString()
            End If


            ' The filter value goes in as a string made from the row's Int32 key. ExecuteSingle
            ' returns Nothing when no row matches, and only one row is taken when several match.
            Dim ObsDaMonitorizacao = DB.Select().From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).
                                                        Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                                                        And(filterCollumnPK).IsEqualTo(filterValuePK).
                                                        And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                                                        ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            ' With no observation row, all three texts are "" and the id is 0, so the DTO signals
            ' that no observation has been saved.
            If ObsDaMonitorizacao Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else 'Existe Observacoes Monitorizacao
                ' TryGetValue supplies 0 or "" when a stored field is null, so the DTO never
                ' receives Nothing for these values.
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If

            Dim txtObservacao As String

            ' The text shown uses the same precedence as the filter above, so it always comes from
            ' the column that matches the row that was looked up.
            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            ' All three observation texts are passed in, together with the selected one as the
            ' last argument, so the UI can read either.
            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, idDisciplina, rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)


            ' Queries per descriptor, so for N descriptors this line alone costs N monitoring
            ' queries plus one day query for each record found.
            ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = FetchDtoMonitorizacaoCreche(ListaDescritoresPorNivelDisciplina.IdDescritor, idAluno, mes, ano, idDominio)

            lsDescritores.Add(ListaDescritoresPorNivelDisciplina)

        Next

        Return lsDescritores

    End Function
    ''' <summary>
    ''' Builds the observation granularity settings for a level and school year. With no
    ''' configuration row, the DTO has id 0 and flags True for domain, False for descriptor and
    ''' False for content. With a row, the domain flag is True only when both stored flags are
    ''' False, the descriptor flag copies RelacionaComDominio, and the content flag copies
    ''' RelacionaComConteudo. Every list builder in this class calls this first.
    ''' </summary>
    Public Shared Function GetConfigObsByIdNivelDeEnsinoAndYear(idNivel As Int32, year As Int32) As DtoConfiguracoesMonitorizacao
        Dim rConfigMosn = DB.Select().From(DALENSINOBASICO.ConfiguracoesObsMonitorizacao.Schema).
            Where(DALENSINOBASICO.ConfiguracoesObsMonitorizacao.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
            And(DALENSINOBASICO.ConfiguracoesObsMonitorizacao.Columns.AnoLectivo).IsEqualTo(year).
            ExecuteSingle(Of DALENSINOBASICO.ConfiguracoesObsMonitorizacao)()

        ' These defaults are returned unchanged when no row exists for this level and year.
        Dim relacaoComDominio As Boolean = True
        Dim relacaoComDescritor As Boolean = False
        Dim relacaoComConteudo As Boolean = False
        Dim IdConfiguracao As Int32 = 0
        Dim idnivelConfig As Int32 = idNivel
        Dim yearConfig As Int32 = year

        ' Only the flags and the id are overwritten; the level and year always echo the arguments,
        ' even when a row is found.
        If Not rConfigMosn Is Nothing Then
            ' For example, stored flags (False, False) give domain = True, and stored flags (True,
            ' False) give domain = False and descriptor = True.
            relacaoComDominio = Not rConfigMosn.RelacionaComDominio AndAlso Not rConfigMosn.RelacionaComConteudo
            relacaoComDescritor = rConfigMosn.RelacionaComDominio
            relacaoComConteudo = rConfigMosn.RelacionaComConteudo
            IdConfiguracao = rConfigMosn.Pk_ConfiguracoesObsMonitorizacao
        End If

        ' The arguments run in the order id, level, domain flag, year, descriptor flag, content
        ' flag, with the year placed between the flags.
        Dim dtoConfig As New DtoConfiguracoesMonitorizacao(IdConfiguracao, idnivelConfig,
                                      relacaoComDominio,
        yearConfig, relacaoComDescritor, relacaoComConteudo)

        Return dtoConfig

    End Function

    ''' <summary>
    ''' Returns the creche monitoring record for one student, descriptor, domain, month and year,
    ''' with its daily rows attached. When several records match, only the first returned is used.
    ''' When none match, a placeholder with id 0 but the requested month, student, descriptor and
    ''' year is returned, so callers can save it as a new record.
    ''' </summary>
    Private Function FetchDtoMonitorizacaoCreche(ByVal idDescritor As Int32, ByVal idAluno As Int32, mes As Int32, ByVal ano As Int32, ByVal idDominio As Int32) As DtoMonitorizacao
        Dim l As New List(Of DtoMonitorizacao)
        Dim mCol As DALENSINOBASICO.MonitorizacaoCrecheCollection = DB.Select().From(DALENSINOBASICO.MonitorizacaoCreche.Schema).Where(DALENSINOBASICO.MonitorizacaoCreche.Columns.Mes).IsEqualTo(mes).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.AnoLectivo).IsEqualTo(ano).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Descritor).IsEqualTo(idDescritor).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Dominio).IsEqualTo(idDominio).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCrecheCollection)()
        For Each m As DALENSINOBASICO.MonitorizacaoCreche In mCol
            Dim dto As New DtoMonitorizacao(m.Pk_MonitorizacaoCreche, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Obs)
            dto.DiasMonitorizacao = FetchLisOfDtoMonitorizacaodiasCreche(m.Pk_MonitorizacaoCreche)
            l.Add(dto)
        Next
        ' The placeholder keeps the keys so that saving it creates a record for the right month
        ' and descriptor. Its DiasMonitorizacao is whatever the DTO constructor leaves.
        If l.Count = 0 Then
            Return New DtoMonitorizacao(0, mes, idAluno, idDescritor, ano, "")
        End If

        ' Days are loaded for every matching record before this line, even though only the first
        ' record is returned.
        Return l(0)
    End Function
    ''' <summary>
    ''' Returns every daily assessment row of one creche monitoring record as DTOs, in the order the
    ''' database returns them. An id with no rows yields an empty list.
    ''' </summary>
    Private Function FetchLisOfDtoMonitorizacaodiasCreche(ByVal idMonitorizacao As Int32) As List(Of DtoMonitorizacaoDias)
        Dim l As New List(Of DtoMonitorizacaoDias)

        For Each m As DALENSINOBASICO.MonitorizacaoCrecheDium In DB.Select().From(DALENSINOBASICO.MonitorizacaoCrecheDium.Schema).Where(DALENSINOBASICO.MonitorizacaoCrecheDium.Columns.Fk_MonitorizacaoCreche).IsEqualTo(idMonitorizacao).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCrecheDiumCollection)()
            ' A null observation becomes "" so the DTO always holds a string.
            Dim obsAv As String = If(m.ObsAvaliacao Is Nothing, "", m.ObsAvaliacao)
            Dim d As New DtoMonitorizacaoDias(m.Pk_MonitorizacaoCrecheDia, m.Fk_MonitorizacaoCreche, m.Fk_Avaliacao, m.Data, obsAv)
            l.Add(d)
        Next
        Return l
    End Function
    ''' <summary>
    ''' Same lookup as FetchDtoMonitorizacaoCreche but without a month filter, so the first record
    ''' of any month in the year is returned. When no record exists, the placeholder is all zeros,
    ''' unlike the month variant, which keeps the keys.
    ''' </summary>
    Private Function FetchDtoMonitorizacoesAnoCrecheMes(ByVal idDescritor As Int32, ByVal idAluno As Int32, ByVal ano As Int32, ByVal idDominioIdade As Int32) As DtoMonitorizacao
        Dim l As New List(Of DtoMonitorizacao)

        For Each m As DALENSINOBASICO.MonitorizacaoCreche In DB.Select().From(DALENSINOBASICO.MonitorizacaoCreche.Schema).Where(DALENSINOBASICO.MonitorizacaoCreche.Columns.AnoLectivo).IsEqualTo(ano).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Descritor).IsEqualTo(idDescritor).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Dominio).IsEqualTo(idDominioIdade).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCrecheCollection)()
            Dim dto As New DtoMonitorizacao(m.Pk_MonitorizacaoCreche, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Obs)
            dto.DiasMonitorizacao = FetchLisOfDtoMonitorizacaodiasCreche(m.Pk_MonitorizacaoCreche)
            l.Add(dto)
        Next
        If (l.Count <> 0) Then
            Return l(0)
        End If
        Return New DtoMonitorizacao(0, 0, 0, 0, 0, "")
    End Function

    ''' <summary>
    ''' Runs the same query as FetchDtoMonitorizacoesAnoCrecheMes: the first matching record of any
    ''' month with its days, or an all-zero placeholder.
    ''' </summary>
    Private Function FetchDtoMonitorizacoesAnoCrecheMesNew(ByVal idDescritor As Int32, ByVal idAluno As Int32, ByVal ano As Int32, ByVal idDominioIdade As Int32) As DtoMonitorizacao
        Dim l As New List(Of DtoMonitorizacao)

        For Each m As DALENSINOBASICO.MonitorizacaoCreche In DB.Select().From(DALENSINOBASICO.MonitorizacaoCreche.Schema).
            Where(DALENSINOBASICO.MonitorizacaoCreche.Columns.AnoLectivo).IsEqualTo(ano).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Descritor).IsEqualTo(idDescritor).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Dominio).IsEqualTo(idDominioIdade).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCrecheCollection)()

            Dim dto As New DtoMonitorizacao(m.Pk_MonitorizacaoCreche, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Obs)
            dto.DiasMonitorizacao = FetchLisOfDtoMonitorizacaodiasCreche(m.Pk_MonitorizacaoCreche)
            l.Add(dto)
        Next

        If l.Count <> 0 Then
            Return l(0)
        End If

        Return New DtoMonitorizacao(0, 0, 0, 0, 0, "")

    End Function

    ''' <summary>
    ''' Month-filtered creche lookup that returns the first match with its days. The fallback is an
    ''' all-zero placeholder, so month and keys are lost when nothing exists.
    ''' </summary>
    Private Function FetchDtoMonitorizacoesAnoCreche(ByVal idDescritor As Int32, ByVal idAluno As Int32, ByVal ano As Int32, ByVal idDominioIdade As Int32, mes As Int32) As DtoMonitorizacao
        Dim l As New List(Of DtoMonitorizacao)

        For Each m As DALENSINOBASICO.MonitorizacaoCreche In DB.Select().From(DALENSINOBASICO.MonitorizacaoCreche.Schema).Where(DALENSINOBASICO.MonitorizacaoCreche.Columns.AnoLectivo).IsEqualTo(ano).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Mes).IsEqualTo(mes).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Descritor).IsEqualTo(idDescritor).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Dominio).IsEqualTo(idDominioIdade).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCrecheCollection)()
            Dim dto As New DtoMonitorizacao(m.Pk_MonitorizacaoCreche, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Obs)
            dto.DiasMonitorizacao = FetchLisOfDtoMonitorizacaodiasCreche(m.Pk_MonitorizacaoCreche)
            l.Add(dto)
        Next
        If l.Count <> 0 Then
            Return l(0)
        End If
        Return New DtoMonitorizacao(0, 0, 0, 0, 0, "")

    End Function


    ''' <summary>
    ''' Summarises one month of creche assessments for a student and descriptor. It returns every
    ''' day's item id, day of month, month and code, plus the item id and code of the latest-dated
    ''' day as the month's value. When no monitoring record exists for that month, an empty
    ''' DtoAvaliacaoDoMes is returned. Codes missing from the scale map become "" instead of
    ''' throwing.
    ''' </summary>
    Public Function GetAvaliacoesCrecheByMounth(ByVal idNivel As Int32, ByVal mes As Int32, ByVal idAluno As Int32, ByVal idDescritor As Int32, ByVal ano As Int32) As DtoAvaliacaoDoMes

        ' Keyed by assessment item id, which is what MonitorizacaoCrecheDium.Fk_Avaliacao stores,
        ' so the day rows can be looked up directly.
        Dim mapHashAvaliacoes = GetHashMapAvaliacoes(idNivel, ano)

        ' No domain filter is applied here. If a descriptor has records in two domains for the
        ' same month, ExecuteSingle returns only one of them.
        Dim RmonitorizacaoAnoMes = DB.Select().From(DALENSINOBASICO.MonitorizacaoCreche.Schema).
            Where(DALENSINOBASICO.MonitorizacaoCreche.Columns.AnoLectivo).IsEqualTo(ano).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Descritor).IsEqualTo(idDescritor).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Mes).IsEqualTo(mes).
            ExecuteSingle(Of DALENSINOBASICO.MonitorizacaoCreche)()
        ' An empty DTO, rather than Nothing, lets callers read the list and fields without a null
        ' check.
        If RmonitorizacaoAnoMes Is Nothing Then
            Return New DtoAvaliacaoDoMes()
        End If

        ' Sorted ascending by Data, so the last row of the loop below is treated as the month's
        ' latest assessment.
        Dim avaliacoesMes As DALENSINOBASICO.MonitorizacaoCrecheDiumCollection = DB.Select().From(DALENSINOBASICO.MonitorizacaoCrecheDium.Schema).
            Where(DALENSINOBASICO.MonitorizacaoCrecheDium.Columns.Fk_MonitorizacaoCreche).IsEqualTo(RmonitorizacaoAnoMes.Pk_MonitorizacaoCreche).OrderAsc(DALENSINOBASICO.MonitorizacaoCrecheDium.Columns.Data).
            ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCrecheDiumCollection)()

        Dim lsAvaliacoesDias As New List(Of DtoAvalicoesDias)
        Dim idxLastAvaliacao As Int32 = 0
        Dim siglaLastAvaliacao As String = ""

        For Each Ravaliacao As DALENSINOBASICO.MonitorizacaoCrecheDium In avaliacoesMes

            ' An item that is missing from the map for this level and year gives an empty code.
            ' The sibling method GetAvaliacoesByMounthCreche throws KeyNotFoundException in that
            ' case instead.
            If mapHashAvaliacoes.ContainsKey(Ravaliacao.Fk_Avaliacao) Then
                siglaLastAvaliacao = mapHashAvaliacoes.Item(Ravaliacao.Fk_Avaliacao).Sigla()
            Else
                siglaLastAvaliacao = ""
            End If


            ' DatePart with DateInterval.Day returns the day of the month of the parsed date, so
            ' each entry holds a day number (1–31) together with the record's month.
            lsAvaliacoesDias.Add(New DtoAvalicoesDias(Ravaliacao.Fk_Avaliacao, DatePart(DateInterval.Day, GLOBAL_.UtilService.CDateMinha(Ravaliacao.Data)), RmonitorizacaoAnoMes.Mes, siglaLastAvaliacao))
            ' Overwritten on every row, so after the loop this holds the item id of the last row
            ' in Data order, and siglaLastAvaliacao holds its code.
            idxLastAvaliacao = Ravaliacao.Fk_Avaliacao

        Next

        ' With records but no day rows, the id stays 0 and the code stays "", but the list is
        ' still an empty list rather than Nothing.
        Return New DtoAvaliacaoDoMes() With {.IdAvalicaoMes = idxLastAvaliacao, .SiglaAvaliacaoMes = siglaLastAvaliacao, .ListDtosAvaliacaoDias = lsAvaliacoesDias}

    End Function

    ''' <summary>
    ''' Loads the assessment scale of a level and school year as a dictionary keyed by item id. Each
    ''' value is a DtoAvaliacoes built from the parent assessment's id, code and text. Because the
    ''' join goes from item to assessment, two items that share one assessment get equal DTO
    ''' contents under different keys.
    ''' </summary>
    Public Function GetHashMapAvaliacoes(idNivel As Int32, anolectivo As Int32) As Dictionary(Of Int32, DtoAvaliacoes)
        Dim rdtoAvaliacoes = DB.Select(
            DALENSINOBASICO.Avaliaco.Pk_AvaliacaoColumn.QualifiedName & " avaliacao ",
            DALENSINOBASICO.Avaliaco.SiglaColumn.QualifiedName & " sigla ",
            DALENSINOBASICO.ItemsAvaliacao.Pk_ItemAvaliacaoColumn.QualifiedName & " itemAvaliacao ",
            DALENSINOBASICO.Avaliaco.TextoColumn.QualifiedName & " texto "
         ).From(DALENSINOBASICO.ItemsAvaliacao.Schema).
                        InnerJoin(DALENSINOBASICO.Avaliaco.Pk_AvaliacaoColumn, DALENSINOBASICO.ItemsAvaliacao.Fk_AvaliacaoColumn).Where(DALENSINOBASICO.Avaliaco.Columns.AnoLectivo).IsEqualTo(anolectivo).
                          And(DALENSINOBASICO.Avaliaco.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).ExecuteDataSet.Tables(0)

        Dim HashAvaliacoes As New Dictionary(Of Int32, DtoAvaliacoes)

        For Each rA As DataRow In rdtoAvaliacoes.Rows
            ' The DTO's own id is the assessment id, not the item id used as the dictionary key.
            Dim dtoAvaliacao As New DtoAvaliacoes(rA.Try("avaliacao", 0), rA.Try("sigla"), rA.Try("texto"), idNivel, anolectivo)
            ' Add throws ArgumentException if an item id appears twice. The join from item to
            ' assessment gives one row per item, so this relies on item ids being unique in
            ' ItemsAvaliacao.
            HashAvaliacoes.Add(rA.Try("itemAvaliacao", 0), dtoAvaliacao)
        Next

        Return HashAvaliacoes
    End Function


    ''' <summary>
    ''' Same monthly summary as GetAvaliacoesCrecheByMounth, but with strict lookups: every day's
    ''' item id, and the last one, must be present in the scale map for this level and year, or Item
    ''' throws KeyNotFoundException. The month's code is recomputed from the last id after the loop
    ''' instead of being carried through it.
    ''' </summary>
    Public Function GetAvaliacoesByMounthCreche(idNivel As Int32, mes As Int32, idAluno As Int32, idDescritor As Int32, ano As Int32) As DtoAvaliacaoDoMes

        Dim HashAvaliacoes = GetHashMapAvaliacoes(idNivel, ano)

        Dim RmonitorizacaoAnoMes = DB.Select().From(DALENSINOBASICO.MonitorizacaoCreche.Schema).
            Where(DALENSINOBASICO.MonitorizacaoCreche.Columns.AnoLectivo).IsEqualTo(ano).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Descritor).IsEqualTo(idDescritor).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Mes).IsEqualTo(mes).
            ExecuteSingle(Of DALENSINOBASICO.MonitorizacaoCreche)()

        If RmonitorizacaoAnoMes Is Nothing Then
            Return New DtoAvaliacaoDoMes()
        End If

        Dim avaliacoesMes As DALENSINOBASICO.MonitorizacaoCrecheDiumCollection = DB.Select().From(DALENSINOBASICO.MonitorizacaoCrecheDium.Schema).
            Where(DALENSINOBASICO.MonitorizacaoCrecheDium.Columns.Fk_MonitorizacaoCreche).IsEqualTo(RmonitorizacaoAnoMes.Pk_MonitorizacaoCreche).OrderAsc(DALENSINOBASICO.MonitorizacaoCrecheDium.Columns.Data).
            ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCrecheDiumCollection)()

        Dim lsAvaliacoesDias As New List(Of DtoAvalicoesDias)

        Dim idxLastAvaliacao As Int32 = 0
        For Each Ravaliacao As DALENSINOBASICO.MonitorizacaoCrecheDium In avaliacoesMes
            ' Item throws here for a day row whose item is not in this level and year's scale.
            lsAvaliacoesDias.Add(New DtoAvalicoesDias(Ravaliacao.Fk_Avaliacao, DatePart(DateInterval.Day, GLOBAL_.UtilService.CDateMinha(Ravaliacao.Data)), RmonitorizacaoAnoMes.Mes, HashAvaliacoes.Item(Ravaliacao.Fk_Avaliacao).Sigla()))
            idxLastAvaliacao = Ravaliacao.Fk_Avaliacao
        Next

        Dim avaliacaoDoMes As New DtoAvaliacaoDoMes()
        avaliacaoDoMes.IdAvalicaoMes = idxLastAvaliacao
        ' An id of 0 (no day rows) gives an empty code without touching the map. Any other value
        ' looks up the code of the latest-dated day.
        avaliacaoDoMes.SiglaAvaliacaoMes = If(idxLastAvaliacao = 0, "", HashAvaliacoes.Item(idxLastAvaliacao).Sigla())
        avaliacaoDoMes.ListDtosAvaliacaoDias = lsAvaliacoesDias

        Return avaliacaoDoMes

    End Function

    ''' <summary>
    ''' Returns the descriptors of one age-range domain for a level and subject that have an active
    ''' monthly plan. Each descriptor carries the student's observation at the configured
    ''' granularity and the student's creche monitoring for the given year and month. The query
    ''' filters on MesActivo = 1 but not on the plan's month or on the school year.
    ''' </summary>
    Public Function FetchListOfDtoDescritoresPorNivelDisciplinaCreche(ByVal idNivel As Int32, ByVal idDisciplina As Int32, ByVal idAluno As Int32, ByVal ano As Int32, ByVal idDominioIdade As Int32, ByVal mes As Int32) As List(Of DtoDescritoresPorNivelDisciplina)

        Dim lsDescritores As New List(Of DtoDescritoresPorNivelDisciplina)

        Dim util As New GLOBAL_.UtilService

        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, ano)

        ' DISTINCT spans domain, content, descriptor and description, so several active planning
        ' rows for the same descriptor collapse into one row.
        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.Dominio.Columns.Pk_Dominio).IsEqualTo(idDominioIdade).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).
                                             ExecuteDataSet.Tables(0)

        For Each rDescritor As DataRow In rDescritores.Rows

            Dim filterCollumnPK As String = ""
            Dim filterValuePK As String = ""

            If ConfigsMonitorizacao.ObsPorDescritor Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0).ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0).ToString()
            Else
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0).ToString()
            End If

            Dim ObsDaMonitorizacao = DB.Select().From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).
                                                        Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                                                        And(filterCollumnPK).IsEqualTo(filterValuePK).
                                                        And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                                                        ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            If ObsDaMonitorizacao Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If

            Dim txtObservacao As String

            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, idDisciplina, rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)

            ' The fallback is an all-zero placeholder, so for descriptors without a record the
            ' month and student are not set in the returned DTO.
            ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = FetchDtoMonitorizacoesAnoCreche(ListaDescritoresPorNivelDisciplina.IdDescritor, idAluno, ano, idDominioIdade, mes)

            lsDescritores.Add(ListaDescritoresPorNivelDisciplina)

        Next

        Return lsDescritores
    End Function

    ''' <summary>
    ''' Loads one student's observation texts for a year, keyed by the value of filterCollumnPK.
    ''' Both column names are passed in so the same code serves descriptor, content and domain
    ''' granularity. When several rows share a key, the last row read overwrites the earlier ones.
    ''' </summary>
    Private Function DaObservacoesAluno(idAluno As Int32, ano As Int32, lFiltros As List(Of Int32), filterCollumnPK As String, filterCollumnTexto As String) As Dictionary(Of Int32, String)
        Dim util As New GLOBAL_.UtilService
        Dim mapFiltroObs As New Dictionary(Of Int32, String)
        Dim r As DataTable = DB.Select(filterCollumnTexto, filterCollumnPK).From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).
                 Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                 And(filterCollumnPK).In(lFiltros).
                And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                ExecuteDataSet.Tables(0)


        For Each rFiltro As DataRow In r.Rows
            ' Try falls back to 0 when the key column is null, so every such row lands under key
            ' 0.
            Dim filterPK As Int32 = rFiltro.Try(filterCollumnPK, 0)
            ' A null text becomes "" through TryGetValue, so the map never holds Nothing.
            Dim filterValue As String = util.TryGetValue(Of String)(rFiltro(filterCollumnTexto), "")
            mapFiltroObs(filterPK) = filterValue
        Next
        Return mapFiltroObs

    End Function

    ''' <summary>
    ''' Same as DaObservacoesAluno without the school-year condition, so observations from every
    ''' year compete for each key and the last row read wins.
    ''' </summary>
    Private Function DaObservacoesAlunoCreche(idAluno As Int32, lFiltros As List(Of Int32), filterCollumnPK As String, filterCollumnTexto As String) As Dictionary(Of Int32, String)
        Dim util As New GLOBAL_.UtilService
        Dim mapFiltroObs As New Dictionary(Of Int32, String)


        Dim r As DataTable = DB.Select(filterCollumnTexto, filterCollumnPK).From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).
                 Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                 And(filterCollumnPK).In(lFiltros).
                 ExecuteDataSet.Tables(0)


        For Each rFiltro As DataRow In r.Rows
            Dim filterPK As Int32 = rFiltro.Try(filterCollumnPK, 0)
            Dim filterValue As String = util.TryGetValue(Of String)(rFiltro(filterCollumnTexto), "")
            mapFiltroObs(filterPK) = filterValue
        Next
        Return mapFiltroObs
    End Function

    ''' <summary>
    ''' Lists every daily assessment of one student for one descriptor across all months and years.
    ''' Each row carries the day id, the assessment code (SiglaItem), the item code (SiglaGrupo),
    ''' the date, the descriptor text, the day note and the month. Only days whose item and
    ''' assessment rows exist are returned, because all the joins are inner.
    ''' </summary>
    Public Function GetLisOfMonitorizacaoByAlunoDescritor(IDDescritor As Integer, IDAluno As Integer) As List(Of DTOMonitorizacaoDiariaNew)

        Dim l As New List(Of DTOMonitorizacaoDiariaNew)

        ' The aliases SiglaItem and SiglaGrupo keep the two Sigla columns apart; the loop reads
        ' them by these names.
        Dim rLista = DB.Select(DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno,
                               DALENSINOBASICO.MonitorizacaoDium.Columns.ObsAvaliacao,
                               DALENSINOBASICO.Monitorizacao.Columns.Fk_Descritor,
                               DALENSINOBASICO.Monitorizacao.Columns.Mes,
                               DALENSINOBASICO.Avaliaco.SiglaColumn.QualifiedName & " AS SiglaItem",
                               DALENSINOBASICO.Descritore.Columns.Descricao,
                               DALENSINOBASICO.ItemsAvaliacao.SiglaColumn.QualifiedName & " AS SiglaGrupo ",
                               DALENSINOBASICO.MonitorizacaoDium.Columns.Data,
                               DALENSINOBASICO.MonitorizacaoDium.Columns.Pk_DiaMonitorizacao).
        From(DALENSINOBASICO.Monitorizacao.Schema).
        InnerJoin(DALENSINOBASICO.MonitorizacaoDium.Fk_MonitorizacaoColumn, DALENSINOBASICO.Monitorizacao.Pk_MonitorizacaoColumn).
        InnerJoin(DALENSINOBASICO.ItemsAvaliacao.Pk_ItemAvaliacaoColumn, DALENSINOBASICO.MonitorizacaoDium.Fk_AvaliacaoColumn).
        InnerJoin(DALENSINOBASICO.Avaliaco.Pk_AvaliacaoColumn, DALENSINOBASICO.ItemsAvaliacao.Fk_AvaliacaoColumn).
        InnerJoin(DALENSINOBASICO.Descritore.Pk_DescritorColumn, DALENSINOBASICO.Monitorizacao.Fk_DescritorColumn).
        Where(DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno).IsEqualTo(IDAluno).
        And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Descritor).IsEqualTo(IDDescritor).ExecuteDataSet.Tables(0)


        For Each rLinha As DataRow In rLista.Rows

            Dim ID As Integer
            Dim IDActivide As String
            Dim Data As String
            Dim Grupo As String
            Dim Descritor As String
            Dim ObsDia As String
            Dim mes As Integer

            ' Try with a default gives 0 for a missing day id, and the string reads below use Try
            ' without a default.
            ID = rLinha.Try(DALENSINOBASICO.MonitorizacaoDium.Columns.Pk_DiaMonitorizacao, 0)
            IDActivide = rLinha.Try("SiglaItem")
            Data = rLinha.Try(DALENSINOBASICO.MonitorizacaoDium.Columns.Data)
            Grupo = rLinha.Try("SiglaGrupo")
            Descritor = rLinha.Try(DALENSINOBASICO.Descritore.Columns.Descricao)
            ObsDia = rLinha.Try(DALENSINOBASICO.MonitorizacaoDium.Columns.ObsAvaliacao)
            mes = rLinha.Try(DALENSINOBASICO.Monitorizacao.Columns.Mes, 0)


            ' The constructor takes the assessment code in the position of its fourth argument.
            ' The month is not a constructor argument, so it is set afterwards.
            Dim o As New DTOMonitorizacaoDiariaNew(ID, IDAluno, IDDescritor, IDActivide, Data, Descritor, Grupo, ObsDia)
            o.Mes = mes

            l.Add(o)


        Next


        Return l

    End Function


    ''' <summary>
    ''' Finds a descriptor id by exact text match within a level and school year, walking descriptor
    ''' → content → domain. When several descriptors share the same text at that level and year,
    ''' ExecuteScalar returns the id from the first row.
    ''' </summary>
    Public Function GetIDDescritorBy(descritor As String, idNivel As Int32, anoLetivo As Int32) As Integer

        Dim result As Integer = DB.Select(DALENSINOBASICO.Descritore.Columns.Pk_Descritor).
            From(DALENSINOBASICO.Descritore.Schema).
            InnerJoin(DALENSINOBASICO.Conteudo.Pk_ConteudoColumn, DALENSINOBASICO.Descritore.Fk_ConteudoColumn).
            InnerJoin(DALENSINOBASICO.Dominio.Pk_DominioColumn, DALENSINOBASICO.Conteudo.Fk_DominioColumn).
             Where(DALENSINOBASICO.Descritore.Columns.Descricao).IsEqualTo(descritor).
             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
            And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anoLetivo).
            ExecuteScalar(Of Integer)

        Return result

    End Function

    ''' <summary>
    ''' Returns the descriptors planned as active for a given month, level, school year, year name
    ''' and list of subjects. Each descriptor carries the student's observation at the configured
    ''' granularity and the student's monitoring record for that month. The monitoring records and
    ''' their days are fetched in two batched queries up front, but each observation is still one
    ''' query per row.
    ''' </summary>
    Public Shared Function DaListaDeDescritoresParaMonitorizacao(idNivel As Int32, idDisciplina As List(Of Int32), idAluno As Int32, mes As Int32, ano As Int32, idAno As Int32) As List(Of DALDTOs.DtoDescritoresPorNivelDisciplina)

        Dim lsDescritores As New List(Of DtoDescritoresPorNivelDisciplina)

        Dim util As New GLOBAL_.UtilService

        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, ano)


        ' The month condition is on PlanificacaoMensal.Mes, so a descriptor appears only when its
        ' plan marks this month as active. Fk_Disciplina is selected because the subject varies
        ' across the IN list.
        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(ano).
                                             And(DALENSINOBASICO.PlanificacaoMensal.Columns.Mes).IsEqualTo(mes).
                                             And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(idAno).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(idDisciplina).ExecuteDataSet.Tables(0)

        'Fetch Avaliacoes para todos os descritores
        Dim lDescritores As List(Of Int32) = DataTables.Distinct(Of Int32)(rDescritores, DALENSINOBASICO.Descritore.Columns.Pk_Descritor).ToList()
        ' FetchDtoMonitorizacoesAnoNew fills a placeholder for every id in lDescritores, so the
        ' indexer used later in this loop finds every descriptor in this table.
        Dim MapMonitorizacoesAluno As Dictionary(Of Int32, DtoMonitorizacao) = FetchDtoMonitorizacoesAnoNew(lDescritores, idAluno, ano, mes)


        For Each rDescritor As DataRow In rDescritores.Rows

            Dim idTypeColumn As String = ""
            Dim idValue As String = ""

            If ConfigsMonitorizacao.ObsPorDescritor Then
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                idValue = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0).ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                idValue = rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0).ToString()
            Else
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                idValue = rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0).ToString()
            End If


            ' Queried once per descriptor row. The filter value is passed as a string built from
            ' the row's key.
            Dim ObsDaMonitorizacao As DALENSINOBASICO.ObservacoesDescritoresMonitorizacao = DB.Select().From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).
                Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(idTypeColumn).IsEqualTo(idValue).
                And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            If ObsDaMonitorizacao Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If
            Dim txtObservacao As String

            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            ' The subject comes from the row, not from a parameter, because several subjects are
            ' requested at once.
            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)

            ' The indexer, rather than TryGetValue, is used because the batch fill above
            ' guarantees that every descriptor id from this table is present.
            ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = MapMonitorizacoesAluno(ListaDescritoresPorNivelDisciplina.IdDescritor)

            lsDescritores.Add(ListaDescritoresPorNivelDisciplina)

        Next

        Return lsDescritores

    End Function

    ''' <summary>
    ''' Like DaListaDeDescritoresParaMonitorizacao, but the year name is fixed to Fk_AnoNome = 1 and
    ''' the plan is filtered only on MesActivo = 1, not on the month. The student's monitoring for
    ''' the requested month is then fetched per descriptor, with its days.
    ''' </summary>
    Public Shared Function DaListaDeDescritoresParaMonitorizacaoPre(idNivel As Int32, idDisciplina As List(Of Int32), idAluno As Int32, mes As Int32, ano As Int32, idAno As Int32) As List(Of DALDTOs.DtoDescritoresPorNivelDisciplina)

        Dim lsDescritores As New List(Of DtoDescritoresPorNivelDisciplina)

        Dim util As New GLOBAL_.UtilService

        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, ano)


        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(ano).
                                             And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(idDisciplina).
                                             ExecuteDataSet.Tables(0)


        For Each rDescritor As DataRow In rDescritores.Rows

            Dim idTypeColumn As String = ""
            Dim idValue As String = ""

            If ConfigsMonitorizacao.ObsPorDescritor Then
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                idValue = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0).ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                idValue = rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0).ToString()
            Else
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                idValue = rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0).ToString()
            End If


            Dim ObsDaMonitorizacao As DALENSINOBASICO.ObservacoesDescritoresMonitorizacao = DB.Select().From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).
                Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(idTypeColumn).IsEqualTo(idValue).
                And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            If ObsDaMonitorizacao Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If
            Dim txtObservacao As String

            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)

            ' Per-row fetch, so N descriptors cost N monitoring queries plus one day query for
            ' each record found.
            ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = FetchDtoMonitorizacao(ListaDescritoresPorNivelDisciplina.IdDescritor, idAluno, mes, ano)

            lsDescritores.Add(ListaDescritoresPorNivelDisciplina)

        Next

        Return lsDescritores

    End Function

    ''' <summary>
    ''' Returns the first monitoring record that matches month, year, descriptor and student, with
    ''' its day rows loaded. When none exists, it returns a placeholder with id 0 that keeps the
    ''' requested keys, ready to be saved as a new record.
    ''' </summary>
    Private Shared Function FetchDtoMonitorizacao(ByVal idDescritor As Int32, ByVal idAluno As Int32, mes As Int32, ByVal ano As Int32) As DtoMonitorizacao
        Dim l As New List(Of DtoMonitorizacao)
        Dim mCol As DALENSINOBASICO.MonitorizacaoCollection = DB.Select().From(DALENSINOBASICO.Monitorizacao.Schema).Where(DALENSINOBASICO.Monitorizacao.Columns.Mes).IsEqualTo(mes).And(DALENSINOBASICO.Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Descritor).IsEqualTo(idDescritor).And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCollection)()
        For Each m As DALENSINOBASICO.Monitorizacao In mCol
            Dim dto As New DtoMonitorizacao(m.Pk_Monitorizacao, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Observacaoes)
            dto.DiasMonitorizacao = FetchLisOfDtoMonitorizacaodias(m.Pk_Monitorizacao)
            l.Add(dto)
        Next
        If l.Count = 0 Then
            Return New DtoMonitorizacao(0, mes, idAluno, idDescritor, ano, "")
        End If

        Return l(0)
    End Function
    ''' <summary>
    ''' Returns every daily assessment row of one monitoring record. The observation text is passed
    ''' through as stored, so it may be Nothing, unlike in the creche variant.
    ''' </summary>
    Private Shared Function FetchLisOfDtoMonitorizacaodias(ByVal idMonitorizacao As Int32) As List(Of DtoMonitorizacaoDias)
        Dim l As New List(Of DtoMonitorizacaoDias)
        Dim sql As String = DB.Select().From(DALENSINOBASICO.MonitorizacaoDium.Schema).Where(DALENSINOBASICO.MonitorizacaoDium.Columns.Fk_Monitorizacao).IsEqualTo(idMonitorizacao).BuildSqlStatement()
        For Each m As DALENSINOBASICO.MonitorizacaoDium In DB.Select().From(DALENSINOBASICO.MonitorizacaoDium.Schema).Where(DALENSINOBASICO.MonitorizacaoDium.Columns.Fk_Monitorizacao).IsEqualTo(idMonitorizacao).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoDiumCollection)()
            Dim d As New DtoMonitorizacaoDias(m.Pk_DiaMonitorizacao, m.Fk_Monitorizacao, m.Fk_Avaliacao, m.Data, m.ObsAvaliacao)
            l.Add(d)
        Next
        Return l
    End Function

    ''' <summary>
    ''' Batch version of the day loader: one IN query for all monitoring ids, with the rows grouped
    ''' into lists keyed by monitoring id. Ids with no day rows get no key at all, so callers must
    ''' use ContainsKey before indexing.
    ''' </summary>
    Private Shared Function FetchLisOfDtoMonitorizacaodiasNew(ByVal lIdMonitorizacao As List(Of Integer)) As Dictionary(Of Int32, List(Of DtoMonitorizacaoDias))
        Dim map As New Dictionary(Of Int32, List(Of DtoMonitorizacaoDias))

        Dim avaliacoesDasMonitirzacoesAluno As DALENSINOBASICO.MonitorizacaoDiumCollection = DB.Select().From(DALENSINOBASICO.MonitorizacaoDium.Schema).
            Where(DALENSINOBASICO.MonitorizacaoDium.Columns.Fk_Monitorizacao).In(lIdMonitorizacao).
            ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoDiumCollection)()

        For Each m As DALENSINOBASICO.MonitorizacaoDium In avaliacoesDasMonitirzacoesAluno
            Dim d As New DtoMonitorizacaoDias(m.Pk_DiaMonitorizacao, m.Fk_Monitorizacao, m.Fk_Avaliacao, m.Data, m.ObsAvaliacao)

            ' The first row for a monitoring id creates its list; later rows append to it, which
            ' keeps the query's row order inside each list.
            If Not map.ContainsKey(m.Fk_Monitorizacao) Then
                Dim lD = New List(Of DtoMonitorizacaoDias)()
                lD.Add(d)
                map.Item(m.Fk_Monitorizacao) = lD
            Else
                map(m.Fk_Monitorizacao).Add(d)
            End If

        Next

        Return map

    End Function

    ''' <summary>
    ''' Lists the descriptors of one subject, level and year that have an active plan. Each carries
    ''' a domain-level observation and the monitoring for the given month. The observation row is
    ''' always looked up by domain, whatever the configuration says; the configuration only chooses
    ''' which of that row's three texts becomes the selected one.
    ''' </summary>
    Public Shared Function GetListOFDescritoresToMonitorizacao(ByVal idNivel As Int32, ByVal idDisciplina As Int32, ByVal idAluno As Int32, mes As Int32, ByVal ano As Int32) As List(Of DtoDescritoresPorNivelDisciplina)
        Dim lsDescritores As New List(Of DtoDescritoresPorNivelDisciplina)
        Dim util As New GLOBAL_.UtilService

        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, ano)

        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(ano).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).IsEqualTo(idDisciplina).
                                             ExecuteDataSet.Tables(0)

        For Each rDescritor As DataRow In rDescritores.Rows
            ' The filter uses Fk_Dominio unconditionally. With descriptor or content granularity,
            ' the texts therefore come from the student's domain observation row, if one exists.
            Dim ObsDominIo As DALENSINOBASICO.ObservacoesDescritoresMonitorizacao = DB.Select().From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio).IsEqualTo(rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0)).And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(ano).ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            If ObsDominIo Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDominIo.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDominIo.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDominIo.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDominIo.TextoConteudo, "")
            End If
            Dim txtObservacao As String

            ' The same precedence as elsewhere (descriptor, then content, then domain) picks a
            ' text from the domain row that was fetched.
            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, idDisciplina, rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)
            ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = FetchDtoMonitorizacao(ListaDescritoresPorNivelDisciplina.IdDescritor, idAluno, mes, ano)

            lsDescritores.Add(ListaDescritoresPorNivelDisciplina)
        Next

        Return lsDescritores
    End Function
    ''' <summary>
    ''' Builds one entry per student of a class for a single descriptor. Each entry holds the
    ''' student's observation at the configured granularity and that student's monitoring for the
    ''' month and year. The descriptor's level, content, domain and subject come from
    ''' CadernetaService rather than from a query in this method. The students come from
    ''' CadernetaService.GetHashMapAlunos, and the key of each pair is the student id.
    ''' </summary>
    Public Shared Function GetListOFDescritoresToMonitorizacaoDescritor(ByVal idTurmas As Int32, ByVal idDescritor As Int32, mes As Int32, ByVal ano As Int32) As List(Of DtoDescritoresPorAlunoDescritor)

        Dim lsDescritoresPorDescritor As List(Of DtoDescritoresPorAlunoDescritor) = New List(Of DtoDescritoresPorAlunoDescritor)()
        Dim util As GLOBAL_.UtilService = New GLOBAL_.UtilService()
        Dim caderetaService As New TalroZo.CadernetaDoAluno.BusinessLayer.CadernetaBll


        Dim lIdsAlunosTurma As List(Of KeyValuePair(Of Int32, String)) = (New CadernetaService).GetHashMapAlunos(idTurmas).ToList()
        ' The level that selects the observation configuration is taken from the descriptor
        ' itself, because only a class and a descriptor are passed in.
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(New CadernetaService().GetDominioConteudoNivelDisciplinaByIdDescritor(idDescritor).IdNivel, ano)

        Dim lAlunos As List(Of DTOAlunoDaTurmaEDisciplina) = New EnsinoBasico.TurmaServiceNovoLayout().DaListaAlunosTurma(idTurmas, False)


        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(ano).
                                             ExecuteDataSet.Tables(0)


        For Each idAlunoMonitorizaDescritor As KeyValuePair(Of Int32, String) In lIdsAlunosTurma

            ' Fetched again for every student. All entries share the same level, content, domain
            ' and subject values.
            Dim ListaDescritoresPorAlunoDisciplima As DtoDescritoresPorNivelDisciplina = New CadernetaService().GetDominioConteudoNivelDisciplinaByIdDescritor(idDescritor)
            Dim filterCollumnPK As String = ""
            Dim filterValuePK As String = ""

            If ConfigsMonitorizacao.ObsPorDescritor Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                ' At descriptor granularity the filter value is the requested descriptor id
                ' itself, with no lookup.
                filterValuePK = idDescritor.ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                filterValuePK = New CadernetaService().GetDominioConteudoNivelDisciplinaByIdDescritor(idDescritor).IdConteudo.ToString()
            Else
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                filterValuePK = New CadernetaService().GetDominioConteudoNivelDisciplinaByIdDescritor(idDescritor).IdDominio.ToString()
            End If


            ' The row is matched on the granularity key, the year and the student key from the
            ' pair. ExecuteSingle yields Nothing when the student has no observation.
            Dim ObsDaMonitorizacao As DALENSINOBASICO.ObservacoesDescritoresMonitorizacao = DB.Select().From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).
            Where(filterCollumnPK).IsEqualTo(filterValuePK).
            And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
            And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAlunoMonitorizaDescritor.Key).
            ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()


            Dim txtObsGenerica As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String
            Dim idObsMontorizacao As Int32

            If ObsDaMonitorizacao Is Nothing Then
                txtObsGenerica = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObsGenerica = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If

            Dim txtObservacao As String

            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObsGenerica
            End If


            ' The domain text is passed in two argument positions, followed by the level, the
            ' descriptor text, the content text and the selected text.
            Dim ListaDescritoresPorAluno As DtoDescritoresPorAlunoDescritor = New DtoDescritoresPorAlunoDescritor(idDescritor, idAlunoMonitorizaDescritor.Key, ListaDescritoresPorAlunoDisciplima.IdDisciplinas, ListaDescritoresPorAlunoDisciplima.IdConteudo, ListaDescritoresPorAlunoDisciplima.IdDominio, idObsMontorizacao, txtObsGenerica, txtObsGenerica, ListaDescritoresPorAlunoDisciplima.IdNivel, txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)
            ' Queried per student, so a class of N students costs N monitoring queries plus one
            ' day query for each record found.
            ListaDescritoresPorAluno.ListaMonitorizacaoProDescritor = FetchDtoMonitorizacao(ListaDescritoresPorAluno.IdDescritor, idAlunoMonitorizaDescritor.Key, mes, ano)

            lsDescritoresPorDescritor.Add(ListaDescritoresPorAluno)


        Next

        Return lsDescritoresPorDescritor
    End Function


    ''' <summary>
    ''' Returns every descriptor of the given subjects, level and school year that has at least one
    ''' planning row with MesActivo different from 0. Each carries the student's observation at the
    ''' configured granularity and one monitoring record of that year. The records come from a
    ''' single yearly query keyed by descriptor, and their day lists are not loaded.
    ''' </summary>
    Public Shared Function FetchListOfDtoDescritoresPorNivelDisciplinaMensal(ByVal idNivel As Int32, ByVal idDisciplina As List(Of Int32), ByVal idAluno As Int32, anoLectivo As Int32) As List(Of DtoDescritoresPorNivelDisciplina)

        Dim ListaDescritores As List(Of DtoDescritoresPorNivelDisciplina) = New List(Of DtoDescritoresPorNivelDisciplina)()
        Dim util As GLOBAL_.UtilService = New GLOBAL_.UtilService()


        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, anoLectivo)


        ' IsNotEqualTo(0) accepts any non-zero MesActivo, while the other builders test for
        ' equality with 1.
        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsNotEqualTo(0).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(idDisciplina).
                                             And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                             ExecuteDataSet.Tables(0)

        ' Keyed by descriptor. When a descriptor has records for several months, the last one read
        ' wins; for example, records for months 9 and 10 read in that order leave month 10 in the
        ' map.
        Dim MapMonitorizacoesAluno As Dictionary(Of Int32, DtoMonitorizacao) = FetchDtoMonitorizacoesAlunoAno(idAluno, anoLectivo)


        For Each rDescritor As DataRow In rDescritores.Rows
            Dim filterCollumnPK As String = ""
            Dim filterValuePK As String = ""

            If ConfigsMonitorizacao.ObsPorDescritor Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0).ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0).ToString()
            Else
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0).ToString()
            End If

            Dim ObsDaMonitorizacao As DALENSINOBASICO.ObservacoesDescritoresMonitorizacao = DB.Select().
                From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).
                                                         IsEqualTo(idAluno).And(filterCollumnPK).
                                                         IsEqualTo(filterValuePK).
                And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            If ObsDaMonitorizacao Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If
            Dim txtObservacao As String

            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)
            ' A descriptor with no record that year gets an all-zero placeholder, so the DTO never
            ' holds Nothing.
            If MapMonitorizacoesAluno.ContainsKey(ListaDescritoresPorNivelDisciplina.IdDescritor) Then
                ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = MapMonitorizacoesAluno.Item(ListaDescritoresPorNivelDisciplina.IdDescritor)

            Else
                ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = New DtoMonitorizacao(0, 0, 0, 0, 0, "")
            End If

            ListaDescritores.Add(ListaDescritoresPorNivelDisciplina)
        Next

        Return ListaDescritores
    End Function

    ''' <summary>
    ''' Same as FetchListOfDtoDescritoresPorNivelDisciplinaMensal, but with no MesActivo condition.
    ''' Any descriptor with at least one planning row qualifies, active or not, because the inner
    ''' join to PlanificacaoMensal is still present.
    ''' </summary>
    Public Shared Function FetchListOfDtoDescritoresPorNivelDisciplinaMensalPre(ByVal idNivel As Int32, ByVal idDisciplina As List(Of Int32), ByVal idAluno As Int32, anoLectivo As Int32) As List(Of DtoDescritoresPorNivelDisciplina)

        Dim ListaDescritores As List(Of DtoDescritoresPorNivelDisciplina) = New List(Of DtoDescritoresPorNivelDisciplina)()
        Dim util As GLOBAL_.UtilService = New GLOBAL_.UtilService()


        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, anoLectivo)


        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(idDisciplina).
                                             And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                             ExecuteDataSet.Tables(0)

        Dim MapMonitorizacoesAluno As Dictionary(Of Int32, DtoMonitorizacao) = FetchDtoMonitorizacoesAlunoAno(idAluno, anoLectivo)


        For Each rDescritor As DataRow In rDescritores.Rows
            Dim filterCollumnPK As String = ""
            Dim filterValuePK As String = ""

            If ConfigsMonitorizacao.ObsPorDescritor Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0).ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0).ToString()
            Else
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0).ToString()
            End If

            Dim ObsDaMonitorizacao As DALENSINOBASICO.ObservacoesDescritoresMonitorizacao = DB.Select().
                From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).
                                                         IsEqualTo(idAluno).And(filterCollumnPK).
                                                         IsEqualTo(filterValuePK).
                And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            If ObsDaMonitorizacao Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If
            Dim txtObservacao As String

            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)
            If MapMonitorizacoesAluno.ContainsKey(ListaDescritoresPorNivelDisciplina.IdDescritor) Then
                ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = MapMonitorizacoesAluno.Item(ListaDescritoresPorNivelDisciplina.IdDescritor)

            Else
                ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = New DtoMonitorizacao(0, 0, 0, 0, 0, "")
            End If

            ListaDescritores.Add(ListaDescritoresPorNivelDisciplina)
        Next

        Return ListaDescritores
    End Function

    ''' <summary>
    ''' Returns one entry per actively enrolled student of a class for a single descriptor. Each
    ''' entry holds the descriptor's domain, content and subject, the student's observation at the
    ''' configured granularity, and one monitoring record of that descriptor. The records are
    ''' fetched in a single query keyed by student and span all years and months. When no row
    ''' describes the descriptor, an empty list is returned.
    ''' </summary>
    Public Shared Function FetchListOfDtoDescritoresPorNivelDisciplinaMensalPreAluno(ByVal idNivel As Int32, idTurma As Int32, idDescritor As Int32, anoLectivo As Int32) As List(Of DtoDescritoresPorNivelDisciplina)

        Dim ListaDescritores As List(Of DtoDescritoresPorNivelDisciplina) = New List(Of DtoDescritoresPorNivelDisciplina)()
        Dim util As GLOBAL_.UtilService = New GLOBAL_.UtilService()

        Dim turma As New DALENSINOBASICO.Turma(idTurma)

        ' Student ids come from enrolments of the class whose Fk_SituacaoDaMatricula equals 1.
        ' DataTables.Distinct removes repeats, so a student enrolled twice yields one entry.
        Dim listaAlunos = DataTables.Distinct(DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Aluno).
        From(DALENSINOBASICO.Matricula.Schema).
        Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).
        And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1).ExecuteDataSet.Tables(0), DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, anoLectivo)


        ' The query filters only on the descriptor id, so the observation configuration comes from
        ' the idNivel argument, while the domain, content and subject come from this row. The
        ' inner join to PlanificacaoMensal drops descriptors without any planning row.
        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.Descritore.Columns.Pk_Descritor).IsEqualTo(idDescritor).ExecuteDataSet.Tables(0)

        ' For level 22 the query runs again without the PlanificacaoMensal join, so a descriptor
        ' without a planning row still yields a row at that level.
        If (idNivel = 22) Then
            rDescritores = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             Where(DALENSINOBASICO.Descritore.Columns.Pk_Descritor).IsEqualTo(idDescritor).ExecuteDataSet.Tables(0)

        End If

        ' Returning here, before the monitoring query, means no further queries run when the
        ' descriptor cannot be found.
        If (rDescritores.Rows.Count = 0) Then
            Return ListaDescritores
        End If
        ' Only the first row is used. DISTINCT leaves one row per domain, content, subject and
        ' text combination, and a descriptor id belongs to one content under the joins used here.
        Dim rDescritor As DataRow = rDescritores(0)

        ' Keyed by student. A student with records in several months or years keeps only the last
        ' one read, and no day lists are attached.
        Dim MapMonitorizacoesAluno As Dictionary(Of Int32, DtoMonitorizacao) = FetchDtoMonitorizacoesAlunoDescritorAnoMensal(listaAlunos.ToArray(), idDescritor)

        For Each idAluno As Int32 In listaAlunos

            Dim filterCollumnPK As String = ""
            Dim filterValuePK As String = ""

            If ConfigsMonitorizacao.ObsPorDescritor Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0).ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0).ToString()
            Else
                filterCollumnPK = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                filterValuePK = rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0).ToString()
            End If

            Dim ObsDaMonitorizacao As DALENSINOBASICO.ObservacoesDescritoresMonitorizacao = DB.Select().
                From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).
                                                         IsEqualTo(idAluno).And(filterCollumnPK).
                                                         IsEqualTo(filterValuePK).
                And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            If ObsDaMonitorizacao Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If
            Dim txtObservacao As String

            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)
            ' A student without any record gets an all-zero placeholder rather than Nothing.
            If MapMonitorizacoesAluno.ContainsKey(idAluno) Then
                ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = MapMonitorizacoesAluno.Item(idAluno)

            Else
                ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = New DtoMonitorizacao(0, 0, 0, 0, 0, "")
            End If

            ' IDAluno is set after construction because the constructor has no student argument;
            ' callers use it to tell the per-student entries apart.
            ListaDescritoresPorNivelDisciplina.IDAluno = idAluno
            ListaDescritores.Add(ListaDescritoresPorNivelDisciplina)
        Next

        Return ListaDescritores


    End Function

    ''' <summary>
    ''' Returns the first monitoring record of a student and descriptor in a year, in any month,
    ''' without loading its days. When none exists, it returns an all-zero placeholder.
    ''' </summary>
    Private Shared Function FetchDtoMonitorizacoesAno(ByVal idDescritor As Int32, ByVal idAluno As Int32, ByVal ano As Int32) As DtoMonitorizacao
        Dim l As New List(Of DtoMonitorizacao)
        Dim mCol As DALENSINOBASICO.MonitorizacaoCollection = DB.Select().From(DALENSINOBASICO.Monitorizacao.Schema).Where(DALENSINOBASICO.Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Descritor).IsEqualTo(idDescritor).And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCollection)()
        For Each m As DALENSINOBASICO.Monitorizacao In mCol
            Dim dto As New DtoMonitorizacao(m.Pk_Monitorizacao, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Observacaoes)
            l.Add(dto)
        Next
        If (l.Count <> 0) Then
            Return l(0)
        End If
        Return New DtoMonitorizacao(0, 0, 0, 0, 0, "")
    End Function

    ''' <summary>
    ''' Loads all of a student's monitoring records for a year in one query, keyed by descriptor.
    ''' Later rows overwrite earlier ones for the same descriptor, and no day lists are loaded.
    ''' </summary>
    Private Shared Function FetchDtoMonitorizacoesAlunoAno(ByVal idAluno As Int32, ByVal ano As Int32) As Dictionary(Of Int32, DtoMonitorizacao)
        Dim map As New Dictionary(Of Int32, DtoMonitorizacao)
        Dim mCol As DALENSINOBASICO.MonitorizacaoCollection = DB.Select().From(DALENSINOBASICO.Monitorizacao.Schema).Where(DALENSINOBASICO.Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCollection)()
        For Each m As DALENSINOBASICO.Monitorizacao In mCol
            Dim dto As New DtoMonitorizacao(m.Pk_Monitorizacao, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Observacaoes)
            map.Item(m.Fk_Descritor) = dto
        Next
        Return map
    End Function

    ''' <summary>
    ''' Loads the monitoring records of one descriptor for a set of students in one IN query, keyed
    ''' by student, with no year or month condition. Later rows overwrite earlier ones for the same
    ''' student, and no day lists are loaded.
    ''' </summary>
    Private Shared Function FetchDtoMonitorizacoesAlunoDescritorAnoMensal(ByVal idAlunos As Int32(), ByVal idDescritor As Int32) As Dictionary(Of Int32, DtoMonitorizacao)
        Dim map As New Dictionary(Of Int32, DtoMonitorizacao)
        Dim mCol As DALENSINOBASICO.MonitorizacaoCollection = DB.Select().From(DALENSINOBASICO.Monitorizacao.Schema).
            Where(DALENSINOBASICO.Monitorizacao.Columns.Fk_Descritor).IsEqualTo(idDescritor).
            And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno).In(idAlunos).ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCollection)()
        For Each m As DALENSINOBASICO.Monitorizacao In mCol
            Dim dto As New DtoMonitorizacao(m.Pk_Monitorizacao, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Observacaoes)
            map.Item(m.Fk_Aluno) = dto
        Next
        Return map
    End Function

    ''' <summary>
    ''' Like DaListaDeDescritoresParaMonitorizacaoPre, but the plan must be active in the requested
    ''' month, and the monitoring for that month is fetched in batch through
    ''' FetchDtoMonitorizacoesAnoNew instead of per descriptor. The year name is fixed to Fk_AnoNome
    ''' = 1.
    ''' </summary>
    Public Shared Function DaListaDeDescritoresParaMonitorizacaoPreNew(idNivel As Int32, idDisciplina As List(Of Int32), idAluno As Int32, mes As Int32, ano As Int32, idAno As Int32) As List(Of DALDTOs.DtoDescritoresPorNivelDisciplina)

        Dim lsDescritores As New List(Of DtoDescritoresPorNivelDisciplina)

        Dim util As New GLOBAL_.UtilService

        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, ano)


        Dim qAllDescritores As String = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.PlanificacaoMensal.Columns.Mes).IsEqualTo(mes).And(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(True).
                                             And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(ano).
                                             And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(idDisciplina).BuildSqlStatement


        ' MesActivo is tested twice, against 1 and against True, and both conditions must hold;
        ' the month condition is on PlanificacaoMensal.Mes.
        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Dominio.Columns.Fk_Disciplina,
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             Where(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.PlanificacaoMensal.Columns.Mes).IsEqualTo(mes).And(DALENSINOBASICO.PlanificacaoMensal.Columns.MesActivo).IsEqualTo(True).
                                             And(DALENSINOBASICO.Dominio.Columns.AnoLectivo).IsEqualTo(ano).
                                             And(DALENSINOBASICO.AnosDescritore.Columns.Fk_AnoNome).IsEqualTo(1).
                                             And(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina).In(idDisciplina).ExecuteDataSet.Tables(0)

        'Fetch Avaliacoes para todos os descritores
        Dim lDescritores As List(Of Int32) = DataTables.Distinct(Of Int32)(rDescritores, DALENSINOBASICO.Descritore.Columns.Pk_Descritor).ToList()
        ' Every descriptor id in lDescritores gets an entry here, either a record with its days or
        ' a placeholder, which keeps the indexer used in this loop from throwing.
        Dim MapMonitorizacoesAluno As Dictionary(Of Int32, DtoMonitorizacao) = FetchDtoMonitorizacoesAnoNew(lDescritores, idAluno, ano, mes)

        For Each rDescritor As DataRow In rDescritores.Rows

            Dim idTypeColumn As String = ""
            Dim idValue As String = ""

            If ConfigsMonitorizacao.ObsPorDescritor Then
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
                idValue = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0).ToString()
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
                idValue = rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0).ToString()
            Else
                idTypeColumn = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
                idValue = rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0).ToString()
            End If


            Dim ObsDaMonitorizacao As DALENSINOBASICO.ObservacoesDescritoresMonitorizacao = DB.Select().From(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Schema).
                Where(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(idTypeColumn).IsEqualTo(idValue).
                And(DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                ExecuteSingle(Of DALENSINOBASICO.ObservacoesDescritoresMonitorizacao)()

            Dim idObsMontorizacao As Int32
            Dim txtObservacaoByDominio As String
            Dim txtObservacaoByDescritor As String
            Dim txtObservacaoByConteudo As String

            If ObsDaMonitorizacao Is Nothing Then
                txtObservacaoByDominio = ""
                txtObservacaoByDescritor = ""
                txtObservacaoByConteudo = ""
                idObsMontorizacao = 0
            Else
                idObsMontorizacao = util.TryGetValue(Of Integer)(ObsDaMonitorizacao.Pk_ObservacoesDescritoresMonitorizacao, 0)
                txtObservacaoByDominio = util.TryGetValue(Of String)(ObsDaMonitorizacao.Texto, "")
                txtObservacaoByDescritor = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoDescritor, "")
                txtObservacaoByConteudo = util.TryGetValue(Of String)(ObsDaMonitorizacao.TextoConteudo, "")
            End If
            Dim txtObservacao As String

            If ConfigsMonitorizacao.ObsPorDescritor Then
                txtObservacao = txtObservacaoByDescritor
            ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
                txtObservacao = txtObservacaoByConteudo
            Else
                txtObservacao = txtObservacaoByDominio
            End If

            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplina(rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0), idNivel, rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Fk_Disciplina, 0), rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, txtObservacaoByDominio, rDescritor.Try("Descritor"), txtObservacaoByDescritor, txtObservacaoByConteudo, txtObservacao)

            ' The direct indexer is used because FetchDtoMonitorizacoesAnoNew fills every id taken
            ' from this table.
            ListaDescritoresPorNivelDisciplina.ListaMonitorizacaoProDescritor = MapMonitorizacoesAluno(ListaDescritoresPorNivelDisciplina.IdDescritor)

            lsDescritores.Add(ListaDescritoresPorNivelDisciplina)

        Next

        Return lsDescritores

    End Function


    ''' <summary>
    ''' Returns a map from descriptor id to the student's monitoring record for one month and year,
    ''' with day lists attached. It runs two queries: one for the records and one IN query for all
    ''' their days. Every id in lIdDescritor ends up as a key; those without a record get a
    ''' placeholder with id 0 that keeps the month, student, descriptor and year.
    ''' </summary>
    Private Shared Function FetchDtoMonitorizacoesAnoNew(ByVal lIdDescritor As List(Of Int32), ByVal idAluno As Int32, ByVal ano As Int32, ByVal mes As Int32) As Dictionary(Of Int32, DtoMonitorizacao)
        Dim DesMapDtoMonitorizacao As New Dictionary(Of Int32, DtoMonitorizacao)
        Dim lMesesComAvaliacoes As List(Of Int32) = {8, 9, 10, 11, 12}.ToList()

        ' One query covers all descriptors through IN, which replaces one query per descriptor.
        Dim mCol As DALENSINOBASICO.MonitorizacaoCollection = DB.Select().From(DALENSINOBASICO.Monitorizacao.Schema).
            Where(DALENSINOBASICO.Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
            And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Descritor).In(lIdDescritor).
            And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
            And(DALENSINOBASICO.Monitorizacao.Columns.Mes).IsEqualTo(mes).
            ExecuteAsCollection(Of DALENSINOBASICO.MonitorizacaoCollection)()

        'Fetch Avaliacoes para as moitorizacoes
        Dim lIds As List(Of Int32) = Lists.Distinct(Of DALENSINOBASICO.Monitorizacao, Int32)(mCol, DALENSINOBASICO.Monitorizacao.Columns.Pk_Monitorizacao).ToList
        ' The day rows are grouped by monitoring id. Records without days have no key in this map.
        Dim mapDtoDias As Dictionary(Of Int32, List(Of DtoMonitorizacaoDias)) = FetchLisOfDtoMonitorizacaodiasNew(lIds)

        For Each m As DALENSINOBASICO.Monitorizacao In mCol
            Dim dto As New DtoMonitorizacao(m.Pk_Monitorizacao, m.Mes, m.Fk_Aluno, m.Fk_Descritor, m.AnoLectivo, m.Observacaoes)

            ' A record without day rows gets a new empty list, so DiasMonitorizacao is never
            ' Nothing for a real record.
            dto.DiasMonitorizacao = If(mapDtoDias.ContainsKey(m.Pk_Monitorizacao), mapDtoDias(m.Pk_Monitorizacao), New List(Of DtoMonitorizacaoDias)())

            ' The indexer setter means that, if two records exist for the same descriptor and
            ' month, the last one read wins instead of throwing.
            DesMapDtoMonitorizacao.Item(m.Fk_Descritor) = dto
        Next

        ' Back-fills the missing descriptors so callers can index the map by any requested id
        ' without ContainsKey.
        For Each idDescritor In lIdDescritor
            If Not DesMapDtoMonitorizacao.ContainsKey(idDescritor) Then
                DesMapDtoMonitorizacao(idDescritor) = New DtoMonitorizacao(0, mes, idAluno, idDescritor, ano, "")
            End If
        Next

        Return DesMapDtoMonitorizacao
    End Function


    ''' <summary>
    ''' Lists the descriptors of one creche domain that the student has assessed at least once. Each
    ''' appears once with the text of its assessment, the date of its assessment, and the
    ''' observation at the configured granularity. Observations come from a single batched lookup
    ''' over all key ids, without a year condition. The result is sorted by assessment date.
    ''' </summary>
    Public Function FetchListOfDtoDescritoresPorNivelDisciplinaMensalCreche(ByVal idNivel As Int32, ByVal idAluno As Int32, ByVal ano As Int32, ByVal idDominioIdade As Int32) As List(Of DtoDescritoresPorNivelDisciplinaCreche)

        Dim ListaDescritores As New List(Of DtoDescritoresPorNivelDisciplinaCreche)

        Dim util As New GLOBAL_.UtilService

        'Traz as configurações das observacoes para esta escola
        Dim ConfigsMonitorizacao As DtoConfiguracoesMonitorizacao = GetConfigObsByIdNivelDeEnsinoAndYear(idNivel, ano)


        ' The inner joins down to the daily creche rows and their assessments keep only
        ' descriptors with at least one assessment day for this student. Because Avaliacao and
        ' Data are part of the DISTINCT, a descriptor assessed on several days yields several
        ' rows.
        Dim rDescritores As DataTable = DB.Select({" DISTINCT " & DALENSINOBASICO.Dominio.Columns.Pk_Dominio,
                                             DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo,
                                             DALENSINOBASICO.Descritore.Columns.Pk_Descritor,
                                             DALENSINOBASICO.Avaliaco.TextoColumn.QualifiedName & " AS Avaliacao ",
                                             DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName & " AS Descritor ",
                                             DALENSINOBASICO.MonitorizacaoCrecheDium.DataColumn.QualifiedName & "  AS Data "
                                             }).From(DALENSINOBASICO.Dominio.Schema).
                                             InnerJoin(DALENSINOBASICO.Conteudo.Fk_DominioColumn, DALENSINOBASICO.Dominio.Pk_DominioColumn).
                                             InnerJoin(DALENSINOBASICO.Descritore.Fk_ConteudoColumn, DALENSINOBASICO.Conteudo.Pk_ConteudoColumn).
                                             InnerJoin(DALENSINOBASICO.AnosDescritore.Fk_DescritivoColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.PlanificacaoMensal.Fk_AnoDescritivoColumn, DALENSINOBASICO.AnosDescritore.Pk_AnosDescritorColumn).
                                             InnerJoin(DALENSINOBASICO.MonitorizacaoCreche.Fk_DescritorColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                             InnerJoin(DALENSINOBASICO.MonitorizacaoCrecheDium.Fk_MonitorizacaoCrecheColumn, DALENSINOBASICO.MonitorizacaoCreche.Pk_MonitorizacaoCrecheColumn).
                                             InnerJoin(DALENSINOBASICO.ItemsAvaliacao.Pk_ItemAvaliacaoColumn, DALENSINOBASICO.MonitorizacaoCrecheDium.Fk_AvaliacaoColumn).
                                             InnerJoin(DALENSINOBASICO.Avaliaco.Pk_AvaliacaoColumn, DALENSINOBASICO.ItemsAvaliacao.Fk_AvaliacaoColumn).
                                             Where(DALENSINOBASICO.Dominio.Columns.Fk_NivelDeEnsino).IsEqualTo(idNivel).
                                             And(DALENSINOBASICO.Dominio.Columns.Pk_Dominio).IsEqualTo(idDominioIdade).
                                             And(DALENSINOBASICO.MonitorizacaoCreche.Columns.Fk_Aluno).IsEqualTo(idAluno).
                                             ExecuteDataSet.Tables(0)

        ' Never assigned in this method, so VB's default of 0 goes into every DTO.
        Dim idObsMontorizacao As Int32
        Dim filterCollumnPK As String = ""
        Dim filterCollumnObs As String = ""
        Dim filterCollumnText As String = ""

        ' Three names are picked together: the key column to read from each descriptor row
        ' (filterCollumnPK), the matching key column in the observations table (filterCollumnObs),
        ' and the text column to return (filterCollumnText). The precedence is descriptor, then
        ' content, then domain.
        If ConfigsMonitorizacao.ObsPorDescritor Then
            filterCollumnObs = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Descritor
            filterCollumnPK = DALENSINOBASICO.Descritore.Columns.Pk_Descritor

            filterCollumnText = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.TextoDescritor
        ElseIf ConfigsMonitorizacao.ObsPorConteudo Then
            filterCollumnObs = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Conteudo
            filterCollumnPK = DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo

            filterCollumnText = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.TextoConteudo
        Else
            filterCollumnObs = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Fk_Dominio
            filterCollumnPK = DALENSINOBASICO.Dominio.Columns.Pk_Dominio

            filterCollumnText = DALENSINOBASICO.ObservacoesDescritoresMonitorizacao.Columns.Texto
        End If

        ' Calcular as observacoes para cada tuplo do descritor
        Dim lids As List(Of Int32) = DataTables.Distinct(rDescritores, filterCollumnPK).ToList()
        ' One query loads the observations for all keys at once. Because DaObservacoesAlunoCreche
        ' has no year condition, the text may come from any school year.
        Dim mapdescritorObs As Dictionary(Of Int32, String) = DaObservacoesAlunoCreche(idAluno, lids, filterCollumnObs, filterCollumnText)

        ' Adicionando os descritores a lista
        Dim ldescritosJaInseridosIDS As New List(Of Int32)
        For Each rDescritor As DataRow In rDescritores.Rows

            Dim idCurrentDescritor As Int32 = rDescritor.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0)

            ' Keeps only the first row of each descriptor, in query order, so its assessment text
            ' and date are the ones shown; later days of the same descriptor are skipped.
            If ldescritosJaInseridosIDS.Contains(idCurrentDescritor) Then
                Continue For
            End If

            Dim sDesc As String = ""

            Dim sDescricaoByDescr As String = ""
            Dim sDescricaoByCont As String = ""

            Dim sDesc_ As String
            ' Descriptors whose key has no observation get "" as the selected text.
            sDesc_ = If(mapdescritorObs.ContainsKey(rDescritor.Try(filterCollumnPK, 0)), mapdescritorObs(rDescritor.Try(filterCollumnPK, 0)), "")

            ' Data is stored as text in the form day-month-year; for example, "25-03-2021" splits
            ' into {"25", "03", "2021"}.
            Dim dataString As String = rDescritor("Data")
            Dim aDate As String() = dataString.Split("-")

            ' The parts are passed as year, month and day, using implicit String-to-Integer
            ' conversion. "25-03-2021" becomes 25 March 2021 and is then formatted with
            ' ToShortDateString under the current culture. A value with fewer than three parts
            ' throws IndexOutOfRangeException.
            Dim Data As String = New DateTime(aDate(2), aDate(1), aDate(0)).ToShortDateString()

            ' sDesc, sDescricaoByDescr and sDescricaoByCont are always empty here, so only sDesc_
            ' carries observation text, in the position of the selected text.
            Dim ListaDescritoresPorNivelDisciplina As New DtoDescritoresPorNivelDisciplinaCreche(idCurrentDescritor, rDescritor.Try(DALENSINOBASICO.Conteudo.Columns.Pk_Conteudo, 0), rDescritor.Try(DALENSINOBASICO.Dominio.Columns.Pk_Dominio, 0), idObsMontorizacao, sDesc, rDescritor.Try("Descritor"), sDescricaoByDescr, sDescricaoByCont, sDesc_, rDescritor.Try("Avaliacao"), Data)

            ListaDescritores.Add(ListaDescritoresPorNivelDisciplina)
            ldescritosJaInseridosIDS.Add(idCurrentDescritor)
        Next


        ' LINQ OrderBy is stable, so entries with equal DataAvaliacao keep their order from the
        ' query.
        Return ListaDescritores.OrderBy(Function(x) x.DataAvaliacao).ToList

    End Function
    ''' <summary>
    ''' Collects the descriptors of one subject and school year that the student was assessed on
    ''' between two dates, counting only items flagged MostrarNaPauta = 1. Each descriptor maps to
    ''' its text, its domain text and its distinct assessment ids with their codes. The date bounds,
    ''' subject and year are passed as parameters, while the student id is written into the SQL
    ''' text.
    ''' </summary>
    Public Function GetDescritoresAvaliados(idAluno As Int32, idDisciplina As Int32, dataInicio As DateTime, dataFim As DateTime, anoLectivo As Int32) As Dictionary(Of Int32, DtoDescritorComAvaliacao)
        Dim descritoresAvaliados As New Dictionary(Of Int32, DtoDescritorComAvaliacao)
        ' The joins run descriptor → monitoring → day → item → assessment → content → domain, all
        ' inner, so only assessed days appear. The WHERE clause is appended as text below.
        Dim sql As String = DB.Select(DALENSINOBASICO.Avaliaco.Columns.Pk_Avaliacao, DALENSINOBASICO.Avaliaco.SiglaColumn.QualifiedName, DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName, DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName, DALENSINOBASICO.Descritore.Columns.Pk_Descritor).From(DALENSINOBASICO.Descritore.Schema).
                                   InnerJoin(DALENSINOBASICO.Monitorizacao.Fk_DescritorColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                   InnerJoin(DALENSINOBASICO.MonitorizacaoDium.Fk_MonitorizacaoColumn, DALENSINOBASICO.Monitorizacao.Pk_MonitorizacaoColumn).
                                   InnerJoin(DALENSINOBASICO.ItemsAvaliacao.Pk_ItemAvaliacaoColumn, DALENSINOBASICO.MonitorizacaoDium.Fk_AvaliacaoColumn).
                                   InnerJoin(DALENSINOBASICO.Avaliaco.Pk_AvaliacaoColumn, DALENSINOBASICO.ItemsAvaliacao.Fk_AvaliacaoColumn).
                                   InnerJoin(DALENSINOBASICO.Conteudo.Pk_ConteudoColumn, DALENSINOBASICO.Descritore.Fk_ConteudoColumn).
                                   InnerJoin(DALENSINOBASICO.Dominio.Pk_DominioColumn, DALENSINOBASICO.Conteudo.Fk_DominioColumn).BuildSqlStatement()

        ' CONVERT with style 105 reads dd-mm-yyyy, so the stored day dates are converted to
        ' DATETIME before the BETWEEN, whose bounds are inclusive. The student id is concatenated
        ' as an Int32; the rest are @ placeholders.
        sql = sql & " WHERE " & DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno & " = " & idAluno & " AND (CONVERT(DATETIME," & DALENSINOBASICO.MonitorizacaoDium.Columns.Data & ", 105) " & " BETWEEN CONVERT(DATETIME, @dataInicio, 105)    " & " AND CONVERT(DATETIME, @dataFim, 105)) AND " & DALENSINOBASICO.ItemsAvaliacao.Columns.MostrarNaPauta & " = 1 " & " AND " & DALENSINOBASICO.Dominio.Columns.Fk_Disciplina & " " & " = " & " @idDisciplina " & " AND " & DALENSINOBASICO.Dominio.AnoLectivoColumn.QualifiedName & " " & " = " & " @anoLectivo "

        ' Runs the finished SQL against the Basico connection, binding the named parameters to
        ' their @ placeholders.
        Dim rData As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql,
                      MilaLia.Core.SQL.Parameter(Of Int32)("idAluno", idAluno),
                      MilaLia.Core.SQL.Parameter(Of DateTime)("dataInicio", dataInicio),
                      MilaLia.Core.SQL.Parameter(Of DateTime)("dataFim", dataFim),
                      MilaLia.Core.SQL.Parameter(Of Int32)("idDisciplina", idDisciplina),
                      MilaLia.Core.SQL.Parameter(Of Int32)("anoLectivo", anoLectivo))

        For Each rdatarow As DataRow In rData.Rows

            Dim idDe As Int32 = rdatarow.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0)
            Dim idAv As Int32 = rdatarow.Try(DALENSINOBASICO.Avaliaco.Columns.Pk_Avaliacao, 0)
            Dim strAv As String = rdatarow.Try(DALENSINOBASICO.Avaliaco.Columns.Sigla)
            Dim strDe As String = rdatarow.Try(DALENSINOBASICO.Descritore.Columns.Descricao)
            Dim strDo As String = rdatarow.Try(DALENSINOBASICO.Dominio.Columns.Descricao)

            ' Repeated rows for the same descriptor only add new assessment ids. For example, rows
            ' (5, 2, "B"), (5, 2, "B") and (5, 3, "C") give descriptor 5 the entries {2: "B", 3:
            ' "C"}.
            If descritoresAvaliados.ContainsKey(idDe) Then
                Dim descritorComAvaliacao As DtoDescritorComAvaliacao = descritoresAvaliados(idDe)
                If Not descritorComAvaliacao.Avaliacao.ContainsKey(idAv) Then
                    descritorComAvaliacao.Avaliacao.Add(idAv, strAv)
                End If
            Else
                Dim hashAvalicaoSigla As New Dictionary(Of Int32, String)
                hashAvalicaoSigla.Add(idAv, strAv)
                ' The descriptor and domain texts come from the first row seen for that
                ' descriptor.
                descritoresAvaliados.Add(idDe, New DtoDescritorComAvaliacao(strDe, strDo, hashAvalicaoSigla))
            End If


        Next

        Return descritoresAvaliados
    End Function
    ''' <summary>
    ''' Same result shape as GetDescritoresAvaliados, with a switch. When imprimeSoComAvaliacao is
    ''' True, only items with MostrarNaPauta = 1 count. When it is False, the item join becomes a
    ''' left outer join, and the filter also accepts a null MostrarNaPauta.
    ''' </summary>
    Public Function GetDescritores(idAluno As Int32, idDisciplina As Int32, dataInicio As DateTime, dataFim As DateTime, anoLectivo As Int32, imprimeSoComAvaliacao As Boolean) As Dictionary(Of Int32, DtoDescritorComAvaliacao)
        Dim descritoresAvaliados As New Dictionary(Of Int32, DtoDescritorComAvaliacao)
        Dim sql As String


        ' The two branches differ in the join type of ItemsAvaliacao, in the MostrarNaPauta
        ' condition, and in how values reach the SQL.
        If imprimeSoComAvaliacao Then
            sql = DB.Select(DALENSINOBASICO.Avaliaco.Columns.Pk_Avaliacao, DALENSINOBASICO.Avaliaco.SiglaColumn.QualifiedName, DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName, DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName, DALENSINOBASICO.Descritore.Columns.Pk_Descritor).From(DALENSINOBASICO.Descritore.Schema).
                                   InnerJoin(DALENSINOBASICO.Monitorizacao.Fk_DescritorColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                   InnerJoin(DALENSINOBASICO.MonitorizacaoDium.Fk_MonitorizacaoColumn, DALENSINOBASICO.Monitorizacao.Pk_MonitorizacaoColumn).
                                   InnerJoin(DALENSINOBASICO.ItemsAvaliacao.Pk_ItemAvaliacaoColumn, DALENSINOBASICO.MonitorizacaoDium.Fk_AvaliacaoColumn).
                                   InnerJoin(DALENSINOBASICO.Avaliaco.Pk_AvaliacaoColumn, DALENSINOBASICO.ItemsAvaliacao.Fk_AvaliacaoColumn).
                                   InnerJoin(DALENSINOBASICO.Conteudo.Pk_ConteudoColumn, DALENSINOBASICO.Descritore.Fk_ConteudoColumn).
                                   InnerJoin(DALENSINOBASICO.Dominio.Pk_DominioColumn, DALENSINOBASICO.Conteudo.Fk_DominioColumn).BuildSqlStatement()

            ' Here every value is written straight into the SQL text, and the dates go in through
            ' VB's Date-to-String conversion before CONVERT style 105 reads them as dd-mm-yyyy.
            sql = sql & " WHERE " & DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno & " = " & idAluno & " AND (CONVERT(DATETIME," & DALENSINOBASICO.MonitorizacaoDium.Columns.Data & ", 105) " & " BETWEEN CONVERT(DATETIME, '" & dataInicio & "', 105)    " & " AND CONVERT(DATETIME, '" & dataFim & "', 105)) AND " & DALENSINOBASICO.ItemsAvaliacao.Columns.MostrarNaPauta & " = 1 " & " AND " & DALENSINOBASICO.Dominio.Columns.Fk_Disciplina & " " & " =  " & idDisciplina & " AND " & DALENSINOBASICO.Dominio.AnoLectivoColumn.QualifiedName & " " & " =  " & anoLectivo
        Else
            ' The left outer join keeps day rows whose item id has no ItemsAvaliacao match up to
            ' that point. The inner join to Avaliaco that follows still requires an assessment
            ' row.
            sql = DB.Select(DALENSINOBASICO.Avaliaco.Columns.Pk_Avaliacao, DALENSINOBASICO.Avaliaco.SiglaColumn.QualifiedName, DALENSINOBASICO.Descritore.DescricaoColumn.QualifiedName, DALENSINOBASICO.Dominio.DescricaoColumn.QualifiedName, DALENSINOBASICO.Descritore.Columns.Pk_Descritor).From(DALENSINOBASICO.Descritore.Schema).
                                   InnerJoin(DALENSINOBASICO.Monitorizacao.Fk_DescritorColumn, DALENSINOBASICO.Descritore.Pk_DescritorColumn).
                                   InnerJoin(DALENSINOBASICO.MonitorizacaoDium.Fk_MonitorizacaoColumn, DALENSINOBASICO.Monitorizacao.Pk_MonitorizacaoColumn).
                                   LeftOuterJoin(DALENSINOBASICO.ItemsAvaliacao.Pk_ItemAvaliacaoColumn, DALENSINOBASICO.MonitorizacaoDium.Fk_AvaliacaoColumn).
                                   InnerJoin(DALENSINOBASICO.Avaliaco.Pk_AvaliacaoColumn, DALENSINOBASICO.ItemsAvaliacao.Fk_AvaliacaoColumn).
                                   InnerJoin(DALENSINOBASICO.Conteudo.Pk_ConteudoColumn, DALENSINOBASICO.Descritore.Fk_ConteudoColumn).
                                   InnerJoin(DALENSINOBASICO.Dominio.Pk_DominioColumn, DALENSINOBASICO.Conteudo.Fk_DominioColumn).BuildSqlStatement()

            ' Values are bound through @ placeholders. Accepting IS NULL lets day rows whose item
            ' carries no MostrarNaPauta value pass the filter.
            sql = sql & " WHERE " & DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno & " = @idAluno " & " AND (CONVERT(DATETIME," & DALENSINOBASICO.MonitorizacaoDium.Columns.Data & ", 105) " & " BETWEEN CONVERT(DATETIME, @dataInicio, 105)    " & " AND CONVERT(DATETIME, @dataFim, 105)) AND ( " & DALENSINOBASICO.ItemsAvaliacao.Columns.MostrarNaPauta & " = 1 " & " OR " & DALENSINOBASICO.ItemsAvaliacao.Columns.MostrarNaPauta & " IS NULL ) AND " & DALENSINOBASICO.Dominio.Columns.Fk_Disciplina & " " & " = " & " @idDisciplina " & " AND " & DALENSINOBASICO.Dominio.AnoLectivoColumn.QualifiedName & " " & " = " & " @anoLectivo "

        End If

        ' The same five parameters are supplied for both branches; the database resolves only the
        ' placeholders that the chosen SQL text contains.
        Dim rData As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sql,
                      MilaLia.Core.SQL.Parameter(Of Int32)("idAluno", idAluno),
                      MilaLia.Core.SQL.Parameter(Of DateTime)("dataInicio", dataInicio),
                      MilaLia.Core.SQL.Parameter(Of DateTime)("dataFim", dataFim),
                      MilaLia.Core.SQL.Parameter(Of Int32)("idDisciplina", idDisciplina),
                      MilaLia.Core.SQL.Parameter(Of Int32)("anoLectivo", anoLectivo))

        For Each rdatarow As DataRow In rData.Rows

            Dim idDe As Int32 = rdatarow.Try(DALENSINOBASICO.Descritore.Columns.Pk_Descritor, 0)
            Dim idAv As Int32 = rdatarow.Try(DALENSINOBASICO.Avaliaco.Columns.Pk_Avaliacao, 0)
            Dim strAv As String = rdatarow.Try(DALENSINOBASICO.Avaliaco.Columns.Sigla)
            Dim strDe As String = rdatarow.Try(DALENSINOBASICO.Descritore.Columns.Descricao)
            Dim strDo As String = rdatarow.Try(DALENSINOBASICO.Dominio.Columns.Descricao)

            ' Merges rows exactly as in GetDescritoresAvaliados: the first row sets the texts, and
            ' later rows add only assessment ids that have not been seen yet.
            If descritoresAvaliados.ContainsKey(idDe) Then
                Dim descritorComAvaliacao As DtoDescritorComAvaliacao = descritoresAvaliados(idDe)
                If Not descritorComAvaliacao.Avaliacao.ContainsKey(idAv) Then
                    descritorComAvaliacao.Avaliacao.Add(idAv, strAv)
                End If
            Else
                Dim hashAvalicaoSigla As New Dictionary(Of Int32, String)
                hashAvalicaoSigla.Add(idAv, strAv)
                descritoresAvaliados.Add(idDe, New DtoDescritorComAvaliacao(strDe, strDo, hashAvalicaoSigla))
            End If


        Next

        Return descritoresAvaliados
    End Function

    ''' <summary>
    ''' Get-or-create lookup for one student's monitoring of a descriptor in a given month and year.
    ''' When no record exists, it saves a new empty one through CadernetaBll.SaveMonitorizacao and
    ''' returns the saved DTO. Either way, the day list is loaded and is an empty list when there
    ''' are no days.
    ''' </summary>
    Public Shared Function FetchDtoMonitorizacoesAnoNewTeste(IDDescritor As Integer, idAluno As Int32, ano As Int32, mes As Int32) As DtoMonitorizacao

        Dim l As New Dictionary(Of Int32, DtoMonitorizacao)
        Dim lMesesComAvaliacoes As List(Of Int32) = {8, 9, 10, 11, 12}.ToList()

        Dim dto As DtoMonitorizacao

        Dim serviceCaderneta As New CadernetaBll

        ' ExecuteSingle returns Nothing when no record matches, which selects the create branch
        ' below.
        Dim rMonitorizaca As DALENSINOBASICO.Monitorizacao =
            DB.Select().From(DALENSINOBASICO.Monitorizacao.Schema).
                           Where(DALENSINOBASICO.Monitorizacao.Columns.AnoLectivo).IsEqualTo(ano).
                           And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Descritor).IsEqualTo(IDDescritor).
                           And(DALENSINOBASICO.Monitorizacao.Columns.Fk_Aluno).IsEqualTo(idAluno).
                           And(DALENSINOBASICO.Monitorizacao.Columns.Mes).IsEqualTo(mes).
                           ExecuteSingle(Of DALENSINOBASICO.Monitorizacao)

        If rMonitorizaca Is Nothing Then


            ' The new record starts with id 0, the requested keys and an empty observation. The
            ' returned DTO must carry the id assigned on save, because the day lookup below uses
            ' dto.IdMonitorizacao.
            dto = serviceCaderneta.SaveMonitorizacao(New DtoMonitorizacao(0, mes, idAluno, IDDescritor, ano, ""))

            Dim lIds As List(Of Int32) = {dto.IdMonitorizacao}.ToList()

            Dim mapDtoDias As Dictionary(Of Int32, List(Of DtoMonitorizacaoDias)) = FetchLisOfDtoMonitorizacaodiasNew(lIds)


            ' VB's And evaluates both sides. ContainsKey alone already decides the result, since a
            ' map that holds the key cannot have Count 0.
            dto.DiasMonitorizacao = If((mapDtoDias.ContainsKey(dto.IdMonitorizacao) And mapDtoDias.Count <> 0), mapDtoDias.Item(dto.IdMonitorizacao), New List(Of DtoMonitorizacaoDias)())

            Return dto

        Else

            ' Reuses the batch loader with a single id so that the grouping logic stays in one
            ' place.
            Dim lIds As List(Of Int32) = {rMonitorizaca.Pk_Monitorizacao}.ToList()

            Dim mapDtoDias As Dictionary(Of Int32, List(Of DtoMonitorizacaoDias)) = FetchLisOfDtoMonitorizacaodiasNew(lIds)

            dto = New DtoMonitorizacao(rMonitorizaca.Pk_Monitorizacao, rMonitorizaca.Mes, rMonitorizaca.Fk_Aluno, rMonitorizaca.Fk_Descritor, rMonitorizaca.AnoLectivo, rMonitorizaca.Observacaoes)
            ' A record without day rows gets an empty list rather than Nothing, as in the create
            ' branch.
            dto.DiasMonitorizacao = If((mapDtoDias.ContainsKey(rMonitorizaca.Pk_Monitorizacao) And mapDtoDias.Count <> 0), mapDtoDias.Item(rMonitorizaca.Pk_Monitorizacao), New List(Of DtoMonitorizacaoDias)())

            Return dto
        End If


    End Function

End Class


End Namespace
