Imports MilaLia.Core.Shared
Imports ServiceStack.OrmLite
Imports InovarDal.IdentOrmModel

Namespace DataAcessFactorys

    ''' <summary>The log of secondary-school grade changes, kept beside the grades in the basic-education database.</summary>
    Public Class LogAvaliacoesSecundarioFactory
        Private Shared ReadOnly Connection As New OrmConnection(BdItem.Ensino_Regular)

        Public Shared Sub Save(user As String, valor As String, tipoLog As String)
            Using db = Connection.Factory.OpenDbConnection()
                OrmObjectsExtensions.Save(db, New LogAvaliacoesSecundario With {.TipoLog = tipoLog, .LogValue = valor}, user)
            End Using
        End Sub

        ''' <summary>The entries of the given kinds of log, newest first.</summary>
        Public Shared Function GetAll(tiposLog As List(Of String)) As List(Of LogAvaliacoesSecundario)
            Using db = Connection.Factory.OpenDbConnection()
                Return db.SelectParam(Of LogAvaliacoesSecundario)(Function(x) tiposLog.Contains(x.TipoLog)).OrderByDescending(Function(x) x.CreatedOn).ToList()
            End Using
        End Function

    End Class

End Namespace
