Namespace DALDTOs
''' <summary>
''' A subject as taught in one secondary class: the fields of DTODisciplinasTurma, in the same
''' order, then the subject type (annual compulsory 2, annual optional 4, ...) and the
''' articulated-teaching flag.
''' </summary>
Public Class DTODisciplinasTurmaSecundario
    Inherits DTODisciplinasTurma

    Public Property Fk_TipoDisciplina() As Integer

    Public Sub New(ByVal PKDisciplina As Integer, ByVal FKOfertaCurricular As Integer, ByVal FKMatrizCurricular As Integer, ByVal FKDistribuicao As Integer, ByVal FKGrupoOpcaoDisciplinar As Integer, ByVal NomeDisciplina As String, ByVal DiscAbrev As String, ByVal OrdemDisciplina As Integer, ByVal NomeProfessor As String, ByVal NumeroTurno As Integer, ByVal NumTurnoInicial As Integer, ByVal HorasSemanais As Double, ByVal AulasApoio As Boolean, ByVal TipoDisciplina As Integer, ByVal ensinoarticulado As Boolean)
        MyBase.New(PKDisciplina, FKOfertaCurricular, FKMatrizCurricular, FKDistribuicao, FKGrupoOpcaoDisciplinar, NomeDisciplina, DiscAbrev, OrdemDisciplina, NomeProfessor, NumeroTurno, NumTurnoInicial, HorasSemanais, AulasApoio, "", 0, ensinoarticulado, 0, 0)
        Fk_TipoDisciplina = TipoDisciplina
        IDTipo = TipoDisciplina
    End Sub
End Class
End Namespace
