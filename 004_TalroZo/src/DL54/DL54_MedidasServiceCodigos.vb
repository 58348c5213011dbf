Imports InovarDal
Imports InovarDal.IdentOrmModel

Namespace DL54

    Partial Public Class DL54_MedidasService

        ''' <summary>The highest Ordem of the category's measures (0 when it has none).</summary>
        Public Shared Function GetMaxOrdem(idCategoria As Integer) As Integer
            Dim ordens = IdentDataConnection.Select(Of IdentOrmModel.DL54_Medida)(Function(x) x.IdCategoria = idCategoria).Select(Function(x) x.Ordem)
            Return If(ordens.Any(), ordens.Max(), 0)
        End Function

        ''' <summary>
        ''' For each internal code asked, the ids of the school year's measures that carry it (codes no
        ''' measure carries are left out).
        ''' </summary>
        Public Shared Function GetCodsInternosEMedidasAssociadas(anoLetivo As Integer, ParamArray codsInternos As Integer()) As Dictionary(Of Integer, List(Of Integer))
            Dim cods = codsInternos.ToList()
            Dim medidas = IdentDataConnection.Select(Of IdentOrmModel.DL54_Medida)(Function(x) x.AnoLetivo = anoLetivo).Where(Function(x) cods.Contains(x.CodigoInterno))
            Return medidas.GroupBy(Function(x) x.CodigoInterno).ToDictionary(Function(g) g.Key, Function(g) g.Select(Function(x) x.Id).ToList())
        End Function

    End Class

End Namespace
