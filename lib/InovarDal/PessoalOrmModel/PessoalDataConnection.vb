Imports System.Data
Imports MilaLia.Core.Shared

''' <summary>The staff database (PessoalOrmModel): its connection factory and saving one model.</summary>
Public Class PessoalDataConnection
    Private Shared ReadOnly Connection As New OrmConnection(BdItem.Pessoal)

    ''' <summary>Opens connections to the database (Using db = DBFactory.OpenDbConnection()).</summary>
    Public Class DBFactory
        Public Shared Function OpenDbConnection() As IDbConnection
            Return Connection.Factory.OpenDbConnection()
        End Function
    End Class

    ''' <summary>Inserts or updates the model as user; the model, with its Id once inserted.</summary>
    Public Shared Function Save(Of T As OrmBase)(model As T, user As String) As T
        Using db = DBFactory.OpenDbConnection()
            Return OrmObjectsExtensions.Save(db, model, user)
        End Using
    End Function
End Class
