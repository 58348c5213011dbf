' Builds month-by-month daily grids of goal-descriptor monitoring entries and saves or deletes
' single entries. The read paths first find descriptors, with their domain, objective and
' discipline text, through a chain of inner joins. A private helper then returns one list per
' descriptor or per student, holding exactly one entry for every day of the month, and fills days
' with no stored row with key-0 placeholders. The public readers merge those lists into DTOs, one
' per descriptor or one per student, and append later months to the DTO created for an earlier
' month. Save and remove work on single rows by key, so a placeholder becomes a real row only once
' it is saved.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace CadernetaDoAluno
    Public Class MonitorizacaoDiariaMetasService
        ''' <summary>
        ''' Returns one DTO per enrolled student of the class for a single descriptor, each holding
        ''' that student's daily entries for every month in meses, in the order given.
        ''' </summary>
        Public Function GetMonitorizacaoMetasMesDescritor(idTurma As Integer, idDescritor As Integer, meses() As Integer, anoLetivo As Integer) As List(Of DTODescritoresMonitorizacaoMetas)
            Dim ldto As New List(Of DTODescritoresMonitorizacaoMetas)
            Dim t As New Turma(idTurma)
            ' Only enrolments with situation 1 count; Distinct removes a student enrolled more
            ' than once, so each student becomes a single dictionary key later.
            Dim lAlunos = DB.Select(Matricula.Columns.Fk_Aluno).From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).And(Matricula.Columns.Fk_SituacaoDaMatricula).IsEqualTo(1).ExecuteDataSet.Tables(0).Distinct(Matricula.Columns.Fk_Aluno)

            For Each mes As Integer In meses

                ' The descriptor lookup does not depend on mes, so every month reads the same
                ' metadata; the inner joins drop the descriptor if any link up to the discipline
                ' is missing or it has no DescritorMetaMe row.
                Dim dtDescritores As DataTable = DB.Select(DominioMetum.DesignacaoColumn.QualifiedName + " DescricaoDominio",
                                                       ObjectivoMetum.DesignacaoColumn.QualifiedName + " DescricaoObjetivo",
                                                       DescritorMetum.DesignacaoColumn.QualifiedName + " DescricaoDescritor ",
                                                       DescritorMetum.Columns.Pk_DescritorMeta,
                                                       DominioMetum.Columns.Pk_DominioMeta,
                                                       ObjectivoMetum.Columns.Pk_ObjectivoMeta,
                                                       Disciplina.Columns.Pk_Disciplina,
                                                       Disciplina.Columns.NomeExtenso).
                                    From(DominioMetum.Schema).
                                    InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn).
                                    InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn).
                                    InnerJoin(DescritorMetaMe.Fk_DescritorMetaColumn, DescritorMetum.Pk_DescritorMetaColumn).
                                    InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DominioMetum.Fk_DistribuicaoCurricularColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                                    Where(DescritorMetum.Columns.Pk_DescritorMeta).IsEqualTo(idDescritor).ExecuteDataSet.Tables(0)

                ' An unknown descriptor gives no rows, and because the query is the same for every
                ' month this returns during the first month with the empty list.
                If dtDescritores.Rows.Count = 0 Then Return ldto

                ' Only the first row feeds the DTO header fields; extra rows from several
                ' DescritorMetaMe links reach the same descriptor, objective, domain and
                ' discipline through the single-valued joins.
                Dim dr = dtDescritores(0)

                ' Keys are the student ids passed in, and each list has one entry per day of the
                ' month.
                Dim dictAvaliacoes = GetAvaliacoesMonitorizacaoMetasAlunos(lAlunos.ToArray, mes, idDescritor, anoLetivo)


                For Each entry As KeyValuePair(Of Integer, List(Of DTOAvaliacaoMonitorizacaoMetas)) In dictAvaliacoes

                    'Verifica se já existe um DTO para esse descritor, senão indicia um novo
                    If (From x As DTODescritoresMonitorizacaoMetas In ldto Where x.IdAluno = entry.Key).Count = 0 Then
                        ' Matching is on IdAluno, not the descriptor: the first month creates the
                        ' student's DTO, and the else branch appends each later month's days to
                        ' its ListaDiasAvaliados, so meses {9, 10} give 30 + 31 = 61 entries per
                        ' student.
                        Dim dtoMeta As New DTODescritoresMonitorizacaoMetas(dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0),
                                                               dr.Try(DominioMetum.Columns.Pk_DominioMeta, 0),
                                                               dr.Try(ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0),
                                                               dr.Try(Disciplina.Columns.Pk_Disciplina, 0),
                                                               dr.Try("DescricaoObjetivo"),
                                                               dr.Try("DescricaoDominio"),
                                                               dr.Try("DescricaoDescritor"),
                                                               dr.Try(Disciplina.Columns.NomeExtenso),
                                                               entry.Value)
                        ' IdAluno is not a constructor argument, so it is set here before the DTO
                        ' is added, because the lookup above matches on it.
                        dtoMeta.IdAluno = entry.Key
                        ldto.Add(dtoMeta)
                    Else
                        Call (From x As DTODescritoresMonitorizacaoMetas In ldto Where x.IdAluno = entry.Key).FirstOrDefault.ListaDiasAvaliados.AddRange(entry.Value)
                    End If
                Next
            Next

            Return ldto
        End Function

        ''' <summary>
        ''' Returns one DTO per descriptor active in the given months for the student's school year
        ''' and the listed disciplines; a descriptor active in several months collects those months'
        ''' days in one DTO.
        ''' </summary>
        Public Function GetMonitorizacaoMetasMes(idAluno As Integer, idDisciplina As List(Of Integer), meses() As Integer, anoLetivo As Integer) As List(Of DTODescritoresMonitorizacaoMetas)
            Dim ldto As New List(Of DTODescritoresMonitorizacaoMetas)

            ' The school year comes from the student's enrolment in anoLetivo and filters
            ' descriptors through DistribuicaoCurricular.Fk_Ano.
            Dim idAnoEscolar = GetAnoEscolarMatriculaAluno(idAluno, anoLetivo)

            For Each mes As Integer In meses

                ' The join chain is built as SQL text so the year, month, school year and
                ' discipline filters can be appended below; unlike the per-descriptor query, this
                ' one is filtered by month through DescritorMetaMe.
                Dim strQueryDescritores As String = DB.Select(DominioMetum.DesignacaoColumn.QualifiedName + " DescricaoDominio",
                                                       ObjectivoMetum.DesignacaoColumn.QualifiedName + " DescricaoObjetivo",
                                                       DescritorMetum.DesignacaoColumn.QualifiedName + " DescricaoDescritor ",
                                                       DescritorMetum.Columns.Pk_DescritorMeta,
                                                       DominioMetum.Columns.Pk_DominioMeta,
                                                       ObjectivoMetum.Columns.Pk_ObjectivoMeta,
                                                       Disciplina.Columns.Pk_Disciplina,
                                                       Disciplina.Columns.NomeExtenso).
                                    From(DominioMetum.Schema).
                                    InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn).
                                    InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn).
                                    InnerJoin(DescritorMetaMe.Fk_DescritorMetaColumn, DescritorMetum.Pk_DescritorMetaColumn).
                                    InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DominioMetum.Fk_DistribuicaoCurricularColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement
                ' Year, month and school year are bound as named parameters, the discipline ids
                ' are inlined through UtilService.BuildIN, and only month links whose Ativo is not
                ' zero are kept.
                strQueryDescritores += " Where " + DominioMetum.Columns.AnoLectivo + " = @anoLetivo And " + DescritorMetaMe.Columns.Mes + " = @mes And " + DistribuicaoCurricular.Columns.Fk_Ano + " = @idAnoEscolar And " + MatrizCurricular.Columns.Fk_Disciplina + " IN " + UtilService.BuildIN(idDisciplina, "") +
                    " And " + DescritorMetaMe.AtivoColumn.QualifiedName + " <> 0 "

                Dim dtDescritores As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strQueryDescritores, SQL.Parameter(Of Integer)("anoLetivo", anoLetivo), SQL.Parameter(Of Integer)("mes", mes), SQL.Parameter(Of Integer)("idAnoEscolar", idAnoEscolar))

                ' The helper is driven by distinct ids, so each descriptor gets one daily list
                ' even when the joins return it on more than one row.
                Dim ldescritores As List(Of Integer) = dtDescritores.Distinct(DescritorMetum.Columns.Pk_DescritorMeta).ToList()

                ' Every descriptor in ldescritores becomes a key, and ldescritores comes from the
                ' same rows, so the lookups by descriptor id in the loop below always find an
                ' entry.
                Dim dictAvaliacoes = GetAvaliacoesMonitorizacaoMetas(idAluno, mes, ldescritores, anoLetivo)
                Dim dictAvaliacoesAll = GetAvaliacoesMonitorizacaoMetas(idAluno, mes, ldescritores, anoLetivo)

                For Each dr As DataRow In dtDescritores.Rows

                    'Verifica se já existe um DTO para esse descritor, senão indicia um novo
                    If (From x As DTODescritoresMonitorizacaoMetas In ldto Where x.FK_Descritor = dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0)).Count = 0 Then
                        ' A descriptor first seen in an earlier month already has a DTO, and the
                        ' else branch appends this month's days to it; a descriptor present in
                        ' months 9 and 10 ends with 30 days followed by 31.
                        ldto.Add(New DTODescritoresMonitorizacaoMetas(dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0),
                                                               dr.Try(DominioMetum.Columns.Pk_DominioMeta, 0),
                                                               dr.Try(ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0),
                                                               dr.Try(Disciplina.Columns.Pk_Disciplina, 0),
                                                               dr.Try("DescricaoObjetivo"),
                                                               dr.Try("DescricaoDominio"),
                                                               dr.Try("DescricaoDescritor"),
                                                               dr.Try(Disciplina.Columns.NomeExtenso),
                                                               dictAvaliacoes(dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0))))
                    Else
                        Call (From x As DTODescritoresMonitorizacaoMetas In ldto Where x.FK_Descritor = dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0)).FirstOrDefault.ListaDiasAvaliados.AddRange(dictAvaliacoes(dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0)))
                    End If

                Next
            Next

            Return ldto
        End Function

        ''' <summary>
        ''' Single-month form of GetMonitorizacaoMetasMes with the same query and merging, giving
        ''' each descriptor DTO that month's daily list.
        ''' </summary>
        Public Function GetMonitorizacaoMetas(idAluno As Integer, idDisciplina As List(Of Integer), mes As Integer, anoLetivo As Integer) As List(Of DTODescritoresMonitorizacaoMetas)
            Dim ldto As New List(Of DTODescritoresMonitorizacaoMetas)

            Dim idAnoEscolar = GetAnoEscolarMatriculaAluno(idAluno, anoLetivo)

            Dim strQueryDescritores As String = DB.Select(DominioMetum.DesignacaoColumn.QualifiedName + " DescricaoDominio",
                                                       ObjectivoMetum.DesignacaoColumn.QualifiedName + " DescricaoObjetivo",
                                                       DescritorMetum.DesignacaoColumn.QualifiedName + " DescricaoDescritor ",
                                                       DescritorMetum.Columns.Pk_DescritorMeta,
                                                       DominioMetum.Columns.Pk_DominioMeta,
                                                       ObjectivoMetum.Columns.Pk_ObjectivoMeta,
                                                       Disciplina.Columns.Pk_Disciplina,
                                                       Disciplina.Columns.NomeExtenso).
                                    From(DominioMetum.Schema).
                                    InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn).
                                    InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn).
                                    InnerJoin(DescritorMetaMe.Fk_DescritorMetaColumn, DescritorMetum.Pk_DescritorMetaColumn).
                                    InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DominioMetum.Fk_DistribuicaoCurricularColumn).
                                    InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                    InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement
            ' Same filters as the multi-month query: parameters for year, month and school year,
            ' inlined discipline ids, and active links only.
            strQueryDescritores += " Where " + DominioMetum.Columns.AnoLectivo + " = @anoLetivo And " + DescritorMetaMe.Columns.Mes + " = @mes And " + DistribuicaoCurricular.Columns.Fk_Ano + " = @idAnoEscolar And " + MatrizCurricular.Columns.Fk_Disciplina + " IN " + UtilService.BuildIN(idDisciplina, "") +
                " And " + DescritorMetaMe.AtivoColumn.QualifiedName + " <> 0 "

            Dim dtDescritores As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strQueryDescritores, SQL.Parameter(Of Integer)("anoLetivo", anoLetivo), SQL.Parameter(Of Integer)("mes", mes), SQL.Parameter(Of Integer)("idAnoEscolar", idAnoEscolar))

            Dim ldescritores As List(Of Integer) = dtDescritores.Distinct(DescritorMetum.Columns.Pk_DescritorMeta).ToList()

            Dim dictAvaliacoes = GetAvaliacoesMonitorizacaoMetas(idAluno, mes, ldescritores, anoLetivo)
            Dim dictAvaliacoesAll = GetAvaliacoesMonitorizacaoMetas(idAluno, mes, ldescritores, anoLetivo)

            For Each dr As DataRow In dtDescritores.Rows

                'Verifica se já existe um DTO para esse descritor, senão indicia um novo
                If (From x As DTODescritoresMonitorizacaoMetas In ldto Where x.FK_Descritor = dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0)).Count = 0 Then
                    ' The first row of a descriptor creates its DTO with header text from that
                    ' row; any later row for the same descriptor goes to the else branch.
                    ldto.Add(New DTODescritoresMonitorizacaoMetas(dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0),
                                                               dr.Try(DominioMetum.Columns.Pk_DominioMeta, 0),
                                                               dr.Try(ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0),
                                                               dr.Try(Disciplina.Columns.Pk_Disciplina, 0),
                                                               dr.Try("DescricaoObjetivo"),
                                                               dr.Try("DescricaoDominio"),
                                                               dr.Try("DescricaoDescritor"),
                                                               dr.Try(Disciplina.Columns.NomeExtenso),
                                                               dictAvaliacoes(dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0))))
                Else
                    Call (From x As DTODescritoresMonitorizacaoMetas In ldto Where x.FK_Descritor = dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0)).FirstOrDefault.ListaDiasAvaliados.AddRange(dictAvaliacoes(dr.Try(DescritorMetum.Columns.Pk_DescritorMeta, 0)))
                End If

            Next

            Return ldto
        End Function

        ''' <summary>
        ''' For one student and one month, builds a list per descriptor with one entry for each
        ''' calendar day, using the stored row for that day when one exists and a placeholder
        ''' otherwise.
        ''' </summary>
        Private Function GetAvaliacoesMonitorizacaoMetas(idAluno As Integer, mes As Integer, lDescritores As List(Of Integer), anoLetivo As Integer) As Dictionary(Of Integer, List(Of DTOAvaliacaoMonitorizacaoMetas))
            Dim retorno As New Dictionary(Of Integer, List(Of DTOAvaliacaoMonitorizacaoMetas))

            ' Months 9 to 12 fall in calendar year anoLetivo and months 1 to 8 in the next one:
            ' with anoLetivo N, mes 10 maps to N and mes 2 to N + 1, whose February length
            ' DaysInMonth then gives. A month outside 1 to 12 makes DaysInMonth throw
            ' ArgumentOutOfRangeException.
            Dim l As List(Of Integer) = (New Integer() {9, 10, 11, 12}).ToList
            Dim ano As Integer = If(l.Contains(mes), anoLetivo, anoLetivo + 1)

            Dim numDias As Integer = DateTime.DaysInMonth(ano, mes)

            ' One query fetches the range from day 1 to the last day at midnight, and the rows are
            ' then sorted into days in memory.
            Dim dtPrimeiroMes As New DateTime(ano, mes, 1)
            Dim dtUltimoMes As New DateTime(ano, mes, numDias)

            'Vamos buscar todas as entradas do mes para todos os descritores indicados
            Dim lMonitorizacaoMeta = DB.Select.From(MonitorizacaoMeta.Schema).Where(MonitorizacaoMeta.Columns.Dia).IsBetweenAnd(dtPrimeiroMes, dtUltimoMes).
                And(MonitorizacaoMeta.Columns.Fk_DescritorMetas).In(lDescritores).
                And(MonitorizacaoMeta.Columns.Fk_Aluno).IsEqualTo(idAluno).
                ExecuteAsCollection(Of MonitorizacaoMetaCollection)()

            'Vamos criar para cada descritor e para cada dia, uma combinação possível na BD para facilitar associar depois
            For Each ldesc In lDescritores
                ' Assigning by index rather than Add means a repeated id resets its list instead
                ' of throwing.
                retorno(ldesc) = New List(Of DTOAvaliacaoMonitorizacaoMetas)
                For i As Integer = 1 To numDias

                    ' Matching uses only the day of the month, since the query already limited
                    ' rows to this month; if several rows share a day, only the first is kept.
                    Dim lMon = From m As MonitorizacaoMeta In lMonitorizacaoMeta Where m.Dia.Day = i AndAlso m.Fk_DescritorMetas = ldesc
                    If lMon.Count > 0 Then
                        Dim monit = lMon.First
                        retorno(ldesc).Add(New DTOAvaliacaoMonitorizacaoMetas(monit.Pk_MonitorizacaoMetas, monit.Fk_DescritorMetas, monit.Fk_Aluno, monit.Fk_AvaliacaoMetas, monit.Dia, monit.Observacoes))
                    Else
                        ' The placeholder has key 0, evaluation 0 and empty observations and is
                        ' dated on day i, so the caller always sees a full month.
                        retorno(ldesc).Add(New DTOAvaliacaoMonitorizacaoMetas(0, ldesc, idAluno, 0, New DateTime(ano, mes, i), ""))
                    End If
                Next
            Next
            Return retorno
        End Function

        ''' <summary>
        ''' Same daily grid as the per-descriptor helper but pivoted on students: one descriptor,
        ''' many students, keyed by student id.
        ''' </summary>
        Private Function GetAvaliacoesMonitorizacaoMetasAlunos(idAlunos As Integer(), mes As Integer, idDescritor As Integer, anoLetivo As Integer) As Dictionary(Of Integer, List(Of DTOAvaliacaoMonitorizacaoMetas))
            Dim retorno As New Dictionary(Of Integer, List(Of DTOAvaliacaoMonitorizacaoMetas))

            Dim l As List(Of Integer) = (New Integer() {9, 10, 11, 12}).ToList
            Dim ano As Integer = If(l.Contains(mes), anoLetivo, anoLetivo + 1)

            Dim numDias As Integer = DateTime.DaysInMonth(ano, mes)

            Dim dtPrimeiroMes As New DateTime(ano, mes, 1)
            Dim dtUltimoMes As New DateTime(ano, mes, numDias)

            'Vamos buscar todas as entradas do mes para todos os descritores indicados
            Dim lMonitorizacaoMeta = DB.Select.From(MonitorizacaoMeta.Schema).Where(MonitorizacaoMeta.Columns.Dia).IsBetweenAnd(dtPrimeiroMes, dtUltimoMes).
                And(MonitorizacaoMeta.Columns.Fk_DescritorMetas).IsEqualTo(idDescritor).
                And(MonitorizacaoMeta.Columns.Fk_Aluno).In(idAlunos).
                ExecuteAsCollection(Of MonitorizacaoMetaCollection)()

            'Vamos criar para cada descritor e para cada dia, uma combinação possível na BD para facilitar associar depois
            For Each idAluno In idAlunos
                retorno(idAluno) = New List(Of DTOAvaliacaoMonitorizacaoMetas)
                For i As Integer = 1 To numDias

                    ' The student is filtered here as well, because the fetched rows cover every
                    ' student in idAlunos.
                    Dim lMon = From m As MonitorizacaoMeta In lMonitorizacaoMeta Where m.Dia.Day = i AndAlso m.Fk_DescritorMetas = idDescritor AndAlso m.Fk_Aluno = idAluno
                    If lMon.Count > 0 Then
                        Dim monit = lMon.First
                        retorno(idAluno).Add(New DTOAvaliacaoMonitorizacaoMetas(monit.Pk_MonitorizacaoMetas, monit.Fk_DescritorMetas, monit.Fk_Aluno, monit.Fk_AvaliacaoMetas, monit.Dia, monit.Observacoes))
                    Else
                        retorno(idAluno).Add(New DTOAvaliacaoMonitorizacaoMetas(0, idDescritor, idAluno, 0, New DateTime(ano, mes, i), ""))
                    End If
                Next
            Next
            Return retorno
        End Function

        ''' <summary>
        ''' Returns Fk_Nivel from the student's enrolment in a class of that school year.
        ''' ExecuteScalar reads the first row's first column, so with several enrolments the
        ''' ascending order on Fk_SituacaoDaMatricula makes the lowest situation id win.
        ''' </summary>
        Private Function GetAnoEscolarMatriculaAluno(idAluno As Integer, anoLetivo As Integer) As Integer
            Return DB.Select(Matricula.Columns.Fk_Nivel).From(Matricula.Schema).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                Where(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).OrderAsc(Matricula.Columns.Fk_SituacaoDaMatricula).ExecuteScalar(Of Integer)()
        End Function

        Public Function SaveMonitorizacaoMetas(d As DTOAvaliacaoMonitorizacaoMetas) As DTOAvaliacaoMonitorizacaoMetas
            ' Loads the row by the DTO's key, then overwrites its fields from the DTO.
            Dim met As New MonitorizacaoMeta(d.PK_MonitorizacaoMetas)

            met.Dia = d.Dia
            met.Fk_Aluno = d.FK_Aluno
            met.Observacoes = d.Obs
            met.Fk_DescritorMetas = d.FK_DescritorMeta
            met.Fk_AvaliacaoMetas = d.Fk_AvaliacaoMetas
            ' Save runs only if an assignment changed a value, so an unchanged entry issues no
            ' write.
            If met.IsDirty Then met.Save()

            ' The key is copied back so that a placeholder just stored carries its new key to the
            ' caller, which can later pass it to RemoveMonitorizacaoMetas.
            d.PK_MonitorizacaoMetas = met.Pk_MonitorizacaoMetas
            Return d
        End Function

        Public Sub RemoveMonitorizacaoMetas(d As DTOAvaliacaoMonitorizacaoMetas)
            ' Deletes by the DTO's key only; the DTO's other fields play no part.
            MonitorizacaoMeta.Delete(d.PK_MonitorizacaoMetas)
        End Sub

        ''' <summary>
        ''' Same delete, for callers that hold only the key.
        ''' </summary>
        Public Sub RemoveMonitorizacaoMetas(idMonitoriazaccaoMetas As Integer)
            MonitorizacaoMeta.Delete(idMonitoriazaccaoMetas)
        End Sub
    End Class

End Namespace
