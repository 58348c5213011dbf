' Holds one student of a class together with a shift offer and shift number for the enrolment
' line. A separate line and shift offer are kept for a module enrolment, plus the EModulo flag.
' The constructor takes all eleven values in declared order and stores them unchanged.
Namespace DALDTOs
    Public Class DtoAlunoDaTurmaParaTunoProfij
        Public Property PK_Aluno As Integer
        Public Property Nome As String
        Public Property Processo As Integer
        Public Property FK_Matricula As Integer
        Public Property FK_LinhaMatricula As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property NumeroTurno As Integer
        Public Property NumeroOrdemTurma As Integer
        Public Property FK_LinhaMatriculaModulo As Integer
        Public Property FK_OfertaTurnoModulo As Integer
        Public Property EModulo As Boolean

        Public Sub New(pkAluno As Integer, nome As String, processo As Integer, fkMatricula As Integer, fkLinhaMatricula As Integer, fkOfertaTurno As Integer, numeroTurno As Integer, numeroOrdemTurma As Integer, fkLinhaMatriculaModulo As Integer, fkOfertaTurnoModulo As Integer, eModulo As Boolean)
            ' Me. keeps properties such as Nome, Processo and EModulo apart from the parameters of
            ' the same name, which Visual Basic treats as identical because it ignores case.
            Me.PK_Aluno = pkAluno
            Me.Nome = nome
            Me.Processo = processo
            Me.FK_Matricula = fkMatricula
            Me.FK_LinhaMatricula = fkLinhaMatricula
            Me.FK_OfertaTurno = fkOfertaTurno
            Me.NumeroTurno = numeroTurno
            Me.NumeroOrdemTurma = numeroOrdemTurma
            Me.FK_LinhaMatriculaModulo = fkLinhaMatriculaModulo
            Me.FK_OfertaTurnoModulo = fkOfertaTurnoModulo
            Me.EModulo = eModulo
        End Sub
    End Class
End Namespace
