' Sets a distribution row's evaluation type from its matrix's course and subject, the row's year
' and the school year, running three rules in order so that a later match overrides an earlier
' one.
Imports InovarDal

Namespace EnsinoBasico.MatrizCurricularCurso
    Friend Class Laws
        Sub AlterarTipoAvaliacaoNaDistribuicao(ByRef distribuicao As DALENSINOBASICO.DistribuicaoCurricular, anoLectivo As Integer)
            Dim service As New CurriculosServiceNovoLayout
            Dim currCursoPesquisa As List(Of Integer) = service.GetPKsCursoPriCicloDecretosLeiApos2011_Ate2014

            Dim matriz As New DALENSINOBASICO.MatrizCurricular(distribuicao.Fk_MatrizCurricular)

            Dim isPortuguesHistoria = {168, 5}.Contains(matriz.Fk_Disciplina)
            Dim isMatematica = (matriz.Fk_Disciplina = 13)
            Dim isDistribuicaoQuarto = (distribuicao.Fk_Ano = 8)

            ' When no rule matches, Fk_TipoAvaliacao keeps its incoming value.
            If currCursoPesquisa.Contains(matriz.Fk_Curso) AndAlso isPortuguesHistoria Then
                distribuicao.Fk_TipoAvaliacao = If(isDistribuicaoQuarto, 1, 5)
            End If

            If currCursoPesquisa.Contains(matriz.Fk_Curso) AndAlso anoLectivo >= 2014 AndAlso isDistribuicaoQuarto Then
                distribuicao.Fk_TipoAvaliacao = If(isPortuguesHistoria, 1, 5)
            End If

            ' Runs last, so for subject 13 in year 8 from 2016 it turns the 5 set by the previous
            ' rule into 1.
            If currCursoPesquisa.Contains(matriz.Fk_Curso) AndAlso anoLectivo > 2015 AndAlso isMatematica Then
                distribuicao.Fk_TipoAvaliacao = If(isDistribuicaoQuarto, 1, 5)
            End If
        End Sub
    End Class
End Namespace
