' Reads a class's enrolment and curriculum data and turns it into DTO lists, dictionaries or a
' DataTable for display. The student and discipline listings follow the same pattern: build one
' query over the enrolment and curricular-offer tables, load lookup dictionaries once from the
' distinct keys in the result, then walk the rows to build DTOs.
' DaListaDisciplinasEModulosTurmaOuDT wraps DaListaDisciplinasTurmaOuDT and, for module-based
' classes, expands each discipline into one entry per module. Smaller helpers label classes with
' abbreviated year names, resolve the director's name, test for PIEF or AEC enrolments, and mark a
' class's enrolments as PIEF in one batch save.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack.Text

Namespace EnsinoBasico

    Partial Public Class TurmaServiceNovoLayout

        ''' <summary>
        ''' Returns one DTO per enrolment that has a line in the given discipline offered to
        ''' pkTurma. The filter is on the offer's class, not the enrolment's class, so students
        ''' enrolled in another class who take this discipline in pkTurma are included; the loop
        ''' handles them separately. An empty pksOfertaTurno means every turn of the offer is
        ''' included.
        ''' </summary>
        Public Function DaListaAlunosTurmaDisciplina(pkTurma As Integer, pkDisciplina As Integer, pksOfertaTurno As List(Of Integer), Optional artistico As Boolean = False) As List(Of TalroZo.DALDTOs.DTOAlunoDaTurmaEDisciplina)
            Dim listaAlunos As New List(Of TalroZo.DALDTOs.DTOAlunoDaTurmaEDisciplina)
            Dim turmaAtual As New InovarDal.DALENSINOBASICO.Turma(pkTurma)

            ' DISTINCT applies to the whole row, so one enrolment can still come back as several
            ' rows (for example, one per DistribuicaoCurricular row). The loop keeps only the
            ' first. Each alias here must match the name read later with row.Try.
            Dim strSql = DB.Select(
                "DISTINCT " & Matricula.Columns.Pk_Matricula,
                Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                Matricula.Columns.NumeroOrdemTurma & " NumeroOrdemTurma",
                Matricula.Columns.Fk_SituacaoDaMatricula & " Fk_SituacaoMatricula",
                Matricula.Columns.DataMatricula & " DataMatricula",
                Matricula.Columns.DataSituacaoDaMatricula & " DataSituacaoDaMatricula",
                Matricula.Columns.AlunoPIEF & " PIEF",
                Matricula.Columns.AlunoComNEE & " NEE",
                Matricula.Fk_TurmaColumn.QualifiedName & " FK_TurmaNaMatricula",
                LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoDisciplina",
                LinhaMatricula.Columns.DataSituacao & " DataSituacao",
                LinhaMatricula.Columns.TransitaAno & " TransitaAno",
                LinhaMatricula.Columns.Pk_LinhaMatricula & " Pk_LinhaMatricula",
                OfertaCurricular.Fk_TurmaColumn.QualifiedName & " Fk_Turma",
                MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaCurricular",
                DistribuicaoCurricular.Columns.Fk_TipoAvaliacao & " Fk_TipoAvaliacao",
                Matricula.Columns.Fk_Nivel & " FK_Nivel",
                Matricula.Columns.Cei & " CEI",
                Matricula.Columns.CurriculoAlternativo & " CurriculoAlternativo",
                LinhaMatricula.Columns.Grau & " Grau").From(Matricula.Schema).BuildSqlStatement

            ' The joins and the WHERE clause are appended as text after the built SELECT ... FROM
            ' Matricula statement, so they must stay in this order after BuildSqlStatement.
            strSql &= " INNER JOIN " & Tables.LinhaMatricula & " ON " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Columns.Fk_Matricula
            strSql &= " INNER JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno
            strSql &= " INNER JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular
            strSql &= " INNER JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Columns.Pk_MatrizCurricular
            strSql &= " INNER JOIN " & Tables.DistribuicaoCurricular & " ON " & MatrizCurricular.Columns.Pk_MatrizCurricular & " = " & DistribuicaoCurricular.Fk_MatrizCurricularColumn.QualifiedName

            strSql &= " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " & MatrizCurricular.Columns.Fk_Disciplina & " = @pkDisciplina "
            ' The turn filter is only added when turns were passed. Without it, rows for all turns
            ' of the matching offers are returned.
            If pksOfertaTurno.Count > 0 Then strSql &= " And " & OfertaTurno.Columns.Pk_OfertaTurno & " IN " & TalroZo.GLOBAL_.UtilService.BuildIN(pksOfertaTurno, "")
            ' In artistic mode, only lines whose TransitaAno is null or 0 are kept.
            If artistico Then strSql &= " AND isnull(" & LinhaMatricula.Columns.TransitaAno & ", 0) =0"

            Dim util As New TalroZo.GLOBAL_.UtilService
            Dim calcAver As New Angola.CalculoDeAverbamentosAngola
            ' This is a per-level flag table for the class. Below, it switches the "transita"
            ' value to the Angola averbamento calculation.
            Dim tiposEnsinoTurma = VerificaAnoTurmaPelaTurma(pkTurma)

            ' Only pkTurma and pkDisciplina are bound as parameters. The IN list is already part
            ' of the SQL text.
            Dim dt = Q(BdItem.EnsinoBasico, strSql, Parameter("pkTurma", pkTurma), Parameter("pkDisciplina", pkDisciplina))
            ' Student identities are fetched once for all distinct students, so the loop does not
            ' query per row.
            Dim hashAluno = UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))
            ' Enrolment situations and discipline-line situations are looked up in the same
            ' dictionary, so it is built from the union of both id columns.
            Dim hashSituacao = UtilService.HashSituacao(dt.Distinct("Fk_SituacaoMatricula").Concat(dt.Distinct("Fk_SituacaoDisciplina")))

            For Each row As DataRow In dt.Rows
                Dim matr = row.Try("PK_Matricula", 0)
                ' Only the first row for each enrolment produces a DTO. Exists scans the list
                ' linearly, so cost grows with the square of the row count.
                If listaAlunos.Exists(Function(aula) aula.Fk_Matricula = matr) Then Continue For

                Dim fkAluno = row.Try("Fk_Aluno", 0)
                Dim aluno = hashAluno(fkAluno)
                Dim fkSituacao = row.Try("Fk_SituacaoMatricula", 0)
                Dim situacao = hashSituacao(fkSituacao)

                Dim fkSituacaoDisciplina = row.Try("Fk_SituacaoDisciplina", 0)
                Dim situacaoDisciplina = hashSituacao(fkSituacaoDisciplina)

                Dim numOrdem = row.Try("NumeroOrdemTurma", 0)

                Dim fkTurmaNaMatricula = row.Try("FK_TurmaNaMatricula", 0)
                ' The enrolment belongs to a different class than the one being listed. Its
                ' ordinal in pkTurma comes from the MatriculaSecundarioExtra record for this class
                ' and enrolment. If there is no such record, the enrolment's own NumeroOrdemTurma
                ' is kept.
                If pkTurma <> fkTurmaNaMatricula Then

                    Dim matSecExt = DB.Select().From(MatriculaSecundarioExtra.Schema) _
                        .Where(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                        .And(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(matr) _
                        .ExecuteSingle(Of MatriculaSecundarioExtra)()

                    If Not matSecExt Is Nothing Then
                        numOrdem = matSecExt.Numeracao
                    End If
                End If

                Dim transita = row.Try(Of Boolean)("TransitaAno", False)

                ' For classes at the Angola level, the stored TransitaAno is ignored. Instead,
                ' "transita" is true only when the third-moment averbamento for this enrolment and
                ' class equals Transita.
                If tiposEnsinoTurma.Item(NivelEnsino.Angola) = True Then
                    transita = (calcAver.GetAverbamento(matr, pkTurma, Angola.MomentoAverbamento.terceiro, Angola.AverbAngola.Vazio) = Angola.AverbAngola.Transita)
                End If

                ' The DTO constructor is positional, so argument order matters.
                ' DataSituacaoDaMatricula is read twice: once as a string defaulting to "", and
                ' once as a date defaulting to 1 Jan 1900. The discipline situation abbreviation
                ' falls back to "".
                listaAlunos.Add(New TalroZo.DALDTOs.DTOAlunoDaTurmaEDisciplina(fkAluno, aluno.Nome,
                                                                                      matr, aluno.NumeroProcesso,
                                                                                      numOrdem, fkSituacao,
                                                                                      situacao.Abreviatura,
                                                                                      transita,
                                                                                      row.Try("Pk_LinhaMatricula", 0),
                                                                                      pkTurma, fkSituacaoDisciplina, util.TryGetValue(situacaoDisciplina.Abreviatura, ""), row.Try("DataSituacao", ""),
                                                                                      row.Try("Fk_TipoAvaliacao", 0),
                                                                                      row.Try("DataMatricula", ""),
                                                                                      row.Try("DataSituacaoDaMatricula", ""),
                                                                                      row.Try("PIEF", False),
                                                                                      row.Try("NEE", False),
                                                                                      row.Try("Fk_Disciplina", 0),
                                                                                      row.Try("FK_Nivel", 0),
                                                                                      row.Try("CurriculoAlternativo", False),
                                                                                      row.Try("CEI", False),
                                                                                      row.Try("Fk_GrupoOpcaoDisciplinar", 0),
                                                                                      row.Try("DataSituacaoDaMatricula", New DateTime(1900, 1, 1)),
                                                                                      situacao.Descricao,
                                                                                      row.Try(Of Integer)("Grau", 0)))
            Next

            Return listaAlunos
        End Function

        ''' <summary>
        ''' Maps each class pk found in Turma to whether its school year's Fk_NivelEnsino equals 1.
        ''' Pks that match no class get no entry in the result.
        ''' </summary>
        Public Function VerificaTurmasPreEscolar(lPksTurma As List(Of Integer)) As Dictionary(Of Integer, Boolean)
            Dim retorno As New Dictionary(Of Integer, Boolean)

            Dim dt = DB.Select(Turma.Columns.Fk_Ano & " AS Fk_Ano", Turma.Columns.Pk_Turma & " AS Pk_Turma").From(Turma.Schema) _
                        .Where(Turma.Columns.Pk_Turma).In(lPksTurma).ExecuteDataSet.Tables(0)

            ' School-year records are loaded once for the distinct Fk_Ano values, then indexed per
            ' row.
            Dim hashNomeAnoEscolar = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))

            For Each row As DataRow In dt.Rows
                retorno(CInt(row!Pk_Turma)) = hashNomeAnoEscolar(CInt(row!Fk_Ano)).Fk_NivelEnsino = 1
            Next

            Return retorno
        End Function

        ''' <summary>
        ''' Builds a label per class from the year's short name with " ano" removed, a dash, and the
        ''' designation. For example, "7º ano" and "B" give "7º-B". The Replace is case-sensitive.
        ''' </summary>
        Public Function DaNomeTurmasComAno(lPksTurma As List(Of Integer)) As Dictionary(Of Integer, String)
            Dim retorno As New Dictionary(Of Integer, String)

            Dim dt = DB.Select(Turma.Columns.Fk_Ano & " AS Fk_Ano", Turma.Columns.Pk_Turma & " AS Pk_Turma", Turma.Columns.Designacao & " AS Designacao").From(Turma.Schema) _
                        .Where(Turma.Columns.Pk_Turma).In(lPksTurma).ExecuteDataSet.Tables(0)

            Dim hashNomeAnoEscolar = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))

            For Each row As DataRow In dt.Rows
                Dim anoAbreviado = hashNomeAnoEscolar(CInt(row!Fk_Ano)).NomeAbreviadoParaTurma.Replace(" ano", "")
                retorno(CInt(row!Pk_Turma)) = anoAbreviado & "-" & CStr(row!Designacao)
            Next

            Return retorno
        End Function

        ''' <summary>
        ''' Module-based classes are Vocacional ones, or CEF ones where ServiceCEF reports UFCD use.
        ''' Any other class gets the plain discipline list unchanged.
        ''' </summary>
        Public Function DaListaDisciplinasEModulosTurmaOuDT(pkTurma As Integer, pkProfDT As Integer, aulaConjunta As Boolean) As List(Of TalroZo.DALDTOs.DTODisciplina)
            Dim tiposEnsinoTurma = VerificaAnoTurmaPelaTurma(pkTurma)

            Dim flgTurmaEUsaModulos = (tiposEnsinoTurma.Item(NivelEnsino.Vocacional) OrElse
                                       (tiposEnsinoTurma.Item(NivelEnsino.CEF) AndAlso ServiceCEF.GetTurmaUsaUFCDs(pkTurma)))

            If Not flgTurmaEUsaModulos Then
                Return DaListaDisciplinasTurmaOuDT(pkTurma, pkProfDT, aulaConjunta)

            Else
                Dim lDisciplinas As New List(Of TalroZo.DALDTOs.DTODisciplina)
                Dim cursoService As New TalroZo.EnsinoBasico.Vocacional.CursoService

                Dim dis = DaListaDisciplinasTurmaOuDT(pkTurma, pkProfDT, aulaConjunta)

                ' For CEF classes, disciplines whose curricular matrix does not use UFCDs are kept
                ' first as whole entries.
                If tiposEnsinoTurma.Item(NivelEnsino.CEF) Then
                    lDisciplinas.AddRange(From x In dis Where ServiceCEF.GetDisciplinaUsaUFCDs(x.FK_MatrizCurricular) = False)
                End If

                ' This is always true inside this branch. Each discipline from the plain list is
                ' expanded here, one entry per module that ListarModulosDaMatriz returns. A
                ' discipline with no modules adds nothing in this step.
                If flgTurmaEUsaModulos Then
                    For Each d As TalroZo.DALDTOs.DTODisciplina In dis
                        For Each modulo In cursoService.ListarModulosDaMatriz(d.Pk_Disciplina, pkTurma)
                            ' The name becomes "NomeExtenso, N.º Mód.n", the module pk goes in the
                            ' slot that is 0 in the plain list, and the suffix argument is "". As
                            ' a result, group and turn markers are dropped from module entries.
                            lDisciplinas.Add(New TalroZo.DALDTOs.DTODisciplina(d.Pk_Disciplina, "{0}, N.º Mód.{1}".FormatWith(d.NomeExtenso, modulo.NumeroParaMostrar),
                                d.NomeReduzido, d.Sigla, d.Fk_GrupoOpcaoDisciplinar, d.Pk_OfertaCurricular, d.FK_OfertaTurno,
                                d.Turno, "", d.FK_TipoDisciplina, modulo.Pk_MatrizModuloVocacional, d.Componente))
                        Next
                    Next
                End If

                Return lDisciplinas
            End If

        End Function

        ''' <summary>
        ''' Returns one DTO per offer-turn of each discipline, in matrix order. Either the single
        ''' class or every class of a director is covered, depending on aulaConjunta. The left join
        ''' keeps disciplines with no type correspondence; for those, FK_TipoDisciplina falls back
        ''' to 0.
        ''' </summary>
        Public Function DaListaDisciplinasTurmaOuDT(pkTurma As Integer, pkProfDT As Integer, aulaConjunta As Boolean) As List(Of TalroZo.DALDTOs.DTODisciplina)
            Dim lDisciplinas As New List(Of TalroZo.DALDTOs.DTODisciplina)

            Dim qDisps = DB.Select(
                Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                Disciplina.Columns.NomeExtenso & " NomeExtenso",
                Disciplina.Columns.NomeReduzido & " NomeReduzido",
                Disciplina.Columns.Sigla & " Sigla",
                MatrizCurricular.Columns.Pk_MatrizCurricular & " Pk_MatrizCurricular",
                MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                MatrizCurricular.Columns.Categoria & " Componente",
                OfertaCurricular.Columns.Pk_OfertaCurricular & " Pk_OfertaCurricular",
                OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
                OfertaTurno.Columns.Numero & " Numero",
                CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina & " FK_TipoDisciplina"
            ).From(Disciplina.Schema) _
                .InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn) _
                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .LeftOuterJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn)

            ' Se for aula conjunta, a minha turma vai ser a da DT, logo tenho de fazer o join com turma para verificar
            ' qual é o idProfessor da DT dessa turma
            If aulaConjunta Then
                ' In joint-class mode, pkTurma is ignored. Offers from every class whose director
                ' is pkProfDT are returned.
                qDisps.InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                      .Where(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(pkProfDT)
            Else
                ' In normal mode, only pkTurma's offers are returned, and pkProfDT is ignored.
                qDisps.Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma)
            End If

            qDisps.OrderAsc({MatrizCurricular.Columns.Ordem})

            ' The table is disposed when the Using block ends, after all DTOs have been built.
            Using dtDisps = qDisps.ExecuteDataSet.Tables(0)

                ' The result is indexed by Pk_OfertaTurno. A True entry makes the row show its
                ' turn number in the suffix.
                Dim turnosTemDiciplinasMaisDeUmTurno = VerificaListaDisciplinasTeemTurno(dtDisps.Distinct("Pk_OfertaTurno"))

                ' Group-option records are loaded once for the distinct group ids. Rows with no
                ' group read as 0.
                Dim hashGrupoOpcao = UtilService.HashGrupoOpcaoDisciplinar(dtDisps.Distinct("Fk_GrupoOpcaoDisciplinar"))

                For Each row As DataRow In dtDisps.Rows
                    Dim nomeExtenso As String = row.Try("NomeExtenso", "")
                    Dim abr As String = "" ' Nome da OpcaoGrupoDisciplinar

                    Dim fkGrupoOpcao = row.Try("Fk_GrupoOpcaoDisciplinar", 0)
                    Dim fkOfertaTurno = row.Try("Pk_OfertaTurno", 0)

                    Dim grupoOpcao = hashGrupoOpcao(fkGrupoOpcao)
                    Dim fkTipoDisc = row.Try("FK_TipoDisciplina", 0)

                    ' Suffixes build up in this order. For example, group abbreviation "OP" and
                    ' turn 2 give " (OP) (T2)". The suffix is passed separately and is not merged
                    ' into nomeExtenso.
                    If grupoOpcao.Abreviatura <> "" Then
                        abr = " (" & grupoOpcao.Abreviatura & ")"
                    End If

                    Dim numTurno = row.Try("Numero", 0)
                    If turnosTemDiciplinasMaisDeUmTurno(fkOfertaTurno) = True Then
                        abr = abr & " (T" & numTurno & ")"
                    End If

                    Dim dtoDisciplina = New TalroZo.DALDTOs.DTODisciplina(row.Try("Pk_Disciplina", 0),
                                                          nomeExtenso,
                                                          row.Try("NomeReduzido", ""),
                                                          row.Try("Sigla", ""),
                                                          fkGrupoOpcao,
                                                          row.Try("Pk_OfertaCurricular", 0), fkOfertaTurno, numTurno, abr, fkTipoDisc, 0, row.Try("Componente"))

                    ' The matrix pk has no constructor slot, so it is set afterwards.
                    ' DaListaDisciplinasEModulosTurmaOuDT relies on it for the CEF UFCD check.
                    dtoDisciplina.FK_MatrizCurricular = row.Try("Pk_MatrizCurricular", 0)

                    lDisciplinas.Add(dtoDisciplina)
                Next
            End Using

            Return lDisciplinas

        End Function

        ''' <summary>
        ''' Returns the classes of the given school year where pkDT is director or sub-director.
        ''' AndExpression opens a new group, so the director/sub-director OR sits apart from the
        ''' year condition.
        ''' </summary>
        Public Function DaTurmasDirectorTurma(pkDT As Integer, anoLectivo As Integer) As DataTable
            Dim dt = DB.Select(Turma.Columns.Pk_Turma & " AS Pk_Turma", Turma.Columns.Designacao & " AS Designacao",
                               Turma.Columns.Fk_Ano & " AS Fk_Ano").From(Turma.Schema) _
                         .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                         .AndExpression(Turma.Columns.Fk_ProfessorDirectorTurma).IsEqualTo(pkDT) _
                         .Or(Turma.Columns.Fk_ProfessorSubDirectorTurma).IsEqualTo(pkDT) _
                         .ExecuteDataSet.Tables(0)

            Dim hashNomeAE = UtilService.HashNomeAnoEscolar(dt.Distinct(Of Integer)("Fk_Ano"))
            For Each row As DataRow In dt.Rows
                Dim nomeAnoEscola = hashNomeAE(CInt(row!Fk_Ano)).NomeAbreviadoParaTurma
                Dim nomeAnoCortado = Replace(nomeAnoEscola, " ano", "")
                ' Designacao is overwritten in place with the year-prefixed label, for example
                ' "8º-A". Callers receive the label, not the raw designation.
                row("Designacao") = nomeAnoCortado & "-" & CStr(row!Designacao)
                ' AcceptChanges clears the row state, so the relabelled table reports no pending
                ' modifications if it is later used with an adapter.
                row.AcceptChanges()
            Next

            dt.AcceptChanges()
            Return dt
        End Function

        ''' <summary>
        ''' Defaults to the full name.
        ''' </summary>
        Public Function DaNomeDT(pkTurma As Integer) As String
            Return DaNomeDT(pkTurma, False)
        End Function

        ''' <summary>
        ''' Loads the class to get its director. The short name comes from the professor-name
        ''' dictionary and is "" when there is no entry. The full name is read from the Professor
        ''' record.
        ''' </summary>
        Public Function DaNomeDT(pkTurma As Integer, usaNomeReduzido As Boolean) As String
            Dim pkProf = New Turma(pkTurma).Fk_ProfessorDirectorTurma

            If usaNomeReduzido = True Then
                Dim hashNomes = UtilService.HashNomesProfessores(New Integer() {pkProf}, usaNomeReduzido)
                Return Dictionaries.Try(Of Integer, String)(hashNomes, pkProf, "")
            Else
                Return New Professor(pkProf).Nome
            End If
        End Function

        ''' <summary>
        ''' True when at least one enrolment in the class has a nonzero AlunoPIEF. All matching pks
        ''' are loaded just to be counted.
        ''' </summary>
        Public Function VerificaSeHaAlunosComPiefNaTurma(pkTurma As Integer) As Boolean
            Dim query = DB.Select(Matricula.Columns.Pk_Matricula).From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(Matricula.Columns.AlunoPIEF).IsNotEqualTo(0)

            Dim dt = query.ExecuteDataSet.Tables(0)

            Return dt.Rows.Count > 0

        End Function

        ''' <summary>
        ''' Same test as the PIEF check, applied to the Aec column.
        ''' </summary>
        Public Function VerificaSeHaAlunosComAECNaTurma(pkTurma As Integer) As Boolean
            Dim query = DB.Select(Matricula.Columns.Pk_Matricula).From(Matricula.Schema) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(Matricula.Columns.Aec).IsNotEqualTo(0)

            Dim dt = query.ExecuteDataSet.Tables(0)

            Return dt.Rows.Count > 0
        End Function

        ''' <summary>
        ''' Marks each enrolment whose Fk_Turma is pkTurma as PIEF. NivelPIEF is filled from
        ''' Fk_Nivel only when it is 0, so an existing PIEF level is kept.
        ''' </summary>
        Public Sub GravaPIEFParaTodaTurma(pkTurma As Integer)
            Dim listaAGravar As New MatriculaCollection

            For Each item In (New MatriculaCollection).Where(Matricula.Columns.Fk_Turma, pkTurma).Load
                item.AlunoPIEF = True
                If item.NivelPIEF = 0 Then
                    item.NivelPIEF = item.Fk_Nivel
                End If
                listaAGravar.Add(item)
            Next

            ' Changes are saved together in one batch after all enrolments have been updated.
            listaAGravar.BatchSave()
        End Sub

    End Class

End Namespace
