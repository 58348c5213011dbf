Imports MilaLia.Core.Shared
Imports ServiceStack.OrmLite
Imports InovarDal.IdentOrmModel

Namespace DataAcessFactorys

    ''' <summary>The permanent log of the Identificacao database.</summary>
    Public Class LogPermanenteFactory

        ''' <summary>
        ''' Only TipoLog and LogValue are set here. The user is handed to the shared save helper.
        ''' </summary>
        Public Shared Sub Save(user As String, valor As String, tipoLog As String)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                OrmObjectsExtensions.Save(db, New LogPermanente With {.TipoLog = tipoLog, .LogValue = valor}, user)
            End Using
        End Sub

        ''' <summary>The entries of a kind of log, newest first.</summary>
        Public Shared Function GetAll(tipoLog As String) As List(Of LogPermanente)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' All entries of the kind are fetched, then sorted by CreatedOn in memory.
                Return db.SelectParam(Of LogPermanente)(Function(x) x.TipoLog = tipoLog).OrderByDescending(Function(x) x.CreatedOn).ToList()
            End Using
        End Function

    End Class

    ''' <summary>How the grades of secondary-school qualifications are spread over the years.</summary>
    Public Class HabSecundarioDistribuicaoFactory

        Public Shared Function GetByIdHabilitacaoSecundarioNotas(idHabilitacoesSecundarioNotas As Integer) As HabSecundarioDistribuicacao
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Only one distribution is expected per grade record. If there are several,
                ' FirstOrDefault takes whichever comes first, and Nothing when there is none.
                Return db.SelectParam(Of HabSecundarioDistribuicacao)(Function(x) x.IdHabilitacoesSecundarioNotas = idHabilitacoesSecundarioNotas).FirstOrDefault()
            End Using
        End Function

        Public Shared Function GetByIdHabilitacaoSecundarioNotas(ids As List(Of Integer)) As List(Of HabSecundarioDistribuicacao)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Batch form of the overload above: one query for all the ids, with any number of
                ' rows per id.
                Return db.SelectParam(Of HabSecundarioDistribuicacao)(Function(x) ids.Contains(x.IdHabilitacoesSecundarioNotas))
            End Using
        End Function

    End Class

    ''' <summary>The MEGA parameters of enrolment lines.</summary>
    Public Class ParametroMegaFactory

        Public Shared Function GetListaParametros(app As AppItem, idsLinhaMatricula As List(Of Integer)) As List(Of ParametroMega)
            ' The enum is copied to an Integer first because AplicacaoOrigem is stored as an
            ' integer. The query compares the two directly.
            Dim idApp = CInt(app)
            Using db = IdentDataConnection.DBFactory.OpenDbConnection()
                ' Both the application and the line must match. Lines of other applications with
                ' the same id are left out.
                Return db.SelectParam(Of ParametroMega)(Function(x) x.AplicacaoOrigem = idApp AndAlso idsLinhaMatricula.Contains(x.IdLinhaMatricula))
            End Using
        End Function

    End Class

    ''' <summary>The lessons expected per discipline (offer) and evaluation moment, in the basic-education database.</summary>
    Public Class PrevistasFactory
        ''' <summary>
        ''' Built once and shared by every call. This class reads the Ensino_Regular database, not
        ''' Identificacao.
        ''' </summary>
        Private Shared ReadOnly Connection As New OrmConnection(BdItem.Ensino_Regular)

        Public Shared Function GetByDisciplinaAndMomento(idOfertaTurno As Integer, idMomento As Integer) As PrevistasSemestral
            ' Wraps the id in a one-item list and reuses the list query, giving the first match or
            ' Nothing.
            Return GetByDisciplinasAndMomento(New List(Of Integer) From {idOfertaTurno}, idMomento).FirstOrDefault()
        End Function

        Public Shared Function GetByDisciplinasAndMomento(idsOfertaTurno As List(Of Integer), idMomento As Integer) As List(Of PrevistasSemestral)
            Using db = Connection.Factory.OpenDbConnection()
                ' Returns the rows of every offer in the list for that moment, and no rows for
                ' offers that have none.
                Return db.SelectParam(Of PrevistasSemestral)(Function(x) x.IdMomento = idMomento AndAlso idsOfertaTurno.Contains(x.IdOfertaTurno))
            End Using
        End Function

        Public Shared Sub SavePrevista(prevista As PrevistasSemestral)
            Using db = Connection.Factory.OpenDbConnection()
                ' ModifiedBy must be filled before saving, because it is passed as the user.
                OrmObjectsExtensions.Save(db, prevista, prevista.ModifiedBy)
            End Using
        End Sub

    End Class

End Namespace
