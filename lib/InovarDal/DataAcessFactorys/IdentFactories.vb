Imports ServiceStack.OrmLite
Imports InovarDal.IdentOrmModel

Namespace DataAcessFactorys

    ''' <summary>
    ''' Save opens its own connection on the IdentDataConnection factory and closes it when the call
    ''' ends. It passes the request's Email as the user argument of the shared save helper; the
    ''' other factories fill that argument with ModifiedBy or a user name.
    ''' </summary>
    Public Class RequestAccessTokenFactory
        Public Shared Sub Save(request As RequestAccessToken)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                OrmObjectsExtensions.Save(db, request, request.Email)
            End Using
        End Sub
    End Class

    Public Class ObsTurmaMomentoFactory
        ''' <summary>The class's note for the moment; Nothing when it has none.</summary>
        Public Shared Function GetByTurmaAndMomento(idTurma As Integer, idMomento As Integer) As ObsTurmaMomento
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Both ids must match. When several rows match, FirstOrDefault takes the first one
                ' the database returns, since there is no ordering.
                Return db.SelectParam(Of ObsTurmaMomento)(Function(x) x.IdTurma = idTurma AndAlso x.IdMomento = idMomento).FirstOrDefault()
            End Using
        End Function
    End Class

    Public Class ExcluirAvaliacaoFactory
        ''' <summary>The evaluation exclusions of a course in a school year.</summary>
        Public Shared Function GetConfig(idCurso As Integer, anoLetivo As Integer) As List(Of ExcluirAvaliacao)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' The result is a List, so it is filled before Using closes the connection. It is
                ' empty when the course has no exclusions that year.
                Return db.SelectParam(Of ExcluirAvaliacao)(Function(x) x.IdCurso = idCurso AndAlso x.AnoLetivo = anoLetivo)
            End Using
        End Function
    End Class

    Public Class RascunhoCriterioFactory
        ''' <summary>The student's criteria mark in the discipline and period; Nothing when there is none.</summary>
        Public Shared Function [Get](idAluno As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idTurma As Integer, idPeriodo As Integer) As RascunhoCriterio
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' All six keys must match at once. A row that differs in any one of them, such as
                ' the period, is not returned.
                Return db.SelectParam(Of RascunhoCriterio)(Function(x) x.IdAluno = idAluno AndAlso x.IdDisciplina = idDisciplina AndAlso x.IdGrupo = idGrupo AndAlso
                                                               x.IdTipo = idTipo AndAlso x.IdTurma = idTurma AndAlso x.IdPeriodo = idPeriodo).FirstOrDefault()
            End Using
        End Function
    End Class

    Public Class RascunhoFactory
        ''' <summary>The key of a timetable slot's summary draft: its fields joined by '#'.</summary>
        Public Shared Function GetKeySumarios(ParamArray campos As Object()) As String
            ' Nothing becomes an empty field, so every value keeps its position. For example,
            ' GetKeySumarios(12, Nothing, "A") gives "12##A", and a call with no values gives an
            ' empty string.
            Return String.Join("#", campos.Select(Function(c) If(c Is Nothing, "", c.ToString())))
        End Function
    End Class

End Namespace

Namespace DataAcessFactorys

    Public Class EpocaRecupArtisticoFactory
        ''' <summary>
        ''' Unlike the other factories in this file, this one reads the AlunosDataConnection
        ''' database, not the Identificacao one.
        ''' </summary>
        Public Shared Function GetInscricoes(idProva As Integer) As List(Of AlunosOrmModel.EpocaRecupInscricaoArtistico)
            Using db = AlunosDataConnection.DBFactory.OpenDbConnection()
                ' Returns every registration linked to the exam id, or an empty list.
                Return db.SelectParam(Of AlunosOrmModel.EpocaRecupInscricaoArtistico)(Function(x) x.IdEpocaRecupProvaArtistico = idProva)
            End Using
        End Function
    End Class

End Namespace
