' Provides a data-object controller for an enrolment's behaviour records, so ASP.NET data-bound
' controls such as ObjectDataSource can select, insert, update and delete rows through SubSonic.
' The read methods either build a Query or accept one, then load its reader into a typed
' collection. Insert and Update copy every argument onto a fresh MatriculaComportamentoAluno and
' call Save with the current user name. That name is resolved lazily and cached in an instance
' field, so one controller instance reports the same user for all its saves once a non-empty name
' has been found.
Option Strict Off
Option Explicit On
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel

Namespace DAL
	''' <summary>
	''' Controller class for Matriculas_ComportamentoAluno
	''' </summary>
	<System.ComponentModel.DataObject()> _
	Public Class MatriculaComportamentoAlunoController
		' Preload our schema..
		Private thisSchemaLoad As New MatriculaComportamentoAluno()
		''' <summary>
		''' Empty means the name has not been resolved yet; once a non-empty name is stored, it is
		''' reused for the life of this instance.
		''' </summary>
		Private strUserName As String = String.Empty
		    
		''' <summary>
		''' Prefers the web request's user and falls back to the thread principal when no HTTP
		''' context exists, as outside a web request.
		''' </summary>
		Protected ReadOnly Property UserName() As String
			Get
				' If the resolved identity name is itself empty, the cache stays empty and the
				' lookup is repeated on the next access.
				If strUserName.Length = 0 Then 
					If System.Web.HttpContext.Current IsNot Nothing Then
						strUserName = System.Web.HttpContext.Current.User.Identity.Name
					Else
						strUserName = Threading.Thread.CurrentPrincipal.Identity.Name
					End If
					Return strUserName
				Else
					Return strUserName
				End If
			End Get
		End Property
	
		#Region "CRUD METHODS"
		
		''' <summary>
		''' Returns a MatriculaComportamentoAlunoCollection object populated via a collection of MatriculaComportamentoAluno objects requested
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.[Select], True)> _
		Public Function FetchAll() As MatriculaComportamentoAlunoCollection
			Dim coll As New MatriculaComportamentoAlunoCollection()
			' A Query built from the schema with no constraints selects every row of the table.
			Dim qry As New Query(MatriculaComportamentoAluno.Schema)
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll
		End Function
	
		''' <summary>
		''' Returns a MatriculaComportamentoAlunoCollection object populated via a collection of MatriculaComportamentoAluno objects requested
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.[Select], True)> _
		Public Function FetchByID(ByVal Pk_MatriculaComportamentoAluno As Object) As MatriculaComportamentoAlunoCollection
			' The column name string must match the database column; a key with no matching row
			' yields an empty collection, not an error.
			Dim coll As MatriculaComportamentoAlunoCollection = New MatriculaComportamentoAlunoCollection().Where("PK_MatriculaComportamentoAluno", Pk_MatriculaComportamentoAluno).Load()
			Return coll
		End Function
		
		''' <summary>
		''' Returns a MatriculaComportamentoAlunoCollection object populated via a collection of MatriculaComportamentoAluno objects requested from a Query
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.[Select], True)> _
		Public Function FetchByQuery(ByVal qry As Query) As MatriculaComportamentoAlunoCollection
			Dim coll As New MatriculaComportamentoAlunoCollection()
			' The caller owns the Query's constraints; LoadAndCloseReader fills the collection and
			' closes the reader once loading ends.
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll
		End Function
		
		''' <summary>
		''' Deletes a MatriculaComportamentoAluno object by Pk_MatriculaComportamentoAluno
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.Delete, True)> _
		Public Function Delete(ByVal Pk_MatriculaComportamentoAluno As Object) As Boolean
			' True only when exactly one row is reported as affected; a key with no row gives 0
			' and so False.
			Return (ActiveRecord(Of MatriculaComportamentoAluno).Delete(Pk_MatriculaComportamentoAluno) = 1)
		End Function
		
		''' <summary>
		''' Destroys MatriculaComportamentoAluno object by a Pk_MatriculaComportamentoAluno. This method is used in ObjectDataSources.
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.Delete, False)> _
		Public Function Destroy(ByVal Pk_MatriculaComportamentoAluno As Object) As Boolean
			' Same single-row check as Delete, but through Destroy, which the attribute marks as
			' the non-default delete for data sources.
			Return (ActiveRecord(Of MatriculaComportamentoAluno).Destroy(Pk_MatriculaComportamentoAluno) = 1)
		End Function
		
		''' <summary>
		''' Inserts a record, can be used with the Object Data Source
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.Insert, True)> _
		Public Sub Insert(ByVal Fk_Matricula As Integer,ByVal Comportamento As String,ByVal Grau As Integer,ByVal Data As DateTime,ByVal Fk_Professor As Integer,ByVal Fk_Disciplina As Integer,ByVal Fk_Turma As Integer,ByVal Fk_Professor_Deleted As Integer,ByVal DisponivelParaConsulta As Boolean,ByVal EmailsEnviados As String,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String)
			' A new object is unsaved, so Save inserts it; no primary key is assigned here.
			Dim item As New MatriculaComportamentoAluno()
			item.Fk_Matricula = Fk_Matricula
			item.Comportamento = Comportamento
			item.Grau = Grau
			item.Data = Data
			item.Fk_Professor = Fk_Professor
			item.Fk_Disciplina = Fk_Disciplina
			item.Fk_Turma = Fk_Turma
			item.Fk_Professor_Deleted = Fk_Professor_Deleted
			item.DisponivelParaConsulta = DisponivelParaConsulta
			item.EmailsEnviados = EmailsEnviados
			item.CreatedOn = CreatedOn
			item.CreatedBy = CreatedBy
			item.ModifiedOn = ModifiedOn
			item.ModifiedBy = ModifiedBy
			' Save receives the resolved user name alongside the CreatedBy and ModifiedBy values
			' copied above.
			item.Save(UserName)
		End Sub
		
		''' <summary>
		''' Updates a record, can be used with the Object Data Source
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.Update, True)> _
		Public Sub Update(ByVal Pk_MatriculaComportamentoAluno As Integer,ByVal Fk_Matricula As Integer,ByVal Comportamento As String,ByVal Grau As Integer,ByVal Data As DateTime,ByVal Fk_Professor As Integer,ByVal Fk_Disciplina As Integer,ByVal Fk_Turma As Integer,ByVal Fk_Professor_Deleted As Integer,ByVal DisponivelParaConsulta As Boolean,ByVal EmailsEnviados As String,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String)
			Dim item As New MatriculaComportamentoAluno()
			' MarkOld flags the object as an existing row, so Save issues an update keyed on
			' Pk_MatriculaComportamentoAluno; without it Save would insert a new row.
			item.MarkOld()
			' Nothing is read from the database first, so every column takes the value passed in;
			' a caller must supply each current value or it is overwritten by whatever argument is
			' given.
			item.IsLoaded = True
			item.Pk_MatriculaComportamentoAluno = Pk_MatriculaComportamentoAluno
			item.Fk_Matricula = Fk_Matricula
			item.Comportamento = Comportamento
			item.Grau = Grau
			item.Data = Data
			item.Fk_Professor = Fk_Professor
			item.Fk_Disciplina = Fk_Disciplina
			item.Fk_Turma = Fk_Turma
			item.Fk_Professor_Deleted = Fk_Professor_Deleted
			item.DisponivelParaConsulta = DisponivelParaConsulta
			item.EmailsEnviados = EmailsEnviados
			item.CreatedOn = CreatedOn
			item.CreatedBy = CreatedBy
			item.ModifiedOn = ModifiedOn
			item.ModifiedBy = ModifiedBy
			item.Save(UserName)
		End Sub
			
	#End Region
End Class
End Namespace
