Namespace EnsinoBasico
    ''' <summary>
    ''' Helpers for copying assessment domains and parameters between curricula.
    ''' </summary>
    Partial Public Class ReplicaDominiosEParametrosServices

        ''' <summary>
        ''' The school years a curricular matrix is given in (its curricular distributions), each once.
        ''' </summary>
        Public Shared Function GetListaAnosMatriz(ByVal idMatriz As Integer) As List(Of Integer)
            Dim dt As DataTable = InovarDal.DALENSINOBASICO.DB.Select(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).
                From(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Schema).
                Where(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular).IsEqualTo(idMatriz).
                ExecuteDataSet().Tables(0)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) r.Try(InovarDal.DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano, 0)).Distinct().ToList()
        End Function

    End Class
End Namespace
