' Places a student in a class for a school year, with the enrolment, the student's year of study,
' the teaching level and the school.
Imports MilaLia.Core.Shared

Namespace DL54

    Public Class DL54_TurmaAluno
        Public Property DadosTurma As DL54_Turma
        Public Property IdAluno As Integer
        Public Property IdMatricula As Integer
        Public Property IdAnoAluno As Integer
        Public Property AnoAluno As String
        Public Property NivelEnsino As String
        Public Property IdEscola As Integer


        Public Sub New()
        End Sub

        ''' <summary>
        ''' The class arguments (application, year id and text, class id and name) are not kept on
        ''' this object but go into a new DL54_Turma held in DadosTurma; the remaining arguments map
        ''' straight to properties.
        ''' </summary>
        Public Sub New(idAluno As Integer, idAno As Integer, ano As String, idTurma As Integer, turma As String, idAnoAluno As Integer, anoAluno As String, nivelEnsino As String, idEscola As Integer, aplicacao As AppItem, idMatricula As Integer)
            Me.IdAluno = idAluno
            Me.IdAnoAluno = idAnoAluno
            Me.AnoAluno = anoAluno
            Me.NivelEnsino = nivelEnsino
            Me.IdEscola = idEscola
            Me.IdMatricula = idMatricula
            Me.DadosTurma = New DL54_Turma(aplicacao, idAno, ano, idTurma, turma)
        End Sub
    End Class

End Namespace
