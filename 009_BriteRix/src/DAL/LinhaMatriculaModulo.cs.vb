Option Strict On
Option Explicit On


imports System
Imports System.Data
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel

Namespace DAL
''' <summary>
''' Controller class for M_LinhaMatriculaModulo
''' </summary>
<System.ComponentModel.DataObject()> _
Public Class LinhaMatriculaModuloController
		' Preload our schema..
		Dim thisSchemaLoad as LinhaMatriculaModulo = new LinhaMatriculaModulo()
		''' <summary>
		''' Caches the acting user's name for the lifetime of this controller instance; an empty
		''' name is looked up again on each read, because only a non-empty value ends the lookup.
		''' </summary>
		Private strUserName As String = String.Empty
		Protected ReadOnly Property UserName() As String
			Get
				If strUserName.Length = 0 Then 
					' Outside a web request, such as in a background thread or a test, there is no
					' HttpContext, so the thread's principal supplies the name.
					If System.Web.HttpContext.Current Is Nothing Then
						strUserName = System.Threading.Thread.CurrentPrincipal.Identity.Name
					Else 
						strUserName = System.Web.HttpContext.Current.User.Identity.Name
					End If
				End If
				Return strUserName
			End Get
		End Property
	
		
		''' <summary>
		''' Returns a M_LinhaMatriculaModulo Collection from the database
		''' </summary>
		''' <returns></returns>
		<DataObjectMethodAttribute(DataObjectMethodType.Select, True)> _
		Public Function  FetchAll() As LinhaMatriculaModuloCollection
		
			' Loads every row of the table with no filter or paging; the reader is closed once the
			' collection is filled.
			Dim coll As LinhaMatriculaModuloCollection = new LinhaMatriculaModuloCollection()
			Dim qry As Query = new Query(LinhaMatriculaModulo.Schema)
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll

		End Function
		
		''' <summary>
		''' Returns a M_LinhaMatriculaModulo Collection from the database by its primary key
		''' </summary>
		''' <param name="Pk_LinhaMatriculaModulo">Primary key value</param>
		''' <returns>A Populated LinhaMatriculaModuloCollection collection</returns>
		<DataObjectMethodAttribute(DataObjectMethodType.Select, True)> _
		Public Function  FetchByID(ByVal Pk_LinhaMatriculaModulo As Object) As LinhaMatriculaModuloCollection
		
			' Returns a collection rather than one record; it is empty when no row has that key.
			Dim coll As LinhaMatriculaModuloCollection = new LinhaMatriculaModuloCollection().Where("PK_LinhaMatriculaModulo", Pk_LinhaMatriculaModulo).Load()
			Return coll

		End Function
		
		''' <summary>
		''' Returns a M_LinhaMatriculaModulo Collection from the database by a SubSonic.Query object
		''' </summary>
        ''' <param name="qry">A Query object to run</param>
		''' <returns>A Populated LinhaMatriculaModuloCollection collection</returns>
		<DataObjectMethodAttribute(DataObjectMethodType.Select, True)> _
		Public Function  FetchByQuery(ByVal qry as Query) As LinhaMatriculaModuloCollection
		
			Dim coll As LinhaMatriculaModuloCollection = new LinhaMatriculaModuloCollection()
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll

		End Function
		
		
		''' <summary>
		''' Deletes a record from the M_LinhaMatriculaModulo table by its primary key.
		''' </summary>
		''' <param name="Pk_LinhaMatriculaModulo">Primary key value</param>
		''' <returns>True if operation was successful</returns>
		<DataObjectMethodAttribute(DataObjectMethodType.Delete, True)> _
		Public Function Delete(ByVal Pk_LinhaMatriculaModulo As Object) As Boolean
		
			' True only when exactly one row was affected, so a key with no row gives False.
			return (LinhaMatriculaModulo.Delete(Pk_LinhaMatriculaModulo) = 1)
			
		End Function

		''' <summary>
		''' Registered as the non-default delete method, so data-bound pages call Delete unless told
		''' otherwise.
		''' </summary>
		<DataObjectMethodAttribute(DataObjectMethodType.Delete, False)> _
		Public Function Destroy(ByVal Pk_LinhaMatriculaModulo As Object) As Boolean
		
			return (LinhaMatriculaModulo.Destroy(Pk_LinhaMatriculaModulo) = 1)
			
		End Function
		
		''' <summary>
		''' Inserts a record, can be used with the Object Data Source
		''' </summary>
		<DataObjectMethodAttribute(DataObjectMethodType.Insert, True)> _
		Public Sub Insert(ByVal Fk_LinhaMatricula As Integer,ByVal Fk_DistribuicaoModulo As Integer,ByVal Nota As Double,ByVal DataNota As DateTime,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String,ByVal ProvaRecuperacao As Boolean,ByVal NotaPorEquivalencia As Boolean,ByVal Fk_SituacaoModulo As Integer,ByVal DataSituacaoModulo As DateTime)
			Dim item As New LinhaMatriculaModulo()
			
			item.Fk_LinhaMatricula = Fk_LinhaMatricula
				
			item.Fk_DistribuicaoModulo = Fk_DistribuicaoModulo
				
			item.Nota = Nota
				
			item.DataNota = DataNota
				
			item.CreatedOn = CreatedOn
				
			item.CreatedBy = CreatedBy
				
			item.ModifiedOn = ModifiedOn
				
			item.ModifiedBy = ModifiedBy
				
			item.ProvaRecuperacao = ProvaRecuperacao
				
			item.NotaPorEquivalencia = NotaPorEquivalencia
				
			item.Fk_SituacaoModulo = Fk_SituacaoModulo
				
			item.DataSituacaoModulo = DataSituacaoModulo
				
		
			' The current user's name is passed to Save as the acting user.
			item.Save(UserName)
		End Sub
		
		''' <summary>
		''' Updates a record, can be used with the Object Data Source
		''' </summary>
		<DataObjectMethodAttribute(DataObjectMethodType.Update, True)> _
		Public Sub Update(ByVal Pk_LinhaMatriculaModulo As Integer,ByVal Fk_LinhaMatricula As Integer,ByVal Fk_DistribuicaoModulo As Integer,ByVal Nota As Double,ByVal DataNota As DateTime,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String,ByVal ProvaRecuperacao As Boolean,ByVal NotaPorEquivalencia As Boolean,ByVal Fk_SituacaoModulo As Integer,ByVal DataSituacaoModulo As DateTime)
			Dim item As New LinhaMatriculaModulo()
			
	     	' Marking the record old and loaded makes Save update the row with the given key
	     	' instead of inserting, without reading it first. Every column, including CreatedOn
	     	' and CreatedBy, is overwritten with the passed values.
	     	item.MarkOld()
			item.IsLoaded = True
				
			item.Pk_LinhaMatriculaModulo = Pk_LinhaMatriculaModulo
				
			item.Fk_LinhaMatricula = Fk_LinhaMatricula
				
			item.Fk_DistribuicaoModulo = Fk_DistribuicaoModulo
				
			item.Nota = Nota
				
			item.DataNota = DataNota
				
			item.CreatedOn = CreatedOn
				
			item.CreatedBy = CreatedBy
				
			item.ModifiedOn = ModifiedOn
				
			item.ModifiedBy = ModifiedBy
				
			item.ProvaRecuperacao = ProvaRecuperacao
				
			item.NotaPorEquivalencia = NotaPorEquivalencia
				
			item.Fk_SituacaoModulo = Fk_SituacaoModulo
				
			item.DataSituacaoModulo = DataSituacaoModulo
				
				
			item.Save(UserName)
		End Sub
		
End Class
End Namespace
