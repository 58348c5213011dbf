' Adds static Insert and Update helpers, positional column accessors and column-name constants to
' the same partial LinhaMatriculaModulo record class. Insert and Update each build a fresh record,
' assign every column and call Save with a user name taken from the web request when one exists,
' or from the thread principal otherwise. Update does not load the row first; it relies on the
' primary key and on IsNew = False so that Save writes over the existing row. The Columns
' structure provides the names the property accessors use.
Imports System
Imports SubSonic

Namespace DAL
''' <summary>
''' Controller class for M_LinhaMatriculaModulo
''' </summary>
Partial Public Class LinhaMatriculaModulo
    Inherits ActiveRecord(Of LinhaMatriculaModulo)


#Region "Insert"
    ''' <summary>
    ''' Assigns every non-key column through the typed properties, so none of them can be stored as
    ''' null through this helper; the key is left for the database to generate.
    ''' </summary>
    Public Shared Sub Insert(varFk_LinhaMatricula As Integer, _
                             varFk_DistribuicaoModulo As Integer, _
                             varNota As Double, _
                             varDataNota As DateTime, _
                             varCreatedOn As DateTime, _
                             varCreatedBy As String, _
                             varModifiedOn As DateTime, _
                             varModifiedBy As String, _
                             varProvaRecuperacao As Boolean, _
                             varNotaPorEquivalencia As Boolean, _
                             varFk_SituacaoModulo As Integer, _
                             varDataSituacaoModulo As DateTime)

        ' The parameterless constructor applies defaults and marks the record new, so Save
        ' inserts.
        Dim newItem As LinhaMatriculaModulo = New LinhaMatriculaModulo()
        newItem.Fk_LinhaMatricula = varFk_LinhaMatricula
        newItem.Fk_DistribuicaoModulo = varFk_DistribuicaoModulo
        newItem.Nota = varNota
        newItem.DataNota = varDataNota
        newItem.CreatedOn = varCreatedOn
        newItem.CreatedBy = varCreatedBy
        newItem.ModifiedOn = varModifiedOn
        newItem.ModifiedBy = varModifiedBy
        newItem.ProvaRecuperacao = varProvaRecuperacao
        newItem.NotaPorEquivalencia = varNotaPorEquivalencia
        newItem.Fk_SituacaoModulo = varFk_SituacaoModulo
        newItem.DataSituacaoModulo = varDataSituacaoModulo
        ' Inside an ASP.NET request the web user's name is passed to Save; outside one, for
        ' example in a service or test, the current thread principal's name is used.
        If Not System.Web.HttpContext.Current Is Nothing Then
            newItem.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
            newItem.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub


#End Region

#Region "Update"
    ''' <summary>
    ''' Overwrites all twelve non-key columns of the row with the given key, including CreatedOn and
    ''' CreatedBy, so callers must pass the stored values for any field they do not mean to change.
    ''' </summary>
    Public Shared Sub Update(varPk_LinhaMatriculaModulo As Integer, _
                             varFk_LinhaMatricula As Integer, _
                             varFk_DistribuicaoModulo As Integer, _
                             varNota As Double, _
                             varDataNota As DateTime, _
                             varCreatedOn As DateTime, _
                             varCreatedBy As String, _
                             varModifiedOn As DateTime, _
                             varModifiedBy As String, _
                             varProvaRecuperacao As Boolean, _
                             varNotaPorEquivalencia As Boolean, _
                             varFk_SituacaoModulo As Integer, _
                             varDataSituacaoModulo As DateTime)

        ' The record is never loaded, so no values from the database survive; every column comes
        ' from the arguments.
        Dim newItem As LinhaMatriculaModulo = New LinhaMatriculaModulo()
        newItem.Pk_LinhaMatriculaModulo = varPk_LinhaMatriculaModulo
        newItem.Fk_LinhaMatricula = varFk_LinhaMatricula
        newItem.Fk_DistribuicaoModulo = varFk_DistribuicaoModulo
        newItem.Nota = varNota
        newItem.DataNota = varDataNota
        newItem.CreatedOn = varCreatedOn
        newItem.CreatedBy = varCreatedBy
        newItem.ModifiedOn = varModifiedOn
        newItem.ModifiedBy = varModifiedBy
        newItem.ProvaRecuperacao = varProvaRecuperacao
        newItem.NotaPorEquivalencia = varNotaPorEquivalencia
        newItem.Fk_SituacaoModulo = varFk_SituacaoModulo
        newItem.DataSituacaoModulo = varDataSituacaoModulo
        ' Without this, Save would treat the record as new and insert a second row instead of
        ' updating the one identified by varPk_LinhaMatriculaModulo.
        newItem.IsNew = False
        If Not System.Web.HttpContext.Current Is Nothing Then
            newItem.Save(System.Web.HttpContext.Current.User.Identity.Name)
        Else
            newItem.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
    End Sub
#End Region

#Region "Columns Struct"
    ''' <summary>
    ''' Index 0 is valid only because the primary key is the first column added in GetTableSchema;
    ''' each accessor below depends on that order in the same way.
    ''' </summary>
    Public Shared ReadOnly Property Pk_LinhaMatriculaModuloColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(0)
       End Get
    End Property

    Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(1)
       End Get
    End Property

    Public Shared ReadOnly Property Fk_DistribuicaoModuloColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(2)
       End Get
    End Property

    Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(3)
       End Get
    End Property

    Public Shared ReadOnly Property DataNotaColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(4)
       End Get
    End Property

    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(5)
       End Get
    End Property

    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(6)
       End Get
    End Property

    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(7)
       End Get
    End Property

    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(8)
       End Get
    End Property

    Public Shared ReadOnly Property ProvaRecuperacaoColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(9)
       End Get
    End Property

    Public Shared ReadOnly Property NotaPorEquivalenciaColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(10)
       End Get
    End Property

    Public Shared ReadOnly Property Fk_SituacaoModuloColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(11)
       End Get
    End Property

    ''' <summary>
    ''' Index 12 is the last of the thirteen columns added in GetTableSchema.
    ''' </summary>
    Public Shared ReadOnly Property DataSituacaoModuloColumn() As TableSchema.TableColumn
       Get
           Return Schema.Columns(12)
       End Get
    End Property


#End Region

#Region "Columns Struct"
    ''' <summary>
    ''' Database column names, spelled exactly as in GetTableSchema (with the PK_ and FK_ prefixes
    ''' in upper case), for the name lookups made by GetColumnValue and SetColumnValue.
    ''' </summary>
    Public Structure Columns
        Dim x As Integer
        Public Shared Pk_LinhaMatriculaModulo As String = "PK_LinhaMatriculaModulo"
        Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
        Public Shared Fk_DistribuicaoModulo As String = "FK_DistribuicaoModulo"
        Public Shared Nota As String = "Nota"
        Public Shared DataNota As String = "DataNota"
        Public Shared CreatedOn As String = "CreatedOn"
        Public Shared CreatedBy As String = "CreatedBy"
        Public Shared ModifiedOn As String = "ModifiedOn"
        Public Shared ModifiedBy As String = "ModifiedBy"
        Public Shared ProvaRecuperacao As String = "ProvaRecuperacao"
        Public Shared NotaPorEquivalencia As String = "NotaPorEquivalencia"
        Public Shared Fk_SituacaoModulo As String = "FK_SituacaoModulo"
        Public Shared DataSituacaoModulo As String = "DataSituacaoModulo"
    End Structure
#End Region
End Class
End Namespace
