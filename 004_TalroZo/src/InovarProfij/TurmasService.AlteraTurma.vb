' Extends TurmasService with routines that copy course-plan items into the classes of a course and
' year, and that read back turno and student data for one class. The two Alter functions share one
' flow. They find the classes that already hold offers for the course and create any missing offer
' per item and class. Each offer is saved at once so it gets its key, and the turno rows that
' point to that key are queued and written in a single BatchSave at the end.
' VerificaSeTemTurnosModulos flags which turnos belong to an offer with more than one turno.
' DaListaAlunosDaTurmaEModulo builds student DTOs for one class and module, resolving names and
' situation abbreviations through lookups fetched once per call.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data

Namespace InovarProfij
Partial Public Class TurmasService

    ''' <summary>
    ''' Returns the keys of the modular offers saved, in order of item then class. Items with no
    ''' weekly hours or with a nonzero FK_OfertaCurricular are ignored, so an empty input or no
    ''' matching class yields an empty list. A class is only reached when it already has at least
    ''' one modular offer for this course.
    ''' </summary>
    Public Function AlterModulosTurma(nivelEnsino As Integer, pkCurso As Integer, lModulos As List(Of DALDTOs.DTODisciplinasTurma), pkAno As Integer) As List(Of Integer)
        Dim retorno As New List(Of Integer)

        ' Turno rows are collected here rather than saved one by one, because they reference offer
        ' keys that exist only after each offer's Save; they are written together after both
        ' loops.
        Dim offersToAdd As New InovarDal.DALENSINOBASICO.OfertaTurnoModuloCollection

        ' Distinct class keys for the year whose existing modular offers lead, through the matrix,
        ' to this course at this level of teaching; the inner joins drop classes with no modular
        ' offer at all.
        Dim dtTurmas As DataTable = DALENSINOBASICO.DB.Select(" DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma).From(DALENSINOBASICO.Turma.Schema).
                    InnerJoin(DALENSINOBASICO.OfertaModular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                    InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).
                    InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizModular.Fk_CursoColumn).
                    Where(DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino).IsEqualTo(nivelEnsino).
                    And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(pkAno).
                    And(DALENSINOBASICO.Curso.Columns.Pk_Curso).IsEqualTo(pkCurso).
                    ExecuteDataSet.Tables(0)

        ' The filter keeps only items with hours and with FK_OfertaCurricular = 0, so every item
        ' reaching the body carries a zero offer key.
        For Each disciplina In lModulos.Where(Function(x) x.CargaHorariaSemanal > 0 AndAlso x.FK_OfertaCurricular = 0)
            For Each turma As DataRow In dtTurmas.Rows
                ' One query per item and class pair: the first value of a matching OfertaModular
                ' row is read as Boolean, and True means the class already has an offer for this
                ' matrix and is left untouched.
                Dim alreadyHasOfferInClass = DALENSINOBASICO.DB.Select().
                    From(DALENSINOBASICO.OfertaModular.Schema).
                    Where(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(turma(DALENSINOBASICO.Turma.Columns.Pk_Turma)).
                    And(DALENSINOBASICO.OfertaModular.Columns.Fk_MatrizModular).IsEqualTo(disciplina.FK_MatrizCurricular).ExecuteScalar(Of Boolean)()

                If alreadyHasOfferInClass = True Then
                    Continue For
                End If

                'Garante que so há 1 curso para o nível de ensino selecionado. TA "ESTATICO" aqui, tb com a verificacao de NivelDeEnsino
                'Se quisermos ter mais do que 1 curso, teremos de os escolher antes aqui e partilhar n/select à BD
                Dim count As Integer = DALENSINOBASICO.DB.Select(" COUNT ( DISTINCT " & DALENSINOBASICO.Curso.Columns.Pk_Curso & " )").From(DALENSINOBASICO.Curso.Schema).
                    InnerJoin(DALENSINOBASICO.MatrizModular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn).
                    InnerJoin(DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn, DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn).
                    Where(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(turma(DALENSINOBASICO.Turma.Columns.Pk_Turma)).
                    ExecuteScalar(Of Integer)()
                ' Example: a class with offers under courses 3 and 8 gives count 2 and gets
                ' nothing, while a class with offers only under course 3 gives 1 and continues.
                If count > 1 Then Continue For

                ' Built from the item's offer key, which the filter fixed at 0; the class key
                ' falls back to 0 if the row has no readable Pk_Turma.
                Dim newOfertaModular As New DALENSINOBASICO.OfertaModular(disciplina.FK_OfertaCurricular)
                newOfertaModular.Fk_Turma = DataRows.Try(turma, DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)
                newOfertaModular.Fk_MatrizModular = disciplina.FK_MatrizCurricular
                newOfertaModular.CargaHorariaSemanal = disciplina.CargaHorariaSemanal

                ' IsNew is captured before Save because saving changes the entity's state; the
                ' flag decides whether a first turno is queued.
                Dim aNewOferta As Boolean = newOfertaModular.IsNew
                newOfertaModular.Save()

                ' Pk_OfertaModular is read after Save, so the returned key and the queued turno
                ' rows use the stored key.
                retorno.Add(newOfertaModular.Pk_OfertaModular)

                ' A new offer gets turno number 1, with summary numbering starting at 1.
                If aNewOferta = True Then
                    Dim newFirstOfferingTurno As New DALENSINOBASICO.OfertaTurnoModulo
                    newFirstOfferingTurno.Fk_OfertaModular = newOfertaModular.Pk_OfertaModular
                    newFirstOfferingTurno.Numero = 1
                    newFirstOfferingTurno.NumeroInicialSumario = 1
                    offersToAdd.Add(newFirstOfferingTurno)
                End If

                ' Turno compared with TurnoInicial decides the change: equal means no further
                ' turno rows, higher queues the extra ones, and lower deletes the surplus ones.
                If disciplina.Turno = disciplina.TurnoInicial Then
                    Continue For
                ElseIf disciplina.Turno > disciplina.TurnoInicial Then
                    ' Example: TurnoInicial 2 and Turno 4 queue turnos 3 and 4, each starting its
                    ' summary numbering at 1.
                    For i = disciplina.TurnoInicial + 1 To disciplina.Turno
                        Dim newTurnoModulo As New DALENSINOBASICO.OfertaTurnoModulo
                        newTurnoModulo.Fk_OfertaModular = newOfertaModular.Pk_OfertaModular
                        newTurnoModulo.Numero = i
                        newTurnoModulo.NumeroInicialSumario = 1
                        offersToAdd.Add(newTurnoModulo)
                    Next
                Else
                    Dim loMissingTurnos As New List(Of Integer)()
                    ' Counts down from TurnoInicial to Turno + 1; with TurnoInicial 4 and Turno 2
                    ' the list holds 4 and 3, the numbers no longer wanted.
                    For i = disciplina.TurnoInicial To disciplina.Turno + 1 Step -1
                        loMissingTurnos.Add(i)
                    Next

                    ' The delete runs immediately, unlike the queued inserts, and removes the
                    ' listed turno numbers from the rows tied to the item's FK_OfertaCurricular.
                    DALENSINOBASICO.DB.Delete().From(DALENSINOBASICO.OfertaTurnoModulo.Schema).
                        Where(DALENSINOBASICO.OfertaTurnoModulo.Columns.Fk_OfertaModular).IsEqualTo(disciplina.FK_OfertaCurricular).
                        And(DALENSINOBASICO.OfertaTurnoModulo.Columns.Numero).In(loMissingTurnos).
                        Execute()
                End If
            Next
        Next

        ' Writes every queued turno row in one batch; an exception earlier in the loops leaves the
        ' offers already saved in place, while none of the queued turnos are written.
        offersToAdd.BatchSave()
        Return retorno
    End Function

    ''' <summary>
    ''' Same flow as AlterModulosTurma, applied to curricular offers: it reads classes through
    ''' OfertaCurricular and MatrizCurricular, creates OfertaCurricular rows, queues OfertaTurno
    ''' rows and returns the saved Pk_OfertaCurricular values.
    ''' </summary>
    Public Function AlterDisciplinasTurma(nivelEnsino As Integer, pkCurso As Integer, lDisciplinas As List(Of DALDTOs.DTODisciplinasTurmaProfij), pkAno As Integer) As List(Of Integer)
        Dim retorno As New List(Of Integer)

        Dim offersToAdd As New InovarDal.DALENSINOBASICO.OfertaTurnoCollection

        ' Distinct class keys for the year whose curricular offers lead to this course and level;
        ' a class with no curricular offer is never processed.
        Dim dtTurmas As DataTable = DALENSINOBASICO.DB.Select(" DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma).From(DALENSINOBASICO.Turma.Schema).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_TurmaColumn, DALENSINOBASICO.Turma.Pk_TurmaColumn).
                    InnerJoin(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn, DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn).
                    InnerJoin(DALENSINOBASICO.Curso.Pk_CursoColumn, DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn).
                    Where(DALENSINOBASICO.Curso.Columns.Fk_NivelEnsino).IsEqualTo(nivelEnsino).
                    And(DALENSINOBASICO.Turma.Columns.Fk_Ano).IsEqualTo(pkAno).
                    And(DALENSINOBASICO.Curso.Columns.Pk_Curso).IsEqualTo(pkCurso).
                    ExecuteDataSet.Tables(0)

        ' Same filter as the modular version: only items with weekly hours and a zero
        ' FK_OfertaCurricular are processed.
        For Each disciplina In lDisciplinas.Where(Function(x) x.CargaHorariaSemanal > 0 AndAlso x.FK_OfertaCurricular = 0)
            For Each turma As DataRow In dtTurmas.Rows
                ' Existence check per class against OfertaCurricular by matrix; a True result
                ' leaves that class unchanged.
                Dim alreadyHasOfferInClass = DALENSINOBASICO.DB.Select().
                    From(DALENSINOBASICO.OfertaCurricular.Schema).
                    Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(turma(DALENSINOBASICO.Turma.Columns.Pk_Turma)).
                    And(DALENSINOBASICO.OfertaCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(disciplina.FK_MatrizCurricular).ExecuteScalar(Of Boolean)()

                If alreadyHasOfferInClass = True Then
                    Continue For
                End If

                'Garante que so há 1 curso para o nível de ensino selecionado. TA "ESTATICO" aqui, tb com a verificacao de NivelDeEnsino
                'Se quisermos ter mais do que 1 curso, teremos de os escolher antes aqui e partilhar n/select à BD
                Dim count As Integer = DALENSINOBASICO.DB.Select(" COUNT ( DISTINCT " & DALENSINOBASICO.Curso.Columns.Pk_Curso & " )").From(DALENSINOBASICO.Curso.Schema).
                    InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn).
                    InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).
                    Where(DALENSINOBASICO.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(turma(DALENSINOBASICO.Turma.Columns.Pk_Turma)).
                    ExecuteScalar(Of Integer)()
                ' Skips classes whose curricular offers reach more than one distinct course.
                If count > 1 Then Continue For

                Dim newOfertaCurricular As New DALENSINOBASICO.OfertaCurricular(disciplina.FK_OfertaCurricular)
                newOfertaCurricular.Fk_Turma = DataRows.Try(turma, DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)
                newOfertaCurricular.Fk_MatrizCurricular = disciplina.FK_MatrizCurricular
                newOfertaCurricular.CargaHorariaSemanal = disciplina.CargaHorariaSemanal

                ' Read before Save, since saving changes the new state; only new offers receive
                ' turno 1.
                Dim aNewOferta As Boolean = newOfertaCurricular.IsNew
                newOfertaCurricular.Save()

                ' The key is read after Save so the queued OfertaTurno rows point at the stored
                ' offer.
                retorno.Add(newOfertaCurricular.Pk_OfertaCurricular)

                If aNewOferta = True Then
                    Dim newFirstOfferingTurno As New DALENSINOBASICO.OfertaTurno
                    newFirstOfferingTurno.Fk_OfertaCurricular = newOfertaCurricular.Pk_OfertaCurricular
                    newFirstOfferingTurno.Numero = 1
                    newFirstOfferingTurno.NumeroInicialSumario = 1
                    offersToAdd.Add(newFirstOfferingTurno)
                End If

                ' Equal turnos stop here; a higher Turno queues TurnoInicial + 1 to Turno, and a
                ' lower one deletes TurnoInicial down to Turno + 1.
                If disciplina.Turno = disciplina.TurnoInicial Then
                    Continue For
                ElseIf disciplina.Turno > disciplina.TurnoInicial Then
                    For i = disciplina.TurnoInicial + 1 To disciplina.Turno
                        Dim newTurno As New DALENSINOBASICO.OfertaTurno
                        newTurno.Fk_OfertaCurricular = newOfertaCurricular.Pk_OfertaCurricular
                        newTurno.Numero = i
                        newTurno.NumeroInicialSumario = 1
                        offersToAdd.Add(newTurno)
                    Next
                Else
                    'Apagar turnos que deixam de existir!
                    Dim loMissingTurnos As New List(Of Integer)()
                    ' Example: TurnoInicial 3 and Turno 1 collect 3 and 2 for deletion.
                    For i = disciplina.TurnoInicial To disciplina.Turno + 1 Step -1
                        loMissingTurnos.Add(i)
                    Next

                    DALENSINOBASICO.DB.Delete().From(DALENSINOBASICO.OfertaTurno.Schema).
                        Where(DALENSINOBASICO.OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(disciplina.FK_OfertaCurricular).
                        And(DALENSINOBASICO.OfertaTurno.Columns.Numero).In(loMissingTurnos).
                        Execute()
                End If
            Next
        Next

        ' Persists the queued OfertaTurno rows once every offer key is known.
        offersToAdd.BatchSave()
        Return retorno
    End Function

    ''' <summary>
    ''' Maps each turno key of the class's modular offers for the given modules to a string
    ''' "flag#Numero". The flag is True when its offer has more than one turno and False when the
    ''' offer has only that one.
    ''' </summary>
    Public Function VerificaSeTemTurnosModulos(idTurma As Integer, lModulos As List(Of Integer)) As Dictionary(Of Integer, String)
        Dim retorno As New Dictionary(Of Integer, String)

        Dim modulosOferta As New Dictionary(Of Integer, Integer)

        ' Grouping by turno key, offer key and Numero returns one row per turno, and the aliases
        ' reuse curricular names that the loop reads by. Ordering by offer and then Numero keeps
        ' each offer's turnos together.
        Dim dtModulosOfertas As DataTable = DALENSINOBASICO.DB.Select(
                    New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, "Pk_OfertaTurno", SubSonic.AggregateFunction.GroupBy),
                    New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn, "Fk_OfertaCurricular", SubSonic.AggregateFunction.GroupBy),
                    New SubSonic.Aggregate(DALENSINOBASICO.OfertaTurnoModulo.NumeroColumn, "Numero", SubSonic.AggregateFunction.GroupBy)) _
            .From(DALENSINOBASICO.OfertaTurnoModulo.Schema) _
            .InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn) _
            .InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn) _
            .Where(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .And(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo).In(lModulos) _
            .OrderAsc(DALENSINOBASICO.OfertaTurnoModulo.Columns.Fk_OfertaModular).OrderAsc(DALENSINOBASICO.OfertaTurnoModulo.Columns.Numero) _
            .ExecuteDataSet().Tables(0)

        For Each row As DataRow In dtModulosOfertas.Rows
            Dim modulo As Integer = CInt(row.Item("Fk_OfertaCurricular"))
            Dim turno As Integer = CInt(row("Pk_OfertaTurno"))
            ' modulosOferta holds, per offer, the last turno key seen, so finding the offer
            ' already present means this is at least its second turno.
            Dim existeDuplicado As Boolean = modulosOferta.ContainsKey(modulo)

            retorno(turno) = existeDuplicado & "#" & CInt(row("Numero"))
            If existeDuplicado Then
                ' The earlier turno is rewritten with True while keeping its Numero. Example:
                ' offer 7 with turnos 11 (Numero 1) and 12 (Numero 2) first gives 11 "False#1";
                ' then 12 gets "True#2" and 11 becomes "True#1".
                retorno(modulosOferta(modulo)) = True & "#" & CInt(retorno(modulosOferta(modulo)).Split("#"c)(1))
            End If

            ' Updated after the flag check, so the next turno of the same offer marks this one.
            modulosOferta(modulo) = turno
        Next

        Return retorno
    End Function

    ''' <summary>
    ''' Builds one DTO per student enrolled in the given module of the class, restricted to the
    ''' module's distribution for the class's year. A pkOfertaTurno of 0 means every turno, and
    ''' excluiNF drops module lines whose situation is 5.
    ''' </summary>
    Public Function DaListaAlunosDaTurmaEModulo(pkTurma As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, excluiNF As Boolean) As List(Of DALDTOs.DTOAlunoDaTurmaEUnidadeCurricular)
        Dim retorno As New List(Of DALDTOs.DTOAlunoDaTurmaEUnidadeCurricular)

        Dim sqlView As String = DALENSINOBASICO.DB.Select(
            DALENSINOBASICO.Matricula.Columns.Pk_Matricula,
            DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma,
            DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
            DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula,
            DALENSINOBASICO.Matricula.Columns.DataMatricula,
            DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula,
            DALENSINOBASICO.Matricula.Columns.AlunoPIEF & " PIEF",
            DALENSINOBASICO.Matricula.Columns.AlunoComNEE & " NEE",
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo,
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula,
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.TransitaAno,
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.DataSituacao,
            DALENSINOBASICO.DistribuicaoModular.Columns.Fk_TipoAvaliacao
        ).From(DALENSINOBASICO.Matricula.Schema).
            InnerJoin(DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, DALENSINOBASICO.LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
            InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn).
            InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).
            InnerJoin(DALENSINOBASICO.DistribuicaoModular.Fk_MatrizModularColumn, DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn).
            Where(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma).
            And(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkDisciplina).
            And(DALENSINOBASICO.DistribuicaoModular.Columns.Fk_Ano).IsEqualTo(New InovarDal.DALENSINOBASICO.Turma(pkTurma).Fk_Ano).
            BuildSqlStatement()

        Dim dt As DataTable
        ' Joins enrolment, module line, turno, offer, matrix and distribution; the year filter
        ' loads the Turma entity for pkTurma to get its Fk_Ano.
        Dim oSqlQuery As SubSonic.SqlQuery = DALENSINOBASICO.DB.Select(
            DALENSINOBASICO.Matricula.Columns.Pk_Matricula,
            DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma,
            DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
            DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula,
            DALENSINOBASICO.Matricula.Columns.DataMatricula,
            DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula,
            DALENSINOBASICO.Matricula.Columns.AlunoPIEF & " PIEF",
            DALENSINOBASICO.Matricula.Columns.AlunoComNEE & " NEE",
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo,
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula,
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.TransitaAno,
            DALENSINOBASICO.LinhaMatriculaModulo.Columns.DataSituacao,
            DALENSINOBASICO.DistribuicaoModular.Columns.Fk_TipoAvaliacao
        ).From(DALENSINOBASICO.Matricula.Schema).
            InnerJoin(DALENSINOBASICO.LinhaMatriculaModulo.Fk_MatriculaColumn, DALENSINOBASICO.Matricula.Pk_MatriculaColumn).
            InnerJoin(DALENSINOBASICO.OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, DALENSINOBASICO.LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn).
            InnerJoin(DALENSINOBASICO.OfertaModular.Pk_OfertaModularColumn, DALENSINOBASICO.OfertaTurnoModulo.Fk_OfertaModularColumn).
            InnerJoin(DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn, DALENSINOBASICO.OfertaModular.Fk_MatrizModularColumn).
            InnerJoin(DALENSINOBASICO.DistribuicaoModular.Fk_MatrizModularColumn, DALENSINOBASICO.MatrizModular.Pk_MatrizModularColumn).
            Where(DALENSINOBASICO.OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma).
            And(DALENSINOBASICO.MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkDisciplina).
            And(DALENSINOBASICO.DistribuicaoModular.Columns.Fk_Ano).IsEqualTo(New InovarDal.DALENSINOBASICO.Turma(pkTurma).Fk_Ano)

        ' Appended to the same query before it runs; a nonzero value narrows the result to that
        ' single turno.
        If pkOfertaTurno <> 0 Then
            oSqlQuery.And(DALENSINOBASICO.OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo).IsEqualTo(pkOfertaTurno)
        End If

        ' Adds the exclusion only when requested; otherwise lines in every situation are returned.
        If (excluiNF = True) Then
            oSqlQuery.And(DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5)
        End If

        dt = oSqlQuery.ExecuteDataSet.Tables(0)

        ' Student identities are fetched once for the distinct student ids in the result, not per
        ' row.
        Dim identAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(DataTables.Distinct(Of Integer)(dt, DALENSINOBASICO.Matricula.Columns.Fk_Aluno))
        ' Situations are fetched once for the union of enrolment-level and module-line-level ids,
        ' so one dictionary serves both abbreviations.
        Dim Situacoes As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao((DataTables.Distinct(Of Integer)(dt, DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).Concat(DataTables.Distinct(Of Integer)(dt, DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula))).ToList())

        Dim u As New TalroZo.GLOBAL_.UtilService

        For Each row As DataRow In dt.Rows

            Dim pkAluno As Integer = CInt(row(DALENSINOBASICO.Matricula.Columns.Fk_Aluno))
            ' A student id missing from identAlunos makes the Dictionary indexer throw
            ' KeyNotFoundException rather than skip the row.
            Dim AlunoIdent As DALIDENT.IdentAluno = identAlunos(pkAluno)
            ' Rows whose student name reads as empty are left out of the result.
            If (u.TryGetValue(Of String)(AlunoIdent.Nome, "") = "") Then
                Continue For
            End If
            ' Both situation ids default to 1 when the value can't be read, and that id must then
            ' be present in Situacoes for the direct lookups below.
            Dim tmpSituacaoMatricula As Integer = u.TryGetValue(Of Integer)(row(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula), 1)
            Dim tmpSituacaoMatriculaModulo As Integer = u.TryGetValue(Of Integer)(row(DALENSINOBASICO.LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula), 1)
            Dim Sigla As String = Situacoes(tmpSituacaoMatricula).Abreviatura
            Dim SiglaModulo As String = Situacoes(tmpSituacaoMatriculaModulo).Abreviatura

            ' Argument order must match the DTO constructor: dates pass as strings defaulting to
            ' "", flags default to False, NumeroOrdemTurma and Fk_TipoAvaliacao default to 0.
            retorno.Add(New DALDTOs.DTOAlunoDaTurmaEUnidadeCurricular(pkAluno,
                                                                      AlunoIdent.Nome,
                                                                      CInt(row(DALENSINOBASICO.Matricula.Columns.Pk_Matricula)),
                                                                      AlunoIdent.NumeroProcesso,
                                                                      u.TryGetValue(Of Integer)(row(DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma), 0),
                                                                      tmpSituacaoMatricula, Sigla,
                                                                      u.TryGetValue(Of Boolean)(row(DALENSINOBASICO.LinhaMatriculaModulo.Columns.TransitaAno), False),
                                                                      CInt(row(DALENSINOBASICO.LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo)),
                                                                      pkTurma,
                                                                      tmpSituacaoMatriculaModulo, SiglaModulo,
                                                                      u.TryGetValue(Of String)(row(DALENSINOBASICO.LinhaMatriculaModulo.Columns.DataSituacao), ""),
                                                                      DataRows.Try(row, DALENSINOBASICO.DistribuicaoModular.Columns.Fk_TipoAvaliacao, 0),
                                                                      u.TryGetValue(Of String)(row(DALENSINOBASICO.Matricula.Columns.DataMatricula), ""),
                                                                      u.TryGetValue(Of String)(row(DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula), ""),
                                                                      u.TryGetValue(Of Boolean)(row("PIEF"), False),
                                                                      u.TryGetValue(Of Boolean)(row("NEE"), False),
                                                                      True))
        Next

        Return retorno
    End Function

End Class
End Namespace
