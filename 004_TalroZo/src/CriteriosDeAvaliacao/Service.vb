Imports InovarDal.IdentOrmModel.CriteriosSemestre
Imports MilaLia.Core.Shared
Imports ServiceStack.OrmLite

Namespace CriteriosDeAvaliacao
    ''' <summary>
    ''' The evaluation criteria of a curriculum as the ORM keeps them (the classic models are
    ''' obsolete: "Usar os critérios em ORM"): the AnosCriteriosAvaliacaoSemestres setups of the
    ''' Identificacao database that CriteriosV2Factory stores.
    ''' </summary>
    Partial Public Class Service

        ''' <summary>
        ''' Every setup (year, discipline, group, type, module) of the curriculum for the school year,
        ''' the organisation of the school year and the application.
        ''' </summary>
        Public Shared Function [Get](idCurriculo As Integer, anoLetivo As Integer, idOrganizacao As Integer, app As AppItem) As List(Of AnosCriteriosAvaliacaoSemestres)
            Dim idApp = CInt(app)
            Using db = InovarDal.IdentDataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of AnosCriteriosAvaliacaoSemestres)(Function(x) x.IDCurriculo = idCurriculo AndAlso x.AnoLetivo = anoLetivo AndAlso
                                                                         x.IDOrganizacao = idOrganizacao AndAlso x.AplicacaoOrigem = idApp)
            End Using
        End Function

    End Class
End Namespace
