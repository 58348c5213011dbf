' Restores the snapshot named data across all seven persisted maps. Each constructor loads its
' current row, then each LoadSnapshot reads its own MasterKey#data row and overwrites the live
' row. Professor ignores the year because its key has none.
Namespace Profissional.Map
Public Class SnapShotNavigationHelper

    Public Shared Sub UpadteToSnapShot(data As String, anoLetivo As Integer)
        Dim professores As New Professor()
        Dim turmas As New Turma(anoLetivo)
        Dim grupos As New Grupo(anoLetivo)
        Dim turnos As New Turno(anoLetivo)
        Dim disciplinas As New Disciplina(anoLetivo)
        Dim salas As New Sala(anoLetivo)
        Dim tipos As New TipoDisciplina(anoLetivo)

        professores.LoadSnapshot(data)
        turmas.LoadSnapshot(data)
        grupos.LoadSnapshot(data)
        turnos.LoadSnapshot(data)
        disciplinas.LoadSnapshot(data)
        salas.LoadSnapshot(data)
        tipos.LoadSnapshot(data)
    End Sub

End Class
End Namespace
