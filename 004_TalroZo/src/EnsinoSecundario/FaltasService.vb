Imports MilaLia.Core.Extensions.Data

Namespace EnsinoSecundario
    ''' <summary>
    ''' The absences that the secondary mark sheets count; the rest is basic education's service.
    ''' </summary>
    Partial Public Class FaltasService
        Inherits EnsinoBasico.FaltasService

        ''' <summary>
        ''' The absences of the enrolments in the subjects of the class between two dates, counted by type: one row
        ''' per Fk_TipoFalta, Fk_Matricula, Fk_Disciplina, Fk_GrupoOpcaoDisciplinar, Fk_TipoDisciplina (Faltas), with
        ''' the recovered absences taken off as the class's settings ask (only justified and unjustified ones when soFIeFJ).
        ''' </summary>
        Public Function DaListaNumeroFaltasPorPeriodoSecundario(pksMatriculas As List(Of Integer), dataInicio As Date, dataTermo As Date, disciplinas As List(Of DALDTOs.DTODisciplinasTurma),
                                                                periodo As Integer, pkTurma As Integer, soFIeFJ As Boolean) As DataTable
            Dim pksDisciplinas = If(disciplinas, New List(Of DALDTOs.DTODisciplinasTurma)).Select(Function(d) d.PK_Disciplina).Distinct().ToList()
            Dim dt = New EnsinoBasico.FaltasServiceNovoLayout().DaListaNumeroFaltasPorPeriodo(pksMatriculas, dataInicio, dataTermo, pksDisciplinas, periodo, soFIeFJ, True)
            Return DaTurma(dt, pkTurma)
        End Function

        ''' <summary>
        ''' The absences of one enrolment in one subject (option group and subject type) from dataInicio up to the date
        ''' of its exclusion, by type (Fk_TipoFalta, Faltas).
        ''' </summary>
        Public Function DaFaltasParaExclusao(pkMatricula As Integer, pkDisciplina As Integer, pkGrupoOpcaoDisciplinar As Integer, pkTipoDisciplina As Integer,
                                             dataInicio As Date, dataExclusao As Date, pkTurma As Integer) As DataTable
            Dim dt = New EnsinoBasico.FaltasServiceNovoLayout().DaListaNumeroFaltasPorPeriodo({pkMatricula}, dataInicio, dataExclusao, {pkDisciplina}, 0, False, True)
            dt = DaTurma(dt, pkTurma)
            Dim res = dt.Clone()
            For Each r In dt.Select("Fk_GrupoOpcaoDisciplinar = " & pkGrupoOpcaoDisciplinar)
                If r.Try("Fk_TipoDisciplina", 0) = pkTipoDisciplina Then res.ImportRow(r)
            Next
            Return res
        End Function

        ''' <summary>
        ''' The rows of the class's offer alone (all when the table has no Fk_Turma column).
        ''' </summary>
        Private Shared Function DaTurma(dt As DataTable, pkTurma As Integer) As DataTable
            If pkTurma <= 0 OrElse Not dt.Columns.Contains("Fk_Turma") Then Return dt
            Dim res = dt.Clone()
            For Each r As DataRow In dt.Rows
                If r.Try("Fk_Turma", 0) = pkTurma Then res.ImportRow(r)
            Next
            Return res
        End Function

    End Class
End Namespace
