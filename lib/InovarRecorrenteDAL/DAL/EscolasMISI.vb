Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EscolasMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolasMISI
		Inherits ActiveRecord(Of EscolasMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the table schema before applying defaults, then MarkNew flags this instance as a
		''' new record rather than one read from the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips the local defaults step; ForceDefaults runs only when useDatabaseDefaults is True,
		''' so passing False gives a new record with no defaults applied.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches an existing row by its key. No MarkNew call here, so the record's state is
		''' whatever LoadByKey leaves behind.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName is expected to be one of the Columns names, e.g.
		''' Columns.Cod_Escola with columnValue 1234.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first access when BaseSchema is still Nothing, so
				' CreateQuery and the typed column properties work without constructing an
				' instance first.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The build is skipped once the schema is initialized, so the per-constructor call to
			' SetSQLProps does not rebuild it each time.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EscolasMISI", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Insertion order defines the positions used by the typed column properties: key
				' at 0, Cod_Escola at 1, Nome at 2. Reordering these blocks changes what those
				' properties return.
				Dim colvarPk_EscolasMISI As New TableSchema.TableColumn(schema)
				colvarPk_EscolasMISI.ColumnName = "PK_EscolasMISI"
				colvarPk_EscolasMISI.DataType = DbType.Int32
				colvarPk_EscolasMISI.MaxLength = 0
				colvarPk_EscolasMISI.AutoIncrement = True
				colvarPk_EscolasMISI.IsNullable = False
				colvarPk_EscolasMISI.IsPrimaryKey = True
				colvarPk_EscolasMISI.IsForeignKey = False
				colvarPk_EscolasMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolasMISI)

				Dim colvarCod_Escola As New TableSchema.TableColumn(schema)
				colvarCod_Escola.ColumnName = "Cod_Escola"
				colvarCod_Escola.DataType = DbType.Int32
				colvarCod_Escola.MaxLength = 0
				colvarCod_Escola.AutoIncrement = False
				colvarCod_Escola.IsNullable = True
				colvarCod_Escola.IsPrimaryKey = False
				colvarCod_Escola.IsForeignKey = False
				colvarCod_Escola.IsReadOnly = False
				schema.Columns.Add(colvarCod_Escola)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' The same table object becomes BaseSchema and is registered with the provider
				' under "D_EscolasMISI". The provider name must match the one given to
				' DataService.GetInstance above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("D_EscolasMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema rather than BaseSchema means a query can be created before any
		''' instance has triggered the schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscolasMISI")> _
		Public Property Pk_EscolasMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolasMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolasMISI, value)
			End Set
		End Property

		<XmlAttribute("Cod_Escola")> _
		Public Property Cod_Escola() As Integer
			Get
				' NULL in Cod_Escola is reported as 0, so a row with no school code and a row with
				' code 0 read the same; Cod_EscolaHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Cod_Escola, value)
			End Set
		End Property

		''' <summary>
		''' This flag is derived from Cod_Escola, and XmlIgnore keeps it out of XML serialization.
		''' </summary>
		<XmlIgnore()> _
		Public Property Cod_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Escola)
				' False stores NULL. True leaves an existing value alone (e.g. 57 stays 57) and
				' writes 0 only when the column is NULL.
				If Not value Then
					SetColumnValue(Columns.Cod_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cod_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index-based lookup into the schema built in GetTableSchema; each access goes through
		''' Schema, so it also triggers that build if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolasMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys passed to GetColumnValue and SetColumnValue. They must match the
		''' ColumnName strings set in GetTableSchema; the key column is "PK_EscolasMISI" although
		''' the property is Pk_EscolasMISI.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EscolasMISI As String = "PK_EscolasMISI"
			Public Shared Cod_Escola As String = "Cod_Escola"
			Public Shared Nome As String = "Nome"
		End Structure
#End Region
	End Class
End Namespace
