' Reads and writes enrolment state for MatriculaService through SubSonic queries. The queries walk
' from a class (Turma) through curricular offers, shift offers and enrolment lines
' (LinhaMatricula) to the enrolment (Matricula) and the curricular matrix behind each offer.
' Lookup methods keep only the first row of the resulting DataSet and turn an empty result or a
' database null into Nothing, which an Integer return makes 0. VerificaAlunoAM_TR and
' GetSituacaoMatriculaAlunos use 1 for the same case instead. Setter methods load an entity by id,
' assign fields and call Save. VerificaAlunoMatriculadoAnosAnterioresDaTurma combines these
' pieces: it finds earlier-year classes of the same course offer and enrols the given students
' that have no line there through GravaMatriculaAlunoNaTurma.
Imports BriteRix.OrgaoAdministracao.Administracao
Imports BriteRix.DALIDENT
Imports BriteRix.DALDTOs
Imports SubSonic
Imports System.Linq
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    Partial Public Class MatriculaService


        ''' <summary>
        ''' Obtém o identificador de uma linha de matricula através do identificador da matricula e da disciplina
        ''' </summary>
        ''' <param name="IDMatricula">Identificador da matricula</param>
        ''' <param name="IDDisciplina">Identificador da disciplina</param>
        ''' <returns>Identificador da linha de matrícula</returns>
        ''' <remarks></remarks>
        Public Function DaIDLinhaMatriculaPelaMatriculaDisciplina(ByVal IDMatricula As Integer, ByVal IDDisciplina As Integer) As Integer
            ' Holds the grouped query result; only the first cell of its first table is read.
            Dim IDLinhaMatricula As DataSet

            ' Three GroupBy aggregates turn the select into a GROUP BY on line id, enrolment id
            ' and discipline, so each enrolment line comes back once even if the joins repeat it.
            Dim AggregateArray(2) As Aggregate
            ' Column 0 is aliased IDLinhaMatricula and is the value returned below; the other two
            ' columns exist only for grouping.
            AggregateArray(0) = New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy)
            AggregateArray(1) = New Aggregate(Matricula.Pk_MatriculaColumn, AggregateFunction.GroupBy)
            AggregateArray(2) = New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy)

            ' All joins are inner joins, so a line is found only when its offer chain reaches a
            ' Curso and a NomeAnoEscolar row; a line missing either link yields no row and the
            ' method returns 0.
            IDLinhaMatricula = DB.Select(AggregateArray).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).ExecuteDataSet()

            ' With several matching lines (for example the same discipline under two training
            ' components), the first row wins and row order is left to the database.
            If IDLinhaMatricula.Tables(0).Rows.Count <> 0 Then
                Return (IDLinhaMatricula.Tables(0).Rows(0).Item(0))
            Else
                ' Nothing on an Integer return becomes 0, so callers must treat 0 as "no line
                ' found".
                Return Nothing
            End If
        End Function


        ''' <summary>
        ''' Obtém o identificador de uma linha de matricula através do identificador da matricula e da disciplina
        ''' </summary>
        ''' <param name="IDMatricula">Identificador da matricula</param>
        ''' <param name="IDDisciplina">Identificador da disciplina</param>
        ''' <returns>Identificador da linha de matrícula</returns>
        ''' <remarks></remarks>
        Public Function DaIDLinhaMatriculaPelaMatriculaDisciplina(ByVal IDMatricula As Integer, ByVal IDDisciplina As Integer, IdCompFormacao As Integer) As Integer
            ' Same query as the two-argument overload with an extra filter on the matrix training
            ' component.
            Dim IDLinhaMatricula As DataSet

            Dim AggregateArray(2) As Aggregate
            AggregateArray(0) = New Aggregate(LinhaMatricula.Pk_LinhaMatriculaColumn, "IDLinhaMatricula", AggregateFunction.GroupBy)
            AggregateArray(1) = New Aggregate(Matricula.Pk_MatriculaColumn, AggregateFunction.GroupBy)
            AggregateArray(2) = New Aggregate(MatrizCurricular.Fk_DisciplinaColumn, AggregateFunction.GroupBy)

            ' The extra condition on Fk_ComponenteFormacao separates lines of the same discipline
            ' that belong to different training components.
            IDLinhaMatricula = DB.Select(AggregateArray).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula) _
                                          .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
                                          .And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IdCompFormacao) _
                                          .ExecuteDataSet()

            ' Returns the first grouped row's IDLinhaMatricula, or 0 when the filters match
            ' nothing.
            If IDLinhaMatricula.Tables(0).Rows.Count <> 0 Then
                Return (IDLinhaMatricula.Tables(0).Rows(0).Item(0))
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Grava os dados da matricula transferida 
        ''' </summary>
        ''' <param name="IDMatriculaTransferida">Identificador da matricula transferida</param>
        ''' <param name="FKMatricula">identificador da matricula</param>
        ''' <param name="FKTipoEscola">identificador do tipo de escola</param>
        ''' <param name="CodigoEscola">Código da escola</param>
        ''' <param name="NomeEscola">Nome da escola</param>
        ''' <remarks></remarks>
        Public Sub GravaDadosMatriculaTransferida(ByVal IDMatriculaTransferida As Integer, ByVal FKMatricula As Integer, ByVal FKTipoEscola As Integer, ByVal CodigoEscola As String, ByVal NomeEscola As String)
            ' Loads the transferred-enrolment record by its id; there is no IsNew guard here, so
            ' Save runs whether or not a row with that id was loaded.
            Dim MatriculaTransf As New MatriculaTransferida(IDMatriculaTransferida)

            ' The four fields are overwritten together; any of them left unchanged by the caller
            ' still has to be passed in again.
            MatriculaTransf.Fk_Matricula = FKMatricula
            MatriculaTransf.Fk_TipologiaEscolaMISI = FKTipoEscola
            MatriculaTransf.CodigoEscola = CodigoEscola
            MatriculaTransf.NomeEscola = NomeEscola
            MatriculaTransf.Save()
        End Sub

        ''' <summary>
        ''' Grava a data de início do contrato da matricula
        ''' </summary>
        ''' <param name="IDMatricula">Identificador da matricula</param>
        ''' <param name="DataContrato">Data do contrato</param>
        ''' <remarks></remarks>
        Public Sub GravaDadosMatriculaDataContrato(ByVal IDMatricula As Integer, ByVal DataContrato As String)
            ' Loads the enrolment by id; the date is written only to an existing record.
            Dim Matricula As New Matricula(IDMatricula)

            ' An unknown id makes the method return silently instead of creating an enrolment.
            If Matricula.IsNew = True Then
                Exit Sub
            End If

            ' A blank string or the unfilled mask "  -  -" clears the contract start date instead
            ' of failing the conversion.
            If Trim(DataContrato) = "" Or DataContrato = "  -  -" Then
                Matricula.DataInicioContratoHasValue = False

            ElseIf IsDate(DataContrato) = False Then
                ' Text that IsDate rejects also clears the date, so bad input erases a stored
                ' value rather than raising an error.
                Matricula.DataInicioContratoHasValue = False
            Else
                ' Only text that passed IsDate reaches the UtilService conversion.
                Matricula.DataInicioContrato = UtilService.CDateMinha(DataContrato)
            End If

            ' Save persists either the new date or the cleared flag.
            Matricula.Save()
        End Sub

        ''' <summary>
        ''' Grava a data da matricula
        ''' </summary>
        ''' <param name="IDMatricula">Identificador da matricula</param>
        ''' <param name="DataMatricula">Data da matricula</param>
        ''' <remarks></remarks>
        Public Sub GravaDadosMatriculaDataMatricula(ByVal IDMatricula As Integer, ByVal DataMatricula As String)
            ' Loads the enrolment by id; an id with no record ends the method without saving.
            Dim Matricula As New Matricula(IDMatricula)

            If Matricula.IsNew = True Then
                Exit Sub
            End If


            ' Unlike the contract date, the text is not checked first, so blank or invalid input
            ' is passed straight to UtilService.CDateMinha.
            Matricula.DataMatricula = UtilService.CDateMinha(DataMatricula)


            Matricula.Save()
        End Sub

        ''' <summary>
        ''' Returns the situation id of the enrolment line for a discipline; IDComponenteFormacao 0
        ''' means "any training component".
        ''' </summary>
        Public Function DaIDSituacaoMatriculaPelaMatriculaDisciplina(ByVal IDMatricula As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer) As Integer
            Dim IDSituacaoMatricula As New DataSet

            ' With 0 the component filter is left out, so a discipline offered under several
            ' components may match more than one line.
            If IDComponenteFormacao = 0 Then
                IDSituacaoMatricula = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula).From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).ExecuteDataSet()
            Else
                ' A non-zero component narrows the match to the matrix row of that component.
                IDSituacaoMatricula = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula).From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina).And(MatrizCurricular.Columns.Fk_ComponenteFormacao).IsEqualTo(IDComponenteFormacao).ExecuteDataSet()
            End If
            ' No matching line gives Nothing, which the Integer return turns into 0.
            If IDSituacaoMatricula.Tables(0).Rows.Count = 0 Then
                Return Nothing
            End If

            ' A line whose situation column is null also yields 0, so callers cannot tell "no
            ' line" from "no situation".
            If IDSituacaoMatricula.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                Return Nothing
            Else
                ' Only the first row is used; with several lines, row order is left to the
                ' database.
                Return IDSituacaoMatricula.Tables(0).Rows(0).Item(0)
            End If
        End Function

        ''' <summary>
        ''' Lists the distinct enrolment ids in a class whose lines are in one of the three
        ''' situations passed to In.
        ''' </summary>
        Public Function GetMatriculasAM_TR_MT(ByVal IDTurma As Integer) As List(Of Integer)
            Dim dtMatriculas As New DataSet

            ' "DISTINCT " is prefixed to the column text so the SQL itself removes duplicates
            ' across the lines of each enrolment.
            dtMatriculas = DB.Select("DISTINCT " & LinhaMatricula.Columns.Fk_Matricula).From(OfertaCurricular.Schema) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .Where(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(SituacaoMatricula.Estado.AnoMatriculado, SituacaoMatricula.Estado.Transferido, SituacaoMatricula.Saiu) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(SituacaoMatricula.Estado.AnularMatricula) _
                .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                .ExecuteDataSet()

            ' The table-level Distinct on Fk_Matricula is cast to IEnumerable(Of Integer), so the
            ' column must hold integer values for the cast to succeed.
            Return CType(dtMatriculas.Tables(0).Distinct("Fk_Matricula"), IEnumerable(Of Integer)).ToList()
        End Function

        ''' <summary>
        ''' Same filter as GetMatriculasAM_TR_MT but also returns the situation abbreviation per
        ''' enrolment.
        ''' </summary>
        Public Function GetMatriculas_AM_TR_MT(ByVal IDTurma As Integer) As Dictionary(Of Integer, String)
            Dim dItens As New Dictionary(Of Integer, String)
            Dim dtMatriculas As DataSet

            ' Joining SituacaoMatricula supplies Abreviatura; DISTINCT now applies to the
            ' id/abbreviation pair, so an enrolment with lines in two situations yields two rows.
            dtMatriculas = DB.Select("DISTINCT " & LinhaMatricula.Columns.Fk_Matricula, SituacaoMatricula.Columns.Abreviatura).From(OfertaCurricular.Schema) _
                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                .Where(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(SituacaoMatricula.Estado.AnoMatriculado, SituacaoMatricula.Estado.Transferido, SituacaoMatricula.Saiu) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(SituacaoMatricula.Estado.AnularMatricula) _
                .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
                .ExecuteDataSet()

            Dim idMatricula As Integer
            Dim sAbrev As String
            ' Rows are read through the Try extension with fallbacks 0 for the id and "X" for the
            ' abbreviation.
            For Each row As DataRow In dtMatriculas.Tables(0).Rows
                idMatricula = row.Try("FK_Matricula", 0)
                sAbrev = row.Try(Of String)("Abreviatura", "X")

                ' The first abbreviation seen per enrolment is kept, so with lines in two
                ' situations the result depends on row order.
                If Not dItens.ContainsKey(idMatricula) Then
                    dItens.Add(idMatricula, sAbrev)
                End If
            Next

            Return dItens
        End Function

        ''' <summary>
        ''' Obtém os dados da situação da matricula através do identificador da matricula
        ''' </summary>
        ''' <param name="IDMatricula">Identificador da matricula</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DaDadosSituacaoAlunoPelaMatricula(ByVal IDMatricula As Integer) As String
            ' Loads a LinhaMatricula by its Fk_Matricula column; the result is built from that one
            ' line of the enrolment.
            Dim LinMat As New LinhaMatricula(LinhaMatricula.Columns.Fk_Matricula, IDMatricula)

            ' No line for the enrolment returns "0#": situation 0 and an empty date part.
            If LinMat.IsNew Then
                Return ("0#")
            End If

            ' The result has the form "situation#date"; the date part is filled only when the line
            ' has a situation date.
            If LinMat.DataSituacaoHasValue = True Then

                ' An excluded student keeps the excluded situation only if MISIService confirms
                ' absences in every discipline.
                If LinMat.Fk_SituacaoMatricula = SituacaoMatricula.Estado.Excluido Then
                    Dim SrvMISI As New MISIService

                    ' For example, situation Excluido with the date set returns "situacao#data"
                    ' when the check passes, and "1#" when it fails.
                    If SrvMISI.VerificaAlunoExcluidoFaltasTodasDisciplinas(IDMatricula) = True Then
                        Return (LinMat.Fk_SituacaoMatricula & "#" & LinMat.DataSituacao)
                    Else
                        Return ("1#")
                    End If
                Else
                    ' The date is concatenated by implicit string conversion, so its text form
                    ' follows the current culture.
                    Return (LinMat.Fk_SituacaoMatricula & "#" & LinMat.DataSituacao)

                End If

            Else
                ' Without a situation date only the situation id and the separator are returned,
                ' for example "5#".
                Return (LinMat.Fk_SituacaoMatricula & "#")

            End If


        End Function

        ''' <summary>
        ''' Vericica se o aluno já foi matriculado em anos anteriores da turma, e não se cumpriu essa matricula devido ao facto do sistema
        ''' ter deixado entrar os alunos que não tinham todas as autorizações
        ''' </summary>
        ''' <param name="ListaIDAlunos">Lista identificador dos alunos</param>
        ''' <param name="IDTurma">Identificador da turma</param>
        ''' <remarks></remarks>
        Public Sub VerificaAlunoMatriculadoAnosAnterioresDaTurma(ByVal ListaIDAlunos As List(Of Integer), ByVal IDTurma As Integer, Utilizador As String)
            ' Collects the year ids of the earlier classes whose enrolments are checked.
            Dim ListaIDAnos As New List(Of Integer)
            ' The class is loaded to read its year and NumeroOfertaCurso, which identify its
            ' sibling classes of earlier years.
            Dim Turma As New Turma(IDTurma)
            ' Passed as the units argument to GravaMatriculaAlunoNaTurma for every enrolment
            ' created here.
            Const Unidades As Integer = 0

            ' Fk_Ano 14 has no earlier year, 15 has only 14, and any other year checks both 14 and
            ' 15.
            Select Case Turma.Fk_Ano
                Case 14
                    Exit Sub

                Case 15
                    ListaIDAnos.Add(14)

                Case Else
                    ListaIDAnos.Add(14)
                    ListaIDAnos.Add(15)
            End Select

            For Contador As Integer = 0 To ListaIDAnos.Count - 1
                Dim IDTurmaAnoAnte As Integer = 0

                Dim DataSet As DataSet
                Dim aKey() As String = {Turma.Columns.Pk_Turma}

                ' Finds the class of the same course offer number in the earlier year; only the
                ' first row is used.
                DataSet = DB.Select(aKey) _
                    .From(Turma.Schema) _
                    .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(Turma.NumeroOfertaCurso) _
                    .And(Turma.Columns.Fk_Ano).IsEqualTo(ListaIDAnos(Contador)) _
                    .ExecuteDataSet()

                If DataSet.Tables(0).Rows.Count <> 0 Then
                    IDTurmaAnoAnte = DataSet.Tables(0).Rows(0).Item(0)
                End If

                ' No earlier class for that year means there is nothing to check, so the next year
                ' is tried.
                If IDTurmaAnoAnte = 0 Then
                    Continue For
                End If

                ' The id of the AnoMatriculado situation, looked up once per earlier class and
                ' used for every discipline slot of the new row.
                Dim IDSituacaoAM = DaIDSituacaoMatricula(SituacaoMatricula.Estado.AnoMatriculado, "X")

                Dim TotalDisciplinas As Integer

                ' The discipline count of the earlier class is used both to build the offer values
                ' and to tell GravaMatriculaAlunoNaTurma how many slots are real.
                TotalDisciplinas = DaNumeroTotalDisciplinasTurma(IDTurmaAnoAnte)

                Dim ListaValoresOfertaCurricular As List(Of String)
                ' The list is indexed from 0 to 19 below, so it must hold at least 20 entries or
                ' the DTO construction throws ArgumentOutOfRangeException.
                ListaValoresOfertaCurricular = DaListaValoresOfertaCurricular(IDTurmaAnoAnte, TotalDisciplinas)

                ' Each student is checked against the earlier class on their own; students already
                ' enrolled there are left untouched.
                For contador2 As Integer = 0 To ListaIDAlunos.Count - 1
                    Dim dataMatriculaLocal As DataSet

                    Dim aKey2() As String = {LinhaMatricula.Columns.Pk_LinhaMatricula}

                    ' Any enrolment line of the student in the earlier class, whatever its
                    ' situation, counts as already enrolled.
                    dataMatriculaLocal = DB.Select(aKey2) _
                        .From(LinhaMatricula.Schema) _
                        .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                        .InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn) _
                        .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurmaAnoAnte) _
                        .And(Matricula.Columns.Fk_Aluno).IsEqualTo(ListaIDAlunos(contador2)) _
                        .ExecuteDataSet()

                    ' Only a student with no line at all in the earlier class gets a new
                    ' enrolment.
                    If dataMatriculaLocal.Tables(0).Rows.Count = 0 Then
                        ' Loads the student to copy the process number, which is used both as
                        ' process and order number, and the name.
                        Dim IdentAluno = New BriteRix.DALIDENT.IdentAluno(ListaIDAlunos(contador2))

                        Dim List As New List(Of DTOPautadaTurma)

                        ' Builds a single grade-sheet row in which every one of the 20 discipline
                        ' situations is AnoMatriculado, and every offer value gets the "#0" suffix
                        ' appended.
                        List.Add(New DTOPautadaTurma(IdentAluno.NumeroProcesso, _
                                                             IdentAluno.NumeroProcesso, _
                                                             IdentAluno.Nome, _
                                                             "", 0, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, 1, _
                                                             IDSituacaoAM, _
                                                             ListaValoresOfertaCurricular(0) & "#0", _
                                                             ListaValoresOfertaCurricular(1) & "#0", _
                                                             ListaValoresOfertaCurricular(2) & "#0", _
                                                             ListaValoresOfertaCurricular(3) & "#0", _
                                                             ListaValoresOfertaCurricular(4) & "#0", _
                                                             ListaValoresOfertaCurricular(5) & "#0", _
                                                             ListaValoresOfertaCurricular(6) & "#0", _
                                                             ListaValoresOfertaCurricular(7) & "#0", _
                                                             ListaValoresOfertaCurricular(8) & "#0", _
                                                             ListaValoresOfertaCurricular(9) & "#0", _
                                                             ListaValoresOfertaCurricular(10) & "#0", _
                                                             ListaValoresOfertaCurricular(11) & "#0", _
                                                             ListaValoresOfertaCurricular(12) & "#0", _
                                                             ListaValoresOfertaCurricular(13) & "#0", _
                                                             ListaValoresOfertaCurricular(14) & "#0", _
                                                             ListaValoresOfertaCurricular(15) & "#0", _
                                                             ListaValoresOfertaCurricular(16) & "#0", _
                                                             ListaValoresOfertaCurricular(17) & "#0", _
                                                             ListaValoresOfertaCurricular(18) & "#0", _
                                                             ListaValoresOfertaCurricular(19) & "#0"))

                        Dim DataTabela As New DataTable

                        ' The table must come from InicializaPautaTurmaDisciplinas because
                        ' Rows.Add below fills columns by position, so its column order must match
                        ' the order of the values.
                        DataTabela = InicializaPautaTurmaDisciplinas()

                        For Each pTurma As DTOPautadaTurma In List
                            ' Sixty-five values: five identity fields, twenty T/S pairs and twenty
                            ' OCLM offer values.
                            DataTabela.Rows.Add(pTurma.Processo, _
                                    pTurma.NumeroOrdemTurma, _
                                    pTurma.Nome, _
                                    pTurma.NomeAbreviado, _
                                    pTurma.Idade, _
                                    pTurma.T1, _
                                    pTurma.S1, _
                                    pTurma.T2, _
                                    pTurma.S2, _
                                    pTurma.T3, _
                                    pTurma.S3, _
                                    pTurma.T4, _
                                    pTurma.S4, _
                                    pTurma.T5, _
                                    pTurma.S5, _
                                    pTurma.T6, _
                                    pTurma.S6, _
                                    pTurma.T7, _
                                    pTurma.S7, _
                                    pTurma.T8, _
                                    pTurma.S8, _
                                    pTurma.T9, _
                                    pTurma.S9, _
                                    pTurma.T10, _
                                    pTurma.S10, _
                                    pTurma.T11, _
                                    pTurma.S11, _
                                    pTurma.T12, _
                                    pTurma.S12, _
                                    pTurma.T13, _
                                    pTurma.S13, _
                                    pTurma.T14, _
                                    pTurma.S14, _
                                    pTurma.T15, _
                                    pTurma.S15, _
                                    pTurma.T16, _
                                    pTurma.S16, _
                                    pTurma.T17, _
                                    pTurma.S17, _
                                    pTurma.T18, _
                                    pTurma.S18, _
                                    pTurma.T19, _
                                    pTurma.S19, _
                                    pTurma.T20, _
                                    pTurma.S20, _
                                    pTurma.OCLM1, _
                                    pTurma.OCLM2, _
                                    pTurma.OCLM3, _
                                    pTurma.OCLM4, _
                                    pTurma.OCLM5, _
                                    pTurma.OCLM6, _
                                    pTurma.OCLM7, _
                                    pTurma.OCLM8, _
                                    pTurma.OCLM9, _
                                    pTurma.OCLM10, _
                                    pTurma.OCLM11, _
                                    pTurma.OCLM12, _
                                    pTurma.OCLM13, _
                                    pTurma.OCLM14, _
                                    pTurma.OCLM15, _
                                    pTurma.OCLM16, _
                                    pTurma.OCLM17, _
                                    pTurma.OCLM18, _
                                    pTurma.OCLM19, _
                                    pTurma.OCLM20
                                                           )

                            ' Accepting changes marks the new row as unchanged.
                            DataTabela.AcceptChanges()
                        Next

                        Dim DadosTurmaDisciplinas As New DataSet
                        ' The table is wrapped in a DataSet only to iterate its rows as DataRows.
                        DadosTurmaDisciplinas.Tables.Add(DataTabela)

                        For Each DataRowPauta As DataRow In DadosTurmaDisciplinas.Tables(0).Rows
                            ' Each row is written to the earlier class with zero units, False and
                            ' the given user, which creates the missing enrolment.
                            GravaMatriculaAlunoNaTurma(DataRowPauta, IDTurmaAnoAnte, Unidades, TotalDisciplinas, False, Utilizador)
                        Next
                    End If

                Next

            Next

        End Sub

        ''' <summary>
        ''' Obtém o identificador do componente de formação através do identificador da linha que está associada com a disciplina e matrícula do aluno
        ''' </summary>
        ''' <param name="IDLinhaMatricula">Identificador da linha de matricula</param>
        ''' <returns>Identificador do componente de formacao </returns>
        ''' <remarks></remarks>
        Public Function DaIDComponenteFormacaoPelaLinhaMatricula(ByVal IDLinhaMatricula As Integer) As Integer
            ' Holds the training component found for the enrolment line.
            Dim ComponenteFormacao As New DataSet

            ' Walks from the line's shift offer up to the curricular matrix to read its
            ' Fk_ComponenteFormacao.
            ComponenteFormacao = DB.Select(MatrizCurricular.Columns.Fk_ComponenteFormacao).From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(IDLinhaMatricula).ExecuteDataSet()

            ' An unknown line id gives Nothing, which the Integer return turns into 0.
            If ComponenteFormacao.Tables(0).Rows.Count = 0 Then
                Return Nothing
            End If

            ' A matrix row without a training component also returns 0.
            If ComponenteFormacao.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                Return Nothing
            Else
                Return ComponenteFormacao.Tables(0).Rows(0).Item(0)
            End If
        End Function

        ''' <summary>
        ''' Obtém o identificador do componente de formação através da Oferta turno
        ''' </summary>
        ''' <param name="IDOfertaTurno">Identificador do ofertaTurno</param>
        ''' <returns>Identificador do componente de formacao </returns>
        ''' <remarks></remarks>
        Public Function DaIDComponenteFormacaoPelaOfertaTurno(ByVal IDOfertaTurno As Integer) As Integer
            Dim ComponenteFormacao As New DataSet

            ' Same walk as the previous method but starting at the shift offer, so LinhaMatricula
            ' is not joined and the offer need not have any enrolment lines.
            ComponenteFormacao = DB.Select(MatrizCurricular.Columns.Fk_ComponenteFormacao).From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(IDOfertaTurno).ExecuteDataSet()

            ' No matching offer returns 0.
            If ComponenteFormacao.Tables(0).Rows.Count = 0 Then
                Return Nothing
            End If

            ' A null training component returns 0 as well.
            If ComponenteFormacao.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                Return Nothing
            Else
                Return ComponenteFormacao.Tables(0).Rows(0).Item(0)
            End If
        End Function

        ''' <summary>
        ''' Verifica se o aluno ao tirar a matricula apresenta o estado de anomatricula ou de transferido através do identificador da matricula 
        ''' </summary>
        ''' <param name="IDMatricula">Identificador da matricula</param>
        ''' <returns>Identificador da situação encontrada, ou 1 se não existir</returns>
        ''' <remarks></remarks>
        Public Function VerificaAlunoAM_TR(ByVal IDMatricula As Integer) As Integer
            ' Only these two situations are searched.
            Dim AnoMatriculado As Integer = SituacaoMatricula.Estado.AnoMatriculado
            Dim Transferido As Integer = SituacaoMatricula.Estado.Transferido
            Dim dtLinhaMatric As New DataSet
            Dim ListaIDSituacao As List(Of Integer)
            ListaIDSituacao = New List(Of Integer)

            ListaIDSituacao.Add(AnoMatriculado)
            ListaIDSituacao.Add(Transferido)

            ' Sorting ascending makes the first row the lower of the two situation ids when the
            ' enrolment has lines in both.
            dtLinhaMatric = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula).From(LinhaMatricula.Schema).Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(ListaIDSituacao) _
                .OrderAsc(LinhaMatricula.Columns.Fk_SituacaoMatricula).ExecuteDataSet()

            ' 1 is returned when the enrolment has no line in either situation.
            If dtLinhaMatric.Tables(0).Rows.Count = 0 Then
                Return 1
            End If

            ' A null first value also returns 1.
            If dtLinhaMatric.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                Return 1
            Else
                Return dtLinhaMatric.Tables(0).Rows(0).Item(0)
            End If

        End Function

        ''' <summary>
        ''' Obtém a situação da matricula de cada aluno
        ''' </summary>
        ''' <param name="ListaIDMatricula">Lista de Identificador da matricula</param>
        ''' <returns>Situação da matricula por identificador da matricula</returns>
        ''' <remarks></remarks>
        Public Function GetSituacaoMatriculaAlunos(ByVal ListaIDMatricula As List(Of Integer)) As Dictionary(Of Integer, Integer)
            ' Maps each enrolment id to one situation id.
            Dim retorno As New Dictionary(Of Integer, Integer)

            ' An empty list returns an empty dictionary without querying, since In over an empty
            ' list would not give a usable query.
            If ListaIDMatricula.Count = 0 Then
                Return retorno
            End If

            ' Fetches every distinct enrolment/situation pair of the given enrolments, ignoring
            ' lines without a situation.
            Dim dt = DB.Select("DISTINCT " & LinhaMatricula.Columns.Fk_Matricula, LinhaMatricula.Columns.Fk_SituacaoMatricula) _
                .From(LinhaMatricula.Schema) _
                .Where(LinhaMatricula.Columns.Fk_Matricula).In(ListaIDMatricula) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotNull() _
                .OrderAsc(LinhaMatricula.Columns.Fk_SituacaoMatricula) _
                .ExecuteDataSet()


            Dim _currMat As Integer

            Dim _rows() As DataRow
            For Contador As Integer = 0 To ListaIDMatricula.Count - 1

                _currMat = ListaIDMatricula.Item(Contador)

                ' A repeated id in the input list keeps the value already computed for its first
                ' occurrence.
                If retorno.ContainsKey(_currMat) Then
                    Continue For
                End If

                ' Selects this enrolment's rows from the fetched table, lowest situation first.
                _rows = dt.Tables(0).Select("FK_Matricula = " & _currMat & "", "FK_SituacaoMatricula ASC")

                ' An enrolment with no situated line gets 1.
                If _rows Is Nothing OrElse _rows.Count = 0 Then
                    retorno.Add(_currMat, 1)

                ElseIf _rows.Count = 1 Then
                    ' With a single situation that value is used; Try falls back to 0.
                    retorno.Add(_currMat, _rows(0).Try("Fk_SituacaoMatricula", 0))

                ElseIf dt.Tables(0).Select("FK_Matricula = " & _currMat & " AND Fk_SituacaoMatricula = 1").Count > 0 Then
                    retorno.Add(_currMat, 1)

                Else
                    ' Otherwise the lowest situation is used; for example rows 3 and 5 give 3.
                    retorno.Add(_currMat, _rows(0).Try("Fk_SituacaoMatricula", 0))

                End If

            Next


            Return retorno

        End Function

        ''' <summary>
        ''' Obtém a lista de matriculas de aluno desta turma, que não têm a data do contrato
        ''' Retira o aluno da matricula que se encontra no calculo dos indicadores
        ''' </summary>
        ''' <param name="IDTurma"> Identificador da turma </param>
        ''' <param name="IDMatricula">Identificador da matricula</param>
        ''' <returns>Lista de Identificadores da matricula</returns>
        ''' <remarks></remarks>
        Public Function DaListaIDMatriculasSemDataContrato(ByVal IDTurma As Integer, ByVal IDMatricula As Integer) As List(Of Integer)
            ' Collects enrolment ids in the order first met, without repeats.
            Dim ListaIDMatriculas As New List(Of Integer)
            Dim Matriculas As DataSet
            Dim RowMatricula As DataRow

            ' Grouping by class and enrolment returns one row per enrolment of the class whose
            ' contract start date is null, leaving out IDMatricula itself.
            Matriculas = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)).From(Turma.Schema) _
                                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                                .Where(Matricula.Columns.Pk_Matricula).IsNotEqualTo(IDMatricula) _
                                .And(Turma.Columns.Pk_Turma).IsEqualTo(IDTurma) _
                                .And(Matricula.Columns.DataInicioContrato).IsNull() _
                                .ExecuteDataSet()

            For Each RowMatricula In Matriculas.Tables(0).Rows
                ' The Contains check keeps the list free of repeated ids.
                If ListaIDMatriculas.Contains(RowMatricula.Item("IDMatricula")) = False Then
                    ListaIDMatriculas.Add(RowMatricula.Item("IDMatricula"))
                End If
            Next RowMatricula

            Return ListaIDMatriculas
        End Function

    End Class
End Namespace
