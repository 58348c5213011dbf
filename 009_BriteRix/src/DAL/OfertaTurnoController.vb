Option Strict Off
Option Explicit On

Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel
Imports System.Web

Namespace DAL
	''' <summary>
    ''' Controller class for M_OfertaTurno
    ''' </summary>
	<DataObject> _
	Public Class OfertaTurnoController
	
        
        #Region "Standard Collection Methods"
        
		''' <summary>
		''' Creating an OfertaTurno in the constructor registers the table schema before any query
		''' runs.
		''' </summary>
		Private thisSchemaLoad As OfertaTurno
		Private strUserName As String = String.empty
		''' <summary>
		''' The name is read once per controller and then reused. An empty name is looked up again
		''' on each access.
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
        ''' Creates a new OfertaTurnoController instance
        ''' </summary>
        Public Sub New()
        	Me.thisSchemaLoad = New OfertaTurno()
        End Sub
		
		''' <summary>
        ''' Returns an OfertaTurno object using the default query - does not "parse" any parameters, if any are passed into the 
        ''' method, it just performs an "Select *"
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Select, true)> _
		Public Function FetchAll() As OfertaTurnoCollection
			Dim coll As New OfertaTurnoCollection()
			Dim qry As New Query(OfertaTurno.Schema)
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll		
		End Function
		
		''' <summary>
        ''' Returns a OfertaTurnoCollection object with an array of objects, dictated by the values passed via parameters
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Select, true)> _
		Public Function FetchByID(Pk_OfertaTurno As Object) As OfertaTurnoCollection 
			' This returns a collection, which is empty when no row has that key.
			Dim coll As OfertaTurnoCollection = New OfertaTurnoCollection().Where("PK_OfertaTurno", Pk_OfertaTurno).Load()
			return coll		
		End Function
		
		''' <summary>
        ''' Returns a OfertaTurnoCollection object with an array of objects, using any criteria passed into the SubSonic Query object
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Select, true)> _
		Public Function FetchByQuery(qry As Query) As OfertaTurnoCollection  
			Dim coll As New OfertaTurnoCollection ()
			' The query is run as given, and the reader is closed once the rows are loaded.
			coll.LoadAndCloseReader(qry.ExecuteReader())
			return coll
		End Function

		''' <summary>
        ''' Deletes an OfertaTurno object to the database, dictated by the value passed into the parameters
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Delete, true)> _
		Public Function Delete(Pk_OfertaTurno As Object) As Boolean
		    ' This is True only when exactly one row was affected.
		    Return OfertaTurno.Delete(Pk_OfertaTurno) = 1
		End Function
		
        ''' <summary>
        ''' HARD deletes an OfertaTurno object from the database, based on the value passed into the parameters
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Delete, false)> _
		Public Function Destroy(Pk_OfertaTurno As Object) As Boolean
		    ' This removes the row outright, and is True only when exactly one row was removed.
		    Return OfertaTurno.Destroy(Pk_OfertaTurno) = 1
		End Function
		
		#End Region
		
		'-----------------------------------
		'-----------INSERT------------------
		'-----------------------------------

		
        ''' <summary>
        ''' Inserts a record, can be used with the object created from the query
        ''' </summary>
		<DataObjectMethod(DataObjectMethodType.Insert, true)> _
		Public Overloads Sub Insert(Fk_OfertaCurricular As Integer,Numero As Integer)
			Dim item As New OfertaTurno()
			item.Fk_OfertaCurricular = Fk_OfertaCurricular
			item.Numero = Numero
			
			item.Save(UserName)
		End Sub
		
		'-----------------------------------
		'-----------UPDATE------------------
		'-----------------------------------
		
		<DataObjectMethod(DataObjectMethodType.Update, true)> _
		Public Overloads Sub Update(Pk_OfertaTurno As Integer,Fk_OfertaCurricular As Integer,Numero As Integer)
			Dim item As New OfertaTurno()
            ' MarkOld and IsLoaded make Save issue an update keyed on Pk_OfertaTurno without
            ' reading the row first, so every column is overwritten.
            item.MarkOld()
            item.IsLoaded = True
			item.Pk_OfertaTurno = Pk_OfertaTurno
			item.Fk_OfertaCurricular = Fk_OfertaCurricular
			item.Numero = Numero
				
			item.Save(UserName)
		End Sub
		
    End Class
End Namespace
