Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ConvencaoMedico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConvencaoMedico
		Inherits ActiveRecord(Of ConvencaoMedico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps one row of the dbo.ConvencaoMedico table onto a SubSonic ActiveRecord that talks to
		''' the SubSonicProviderPessoal provider. Every constructor first calls SetSQLProps, which
		''' builds the column schema once and registers it with the provider. Only then does a
		''' constructor apply defaults and either mark the record new or load a row. The typed
		''' properties read and write through GetColumnValue and SetColumnValue using the names in
		''' the Columns structure. The typed column accessors pick columns by position, so the add
		''' order in GetTableSchema, those indices and those names must stay in step.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults: with True it
		''' calls ForceDefaults instead, and with False the record is marked new with no defaults
		''' applied.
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
		''' Loads the row whose PK_Convencao equals keyID and, unlike the two constructors above,
		''' does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched as a database column name, so pass one of the Columns structure
		''' strings such as Columns.Tipo.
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
		''' Builds the schema on first access, so shared callers such as CreateQuery and the typed
		''' column accessors work before any instance exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The IsSchemaInitialized check makes the schema get built and registered with the
			' provider only once for this type.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ConvencaoMedico", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Convencao As New TableSchema.TableColumn(schema)
				colvarPk_Convencao.ColumnName = "PK_Convencao"
				colvarPk_Convencao.DataType = DbType.Int32
				colvarPk_Convencao.MaxLength = 0
				colvarPk_Convencao.AutoIncrement = True
				colvarPk_Convencao.IsNullable = False
				colvarPk_Convencao.IsPrimaryKey = True
				colvarPk_Convencao.IsForeignKey = False
				colvarPk_Convencao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Convencao)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				Dim colvarConvencao As New TableSchema.TableColumn(schema)
				colvarConvencao.ColumnName = "Convencao"
				colvarConvencao.DataType = DbType.String
				colvarConvencao.MaxLength = 0
				colvarConvencao.AutoIncrement = False
				colvarConvencao.IsNullable = True
				colvarConvencao.IsPrimaryKey = False
				colvarConvencao.IsForeignKey = False
				colvarConvencao.IsReadOnly = False
				schema.Columns.Add(colvarConvencao)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ConvencaoMedico", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Convencao")> _
		Public Property Pk_Convencao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Convencao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Convencao, value)
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				' A NULL Tipo reads as 0, the same as a stored 0; only TipoHasValue tells the two
				' apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				' False writes NULL, while True writes 0 only when the column is NULL, so a stored
				' 5 stays 5.
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Convencao")> _
		Public Property Convencao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Convencao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Convencao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ConvencaoColumn() As TableSchema.TableColumn
			Get
				' Index 0 depends on PK_Convencao being the first column added in GetTableSchema;
				' indices 1 and 2 below follow the same order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ConvencaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names that the property accessors pass to GetColumnValue
		''' and SetColumnValue; PK_Convencao differs in case from the property and XML attribute
		''' name Pk_Convencao.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Convencao As String = "PK_Convencao"
			Public Shared Tipo As String = "Tipo"
			Public Shared Convencao As String = "Convencao"
		End Structure
#End Region
	End Class
End Namespace
