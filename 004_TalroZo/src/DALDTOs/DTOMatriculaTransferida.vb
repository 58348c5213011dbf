' Carries one enrolment's transfer target: the enrolment key, a school typology key, and the
' school's code and name. The full constructor copies all five values as given.
Namespace DALDTOs
Public Class DTOMatriculaTransferida

    Public Property PK_MatriculaTransferida As Integer
    Public Property FK_Matricula As Integer
    Public Property FK_TipologiaEscolaMISI As Integer
    Public Property CodigoEscola As String
    Public Property NomeEscola As String

    Public Sub New(pkMatriculaTransferida As Integer, _
                   fkMatricula As Integer, _
                   fkTipologiaEscolaMISI As Integer, _
                   codigoEscola As String, _
                   nomeEscola As String)
        Me.PK_MatriculaTransferida = pkMatriculaTransferida
        Me.FK_Matricula = fkMatricula
        Me.FK_TipologiaEscolaMISI = fkTipologiaEscolaMISI
        Me.CodigoEscola = codigoEscola
        Me.NomeEscola = nomeEscola

    End Sub

    ''' <summary>
    ''' The empty constructor leaves the keys at 0 and the strings at Nothing, so callers must fill
    ''' the properties afterwards.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
End Namespace
