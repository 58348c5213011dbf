' Exposes Ident_Boletim data through DataObjectMethod-marked methods that data-bound controls can
' call to select, delete, insert and update. Fetch methods fill an Ident_BoletimCollection from a
' SubSonic query reader. Delete methods pass the key straight to Ident_Boletim. Insert and update
' copy every column from parameters onto a fresh record before saving it. Each save is stamped
' with UserName, taken from the web request user when a request exists, else from the thread
' principal.
#Region "USINGS"
Imports System
Imports System.ComponentModel
Imports System.Data
Imports SubSonic
Imports SubSonic.Utilities

#End Region

Namespace DALMiretec
''' <summary>
''' Controller class for Ident_Boletim
''' </summary>
<System.ComponentModel.DataObject()> _
Public Class Ident_BoletimController
    ' Preload our schema..
    Dim thisSchemaLoad As Ident_Boletim = New Ident_Boletim()
    ''' <summary>
    ''' Caches the resolved name for the life of this controller; empty means not yet resolved, so
    ''' an empty identity name is looked up again on every read.
    ''' </summary>
    Private strUserName As String = String.Empty
    Protected ReadOnly Property UserName() As String
        Get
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
#Region "Basic Methods"

    <DataObjectMethod(DataObjectMethodType.Select, True)> _
    Public Function FetchAll() As Ident_BoletimCollection
        Dim coll As Ident_BoletimCollection = New Ident_BoletimCollection()
        Dim qry As Query = New Query(Ident_Boletim.Schema)
        ' LoadAndCloseReader fills the collection from the reader and closes it, so callers have
        ' nothing to clean up.
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function

    <DataObjectMethod(DataObjectMethodType.Select, True)> _
    Public Function FetchByID(ByVal Id_Boletim As Object) As Ident_BoletimCollection
        ' Filters on the ID_Boletim column in the database query, so the result holds zero or more
        ' matching rows rather than a single record.
        Dim coll As Ident_BoletimCollection = (New Ident_BoletimCollection()).Where("ID_Boletim", Id_Boletim).Load()
        Return coll
    End Function

    <DataObjectMethod(DataObjectMethodType.Select, True)> _
    Public Function FetchByQuery(ByVal qry As Query) As Ident_BoletimCollection
        Dim coll As Ident_BoletimCollection = New Ident_BoletimCollection()
        coll.LoadAndCloseReader(qry.ExecuteReader())
        Return coll
    End Function

    <DataObjectMethod(DataObjectMethodType.Delete, True)> _
    Public Function Delete(ByVal Id_Boletim As Object) As Boolean
        ' True only when exactly one row was affected; zero rows or several both give False.
        Return (Ident_Boletim.Delete(Id_Boletim) = 1)
    End Function

    <DataObjectMethod(DataObjectMethodType.Delete, False)> _
    Public Function Destroy(ByVal Id_Boletim As Object) As Boolean
        ' Uses the same exactly-one-row test as Delete.
        Return (Ident_Boletim.Destroy(Id_Boletim) = 1)
    End Function


#End Region

#Region "Insert and Update Methods"

    <DataObjectMethod(DataObjectMethodType.Insert, True)> _
    Public Sub Insert(ByVal Id_Aluno As Integer, ByVal Id_Vacina As Integer, ByVal Ultima_Dose As DateTime, ByVal Proxima_Dose As DateTime, ByVal Atrasada As Boolean, ByVal Terminada As Boolean, ByVal Id_Utilizador As Integer, ByVal Id_Posto As Integer, ByVal Data_Hora_Alt As DateTime)
        ' A new record stays marked new, so Save inserts it; Id_Boletim is not set here.
        Dim item As Ident_Boletim = New Ident_Boletim()

        item.Id_Aluno = Id_Aluno

        item.Id_Vacina = Id_Vacina

        item.Ultima_Dose = Ultima_Dose

        item.Proxima_Dose = Proxima_Dose

        item.Atrasada = Atrasada

        item.Terminada = Terminada

        item.Id_Utilizador = Id_Utilizador

        item.Id_Posto = Id_Posto

        item.Data_Hora_Alt = Data_Hora_Alt

        item.Save(UserName)
    End Sub

    <DataObjectMethod(DataObjectMethodType.Update, True)> _
    Public Sub Update(ByVal Id_Boletim As Integer, ByVal Id_Aluno As Integer, ByVal Id_Vacina As Integer, ByVal Ultima_Dose As DateTime, ByVal Proxima_Dose As DateTime, ByVal Atrasada As Boolean, ByVal Terminada As Boolean, ByVal Id_Utilizador As Integer, ByVal Id_Posto As Integer, ByVal Data_Hora_Alt As DateTime)
        Dim item As Ident_Boletim = New Ident_Boletim()

        ' MarkOld and IsLoaded make Save treat the record as an existing row, so it issues an
        ' update keyed on Id_Boletim instead of an insert.
        item.MarkOld()
        item.IsLoaded = True

        item.Id_Boletim = Id_Boletim

        item.Id_Aluno = Id_Aluno

        item.Id_Vacina = Id_Vacina

        item.Ultima_Dose = Ultima_Dose

        item.Proxima_Dose = Proxima_Dose

        item.Atrasada = Atrasada

        item.Terminada = Terminada

        item.Id_Utilizador = Id_Utilizador

        item.Id_Posto = Id_Posto

        item.Data_Hora_Alt = Data_Hora_Alt

        item.Save(UserName)
    End Sub


#End Region


End Class
End Namespace
