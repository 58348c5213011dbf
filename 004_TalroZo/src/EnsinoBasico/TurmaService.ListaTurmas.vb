' Builds class-related lists from the school database through SubSonic's fluent query builder,
' reading each result through DataRows.Try, in most calls with a default value. The lists are the
' Turma and OfertaTurno pairs tied to a shift offer through a GrupoAulasConjunta group, a
' DTOTurmas for one class, its subjects and shifts, sibling classes by level or year, and student
' rows for EB133. Most methods first load a Turma by its key and then filter on its AnoLectivo or
' Fk_Ano. The two class-list methods only select and order Turma rows, then hand DTO building to a
' Get_ListaTurmas overload that takes the Turma list and a Boolean.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports SubSonic
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
Partial Public Class TurmaService

    ''' <summary>
    ''' Returns (Fk_Turma, Pk_OfertaTurno) pairs in three steps. It finds the group and professor of
    ''' the given shift, collects every shift that shares both in the same AnoLectivo, and then adds
    ''' the other shifts of the same OfertaCurricular.
    ''' </summary>
    Public Function DaListaConjuntoTurmasEOfertaTurnosDois(pkofertaturno As Integer, anoLetivo As Integer) As List(Of Tuple(Of Integer, Integer))
        Dim grupo As String = ""
        Dim professor As Integer = 0
        ' Only the first row is used, so any further distinct group and professor pairs for this
        ' shift are ignored. With no row, grupo stays "" and professor stays 0, and those values
        ' still drive the next query.
        Using dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & GrupoAulasConjunta.Columns.Grupo & " Grupo",
                                                   OfertaProfessor.Columns.Fk_Professor & " Fk_Professor"
                                                   ) _
           .From(OfertaCurricular.Schema) _
           .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
           .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
           .InnerJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn) _
           .Where(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkofertaturno).ExecuteDataSet.Tables(0)
            If dt.Rows.Count > 0 Then
                grupo = DataRows.Try(dt.Rows(0), "Grupo")
                professor = DataRows.Try(dt.Rows(0), "Fk_Professor", 0)
            End If
        End Using

        Dim ret As New List(Of Tuple(Of Integer, Integer))
        ' DISTINCT covers the pair of columns, so one Turma can appear several times with
        ' different shifts.
        Using dt As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & OfertaCurricular.Columns.Fk_Turma & " Fk_Turma",
                                                   OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno") _
                  .From(OfertaCurricular.Schema) _
                  .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                  .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                  .InnerJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn) _
                  .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
                  .Where(GrupoAulasConjunta.Columns.Grupo).IsEqualTo(grupo) _
                  .And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(professor) _
                  .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                  .ExecuteDataSet.Tables(0)

            For Each r As DataRow In dt.Rows
                ret.Add(Tuple.Create(DataRows.Try(r, "Fk_Turma", 0), DataRows.Try(r, "Pk_OfertaTurno", 0)))
            Next
        End Using

        ' The shift and its OfertaCurricular are loaded here because both the fallback and the
        ' third query need the curriculum offer.
        Dim ot As GalmelioDal.DALENSINOBASICO.OfertaTurno = New GalmelioDal.DALENSINOBASICO.OfertaTurno(pkofertaturno)
        Dim oc As GalmelioDal.DALENSINOBASICO.OfertaCurricular = New GalmelioDal.DALENSINOBASICO.OfertaCurricular(ot.Fk_OfertaCurricular)
        ' When nothing matched, the result still holds the requested shift paired with its own
        ' Turma.
        If ret.Count = 0 Then
            ret.Add(Tuple.Create(oc.Fk_Turma, pkofertaturno))
        End If
        ' Lists every OfertaTurno of the same OfertaCurricular together with its Fk_Turma.
        Dim dt2 As DataTable = DALENSINOBASICO.DB.Select(OfertaCurricular.Columns.Fk_Turma, OfertaTurno.Columns.Pk_OfertaTurno) _
                  .From(OfertaTurno.Schema) _
                  .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                  .Where(OfertaTurno.Columns.Fk_OfertaCurricular) _
                  .IsEqualTo(oc.Pk_OfertaCurricular) _
                  .ExecuteDataSet.Tables(0)

        ' A single row can only be the requested shift itself, so sibling shifts are added only
        ' when there are at least two.
        If dt2.Rows.Count > 1 Then
            For Each r As DataRow In dt2.Rows
                Dim pk As Integer = DataRows.Try(r, OfertaTurno.Columns.Pk_OfertaTurno, 0)
                Dim pkturma As Integer = DataRows.Try(r, OfertaCurricular.Columns.Fk_Turma, 0)
                ' Rows whose shift or Turma key reads as 0 are skipped.
                If pk = 0 OrElse pkturma = 0 Then
                    Continue For
                End If
                ' Duplicates are detected by Item2, the shift key. With ret = {(10,5)} and rows
                ' (10,5),(10,6), only (10,6) is added, which gives {(10,5),(10,6)}.
                If ret.Any(Function(x) x.Item2 = pk) Then
                    Continue For
                End If
                ret.Add(Tuple.Create(pkturma, pk))
            Next
        End If
        Return ret
    End Function
    ''' <summary>
    ''' Fills a DTOTurmas from the Turma, its NomeAnoEscolar (by Fk_Ano) and its EscolasAgrupamento
    ''' (by Fk_Escola), plus course data from CurriculosServiceNovoLayout.
    ''' </summary>
    Public Function DaTurma(pkTurma As Integer) As DTOTurmas
        Dim t As New Turma(pkTurma)
        Dim nae As New NomeAnoEscolar(t.Fk_Ano)
        Dim ea As New EscolasAgrupamento(t.Fk_Escola)
        Dim js As New CurriculosServiceNovoLayout()
        ' A one-element key list is passed and the result is indexed by the same key. Element 0 is
        ' converted with CInt and element 1 is passed as is.
        Dim js2 = js.DaDadosCursosPelasTurmas(New List(Of Integer) From {pkTurma})(pkTurma)
        Return New DTOTurmas(pkTurma, t.Fk_Ano, t.Fk_Escola, t.Designacao, nae.Designacao, nae.NomeAbreviadoParaTurma, ea.NomeEscola, t.MigrouTurmaParaNovoAno, CInt(js2(0)), js2(1), t.Fk_ProfessorDirectorTurma, t.DTDiaSemanaAtende, t.Fk_Gestor, t.HoraInicioDTAtende, t.HoraTermoDTAtende, t.AnoLectivo)

    End Function

    Public Function Get_DisciplinasETurnosTurma(pkTurma As Integer) As List(Of DTODisciplinaETurno)
        Dim ret As New List(Of DTODisciplinaETurno)
        ' DISTINCT applies to the whole column set, so the same shift repeats if it maps to
        ' several subjects. Rows come ordered by MatrizCurricular.Ordem.
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(
            "DISTINCT " & OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno",
            Disciplina.Columns.Pk_Disciplina,
            Disciplina.Columns.NomeExtenso & " Nome",
            OfertaTurno.Columns.Numero & " Numero",
            MatrizCurricular.Columns.Ordem,
            OfertaCurricular.Columns.Pk_OfertaCurricular) _
            .From(OfertaTurno.Schema) _
             .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma) _
            .IsEqualTo(pkTurma) _
            .OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteDataSet().Tables(0)

        For Each r As DataRow In dt.Rows
            ' Constructor order is shift key, subject name, shift Numero, the given pkTurma,
            ' subject key and curriculum offer key. Unreadable values become 0 or "".
            ret.Add(New DTODisciplinaETurno(DataRows.Try(r, "Pk_OfertaTurno", 0), DataRows.Try(r, "Nome", ""), DataRows.Try(r, "Numero", 0), pkTurma, DataRows.Try(r, DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina, 0), DataRows.Try(r, OfertaCurricular.Columns.Pk_OfertaCurricular, 0)))
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Maps the class's Fk_Ano to a fixed count. For example, Fk_Ano 43 gives 2, 44 gives 1, and
    ''' any code not listed gives 0.
    ''' </summary>
    Public Function Get_NumeroDeAnosTurmaCEFContem(pkTurma As Integer) As Integer
        Dim t As New Turma(pkTurma)
        Select Case t.Fk_Ano
            Case 18, 19, 21, 22 'Nota: Tem que se bater o código
                Return 2
            Case 20, 23 'Nota: Tem que se bater o código
                Return 1
            Case 42, 43
                Return 2
            Case 44, 45
                Return 1
            Case Else
                Return 0 'Nota: Pode ser generico e pode nao ser educação especial
        End Select
    End Function

    Public Function Get_TurmasMesmoNivelMesmoAnoLectivo(pkTurma As Integer) As List(Of Integer)
        ' The level's year keys come from DaListaAnosNivelEnsino and are matched against
        ' Turma.Fk_Ano in the same AnoLectivo. The given class is included whenever its own year
        ' is in that list.
        Dim nivel As Integer = DaIDNivelEnsinoPelaTurma(pkTurma)
        Dim lstanosnivel = (New CurriculosServiceNovoLayout()).DaListaAnosNivelEnsino(nivel, 0).Select(Function(x) x.PK_NomeAnoEscolar)
        Dim t As New Turma(pkTurma)
        ' The key list is taken from the Pk_Turma column through the Distinct extension on the
        ' DataTable.
        Dim lstTurmas As List(Of Integer) = (DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma) _
                .From(Turma.Schema) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(t.AnoLectivo) _
                .And(Turma.Columns.Fk_Ano).In(lstanosnivel) _
                .ExecuteDataSet.Tables(0)).Distinct(Turma.Columns.Pk_Turma)

        Return lstTurmas
    End Function

    Public Function Get_TurmasMesmoAnoMesmoAnoLectivo(pkTurma As Integer) As List(Of Integer)
        ' Matches on Fk_Ano and AnoLectivo only, so the given class is part of the result.
        Dim t As New Turma(pkTurma)
        Dim lstTurmas As List(Of Integer) = (DALENSINOBASICO.DB.Select(Turma.Columns.Pk_Turma) _
                .From(Turma.Schema) _
                .Where(Turma.Columns.AnoLectivo).IsEqualTo(t.AnoLectivo) _
                .And(Turma.Columns.Fk_Ano).IsEqualTo(t.Fk_Ano) _
                .ExecuteDataSet.Tables(0)).Distinct(Turma.Columns.Pk_Turma)

        Return lstTurmas
    End Function

    ''' <summary>
    ''' Builds one DTOEB133 per Matricula row of the class. Student identities and enrolment
    ''' situations are fetched up front as dictionaries keyed by the distinct ids in the table,
    ''' instead of one lookup per row.
    ''' </summary>
    Public Function Get_AlunosDaTurmaParaEB133(pkTurma As Integer) As List(Of DTOEB133)
        Dim ret As New List(Of DTOEB133)

        Using t As DataTable = DB.Select(Matricula.Columns.NumeroOrdemTurma & " NumOrdem", Matricula.Columns.Fk_Aluno & " Fk_Aluno", Matricula.Columns.Fk_Nivel & " Fk_Ano", Matricula.Columns.TransitaExtenso & " Resultado", Matricula.Columns.Fk_SituacaoDaMatricula & " Fk_Situacao", Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao") _
        .From(Matricula.Schema) _
        .Where(Matricula.Columns.Fk_Turma) _
        .IsEqualTo(pkTurma) _
        .ExecuteDataSet.Tables(0)
            Dim hash As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(t.Distinct("Fk_Aluno"))
            Dim hashSit As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula) = UtilService.HashSituacao(t.Distinct("Fk_Situacao"))
            Dim util As New GLOBAL_.UtilService
            ' This is the fallback date passed to DataRows.Try when DataSituacao cannot be read.
            Dim dataBase As Date = New DateTime(1900, 1, 1)
            For Each dr As DataRow In t.Rows
                Dim numOrdem As Integer = DataRows.Try(dr, "NumOrdem", 0)
                Dim fkAluno As Integer = DataRows.Try(dr, "Fk_Aluno", 0)
                Dim fkAno As Integer = DataRows.Try(dr, "Fk_Ano", 0)
                Dim resultado As String = DataRows.Try(dr, "Resultado", "")
                Dim fkSituacao As Integer = DataRows.Try(dr, "Fk_Situacao", 0)
                Dim dtSituacao As Date = DataRows.Try(dr, "DataSituacao", dataBase)

                ' Both lookups use the Dictionary indexer, so a key missing from either hash
                ' throws KeyNotFoundException and ends the whole listing.
                Dim id As IdentAluno = hash(fkAluno)
                Dim sit As GalmelioDal.DALMISI.SituacaoMatricula = hashSit(fkSituacao)

                ' Age is computed against the current moment, so the same data can give different
                ' ages on different days.
                Dim idade As Integer = util.CalculaIdade(id.Nascimento, Now)
                ' For any situation other than 1, the stored result is replaced by the situation's
                ' Abreviatura, " - ", and the situation date zero-padded as day, month and year.
                If fkSituacao <> 1 Then
                    resultado = sit.Abreviatura & " - " & dtSituacao.To_ddmmyyyy_ZeroPadded
                End If

                ' Here fkAno comes from Matricula.Fk_Nivel, aliased as Fk_Ano, not from the Turma.
                Dim naaAbr As String = NomeAnoEscolarService.GetNomeAnoAbreviadoTurma(fkAno)
                ret.Add(New DTOEB133(numOrdem, id.NumeroProcesso, id.Nome, idade, naaAbr, resultado))
            Next
        End Using
        Return ret
    End Function

    Public Function Get_ListaTurmas(pksTurma As IEnumerable(Of Integer), pkEscola As Integer) As List(Of DTOTurmas)
        Dim ret As New List(Of DTOTurmas)
        ' Loads the full Turma rows whose key is in pksTurma, ordered by Fk_Ano and then
        ' Designacao, so the order of pksTurma does not carry through.
        Dim turms As List(Of Turma) = DB.Select() _
                          .From(Turma.Schema) _
                          .Where(Turma.Columns.Pk_Turma) _
                          .In(pksTurma) _
                          .OrderAsc(Turma.Columns.Fk_Ano) _
                          .OrderAsc(Turma.Columns.Designacao) _
                          .ExecuteAsCollection(Of TurmaCollection)().ToList


        ' An empty match returns a fresh empty list without calling the overload.
        If turms.Count = 0 Then
            Return ret
        End If
        ' This call passes True; ListaTurmasDaEscola passes False.
        Return Get_ListaTurmas(turms, True)

    End Function

    Public Function ListaTurmasDaEscola(pkEscola As Integer, anoLetivo As Integer) As List(Of DTOTurmas)
        Dim ret As New List(Of DTOTurmas)
        ' Selects the school's classes for one AnoLectivo, sorted the same way as Get_ListaTurmas.
        Dim turms As List(Of Turma) = DB.Select() _
                    .From(Turma.Schema) _
                    .Where(Turma.Columns.Fk_Escola) _
                    .IsEqualTo(pkEscola) _
                    .And(Turma.Columns.AnoLectivo) _
                    .IsEqualTo(anoLetivo) _
                    .OrderAsc(Turma.Columns.Fk_Ano) _
                    .OrderAsc(Turma.Columns.Designacao) _
                    .ExecuteAsCollection(Of TurmaCollection)().ToList()


        ' With no classes the overload is not called and an empty list is returned.
        If turms.Count = 0 Then
            Return ret
        End If
        Return Get_ListaTurmas(turms, False)
    End Function

End Class
End Namespace
