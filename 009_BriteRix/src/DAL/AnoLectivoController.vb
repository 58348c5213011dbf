' Exposes AnoLectivo records to ASP.NET data-source controls through methods that read, delete,
' insert and update rows via SubSonic. Reads either build a Query or use a Where-filtered
' collection, then load it from a data reader. Writes copy every argument onto a freshly
' constructed AnoLectivo record and call Save with the acting user's name. That name is resolved
' by UserName and then kept for the life of the controller instance, so Insert and Update on the
' same instance share it.
Option Strict Off
Option Explicit On
Imports System
Imports System.ComponentModel
Imports BriteRix.DAL
Imports SubSonic
Imports System.Web.HttpContext

Namespace DAL
''' <summary>
''' The DataObject attribute and the DataObjectMethod attributes below mark this class and its
''' methods for ObjectDataSource design tools. A True flag marks the default method for that kind of
''' operation.
''' </summary>
<DataObject()> _
Public Class AnoLectivoController
        

    ' The world class insert object that lets Subsonic create our SQL
    Private thisSchemaLoad As AnoLectivo = New AnoLectivo()
    ''' <summary>
    ''' Cache for UserName; an empty value means no non-empty name has been resolved yet.
    ''' </summary>
    Private strUserName As String = String.Empty

    ''' <summary>
    ''' Takes the user from the web request when there is one, otherwise from the thread principal,
    ''' and keeps it for later calls. If the resolved name is itself empty, the cache stays empty
    ''' and the lookup repeats on the next call.
    ''' </summary>
    Protected ReadOnly Property UserName() As String
        Get
            If strUserName.Length = 0 Then 
                ' Outside a web request, for example in a background job or a test,
                ' HttpContext.Current is Nothing, so the thread principal supplies the name.
                If System.Web.HttpContext.Current IsNot Nothing Then 
                    strUserName = System.Web.HttpContext.Current.User.Identity.Name
                Else
                    strUserName = System.Threading.Thread.CurrentPrincipal.Identity.Name
                End If 
                Return strUserName
            Else
                Return strUserName
            End If 
        End Get
    End Property


    <DataObjectMethodAttribute(DataObjectMethodType.Select, True)> _
    Public Function FetchAll() As AnoLectivoCollection
        Dim coll As New AnoLectivoCollection()
        Dim qry As New Query(AnoLectivo.Schema)
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function

    <DataObjectMethodAttribute(DataObjectMethodType.Select, True)> _
    Public Function FetchByID(ByVal Pk_AnoLectivo As Object) As AnoLectivoCollection
        ' Matches on the PK_AnoLectivo column. The result holds the matching row when the key
        ' exists and is empty when it does not.
        Dim coll As AnoLectivoCollection = New AnoLectivoCollection().Where("PK_AnoLectivo", Pk_AnoLectivo).Load()
        Return coll
    End Function

    <DataObjectMethodAttribute(DataObjectMethodType.Select, True)> _
    Public Function FetchByQuery(ByVal qry As Query) As AnoLectivoCollection
        Dim coll As New AnoLectivoCollection()
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function

    <DataObjectMethodAttribute(DataObjectMethodType.Delete, True)> _
    Public Function Delete(ByVal Pk_AnoLectivo As Object) As Boolean
        Return (AnoLectivo.Delete(Pk_AnoLectivo) = 1)
    End Function


    <DataObjectMethodAttribute(DataObjectMethodType.Delete, False)> _
    Public Function Destroy(ByVal Pk_AnoLectivo As Object) As Boolean
        Return (AnoLectivo.Destroy(Pk_AnoLectivo) = 1)
    End Function


    <DataObjectMethodAttribute(DataObjectMethodType.Insert, True)> _
	Public Sub Insert(ByVal Fk_Escola As Integer,ByVal Ano As Integer,ByVal AnoLectivoX As String,ByVal Activo As Boolean,ByVal PeriodoActivo As Integer,ByVal P1DataInicio As DateTime,ByVal P1DataFim As DateTime,ByVal P2DataInicio As DateTime,ByVal P2DataFim As DateTime,ByVal P3DataInicio As DateTime,ByVal P3DataFim As DateTime,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String,ByVal NumMinutosTempoLetivo As Double,ByVal DisponivelParaConsulta As Boolean,ByVal PublicarNotas1P As Boolean,ByVal PublicarNotas2P As Boolean,ByVal PublicarNotas3P As Boolean,ByVal BloquearNotasPelaAssiduidade As Boolean,ByVal ValorMinimoAssiduidadeParaNotas As Double)

	    Dim varAnoLectivo As New AnoLectivo()
			varAnoLectivo.Fk_Escola = Fk_Escola
			varAnoLectivo.Ano = Ano
			varAnoLectivo.AnoLectivoX = AnoLectivoX
			varAnoLectivo.Activo = Activo
			varAnoLectivo.PeriodoActivo = PeriodoActivo
			varAnoLectivo.P1DataInicio = P1DataInicio
			varAnoLectivo.P1DataFim = P1DataFim
			varAnoLectivo.P2DataInicio = P2DataInicio
			varAnoLectivo.P2DataFim = P2DataFim
			varAnoLectivo.P3DataInicio = P3DataInicio
			varAnoLectivo.P3DataFim = P3DataFim
			varAnoLectivo.CreatedOn = CreatedOn
			varAnoLectivo.CreatedBy = CreatedBy
			varAnoLectivo.ModifiedOn = ModifiedOn
			varAnoLectivo.ModifiedBy = ModifiedBy
			varAnoLectivo.NumMinutosTempoLetivo = NumMinutosTempoLetivo
			varAnoLectivo.DisponivelParaConsulta = DisponivelParaConsulta
			varAnoLectivo.PublicarNotas1P = PublicarNotas1P
			varAnoLectivo.PublicarNotas2P = PublicarNotas2P
			varAnoLectivo.PublicarNotas3P = PublicarNotas3P
			varAnoLectivo.BloquearNotasPelaAssiduidade = BloquearNotasPelaAssiduidade
			varAnoLectivo.ValorMinimoAssiduidadeParaNotas = ValorMinimoAssiduidadeParaNotas

	    varAnoLectivo.Save(UserName)
	
	End Sub


    <DataObjectMethodAttribute(DataObjectMethodType.Update, True)> _
    Public Sub Update(ByVal Pk_AnoLectivo As Integer,ByVal Fk_Escola As Integer,ByVal Ano As Integer,ByVal AnoLectivoX As String,ByVal Activo As Boolean,ByVal PeriodoActivo As Integer,ByVal P1DataInicio As DateTime,ByVal P1DataFim As DateTime,ByVal P2DataInicio As DateTime,ByVal P2DataFim As DateTime,ByVal P3DataInicio As DateTime,ByVal P3DataFim As DateTime,ByVal CreatedOn As DateTime,ByVal CreatedBy As String,ByVal ModifiedOn As DateTime,ByVal ModifiedBy As String,ByVal NumMinutosTempoLetivo As Double,ByVal DisponivelParaConsulta As Boolean,ByVal PublicarNotas1P As Boolean,ByVal PublicarNotas2P As Boolean,ByVal PublicarNotas3P As Boolean,ByVal BloquearNotasPelaAssiduidade As Boolean,ByVal ValorMinimoAssiduidadeParaNotas As Double)

		Dim varAnoLectivo As New AnoLectivo()
			' MarkOld and IsLoaded = True make Save treat the record as an existing row. Save then
			' updates the row keyed by Pk_AnoLectivo instead of inserting a new one.
			varAnoLectivo.MarkOld()
			varAnoLectivo.IsLoaded = True
			varAnoLectivo.Pk_AnoLectivo = Pk_AnoLectivo
			varAnoLectivo.Fk_Escola = Fk_Escola
			varAnoLectivo.Ano = Ano
			varAnoLectivo.AnoLectivoX = AnoLectivoX
			varAnoLectivo.Activo = Activo
			varAnoLectivo.PeriodoActivo = PeriodoActivo
			varAnoLectivo.P1DataInicio = P1DataInicio
			varAnoLectivo.P1DataFim = P1DataFim
			varAnoLectivo.P2DataInicio = P2DataInicio
			varAnoLectivo.P2DataFim = P2DataFim
			varAnoLectivo.P3DataInicio = P3DataInicio
			varAnoLectivo.P3DataFim = P3DataFim
			varAnoLectivo.CreatedOn = CreatedOn
			varAnoLectivo.CreatedBy = CreatedBy
			varAnoLectivo.ModifiedOn = ModifiedOn
			varAnoLectivo.ModifiedBy = ModifiedBy
			varAnoLectivo.NumMinutosTempoLetivo = NumMinutosTempoLetivo
			varAnoLectivo.DisponivelParaConsulta = DisponivelParaConsulta
			varAnoLectivo.PublicarNotas1P = PublicarNotas1P
			varAnoLectivo.PublicarNotas2P = PublicarNotas2P
			varAnoLectivo.PublicarNotas3P = PublicarNotas3P
			varAnoLectivo.BloquearNotasPelaAssiduidade = BloquearNotasPelaAssiduidade
			varAnoLectivo.ValorMinimoAssiduidadeParaNotas = ValorMinimoAssiduidadeParaNotas

	    varAnoLectivo.Save(UserName)
	End Sub

	
End Class
End Namespace
