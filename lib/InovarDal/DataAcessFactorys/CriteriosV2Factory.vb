Imports ServiceStack.OrmLite
Imports InovarDal.IdentOrmModel
Imports InovarDal.IdentOrmModel.CriteriosSemestre

Namespace DataAcessFactorys

    ''' <summary>
    ''' The evaluation criteria (version 2) of the Identificacao database: criteria, subdomains,
    ''' the teachers' instruments and the marks given with them.
    ''' </summary>
    Public Class CriteriosV2Factory

        ''' <summary>True when the school year has criteria of version 2 (or ones stored without a year).</summary>
        Public Shared Function UsaCriteriosV2(anoLetivo As Integer) As Boolean
            ' Each method opens its own connection from the shared factory, and the Using block
            ' disposes it before returning.
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Rows with AnoLetivo 0 match every year. A single such criterion makes this True
                ' for any anoLetivo.
                Return db.Exists(Of CriteriosAvalV2)(Function(x) x.AnoLetivo = anoLetivo OrElse x.AnoLetivo = 0)
            End Using
        End Function

        Public Shared Function GetCriterios(idCurriculo As Integer, anoLetivo As Integer, app As Integer) As List(Of CriteriosAvalV2)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Filters in SQL by curriculum, year and originating application. The narrower
                ' overloads below refine this list in memory.
                Return db.SelectParam(Of CriteriosAvalV2)(Function(x) x.IDCurriculo = idCurriculo AndAlso x.AnoLetivo = anoLetivo AndAlso x.AplicacaoOrigem = app)
            End Using
        End Function

        Public Shared Function GetCriterios(idCurriculo As Integer, anoLetivo As Integer, idOrganizacao As Integer, app As Integer) As List(Of CriteriosAvalV2)
            ' Loads the whole curriculum, year and app list, then keeps the organisation's rows in
            ' memory. The query itself is no narrower than the three-argument one.
            Return GetCriterios(idCurriculo, anoLetivo, app).FindAll(Function(x) x.IDOrganizacao = idOrganizacao)
        End Function

        Public Shared Function GetCriterios(idCurriculo As Integer, anoLetivo As Integer, idOrganizacao As Integer, app As Integer, idAno As Integer) As List(Of CriteriosAvalV2)
            ' Chains on the previous overload. For example, if the organisation has three criteria
            ' and two have IDAno equal to idAno, only those two are returned.
            Return GetCriterios(idCurriculo, anoLetivo, idOrganizacao, app).FindAll(Function(x) x.IDAno = idAno)
        End Function

        ''' <summary>The criteria of one discipline (with its group, type and module) of a year.</summary>
        Public Shared Function GetCriterios(idCurriculo As Integer, anoLetivo As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer,
                                            idAno As Integer, idOrganizacao As Integer, idModulo As Integer, app As Integer) As List(Of CriteriosAvalV2)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Every argument must match exactly, idModulo included. The next overload drops
                ' only the module condition.
                Return db.SelectParam(Of CriteriosAvalV2)(Function(x) x.IDCurriculo = idCurriculo AndAlso x.AnoLetivo = anoLetivo AndAlso x.IDDisciplina = idDisciplina AndAlso
                                                         x.IDGrupoOpcaoDisciplinar = idGrupo AndAlso x.IDTipoDisciplina = idTipo AndAlso x.IDAno = idAno AndAlso
                                                         x.IDOrganizacao = idOrganizacao AndAlso x.IDModulo = idModulo AndAlso x.AplicacaoOrigem = app)
            End Using
        End Function

        ''' <summary>The criteria of one discipline (with its group and type) of a year, whatever their module.</summary>
        Public Shared Function GetCriterios(idCurriculo As Integer, anoLetivo As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer,
                                            idAno As Integer, idOrganizacao As Integer, app As Integer) As List(Of CriteriosAvalV2)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                Return db.SelectParam(Of CriteriosAvalV2)(Function(x) x.IDCurriculo = idCurriculo AndAlso x.AnoLetivo = anoLetivo AndAlso x.IDDisciplina = idDisciplina AndAlso
                                                         x.IDGrupoOpcaoDisciplinar = idGrupo AndAlso x.IDTipoDisciplina = idTipo AndAlso x.IDAno = idAno AndAlso
                                                         x.IDOrganizacao = idOrganizacao AndAlso x.AplicacaoOrigem = app)
            End Using
        End Function

        Public Shared Sub Save(criterios As List(Of CriteriosAvalV2))
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Items are saved one at a time on one connection, each under its own ModifiedBy.
                ' A failure part way through leaves the earlier items already saved.
                For Each c In criterios
                    OrmObjectsExtensions.Save(db, c, c.ModifiedBy)
                Next
            End Using
        End Sub

        Public Shared Function GetSubdominios() As List(Of SubDominios)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                Return db.Select(Of SubDominios)()
            End Using
        End Function

        Public Shared Function GetSubdominios(ids As List(Of Integer)) As List(Of SubDominios)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Duplicate ids are removed before the lookup, so an id list of 3, 3 and 8 asks
                ' for two rows.
                Return db.GetByIds(Of SubDominios)(ids.Distinct())
            End Using
        End Function

        Public Shared Function GetInstrumentosDoProfessor(idProfessor As Integer) As List(Of CriteriosAvalV2Instrumentos)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Returns only the instruments whose IdProfessor matches the given teacher.
                Return db.SelectParam(Of CriteriosAvalV2Instrumentos)(Function(x) x.IdProfessor = idProfessor)
            End Using
        End Function

        Public Shared Function GetInstrumentosByIds(ids As List(Of Integer)) As List(Of CriteriosAvalV2Instrumentos)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Unlike GetSubdominios, the id list is passed on as given, without removing
                ' duplicates.
                Return db.GetByIds(Of CriteriosAvalV2Instrumentos)(ids)
            End Using
        End Function

        Public Shared Sub SaveInstrumentos(instrumentos As List(Of CriteriosAvalV2Instrumentos))
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Each instrument is saved under its own ModifiedBy, the same pattern as Save
                ' above.
                For Each i In instrumentos
                    OrmObjectsExtensions.Save(db, i, i.ModifiedBy)
                Next
            End Using
        End Sub

        ''' <summary>The marks of a class in a discipline (and module), of the students given or of all.</summary>
        Public Shared Function GetAvaliacoes(idTurma As Integer, app As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer,
                                             idModulo As Integer, idsAlunos As List(Of Integer)) As List(Of CriteriosAvalV2Avaliacao)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Class, application, discipline, group, type and module are filtered in SQL. The
                ' student restriction below is applied in memory.
                Dim l = db.SelectParam(Of CriteriosAvalV2Avaliacao)(Function(x) x.IdTurma = idTurma AndAlso x.Aplicacao = app AndAlso x.IdDisciplina = idDisciplina AndAlso
                                                                   x.IdGrupo = idGrupo AndAlso x.IdTipo = idTipo AndAlso x.IdModulo = idModulo)
                ' Passing Nothing for idsAlunos means every student. An empty list instead yields
                ' no marks.
                If idsAlunos Is Nothing Then Return l
                Return l.FindAll(Function(x) idsAlunos.Contains(x.IdAluno))
            End Using
        End Function

        ''' <summary>The class's marks of one day in a discipline and module.</summary>
        Public Shared Function GetAvaliacoesDoDia(idTurma As Integer, app As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer,
                                                  idModulo As Integer, data As Date) As List(Of CriteriosAvalV2Avaliacao)
            ' Passes Nothing for the students and then compares only date parts. For example,
            ' marks at 09:00 and 15:30 on the requested day both match.
            Return GetAvaliacoes(idTurma, app, idDisciplina, idGrupo, idTipo, idModulo, Nothing).FindAll(Function(x) x.Data.Date = data.Date)
        End Function

        Public Shared Function GetAvaliacoesDoAluno(idTurma As Integer, idAluno As Integer) As List(Of CriteriosAvalV2Avaliacao)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Returns all of the student's marks in the class, across every discipline, module
                ' and application.
                Return db.SelectParam(Of CriteriosAvalV2Avaliacao)(Function(x) x.IdTurma = idTurma AndAlso x.IdAluno = idAluno)
            End Using
        End Function

    End Class

    ''' <summary>The criteria setups by organisation of the school year (CriteriosSemestre).</summary>
    Public Class CriteriosFactory

        ''' <summary>
        ''' Stores each setup, over the one already stored for the same curriculum, school year,
        ''' organisation, year, discipline (group, type, module) and application.
        ''' </summary>
        Public Shared Sub Save(anosCriterios As List(Of AnosCriteriosAvaliacaoSemestres))
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                For Each a In anosCriterios
                    Dim c = a
                    ' Looks for a stored setup with the same nine key fields. If several exist,
                    ' only the first returned is used.
                    Dim existente = db.SelectParam(Of AnosCriteriosAvaliacaoSemestres)(Function(x) x.IDCurriculo = c.IDCurriculo AndAlso x.AnoLetivo = c.AnoLetivo AndAlso
                                                                                      x.IDOrganizacao = c.IDOrganizacao AndAlso x.IDAno = c.IDAno AndAlso
                                                                                      x.IDDisciplina = c.IDDisciplina AndAlso x.IDGrupoOpcaoDisciplinar = c.IDGrupoOpcaoDisciplinar AndAlso
                                                                                      x.IDTipoDisciplina = c.IDTipoDisciplina AndAlso x.IDModulo = c.IDModulo AndAlso
                                                                                      x.AplicacaoOrigem = c.AplicacaoOrigem).FirstOrDefault()
                    ' Copying the stored Id onto a is what ties this setup to the existing row.
                    ' With no match, a keeps the Id it came with.
                    If existente IsNot Nothing Then a.Id = existente.Id
                    OrmObjectsExtensions.Save(db, a, a.ModifiedBy)
                Next
            End Using
        End Sub

        Public Shared Function GetCriteriosByAno(idCurriculo As Integer, idAno As Integer, anoLetivo As Integer, idOrganizacao As Integer, app As Integer) As List(Of AnosCriteriosAvaliacaoSemestres)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Returns every discipline's setup for the organisation and year, filtered
                ' entirely in SQL.
                Return db.SelectParam(Of AnosCriteriosAvaliacaoSemestres)(Function(x) x.IDCurriculo = idCurriculo AndAlso x.IDAno = idAno AndAlso x.AnoLetivo = anoLetivo AndAlso
                                                                         x.IDOrganizacao = idOrganizacao AndAlso x.AplicacaoOrigem = app)
            End Using
        End Function

    End Class

End Namespace
