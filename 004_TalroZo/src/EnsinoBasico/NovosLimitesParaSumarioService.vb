Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico

    ''' <summary>
    ''' The extended deadlines (M_NovosLimitesParaSumarios) granted for writing the summary of a lesson that is
    ''' past its normal limit: one per class, subject, shift, lesson start and end, teacher, subject type and
    ''' teaching mode, with the new deadline and whether absences may still be marked.
    ''' </summary>
    Public Class NovosLimitesParaSumarioService

        ''' <summary>
        ''' The limits of the lessons that lie within [inicio, termo]; of these teachers only, unless
        ''' idsProfessores is Nothing.
        ''' </summary>
        Public Function GetLimites(inicio As Date, termo As Date, idsProfessores As IEnumerable(Of Integer)) As List(Of NovosLimitesParaSumario)
            Dim q As SubSonic.SqlQuery = InovarDal.DALENSINOBASICO.DB.Select().From(NovosLimitesParaSumario.Schema) _
                .Where(NovosLimitesParaSumario.Columns.Inicio).IsGreaterThanOrEqualTo(inicio) _
                .And(NovosLimitesParaSumario.Columns.Termo).IsLessThanOrEqualTo(termo)
            If idsProfessores IsNot Nothing Then
                If Not idsProfessores.Any() Then Return New List(Of NovosLimitesParaSumario)
                q = q.And(NovosLimitesParaSumario.Columns.Fk_Professor).In(idsProfessores.Distinct().ToList())
            End If
            Return q.ExecuteTypedList(Of NovosLimitesParaSumario)()
        End Function

        ''' <summary>The teacher's limits of the lessons that lie within [inicio, termo].</summary>
        Public Function GetLimitesDoProfessor(idProfessor As Integer, inicio As Date, termo As Date) As List(Of NovosLimitesParaSumario)
            Return GetLimites(inicio, termo, {idProfessor})
        End Function

        ''' <summary>
        ''' The new deadline (Item1) of the lesson with exactly these keys and times, and whether absences may be
        ''' marked (Item2, True when not set); Nothing when it has none. The first stored limit wins.
        ''' </summary>
        Public Function GetNovoLimite(idTurma As Integer, idDisciplina As Integer, turno As Integer, inicio As Date, termo As Date, idProfessor As Integer, idTipo As Integer, modalidadeEnsino As ModalidadeDeEnsino) As Tuple(Of Date, Boolean)
            Dim limite As NovosLimitesParaSumario = InovarDal.DALENSINOBASICO.DB.Select().From(NovosLimitesParaSumario.Schema) _
                .Where(NovosLimitesParaSumario.Columns.Fk_Turma).IsEqualTo(idTurma) _
                .And(NovosLimitesParaSumario.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
                .And(NovosLimitesParaSumario.Columns.Turno).IsEqualTo(turno) _
                .And(NovosLimitesParaSumario.Columns.Inicio).IsEqualTo(inicio) _
                .And(NovosLimitesParaSumario.Columns.Termo).IsEqualTo(termo) _
                .And(NovosLimitesParaSumario.Columns.Fk_Professor).IsEqualTo(idProfessor) _
                .And(NovosLimitesParaSumario.Columns.Fk_Tipo).IsEqualTo(idTipo) _
                .And(NovosLimitesParaSumario.Columns.ModalidadeEnsino).IsEqualTo(CInt(modalidadeEnsino)) _
                .OrderAsc(NovosLimitesParaSumario.Columns.Pk_NovosLimitesParaSumarios) _
                .ExecuteTypedList(Of NovosLimitesParaSumario)().FirstOrDefault()
            If limite Is Nothing Then Return Nothing
            Return Tuple.Create(limite.NovoLimite, If(limite.PodeMarcarFaltasHasValue, limite.PodeMarcarFaltas, True))
        End Function

    End Class

End Namespace
