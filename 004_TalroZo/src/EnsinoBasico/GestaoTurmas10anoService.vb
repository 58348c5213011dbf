Imports InovarDal
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
    ''' <summary>
    ''' What forming the secondary classes reads of a course and of a student's choices.
    ''' </summary>
    Public Class GestaoTurmas10anoService

        ''' <summary>The course's short code (its Abreviatura in the course table), by its internal code; "" when none.</summary>
        Public Function GetCodigoCurto(codigoInternoCurso As Integer) As String
            Dim curso = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Curso.Schema).
                Where(DALENSINOBASICO.Curso.Columns.Codigo_Interno).IsEqualTo(codigoInternoCurso).
                ExecuteAsCollection(Of DALENSINOBASICO.CursoCollection)().FirstOrDefault()
            Return If(curso Is Nothing, "", If(curso.Abreviatura, ""))
        End Function

        ''' <summary>
        ''' The option subjects the student chose for the course running in that school year: the
        ''' subjects of an option group, or of the option types (4 artistic, 5 and 6), in the student's
        ''' active secondary record (D_HabilitacoesSecundarioNotas) whose years name the school year or
        ''' are not filled in yet.
        ''' </summary>
        Public Function GetOpcoesEscolhaPorAluno(idAluno As Integer, anoLectivo As Integer) As List(Of DTODisciplinasSecundarioSimples)
            Dim res As New List(Of DTODisciplinasSecundarioSimples)
            Dim ano = anoLectivo.ToString
            Dim habilitacoes = DALIDENT.DB.Select().From(DALIDENT.HabilitacoesSecundario.Schema).
                Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idAluno).
                And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).
                ExecuteAsCollection(Of DALIDENT.HabilitacoesSecundarioCollection)().
                Where(Function(h) {h.AnoLect10Ano, h.AnoLect11Ano, h.AnoLect12Ano}.Any(Function(a) String.IsNullOrWhiteSpace(a) OrElse a.Contains(ano))).ToList()
            For Each h In habilitacoes
                Dim notas = New DALIDENT.HabilitacoesSecundarioNotaCollection().
                    Where(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, h.Pk_HabilitacoesSecundario).Load()
                For Each n As DALIDENT.HabilitacoesSecundarioNota In notas
                    If n.Fk_GrupoOpcaoDisciplinar <= 0 AndAlso Not {4, 5, 6}.Contains(n.Fk_TipoDisciplina) Then Continue For
                    If res.Any(Function(x) x.Pk_Disciplina = n.Fk_Disciplina AndAlso x.Fk_GrupoOpcaoDisciplinar = n.Fk_GrupoOpcaoDisciplinar AndAlso x.Fk_TipoDisciplina = n.Fk_TipoDisciplina) Then Continue For
                    res.Add(New DTODisciplinasSecundarioSimples(n.Fk_Disciplina, n.Fk_GrupoOpcaoDisciplinar, n.Fk_TipoDisciplina, n.NomeDisciplina))
                Next
            Next
            Return res
        End Function

    End Class
End Namespace
