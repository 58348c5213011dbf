Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_EmpresaTransportadora table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Empresa
		Inherits ActiveRecord(Of Empresa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record bound for S_EmpresaTransportadora: the schema is built or reused,
		''' defaults are applied, and MarkNew flags the instance as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips every default step; passing True calls ForceDefaults. SetDefaults is
		''' never called on this path.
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
		''' Loads the row whose PK_Empresa equals keyID. The schema is registered first, and MarkNew
		''' is not called.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from Columns, for example Columns.Nome, so that it matches a
		''' registered ColumnName exactly.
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
		''' <summary>
		''' Returns the cached three-column definition and builds it on first use. The typed column
		''' properties and CreateQuery both read it through here.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Guarded by IsSchemaInitialized, so the definition for S_EmpresaTransportadora is built
		''' and registered with the provider once per class.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_EmpresaTransportadora", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Empresa As New TableSchema.TableColumn(schema)
				colvarPk_Empresa.ColumnName = "PK_Empresa"
				colvarPk_Empresa.DataType = DbType.Int32
				colvarPk_Empresa.MaxLength = 0
				colvarPk_Empresa.AutoIncrement = True
				colvarPk_Empresa.IsNullable = False
				colvarPk_Empresa.IsPrimaryKey = True
				colvarPk_Empresa.IsForeignKey = False
				colvarPk_Empresa.IsReadOnly = False
				schema.Columns.Add(colvarPk_Empresa)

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

				' FK_TipoTransporte is declared with IsForeignKey False and no
				' ForeignKeyTableName, so this definition records no related table for it.
				Dim colvarFk_TipoTransporte As New TableSchema.TableColumn(schema)
				colvarFk_TipoTransporte.ColumnName = "FK_TipoTransporte"
				colvarFk_TipoTransporte.DataType = DbType.Int32
				colvarFk_TipoTransporte.MaxLength = 0
				colvarFk_TipoTransporte.AutoIncrement = False
				colvarFk_TipoTransporte.IsNullable = True
				colvarFk_TipoTransporte.IsPrimaryKey = False
				colvarFk_TipoTransporte.IsForeignKey = False
				colvarFk_TipoTransporte.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoTransporte)

				' The table is registered under "S_EmpresaTransportadora", the same name passed to
				' the TableSchema.Table constructor above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_EmpresaTransportadora", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read with GetColumnValue(Of Integer) directly: there is no NULL branch and no HasValue
		''' companion, and the schema declares this key non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Empresa")> _
		Public Property Pk_Empresa() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Empresa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Empresa, value)
			End Set
		End Property

		''' <summary>
		''' A string column is passed through as it is. It has no default mapping and no HasValue
		''' companion.
		''' </summary>
		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("Fk_TipoTransporte")> _
		Public Property Fk_TipoTransporte() As Integer
			Get
				' NULL reads as 0. Fk_TipoTransporteHasValue tells an absent value apart from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoTransporte)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoTransporte, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoTransporteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoTransporte) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only if the column is currently NULL, so an
				' existing value such as 4 is left in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoTransporte)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoTransporte, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoTransporte, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0 to 2 follow the Add order in GetTableSchema. Reordering those calls changes
		''' what these three properties return.
		''' </summary>
		Public Shared ReadOnly Property Pk_EmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoTransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The strings here, not the field names, must match the schema: "PK_Empresa" and
		''' "FK_TipoTransporte" use upper-case prefixes, while the fields use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Empresa As String = "PK_Empresa"
			Public Shared Nome As String = "Nome"
			Public Shared Fk_TipoTransporte As String = "FK_TipoTransporte"
		End Structure
#End Region
	End Class
End Namespace
