' Builds the lists of grades a teacher can pick for a student in a given discipline, choosing
' among quantitative, qualitative, 0–20 and rule-specific sets by region, school year, year of
' schooling and student flags. A constructor (or Init) loads every grade of a teaching level once
' into _avaliacoes, and each GetScores call filters that list into a dictionary keyed by the value
' shown to the user. The entry-point overloads reach either the Açores path or the mainland path,
' depending on _acores, and both paths reset and may set ManyScoreTypes as a side effect.
' AddScoreIfNotExists and RemoveScoresIfCantUse edit the same in-memory list, and the two shared
' builders turn grade lists into DataTables for binding.
Imports TalroZo.ServiceModels
Imports Microsoft.VisualBasic.CompilerServices
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports System.Runtime.CompilerServices
Imports MilaLia.Core
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    Public Class AvaliacoesHelper
        ''' <summary>
        ''' Every grade row of the teaching level, as loaded from CurriculosService. All the Get*
        ''' filters read it, and the add/remove methods change it in place.
        ''' </summary>
        Private _avaliacoes As List(Of DTOAvaliacaoClassificacao)
        Private _basico As Boolean
        ''' <summary>
        ''' True after a GetScores call whose result mixes quantitative and qualitative grades, or
        ''' holds quantitative grades with fantasy notes. It is only meaningful right after that
        ''' call.
        ''' </summary>
        Private _manyScoreTypes As Boolean
        ''' <summary>
        ''' Chooses GetScores_Acores over GetScores_Continente. It stays False when the two-argument
        ''' constructor is used.
        ''' </summary>
        Private _acores As Boolean
        Private _anoLectivo As Integer
        Private _escolaPrivada As Boolean
        Private _pkTurma As Integer
        ''' <summary>
        ''' Compared with 632 when picking the fourth-year discipline list from 2018 on. It stays 0
        ''' unless Init ran.
        ''' </summary>
        Private _codigoInternoCursoOficial As Integer
        Private _pkNivelEnsino As Integer

        Public ReadOnly Property ManyScoreTypes As Boolean
            Get
                Return _manyScoreTypes
            End Get
        End Property

        Public ReadOnly Property PkTurma As Integer
            Get
                Return _pkTurma
            End Get
        End Property

        Public ReadOnly Property PkNivelEnsino As Integer
            Get
                Return _pkNivelEnsino
            End Get
        End Property

        ''' <summary>
        ''' Leaves every field at its default, so _avaliacoes is Nothing until Init is called.
        ''' </summary>
        Protected Sub New()
        End Sub

        Public Sub New(pkNivelEnsino As Integer, pkTurma As Integer, anoLetivo As Integer, idEscola As Integer, escolaPrivada As Boolean, acores As Boolean)
            Init(pkNivelEnsino, pkTurma, anoLetivo, idEscola, escolaPrivada, acores)
        End Sub

        ''' <summary>
        ''' Loads the grades with school id 1 and sets only the school year. _acores and _basico
        ''' stay False, so GetScores always takes the mainland rules, and no turma or course code is
        ''' recorded.
        ''' </summary>
        Public Sub New(pkNivelEnsino As Integer, anoLetivo As Integer)
            Dim service = New CurriculosService
            _avaliacoes = service.GetNotasAvaliacao(pkNivelEnsino, 1)
            _anoLectivo = anoLetivo
        End Sub

        ''' <summary>
        ''' Each call replaces all state, so the same instance can be re-pointed at another turma.
        ''' _basico comes from the teaching level's flags, and the course code is looked up through
        ''' the turma's course.
        ''' </summary>
        Public Sub Init(pkNivelEnsino As Integer, pkTurma As Integer, anoLetivo As Integer, idEscola As Integer, escolaPrivada As Boolean, acores As Boolean)
            Dim service = New CurriculosService
            Dim serviceCurriculos = New CurriculosServiceNovoLayout
            Dim serviceTurma = New TurmaServiceNovoLayout

            Dim niveisEnsino = serviceTurma.VerificaNivel(pkNivelEnsino)

            _avaliacoes = service.GetNotasAvaliacao(pkNivelEnsino, idEscola)
            _basico = niveisEnsino(NivelEnsino.Basico)
            _acores = acores
            _anoLectivo = anoLetivo
            _escolaPrivada = escolaPrivada
            _pkNivelEnsino = pkNivelEnsino
            _pkTurma = pkTurma
            _codigoInternoCursoOficial = serviceCurriculos.DaCursoOficialDoCurso(service.DaPKCursoPelaTurma(_pkTurma)).Codigo_Interno
        End Sub

        ''' <summary>
        ''' Looks up the student's enrolment flags and the evaluation type set for this student and
        ''' discipline, then delegates to the flag-based overload.
        ''' </summary>
        Public Function GetScores(pkMatricula As Integer, pkDisciplina As Integer, intercalares As Boolean) As Dictionary(Of String, Avaliacao)
            Dim matriculaService = New MatriculaService
            Dim servicoCurriculo = New CurriculosService


            Dim dadosAluno = matriculaService.Get_DadosMatricula(pkMatricula)

            Dim tipoAvaliacaoDaDisciplinaParaAluno = servicoCurriculo.Get_PKTipoAvaliacaoDisciplinaDoAluno(pkMatricula, pkDisciplina)

            Return GetScores(dadosAluno.NEE, dadosAluno.PIEF, dadosAluno.CurriculoAlternativo, dadosAluno.CEI, tipoAvaliacaoDaDisciplinaParaAluno, dadosAluno.FK_Ano, intercalares, pkDisciplina)
        End Function

        ''' <summary>
        ''' Uses the evaluation type the caller passes instead of the student's own, and always
        ''' treats the request as not intercalar.
        ''' </summary>
        Public Function GetScores(pkMatricula As Integer, pkTipoAvaliacao As Integer, pkDisciplina As Integer) As Dictionary(Of String, Avaliacao)
            Dim matriculaService = New MatriculaService

            Dim dadosAluno = matriculaService.Get_DadosMatricula(pkMatricula)

            Return GetScores(dadosAluno.NEE, dadosAluno.PIEF, dadosAluno.CurriculoAlternativo, dadosAluno.CEI, pkTipoAvaliacao, dadosAluno.FK_Ano, False, pkDisciplina)
        End Function

        ''' <summary>
        ''' The choice of region is fixed at construction. In the Açores path only fkAno, cei, the
        ''' discipline and the type are used.
        ''' </summary>
        Public Function GetScores(nee As Boolean, pief As Boolean, curriculoAlternativo As Boolean, cei As Boolean, fkTipoAvaliacao As Integer, fkAno As Integer, intercalares As Boolean, pkDisciplina As Integer) As Dictionary(Of String, Avaliacao)
            If _acores Then
                Return GetScores_Acores(fkAno, cei, pkDisciplina, fkTipoAvaliacao)
            End If

            Return GetScores_Continente(cei, fkAno, fkTipoAvaliacao, intercalares, pief, curriculoAlternativo, pkDisciplina, nee)
        End Function

        ''' <summary>
        ''' Checks are tried in order and the first match wins. The portaria exceptions apply only
        ''' for school years after 2013. Example: year 2014, fkAno 8, discipline 4 gives the
        ''' quantitative list. Year 2016, fkAno 8 gives I/S/B/MB for any discipline. Year 2015,
        ''' fkAno 9, discipline 12 gives the quantitative list.
        ''' </summary>
        Private Function GetScores_Acores(anoId As Integer, cei As Boolean, disciplinaId As Integer, tipoAvaliacaoId As Integer) As Dictionary(Of String, Avaliacao)
            _manyScoreTypes = False

            If _anoLectivo > 2013 Then 'Ao abrigo da portaria 9/2013
                'SEMPRE QUE CEI
                If _basico AndAlso cei Then
                    Return GetI_S_B_MB()
                End If

                Dim msAteTricen = anoId.Equals(8)

                If (msAteTricen) Then
                    If _anoLectivo >= 2016 Then
                        Return GetI_S_B_MB()
                    End If

                    If MilaLia.Core.Extensions.Collections.Lists.IsIn(disciplinaId, 4, 168, 5) Then
                        Return GetQuantitative()
                    End If
                    ' Any positive evaluation type reaches this point only for disciplines not
                    ' matched above. With a type of 0 or less, the code falls through to the
                    ' general rules.
                    If tipoAvaliacaoId > 0 Then
                        Return GetI_S_B_MB()
                    End If
                End If

                If Lists.IsIn(anoId, 5, 6, 7) AndAlso tipoAvaliacaoId = EAvaliacaoTipo.Qualitative Then 'AOS AOS ATE AO 7º ANO AS AVALIACOES SÃO SEMPRE Qualitativas
                    Return GetI_S_B_MB()
                End If

                If Lists.IsIn(anoId, 9, 10, 11, 12, 13) AndAlso disciplinaId = 12 Then
                    Return GetQuantitative()
                End If

                'Excepções relacionadas com as N/S ao IEP, de acordo com o disposto no nº 1 do artº 24º da portaria 9/2013
                If tipoAvaliacaoId = EAvaliacaoTipo.Qualitative AndAlso Lists.IsIn(anoId, 9, 10) AndAlso Not Lists.IsIn(disciplinaId, 5, 13, 14, 15, 16, 17, 18, 19, 20, 36, 168, 170) Then 'Estas disciplinas não têm parte qualitativa no 9 e 10ºano (9 anos de Porto Santo) 
                    Return GetI_S_B_MB()
                End If

                If tipoAvaliacaoId = EAvaliacaoTipo.Qualitative AndAlso Lists.IsIn(anoId, 11, 12, 13) AndAlso Not Lists.IsIn(disciplinaId, 5, 13, 14, 15, 16, 20, 29, 30, 31, 32, 33, 34, 168, 170) Then 'Estas disciplinas não têm parte qualitativa no 11ºano (12,13 Porto Santo) 
                    Return GetI_S_B_MB()
                End If
            End If

            ' Fallback for years up to 2013 and for cases no exception matched. An unknown type
            ' yields an empty dictionary, which leaves nothing to pick.
            If tipoAvaliacaoId = EAvaliacaoTipo.Quantitative Then
                Return GetQuantitative()
            ElseIf tipoAvaliacaoId = EAvaliacaoTipo.Qualitative Then
                Return GetQualitative()
            End If

            Return New Dictionary(Of String, Avaliacao)
        End Function

        Private Function GetScores_Continente(cei As Boolean, anoId As Integer, ByVal tipoAvaliacaoId As Integer, ByVal intercalares As Boolean, ByVal pief As Boolean, ByVal curriculoAlternativo As Boolean, disciplinaId As Integer, nee As Boolean) As Dictionary(Of String, Avaliacao)
            ' True only for a CEI student in basic education outside the Açores.
            Dim cei_Despacho_24_A_2012_6_Dez = Is_Despacho_24_A_2012_6_Dez(cei)
            Dim msAteTricen = anoId.Equals(8)
            Dim basicoPrim = Lists.IsIn(anoId, 5, 6, 7)
            Dim cursoLivre = CursoLivreService.IsCursoLivreByIdAno(anoId)

            ' Both paths reset this flag at the start, and GetQuantitative may set it again, so
            ' read ManyScoreTypes after each GetScores
            ' call.
            _manyScoreTypes = False

            ' Not _anoLectivo > 2015 means the school year is 2015 or earlier. From 2016 a CEI
            ' student skips this branch and falls to the general rules.
            If cei_Despacho_24_A_2012_6_Dez AndAlso Not _anoLectivo > 2015 Then 'A partir de 2016 Todas as Escolas TEM AVALIOES QUALITATIVAS
                'Ai sim, nas escolas maps públicas do ensino continente temos esta ressalva e estes campos ficam bloqueados
                Return GetDespacho_24_A_2012_6_Dez()
            ElseIf nee AndAlso _anoLectivo < 2015 Then
                _manyScoreTypes = True
                Return GetQuantitative().Union(GetQualitative())
            ElseIf pief Then
                'Nee Não é espectável qualitativa mas caso aconteça será.
                _manyScoreTypes = True
                Return GetQuantitative().Union(GetQualitative())
            ElseIf tipoAvaliacaoId = EAvaliacaoTipo.Qualitative AndAlso Not intercalares AndAlso (msAteTricen AndAlso _anoLectivo >= 2014 OrElse basicoPrim AndAlso _anoLectivo >= 2015 OrElse cursoLivre) Then 'AOS AOS ATE AO 7º ANO AS AVALIACOES SÃO SEMPRE Qualitativas
                ' For an official fourth-year discipline, public schools get only the official
                ' qualitative scale, while private schools also get their own qualitative grades.
                ' Any other discipline always gets both.
                If Is_DisciplinaOficialDoCursoDoQuartoAno_aPartirDe2013(disciplinaId) Then
                    If _escolaPrivada Then  'PRIVADA
                        Return Union(GetOficialQualitative(), GetQualitative())
                    Else 'PUBLICA
                        Return GetOficialQualitative()
                    End If
                Else
                    Return Union(GetOficialQualitative(), GetQualitative())
                End If
            End If

            If tipoAvaliacaoId = EAvaliacaoTipo.Quantitative Then
                Return GetQuantitative()
            ElseIf tipoAvaliacaoId = 2 Then
                Return GetQuantitative0a20()
            ElseIf tipoAvaliacaoId = EAvaliacaoTipo.Qualitative Then
                Return GetQualitative()
            End If

            'Não deve haver nenhum caso, mas se existir ninguem pode submeter avaliação
            Return New Dictionary(Of String, Avaliacao)
        End Function

        ''' <summary>
        ''' Adds a grade the current list lacks, such as one already recorded for a student, so it
        ''' can still be shown and picked. A value of Nothing, or a blank value with a blank
        ''' description, adds nothing.
        ''' </summary>
        Public Sub AddScoreIfNotExists(value As String, description As String, positive As Boolean)
            Dim valorAdicionar As String = value
            If valorAdicionar Is Nothing Then
                Exit Sub
            End If

            If valorAdicionar.Trim = "" AndAlso description.Trim = "" Then
                Exit Sub
            End If

            ' Duplicates are found by comparing the ASCII-folded concatenation of value,
            ' description and positive flag. Only active, non-official entries are compared, so
            ' matching an official grade does not stop the add.
            Dim strToTest As String = ToASCII(String.Join("", {value, description, positive.ToString}))
            If _avaliacoes.Exists(Function(x) x.Activo = True AndAlso x.Oficial = False AndAlso ToASCII(String.Join("", {x.Valor, x.Descricao, x.Positiva.ToString})) = strToTest) Then
                Exit Sub
            End If

            ' Ordem 9999 marks the entry as added here, which is what RemoveScoresIfCantUse
            ' selects on. The type is numeric-based: "14" becomes Quantitative and "B" becomes
            ' Qualitative. Because Oficial is False, GetQuantitative never returns it.
            _avaliacoes.Add(New DTOAvaliacaoClassificacao() With {
                .Activo = True,
                .Descricao = description,
                .FK_TipoAvaliacao = If(IsNumeric(value), EAvaliacaoTipo.Quantitative, EAvaliacaoTipo.Qualitative),
                .Oficial = False,
                .Ordem = 9999,
                .Positiva = positive,
                .Valor = value
            })
        End Sub

        ''' <summary>
        ''' Only entries carrying the 9999 order mark are candidates, so grades loaded from the
        ''' service are never removed here.
        ''' </summary>
        Public Sub RemoveScoresIfCantUse(value As String, description As String, positive As Boolean)
            ' An added grade is kept only when it matches value, description and positiva
            ' all at once. An entry differing in any one of the three is removed.
            _avaliacoes.RemoveAll(Function(x) x.Ordem = 9999 AndAlso Not (x.Valor = value AndAlso x.Descricao = description AndAlso x.Positiva = positive))
        End Sub

        ''' <summary>
        ''' Returns the live list, so changes made by the caller affect later GetScores results. The
        ''' new empty list is returned only when no grades were loaded, as after the protected
        ''' constructor.
        ''' </summary>
        Public Function GetDadosNoObjeto_Avaliacoes() As List(Of DTOAvaliacaoClassificacao)
            If _avaliacoes Is Nothing Then
                Return New List(Of DTOAvaliacaoClassificacao)
            End If

            Return _avaliacoes
        End Function

        ''' <summary>
        ''' Takes active official quantitative grades. A grade with fantasy notes is expanded into
        ''' one copy per note, each carrying that note, so ToDictionary gives each note its own key.
        ''' Any such expansion sets ManyScoreTypes.
        ''' </summary>
        Private Function GetQuantitative() As Dictionary(Of String, Avaliacao)
            Dim Notas As IEnumerable(Of DTOAvaliacaoClassificacao) = _avaliacoes.Where(Function(x) x.IsQuantitative AndAlso x.Activo AndAlso x.Oficial)
            Dim listAvaliacoes As New List(Of DTOAvaliacaoClassificacao)

            For Each aval In Notas
                If aval.NotasFantasia.Any Then
                    _manyScoreTypes = True
                    For Each nota_fantasia In aval.NotasFantasia
                        listAvaliacoes.Add(New DTOAvaliacaoClassificacao With {
                            .Activo = aval.Activo,
                            .Descricao = aval.Descricao,
                            .FK_Escola = aval.FK_Escola,
                            .FK_TipoAvaliacao = aval.FK_TipoAvaliacao,
                            .Oficial = aval.Oficial,
                            .Ordem = aval.Ordem,
                            .PK_Avaliacao = aval.PK_Avaliacao,
                            .Positiva = aval.Positiva,
                            .Valor = aval.Valor,
                            .Fantasia = aval.Fantasia,
                            .NotaFantasia = nota_fantasia
                        })
                    Next
                Else
                    listAvaliacoes.Add(New DTOAvaliacaoClassificacao With {
                        .Activo = aval.Activo,
                        .Descricao = aval.Descricao,
                        .FK_Escola = aval.FK_Escola,
                        .FK_TipoAvaliacao = aval.FK_TipoAvaliacao,
                        .Oficial = aval.Oficial,
                        .Ordem = aval.Ordem,
                        .PK_Avaliacao = aval.PK_Avaliacao,
                        .Positiva = aval.Positiva,
                        .Valor = aval.Valor
                    })
                End If
            Next

            Return ToDictionary(listAvaliacoes)
        End Function

        ''' <summary>
        ''' Generates the scale in memory, without reading _avaliacoes. There are 21 entries, 0 to
        ''' 20, with Ordem i+1 and a positive flag from 10 upward. Example: 9 gives Ordem 10 and is
        ''' not positive, while 10 gives Ordem 11 and is positive.
        ''' </summary>
        Private Function GetQuantitative0a20() As Dictionary(Of String, Avaliacao)
            Dim avaliacoes As New List(Of DTOAvaliacaoClassificacao)
            For i = 0 To 20
                avaliacoes.Add(New DTOAvaliacaoClassificacao() With {
                .Activo = True,
                .Descricao = i.ToString,
                .FK_Escola = 1,
                .FK_TipoAvaliacao = 4,
                .Oficial = True,
                .Ordem = i + 1,
                .PK_Avaliacao = 0,
                .Positiva = If(i > 9, True, False),
                .Valor = CStr(i)
                })
            Next

            Return ToDictionary(avaliacoes)
        End Function

        Private Function GetQualitative() As Dictionary(Of String, Avaliacao)
            ' Only active, non-official qualitative grades qualify, which includes those added
            ' through AddScoreIfNotExists.
            Dim Avaliacoes As IEnumerable(Of DTOAvaliacaoClassificacao) = _avaliacoes.Where(Function(x) x.IsQualitative AndAlso x.Activo AndAlso x.Oficial = False)
            Return ToDictionary(Avaliacoes)
        End Function

        Private Function GetDespacho_24_A_2012_6_Dez() As Dictionary(Of String, Avaliacao)
            ' Each of these rule-specific filters delegates the choice of rows to a predicate on
            ' the DTO and then keys the result like the others.
            Dim Avaliacoes As IEnumerable(Of DTOAvaliacaoClassificacao) = _avaliacoes.Where(Function(x) x.Despacho_24_A_2012_6_Dez())
            Return ToDictionary(Avaliacoes)
        End Function

        Private Function PortariaNo9_2013_de_11_de_Fevereiro_de_2013_Artigo_11o() As Dictionary(Of String, Avaliacao)
            Dim Avaliacoes As IEnumerable(Of DTOAvaliacaoClassificacao) = _avaliacoes.Where(Function(x) x.PortariaNo9_2013_de_11_de_Fevereiro_de_2013_Artigo_11o())
            Return ToDictionary(Avaliacoes)
        End Function

        Private Function GetOficialQualitative() As Dictionary(Of String, Avaliacao)
            Dim Avaliacoes As IEnumerable(Of DTOAvaliacaoClassificacao) = _avaliacoes.Where(Function(x) x.AvaliacaoQuartoAnoQualitativa())
            Return ToDictionary(Avaliacoes)
        End Function

        Private Function GetI_S_B_MB() As Dictionary(Of String, Avaliacao)
            Dim Avaliacoes As IEnumerable(Of DTOAvaliacaoClassificacao) = _avaliacoes.Where(Function(x) x.I_S_B_MB())
            Return ToDictionary(Avaliacoes)
        End Function

        Private Function GetNS_S_SB_SMB() As Dictionary(Of String, Avaliacao)
            Dim Avaliacoes As IEnumerable(Of DTOAvaliacaoClassificacao) = _avaliacoes.Where(Function(x) x.NS_S_SB_SMB())
            Return ToDictionary(Avaliacoes)
        End Function

        ''' <summary>
        ''' Keys each grade by its NotaFantasia when the DTO has fantasy notes, otherwise by its
        ''' Valor. A later grade with the same key overwrites the earlier one, so each key appears
        ''' once.
        ''' </summary>
        Private Function ToDictionary(avaliacoes As IEnumerable(Of DTOAvaliacaoClassificacao)) As Dictionary(Of String, Avaliacao)
            Dim listAvals As New Dictionary(Of String, Avaliacao)
            For Each aval In avaliacoes
                If aval.NotasFantasia.Any Then
                    listAvals(aval.NotaFantasia) = New Avaliacao With {
                            .Valor = aval.Valor,
                            .Descricao = aval.Descricao,
                            .Tipo = aval.Tipo(),
                            .Positiva = aval.Positiva,
                            .EFantasia = True,
                            .ValorFantasia = aval.NotaFantasia
                        }
                Else
                    listAvals(aval.Valor) = New Avaliacao With {
                            .Valor = aval.Valor,
                            .Descricao = aval.Descricao,
                            .Tipo = aval.Tipo(),
                            .Positiva = aval.Positiva
                        }
                End If
            Next

            Return listAvals
        End Function

        ''' <summary>
        ''' Mutates and returns the first dictionary. Keys from later dictionaries are added only
        ''' when no existing key matches case-insensitively. Example: with "b" in the first and "B"
        ''' in the second, the first's entry is kept and "B" is dropped, so argument order decides
        ''' which scale wins.
        ''' </summary>
        Private Function Union(ParamArray avaliacoes() As Dictionary(Of String, Avaliacao)) As Dictionary(Of String, Avaliacao)
            Dim tmp = avaliacoes.First()

            For i = 1 To avaliacoes.Count - 1
                For Each item In avaliacoes(i)
                    Dim item1 = item
                    ' The whole dictionary is scanned for each item, because the keys themselves
                    ' compare case-sensitively and a direct ContainsKey lookup would miss "b"
                    ' against "B".
                    Dim count = tmp.Where(Function(x) x.Key.ToLower() = item1.Key.ToLower()).Count()
                    If count > 0 Then
                        'Generates only the new ones
                        Continue For
                    End If

                    tmp(item.Key) = item.Value
                Next
            Next

            Return tmp
        End Function

        Private Function Is_Despacho_24_A_2012_6_Dez(cei As Boolean) As Boolean
            ' Same test used at the start of GetScores_Continente to pick the despacho grade set.
            Return cei AndAlso _basico AndAlso Not _acores
        End Function

        Private Function Is_PortariaNo9_2013_de_11_de_Fevereiro_de_2013_Artigo_11o(cei As Boolean) As Boolean
            Return cei AndAlso _basico AndAlso _acores
        End Function

        ''' <summary>
        ''' As disciplinas de 4º ano para o continente são aquelas que os Ids não estão em DESPACHO_14_2013 20-1-2013
        ''' </summary>
        Private Function Is_DisciplinaOficialDoCursoDoQuartoAnoDe2013(pkDisciplina As Integer) As Boolean
            ' Discipline 12 is excluded before the service is queried.
            If Lists.IsIn(pkDisciplina, 12) Then
                Return False
            End If
            ' Each check creates a new service and fetches the id list again, so nothing is cached
            ' between GetScores calls.
            Dim service = New CurriculosService
            Dim ids = service.ListarIdsDisciplinasOficiaisDoQuartoAnoDecreto912013

            Return ids.Contains(pkDisciplina)
        End Function

        Private Function Is_DisciplinaOficialDoCursoDoQuartoAno_176_2014(pkDisciplina As Integer) As Boolean
            Dim service = New CurriculosService
            Dim ids = service.ListarIdsDisciplinasOficiaisDoQuartoAnoDecreto1762014

            Return ids.Contains(pkDisciplina)
        End Function

        Private Function Is_DisciplinaOficialDoCursoDoQuartoAno_55_2018(pkDisciplina As Integer) As Boolean
            Dim service = New CurriculosService
            Dim ids = service.ListarIdsDisciplinasOficiaisDoQuartoAnoDecreto552018

            Return ids.Contains(pkDisciplina)
        End Function

        ''' <summary>
        ''' School years up to 2015 use the 2013 list. Later years use the 176/2014 list, except
        ''' that from 2018 on, a course with internal code 632 uses the 55/2018 list. Example: 2017
        ''' with code 632 still uses the 176/2014 list.
        ''' </summary>
        Private Function Is_DisciplinaOficialDoCursoDoQuartoAno_aPartirDe2013(pkDisciplina As Integer) As Boolean
            If _anoLectivo > 2015 Then
                If _anoLectivo >= 2018 AndAlso _codigoInternoCursoOficial = 632 Then
                    Return Is_DisciplinaOficialDoCursoDoQuartoAno_55_2018(pkDisciplina)
                Else
                    Return Is_DisciplinaOficialDoCursoDoQuartoAno_176_2014(pkDisciplina)
                End If
            Else
                Return Is_DisciplinaOficialDoCursoDoQuartoAnoDe2013(pkDisciplina)
            End If

        End Function


        ''' <summary>
        ''' As avaliações impostas neste método de avaliação são as listadas no DTO2
        ''' </summary>
        ''' <param name="avals">DTO1</param>
        ''' <param name="avalsParam">DTO2</param>
        Public Shared Function BuildDtAvaliacoesAddExistentes(avals As List(Of DTOTipoAvaliacao), avalsParam As List(Of DTOSintesesParametrosDominiosAvaliacao)) As DataTable
            ' The FK_TipoAvaliacao column receives each DTO's PK_TipoAvaliacao. Grades merged in
            ' from avalsParam are built with 0 as their first constructor argument.
            Dim dtAvaliacoes = New DataTable()
            dtAvaliacoes.Columns.Add("FK_TipoAvaliacao", GetType(Int32))
            dtAvaliacoes.Columns.Add("Avaliacao", GetType(String))
            dtAvaliacoes.Columns.Add("Valor", GetType(String))
            dtAvaliacoes.Columns.Add("Descricao", GetType(String))
            dtAvaliacoes.Columns.Add("Positiva", GetType(Boolean))

            Dim lstDescricoes As New List(Of String)
            Dim listDtos As New List(Of DTOTipoAvaliacao)(avals)
            For Each aval In avalsParam
                ' A parameter grade is appended only if its value is non-empty and no listed grade
                ' has the same Valor, so the imposed list takes precedence and each value appears
                ' once.
                If aval.Valor_Avaliacao.NullOrEmpty = False AndAlso Not listDtos.Exists(Function(x) x.Valor = aval.Valor_Avaliacao) Then
                    listDtos.Add(New DTOTipoAvaliacao(0, aval.Valor_Avaliacao, aval.Descricao_Avaliacao, aval.Positiva_Avaliacao, 99, True))
                End If
            Next

            For Each a In listDtos
                Dim descricao As String = a.Descricao

                ' Descriptions are compared trimmed and upper-cased. When one was already used,
                ' the display text gets the value as a prefix. Example: "Bom" for "B", then "bom "
                ' for "4", gives "Bom" and "(4) bom ". The first occurrence is never prefixed.
                If lstDescricoes.Contains(Trim(a.Descricao).ToUpper()) Then
                    descricao = "(" & a.Valor & ") " & a.Descricao
                End If
                dtAvaliacoes.Rows.Add(a.PK_TipoAvaliacao,
                       descricao,
                       a.Valor,
                       a.Descricao,
                       a.NotaPositiva)
                lstDescricoes.Add(Trim(a.Descricao).ToUpper())
            Next

            Return dtAvaliacoes
        End Function


        Public Shared Function BuildDtAvaliacoesAddExistentes1Ciclo(avals As List(Of Avaliacao), notaExistenteValor As String, notaExistenteDescr As String, notaExistentePositiva As Boolean, notaIsAlinea As Boolean) As DataTable
            Dim dtAvaliacoes = New DataTable()
            dtAvaliacoes.Columns.Add("Value", GetType(String))
            dtAvaliacoes.Columns.Add("Nota", GetType(String))
            dtAvaliacoes.Columns.Add("Descricao", GetType(String))
            dtAvaliacoes.Columns.Add("Positiva", GetType(Boolean))
            dtAvaliacoes.Columns.Add("IsAlinea", GetType(Boolean))

            ' A placeholder first row, so the picker opens with no grade chosen.
            dtAvaliacoes.Rows.Add("<Avaliação>", "", "", False)

            Dim lstDescricoes As New List(Of String)
            Dim listDtos As New List(Of Avaliacao)(avals)

            ' The student's current grade is appended when its value is absent from the allowed
            ' list, so an existing grade stays visible even if it is no longer offered.
            If Not String.IsNullOrEmpty(notaExistenteValor) AndAlso Not listDtos.Exists(Function(x) x.Valor = notaExistenteValor) Then
                listDtos.Add(New Avaliacao With {.Valor = notaExistenteValor, .Descricao = notaExistenteDescr, .Positiva = notaExistentePositiva, .NotaIsAlinea = notaIsAlinea})
            End If

            For Each a In listDtos
                ' The Value column holds display text such as "(Q) B - Bom" for type Q, value B
                ' and description Bom. The raw grade value goes in the Nota column.
                dtAvaliacoes.Rows.Add(String.Format("({0}) {1} - {2}", a.Tipo, a.Valor, a.Descricao),
                                      a.Valor,
                                      a.Descricao,
                                      a.Positiva,
                                      a.NotaIsAlinea)
            Next

            Return dtAvaliacoes
        End Function


        ''' <summary>
        ''' Grade as handed to the UI. EFantasia and ValorFantasia are set only for fantasy-note
        ''' grades in ToDictionary, and NotaIsAlinea only for the existing grade appended in the
        ''' first-cycle table.
        ''' </summary>
        Public Class Avaliacao
            Public Property Valor As String
            Public Property Descricao As String
            Public Property Tipo As String
            Public Property Positiva As Boolean
            Public Property EFantasia As Boolean
            Public Property ValorFantasia As String
            Public Property NotaIsAlinea As Boolean
        End Class
    End Class


End Namespace
