' Builds per-student lists for a class's assessment screens and for a student's own subject list,
' covering ordinary subjects and modules alike. The methods query through the DB query builder,
' then fetch related data in batches keyed on the distinct ids in the result, rather than one
' lookup per row. Each result row becomes a DTO. Module queries alias their columns to the subject
' names (Pk_Disciplina, Pk_OfertaTurno, Pk_LinhaMatricula), so both kinds fill the same DTO types.
' A trailing Boolean on each DTO separates module entries from subject entries.
Imports System.Web
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports i9.Services.CredentialManager

Namespace InovarProfij
Partial Public Class TurmasService
#Region "PCO"
    ''' <summary>
    ''' Returns one entry per student line, with grades for periods 1 to 3, and proposed grades for
    ''' subject lines only. It takes the subject lines and the module lines from the two list
    ''' methods, both asked to drop students who do not attend. Grades for every line are then read
    ''' in two batched queries, one per grade table, and matched to students in memory. A line
    ''' without a grade row still appears, with all grade texts empty.
    ''' </summary>
    Public Function DaListaDeAlunosComPropostasAvaliacao(pkTurma As Integer, pkOfertaTurno As Integer, pkDisciplina As Integer) As List(Of DTOAlunoPropostaAvaliacaoProfij)
        Dim lstAlunosAvDisciplina As List(Of DTOAlunoDaTurmaEUnidadeCurricular) = DaListaAlunosDaTurmaEDisciplina(pkTurma, pkDisciplina, pkOfertaTurno, True)
        Dim lstAlunosAvModulo As List(Of DTOAlunoDaTurmaEUnidadeCurricular) = DaListaAlunosDaTurmaEModulo(pkTurma, pkDisciplina, pkOfertaTurno, True)

        ' The IN list is built from the subject lines only, so module lines never match
        ' LinhaMatriculaNota rows.
        Dim TodasAsNotasDasLinhasMatricula = DB.Select().From(LinhaMatriculaNota.Schema).Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula)
        Dim todasNotasLinhas As List(Of LinhaMatriculaNota) = TodasAsNotasDasLinhasMatricula.In(lstAlunosAvDisciplina.Select(Function(x) x.FK_LinhaMatricula)).ExecuteAsCollection(Of LinhaMatriculaNotaCollection)().ToList()

        ' Module grade rows are keyed by module line id, which the module student DTO carries in
        ' FK_LinhaMatricula.
        Dim TodasAsNotasDasLinhasMatriculaModulo = DB.Select().From(LinhaMatriculaNotasModulo.Schema).Where(LinhaMatriculaNotasModulo.Columns.Fk_LinhaMatriculaModulo)
        Dim todasNotasModulo As List(Of LinhaMatriculaNotasModulo) = TodasAsNotasDasLinhasMatriculaModulo.In(lstAlunosAvModulo.Select(Function(x) x.FK_LinhaMatricula)).ExecuteAsCollection(Of LinhaMatriculaNotasModuloCollection)().ToList()

        Dim lstRet As New List(Of DTOAlunoPropostaAvaliacaoProfij)
        ' Subject rows come first, then module rows. A module line takes its grades from its
        ' module grade row, which holds no proposed grades, so those stay empty.
        For Each aluno As DTOAlunoDaTurmaEUnidadeCurricular In lstAlunosAvDisciplina.Concat(lstAlunosAvModulo)
            ' The defaults stay empty strings whenever no grade row is found for the line.
            Dim notaPropostaAv1P As String = ""
            Dim notaAv1P As String = ""
            Dim notapropostaAv2P As String = ""
            Dim notaAv2P As String = ""
            Dim notaPropostaAv3P As String = ""
            Dim notaAv3P As String = ""

            'Vamos tentar obter as notas da Av
            If aluno.IsModulo Then
                ' Find returns the first match or Nothing, so a module line with no grade row
                ' keeps empty grades.
                Dim linhaNotaModulo As LinhaMatriculaNotasModulo = todasNotasModulo.Find(Function(x) x.Fk_LinhaMatriculaModulo = aluno.FK_LinhaMatricula)
                If linhaNotaModulo IsNot Nothing Then
                    notaAv1P = linhaNotaModulo.Nota1P
                    notaAv2P = linhaNotaModulo.Nota2P
                    notaAv3P = linhaNotaModulo.Nota3P
                End If
            ElseIf todasNotasLinhas.Exists(Function(x) x.Fk_LinhaMatricula = aluno.FK_LinhaMatricula) Then
                Dim linhaMatNota As LinhaMatriculaNota = todasNotasLinhas.Where(Function(x) x.Fk_LinhaMatricula = aluno.FK_LinhaMatricula)(0)

                notaAv1P = linhaMatNota.Nota1P
                notaAv2P = linhaMatNota.Nota2P
                notaAv3P = linhaMatNota.Nota3P

                notaPropostaAv1P = linhaMatNota.NotaProposta1P
                notapropostaAv2P = linhaMatNota.NotaProposta2P
                notaPropostaAv3P = linhaMatNota.NotaProposta3P
            End If
            ' FK_LinhaMatricula and IsModulo are copied through, so a caller can tell which grade
            ' table an entry belongs to.
            lstRet.Add(New DTOAlunoPropostaAvaliacaoProfij(aluno.Ordem, aluno.Processo, aluno.NomeAluno, aluno.DescricaoSituacaoDisciplina, aluno.DataSituacaoDisciplina, 0, 0, notaPropostaAv1P, notaAv1P, 0, 0, notapropostaAv2P, notaAv2P, 0, 0, notaPropostaAv3P, notaAv3P, aluno.FK_LinhaMatricula, aluno.FK_TipoAvaliacao, aluno.FK_Situacao, aluno.DescricaoSituacao, aluno.FK_SituacaoDisciplina, aluno.PK_Aluno, aluno.IsModulo))
        Next
        Return lstRet
    End Function
#End Region
    ''' <summary>
    ''' Lists a student's enrolment subjects in curriculum order, then appends subjects added to
    ''' that student's curriculum. soMatriculado drops lines marked NaoFrequenta.
    ''' mostrarTodasDiscPauta = False keeps only subjects flagged to show on the grade sheet.
    ''' </summary>
    Public Function DaListaDisciplinasAluno(pkMatricula As Integer, soMatriculado As Boolean, mostrarTodasDiscPauta As Boolean) As List(Of DTODisciplinaAlunoProfij)
        Dim LstRet As New List(Of DTODisciplinaAlunoProfij)
        Dim dataTableDisciplinas As DataTable
        ' The joins go from enrolment line through shift offer and curricular offer to curriculum
        ' matrix and subject. Each row is one subject line with its shift and optional group.
        Dim selQuery As SqlQuery = DB.Select(
            Disciplina.Columns.Pk_Disciplina + " AS Pk_Disciplina",
            Disciplina.Columns.NomeExtenso + " AS NomeExtenso",
            MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar + " AS Fk_GrupoOpcaoDisciplinar",
            OfertaTurno.Columns.Pk_OfertaTurno + " AS Pk_OfertaTurno",
            OfertaTurno.Columns.Numero + " AS Numero",
            LinhaMatricula.Columns.Pk_LinhaMatricula + " AS Pk_LinhaMatricula"
        ).From(LinhaMatricula.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
         .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
         .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
         .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
         .Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula)
        ' The filter is chained onto selQuery before execution, so it only takes effect when added
        ' before ExecuteDataSet.
        If soMatriculado Then
            selQuery.And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(Enumerados.SituacaoMatricula.NaoFrequenta)
        End If
        If mostrarTodasDiscPauta = False Then
            selQuery.And(MatrizCurricular.Columns.MostraDisciplinaNaPauta).IsEqualTo(1)
        End If
        selQuery.OrderAsc(MatrizCurricular.Columns.Ordem)
        dataTableDisciplinas = selQuery.ExecuteDataSet().Tables(0)
        ' Shift ids are deduplicated so the shift check runs once for the whole list, not once per
        ' row.
        Dim TurnosMatricula As List(Of Integer) = dataTableDisciplinas.Distinct(Of Integer)("Pk_OfertaTurno").ToList()
        Dim hashTeemTurnoDisciplinas As Dictionary(Of Integer, Boolean) = VerificaListaDisciplinasTeemTurno(TurnosMatricula)


        For Each dr As DataRow In dataTableDisciplinas.Rows
            ' The display name is built in order: subject name, then optional-group suffix, then
            ' shift tag. For example, Numero 2 on a shift flagged True ends in " (T2)".
            Dim nomeDisciplina As String = CStr(dr("NomeExtenso"))
            Dim pkGrupoOpcaoDisc As Integer = CInt(dr("Fk_GrupoOpcaoDisciplinar"))
            Dim pkTurnoMat As Integer = CInt(dr("Pk_OfertaTurno"))
            nomeDisciplina += EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(pkGrupoOpcaoDisc, False)
            ' The Dictionary indexer throws if a row's shift id is missing, so every distinct
            ' shift passed in must come back as a key.
            If hashTeemTurnoDisciplinas(pkTurnoMat) Then
                nomeDisciplina += " (T" & CInt(dr("Numero")) & ")"
            End If
            LstRet.Add(New DTODisciplinaAlunoProfij(dr.[Try]("Pk_Disciplina", 0), nomeDisciplina, pkGrupoOpcaoDisc, pkTurnoMat, CInt(dr("Pk_LinhaMatricula")), False))

        Next

        ' Curriculum additions already present in the list are excluded by subject id, so no
        ' subject appears twice. Added subjects have no shift, group or line, so they are stored
        ' with 0 for each. Because they are appended after the loop, they sit after the ordered
        ' subjects.
        Dim adicoesCE = DB.Select(Disciplina.Columns.Pk_Disciplina + " AS Pk_Disciplina", Disciplina.Columns.NomeExtenso + " AS NomeExtenso").From(AdicaoCurriculoAluno.Schema) _
                                   .InnerJoin(Disciplina.Pk_DisciplinaColumn, AdicaoCurriculoAluno.Fk_DisciplinaColumn) _
                                   .Where(AdicaoCurriculoAluno.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                                   .And(AdicaoCurriculoAluno.Columns.Fk_Disciplina).NotIn(LstRet.Select(Function(x) x.Pk_Disciplina).ToList()).ExecuteDataSet().Tables(0)
        For Each dr As DataRow In adicoesCE.Rows
            LstRet.Add(New DTODisciplinaAlunoProfij(dr.[Try]("Pk_Disciplina", 0), CStr(dr("NomeExtenso")), 0, 0, 0, False))
        Next
        Return LstRet
    End Function

    ''' <summary>
    ''' Module counterpart of DaListaDisciplinasAluno. It returns the same DTO type with the module
    ''' flag set to True. Each module is named by its Ufcd, taken from the course modules of the
    ''' enrolment's class.
    ''' </summary>
    Public Function DaListaModulosAluno(pkMatricula As Integer, soMatriculado As Boolean, mostrarTodasDiscPauta As Boolean) As List(Of DTODisciplinaAlunoProfij)
        Dim lstModulos As New List(Of DTODisciplinaAlunoProfij)

        Dim mstProfij As New ProfessorService
        ' Builds a new Matricula object from pkMatricula to read its class. The hash is then
        ' looked up by module id for each row.
        Dim hashModulos = mstProfij.DaHashModulosDoCursoPelaTurma((New Matricula(pkMatricula)).Fk_Turma)

        ' The aliases mirror the subject query's column names, so the row reading below matches
        ' DaListaDisciplinasAluno.
        Dim selQueryModulos As SqlQuery = DB.Select(
            MatrizModular.Columns.Fk_Modulo & " Pk_Disciplina ",
            MatrizModular.Columns.Fk_GrupoOpcaoModular & " AS Fk_GrupoOpcaoDisciplinar",
            OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo & " AS Pk_OfertaTurno",
            OfertaTurnoModulo.Columns.Numero & " AS Numero",
            LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " AS Pk_LinhaMatricula").From(LinhaMatriculaModulo.Schema) _
         .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn) _
         .InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn) _
         .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
         .Where(LinhaMatriculaModulo.Columns.Fk_Matricula).IsEqualTo(pkMatricula)

        ' Both filters mirror the subject version but work on the module line and module matrix
        ' columns.
        If soMatriculado Then
            selQueryModulos.And(LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).IsNotEqualTo(Enumerados.SituacaoMatricula.NaoFrequenta)
        End If
        If mostrarTodasDiscPauta = False Then
            selQueryModulos.And(MatrizModular.Columns.MostraModuloNaPauta).IsEqualTo(1)
        End If
        selQueryModulos.OrderAsc(MatrizCurricular.Columns.Ordem)
        Dim dataTableModulos = selQueryModulos.ExecuteDataSet().Tables(0)
        Dim TurnosMatricula As List(Of Integer) = dataTableModulos.Distinct(Of Integer)("Pk_OfertaTurno").ToList()
        Dim hashTeemTurnoDisciplinas As Dictionary(Of Integer, Boolean) = VerificaListaDisciplinasTeemTurno(TurnosMatricula)

        For Each dr As DataRow In dataTableModulos.Rows
            ' Item throws if a row's module id is not among the course modules found for the
            ' class.
            Dim nomeModulo As String = hashModulos.Item(dr.[Try]("Pk_Disciplina", 0)).Ufcd
            ' The group is always 0 here, so the suffix is whatever ConstroiGrupoOpcaoDisciplinar
            ' builds for 0.
            Dim pkGrupoOpcaoDisc As Integer = 0
            Dim pkTurnoMat As Integer = CInt(dr("Pk_OfertaTurno"))
            nomeModulo += EnsinoBasico.UtilService.ConstroiGrupoOpcaoDisciplinar(pkGrupoOpcaoDisc, False)
            ' The shift tag follows the same rule as for subjects, using the module shift offer's
            ' Numero.
            If hashTeemTurnoDisciplinas(pkTurnoMat) Then
                nomeModulo += " (T" & CInt(dr("Numero")) & ")"
            End If
            lstModulos.Add(New DTODisciplinaAlunoProfij(dr.[Try]("Pk_Disciplina", 0), nomeModulo, pkGrupoOpcaoDisc, pkTurnoMat, CInt(dr("Pk_LinhaMatricula")), True))
        Next

        Return lstModulos
    End Function
    ''' <summary>
    ''' Lists the students of a class enrolled in one module, for the modular distribution of the
    ''' class's year. pkOfertaTurno = 0 means all shifts. excluiNF drops lines marked NaoFrequenta.
    ''' Student identities and situation descriptions are loaded in bulk from the distinct ids in
    ''' the result before the rows are turned into DTOs.
    ''' </summary>
    Public Function DaListaAlunosDaTurmaEModulos(pkTurma As Integer, pkDisciplina As Integer, pkOfertaTurno As Integer, excluiNF As Boolean) As List(Of DTOAlunoDaTurmaEUnidadeCurricular)
        Dim lstAlunos As New List(Of DTOAlunoDaTurmaEUnidadeCurricular)
        ' The join to DistribuicaoModular, filtered by the class's Fk_Ano, supplies the assessment
        ' type. It also limits results to the distribution for that year.
        Dim [select] As SqlQuery = DB.Select(
                                  Matricula.Columns.Pk_Matricula,
                                  Matricula.Columns.NumeroOrdemTurma,
                                  Matricula.Columns.Fk_Aluno,
                                  Matricula.Columns.Fk_SituacaoDaMatricula,
                                  Matricula.Columns.DataMatricula,
                                  Matricula.Columns.DataSituacaoDaMatricula,
                                  Matricula.Columns.AlunoPIEF & " PIEF",
                                  Matricula.Columns.AlunoComNEE & " NEE",
                                  LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo,
                                  LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula,
                                  LinhaMatriculaModulo.Columns.TransitaAno,
                                  LinhaMatriculaModulo.Columns.DataSituacao,
                                  DistribuicaoModular.Columns.Fk_TipoAvaliacao).From(Matricula.Schema) _
                                      .InnerJoin(LinhaMatriculaModulo.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                      .InnerJoin(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, LinhaMatriculaModulo.Fk_OfertaTurnoModuloColumn) _
                                      .InnerJoin(OfertaModular.Pk_OfertaModularColumn, OfertaTurnoModulo.Fk_OfertaModularColumn) _
                                      .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
                                      .InnerJoin(DistribuicaoModular.Fk_MatrizModularColumn, MatrizModular.Pk_MatrizModularColumn) _
                                      .Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                      .And(MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkDisciplina) _
                                      .And(DistribuicaoModular.Columns.Fk_Ano).IsEqualTo((New Turma(pkTurma)).Fk_Ano)
        If pkOfertaTurno <> 0 Then
            [select].And(OfertaTurnoModulo.Columns.Pk_OfertaTurnoModulo).IsEqualTo(pkOfertaTurno)
        End If

        If excluiNF Then
            [select].And(LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula).IsNotEqualTo(Enumerados.SituacaoMatricula.NaoFrequenta)
        End If
        Dim dt As DataTable = [select].ExecuteDataSet().Tables(0)

        ' One identity lookup for all distinct students, and one situation lookup for the
        ' enrolment and line situation ids together, replace per-row queries.
        Dim listaIdenTentesAluno As Dictionary(Of Integer, GalmelioDal.DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(Of Integer)(Matricula.Columns.Fk_Aluno))
        Dim listaIdenTentesSituacao As Dictionary(Of Integer, GalmelioDal.DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dt.Distinct(Of Integer)(Matricula.Columns.Fk_SituacaoDaMatricula).Concat(dt.Distinct(Of Integer)(LinhaMatricula.Columns.Fk_SituacaoMatricula)).ToList())
        Dim utilGlobal As New TalroZo.GLOBAL_.UtilService
        For Each dr As DataRow In dt.Rows

            Dim pkAluno As Integer = CInt(dr(Matricula.Columns.Fk_Aluno))
            ' Item throws when a student id has no identity entry.
            Dim iden As GalmelioDal.DALIDENT.IdentAluno = listaIdenTentesAluno.Item(pkAluno)
            ' Rows whose student has a null or empty name are skipped entirely, so the list can
            ' hold fewer entries than the query returned.
            If utilGlobal.TryGetValue(Of String)(iden.Nome, "") = "" Then
                Continue For
            End If
            ' Null situations count as Activa. That default id is then looked up in the situation
            ' hash below like any other.
            Dim pkSituacaoMatriculaMat As Integer = utilGlobal.TryGetValue(Of Integer)(dr(Matricula.Columns.Fk_SituacaoDaMatricula), Enumerados.SituacaoMatricula.Activa)
            Dim pkSituacaoMatriculaLinha As Integer = utilGlobal.TryGetValue(Of Integer)(dr(LinhaMatriculaModulo.Columns.Fk_SituacaoMatricula), Enumerados.SituacaoMatricula.Activa)

            Dim sitMat As String = listaIdenTentesSituacao.Item(pkSituacaoMatriculaMat).Abreviatura
            Dim sitLinhaMat As String = listaIdenTentesSituacao.Item(pkSituacaoMatriculaLinha).Abreviatura
            ' Dates come through as strings, with empty text when null. Flags default to False,
            ' and the order number defaults to 0.
            lstAlunos.Add(New DTOAlunoDaTurmaEUnidadeCurricular(pkAluno,
                                                                iden.Nome,
                                                                CInt(dr(Matricula.Columns.Pk_Matricula)),
                                                                iden.NumeroProcesso,
                                                                utilGlobal.TryGetValue(Of Integer)(dr(Matricula.Columns.NumeroOrdemTurma), 0),
                                                                pkSituacaoMatriculaMat,
                                                                sitMat,
                                                                utilGlobal.TryGetValue(Of Boolean)(dr(LinhaMatriculaModulo.Columns.TransitaAno), False),
                                                                CInt(dr(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo)),
                                                                pkTurma,
                                                                pkSituacaoMatriculaLinha,
                                                                sitLinhaMat,
                                                                utilGlobal.TryGetValue(Of String)(dr(LinhaMatriculaModulo.Columns.DataSituacao), ""),
                                                                dr.[Try](DistribuicaoModular.Columns.Fk_TipoAvaliacao, 0),
                                                                utilGlobal.TryGetValue(Of String)(dr(Matricula.Columns.DataMatricula), ""),
                                                                utilGlobal.TryGetValue(Of String)(dr(Matricula.Columns.DataSituacaoDaMatricula), ""),
                                                                utilGlobal.TryGetValue(Of Boolean)(dr("PIEF"), False),
                                                                utilGlobal.TryGetValue(Of Boolean)(dr("NEE"), False),
                                                                True))
        Next

        Return lstAlunos
    End Function
End Class
End Namespace
