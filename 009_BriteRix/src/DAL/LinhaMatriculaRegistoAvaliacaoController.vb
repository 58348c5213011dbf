' Exposes the D_LinhaMatriculaRegistoAvaliacao table as a component-model data object, so
' data-bound controls can select, insert, update and delete rows through one instance. The read
' methods run SubSonic queries and load the rows into LinhaMatriculaRegistoAvaliacaoCollection
' objects. The write methods fill a fresh LinhaMatriculaRegistoAvaliacao record from their
' arguments and pass it to Save with the caller name resolved by UserName. The delete methods call
' the record type's shared helpers and turn the affected-row count into a Boolean.
Option Explicit On
Imports SubSonic
Imports SubSonic.Schema
Imports SubSonic.DataService
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Namespace DAL

    ''' <summary>
    ''' Controller class for D_LinhaMatriculaRegistoAvaliacao
    ''' </summary>
    <System.ComponentModel.DataObject()> _
    Public Class LinhaMatriculaRegistoAvaliacaoController
        ' Preload our schema..
        Dim thisSchemaLoad As New LinhaMatriculaRegistoAvaliacao()
        ''' <summary>
        ''' Caches the caller's name for this controller instance. An empty value means the name has
        ''' not been resolved yet.
        ''' </summary>
        Private strUserName As String = String.Empty
        ''' <summary>
        ''' Resolves the name lazily. It uses the web request's user when an HTTP context exists,
        ''' otherwise the current thread's principal. A non-empty name is reused for later saves by
        ''' the same instance, while an empty identity name is looked up again on each access.
        ''' </summary>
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

        ''' <summary>
        ''' Gets the Collection of D_LinhaMatriculaRegistoAvaliacao
        ''' </summary>
        ''' <returns>LinhaMatriculaRegistoAvaliacaoCollection</returns>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.[Select], True)> _
        Public Function FetchAll() As LinhaMatriculaRegistoAvaliacaoCollection
            Dim coll As New LinhaMatriculaRegistoAvaliacaoCollection()
            Dim qry As New Query(LinhaMatriculaRegistoAvaliacao.Schema)
            ' The query has no conditions, so every row of the table is read. LoadAndCloseReader
            ' fills the collection and closes the reader afterwards.
            coll.LoadAndCloseReader(qry.ExecuteReader())
            Return coll
        End Function

        ''' <summary>
        ''' Gets the Collection of D_LinhaMatriculaRegistoAvaliacao by primary key
        ''' </summary>
        ''' <returns>LinhaMatriculaRegistoAvaliacaoCollection</returns>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.[Select], True)> _
        Public Function FetchByID(ByVal Pk_LinhaMatriculaRegistoAvaliacao As Object) As LinhaMatriculaRegistoAvaliacaoCollection
            ' Filters on the primary-key column by its database name. A key that matches no row
            ' gives a collection with no items.
            Dim coll As LinhaMatriculaRegistoAvaliacaoCollection = New LinhaMatriculaRegistoAvaliacaoCollection().Where("PK_LinhaMatriculaRegistoAvaliacao", Pk_LinhaMatriculaRegistoAvaliacao).Load()
            Return coll
        End Function

        ''' <summary>
        ''' Gets the Collection of D_LinhaMatriculaRegistoAvaliacao for the given query
        ''' </summary>
        ''' <param name="qry">Query</param>
        ''' <returns>LinhaMatriculaRegistoAvaliacaoCollection</returns>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.[Select], True)> _
        Public Function FetchByQuery(ByVal qry As Query) As LinhaMatriculaRegistoAvaliacaoCollection
            Dim coll As New LinhaMatriculaRegistoAvaliacaoCollection()
            ' Runs the caller's query exactly as built, with no added conditions.
            coll.LoadAndCloseReader(qry.ExecuteReader())
            Return coll
        End Function

        ''' <summary>
        ''' Deletes the D_LinhaMatriculaRegistoAvaliacao record with the given key
        ''' </summary>
        ''' <param name="Pk_LinhaMatriculaRegistoAvaliacao">Pk_LinhaMatriculaRegistoAvaliacao</param>
        ''' <returns>Boolean</returns>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.Delete, True)> _
        Public Function Delete(ByVal Pk_LinhaMatriculaRegistoAvaliacao As Object) As Boolean
            ' Returns True only when exactly one row was affected. A key that matches nothing
            ' gives 0 and therefore False.
            Return (LinhaMatriculaRegistoAvaliacao.Delete(Pk_LinhaMatriculaRegistoAvaliacao) = 1)
        End Function

        ''' <summary>
        ''' Registered as a non-default delete method, so data-source designers pick Delete above.
        ''' Success follows the same one-row rule.
        ''' </summary>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.Delete, False)> _
        Public Function Destroy(ByVal Pk_LinhaMatriculaRegistoAvaliacao As Object) As Boolean
            Return (LinhaMatriculaRegistoAvaliacao.Destroy(Pk_LinhaMatriculaRegistoAvaliacao) = 1)
        End Function

        ''' <summary>
        ''' Inserts the specified fields.
        ''' </summary>
        ''' <param name="Fk_LinhaMatricula">Fk_LinhaMatricula</param>
        ''' <param name="DataAvaliacao">DataAvaliacao</param>
        ''' <param name="TipoAvaliacao">TipoAvaliacao</param>
        ''' <param name="Nota">Nota</param>
        ''' <param name="Comentarios">Comentarios</param>
        ''' <param name="Fk_Professor">Fk_Professor</param>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.Insert, True)> _
        Public Sub Insert(ByVal Fk_LinhaMatricula As Integer, ByVal DataAvaliacao As DateTime, ByVal TipoAvaliacao As String, ByVal Nota As Double, ByVal Comentarios As String, ByVal Fk_Professor As Integer)
            ' The record is fresh and no primary key is assigned before Save stores it under the
            ' name from UserName.
            Dim item As New LinhaMatriculaRegistoAvaliacao()

            item.Fk_LinhaMatricula = Fk_LinhaMatricula
            item.DataAvaliacao = DataAvaliacao
            item.TipoAvaliacao = TipoAvaliacao
            item.Nota = Nota
            item.Comentarios = Comentarios
            item.Fk_Professor = Fk_Professor

            item.Save(UserName)
        End Sub

        ''' <summary>
        ''' Updates the specified item.
        ''' </summary>
        ''' <param name="Pk_LinhaMatriculaRegistoAvaliacao">Pk_LinhaMatriculaRegistoAvaliacao</param>
        ''' <param name="Fk_LinhaMatricula">Fk_LinhaMatricula</param>
        ''' <param name="DataAvaliacao">DataAvaliacao</param>
        ''' <param name="TipoAvaliacao">TipoAvaliacao</param>
        ''' <param name="Nota">Nota</param>
        ''' <param name="Comentarios">Comentarios</param>
        ''' <param name="Fk_Professor">Fk_Professor</param>
        <System.ComponentModel.DataObjectMethodAttribute(System.ComponentModel.DataObjectMethodType.Update, True)> _
        Public Sub Update(ByVal Pk_LinhaMatriculaRegistoAvaliacao As Integer, ByVal Fk_LinhaMatricula As Integer, ByVal DataAvaliacao As DateTime, ByVal TipoAvaliacao As String, ByVal Nota As Double, ByVal Comentarios As String, ByVal Fk_Professor As Integer)
            Dim item As New LinhaMatriculaRegistoAvaliacao()


            ' MarkOld makes Save issue an update keyed on the primary key instead of an insert,
            ' without reading the row first. IsLoaded flags the record as if it had been fetched.
            item.MarkOld()
            item.IsLoaded = True

            ' Every column is written from the arguments. A caller must therefore pass current
            ' values for fields it does not mean to change, or those fields are overwritten.
            item.Pk_LinhaMatriculaRegistoAvaliacao = Pk_LinhaMatriculaRegistoAvaliacao
            item.Fk_LinhaMatricula = Fk_LinhaMatricula
            item.DataAvaliacao = DataAvaliacao
            item.TipoAvaliacao = TipoAvaliacao
            item.Nota = Nota
            item.Comentarios = Comentarios
            item.Fk_Professor = Fk_Professor

            item.Save(UserName)
        End Sub

    End Class

End Namespace
