' Declares the class migration contract: it lists unmigrated origin classes and base classes for a
' school year, and migrates a class either into an existing base class or into a new class built
' from a base course, copying another class's configuration.
Namespace EnsinoBasico.MigracaoTurma
Public Interface IMigracaoTurma
    Function ListarTurmasNaoMigradas(anoLectivo As Integer) As List(Of DTO.TurmaOrigem)
    Function ListarTurmasBase(anoLectivo As Integer) As List(Of DTO.TurmaBase)

    Sub MigrarTurma(pkTurmaOrigem As Integer, pkEscolaAgrupamentoDestino As Integer, pkTurmaBaseDestino As Integer, manterEncEdc As Boolean, manterEscalaoASE As Boolean)
    Sub MigrarTurma(pkTurmaOrigem As Integer, pkCursoBase As Integer, turma As String, manterEncEdc As Boolean, manterEscalaoASE As Boolean, pkTurmaACopiarConfiguracoes As Integer, pkEscolaAgrupamentoDestino As Integer)
End Interface
End Namespace
