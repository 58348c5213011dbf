Option Strict Off
Option Explicit On

Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel
Imports System.Web

Namespace DAL
	''' <summary>
    ''' Controller class for D_OrgaoGestao
    ''' </summary>
	<DataObject> _
	Public Class OrgaoGestaoController
	
        
        #Region "Standard Collection Methods"
        
		''' <summary>
		''' Constructing an OrgaoGestao here registers the D_OrgaoGestao schema before any query
		''' runs.
		''' </summary>
		Private thisSchemaLoad As OrgaoGestao
		Private strUserName As String = String.empty
		''' <summary>
		''' The name is cached per controller after the first non-empty read. An empty name is
		''' looked up again each time.
		''' </summary>
		Protected ReadOnly Property UserName() As String
		Get
				If strUserName.Length = 0 Then 
					If System.Web.HttpContext.Current IsNot Nothing Then
						strUserName = System.Web.HttpContext.Current.User.Identity.Name
					Else
						strUserName = System.Threading.Thread.CurrentPrincipal.Identity.Name
					End If
					Return strUserName
				Else
					Return strUserName
				End if
		End Get
		End Property
		
        
        ''' <summary>
        ''' Creates a new OrgaoGestaoController instance
        ''' </summary>
        Public Sub New()
        	Me.thisSchemaLoad = New OrgaoGestao()
        End Sub
		
		''' <summary>
        ''' Returns an OrgaoGestao object using the default query - does not "parse" any parameters, if any are passed into the 
        ''' method, it just performs an "Select *"
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Select, true)> _
		Public Function FetchAll() As OrgaoGestaoCollection
			Dim coll As New OrgaoGestaoCollection()
			Dim qry As New Query(OrgaoGestao.Schema)
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll		
		End Function
		
		''' <summary>
        ''' Returns a OrgaoGestaoCollection object with an array of objects, dictated by the values passed via parameters
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Select, true)> _
		Public Function FetchByID(Pk_OrgaoGestao As Object) As OrgaoGestaoCollection 
			' This returns a collection, which is empty when no row has that key.
			Dim coll As OrgaoGestaoCollection = New OrgaoGestaoCollection().Where("PK_OrgaoGestao", Pk_OrgaoGestao).Load()
			return coll		
		End Function
		
		''' <summary>
        ''' Returns a OrgaoGestaoCollection object with an array of objects, using any criteria passed into the SubSonic Query object
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Select, true)> _
		Public Function FetchByQuery(qry As Query) As OrgaoGestaoCollection  
			Dim coll As New OrgaoGestaoCollection ()
			' The query runs unchanged, and the reader is closed after loading.
			coll.LoadAndCloseReader(qry.ExecuteReader())
			return coll
		End Function

		''' <summary>
        ''' Deletes an OrgaoGestao object to the database, dictated by the value passed into the parameters
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Delete, true)> _
		Public Function Delete(Pk_OrgaoGestao As Object) As Boolean
		    ' This is True only when exactly one row was affected.
		    Return OrgaoGestao.Delete(Pk_OrgaoGestao) = 1
		End Function
		
        ''' <summary>
        ''' HARD deletes an OrgaoGestao object from the database, based on the value passed into the parameters
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Delete, false)> _
		Public Function Destroy(Pk_OrgaoGestao As Object) As Boolean
		    ' This removes the row outright, and is True only for exactly one row.
		    Return OrgaoGestao.Destroy(Pk_OrgaoGestao) = 1
		End Function
		
		#End Region
		
		'-----------------------------------
		'-----------INSERT------------------
		'-----------------------------------

		
        ''' <summary>
        ''' Inserts a record, can be used with the object created from the query
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Insert, true)> _
		Public Overloads Sub Insert(Descricao As String,CodigoDAPP As Integer)
			Dim item As New OrgaoGestao()
			item.Descricao = Descricao
			item.CodigoDAPP = CodigoDAPP
			
			item.Save(UserName)
		End Sub
		
		'-----------------------------------
		'-----------UPDATE------------------
		'-----------------------------------
		
		<DataObjectMethod(DataObjectMethodType.Update, true)> _
		Public Overloads Sub Update(Pk_OrgaoGestao As Integer,Descricao As String,CodigoDAPP As Integer)
			Dim item As New OrgaoGestao()
            ' MarkOld and IsLoaded make Save update the row keyed by Pk_OrgaoGestao. Nothing is
            ' read first, so all columns are overwritten.
            item.MarkOld()
            item.IsLoaded = True
			item.Pk_OrgaoGestao = Pk_OrgaoGestao
			item.Descricao = Descricao
			item.CodigoDAPP = CodigoDAPP
				
			item.Save(UserName)
		End Sub
		
    End Class
End Namespace
