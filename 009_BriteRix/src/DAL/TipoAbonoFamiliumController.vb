' Gives data-bound components read, insert, update and delete access to TipoAbonoFamilium rows
' through SubSonic queries, collections and record saves. Writes record the current user name from
' UserName, which is looked up from the request or thread identity and kept for the controller's
' lifetime. Update changes a row without reading it first, so the caller supplies the key and all
' field values.
Imports System.ComponentModel
Imports System.Web
Imports SubSonic

Namespace DAL
''' <summary>
''' Controller class for D_TipoAbonoFamilia
''' </summary>
<System.ComponentModel.DataObject()> _
Public Class TipoAbonoFamiliumController
    ' Preload our schema
    Dim thisSchemaLoad As New TipoAbonoFamilium()
    ''' <summary>
    ''' Stays empty until the first successful lookup; an empty identity name means the lookup is
    ''' redone on every access.
    ''' </summary>
    Private strUserName As String = String.Empty
    Protected ReadOnly Property UserName() As String
        Get
            If strUserName.Length = 0 Then
                ' Outside a web request HttpContext.Current is Nothing, so the thread's principal
                ' supplies the name instead.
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
    Public Function FetchAll() As TipoAbonoFamiliumCollection
        Dim coll As New TipoAbonoFamiliumCollection()
        Dim qry As New Query(TipoAbonoFamilium.Schema)
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function
    <DataObjectMethod(DataObjectMethodType.Select, True)> _
    Public Function FetchByID(ByVal Pk_TipoAbonoFamilia As Object) As TipoAbonoFamiliumCollection
        ' Matches on the PK_TipoAbonoFamilia column; callers get a collection that is empty when
        ' the key is not found.
        Dim coll As TipoAbonoFamiliumCollection = New TipoAbonoFamiliumCollection().Where("PK_TipoAbonoFamilia", Pk_TipoAbonoFamilia).Load()
        Return coll
    End Function
    <DataObjectMethod(DataObjectMethodType.Select, True)> _
    Public Function FetchByQuery(ByVal qry As Query) As TipoAbonoFamiliumCollection
        Dim coll As New TipoAbonoFamiliumCollection()
        ' Runs whatever query the caller built, so its filters and ordering decide the rows
        ' loaded.
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function
    <DataObjectMethod(DataObjectMethodType.Delete, True)> _
    Public Function Delete(ByVal Pk_TipoAbonoFamilia As Object) As Boolean
        ' Converts the returned count to a Boolean: 1 gives True, while 0 or any other number
        ' gives False.
        Return (TipoAbonoFamilium.Delete(Pk_TipoAbonoFamilia) = 1)
    End Function
    <DataObjectMethod(DataObjectMethodType.Delete, False)> _
    Public Function Destroy(ByVal Pk_TipoAbonoFamilia As Object) As Boolean
        Return (TipoAbonoFamilium.Destroy(Pk_TipoAbonoFamilia) = 1)
    End Function

    <DataObjectMethod(DataObjectMethodType.Insert, True)> _
    Public Sub Insert(ByVal Tipo As Integer, ByVal Descricao As String)
        Dim item As New TipoAbonoFamilium()

        item.Tipo = Tipo
        item.Descricao = Descricao

        ' With no key set, Save inserts a new row.
        item.Save(UserName)
    End Sub

    <DataObjectMethod(DataObjectMethodType.Update, True)> _
    Public Sub Update(ByVal Pk_TipoAbonoFamilia As Integer, ByVal Tipo As Integer, ByVal Descricao As String)
        Dim item As New TipoAbonoFamilium()
        ' Marking the blank instance as old and loaded makes Save update the row with the key set
        ' next instead of inserting; Tipo and Descricao both replace the stored values.
        item.MarkOld()
        item.IsLoaded = True
        item.Pk_TipoAbonoFamilia = Pk_TipoAbonoFamilia
        item.Tipo = Tipo
        item.Descricao = Descricao
        item.Save(UserName)
    End Sub
End Class
End Namespace
