Namespace EnsinoSecundario.MigracaoTurmaSecundario.DTO
    ''' <summary>
    ''' A secondary class of the new school year that migrated students can go to, with its subjects.
    ''' </summary>
    Public Class TurmaBase
        Inherits EnsinoBasico.MigracaoTurma.DTO.TurmaBase

        Public Property DisciplinasTurma As New List(Of DALDTOs.DTODisciplinasTurmaSecundario)

        Public Sub New(fkAno As Integer, designacaoAno As String)
            MyBase.New(fkAno, designacaoAno)
        End Sub

        Public Overloads Sub AtribuirTurma(pkTurma As Integer, designacaoTurma As String, fkEscola As Integer, escola As String,
                                           disciplinas As List(Of DALDTOs.DTODisciplinasTurmaSecundario), pkCurso As Integer)
            AtribuirTurma(pkTurma, designacaoTurma, fkEscola, escola, pkCurso)
            DisciplinasTurma = If(disciplinas, New List(Of DALDTOs.DTODisciplinasTurmaSecundario))
        End Sub
    End Class
End Namespace
