Imports System.Data.SqlClient
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports ServiceStack.Text

''' <summary>
''' Saves models as JSON text in _NewModelPersistence, one row per key.
''' </summary>
Public Class NewModelPersistence_
    Private Const OldDataStoreName As String = "_ModelPressistence"
    Private Const DataStoreName As String = "_NewModelPersistence"
    Private Const PkField As String = "Pk_NewModelPersistence"

    Private cnn As String

    ''' <summary>
    ''' {0} is the table and {1} the key column. Only these constants go through FormatWith; the
    ''' key and value are always parameters.
    ''' </summary>
    Private Const updateQuery As String = "update {0} set Model = @value, ModifiedOn = getdate() where {1} = @key"
    ''' <summary>
    ''' Depends on the column order key, Model, CreatedOn, ModifiedOn of the table created
    ''' below; adding a column breaks this insert.
    ''' </summary>
    Private Const insertQuery As String = "insert into {0} values(@key, @value, getdate(), getdate())"
    Private Const existsQuery As String = "select 1 from {0} where {1} = @key"
    Private Const tooOldQuery As String = "select 1 from {0} where {1} = @key and ModifiedOn > @data"
    Private Const loadQuery As String = "select Model from {0} where {1} = @key"

    ''' <summary>
    ''' Shared, so creation and migration run once per process.
    ''' </summary>
    Private Shared DataStoreCreated As Boolean = False

    Public Sub New(cnn As String)
        Me.cnn = cnn
    End Sub

    Private Sub CreateDataStore()
        If Not DataStoreCreated Then
            SQL.X(cnn, "if not exists (select table_name from information_schema.tables where table_name = '{0}')create table dbo.{0} (Pk_NewModelPersistence varchar(100) primary key, Model text, CreatedOn datetime, ModifiedOn datetime)".FormatWith(DataStoreName), SQL.EmptyParam)
            ' Copies rows from the old table only while the new one is empty, so the migration
            ' happens once. If the old table does not exist, nothing is copied.
            If SQL.Q(cnn, "select count(*) from _NewModelPersistence", SQL.EmptyParam).FirstCell(0) <= 0 Then
                SQL.X(cnn, "if exists (select table_name from information_schema.tables where table_name = '{0}')insert into {1} (Pk_NewModelPersistence, Model, CreatedOn, ModifiedOn) select Pk_ModelPressistence, Model, getdate(), getdate() from {0}".FormatWith(OldDataStoreName, DataStoreName), SQL.EmptyParam)
            End If
            DataStoreCreated = True
        End If
    End Sub

    ''' <summary> Serializa um objecto do tipo T, convertendo-o para JSON e guardando referencia na base de dados </summary>
    ''' <typeparam name="T">Classe do objeto a serializar</typeparam>
    ''' <param name="m">Instancia do objeto</param>
    ''' <param name="key">Chave unica para identificar o objecto</param>
    Public Sub SerializeModel(Of T)(ByVal m As T, ByVal key As String)
        ' The constructor does not create the table, so every public entry point calls this
        ' first.
        CreateDataStore()
        Dim s As String = m.ToJson()
        Save(key, s)
    End Sub

    ''' <summary> Deserializa um objecto de tipo T, lendo-o a partir da base de dados e convertendo do formato JSON </summary>
    ''' <typeparam name="T">Classe do objeto a deserializar</typeparam>
    ''' <param name="key">Chave unica para identificar o objecto</param>
    Public Function DeSerializeModel(Of T)(ByVal key As String) As T
        CreateDataStore()
        ' A missing key returns Nothing, which is the default value when T is a value type.
        If Not Exists(key) Then Return Nothing
        Return Load(key).FromJson(Of T)()
    End Function

    ''' <summary> Deserializa um objecto de tipo T, lendo-o a partir da base de dados e convertendo do formato JSON </summary>
    ''' <typeparam name="T">Classe do objeto a deserializar</typeparam>
    ''' <param name="key">Chave unica para identificar o objecto</param>
    ''' <param name="fresherThan">Se o guardado for mais antigo do que esta data, e' descartado (Retorna Nothing se a condicao for verificada
    ''' </param>
    Public Function DeSerializeModel(Of T)(ByVal key As String, ByVal fresherThan As Date) As T
        CreateDataStore()
        ' Returns Nothing when the key is missing or ModifiedOn is not strictly later than
        ' fresherThan.
        If Not IsFresherThan(key, fresherThan) Then Return Nothing
        Return Load(key).FromJson(Of T)()
    End Function

    ''' <summary>
    ''' The key column is the primary key, so an insert over an existing key would fail; Exists
    ''' decides the path.
    ''' </summary>
    Private Sub Save(ByVal key As String, ByVal value As String)
        CreateDataStore()
        If Exists(key) Then
            Update(key, value)
        Else
            Insert(key, value)
        End If
    End Sub
    Private Sub Update(ByVal key As String, ByVal value As String)
        Dim pKey As New SqlParameter("@key", key)
        ' The value is bound as is, both here and in Insert; keep
        ' the two consistent.
        Dim pValue As New SqlParameter("@value", value)
        SQL.X(cnn, updateQuery.FormatWith(DataStoreName, PkField), pKey, pValue)
    End Sub

    Private Sub Insert(ByVal key As String, ByVal value As String)
        Dim pKey As New SqlParameter("@key", key)
        Dim pValue As New SqlParameter("@value", value)
        SQL.X(cnn, insertQuery.FormatWith(DataStoreName), pKey, pValue)
    End Sub

    Private Function Exists(ByVal key As String) As Boolean
        Dim pKey As New SqlParameter("@key", key)
        Return SQL.Q(cnn, existsQuery.FormatWith(DataStoreName, PkField), pKey).FirstCell(0) > 0
    End Function

    Private Function IsFresherThan(ByVal key As String, ByVal validity As Date) As Boolean
        Dim pKey As New SqlParameter("@key", key)
        Dim pValidity As New SqlParameter("@data", validity.ToString("yyyyMMdd HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture))
        Return SQL.Q(cnn, tooOldQuery.FormatWith(DataStoreName, PkField), pKey, pValidity).FirstCell(0) > 0
    End Function

    Private Function Load(ByVal key As String) As String
        Dim pKey As New SqlParameter("@key", key)
        ' An empty string is the fallback when no row matches.
        Return SQL.Q(cnn, loadQuery.FormatWith(DataStoreName, PkField), pKey).FirstCell("")
    End Function
End Class
