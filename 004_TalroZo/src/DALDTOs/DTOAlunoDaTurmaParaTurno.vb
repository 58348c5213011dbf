' Holds one student's row for a class-and-shift listing: identity, name, process number, the
' enrolment, enrolment-line and shift-offer keys, and the NumeroTurno and NumeroOrdemTurma values,
' all assigned once through the constructor.
Namespace DALDTOs
    Public Class DTOAlunoDaTurmaParaTurno
        Public Property PK_Aluno As Integer
        Public Property Nome As String
        Public Property Processo As Integer
        Public Property FK_Matricula As Integer
        Public Property FK_LinhaMatricula As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property NumeroTurno As Integer
        Public Property NumeroOrdemTurma As Integer

        ''' <summary>
        ''' Each argument maps directly onto its matching property, and nothing is validated, so
        ''' zero keys or a Nothing name pass through unchanged.
        ''' </summary>
        Public Sub New(pkAluno As Integer, nome As String, processo As Integer, fkMatricula As Integer, fkLinhaMatricula As Integer, fkOfertaTurno As Integer, numeroTurno As Integer, numeroOrdemTurma As Integer)
            PK_Aluno = pkAluno
            Me.Nome = nome
            Me.Processo = processo
            FK_Matricula = fkMatricula
            FK_LinhaMatricula = fkLinhaMatricula
            FK_OfertaTurno = fkOfertaTurno
            Me.NumeroTurno = numeroTurno
            Me.NumeroOrdemTurma = numeroOrdemTurma
        End Sub
    End Class
End Namespace
