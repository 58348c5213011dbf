Imports ServiceStack.OrmLite
Imports InovarDal.IdentOrmModel

Namespace DataAcessFactorys

    ''' <summary>
    ''' Reads and writes the organisations of the school year (Organizacao) and their periods
    ''' (OrganizacaoPeriodo) in the Identificacao database.
    ''' </summary>
    Public Class OrganizacaoFactory

        ''' <summary>
        ''' GetTotalAulasFaltasPorPeriodo reads through this method and treats a Nothing result as
        ''' false.
        ''' </summary>
        Public Shared Function GetById(id As Integer) As Organizacao
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                Return db.GetByIdParam(Of Organizacao)(id)
            End Using
        End Function

        ''' <summary>
        ''' Returns every organisation of the year, whether or not it is available.
        ''' GetDisponiveisByAnoLetivo adds the Disponivel filter.
        ''' </summary>
        Public Shared Function GetByAnoLetivo(anoLetivo As Integer) As List(Of Organizacao)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of Organizacao)(Function(x) x.AnoLetivo = anoLetivo)
            End Using
        End Function

        Public Shared Function GetDisponiveisByAnoLetivo(anoLetivo As Integer) As List(Of Organizacao)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Same filter as GetByAnoLetivo, plus Disponivel must be true.
                Return db.SelectParam(Of Organizacao)(Function(x) x.AnoLetivo = anoLetivo AndAlso x.Disponivel)
            End Using
        End Function

        ''' <summary>The id of the year's organisation of that type; 0 when there is none.</summary>
        Public Shared Function GetIdByAnoLetivoETipo(anoLetivo As Integer, tipo As Organizacao.TipoOrganizacao) As Integer
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Tipo is stored as an integer, so the enum is converted with CInt before the
                ' comparison. When several organisations of that type share the year, the query
                ' does not pick any one in particular.
                Return db.GetScalar(Of Organizacao, Integer)(Function(x) x.Id, Function(x) x.AnoLetivo = anoLetivo AndAlso x.Tipo = CInt(tipo))
            End Using
        End Function

        Public Shared Function GetTotalAulasFaltasPorPeriodo(idOrganizacao As Integer) As Boolean
            Dim o = GetById(idOrganizacao)
            ' Gives False both when the organisation does not exist and when its flag is off.
            ' Callers cannot tell these two cases apart.
            Return o IsNot Nothing AndAlso o.TotalAulasFaltasPorPeriodo
        End Function

        Public Shared Sub Save(o As Organizacao)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' The caller must set ModifiedBy before saving, because its value is what is
                ' passed as the user.
                OrmObjectsExtensions.Save(db, o, o.ModifiedBy)
            End Using
        End Sub

        Public Shared Sub Delete(o As Organizacao)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Deletes only the organisation's own row. Its periods remain unless
                ' DeletePeriodo(idOrganizacao) is also called.
                db.DeleteByIdParam(Of Organizacao)(o.Id)
            End Using
        End Sub

        ''' <summary>The periods of the organisations, with or without the intermediate moments.</summary>
        Public Shared Function GetPeriodos(idsOrganizacao As List(Of Integer), comIntercalares As Boolean) As List(Of OrganizacaoPeriodo)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' With comIntercalares True, intermediate moments are kept alongside the regular
                ' periods.
                If comIntercalares Then Return db.SelectParam(Of OrganizacaoPeriodo)(Function(x) idsOrganizacao.Contains(x.IdOrganizacao))
                ' Differs from the branch above only by dropping rows with Intercalar set. For
                ' example, ids {5} with False returns organisation 5's regular periods only.
                Return db.SelectParam(Of OrganizacaoPeriodo)(Function(x) idsOrganizacao.Contains(x.IdOrganizacao) AndAlso Not x.Intercalar)
            End Using
        End Function

        ''' <summary>Every period of the organisations, intermediate moments included.</summary>
        Public Shared Function GetAllPeriodos(idsOrganizacao As List(Of Integer)) As List(Of OrganizacaoPeriodo)
            ' Same as GetPeriodos with True, so intermediate moments are included.
            Return GetPeriodos(idsOrganizacao, True)
        End Function

        Public Shared Function GetPeriodoByIdOrganizacao(idOrganizacao As Integer) As List(Of OrganizacaoPeriodo)
            ' Wraps the single id in a list so GetPeriodos can filter by it.
            Return GetPeriodos(New List(Of Integer) From {idOrganizacao}, True)
        End Function

        Public Shared Function GetPeriodosSemIntercalares(idOrganizacao As Integer) As List(Of OrganizacaoPeriodo)
            ' Regular periods of one organisation, without intermediate moments.
            Return GetPeriodos(New List(Of Integer) From {idOrganizacao}, False)
        End Function

        Public Shared Function GetPeriodoByIds(ids As List(Of Integer)) As List(Of OrganizacaoPeriodo)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Looks the rows up by primary key. Ids with no row are simply absent from the
                ' result.
                Return db.GetByIds(Of OrganizacaoPeriodo)(ids)
            End Using
        End Function

        ''' <summary>The intermediate moments that belong to a period.</summary>
        Public Shared Function GetPeriodosIntercalares(idPeriodoBase As Integer) As List(Of OrganizacaoPeriodo)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Intermediate moments point to their period through IdOrganizacaoPeriodoBase.
                ' Rows not flagged Intercalar are left out even when they carry that base id.
                Return db.SelectParam(Of OrganizacaoPeriodo)(Function(x) x.IdOrganizacaoPeriodoBase = idPeriodoBase AndAlso x.Intercalar)
            End Using
        End Function

        ''' <summary>The period marked active in the organisation; Nothing when none is.</summary>
        Public Shared Function GetPeriodoAtivo(idOrganizacao As Integer) As OrganizacaoPeriodo
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' When more than one period is flagged Ativo, the one with the earliest Inicio
                ' wins. For example, two active periods starting in September and January give the
                ' September one.
                Return db.SelectParam(Of OrganizacaoPeriodo)(Function(x) x.IdOrganizacao = idOrganizacao AndAlso x.Ativo).OrderBy(Function(x) x.Inicio).FirstOrDefault()
            End Using
        End Function

        ''' <summary>The id of the active period; 0 when none is.</summary>
        Public Shared Function GetIdPeriodoAtivo(idOrganizacao As Integer) As Integer
            Dim p = GetPeriodoAtivo(idOrganizacao)
            ' Uses 0 as "none", so real period ids are expected to be above 0.
            Return If(p Is Nothing, 0, p.Id)
        End Function

        ''' <summary>The classic term (1 to 3) of the active period; 0 when none is.</summary>
        Public Shared Function GetPeriodoClassicoAtivo(idOrganizacao As Integer) As Integer
            Dim p = GetPeriodoAtivo(idOrganizacao)
            ' Reads PeriodoClassico from the same period that GetPeriodoAtivo chooses.
            Return If(p Is Nothing, 0, p.PeriodoClassico)
        End Function

        Public Shared Sub SavePeriodo(p As OrganizacaoPeriodo)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' As with Save, ModifiedBy must be set first.
                OrmObjectsExtensions.Save(db, p, p.ModifiedBy)
            End Using
        End Sub

        ''' <summary>Deletes the period and its intermediate moments.</summary>
        Public Shared Sub DeletePeriodo(p As OrganizacaoPeriodo)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' The id is copied to a local variable so the query expression compares against a
                ' plain Integer.
                Dim idBase = p.Id
                ' The children linked to this period through IdOrganizacaoPeriodoBase are removed
                ' first. The second delete then removes the period itself.
                db.DeleteByIds(Of OrganizacaoPeriodo)(db.SelectParam(Of OrganizacaoPeriodo)(Function(x) x.IdOrganizacaoPeriodoBase = idBase).Select(Function(x) x.Id).ToList())
                db.DeleteByIdParam(Of OrganizacaoPeriodo)(p.Id)
            End Using
        End Sub

        ''' <summary>Deletes every period of the organisation.</summary>
        Public Shared Sub DeletePeriodo(idOrganizacao As Integer)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' No Intercalar filter is applied, so intermediate moments go together with the
                ' regular periods.
                db.DeleteByIds(Of OrganizacaoPeriodo)(db.SelectParam(Of OrganizacaoPeriodo)(Function(x) x.IdOrganizacao = idOrganizacao).Select(Function(x) x.Id).ToList())
            End Using
        End Sub

    End Class

End Namespace
