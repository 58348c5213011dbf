Namespace DALDTOs
Partial Public Class DTOFaltasAlunoParaSumario

    ''' <summary>
    ''' The eleven values of the constructor above, and a twelfth flag the vocational absence screens
    ''' (UtilsFaltasService, FaltasSumariosProfissional) pass, always False.
    ''' </summary>
    Public Sub New(ByVal PKLinhaMatriculaFalta As Integer, ByVal FKLinhaMatricula As Integer, ByVal FKAluno As Integer, ByVal NomeAluno As String,
                   ByVal NumeroProcesso As Integer, ByVal NumeroOrdem As Integer, ByVal FaltaInjustificada As Integer, ByVal FaltaJustificada As Integer,
                   ByVal FaltaMaterial As Integer, ByVal FaltaDisciplinar As Integer, ByVal FaltaPontualidade As Integer, ByVal Assinalado As Boolean)
        Me.New(PKLinhaMatriculaFalta, FKLinhaMatricula, FKAluno, NomeAluno, NumeroProcesso, NumeroOrdem, FaltaInjustificada, FaltaJustificada, FaltaMaterial, FaltaDisciplinar, FaltaPontualidade)
        ' Assinalado is taken and unused: every caller passes False and no file reads it back.
    End Sub

End Class
End Namespace
