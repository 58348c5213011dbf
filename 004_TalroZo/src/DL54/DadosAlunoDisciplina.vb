' Identifies a student's enrolment in one discipline for a school year, together with the class,
' the originating application and the discipline's name.
Imports MilaLia.Core.Shared

Namespace DL54

    Public Class DadosAlunoDisciplina
        Public Property IdAluno As Integer
        Public Property AnoLetivo As Integer
        Public Property IdTurma As Integer
        Public Property AplicacaoOrigem As AppItem
        Public Property IdMatricula As Integer
        Public Property Disciplina As DL54_Disciplina
        Public Property NomeDisciplina As String

        ''' <summary>
        ''' The discipline, group and discipline-type ids are bundled into a new DL54_Disciplina,
        ''' while the discipline's name is kept apart in NomeDisciplina.
        ''' </summary>
        Public Sub New(idAluno As Integer, anoLetivo As Integer, idTurma As Integer, app As AppItem, idMatric As Integer, idDiscip As Integer, idGrupo As Integer, idTipoD As Integer, disciplina As String)
            Me.IdAluno = idAluno
            Me.AnoLetivo = anoLetivo
            Me.IdTurma = idTurma
            Me.AplicacaoOrigem = app
            Me.IdMatricula = idMatric
            Me.Disciplina = New DL54_Disciplina(idDiscip, idGrupo, idTipoD)
            Me.NomeDisciplina = disciplina
        End Sub
    End Class

End Namespace
