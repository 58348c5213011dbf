' Decides whether a teacher may record a summary for a lesson slot by checking it against absence
' records loaded in advance. The constructor runs one query through GetFaltas and caches the rows
' in _faltas. Each later GetIfTeacherCanDoSummary call only searches that in-memory list. A slot
' is allowed unless some cached absence matches it on every compared field.
Imports InovarDal
Imports MilaLia.Core.[Shared]

Namespace EnsinoBasico.PresencasProfessor
    Public Class ProfessorFaltasChecker

        ''' <summary>
        ''' Filled by GetFaltas during construction and replaced with the query result, so it
        ''' reflects the range and teacher given to the constructor.
        ''' </summary>
        Dim _faltas As New List(Of Helper)

        ''' <summary>
        ''' An idProfessor of zero or less loads absences for all teachers in the range.
        ''' </summary>
        Public Sub New(inicio As Date, fim As Date, idProfessor As Integer)
            GetFaltas(inicio, fim, idProfessor)
        End Sub

        Public Function GetIfTeacherCanDoSummary(dia As Date,
                                                 horainicio As String,
                                                 horatermo As String,
                                                 pkDisciplina As Integer,
                                                 turno As Integer,
                                                 pkTurma As Integer,
                                                 pkGrupoOpcaoDisciplinar As Integer,
                                                 pkTipoDisciplina As Integer,
                                                 pkProfessor As Integer,
                                                 grupoApoio As String,
                                                 pkActividade As Integer,
                                                 aplicacaoOrigem As AppItem) As Boolean

            ' With no absences loaded, every slot may receive a summary.
            If _faltas Is Nothing OrElse Not _faltas.Any Then
                Return True
            End If

            Dim _utilService As New TalroZo.GLOBAL_.UtilService

            ' Both times go through ListarHora so they compare in the same form as the stored
            ' HoraInicio and HoraTermo values.
            Dim horaInicioInt = _utilService.ListarHora(horainicio)
            Dim horaTermoInt = _utilService.ListarHora(horatermo)
            ' The origin application is converted to its database field form so it can be compared
            ' with the stored Aplicacao text.
            Dim appSt = PresencaService.AppItemToDBField(aplicacaoOrigem)
            ' Blocks the slot only on an exact match of day, subject, teacher, subject type,
            ' class, times, shift, application, activity and support group. Dia is compared as a
            ' full Date, so a time part on either side prevents a match. In VB string comparison,
            ' Nothing and an empty GrupoApoio count as equal. The option group matches when the
            ' IDs are equal, or for any group when the stored value is negative and
            ' aplicacaoOrigem is 1.
            Return Not _faltas.Any(Function(x) x.Dia = dia AndAlso
                                           x.Fk_Disciplina = pkDisciplina AndAlso
                                           x.Fk_Professor = pkProfessor AndAlso
                                           x.Fk_TipoDisciplina = pkTipoDisciplina AndAlso
                                           x.Fk_Turma = pkTurma AndAlso
                                           x.HoraInicio = horaInicioInt AndAlso
                                           x.HoraTermo = horaTermoInt AndAlso
                                           x.NumeroTurno = turno AndAlso
                                           x.Aplicacao = appSt AndAlso
                                           x.Fk_ActividadeNaoLectiva = pkActividade AndAlso
                                           x.GrupoApoio = grupoApoio AndAlso
                                           (x.Fk_GrupoOpcaoDisciplinar = pkGrupoOpcaoDisciplinar OrElse
                                            (x.Fk_GrupoOpcaoDisciplinar < 0 AndAlso aplicacaoOrigem = 1)))


        End Function

        ''' <summary>
        ''' Excludes soft-deleted rows (DeletedOn not null) and widens the range by one day on each
        ''' side. A range of the 10th to the 12th loads days 9 to 13.
        ''' </summary>
        Private Sub GetFaltas(inicio As Date, fim As Date, idProfessor As Integer)
            Dim _query = DALENSINOBASICO.DB.Select(
                                        DALIDENT.ProfessorFaltum.Columns.Pk_ProfessorFalta,
                                        DALIDENT.ProfessorFaltum.Columns.Dia,
                                        DALIDENT.ProfessorFaltum.Columns.Fk_Disciplina,
                                        DALIDENT.ProfessorFaltum.Columns.Fk_Professor,
                                        DALIDENT.ProfessorFaltum.Columns.Fk_TipoDisciplina,
                                        DALIDENT.ProfessorFaltum.Columns.Fk_Turma,
                                        DALIDENT.ProfessorFaltum.Columns.HoraInicio,
                                        DALIDENT.ProfessorFaltum.Columns.HoraTermo,
                                        DALIDENT.ProfessorFaltum.Columns.NumeroTurno,
                                        DALIDENT.ProfessorFaltum.Columns.Aplicacao,
                                        DALIDENT.ProfessorFaltum.Columns.Fk_ActividadeNaoLectiva,
                                        DALIDENT.ProfessorFaltum.Columns.GrupoApoio,
                                        DALIDENT.ProfessorFaltum.Columns.Fk_GrupoOpcaoDisciplinar) _
                            .From(DALIDENT.ProfessorFaltum.Schema) _
                            .Where(DALIDENT.ProfessorFaltum.Columns.DeletedOn).IsNull _
                            .And(DALIDENT.ProfessorFaltum.Columns.Dia).IsBetweenAnd(inicio.AddDays(-1), fim.AddDays(1))


            ' The teacher filter is added only for a positive ID; otherwise rows for every teacher
            ' in the range are kept.
            If idProfessor > 0 Then _query.And(DALIDENT.ProfessorFaltum.Columns.Fk_Professor).IsEqualTo(idProfessor)

            ' ExecuteTypedList maps each selected column onto the Helper property of the same
            ' name.
            _faltas = _query.ExecuteTypedList(Of Helper)()
        End Sub

        ''' <summary>
        ''' Row shape for the query; its property names must match the selected column names for the
        ''' typed mapping.
        ''' </summary>
        Private Class Helper
            Public Property Pk_ProfessorFalta As Integer
            Public Property Dia As Date
            Public Property Fk_Disciplina As Integer
            Public Property Fk_Professor As Integer
            Public Property Fk_TipoDisciplina As Integer
            Public Property Fk_Turma As Integer
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property NumeroTurno As Integer
            Public Property Aplicacao As String
            Public Property Fk_ActividadeNaoLectiva As Integer
            Public Property GrupoApoio As String
            Public Property Fk_GrupoOpcaoDisciplinar As Integer
        End Class

    End Class
End Namespace
