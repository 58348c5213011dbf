' Computes, for one student enrolment in one discipline, an attendance percentage for each module
' in the supplied module list. It first finds the date span covered by every lective year of
' classes sharing the class's course-offering number. Then it loads, within that span, the teacher
' summaries for the discipline and the student's absences. For each module it counts absences by
' type, subtracts those with recovery records, and compares the remainder with the summaries given
' and the module's total teaching periods. The partial class's shared ServicoMatricula field
' supplies the student's shift keys that restrict both the summary query and the per-module count.
Imports System.Data.SqlClient
Imports BriteRix.DALDTOs
Imports BriteRix.DAL
Imports SubSonic
Imports SubSonic.Sugar
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections

Namespace DAL
Partial Public Class FaltasService

#Region " Declaração de Serviços "
    ''' <summary>
    ''' Shared by the partial class; here it supplies the shift keys that build the IN list used in
    ''' the summary query and in the per-module summary count.
    ''' </summary>
    Private ServicoMatricula As MatriculaService
#End Region

#Region " Assiduidades "

    ''' <summary>
    ''' Get expression to calculate "Modulo-Parcial" average for assiduity.
    ''' </summary>
    ''' <param name="FKMatricula">Valor da chave pimária da matrícula</param>
    ''' <param name="FKDisciplina">Valor da chave pimária da disciplina</param>
    ''' <param name="FKTurma">Valor da chave pimária da turma</param>
    ''' <param name="IDEscola">Valor do id escola</param>
    ''' <returns>List with the assiduity of each module of the enrolment</returns>    
    Public Function GetAssiduidadeMatriculaModulos(ByVal IDEscola As Integer, ByVal FKTurma As Integer, ByVal FKAluno As Integer, ByVal FKMatricula As Integer, ByVal FKDisciplina As Integer, ByVal FKOfertaCurricular As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal ListaModulos As List(Of DTOMatriculaDeAlunoEmModulo)) As List(Of DTOAssiduidadeMatriculaModulo)

        ' Helper services are created per call, so no state from them carries over between calls.
        Dim bi As New UtilService
        Dim ServicoCurso As New CursoService
        Dim ServicoEstatuto As New EstatutoAlunoService
        Dim ServicoModulo As New ModuloService
        Dim ServicoTurma As New TurmaService

        Dim ds As New DataSet
        Dim LstAssiduidadeMatriculaModulo As New List(Of DTOAssiduidadeMatriculaModulo)
        Dim sql As String = ""

        Dim Turma = New Turma(FKTurma)

        Dim pAnoLectivoActual = New AnoLectivo(AnoLectivo.Columns.Ano, Turma.AnoLectivo)
        Dim DataInicioAnoLectivo As Date = Date.Now.Date
        Dim DataFimAnoLectivo As Date = Date.Now.Date
        ' The training component filters the absence list per module, and the curricular matrix
        ' keys both the workload lookup and the recovery query.
        Dim FKComponenteFormacao As Integer = ServicoCurso.DaIDComponenteFormacaoPelaOfertaCurricular(FKOfertaCurricular)
        Dim FKMatrizCurricular As Integer = ServicoCurso.DaIDMatrizCurricularPelaOfertaCurricular(FKOfertaCurricular)

        Dim OfertaTurnoPK = ServicoTurma.DaLista3TurmasCurso(FKTurma, IDEscola)

        ' Keyed by curricular module key; by its use below, item 0 is the module's workload and
        ' item 1 its total teaching periods.
        Dim CargaHorariaTotalModulo As Dictionary(Of Integer, List(Of Double)) = ServicoModulo.GetCargaHorariaModuloTotal(Turma.NumeroOfertaCurso, FKMatrizCurricular)

        'calcula a data inicial do ano lectivo
        sql = "SELECT MIN(" & AnoLectivo.Columns.P1DataInicio & ") AS Valor "
        ' Takes the earliest first-period start over every lective year of classes sharing this
        ' course-offering number, so the span can cover several years rather than only the class's
        ' own year.
        sql &= "FROM " & Tables.AnoLectivo & " INNER JOIN M_Turma ON " & Tables.AnoLectivo & "." & AnoLectivo.Columns.Ano & " = " & Tables.Turma & "." & Turma.Columns.AnoLectivo & " "
        sql &= "WHERE (" & Turma.Columns.NumeroOfertaCurso & " = " & Turma.NumeroOfertaCurso & ") "
        ' When the aggregate is null the HAVING clause returns no row, so the loop below does not
        ' run and the start date stays today.
        sql &= "HAVING (NOT (MIN(" & AnoLectivo.Columns.P1DataInicio & ") IS NULL)) "
        ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        For Each rw As DataRow In ds.Tables(0).Rows
            If rw("Valor") IsNot DBNull.Value Then
                ' Only a non-null value replaces the default of today's date.
                DataInicioAnoLectivo = UtilService.CDateMinha(CStr(rw("Valor")))
            End If
        Next

        'calcula a data final do ano lectivo
        sql = "SELECT MAX(" & AnoLectivo.Columns.P3DataFim & ") AS Valor "
        ' Mirrors the start-date query, taking the latest third-period end date over the same
        ' classes.
        sql &= "FROM " & Tables.AnoLectivo & " INNER JOIN M_Turma ON " & Tables.AnoLectivo & "." & AnoLectivo.Columns.Ano & " = " & Tables.Turma & "." & Turma.Columns.AnoLectivo & " "
        sql &= "WHERE (" & Turma.Columns.NumeroOfertaCurso & " = " & Turma.NumeroOfertaCurso & ") "
        sql &= "HAVING (NOT (MIN(" & AnoLectivo.Columns.P3DataFim & ") IS NULL)) "
        ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)
        For Each rw As DataRow In ds.Tables(0).Rows
            If rw("Valor") IsNot DBNull.Value Then
                DataFimAnoLectivo = UtilService.CDateMinha(CStr(rw("Valor")))
            End If
        Next

        ' Both dates default to today, so an empty result is returned only when a real start falls
        ' after the end.
        If DataInicioAnoLectivo > DataFimAnoLectivo Then Return LstAssiduidadeMatriculaModulo

        'seleccionar todos os sumários até ao dia de hoje
        Dim ListaOfertaTurno As String = UtilService.BuildIN(ServicoMatricula.getPKsOfertaTurno3AnosAluno(FKDisciplina, FKAluno, Turma.NumeroOfertaCurso), "")

        ' Selects each teacher summary for the discipline and the student's shifts inside the date
        ' span, with its curricular module, so summaries can later be counted per module.
        sql = "SELECT " & ProfessorSumario.Columns.Pk_ProfessorSumario & ", " & ProfessorSumario.Columns.Fk_DistribuicaoModulo & ", " & ProfessorSumario.Columns.Fk_OfertaTurno & ", " & DistribuicaoModulo.Fk_ModuloCurricularColumn.QualifiedName & " "
        sql &= "FROM " & Tables.ProfessorSumario & " INNER JOIN " & Tables.Turma & " ON " & ProfessorSumario.Fk_TurmaColumn.QualifiedName & " = " & Turma.Pk_TurmaColumn.QualifiedName & " "
        sql &= "INNER JOIN " & Tables.DistribuicaoModulo & " ON " & ProfessorSumario.Fk_DistribuicaoModuloColumn.QualifiedName & " = " & DistribuicaoModulo.Pk_DistribuicaoModuloColumn.QualifiedName & " "
        ' Dates are written as dd-MM-yyyy with the invariant culture so that SQL Server's CONVERT
        ' style 105 (dd-mm-yyyy) parses them regardless of the server's locale.
        sql &= "WHERE (" & Turma.Columns.NumeroOfertaCurso & " = " & Turma.NumeroOfertaCurso & ") AND (" & ProfessorSumario.Columns.Fk_Disciplina & " = " & FKDisciplina & ") AND (" & ProfessorSumario.Columns.Fk_OfertaTurno & " IN " & ListaOfertaTurno & ") AND (" & ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & DataInicioAnoLectivo.ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture) & "',105) AND CONVERT(DATETIME,'" & DataFimAnoLectivo.ToString("dd-MM-yyyy", System.Globalization.CultureInfo.InvariantCulture) & "',105)) "
        ' Grouping by every selected column removes duplicate rows produced by the joins, so each
        ' summary is counted once per module and shift.
        sql &= "GROUP BY " & ProfessorSumario.Columns.Pk_ProfessorSumario & ", " & ProfessorSumario.Columns.Fk_DistribuicaoModulo & ", " & ProfessorSumario.Columns.Fk_OfertaTurno & ", " & DistribuicaoModulo.Fk_ModuloCurricularColumn.QualifiedName & " "
        Dim DSProfessorSumarioDisciplinaMaxData = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sql)

        Dim ListaAlunosMatriculados As New List(Of Integer)
        ' A single enrolment is passed, so the absence list holds only this student's absences.
        ListaAlunosMatriculados.Add(FKMatricula)

        Dim pLista As List(Of DTOFaltasAlunoDisciplinaDiscriminado) = DaListaFaltasAlunoDisciplinaDiscriminado(IDEscola, FKTurma, ListaAlunosMatriculados, FKDisciplina, DataInicioAnoLectivo, DataFimAnoLectivo, False, FKComponenteFormacao, OrdemNaturalModulos)

        'modulos ou unidades que o aluno seguiu durante o ano lectivo
        Dim ListaPKsModulos As List(Of Integer) = ListaModulos.Distinct(Of Integer)(Function(x) x.Pk_LinhaMatriculaModulo).ToList

        ' Keeps the IN clause from being empty when no modules were passed.
        If ListaPKsModulos.Count = 0 Then ListaPKsModulos.Add(-1)

        Dim DSModulosOuUnidadesMatricula = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo, DistribuicaoModulo.Columns.Pk_DistribuicaoModulo, ModuloCurricular.Columns.Pk_ModuloCurricular, ModuloCurricular.CodigoColumn.QualifiedName, ModuloCurricular.DesignacaoColumn.QualifiedName).From(LinhaMatriculaModulo.Schema).InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).In(ListaPKsModulos).ExecuteDataSet()

        Dim LstRecuperouFaltas As List(Of DTOMedidasCorretRecupSumariosFaltas) = ServicoEstatuto.GetFaltasSumariosRecuperou(FKMatricula, FKMatrizCurricular, True)

        For Each MatriculaModulo In ListaModulos
            Dim CodigoModulo As String = ""
            Dim Pk_MatrizModulo As Integer = 0
            Dim DesignacaoMAtrizModulo As String = ""
            Dim Pk_DistribuicaoModulo As Integer = 0
            ' Only the first matching row is used; if none matches, the module key stays 0 and the
            ' code and name stay empty.
            For Each RwModMat As DataRow In DSModulosOuUnidadesMatricula.Tables(0).Select("Pk_LinhaMatriculaModulo = " & MatriculaModulo.Pk_LinhaMatriculaModulo & "")
                CodigoModulo = bi.TryGetValue(Of String)(RwModMat.Item("Codigo"), "")
                Pk_MatrizModulo = bi.TryGetValue(Of Integer)(RwModMat.Item("PK_ModuloCurricular"), 0)
                DesignacaoMAtrizModulo = bi.TryGetValue(Of String)(RwModMat.Item("Designacao"), "")
                Pk_DistribuicaoModulo = bi.TryGetValue(Of Integer)(RwModMat.Item("PK_DistribuicaoModulo"), 0)
                Exit For
            Next

            'faltas
            Dim FaltasRecuperada As Integer = 0
            Dim FaltasComprovativoJustificadas As Integer = 0
            Dim FaltasInjustificadasParaContar As Integer = 0
            Dim FaltasAJustificar As Integer = 0
            Dim FaltasComprovativoInjustificadas As Integer = 0

            'pk, Codigo, Disciplina, Numero, Data, Tempo, Natureza da Falta, Justificação, Ocorrencia.
            For Each Falta In pLista.Where(Function(x) x.FK_TurmaMatriculaAluno = MatriculaModulo.FK_Matricula AndAlso
                                                        x.FK_OfertaTurnoAluno = MatriculaModulo.FK_OfertaTurno AndAlso
                                                        x.FK_DisciplinaCurso = FKDisciplina AndAlso
                                                        x.FK_ModuloCicloAvaliacao = FKComponenteFormacao AndAlso
                                                        x.FK_ModuloCurricular = Pk_MatrizModulo)

                Dim linhafaltas = Falta.PK_LinhaMatriculaFalta
                Dim FKTipoFalta = Falta.FK_TipoFalta
                Dim TempoLectivoFalta As Integer = CInt(Falta.Tempo_Lectivo)

                ' Each absence of type 1, 3 or 4 adds one to a counter; absences of any other type
                ' are ignored.
                Select Case Falta.FK_TipoFalta
                    Case 1 'falta porquê?
                        FaltasAJustificar += 1
                    Case 3 'justificada
                        FaltasComprovativoInjustificadas += 1
                    Case 4 'falta injustificada
                        FaltasComprovativoJustificadas += 1
                End Select

                ' Each recovery record for this absence reduces the total by one: type 1 through
                ' FaltasRecuperada and type 4 through FaltasInjustificadasParaContar; recoveries
                ' for type 3 do not reduce it.
                For Each rwRecuperou In LstRecuperouFaltas.Where(Function(x) x.PKFalta = linhafaltas)
                    Select Case FKTipoFalta
                        Case 1
                            FaltasRecuperada += 1
                        Case 4
                            FaltasInjustificadasParaContar += 1
                    End Select
                Next

            Next

            ' Example: three type-1, one type-3 and two type-4 absences, with one type-1 and one
            ' type-4 recovered, give (3 + 2 + 1) - 1 - 1 = 4.
            Dim TotalFaltasInjustificadas As Integer = (FaltasAJustificar + FaltasComprovativoJustificadas + FaltasComprovativoInjustificadas) - FaltasRecuperada - FaltasInjustificadasParaContar

            Dim Percentagem As Double = 100
            Dim CargHorSeleccionada As Double = 0
            Dim TotalTempos As Integer = 0
            ' Modules missing from the workload dictionary keep a workload and period total of 0.
            If CargaHorariaTotalModulo.ContainsKey(Pk_MatrizModulo) Then
                CargHorSeleccionada = CargaHorariaTotalModulo(Pk_MatrizModulo).Item(0)
                TotalTempos = CInt(CargaHorariaTotalModulo(Pk_MatrizModulo).Item(1))
            End If

            'obter os sumários dados até hoje
            Dim DtTableMaxData As DataTable = DSProfessorSumarioDisciplinaMaxData.Tables(0)
            ' Counts the summaries of this module across the student's shifts; the IN list is
            ' reused as a DataTable filter expression.
            Dim TotalSumariosDadosAteHoje As Integer = DtTableMaxData.Select("FK_ModuloCurricular = " & Pk_MatrizModulo & " AND FK_OfertaTurno IN " & ListaOfertaTurno & "").Length

            ' With no period total, the percentage stays at its default of 100.
            If TotalTempos <> 0 Then
                ' Example: 30 summaries, 4 counted absences and 40 periods give floor((30 - 4) *
                ' 100 / 40) = 65; the result is then clamped to the range 0 to 100.
                Percentagem = Math.Floor(((TotalSumariosDadosAteHoje - TotalFaltasInjustificadas) * 100) / TotalTempos)
                If Percentagem < 0 Then
                    Percentagem = 0
                End If
                If Percentagem > 100 Then
                    Percentagem = 100
                End If
            End If

            ' The percentage is stored both as a number and as display text, for example "65%".
            Dim pDtoMatriculaModulo = New DTOAssiduidadeMatriculaModulo(FKAluno, MatriculaModulo.Pk_LinhaMatriculaModulo, Pk_MatrizModulo, CodigoModulo, DesignacaoMAtrizModulo, CargHorSeleccionada, TotalTempos, TotalFaltasInjustificadas, Percentagem, Percentagem & "%")

            ' One result is added per entry in ListaModulos, in the order given.
            LstAssiduidadeMatriculaModulo.Add(pDtoMatriculaModulo)
        Next

        Return LstAssiduidadeMatriculaModulo

    End Function


#End Region

End Class
End Namespace
