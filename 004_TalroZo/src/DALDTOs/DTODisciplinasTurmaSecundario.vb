Namespace DALDTOs
''' <summary>
''' A subject as taught in one secondary class: the fields of DTODisciplinasTurma, in the same
''' order, then the subject type (annual compulsory 2, annual optional 4, ...) and whether the
''' line is a grade improvement (Melhoria).
''' </summary>
Public Class DTODisciplinasTurmaSecundario
    Inherits DTODisciplinasTurma

    Public Property Fk_TipoDisciplina() As Integer
    Public Property Melhoria() As Boolean
    ''' <summary>The subject's id, as the callers that build the list from curricular additions name it.</summary>
    Public ReadOnly Property FK_Disciplina() As Integer
        Get
            Return PK_Disciplina
        End Get
    End Property

    Public Sub New(ByVal PKDisciplina As Integer, ByVal FKOfertaCurricular As Integer, ByVal FKMatrizCurricular As Integer, ByVal FKDistribuicao As Integer, ByVal FKGrupoOpcaoDisciplinar As Integer, ByVal NomeDisciplina As String, ByVal DiscAbrev As String, ByVal OrdemDisciplina As Integer, ByVal NomeProfessor As String, ByVal NumeroTurno As Integer, ByVal NumTurnoInicial As Integer, ByVal HorasSemanais As Double, ByVal AulasApoio As Boolean, ByVal TipoDisciplina As Integer, ByVal DisciplinaMelhoria As Boolean)
        MyBase.New(PKDisciplina, FKOfertaCurricular, FKMatrizCurricular, FKDistribuicao, FKGrupoOpcaoDisciplinar, NomeDisciplina, DiscAbrev, OrdemDisciplina, NomeProfessor, NumeroTurno, NumTurnoInicial, HorasSemanais, AulasApoio, "", 0, False, 0, 0)
        Fk_TipoDisciplina = TipoDisciplina
        IDTipo = TipoDisciplina
        Melhoria = DisciplinaMelhoria
    End Sub
End Class
End Namespace
