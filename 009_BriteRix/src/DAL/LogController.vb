' Wraps the Log active record in a component-model data object, so data-bound controls can list,
' fetch, insert, update and delete D_Log rows through one instance. The controller constructs a
' Log as a field, and the Log constructor builds and registers the D_Log schema before any query
' here runs. Reads load LogCollection objects from SubSonic queries. Writes fill a new Log and
' call Save with the name cached by UserName.
Imports BriteRix.DAL
Imports SubSonic

Namespace DAL

    ''' <summary>
    ''' Controller class for D_Log
    ''' </summary>
    <System.ComponentModel.DataObject()> _
    Public Class LogController
        ' Preload our schema..
        Dim thisSchemaLoad As New Log()
        Private strUserName As String = String.Empty
        ''' <summary>
        ''' Resolves the name once per controller: from the web request's user when an HTTP context
        ''' exists, otherwise from the thread principal. An empty name is looked up again on the
        ''' next access.
        ''' </summary>
        Protected ReadOnly Property UserName() As String
            Get
                If strUserName.Length = 0 Then
                    If System.Web.HttpContext.Current IsNot Nothing Then
                        strUserName = System.Web.HttpContext.Current.User.Identity.Name
                    Else
                        strUserName = System.Threading.Thread.CurrentPrincipal.Identity.Name
                    End If
                End If
                Return strUserName
            End Get
        End Property

        ''' <summary>
        ''' Gets the Collection of D_Log
        ''' </summary>
        ''' <returns>LogCollection</returns>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.[Select], True)> _
        Public Function FetchAll() As LogCollection
            Dim coll As New LogCollection()
            Dim qry As New Query(Log.Schema)
            ' The query has no conditions, so every log row, including file bytes, is read. The
            ' reader is closed after loading.
            coll.LoadAndCloseReader(qry.ExecuteReader())
            Return coll
        End Function

        ''' <summary>
        ''' Gets the Collection of D_Log by primary key
        ''' </summary>
        ''' <returns>LogCollection</returns>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.[Select], True)> _
        Public Function FetchByID(ByVal Pk_Log As Object) As LogCollection
            ' Filters on the key column by its database name. An unknown key gives a collection
            ' with no items.
            Dim coll As LogCollection = New LogCollection().Where("PK_Log", Pk_Log).Load()
            Return coll
        End Function

        ''' <summary>
        ''' Gets the Collection of D_Log for the given query
        ''' </summary>
        ''' <param name="qry">Query</param>
        ''' <returns>LogCollection</returns>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.[Select], True)> _
        Public Function FetchByQuery(ByVal qry As Query) As LogCollection
            Dim coll As New LogCollection()
            coll.LoadAndCloseReader(qry.ExecuteReader())
            Return coll
        End Function

        ''' <summary>
        ''' Deletes the D_Log record with the given key
        ''' </summary>
        ''' <param name="Pk_Log">Pk_Log</param>
        ''' <returns>Boolean</returns>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.Delete, True)> _
        Public Function Delete(ByVal Pk_Log As Object) As Boolean
            ' Returns True only when exactly one row was affected.
            Return (Log.Delete(Pk_Log) = 1)
        End Function

        ''' <summary>
        ''' Marked as a non-default delete method, so designers choose Delete. Destroy reports
        ''' success by the same one-row rule.
        ''' </summary>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.[Delete], False)> _
        Public Function Destroy(ByVal Pk_Log As Object) As Boolean
            Return (Log.Destroy(Pk_Log) = 1)
        End Function

        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.[Insert], True)> _
        Public Sub Insert(ByVal Ip As String, ByVal Tipo As String, ByVal Descricao As String, ByVal Ficheiro As Byte(), ByVal NomeFicheiro As String, ByVal CreatedOn As DateTime, ByVal CreatedBy As String)
            ' No key is set, because the database assigns PK_Log when Save inserts this new
            ' record.
            Dim item As New Log()

            item.Ip = Ip
            item.Tipo = Tipo
            item.Descricao = Descricao
            item.Ficheiro = Ficheiro
            item.NomeFicheiro = NomeFicheiro
            item.CreatedOn = CreatedOn
            item.CreatedBy = CreatedBy

            item.Save(UserName)
        End Sub

        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.Update, True)> _
        Public Sub Update(ByVal Pk_Log As Integer, ByVal Ip As String, ByVal Tipo As String, ByVal Descricao As String, ByVal Ficheiro As Byte(), ByVal NomeFicheiro As String, ByVal CreatedOn As DateTime, ByVal CreatedBy As String)
            Dim item As New Log()


            ' MarkOld makes Save update the row with the given key instead of inserting, and
            ' IsLoaded flags the record as fetched. No read happens first.
            item.MarkOld()
            item.IsLoaded = True

            ' Every column is overwritten with the arguments, so callers must pass existing values
            ' for fields they keep.
            item.Pk_Log = Pk_Log
            item.Ip = Ip
            item.Tipo = Tipo
            item.Descricao = Descricao
            item.Ficheiro = Ficheiro
            item.NomeFicheiro = NomeFicheiro
            item.CreatedOn = CreatedOn
            item.CreatedBy = CreatedBy

            item.Save(UserName)
        End Sub
    End Class
End Namespace
