' Gives ASP.NET data-source controls read, delete, insert and update operations over
' AnoLectivoTempoLectivo rows. Constructing the controller creates a record instance, and that
' record's constructor builds and registers the table schema before any query runs. Reads load
' collections from a data reader. Writes fill a fresh record from the arguments and save it under
' the user name that UserName resolves and caches.
Option Strict Off
Option Explicit On
Imports System
Imports System.ComponentModel
Imports BriteRix.DAL
Imports SubSonic
Imports System.Web.HttpContext

Namespace DAL
<DataObject()> _
Public Class AnoLectivoTempoLectivoController
        

    ' The world class insert object that lets Subsonic create our SQL
    Private thisSchemaLoad As AnoLectivoTempoLectivo = New AnoLectivoTempoLectivo()
    ''' <summary>
    ''' Holds the resolved user name; it stays empty until UserName finds a non-empty one.
    ''' </summary>
    Private strUserName As String = String.Empty

    Protected ReadOnly Property UserName() As String
        Get
            ' An empty name is not cached, so the lookup repeats until a non-empty identity turns
            ' up.
            If strUserName.Length = 0 Then 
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
    Public Function FetchAll() As AnoLectivoTempoLectivoCollection
        Dim coll As New AnoLectivoTempoLectivoCollection()
        ' Unconditioned query over the shared schema, so every row is returned; the reader is
        ' closed after loading.
        Dim qry As New Query(AnoLectivoTempoLectivo.Schema)
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function

    <DataObjectMethodAttribute(DataObjectMethodType.Select, True)> _
    Public Function FetchByID(ByVal Pk_AnoLectivoTempoLectivo As Object) As AnoLectivoTempoLectivoCollection
        ' Returns an empty collection when no row has that key.
        Dim coll As AnoLectivoTempoLectivoCollection = New AnoLectivoTempoLectivoCollection().Where("PK_AnoLectivoTempoLectivo", Pk_AnoLectivoTempoLectivo).Load()
        Return coll
    End Function

    <DataObjectMethodAttribute(DataObjectMethodType.Select, True)> _
    Public Function FetchByQuery(ByVal qry As Query) As AnoLectivoTempoLectivoCollection
        Dim coll As New AnoLectivoTempoLectivoCollection()
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function

    <DataObjectMethodAttribute(DataObjectMethodType.Delete, True)> _
    Public Function Delete(ByVal Pk_AnoLectivoTempoLectivo As Object) As Boolean
        ' Returns False unless exactly one row was affected, for example 0 for a key that no
        ' longer exists.
        Return (AnoLectivoTempoLectivo.Delete(Pk_AnoLectivoTempoLectivo) = 1)
    End Function


    <DataObjectMethodAttribute(DataObjectMethodType.Delete, False)> _
    Public Function Destroy(ByVal Pk_AnoLectivoTempoLectivo As Object) As Boolean
        Return (AnoLectivoTempoLectivo.Destroy(Pk_AnoLectivoTempoLectivo) = 1)
    End Function


    <DataObjectMethodAttribute(DataObjectMethodType.Insert, True)> _
	Public Sub Insert(ByVal Fk_AnoLectivo As Integer,ByVal Tempo As Integer,ByVal HoraInicio As String,ByVal HoraTermo As String)

	    ' The constructor marks the record new, so Save inserts it and the database assigns
	    ' PK_AnoLectivoTempoLectivo.
	    Dim varAnoLectivoTempoLectivo As New AnoLectivoTempoLectivo()
			varAnoLectivoTempoLectivo.Fk_AnoLectivo = Fk_AnoLectivo
			varAnoLectivoTempoLectivo.Tempo = Tempo
			varAnoLectivoTempoLectivo.HoraInicio = HoraInicio
			varAnoLectivoTempoLectivo.HoraTermo = HoraTermo

	    varAnoLectivoTempoLectivo.Save(UserName)
	
	End Sub


    <DataObjectMethodAttribute(DataObjectMethodType.Update, True)> _
    Public Sub Update(ByVal Pk_AnoLectivoTempoLectivo As Integer,ByVal Fk_AnoLectivo As Integer,ByVal Tempo As Integer,ByVal HoraInicio As String,ByVal HoraTermo As String)

		Dim varAnoLectivoTempoLectivo As New AnoLectivoTempoLectivo()
			' Treats the record as an existing row without loading it, so Save updates all four
			' columns of the given key.
			varAnoLectivoTempoLectivo.MarkOld()
			varAnoLectivoTempoLectivo.IsLoaded = True
			varAnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivo = Pk_AnoLectivoTempoLectivo
			varAnoLectivoTempoLectivo.Fk_AnoLectivo = Fk_AnoLectivo
			varAnoLectivoTempoLectivo.Tempo = Tempo
			varAnoLectivoTempoLectivo.HoraInicio = HoraInicio
			varAnoLectivoTempoLectivo.HoraTermo = HoraTermo

	    varAnoLectivoTempoLectivo.Save(UserName)
	End Sub

	
End Class
End Namespace
