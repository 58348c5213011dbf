' Exposes Versao rows to data-bound controls as a data object. The Select methods return
' VersaoCollection instances loaded by query, and Delete and Destroy forward to Versao's shared
' methods of the same name. Insert and Update copy their parameters into a new Versao and save it
' under a cached user name. Each controller first constructs a Versao so the schema is built
' before any method runs.
Option Strict Off
Option Explicit On

Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel

Namespace DAL
    ''' <summary>
    ''' Controller class for Versao
    ''' </summary>
    <System.ComponentModel.DataObject()> _
    Public Class VersaoController

        ' Preload our schema..
        Dim thisSchemaLoad As Versao = New Versao()
        ''' <summary>
        ''' Cached user name; an empty string means it has not been resolved yet.
        ''' </summary>
        Private strUserName As String = String.Empty

        Protected ReadOnly Property UserName() As String
            Get
                ' The name is resolved on first use and then kept for the controller's lifetime.
                ' If the identity name is itself empty, it is looked up again on every call.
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

        <DataObjectMethod(DataObjectMethodType.Select, True)> _
        Public Function FetchAll() As VersaoCollection
            Dim coll As New VersaoCollection()
            Dim qry As New Query(Versao.Schema)
            coll.LoadAndCloseReader(qry.ExecuteReader())
            Return coll
        End Function

        <DataObjectMethod(DataObjectMethodType.Select, True)> _
        Public Function FetchByID(Byval Pk_Versao As Object) As VersaoCollection
            ' Filters on the PK_Versao column, so the collection is empty when no row has that
            ' key.
            Dim coll As VersaoCollection = New VersaoCollection().Where("PK_Versao", Pk_Versao).Load()
            Return coll
        End Function

        <DataObjectMethod(DataObjectMethodType.Select, True)> _
        Public Function FetchByQuery(ByVal qry As Query) As VersaoCollection
            Dim coll As New VersaoCollection()
            coll.LoadAndCloseReader(qry.ExecuteReader())
            Return coll
        End Function

        <DataObjectMethod(DataObjectMethodType.Delete, True)> _
        Public Function Delete(Byval Pk_Versao As Object) As Boolean
            ' Returns True only when the shared call returns exactly 1; a key that matches nothing
            ' returns 0 and gives False.
            Return (Versao.Delete(Pk_Versao) = 1)
        End Function


        <DataObjectMethod(DataObjectMethodType.Delete, False)> _
        Public Function Destroy(Byval Pk_Versao As Object) As Boolean
            Return (Versao.Destroy(Pk_Versao) = 1)
        End Function

        <DataObjectMethod(DataObjectMethodType.Insert, True)> _
        Public Sub Insert(ByVal Fk_Escola As Integer,ByVal VersaoX As String,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String)
            Dim item As Versao = New Versao()
            item.Fk_Escola = Fk_Escola
            
            item.VersaoX = VersaoX
            
            item.CreatedOn = CreatedOn
            
            item.CreatedBy = CreatedBy
            
            item.ModifiedOn = ModifiedOn
            
            item.ModifiedBy = ModifiedBy
            
	        item.Save(UserName)
        End Sub


        <DataObjectMethod(DataObjectMethodType.Update, True)> _
        Public Sub Update(ByVal Pk_Versao As Integer,ByVal Fk_Escola As Integer,ByVal VersaoX As String,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String)
            Dim item As Versao = New Versao()
            ' MarkOld together with IsLoaded makes Save update the row keyed by Pk_Versao instead
            ' of inserting. No row is read first, so every column is overwritten by the
            ' parameters.
            item.MarkOld()
            item.IsLoaded = True
		
			item.Pk_Versao = Pk_Versao
				
			item.Fk_Escola = Fk_Escola
				
			item.VersaoX = VersaoX
				
			item.CreatedOn = CreatedOn
				
			item.CreatedBy = CreatedBy
				
			item.ModifiedOn = ModifiedOn
				
			item.ModifiedBy = ModifiedBy
				
	        item.Save(UserName)
        End Sub


    End Class
End Namespace
