Partial Public Class AvaliacaoSecundario

    ''' <summary>
    ''' CalculaNotas for the records of a class graded by moments: the moments that stand for the
    ''' classic terms give the term grades the rules read, then the general calculation runs on the
    ''' same records.
    ''' </summary>
    Public Function CalculaNotas(idMatricula As Integer, idAno As Integer, disciplinas As List(Of Semestres.RegistoDeAvaliacao), habs As Habilitacoes, Optional forcarIgnorarExames As Boolean = False) As ResultadoDosCalculos
        disciplinas.ForEach(Sub(d) d.PreencheAvaliacoesDosPeriodos())
        Return CalculaNotas(idMatricula, idAno, disciplinas.Cast(Of RegistoDeAvaliacao)().ToList(), habs, forcarIgnorarExames)
    End Function

End Class
