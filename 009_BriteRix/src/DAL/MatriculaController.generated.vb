' Provides a data-object controller for enrolment rows, so ASP.NET data-bound controls such as
' ObjectDataSource can list, fetch, insert, update and delete them through SubSonic. Reads go
' through a SubSonic Query whose reader is loaded into a MatriculaCollection. Writes build a
' Matricula in memory from the arguments and call Save with the user name taken from the web
' request or the thread principal. Insert and Update take the same columns in the same order, and
' Update adds the key first. A change to the table's columns therefore has to be mirrored in both
' parameter lists and both assignment blocks. Option Strict Off lets the Object key arguments and
' implicit conversions pass without explicit casts.
Option Strict Off
Option Explicit On
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel

Namespace DAL
	''' <summary>
	''' Controller class for Matriculas
	''' </summary>
	<System.ComponentModel.DataObject()> _
	Public Class MatriculaController
		' Preload our schema..
		Private thisSchemaLoad As New Matricula()
		''' <summary>
		''' Empty marks an unresolved name; after the first non-empty lookup, this instance keeps
		''' returning the same user.
		''' </summary>
		Private strUserName As String = String.Empty
		    
		''' <summary>
		''' The HTTP user wins whenever a request context exists; otherwise the thread principal
		''' supplies the name, for example in a background job.
		''' </summary>
		Protected ReadOnly Property UserName() As String
			Get
				' An empty identity name leaves the cache empty, so the next access looks the name
				' up again rather than caching a blank.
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
		''' Returns a MatriculaCollection object populated via a collection of Matricula objects requested
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.[Select], True)> _
		Public Function FetchAll() As MatriculaCollection
			Dim coll As New MatriculaCollection()
			' No constraints are added, so this returns every enrolment in the table, which can be
			' large.
			Dim qry As New Query(Matricula.Schema)
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll
		End Function
	
		''' <summary>
		''' Returns a MatriculaCollection object populated via a collection of Matricula objects requested
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.[Select], True)> _
		Public Function FetchByID(ByVal Pk_Matricula As Object) As MatriculaCollection
			' Where compares the PK_Matricula column to the given key; an unknown key returns an
			' empty collection, and a key of the wrong type is only checked when the query runs.
			Dim coll As MatriculaCollection = New MatriculaCollection().Where("PK_Matricula", Pk_Matricula).Load()
			Return coll
		End Function
		
		''' <summary>
		''' Returns a MatriculaCollection object populated via a collection of Matricula objects requested from a Query
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.[Select], True)> _
		Public Function FetchByQuery(ByVal qry As Query) As MatriculaCollection
			Dim coll As New MatriculaCollection()
			' The supplied Query decides table and filters; the reader is closed after the rows
			' are copied, so the caller must not reuse it.
			coll.LoadAndCloseReader(qry.ExecuteReader())
			Return coll
		End Function
		
		''' <summary>
		''' Deletes a Matricula object by Pk_Matricula
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.Delete, True)> _
		Public Function Delete(ByVal Pk_Matricula As Object) As Boolean
			' Returns True only for exactly one affected row, so a missing key yields False
			' instead of an exception.
			Return (ActiveRecord(Of Matricula).Delete(Pk_Matricula) = 1)
		End Function
		
		''' <summary>
		''' Destroys Matricula object by a Pk_Matricula. This method is used in ObjectDataSources.
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.Delete, False)> _
		Public Function Destroy(ByVal Pk_Matricula As Object) As Boolean
			' Uses Destroy instead of Delete, with the same rule that only one affected row counts
			' as success; this is the secondary delete method offered to data sources.
			Return (ActiveRecord(Of Matricula).Destroy(Pk_Matricula) = 1)
		End Function
		
		''' <summary>
		''' Inserts a record, can be used with the Object Data Source
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.Insert, True)> _
		Public Sub Insert(ByVal Fk_Aluno As Integer,ByVal NumeroOrdemTurma As Integer,ByVal EncarregadoEducacao As Integer,ByVal Observacoes As String,ByVal AutorizaSairLivre As Boolean,ByVal AutorizaSairAlmoco As Boolean,ByVal AutorizaSairTempo As Boolean,ByVal TrabalhadorEstudante As Boolean,ByVal EscalaoAse As String,ByVal UsaTransporte As Boolean,ByVal Fk_ContratoME As Integer,ByVal Zona As Integer,ByVal TemComputador As Boolean,ByVal TemInternet As Boolean,ByVal HorasApoio As Double,ByVal AbandonouApoio As Boolean,ByVal ActividadeOrientacao As Boolean,ByVal HorasActividade As Double,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String,ByVal DataInicioContrato As DateTime,ByVal EscalaoEIniciativas As String,ByVal IDRegime_Patrocinio As Integer,ByVal EscolaEnsinoRegular_Patrocinio As String,ByVal Grau_Patrocinio As String,ByVal Capitacao_Desenvolvimento As Double,ByVal Encaminhamento_Cooperacao As String,ByVal Inicio_Cooperacao As DateTime,ByVal Validade_Cooperacao As DateTime,ByVal Despacho50_2005 As Integer,ByVal EscalaoAbonoFamilia As Integer,ByVal MatriculaActiva As Boolean,ByVal AlunoComNEE As Boolean,ByVal DataMatricula As DateTime,ByVal RepresentantePais As Boolean,ByVal DelegadoTurma As Boolean,ByVal SubDelegadoTurma As Boolean,ByVal Fk_Averbamento As Integer,ByVal ExportarMISI As Boolean,ByVal Extra As String,ByVal ExportarParaFSE As Boolean,ByVal CodigoMISI_Nee As Integer,ByVal AlunoCEI As Boolean)
			' A freshly constructed Matricula is treated as new, so the Save below inserts a row;
			' the key is not set here.
			Dim item As New Matricula()
			item.Fk_Aluno = Fk_Aluno
			item.NumeroOrdemTurma = NumeroOrdemTurma
			item.EncarregadoEducacao = EncarregadoEducacao
			item.Observacoes = Observacoes
			item.AutorizaSairLivre = AutorizaSairLivre
			item.AutorizaSairAlmoco = AutorizaSairAlmoco
			item.AutorizaSairTempo = AutorizaSairTempo
			item.TrabalhadorEstudante = TrabalhadorEstudante
			item.EscalaoAse = EscalaoAse
			item.UsaTransporte = UsaTransporte
			item.Fk_ContratoME = Fk_ContratoME
			item.Zona = Zona
			item.TemComputador = TemComputador
			item.TemInternet = TemInternet
			' Value-type parameters cannot carry a database null: passing Nothing for HorasApoio
			' gives 0.0, for Fk_ContratoME gives 0, and for a Boolean gives False.
			item.HorasApoio = HorasApoio
			item.AbandonouApoio = AbandonouApoio
			item.ActividadeOrientacao = ActividadeOrientacao
			item.HorasActividade = HorasActividade
			item.CreatedOn = CreatedOn
			item.CreatedBy = CreatedBy
			item.ModifiedOn = ModifiedOn
			item.ModifiedBy = ModifiedBy
			item.DataInicioContrato = DataInicioContrato
			item.EscalaoEIniciativas = EscalaoEIniciativas
			item.IDRegime_Patrocinio = IDRegime_Patrocinio
			item.EscolaEnsinoRegular_Patrocinio = EscolaEnsinoRegular_Patrocinio
			item.Grau_Patrocinio = Grau_Patrocinio
			item.Capitacao_Desenvolvimento = Capitacao_Desenvolvimento
			item.Encaminhamento_Cooperacao = Encaminhamento_Cooperacao
			' A DateTime argument of Nothing becomes DateTime.MinValue (1 January 0001), which is
			' what gets written for an unset cooperation or contract date.
			item.Inicio_Cooperacao = Inicio_Cooperacao
			item.Validade_Cooperacao = Validade_Cooperacao
			item.Despacho50_2005 = Despacho50_2005
			item.EscalaoAbonoFamilia = EscalaoAbonoFamilia
			item.MatriculaActiva = MatriculaActiva
			item.AlunoComNEE = AlunoComNEE
			item.DataMatricula = DataMatricula
			item.RepresentantePais = RepresentantePais
			item.DelegadoTurma = DelegadoTurma
			item.SubDelegadoTurma = SubDelegadoTurma
			item.Fk_Averbamento = Fk_Averbamento
			item.ExportarMISI = ExportarMISI
			item.Extra = Extra
			item.ExportarParaFSE = ExportarParaFSE
			item.CodigoMISI_Nee = CodigoMISI_Nee
			item.AlunoCEI = AlunoCEI
			' The resolved user name goes to Save in addition to the CreatedBy and ModifiedBy
			' arguments already copied onto the item.
			item.Save(UserName)
		End Sub
		
		''' <summary>
		''' Updates a record, can be used with the Object Data Source
		''' </summary>
		<DataObjectMethod(DataObjectMethodType.Update, True)> _
		Public Sub Update(ByVal Pk_Matricula As Integer,ByVal Fk_Aluno As Integer,ByVal NumeroOrdemTurma As Integer,ByVal EncarregadoEducacao As Integer,ByVal Observacoes As String,ByVal AutorizaSairLivre As Boolean,ByVal AutorizaSairAlmoco As Boolean,ByVal AutorizaSairTempo As Boolean,ByVal TrabalhadorEstudante As Boolean,ByVal EscalaoAse As String,ByVal UsaTransporte As Boolean,ByVal Fk_ContratoME As Integer,ByVal Zona As Integer,ByVal TemComputador As Boolean,ByVal TemInternet As Boolean,ByVal HorasApoio As Double,ByVal AbandonouApoio As Boolean,ByVal ActividadeOrientacao As Boolean,ByVal HorasActividade As Double,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String,ByVal DataInicioContrato As DateTime,ByVal EscalaoEIniciativas As String,ByVal IDRegime_Patrocinio As Integer,ByVal EscolaEnsinoRegular_Patrocinio As String,ByVal Grau_Patrocinio As String,ByVal Capitacao_Desenvolvimento As Double,ByVal Encaminhamento_Cooperacao As String,ByVal Inicio_Cooperacao As DateTime,ByVal Validade_Cooperacao As DateTime,ByVal Despacho50_2005 As Integer,ByVal EscalaoAbonoFamilia As Integer,ByVal MatriculaActiva As Boolean,ByVal AlunoComNEE As Boolean,ByVal DataMatricula As DateTime,ByVal RepresentantePais As Boolean,ByVal DelegadoTurma As Boolean,ByVal SubDelegadoTurma As Boolean,ByVal Fk_Averbamento As Integer,ByVal ExportarMISI As Boolean,ByVal Extra As String,ByVal ExportarParaFSE As Boolean,ByVal CodigoMISI_Nee As Integer,ByVal AlunoCEI As Boolean)
			Dim item As New Matricula()
			' MarkOld makes Save treat the object as an existing row and issue an update instead
			' of an insert; dropping it would turn every update into a new enrolment.
			item.MarkOld()
			' IsLoaded is set by hand because the row is never read from the database; the object
			' is built purely from the arguments.
			item.IsLoaded = True
			' The key selects which row is updated; every other column below is overwritten with
			' its argument, so a caller passing 0 for Fk_Averbamento, for example, stores 0.
			item.Pk_Matricula = Pk_Matricula
			item.Fk_Aluno = Fk_Aluno
			item.NumeroOrdemTurma = NumeroOrdemTurma
			item.EncarregadoEducacao = EncarregadoEducacao
			item.Observacoes = Observacoes
			item.AutorizaSairLivre = AutorizaSairLivre
			item.AutorizaSairAlmoco = AutorizaSairAlmoco
			item.AutorizaSairTempo = AutorizaSairTempo
			item.TrabalhadorEstudante = TrabalhadorEstudante
			item.EscalaoAse = EscalaoAse
			item.UsaTransporte = UsaTransporte
			item.Fk_ContratoME = Fk_ContratoME
			item.Zona = Zona
			item.TemComputador = TemComputador
			item.TemInternet = TemInternet
			item.HorasApoio = HorasApoio
			item.AbandonouApoio = AbandonouApoio
			item.ActividadeOrientacao = ActividadeOrientacao
			item.HorasActividade = HorasActividade
			item.CreatedOn = CreatedOn
			item.CreatedBy = CreatedBy
			item.ModifiedOn = ModifiedOn
			item.ModifiedBy = ModifiedBy
			item.DataInicioContrato = DataInicioContrato
			item.EscalaoEIniciativas = EscalaoEIniciativas
			item.IDRegime_Patrocinio = IDRegime_Patrocinio
			item.EscolaEnsinoRegular_Patrocinio = EscolaEnsinoRegular_Patrocinio
			item.Grau_Patrocinio = Grau_Patrocinio
			item.Capitacao_Desenvolvimento = Capitacao_Desenvolvimento
			item.Encaminhamento_Cooperacao = Encaminhamento_Cooperacao
			item.Inicio_Cooperacao = Inicio_Cooperacao
			item.Validade_Cooperacao = Validade_Cooperacao
			item.Despacho50_2005 = Despacho50_2005
			item.EscalaoAbonoFamilia = EscalaoAbonoFamilia
			item.MatriculaActiva = MatriculaActiva
			item.AlunoComNEE = AlunoComNEE
			item.DataMatricula = DataMatricula
			item.RepresentantePais = RepresentantePais
			item.DelegadoTurma = DelegadoTurma
			item.SubDelegadoTurma = SubDelegadoTurma
			item.Fk_Averbamento = Fk_Averbamento
			item.ExportarMISI = ExportarMISI
			item.Extra = Extra
			item.ExportarParaFSE = ExportarParaFSE
			item.CodigoMISI_Nee = CodigoMISI_Nee
			item.AlunoCEI = AlunoCEI
			' As in Insert, the resolved user name accompanies the explicit ModifiedBy value
			' passed by the caller.
			item.Save(UserName)
		End Sub
			
	#End Region
End Class
End Namespace
