' Exposes create, read, update and delete operations on TempoTipoFaltum records to data-bound
' components, each method wrapping a SubSonic Query, a collection load or a record Save. Insert
' and Update pass the caller's user name to Save; UserName resolves it once per controller
' instance. Update builds a fresh record rather than loading one, so the caller must supply the
' primary key.
Imports System.ComponentModel
Imports System.Web
Imports SubSonic

Namespace DAL
''' <summary>
''' Controller class for M_TempoTipoFalta
''' </summary>
<System.ComponentModel.DataObject()> _
Public Class TempoTipoFaltumController
    ' Preload our schema
    Dim thisSchemaLoad As New TempoTipoFaltum()
    ''' <summary>
    ''' Caches the resolved name; if the identity's name is empty, the cache stays empty and the
    ''' lookup repeats on every read.
    ''' </summary>
    Private strUserName As String = String.Empty
    Protected ReadOnly Property UserName() As String
        Get
            If strUserName.Length = 0 Then
                ' Uses the web request's user when there is one, and otherwise the thread
                ' principal, such as outside a request.
                If HttpContext.Current IsNot Nothing Then
                    strUserName = HttpContext.Current.User.Identity.Name
                Else
                    strUserName = System.Threading.Thread.CurrentPrincipal.Identity.Name
                End If
                Return strUserName
            Else
                Return strUserName
            End If
        End Get
    End Property


    <DataObjectMethod(DataObjectMethodType.Select, True)> _
    Public Function FetchAll() As TempoTipoFaltumCollection
        Dim coll As New TempoTipoFaltumCollection()
        ' The query has only the schema and no conditions, so every row of the table is read.
        Dim qry As New Query(TempoTipoFaltum.Schema)
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function
    <DataObjectMethod(DataObjectMethodType.Select, True)> _
    Public Function FetchByID(ByVal Pk_TempoTipoFalta As Object) As TempoTipoFaltumCollection
        ' Filters on the PK_TempoTipoFalta column and returns a collection, which is empty when no
        ' row matches, not a single record.
        Dim coll As TempoTipoFaltumCollection = New TempoTipoFaltumCollection().Where("PK_TempoTipoFalta", Pk_TempoTipoFalta).Load()
        Return coll
    End Function
    <DataObjectMethod(DataObjectMethodType.Select, True)> _
    Public Function FetchByQuery(ByVal qry As Query) As TempoTipoFaltumCollection
        Dim coll As New TempoTipoFaltumCollection()
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function
    <DataObjectMethod(DataObjectMethodType.Delete, True)> _
    Public Function Delete(ByVal Pk_TempoTipoFalta As Object) As Boolean
        ' True only when the call returns exactly 1, so a result of 0 for an unknown key gives
        ' False.
        Return (TempoTipoFaltum.Delete(Pk_TempoTipoFalta) = 1)
    End Function
    <DataObjectMethod(DataObjectMethodType.Delete, False)> _
    Public Function Destroy(ByVal Pk_TempoTipoFalta As Object) As Boolean
        Return (TempoTipoFaltum.Destroy(Pk_TempoTipoFalta) = 1)
    End Function

    <DataObjectMethod(DataObjectMethodType.Insert, True)> _
    Public Sub Insert(ByVal Fk_LinhaMatriculaFalta As Integer, ByVal Fk_TipoFalta As Integer, ByVal Tempo As Integer)
        Dim item As New TempoTipoFaltum()

        item.Fk_LinhaMatriculaFalta = Fk_LinhaMatriculaFalta
        item.Fk_TipoFalta = Fk_TipoFalta
        item.Tempo = Tempo

        ' No key is assigned, so Save treats the record as new.
        item.Save(UserName)
    End Sub

    <DataObjectMethod(DataObjectMethodType.Update, True)> _
    Public Sub Update(ByVal Pk_TempoTipoFalta As Integer, ByVal Fk_LinhaMatriculaFalta As Integer, ByVal Fk_TipoFalta As Integer, ByVal Tempo As Integer)
        Dim item As New TempoTipoFaltum()
        ' MarkOld and IsLoaded make the new instance count as an existing record, so Save updates
        ' the row whose key is set below instead of inserting one; every column is overwritten
        ' with the given values.
        item.MarkOld()
        item.IsLoaded = True
        item.Pk_TempoTipoFalta = Pk_TempoTipoFalta
        item.Fk_LinhaMatriculaFalta = Fk_LinhaMatriculaFalta
        item.Fk_TipoFalta = Fk_TipoFalta
        item.Tempo = Tempo
        item.Save(UserName)
    End Sub
End Class
End Namespace
