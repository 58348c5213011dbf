' Exposes the MonitorEmpresa table to ASP.NET data-bound controls as a data object, with select,
' delete, insert and update methods marked by DataObjectMethod. The fetch methods return
' MonitorEmpresaCollection lists. The write methods build a MonitorEmpresa record and save it
' under a user name that each controller instance resolves once and then reuses.
Option Explicit On

Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel

Namespace DAL
	
	#Region "MonitorEmpresa Class"
	#End Region
	
	#Region "MonitorEmpresa Controller"
	''' <summary>
	''' Controller class for MonitorEmpresa
	''' </summary>
	<System.ComponentModel.DataObject()> _
	Public Class MonitorEmpresaController
	
		' The internal DAL object used to load the schema
		Dim thisSchemaLoad As New MonitorEmpresa()
		''' <summary>
		''' Caches the UserName value; an empty string means the name has not been resolved yet.
		''' </summary>
		Private strUserName As String = String.Empty
	
#Region "Helpers"
		Protected ReadOnly Property UserName() As String
			Get
				' Reads the name from the web request identity, or from the thread principal
				' outside a request. If the resolved name is empty, the lookup runs again on the
				' next call; otherwise the first name is kept for the life of this controller.
				If strUserName.Length = 0 Then
					If System.Web.HttpContext.Current IsNot Nothing Then
						strUserName = System.Web.HttpContext.Current.User.Identity.Name
					Else
						strUserName = Threading.Thread.CurrentPrincipal.Identity.Name
					End If
					Return strUserName
				End If
				
				Return strUserName
			End Get
		End Property
#End Region
		
#Region "Fetch from Database"
		
		<DataObjectMethod(DataObjectMethodType.Select, True)> _
		Public Function FetchAll() As MonitorEmpresaCollection
			Dim coll As New MonitorEmpresaCollection()
			Dim qry As New Query(MonitorEmpresa.Schema)
			' The query has no conditions, so every row of the table is loaded. LoadAndCloseReader
			' closes the reader once the rows are read.
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll
		End Function
		
		<DataObjectMethod(DataObjectMethodType.Select, True)> _
		Public Function FetchByID(ByVal Pk_MonitorEmpresa As Object) As MonitorEmpresaCollection
			' Matches on the primary key column, so the collection holds either one record or
			' none.
			Dim coll As MonitorEmpresaCollection = New MonitorEmpresaCollection().Where("PK_MonitorEmpresa", Pk_MonitorEmpresa).Load()
			Return coll
		End Function
		
		<DataObjectMethod(DataObjectMethodType.Select, True)> _
		Public Function FetchByQuery(ByVal qry As Query) As MonitorEmpresaCollection
			Dim coll As New MonitorEmpresaCollection()
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll
		End Function
		
#End Region

#Region "Change Settings"
		
		<DataObjectMethod(DataObjectMethodType.Delete, True)> _
		Public Function Delete(ByVal Pk_MonitorEmpresa As Object) As Boolean
			' Returns True only when exactly one row is reported deleted.
			Return MonitorEmpresa.Delete(Pk_MonitorEmpresa) = 1
		End Function
		
		<DataObjectMethod(DataObjectMethodType.Delete, False)> _
		Public Function Destroy(ByVal Pk_MonitorEmpresa As Object) As Boolean
			' Uses the same result rule as Delete. The False flag on DataObjectMethod marks
			' Destroy as not the default delete method.
			Return MonitorEmpresa.Destroy(Pk_MonitorEmpresa) = 1
		End Function
		
		<DataObjectMethod(DataObjectMethodType.Insert, True)> _
		Public Sub Insert(ByVal Fk_Empresa As Integer, _
								ByVal Nome As String, _
								ByVal NomeReduzido As String, _
								ByVal Cargo As String, _
								ByVal Telefone As String, _
								ByVal EMail As String, _
								ByVal CreatedOn As DateTime, _
								ByVal CreatedBy As String, _
								ByVal ModifiedOn As DateTime, _
								ByVal ModifiedBy As String)
			Dim item As New MonitorEmpresa()
			
				item.Fk_Empresa = Fk_Empresa
				
				item.Nome = Nome
				
				item.NomeReduzido = NomeReduzido
				
				item.Cargo = Cargo
				
				item.Telefone = Telefone
				
				item.EMail = EMail
				
				item.CreatedOn = CreatedOn
				
				item.CreatedBy = CreatedBy
				
				item.ModifiedOn = ModifiedOn
				
				item.ModifiedBy = ModifiedBy
				
			item.Save(UserName)
		End Sub
		
		<DataObjectMethod(DataObjectMethodType.Update, True)> _
		Public Sub Update(ByVal Pk_MonitorEmpresa As Integer, _
								ByVal Fk_Empresa As Integer, _
								ByVal Nome As String, _
								ByVal NomeReduzido As String, _
								ByVal Cargo As String, _
								ByVal Telefone As String, _
								ByVal EMail As String, _
								ByVal CreatedOn As DateTime, _
								ByVal CreatedBy As String, _
								ByVal ModifiedOn As DateTime, _
								ByVal ModifiedBy As String)
			Dim item As New MonitorEmpresa()
			' A new record would be inserted on Save. MarkOld and IsLoaded turn Save into an
			' update of the row with the given key, which overwrites every column with the
			' arguments.
			item.MarkOld()
			item.IsLoaded = True
						
			item.Pk_MonitorEmpresa = Pk_MonitorEmpresa
				
			item.Fk_Empresa = Fk_Empresa
				
			item.Nome = Nome
				
			item.NomeReduzido = NomeReduzido
				
			item.Cargo = Cargo
				
			item.Telefone = Telefone
				
			item.EMail = EMail
				
			item.CreatedOn = CreatedOn
				
			item.CreatedBy = CreatedBy
				
			item.ModifiedOn = ModifiedOn
				
			item.ModifiedBy = ModifiedBy
				
			item.Save(UserName)
		End Sub
		
#End Region
		
	End Class
	#End Region
	
End Namespace
