Namespace EnsinoBasico
    Partial Public Class ApoiosService

        ''' <summary>
        ''' The texts of a support file's proposal: the teacher's, the class director's and the
        ''' management's justification. An unknown file gives empty texts, never Nothing.
        ''' </summary>
        Public Function PropostaDtDiretor(ByVal pkFichaApoio As Integer) As DALDTOs.dtoPropostaApoioDtDiretor
            Dim ficha As New InovarDal.DALENSINOBASICO.FichaApoio(pkFichaApoio)
            If ficha.IsNew Then Return New DALDTOs.dtoPropostaApoioDtDiretor()
            Return New DALDTOs.dtoPropostaApoioDtDiretor() With {
                .descricao = If(ficha.JustifcacaoProfessor, ""),
                .descricaoDt = If(ficha.JustifcacaoDirectorTurma, ""),
                .descricaoDiretor = If(ficha.JustifcacaoExecutivo, "")}
        End Function

    End Class
End Namespace
