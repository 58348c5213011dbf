Namespace API.SIGEWeb
    ''' <summary>
    ''' The students' side of the SIGE user export (Utilizadores holds the staff's). The builders that
    ''' ExportToSigeService calls (GetUtilizadores_Alunos, GetUtilizadores_AlunosDaTurma) are in
    ''' UtilizadoresAlunos.Builders.vb.
    ''' </summary>
    Partial Public Class UtilizadoresAlunos

        ''' <summary>
        ''' A student's situation in the class, sent as objUtilizador.SituacaoAluno. No code here fills
        ''' it yet, so it goes out as null.
        ''' </summary>
        Public Class objSituacaoTurma
        End Class

    End Class
End Namespace
