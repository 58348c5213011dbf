' Saves and reads a teacher's per-period synthesis for one enrollment line, its absence totals,
' and the pedagogical team's qualitative assessment of a student. Synthesis text goes both into
' the ProfessorSintese record and into the V3 descriptive-assessment API under activity codes 7, 8
' and 9, but is read back only from that API. GravaSintesesPeriodo returns the synthesis key that
' GravaSintesesFaltas needs, and the absence rows are keyed by that synthesis, a type code and a
' period number. The team assessment header is saved before its item rows so they can point to its
' key.
Imports TalroZo.Semestres
Imports BriteRix.DAL
Imports InovarDal.IdentOrmModel
Imports MilaLia.Avaliacoes.V3
Imports ServiceStack.Text
Imports MilaLia.Avaliacoes.Avaliacoes.Base
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data

Namespace SemestresProfissional
    Public Class SintesesService

        ''' <summary>
        ''' Walks from the enrollment line through its shift offer, curricular offer and curricular
        ''' distribution to the curricular matrix, so the filter can be on the matrix discipline.
        ''' The key comes from FirstCell on the first table, so the case of zero or several matching
        ''' lines is decided by that extension.
        ''' </summary>
        Public Shared Function GetIdLM(ByVal idMatricula As Integer, ByVal idDisciplina As Integer) As Integer
            Return DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula) _
                     .From(LinhaMatricula.Schema) _
                     .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                     .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                     .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                     .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                     .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(idMatricula) _
                     .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                     .ExecuteDataSet().Tables(0).FirstCell(0)
        End Function

        ''' <summary>
        ''' One join is enough because the shift offer already carries the curricular offer key.
        ''' </summary>
        Public Shared Function GetIdOfertaCurricular(ByVal idLM As Integer) As Integer
            Return DB.Select(OfertaTurno.Columns.Fk_OfertaCurricular) _
                   .From(LinhaMatricula.Schema) _
                   .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                   .Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(idLM) _
                   .ExecuteDataSet().Tables(0).FirstCell(0)
        End Function


        ''' <summary>
        ''' Overwrites every foreign key on the synthesis loaded by IDProfessorSintese, fills the
        ''' text columns of one classic period, saves, and then mirrors the same three texts into
        ''' the descriptive-assessment API. Returns the saved key so the caller can pass it to
        ''' GravaSintesesFaltas.
        ''' </summary>
        Public Shared Function GravaSintesesPeriodo(ByVal Periodo As OrganizacaoPeriodo, ByVal IDProfessorSintese As Integer, ByVal FK_Professor As Integer, _
                                  ByVal FK_Matricula As Integer, ByVal FK_LinhaMatricula As Integer, ByVal FK_Turma As Integer, _
                                  ByVal FK_OfertaTurno As Integer, ByVal FK_Disciplina As Integer, _
                                  ByVal Dificuldade As String, ByVal Estrategia As String, ByVal Observacoes As String, _
                                  ByVal UtilizadorLOG As String) As Integer
            ' Enrollment and class are loaded only to supply the student, school year and academic
            ' year for the API records.
            Dim MatriculaSQL As New Matricula(FK_Matricula)
            Dim TurmaSQL As New Turma(FK_Turma)
            Dim ProfessorSinteseSQL As New ProfessorSintese(IDProfessorSintese)
            ProfessorSinteseSQL.Fk_Professor = FK_Professor
            ProfessorSinteseSQL.Fk_Matricula = FK_Matricula
            ProfessorSinteseSQL.Fk_LinhaMatricula = FK_LinhaMatricula
            ProfessorSinteseSQL.Fk_Turma = FK_Turma
            ProfessorSinteseSQL.Fk_OfertaTurno = FK_OfertaTurno
            ProfessorSinteseSQL.Fk_Disciplina = FK_Disciplina
            ' Only classic periods 1, 2 and 3 touch the text columns. For example, PeriodoClassico
            ' 2 fills the three 2Periodo columns and leaves periods 1 and 3 as loaded. Any other
            ' value saves the keys without text but still writes the API records below.
            If Periodo.PeriodoClassico = 1 Then
                ProfessorSinteseSQL.Dificuldade1Periodo = Dificuldade
                ProfessorSinteseSQL.Estrategia1Periodo = Estrategia
                ProfessorSinteseSQL.Observacoes1Periodo = Observacoes
            End If
            If Periodo.PeriodoClassico = 2 Then
                ProfessorSinteseSQL.Dificuldade2Periodo = Dificuldade
                ProfessorSinteseSQL.Estrategia2Periodo = Estrategia
                ProfessorSinteseSQL.Observacoes2Periodo = Observacoes
            End If
            If Periodo.PeriodoClassico = 3 Then
                ProfessorSinteseSQL.Dificuldade3Periodo = Dificuldade
                ProfessorSinteseSQL.Estrategia3Periodo = Estrategia
                ProfessorSinteseSQL.Observacoes3Periodo = Observacoes
            End If
            ' The save runs before the key is read at the end, so a newly created synthesis
            ' returns its assigned key.
            ProfessorSinteseSQL.Save(UtilizadorLOG)

            'Avaliações Descritivas fonte de dados V3
            Dim ApiAvaliacoes = New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic(UtilizadorLOG, "", 255), AppItem.CriterioAvaliacao)
            ' Group and type are zero. The JSON of this object is both the lookup filter and the
            ' stored discipline value. DaInformacaoSinteses reads with the same discipline and
            ' zeroed group and type.
            Dim Disciplina = New DTODisciplina(FK_Disciplina, 0, 0)

            ' Each lookup is for this class, student, discipline, the single moment Periodo.Id and
            ' the class's academic year. The last argument picks the activity, and the code pairs
            ' 7 with difficulty, 8 with strategy and 9 with observations.
            Dim adDificuldade = ApiAvaliacoes _
                .ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(FK_Turma, MatriculaSQL.Fk_Aluno, Disciplina.ToJson(),
                     (New String() {Periodo.Id}).ToList(), TurmaSQL.AnoLectivo, 7)
            Dim adEstrategia = ApiAvaliacoes _
                .ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(FK_Turma, MatriculaSQL.Fk_Aluno, Disciplina.ToJson(),
                     (New String() {Periodo.Id}).ToList(), TurmaSQL.AnoLectivo, 8)
            Dim adObservacao = ApiAvaliacoes _
                .ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(FK_Turma, MatriculaSQL.Fk_Aluno, Disciplina.ToJson(),
                     (New String() {Periodo.Id}).ToList(), TurmaSQL.AnoLectivo, 9)

            ' When the lookup finds records, only the first is updated and any others are left
            ' alone. Otherwise a new object is used, and the code treats Id 0 as not yet stored,
            ' so it fills the identifying fields once before the description.
            Dim aDificuldade = New AvaliacaoDescritiva
            If adDificuldade.Any Then aDificuldade = adDificuldade.First()
            If aDificuldade.Id = 0 Then
                aDificuldade.Aluno = MatriculaSQL.Fk_Aluno
                aDificuldade.Ano = TurmaSQL.Fk_Ano
                aDificuldade.AnoLectivo = TurmaSQL.AnoLectivo
                aDificuldade.Disciplina = Disciplina.ToJson()
                aDificuldade.Turma = FK_Turma
                aDificuldade.Professor = ""
                aDificuldade.Actividade = 7
                aDificuldade.Momento = Periodo.Id
                ' The API record holds the enrollment key as text.
                aDificuldade.Matricula = FK_Matricula.ToString
            End If
            ' The description is overwritten even when the new text is empty.
            aDificuldade.Descricao = Dificuldade
            ApiAvaliacoes.GravarAvaliacaoDescritiva(aDificuldade, True)
            ' Same upsert as above, for the strategy text under activity 8.
            Dim aEstrategia = New AvaliacaoDescritiva
            If adEstrategia.Any Then aEstrategia = adEstrategia.First()
            If aEstrategia.Id = 0 Then
                aEstrategia.Aluno = MatriculaSQL.Fk_Aluno
                aEstrategia.Ano = TurmaSQL.Fk_Ano
                aEstrategia.AnoLectivo = TurmaSQL.AnoLectivo
                aEstrategia.Disciplina = Disciplina.ToJson()
                aEstrategia.Turma = FK_Turma
                aEstrategia.Professor = ""
                aEstrategia.Actividade = 8
                aEstrategia.Momento = Periodo.Id
                aEstrategia.Matricula = FK_Matricula.ToString
            End If
            aEstrategia.Descricao = Estrategia
            ApiAvaliacoes.GravarAvaliacaoDescritiva(aEstrategia, True)
            ' Same upsert again, for the observations text under activity 9.
            Dim aitemObservacao = New AvaliacaoDescritiva
            If adObservacao.Any Then aitemObservacao = adObservacao.First()
            If aitemObservacao.Id = 0 Then
                aitemObservacao.Aluno = MatriculaSQL.Fk_Aluno
                aitemObservacao.Ano = TurmaSQL.Fk_Ano
                aitemObservacao.AnoLectivo = TurmaSQL.AnoLectivo
                aitemObservacao.Disciplina = Disciplina.ToJson()
                aitemObservacao.Turma = FK_Turma
                aitemObservacao.Professor = ""
                aitemObservacao.Actividade = 9
                aitemObservacao.Momento = Periodo.Id
                aitemObservacao.Matricula = FK_Matricula.ToString
            End If
            aitemObservacao.Descricao = Observacoes
            ApiAvaliacoes.GravarAvaliacaoDescritiva(aitemObservacao, True)
            Return ProfessorSinteseSQL.Pk_ProfessorSintese
        End Function

        ''' <summary>
        ''' Finds the existing absence row for one synthesis, period and type. The type is matched
        ''' on TipoFalta reached through the join, not on the foreign key column itself.
        ''' </summary>
        Private Shared Function GetIdProfessorSintesesFalta(ByVal periodo As Integer, ByVal idProfSintese As Integer, ByVal tipoFalta As Integer) As Integer
            Dim faltas As DataTable = DB.Select(ProfessorSintesesFalta.Columns.Pk_ProfessorSinteseFalta) _
                            .From(ProfessorSintesesFalta.Schema) _
                            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn) _
                            .Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).IsEqualTo(idProfSintese) _
                            .And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(periodo) _
                            .And(TipoFaltum.Columns.TipoFalta).IsEqualTo(tipoFalta) _
                            .ExecuteDataSet().Tables(0)
            Return faltas.FirstCell(0)
        End Function

        ''' <summary>
        ''' A zero synthesis key writes nothing. Type codes are 1 unjustified, 2 material, 3
        ''' disciplinary and 4 justified. Each total is stored under Periodo.Id and, when
        ''' PeriodoClassico is above zero, again under the classic number. For example, a period
        ''' with classic number 2 touches eight rows: four under its Id and four under 2.
        ''' </summary>
        Public Shared Sub GravaSintesesFaltas(ByVal IDProfessorSintese As Integer, ByVal Periodo As OrganizacaoPeriodo, _
                                ByVal FJustificada As Integer, ByVal FInjustificada As Integer, ByVal FMaterial As Integer, ByVal FDisciplinar As Integer, _
                                ByVal UtilizadorLOG As String)
            If IDProfessorSintese = 0 Then Exit Sub
            GravaSinteseFaltas(IDProfessorSintese, 1, Periodo.Id, FInjustificada, UtilizadorLOG)
            GravaSinteseFaltas(IDProfessorSintese, 2, Periodo.Id, FMaterial, UtilizadorLOG)
            GravaSinteseFaltas(IDProfessorSintese, 3, Periodo.Id, FDisciplinar, UtilizadorLOG)
            GravaSinteseFaltas(IDProfessorSintese, 4, Periodo.Id, FJustificada, UtilizadorLOG)
            If Periodo.PeriodoClassico > 0 Then
                GravaSinteseFaltas(IDProfessorSintese, 1, Periodo.PeriodoClassico, FInjustificada, UtilizadorLOG)
                GravaSinteseFaltas(IDProfessorSintese, 2, Periodo.PeriodoClassico, FMaterial, UtilizadorLOG)
                GravaSinteseFaltas(IDProfessorSintese, 3, Periodo.PeriodoClassico, FDisciplinar, UtilizadorLOG)
                GravaSinteseFaltas(IDProfessorSintese, 4, Periodo.PeriodoClassico, FJustificada, UtilizadorLOG)
            End If
        End Sub

        ''' <summary>
        ''' Upsert of one absence total. The lookup's key loads the existing row when one matches,
        ''' so repeated saves overwrite TotalDias rather than relying on the caller to track keys.
        ''' </summary>
        Private Shared Sub GravaSinteseFaltas(ByVal idProfessorSintese As Integer, ByVal idTipoFalta As Integer, ByVal periodo As Integer, _
            ByVal totalDias As Integer, ByVal UtilizadorLOG As String)
            Dim Faltas = New ProfessorSintesesFalta(GetIdProfessorSintesesFalta(periodo, idProfessorSintese, idTipoFalta))
            Faltas.Fk_ProfessorSintese = idProfessorSintese
            Faltas.Fk_TipoFalta = idTipoFalta
            Faltas.Periodo = periodo
            Faltas.TotalDias = totalDias
            Faltas.Save(UtilizadorLOG)
        End Sub

        ''' <summary>
        ''' Finds the synthesis by enrollment line alone. With none found, the result has Id 0 and
        ''' empty texts. The texts come only from the API for the given moment and academic year,
        ''' not from the period columns of the record.
        ''' </summary>
        Public Shared Function DaInformacaoSinteses(ByVal IDLinhaMatricula As Integer,
                                                    ByVal Periodo As OrganizacaoPeriodo,
                                                    ByVal anoLetivo As Integer) As InformacaoSintese
            Dim ProfSinteseSQL = New ProfessorSintese(ProfessorSintese.Columns.Fk_LinhaMatricula, IDLinhaMatricula)
            If ProfSinteseSQL.IsNew Then Return New InformacaoSintese
            ' Built with an empty user name, since this path only reads.
            Dim ApiAvaliacoes = New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic("", "", 255), AppItem.CriterioAvaliacao)
            Dim Disciplina = New DTODisciplina() With {.IdDisciplina = ProfSinteseSQL.Fk_Disciplina, .IdGrupo = 0, .IdTipo = 0}
            Dim MatriculaSQL As New Matricula(ProfSinteseSQL.Fk_Matricula)

            Dim SinteseRes As New InformacaoSintese
            SinteseRes.Id = ProfSinteseSQL.Pk_ProfessorSintese

            Dim adDificuldade = ApiAvaliacoes _
                .ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(ProfSinteseSQL.Fk_Turma, MatriculaSQL.Fk_Aluno, Disciplina.ToJson(),
                     (New String() {Periodo.Id}).ToList(), anoLetivo, 7)
            Dim adEstrategia = ApiAvaliacoes _
                .ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(ProfSinteseSQL.Fk_Turma, MatriculaSQL.Fk_Aluno, Disciplina.ToJson(),
                     (New String() {Periodo.Id}).ToList(), anoLetivo, 8)
            Dim adObservacao = ApiAvaliacoes _
                .ListarAvaliacoesDescritivasDoAlunoDisciplinaMomentos(ProfSinteseSQL.Fk_Turma, MatriculaSQL.Fk_Aluno, Disciplina.ToJson(),
                     (New String() {Periodo.Id}).ToList(), anoLetivo, 9)

            ' When the API returns several records, only the first description is used. With none,
            ' the default empty string stays.
            If adDificuldade.Any Then SinteseRes.Dificuldade = adDificuldade.First().Descricao
            If adEstrategia.Any Then SinteseRes.Estrategia = adEstrategia.First().Descricao
            If adObservacao.Any Then SinteseRes.Observacoes = adObservacao.First().Descricao

            Return SinteseRes
        End Function
        ''' <summary>
        ''' Maps each TipoFalta code to its stored day total for one synthesis and period number.
        ''' Because GravaSintesesFaltas writes under both the period Id and the classic number,
        ''' either value can be passed here. How duplicate codes are handled depends on the
        ''' ToDictionary extension.
        ''' </summary>
        Public Shared Function DaDadosSintesesFaltas(ByVal IDProfessorSintese As Integer, ByVal Periodo As Integer) As Dictionary(Of Integer, Integer)
            Return DB.Select(TipoFaltum.Columns.TipoFalta, ProfessorSintesesFalta.Columns.TotalDias) _
                            .From(ProfessorSintesesFalta.Schema) _
                            .InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, ProfessorSintesesFalta.Fk_TipoFaltaColumn) _
                            .Where(ProfessorSintesesFalta.Columns.Fk_ProfessorSintese).IsEqualTo(IDProfessorSintese) _
                            .And(ProfessorSintesesFalta.Columns.Periodo).IsEqualTo(Periodo) _
                            .ExecuteDataSet().Tables(0).ToDictionary(Of Integer, Integer)(TipoFaltum.Columns.TipoFalta, ProfessorSintesesFalta.Columns.TotalDias)
        End Function
#Region "Avaliação do Aluno(a)"
        ''' <summary>
        ''' Loads the first team synthesis for student, class and period and turns each of its
        ''' assessment rows into an item with one flag set from the linked type's Tipo (1 to 4).
        ''' When no synthesis or no rows exist, it returns every qualitative assessment of the
        ''' school with key 0 and no flag set, so a form can show the full list unanswered.
        ''' </summary>
        Public Shared Function DaDadosAvaliacaoEquipaPedagogica(ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal Periodo As Integer, ByVal IDEscola As Integer) As SinteseGlobal
            ' These numbers are passed to every item as its FK values. On save, the number paired
            ' with the set flag is written as Fk_TipoAvaliacaoQualitativa, while on load the flag
            ' is chosen from the Tipo of the record that key points to.
            Dim TipoSemRevelacao As Integer = 1
            Dim TipoRevelaPorVezes As Integer = 2
            Dim TipoRevelaTodasVezes As Integer = 3
            Dim TipoNaoObservado As Integer = 4

            Dim sinteseTemp As SinteseGlobal = New SinteseGlobal
            sinteseTemp.AvalQual = New List(Of SinteseGlobal.AvaliacaoQualitativa)

            Dim Sintese = (From data As EquipaPedagogicaSintese In DB.Select() _
                                                                     .From(EquipaPedagogicaSintese.Schema) _
                                                                     .Where(EquipaPedagogicaSintese.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                                                                     .And(EquipaPedagogicaSintese.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                                                                     .And(EquipaPedagogicaSintese.Columns.Periodo).IsEqualTo(Periodo) _
                                                                     .ExecuteAsCollection(Of EquipaPedagogicaSinteseCollection)()).FirstOrDefault

            If Sintese IsNot Nothing Then
                Dim Tabela As DataTable = DB.Select(EquipaPedagogicaSintesesAvaliacao.Columns.Pk_EquipaPedagogicaSintesesAvaliacao,
                                                    EquipaPedagogicaSintesesAvaliacao.Columns.Fk_AvaliacaoQualitativa,
                                                    AvaliacaoQualitativa.Columns.Descricao,
                                                    EquipaPedagogicaSintesesAvaliacao.Columns.Fk_TipoAvaliacaoQualitativa) _
                    .From(EquipaPedagogicaSintesesAvaliacao.Schema) _
                    .InnerJoin(AvaliacaoQualitativa.Pk_AvaliacaoQualitativaColumn,
                               EquipaPedagogicaSintesesAvaliacao.Fk_AvaliacaoQualitativaColumn) _
                    .Where(EquipaPedagogicaSintesesAvaliacao.Columns.Fk_EquipaPedagogicaSinteses).IsEqualTo(Sintese.Pk_EquipaPedagogicaSinteses) _
                    .OrderAsc(AvaliacaoQualitativa.Columns.Tipo) _
                    .ExecuteDataSet().Tables(0)

                sinteseTemp.Observacao = Sintese.Observacoes
                sinteseTemp.IdEqPedagogica = Sintese.Pk_EquipaPedagogicaSinteses

                ' Rows arrive ordered by the qualitative assessment's Tipo, so the items keep that
                ' order.
                For Each row As DataRow In Tabela.Rows
                    Dim TipoNaoRevela As Boolean = False
                    Dim RevelaPorVezes As Boolean = False
                    Dim TipoRevela As Boolean = False
                    Dim NaoObservado As Boolean = False

                    ' A key that loads no type record leaves IsNew true and every flag False. A
                    ' Tipo outside 1 to 4 also leaves every flag False.
                    Dim Tipo As New TipoAvaliacaoQualitativa(row.Try(EquipaPedagogicaSintesesAvaliacao.Columns.Fk_TipoAvaliacaoQualitativa, 0))
                    If Not Tipo.IsNew Then
                        Select Case Tipo.Tipo
                            Case 1
                                TipoNaoRevela = True
                            Case 2
                                RevelaPorVezes = True
                            Case 3
                                TipoRevela = True
                            Case 4
                                NaoObservado = True
                        End Select
                    End If
                    sinteseTemp.AvalQual.Add(New SinteseGlobal.AvaliacaoQualitativa(row.Try("PK_EquipaPedagogicaSintesesAvaliacao", 0), row.Try("Fk_AvaliacaoQualitativa", 0),
                                             row.Try("Descricao"), TipoNaoRevela, RevelaPorVezes, TipoRevela, NaoObservado, TipoSemRevelacao,
                                             TipoRevelaPorVezes, TipoRevelaTodasVezes, TipoNaoObservado))
                Next
            End If

            ' This fallback also runs when a synthesis exists but has no assessment rows. In that
            ' case the observation and header key set above are kept, so a later save updates that
            ' header.
            If sinteseTemp.AvalQual.Any = False Then
                For Each avaliacoes As AvaliacaoQualitativa In New AvaliacaoQualitativaCollection().Where(AvaliacaoQualitativa.Columns.Fk_Escola, IDEscola).Load()
                    sinteseTemp.AvalQual.Add(New SinteseGlobal.AvaliacaoQualitativa(0, avaliacoes.Pk_AvaliacaoQualitativa, avaliacoes.Descricao, False, False, False, False, TipoSemRevelacao,
                                             TipoRevelaPorVezes, TipoRevelaTodasVezes, TipoNaoObservado))
                Next
            End If

            Return sinteseTemp
        End Function


        ''' <summary>
        ''' Does nothing when the enrollment is not found. The previous value is captured before the
        ''' overwrite so the log line can show both. For example, an empty previous value and new
        ''' value 5 log "Averbamento Anterior:0, Averbamento Atual:5".
        ''' </summary>
        Public Shared Sub SaveAverbamentoMatricula(ByVal PKMatricula As Integer, ByVal FKAverbamento As Integer, ByVal EnderecoIP As String, ByVal UtilizadorLOG As String)
            Dim MatriculaSQL As New Matricula(PKMatricula)
            If MatriculaSQL.IsNew Then Exit Sub
            Dim FKAverbamentoAnterior As Integer = 0
            If MatriculaSQL.Fk_AverbamentoHasValue Then FKAverbamentoAnterior = MatriculaSQL.Fk_Averbamento
            MatriculaSQL.Fk_Averbamento = FKAverbamento
            MatriculaSQL.Save(UtilizadorLOG)
            Dim ServicoLog As New LogService
            ServicoLog.SaveLog("GRAVOU AVERBAMENTO", EnderecoIP, "Gravou PKMatricula:" & PKMatricula & ", Averbamento Anterior:" & FKAverbamentoAnterior & ", Averbamento Atual:" & FKAverbamento, "", Nothing, UtilizadorLOG, PKMatricula)
        End Sub
#End Region

        ''' <summary>
        ''' Result of DaInformacaoSinteses. The texts default to empty strings, so a caller gets ""
        ''' rather than Nothing when the API has no record.
        ''' </summary>
        Public Class InformacaoSintese
            Public Property Id As Integer
            Public Sub New()
            End Sub
            Public Property Dificuldade As String = ""
            Public Property Estrategia As String = ""
            Public Property Observacoes As String = ""
        End Class

        ''' <summary>
        ''' Carries a team synthesis between DaDadosAvaliacaoEquipaPedagogica and
        ''' GravaDadosEquipaPedagogica. IdEqPedagogica selects the header record to load and
        ''' overwrite on save.
        ''' </summary>
        Public Class SinteseGlobal
            Public Property IdEqPedagogica As Integer
            Public Property AvalQual As List(Of AvaliacaoQualitativa)
            Public Property Observacao As String

            ''' <summary>
            ''' One qualitative assessment line. The four flags mark the chosen answer, and the four
            ''' FK values hold the type key to store for each answer. An item key of 0 comes from
            ''' the school-wide fallback list.
            ''' </summary>
            Public class AvaliacaoQualitativa
                Public Property idEquipaPedagogicaSintesesAvaliacao As Integer
                Public Property idAvaliacaoQualitativa As Integer
                Public Property Descricao As String
                Public Property TipoNAoRevela As Boolean
                Public Property TipoRevelaPorVezes As Boolean
                Public Property TipoRevela As Boolean
                Public Property TipoNaoObservado As Boolean
                Public Property FKNAoRevela As Integer
                Public Property FKRevelaPorVezes As Integer
                Public Property FKRevela As Integer
                Public Property FKNaoObservado As Integer

                Public Sub New(ByVal idEquipaPedagogicaSintesesAvaliacao As Integer, ByVal idAvaliacaoQualitativa As Integer, ByVal Descricao As String, ByVal TipoNAoRevela As Boolean,
                               ByVal TipoRevelaPorVezes As Boolean, ByVal TipoRevela As Boolean, ByVal TipoNaoObservado As Boolean, ByVal FKNAoRevela As Integer,
                               ByVal FKRevelaPorVezes As Integer, ByVal FKRevela As Integer, ByVal FKNaoObservado As Integer)

                    Me.idEquipaPedagogicaSintesesAvaliacao = idEquipaPedagogicaSintesesAvaliacao
                    Me.idAvaliacaoQualitativa = idAvaliacaoQualitativa
                    Me.Descricao = Descricao
                    Me.TipoNAoRevela = TipoNAoRevela
                    Me.TipoRevelaPorVezes = TipoRevelaPorVezes
                    Me.TipoRevela = TipoRevela
                    Me.TipoNaoObservado = TipoNaoObservado
                    Me.FKNAoRevela = FKNAoRevela
                    Me.FKRevelaPorVezes = FKRevelaPorVezes
                    Me.FKRevela = FKRevela
                    Me.FKNaoObservado = FKNaoObservado
                End Sub
            End Class
        End Class

        ''' <summary>
        ''' Saves the header first, because each item row needs its key. Select Case True takes the
        ''' first flag that is True, in the order written. For example, TipoRevela True with
        ''' FKRevela 3 stores type 3. With no flag set, 0 is stored. Items with key 0 go to the
        ''' records loaded by that key, while loaded items update their existing rows.
        ''' </summary>
        Public Shared Sub GravaDadosEquipaPedagogica(ByVal sintese As SinteseGlobal, ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal IDMatricula As Integer,
                                                     ByVal Periodo As Integer, ByVal UtilizadorLOG As String)
            Dim EquipaPedag As Integer = GravaEDaPkEquipaPedagSintese(sintese, IDAluno, IDTurma, IDMatricula, Periodo, UtilizadorLOG)

            For Each item In sintese.AvalQual
                Dim Aval As New EquipaPedagogicaSintesesAvaliacao(item.idEquipaPedagogicaSintesesAvaliacao)
                Dim IdTipoAvaliacao As Integer = 0
                Select Case True
                    Case item.TipoNAoRevela
                        IdTipoAvaliacao = item.FKNAoRevela
                    Case item.TipoRevelaPorVezes
                        IdTipoAvaliacao = item.FKRevelaPorVezes
                    Case item.TipoRevela
                        IdTipoAvaliacao = item.FKRevela
                    Case item.TipoNaoObservado
                        IdTipoAvaliacao = item.FKNaoObservado
                End Select
                Aval.Fk_EquipaPedagogicaSinteses = EquipaPedag
                Aval.Fk_AvaliacaoQualitativa = item.idAvaliacaoQualitativa
                Aval.Fk_TipoAvaliacaoQualitativa = IdTipoAvaliacao
                Aval.Save(UtilizadorLOG)
            Next
        End Sub

        ''' <summary>
        ''' Loads the header by the carried key, overwrites all of its columns, including
        ''' Observacoes, with the given values, saves, and returns the key so that new headers yield
        ''' the key just assigned.
        ''' </summary>
        Public Shared Function GravaEDaPkEquipaPedagSintese(ByVal sintese As SinteseGlobal, ByVal IDAluno As Integer, ByVal IDTurma As Integer,
                                                            ByVal IDMatricula As Integer,
                                                            ByVal Periodo As Integer, ByVal UtilizadorLOG As String) As Integer
            Dim EquipaPedagogicaSinteses As New EquipaPedagogicaSintese(sintese.IdEqPedagogica)
            EquipaPedagogicaSinteses.Fk_Matricula = IDMatricula
            EquipaPedagogicaSinteses.Fk_Turma = IDTurma
            EquipaPedagogicaSinteses.Fk_Aluno = IDAluno
            EquipaPedagogicaSinteses.Periodo = Periodo
            EquipaPedagogicaSinteses.Observacoes = sintese.Observacao
            EquipaPedagogicaSinteses.Save(UtilizadorLOG)
            Return EquipaPedagogicaSinteses.Pk_EquipaPedagogicaSinteses
        End Function
    End Class
End Namespace
