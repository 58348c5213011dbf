' Builds a per-student assessment report for one academic year and period. It finds the student's
' enrollment and class, turns each subject into a row holding the grade, five domain ratings with
' their descriptions, lesson and absence counts and final-grade fields, and passes those rows with
' header text to a Telerik report. Generate is the entry point: it calls GetDados for a final
' assessment or GetDadosIntercalares otherwise. Both follow the same path: DaDisciplinas lists the
' subjects, DaListaDatasPeriodos gives the enrollment services the six period boundary dates, and
' per-subject service calls supply grades, domain parameters and attendance. Whether the class's
' year key is among the keys for NivelEnsino.Secundario decides which service family provides
' enrollment data, domain parameters and final grades. No state is kept between calls, since each
' method creates its own service instances.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataStructRegular
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace EnsinoBasico.Impressao
    ''' <summary>
    ''' Holds no fields, so every call to Generate starts from fresh service objects and queries.
    ''' </summary>
    Public Class EB173

        ''' <summary>
        ''' Returns the class's three periods as six dates in a fixed order: start and end of the
        ''' first, then the second, then the third period. The enrollment services receive this list
        ''' as one argument, so the order must not change.
        ''' </summary>
        Private Function DaListaDatasPeriodos(idTurma As Integer) As List(Of Date)
            Dim lCalendarioTurma As New List(Of Date)
            Dim ServiceDadosExtra As New DadosExtraTurmaService
            Dim c = ServiceDadosExtra.Get(Of ConfigTurmaAvaliacao)(idTurma)
            lCalendarioTurma.Add(c.Inicio1P)
            lCalendarioTurma.Add(c.Fim1P)
            lCalendarioTurma.Add(c.Inicio2P)
            lCalendarioTurma.Add(c.Fim2P)
            lCalendarioTurma.Add(c.Inicio3P)
            lCalendarioTurma.Add(c.Fim3P)
            Return lCalendarioTurma
        End Function

        ''' <summary>
        ''' Returns one row per enrollment line of the student in the class, with subject name,
        ''' enrollment key, maximum absences, subject key, curricular offer key and optional-group
        ''' key. The joins run from enrollment line through shift offer, curricular offer and
        ''' curriculum matrix to enrollment and subject. Only the selected columns exist in the
        ''' table, so callers must read only those.
        ''' </summary>
        Private Function DaDisciplinas(idAluno As Integer, idTurma As Integer) As DataTable
            Dim query = DB.Select(Disciplina.Columns.NomeExtenso, Matricula.Columns.Pk_Matricula, OfertaCurricular.Columns.MaximoFaltas, Disciplina.Columns.Pk_Disciplina, OfertaCurricular.Columns.Pk_OfertaCurricular, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar) _
                          .From(LinhaMatricula.Schema) _
                          .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                          .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                          .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                          .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                          .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn)

            ' The filter is appended as text after the built statement. Student and class are
            ' bound as parameters, while the situation codes 1, 6 and 8 and the display flag are
            ' literals. Subjects whose matrix flag is 0 are dropped, and the matrix Ordem column
            ' fixes the order of subjects in the returned rows and so in the report.
            Return SQL.Q(BdItem.GalmelioPrincipal,
                         query.BuildSqlStatement() &
                         " Where " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 6, 8) And " &
                         Matricula.Columns.Fk_Aluno & " = @idAluno And " &
                         MatrizCurricular.Columns.MostraDisciplinaNaPauta & " <> " & " 0 " &
                         " And " & Matricula.Fk_TurmaColumn.QualifiedName & " = @idTurma" &
                         " Order By " & MatrizCurricular.Columns.Ordem,
                         SQL.Parameter("idAluno", idAluno),
                         SQL.Parameter("idTurma", idTurma))
        End Function

        ''' <summary>
        ''' Builds one Formula per subject row for a period (final) assessment. It fetches the
        ''' student's enrollment data for the whole class once, then for each subject fetches the
        ''' grade, domain parameters and attendance, and merges them into display strings where
        ''' missing values become "" or "--".
        ''' </summary>
        Private Function GetDados(pkMatricula As Integer, idAluno As Integer, idTurma As Integer, periodo As Integer, anoLectivo As Integer, pkNivelEnsino As Integer) As List(Of Formula)
            Dim turma As New Turma(idTurma)
            Dim dtDisciplinas = DaDisciplinas(idAluno, idTurma)

            Dim lstFormulas As New List(Of Formula)

            Dim service As New MatriculasNovoLayoutService
            Dim sProf As New EnsinoSecundario.ProfessorService
            Dim sPda As New PDAsService
            Dim sService As New ProfessorService
            Dim lParametros As New List(Of DTOSintesesParametrosDominiosAvaliacao)
            ' Year keys of NivelEnsino.Secundario. Whether the class year is among them is checked
            ' three times in this method, and each check must give the same answer so that the
            ' list filled here is the one read later.
            Dim lAnosNE = (New UtilService).GetPKsAnosNiveisEscolares(NivelEnsino.Secundario)

            Dim lstDadosDisciplinasSecundario As New List(Of DTOMatriculaAlunosSecundario)
            Dim lstDadosDisciplinas As New List(Of DTOMatriculaAluno)

            ' Only one of the two lists is filled, and the other stays empty. Each list is read
            ' only in the branch that tested the same year condition.
            If lAnosNE.Contains(turma.Fk_Ano) Then
                Dim sMatricula As New EnsinoSecundario.MatriculasService
                lstDadosDisciplinasSecundario = sMatricula.DaDadosDisciplinasAluno(pkMatricula, idAluno, idTurma, DaListaDatasPeriodos(idTurma))
            Else
                Dim sMatricula As New MatriculasNovoLayoutService
                lstDadosDisciplinas = sMatricula.DaDadosDisciplinasMatriculaAluno(pkMatricula, anoLectivo, DaListaDatasPeriodos(idTurma), False)
            End If

            For Each r As DataRow In dtDisciplinas.Rows
                ' The enrollment key comes from the row, not from the pkMatricula parameter, so
                ' each subject uses the enrollment it was joined through.
                Dim pkMatriculaAluno = r.Try(Matricula.Columns.Pk_Matricula, 0)
                Dim pkDisciplina = r.Try(Disciplina.Columns.Pk_Disciplina, 0)
                Dim nome As String = r.Try(Disciplina.Columns.NomeExtenso, "")
                Dim pkGrupo As Integer = r.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)

                ' The returned tuple supplies Item2 as the grade, Item3 as its description and
                ' Item4 as the key passed to the domain-parameter lookups. Item1 is not used here.
                Dim notas = service.DaNotaAlineaDoAlunoEDisciplina(pkMatriculaAluno, pkDisciplina, periodo, pkGrupo)

                If lAnosNE.Contains(turma.Fk_Ano) Then
                    ' Reassigned on every subject, so one subject's domain ratings never carry
                    ' into the next.
                    lParametros = sProf.DaListaParametrosDominiosAvaliacaoSinteses(notas.Item4, periodo, anoLectivo, turma.Fk_Ano)
                Else
                    lParametros = sService.DaListaParametrosDominiosAvaliacaoSintesesPeriodo(notas.Item4, periodo, anoLectivo, turma.Fk_Ano)
                End If


                ' Attendance figures for this subject and period. Each count is later shown only
                ' when it is non-zero.
                Dim dadosPDAsFaltas = sPda.DaPDAsEFaltasAluno(anoLectivo, pkMatriculaAluno, pkDisciplina, periodo, True, False, pkGrupo, idTurma, False)

                ' Domains are found by name after trimming and removing "» ". For example, " »
                ' Empenhamento " trims to "» Empenhamento" and then becomes "Empenhamento", which
                ' matches. The comparison is exact, including accents and case. The first match
                ' wins, and a missing domain leaves its value and description empty.
                Dim dominioConhecimentos = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Competências/Conhecimentos")
                Dim dominioMetodo = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Métodos de Trabalho")
                Dim dominioEmpenhamento = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Empenhamento")
                Dim dominioAutonomia = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Autonomia/Responsabilidade")
                Dim dominioComportamento = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Comportamento")

                Dim valorConhecimentos As String = If(dominioConhecimentos Is Nothing, "", dominioConhecimentos.Valor_Avaliacao)
                Dim valorMetodo As String = If(dominioMetodo Is Nothing, "", dominioMetodo.Valor_Avaliacao)
                Dim valorEmpenhamento As String = If(dominioEmpenhamento Is Nothing, "", dominioEmpenhamento.Valor_Avaliacao)
                Dim valorAutonomia As String = If(dominioAutonomia Is Nothing, "", dominioAutonomia.Valor_Avaliacao)
                Dim valorComportamento As String = If(dominioComportamento Is Nothing, "", dominioComportamento.Valor_Avaliacao)

                ' cif is set only in the secundário branch. In the other branch it stays "" and is
                ' shown as "--".
                Dim cif As String = ""
                Dim cfd As String = ""

                If lAnosNE.Contains(turma.Fk_Ano) Then
                    lParametros = sProf.DaListaParametrosDominiosAvaliacaoSinteses(notas.Item4, periodo, anoLectivo, turma.Fk_Ano)

                    ' Finds this subject's enrollment data by student, subject and optional group.
                    ' All three must match, so a subject taken in a different group yields Nothing
                    ' and keeps the "" defaults.
                    Dim notasMatricula = lstDadosDisciplinasSecundario.FirstOrDefault(Function(x)
                                                                                          Return x.Fk_Aluno = idAluno AndAlso x.Fk_Disciplina = pkDisciplina AndAlso x.Pk_GrpOpcaoDisciplinar = pkGrupo
                                                                                      End Function)
                    If notasMatricula IsNot Nothing Then
                        ' CIF is converted with ToString, so a numeric 0 becomes "0", which the
                        ' check below shows as "--".
                        cif = notasMatricula.CIF.ToString
                        cfd = notasMatricula.CFD
                    End If
                Else
                    lParametros = sService.DaListaParametrosDominiosAvaliacaoSintesesPeriodo(notas.Item4, periodo, anoLectivo, turma.Fk_Ano)
                    Dim notasMatriculaAluno = lstDadosDisciplinas.FirstOrDefault(Function(x)
                                                                                     Return x.FK_Aluno = idAluno AndAlso x.FK_Disciplina = pkDisciplina AndAlso x.FK_GrupoOpcaoDisciplinar = pkGrupo
                                                                                 End Function)
                    If notasMatriculaAluno IsNot Nothing Then
                        Dim eService As New ExamesService
                        ' The final subject grade is worked out from the first- and second-phase
                        ' exam grades, the external-student flag, the level, the year and the
                        ' enrollment, subject and group keys. A result of "" or "-1" is shown as
                        ' "--".
                        cfd = eService.GetFinalScoreByMatricula(notasMatriculaAluno.NotaExame, notasMatriculaAluno.NotaExame2Fase, False, pkNivelEnsino, notasMatriculaAluno.Aluno_Externo, anoLectivo, notasMatriculaAluno.FK_Matricula, notasMatriculaAluno.FK_Disciplina, notasMatriculaAluno.FK_GrupoOpcaoDisciplinar)
                        If cfd.IsIn("", "-1") Then
                            cfd = "--"
                        End If
                    End If
                End If

                ' A blank or "0" internal grade is shown as "--".
                If String.IsNullOrWhiteSpace(cif) OrElse cif = "0" Then
                    cif = "--"
                End If

                ' Covers the secundário branch, where CFD is copied without the "-1" replacement
                ' that the other branch applies.
                If String.IsNullOrWhiteSpace(cfd) Then
                    cfd = "--"
                End If

                Dim descConhecimentos = If(dominioConhecimentos Is Nothing, "", dominioConhecimentos.Descricao_Avaliacao)
                Dim descMetodo = If(dominioMetodo Is Nothing, "", dominioMetodo.Descricao_Avaliacao)
                Dim descEmpenhamento = If(dominioEmpenhamento Is Nothing, "", dominioEmpenhamento.Descricao_Avaliacao)
                Dim descAutonomia = If(dominioAutonomia Is Nothing, "", dominioAutonomia.Descricao_Avaliacao)
                Dim descComportamento = If(dominioComportamento Is Nothing, "", dominioComportamento.Descricao_Avaliacao)

                ' A maximum of 0 leaves the absence limit blank.
                Dim maxFaltasDisciplina = r.Try(OfertaCurricular.Columns.MaximoFaltas, 0)

                ' Every count field uses the same rule: zero gives "" and any other value gives
                ' its ToString. Grade and description come straight from the tuple, without the
                ' "--" substitution.
                lstFormulas.Add(New Formula() With {
                                .Classificacao = notas.Item2,
                                .DescricaoClassificacao = notas.Item3,
                                .Disciplina = nome,
                                .AutResponsabilidade = valorAutonomia,
                                .CompConhecimento = valorConhecimentos,
                                .Empenho = valorEmpenhamento,
                                .MeTrabalhos = valorMetodo,
                                .A_Previstas = If(dadosPDAsFaltas.AulasPrevistas = 0, "", dadosPDAsFaltas.AulasPrevistas.ToString),
                                .A_Dadas = If(dadosPDAsFaltas.AulasDadas = 0, "", dadosPDAsFaltas.AulasDadas.ToString),
                                .A_Assistidas = If(dadosPDAsFaltas.AulasAssistidas = 0, "", dadosPDAsFaltas.AulasAssistidas.ToString),
                                .F_Injustificadas = If(dadosPDAsFaltas.FaltasInjustificadasEDisciplinares = 0, "", dadosPDAsFaltas.FaltasInjustificadasEDisciplinares.ToString),
                                .Limite_FI = If(maxFaltasDisciplina = 0, "", maxFaltasDisciplina.ToString),
                                .Comportamento = valorComportamento,
                                .DescAutResponsabilidade = descAutonomia,
                                .DescCompConhecimento = descConhecimentos,
                                .DescMeTrabalhos = descMetodo,
                                .DescComportamento = descComportamento,
                                .DescEmpenho = descEmpenhamento,
                                .F_Material = If(dadosPDAsFaltas.FaltasMaterial = 0, "", dadosPDAsFaltas.FaltasMaterial.ToString),
                               .F_TPC = If(dadosPDAsFaltas.FaltasTPC = 0, "", dadosPDAsFaltas.FaltasTPC.ToString),
                               .ClassificacaoFinalDisciplina = cfd,
                               .ClassificacaoInternaFinal = cif
                               })
            Next

            Return lstFormulas
        End Function

        ''' <summary>
        ''' Same flow as GetDados for an interim assessment. The grade, domain parameters and
        ''' attendance come from the interim variants of the same services, and the parameter list
        ''' is fetched once per subject. The CIF and CFD logic, the "--" rules and the Formula
        ''' layout match GetDados, so a change to either method usually needs the same change in the
        ''' other.
        ''' </summary>
        Private Function GetDadosIntercalares(pkMatricula As Integer, idAluno As Integer, idTurma As Integer, periodo As Integer, anoLectivo As Integer, pkNivelEnsino As Integer) As List(Of Formula)
            Dim turma As New Turma(idTurma)
            Dim dtDisciplinas = DaDisciplinas(idAluno, idTurma)

            Dim lstFormulas As New List(Of Formula)

            Dim service As New MatriculasNovoLayoutService
            Dim sProf As New EnsinoSecundario.ProfessorService
            Dim sPda As New PDAsService
            Dim sService As New ProfessorService
            Dim lParametros As New List(Of DTOSintesesParametrosDominiosAvaliacao)
            Dim lAnosNE = (New UtilService).GetPKsAnosNiveisEscolares(NivelEnsino.Secundario)

            Dim lstDadosDisciplinasSecundario As New List(Of DTOMatriculaAlunosSecundario)
            Dim lstDadosDisciplinas As New List(Of DTOMatriculaAluno)

            ' Enrollment data and period dates are fetched the same way as for the final
            ' assessment. Only the per-subject grade and domain sources differ.
            If lAnosNE.Contains(turma.Fk_Ano) Then
                Dim sMatricula As New EnsinoSecundario.MatriculasService
                lstDadosDisciplinasSecundario = sMatricula.DaDadosDisciplinasAluno(pkMatricula, idAluno, idTurma, DaListaDatasPeriodos(idTurma))
            Else
                Dim sMatricula As New MatriculasNovoLayoutService
                lstDadosDisciplinas = sMatricula.DaDadosDisciplinasMatriculaAluno(pkMatricula, anoLectivo, DaListaDatasPeriodos(idTurma), False)
            End If


            For Each r As DataRow In dtDisciplinas.Rows
                Dim pkMatriculaAluno = r.Try(Matricula.Columns.Pk_Matricula, 0)
                Dim pkDisciplina = r.Try(Disciplina.Columns.Pk_Disciplina, 0)
                Dim nome As String = r.Try(Disciplina.Columns.NomeExtenso, "")
                Dim pkGrupo As Integer = r.Try(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)

                ' Interim grade tuple, read the same way as in GetDados: Item2 grade, Item3
                ' description, Item4 parameter key.
                Dim notas = service.DaNotaAlineaDoAlunoEDisciplinaIntercalar(pkMatriculaAluno, pkDisciplina, periodo, pkGrupo)

                If lAnosNE.Contains(turma.Fk_Ano) Then
                    lParametros = sProf.DaListaParametrosDominiosAvaliacaoSintesesIntercalares(notas.Item4, periodo, anoLectivo, turma.Fk_Ano)
                Else
                    lParametros = sService.DaListaParametrosDominiosAvaliacaoSintesesIntercalres(notas.Item4, periodo, anoLectivo, turma.Fk_Ano)
                End If

                ' The interim attendance call takes no academic year or class argument and has
                ' fewer flags than the final one.
                Dim dadosPDAsFaltas = sPda.DaPDAsEFaltasIntercalarAluno(pkMatriculaAluno, pkDisciplina, periodo, True, pkGrupo)

                ' Same name matching as in GetDados. A domain name that differs in accent, case or
                ' wording is not found and shows as empty.
                Dim dominioConhecimentos = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Competências/Conhecimentos")
                Dim dominioMetodo = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Métodos de Trabalho")
                Dim dominioEmpenhamento = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Empenhamento")
                Dim dominioAutonomia = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Autonomia/Responsabilidade")
                Dim dominioComportamento = lParametros.FirstOrDefault(Function(x) x.Nome_Dominio.Trim().Replace("» ", "") = "Comportamento")

                Dim valorConhecimentos As String = If(dominioConhecimentos Is Nothing, "", dominioConhecimentos.Valor_Avaliacao)
                Dim valorMetodo As String = If(dominioMetodo Is Nothing, "", dominioMetodo.Valor_Avaliacao)
                Dim valorEmpenhamento As String = If(dominioEmpenhamento Is Nothing, "", dominioEmpenhamento.Valor_Avaliacao)
                Dim valorAutonomia As String = If(dominioAutonomia Is Nothing, "", dominioAutonomia.Valor_Avaliacao)
                Dim valorComportamento As String = If(dominioComportamento Is Nothing, "", dominioComportamento.Valor_Avaliacao)

                Dim cif As String = ""
                Dim cfd As String = ""

                ' No parameter refetch happens here; the domain values above are the ones used.
                If lAnosNE.Contains(turma.Fk_Ano) Then
                    Dim notasMatricula = lstDadosDisciplinasSecundario.FirstOrDefault(Function(x)
                                                                                          Return x.Fk_Aluno = idAluno AndAlso x.Fk_Disciplina = pkDisciplina AndAlso x.Pk_GrpOpcaoDisciplinar = pkGrupo
                                                                                      End Function)
                    If notasMatricula IsNot Nothing Then
                        cif = notasMatricula.CIF.ToString
                        cfd = notasMatricula.CFD
                    End If
                Else
                    Dim notasMatriculaAluno = lstDadosDisciplinas.FirstOrDefault(Function(x)
                                                                                     Return x.FK_Aluno = idAluno AndAlso x.FK_Disciplina = pkDisciplina AndAlso x.FK_GrupoOpcaoDisciplinar = pkGrupo
                                                                                 End Function)
                    If notasMatriculaAluno IsNot Nothing Then
                        Dim eService As New ExamesService
                        cfd = eService.GetFinalScoreByMatricula(notasMatriculaAluno.NotaExame, notasMatriculaAluno.NotaExame2Fase, False, pkNivelEnsino, notasMatriculaAluno.Aluno_Externo, anoLectivo, notasMatriculaAluno.FK_Matricula, notasMatriculaAluno.FK_Disciplina, notasMatriculaAluno.FK_GrupoOpcaoDisciplinar)
                        If cfd.IsIn("", "-1") Then
                            cfd = "--"
                        End If
                    End If
                End If

                ' With a blank CIF in the non-secundário branch, the result is always "--" there.
                If String.IsNullOrWhiteSpace(cif) OrElse cif = "0" Then
                    cif = "--"
                End If

                If String.IsNullOrWhiteSpace(cfd) Then
                    cfd = "--"
                End If

                Dim descConhecimentos = If(dominioConhecimentos Is Nothing, "", dominioConhecimentos.Descricao_Avaliacao)
                Dim descMetodo = If(dominioMetodo Is Nothing, "", dominioMetodo.Descricao_Avaliacao)
                Dim descEmpenhamento = If(dominioEmpenhamento Is Nothing, "", dominioEmpenhamento.Descricao_Avaliacao)
                Dim descAutonomia = If(dominioAutonomia Is Nothing, "", dominioAutonomia.Descricao_Avaliacao)
                Dim descComportamento = If(dominioComportamento Is Nothing, "", dominioComportamento.Descricao_Avaliacao)

                Dim maxFaltasDisciplina = r.Try(OfertaCurricular.Columns.MaximoFaltas, 0)

                ' Field-for-field the same mapping as in GetDados, so both report modes produce
                ' rows of identical shape.
                lstFormulas.Add(New Formula() With {
                                .Classificacao = notas.Item2,
                                .DescricaoClassificacao = notas.Item3,
                                .Disciplina = nome,
                                .AutResponsabilidade = valorAutonomia,
                                .CompConhecimento = valorConhecimentos,
                                .Empenho = valorEmpenhamento,
                                .MeTrabalhos = valorMetodo,
                                .A_Previstas = If(dadosPDAsFaltas.AulasPrevistas = 0, "", dadosPDAsFaltas.AulasPrevistas.ToString),
                                .A_Dadas = If(dadosPDAsFaltas.AulasDadas = 0, "", dadosPDAsFaltas.AulasDadas.ToString),
                                .A_Assistidas = If(dadosPDAsFaltas.AulasAssistidas = 0, "", dadosPDAsFaltas.AulasAssistidas.ToString),
                                .F_Injustificadas = If(dadosPDAsFaltas.FaltasInjustificadasEDisciplinares = 0, "", dadosPDAsFaltas.FaltasInjustificadasEDisciplinares.ToString),
                                .Limite_FI = If(maxFaltasDisciplina = 0, "", maxFaltasDisciplina.ToString),
                                .Comportamento = valorComportamento,
                                .DescAutResponsabilidade = descAutonomia,
                                .DescCompConhecimento = descConhecimentos,
                                .DescMeTrabalhos = descMetodo,
                                .DescComportamento = descComportamento,
                                .DescEmpenho = descEmpenhamento,
                                .F_Material = If(dadosPDAsFaltas.FaltasMaterial = 0, "", dadosPDAsFaltas.FaltasMaterial.ToString),
                                .F_TPC = If(dadosPDAsFaltas.FaltasTPC = 0, "", dadosPDAsFaltas.FaltasTPC.ToString),
                                .ClassificacaoFinalDisciplina = cfd,
                                .ClassificacaoInternaFinal = cif
                               })
            Next

            Return lstFormulas
        End Function

        ''' <summary>
        ''' Entry point. It resolves the student's enrollment and class for the year, builds the
        ''' subject rows and the global appraisal from the final or interim sources according to
        ''' isAvaliacaoFinal, assembles a legend of ratings and header texts, and returns the filled
        ''' report.
        ''' </summary>
        Public Function Generate(periodo As Integer, idAluno As Integer, anoLetivo As Integer, isAvaliacaoFinal As Boolean) As Telerik.Reporting.Report
            Dim ServiceMatricula As New MatriculasNovoLayoutService
            ' Supplies the enrollment key, class key and level key used by every later call.
            Dim dadosMatricula = ServiceMatricula.DaMatriculaETurma(idAluno, anoLetivo, False)

            Dim sProf As New ProfessorService
            Dim sTurma As New TurmaService
            Dim serviceAluno As New GalmelioDal.DALIDENT.IdentAluno(idAluno)
            Dim formulas As List(Of Formula)
            If isAvaliacaoFinal Then
                formulas = GetDados(dadosMatricula.Pk_Matricula, idAluno, dadosMatricula.Pk_Turma, periodo, anoLetivo, dadosMatricula.Fk_NivelEnsino)
            Else
                formulas = GetDadosIntercalares(dadosMatricula.Pk_Matricula, idAluno, dadosMatricula.Pk_Turma, periodo, anoLetivo, dadosMatricula.Fk_NivelEnsino)
            End If

            Dim apreciacao As String = ""

            If isAvaliacaoFinal Then
                ' The global appraisal text comes from the pedagogical team record of this
                ' enrollment and period, using the interim record when isAvaliacaoFinal is false.
                apreciacao = sProf.DaEquipaPedagogicaSinteses(dadosMatricula.Pk_Matricula, periodo).ApreciacaoGlobal
            Else
                apreciacao = sProf.DaEquipaPedagogicaSintesesIntercalar(dadosMatricula.Pk_Matricula, periodo).ApreciacaoGlobal
            End If

            ' Builds a legend of "value - description" entries: five per row, one for each domain,
            ' then one for each row whose grade is not numeric. A row with 3 subjects yields 15
            ' domain entries before filtering.
            Dim formulaParametros As New List(Of String)
            formulaParametros.AddRange(formulas.Select(Function(x) x.AutResponsabilidade & " - " & x.DescAutResponsabilidade).ToList())
            formulaParametros.AddRange(formulas.Select(Function(x) x.Comportamento & " - " & x.DescComportamento).ToList())
            formulaParametros.AddRange(formulas.Select(Function(x) x.Empenho & " - " & x.DescEmpenho).ToList())
            formulaParametros.AddRange(formulas.Select(Function(x) x.CompConhecimento & " - " & x.DescCompConhecimento).ToList())
            formulaParametros.AddRange(formulas.Select(Function(x) x.MeTrabalhos & " - " & x.DescMeTrabalhos).ToList())
            ' Numeric grades such as "14" are left out, so only non-numeric grades get a
            ' description in the legend.
            formulaParametros.AddRange(formulas.Where(Function(x) Not IsNumeric(x.Classificacao)).Select(Function(x) x.Classificacao & " - " & x.DescricaoClassificacao).ToList())
            ' A domain that was not found has value and description "", which gives " - ". That
            ' trims to "-" and is removed. An entry with a value but an empty description, such as
            ' "X - ", trims to "X -" and stays.
            formulaParametros.RemoveAll(Function(x) x.Trim = "-")

            ' Copies each row into the report's own Formula type. Descriptions are not copied, so
            ' they reach the report only through the legend string.
            Dim formularios As New List(Of Relatorios.Alunos.EB173_Ralnetra.Formula)
            For Each f In formulas
                formularios.Add(New Relatorios.Alunos.EB173_Ralnetra.Formula() With {
                                .A_Dadas = f.A_Dadas,
                                .A_Previstas = f.A_Previstas,
                                .A_Assistidas = f.A_Assistidas,
                                .AutResponsabilidade = f.AutResponsabilidade,
                                .Classificacao = f.Classificacao,
                                .Comportamento = f.Comportamento,
                                .Disciplina = f.Disciplina,
                                .Empenho = f.Empenho,
                                .CompConhecimento = f.CompConhecimento,
                                .MeTrabalhos = f.MeTrabalhos,
                                .F_Injustificadas = f.F_Injustificadas,
                                .Limite_FI = f.Limite_FI,
                                .ClassificacaoInternaFinal = f.ClassificacaoInternaFinal,
                                .ClassificacaoFinalDisciplina = f.ClassificacaoFinalDisciplina,
                                .F_Material = f.F_Material,
                                .F_TPC = f.F_TPC
                                })
            Next

            Dim fkAno = sTurma.GetFKAnoDaTurma(dadosMatricula.Pk_Turma)

            Dim apresentarTextoApreciacaoGlobalNegativa As Boolean = False
            Dim apresentarTextoApreciacaoGlobalPositiva As Boolean = False

            ' The appraisal texts apply only to a final assessment of period 3. Year keys 13, 15
            ' and 16 enable the negative text, and only 15 and 16 enable the positive one, so year
            ' 13 gets the negative text alone.
            If isAvaliacaoFinal AndAlso periodo = 3 Then
                apresentarTextoApreciacaoGlobalNegativa = fkAno.IsIn(13, 15, 16)
                apresentarTextoApreciacaoGlobalPositiva = fkAno.IsIn(15, 16)
            End If

            Dim cTag As String = "EB173"
            Dim cNome As String = serviceAluno.Nome
            Dim cProcesso As String = serviceAluno.NumeroProcesso.ToString()
            Dim cTurma As String = sTurma.DaDesignacaoTurma(dadosMatricula.Pk_Turma)
            ' Normalizes the year label to end in ".º". For example, "10º" becomes "10" and then
            ' "10.º".
            Dim cAnoTurma As String = sTurma.DaNomeAnoTurma(dadosMatricula.Pk_Turma).Replace("º", "") & ".º"
            Dim cPeriodo As String = periodo.ToStringPeriodo(False)
            ' A year value Y is shown as "Y/Y+1".
            Dim ano As String = anoLetivo & "/" & (anoLetivo + 1)
            Dim ApreciacaoGlobal As String = apreciacao

            ' The legend is de-duplicated and sorted before being joined with single spaces, so
            ' identical entries from several subjects appear once. The last argument is True only
            ' when the student's Sexo equals "m", ignoring case.
            Dim relatorio = New Relatorios.Alunos.EB173_Ralnetra.Relatorio(cTag, cNome, cProcesso, cTurma, cAnoTurma, cPeriodo, ano, String.Join(" ", formulaParametros.Distinct() _
                                                                                                             .OrderBy(Function(x) x)),
                                                                                                                ApreciacaoGlobal, apresentarTextoApreciacaoGlobalNegativa, apresentarTextoApreciacaoGlobalPositiva,
                                                                    String.Equals(serviceAluno.Sexo, "m", StringComparison.InvariantCultureIgnoreCase))

            ' The copied rows are added as the report's data source before SetToReport is called
            ' and the report is returned.
            relatorio.AddSource(formularios)
            relatorio.SetToReport()
            Return relatorio
        End Function
    End Class
End Namespace
