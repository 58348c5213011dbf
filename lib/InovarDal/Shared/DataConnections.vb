Imports System.Data
Imports System.Linq.Expressions
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports ServiceStack.OrmLite

''' <summary>
''' The OrmLite connection to one of the school's databases, built on first use from the connection
''' string named after its BdItem in the running program's config.
''' </summary>
Public Class OrmConnection
    Private ReadOnly _bd As BdItem
    Private _factory As OrmLiteConnectionFactory

    Public Sub New(bd As BdItem)
        _bd = bd
    End Sub

    Public ReadOnly Property Factory As OrmLiteConnectionFactory
        Get
            If _factory Is Nothing Then _factory = New OrmLiteConnectionFactory(SQL.GetConnectionString(_bd), SqlServerDialect.Provider)
            Return _factory
        End Get
    End Property

    ''' <summary>Runs the caller's SQL with the properties of parametros as parameters; each row filled into a T by column name.</summary>
    Public Function SqlList(Of T As New)(sql As String, parametros As Object) As List(Of T)
        Dim args As New List(Of KeyValuePair(Of String, Object))
        If parametros IsNot Nothing Then
            For Each p In parametros.GetType().GetProperties()
                args.Add(New KeyValuePair(Of String, Object)("@" & p.Name, p.GetValue(parametros, Nothing)))
            Next
        End If
        Dim rows As New List(Of T)
        Using db = Factory.OpenDbConnection()
            Using cmd = db.CreateCommand(sql, args)
                Using reader = cmd.ExecuteReader()
                    While reader.Read()
                        rows.Add(ModelDefinition(Of T).Definition.Populate(Of T)(reader))
                    End While
                End Using
            End Using
        End Using
        Return rows
    End Function
End Class

''' <summary>
''' The Identificacao database (IdentOrmModel): its connection factory and the reads and writes the
''' services make on one model at a time, each on a connection of its own.
''' </summary>
Public Class IdentDataConnection
    Private Shared ReadOnly Connection As New OrmConnection(BdItem.Identificacao)

    ''' <summary>Opens connections to the database (Using db = DBFactory.OpenDbConnection()).</summary>
    Public Class DBFactory
        Public Shared Function OpenDbConnection() As IDbConnection
            Return Connection.Factory.OpenDbConnection()
        End Function
    End Class

    Public Shared Function [Select](Of T As {Class, New})(predicate As Expression(Of Func(Of T, Boolean))) As List(Of T)
        Using db = DBFactory.OpenDbConnection()
            Return db.SelectParam(predicate)
        End Using
    End Function

    Public Shared Function Any(Of T As {Class, New})(predicate As Expression(Of Func(Of T, Boolean))) As Boolean
        Using db = DBFactory.OpenDbConnection()
            Return db.Exists(predicate)
        End Using
    End Function

    Public Shared Function FirstOrDefault(Of T As {Class, New})(predicate As Expression(Of Func(Of T, Boolean))) As T
        Using db = DBFactory.OpenDbConnection()
            Return db.SelectParam(predicate).FirstOrDefault()
        End Using
    End Function

    ''' <summary>The field of the first row that matches; Nothing (the type's default) when none does.</summary>
    Public Shared Function GetScalar(Of T As {Class, New}, TKey)(field As Expression(Of Func(Of T, TKey)), predicate As Expression(Of Func(Of T, Boolean))) As TKey
        Using db = DBFactory.OpenDbConnection()
            Return db.GetScalar(field, predicate)
        End Using
    End Function

    Public Shared Function GetByID(Of T As {Class, New})(id As Integer) As T
        Using db = DBFactory.OpenDbConnection()
            Return db.GetByIdParam(Of T)(id)
        End Using
    End Function

    Public Shared Function GetByIDs(Of T As {Class, New})(ids As IEnumerable(Of Integer)) As List(Of T)
        Using db = DBFactory.OpenDbConnection()
            Return db.GetByIds(Of T)(ids)
        End Using
    End Function

    ''' <summary>Inserts or updates the model as user; the model, with its Id once inserted.</summary>
    Public Shared Function Save(Of T As OrmBase)(model As T, user As String) As T
        Using db = DBFactory.OpenDbConnection()
            Return OrmObjectsExtensions.Save(db, model, user)
        End Using
    End Function

    ''' <summary>Writes only the fields that onlyFields names to the rows that match.</summary>
    Public Shared Function UpdateOnly(Of T)(model As T, onlyFields As Expression(Of Func(Of T, Object)), where As Expression(Of Func(Of T, Boolean))) As Integer
        Using db = DBFactory.OpenDbConnection()
            Return db.UpdateOnly(model, onlyFields, where)
        End Using
    End Function

    Public Shared Function DeleteByIdParam(Of T)(id As Integer) As Integer
        Using db = DBFactory.OpenDbConnection()
            Return db.DeleteByIdParam(Of T)(id)
        End Using
    End Function
End Class

''' <summary>The Imagens database (ImagensOrmModel).</summary>
Public Class ImagensDataConnection
    Private Shared ReadOnly Connection As New OrmConnection(BdItem.Imagens)

    ''' <summary>Opens connections to the database (Using db = DBFactory.OpenDbConnection()).</summary>
    Public Class DBFactory
        Public Shared Function OpenDbConnection() As IDbConnection
            Return Connection.Factory.OpenDbConnection()
        End Function

        ''' <summary>The rows of the caller's SQL as T, the properties of parametros (an anonymous object) as @ parameters.</summary>
        Public Shared Function SqlList(Of T As New)(sql As String, Optional parametros As Object = Nothing) As List(Of T)
            Return Connection.SqlList(Of T)(sql, parametros)
        End Function
    End Class
End Class

''' <summary>The students' database (AlunosOrmModel).</summary>
Public Class AlunosDataConnection
    Private Shared ReadOnly Connection As New OrmConnection(BdItem.Alunos)

    ''' <summary>Inserts or updates the model as user; the model, with its Id once inserted.</summary>
    Public Shared Function Save(Of T As OrmBase)(model As T, user As String) As T
        Using db = DBFactory.OpenDbConnection()
            Return OrmObjectsExtensions.Save(db, model, user)
        End Using
    End Function

    ''' <summary>Opens connections to the database (Using db = DBFactory.OpenDbConnection()).</summary>
    Public Class DBFactory
        Public Shared Function OpenDbConnection() As IDbConnection
            Return Connection.Factory.OpenDbConnection()
        End Function
    End Class
End Class

''' <summary>The users' database (UtilizadoresOrmModel).</summary>
Public Class UtilizadoresDataConnection
    Private Shared ReadOnly Connection As New OrmConnection(BdItem.UTILIZADORES_GALMELIO)

    ''' <summary>Opens connections to the database (Using db = DBFactory.OpenDbConnection()).</summary>
    Public Class DBFactory
        Public Shared Function OpenDbConnection() As IDbConnection
            Return Connection.Factory.OpenDbConnection()
        End Function
    End Class
End Class

''' <summary>The adult education database (EFAOrmModel).</summary>
Public Class EFADataConnection
    Private Shared ReadOnly Connection As New OrmConnection(BdItem.INOVAR_EFA)

    ''' <summary>Opens connections to the database (Using db = DBFactory.OpenDbConnection()).</summary>
    Public Class DBFactory
        Public Shared Function OpenDbConnection() As IDbConnection
            Return Connection.Factory.OpenDbConnection()
        End Function
    End Class
End Class
