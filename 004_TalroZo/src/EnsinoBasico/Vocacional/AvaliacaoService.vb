Namespace EnsinoBasico.Vocacional
    ''' <summary>
    ''' The module grades of the vocational courses, kept in the assessments store (MilaLia.Avaliacoes'
    ''' Avaliacoes) under the module's key (MatrizModuloVocacional), as CursoService looks them up.
    ''' </summary>
    Public Class AvaliacaoService

        ''' <summary>A module's grade: its value ("" when none) and date (1900-01-01 when none).</summary>
        Public Class AvaliacaoModulo
            Public Property Nota As String = ""
            Public Property DataNota As DateTime = New DateTime(1900, 1, 1)
        End Class

        ''' <summary>
        ''' The latest grade with a value that the enrolment's student has in the module of the
        ''' curriculum row; an empty grade when there is none.
        ''' </summary>
        Public Function ListarAvaliacao(pkMatricula As Integer, pkMatrizCurricular As Integer, pkMatrizModuloVocacional As Integer) As AvaliacaoModulo
            Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
            Dim resultado As New AvaliacaoModulo
            If matricula.IsNew Then Return resultado

            Dim api As New MilaLia.Avaliacoes.V3.API("", MilaLia.Core.Shared.AppItem.EnsinoBasico)
            Dim nota = api.ListarTodasAsAvaliacoes(Nothing, Nothing, {CStr(matricula.Fk_Aluno)}) _
                .Where(Function(a) a.Modulo = CStr(pkMatrizModuloVocacional) AndAlso Not String.IsNullOrWhiteSpace(a.NotaValor)) _
                .OrderByDescending(Function(a) a.Data) _
                .FirstOrDefault()
            If nota Is Nothing Then Return resultado

            resultado.Nota = nota.NotaValor
            resultado.DataNota = nota.Data
            Return resultado
        End Function

    End Class
End Namespace
