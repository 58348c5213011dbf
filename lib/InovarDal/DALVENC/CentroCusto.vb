Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the CentroCustos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CentroCusto
		Inherits ActiveRecord(Of CentroCusto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new, unsaved record. The table schema is registered first so the default and
		''' column-value calls that follow can find the column list. Defaults are then applied, and
		''' the record is flagged as new so that a later save inserts a row rather than updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this path never calls SetDefaults. With
		''' useDatabaseDefaults False no defaults are applied at all; with True, ForceDefaults is
		''' used instead.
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
		''' Loads an existing row by primary key, which here is PK_CentroCusto. MarkNew is not
		''' called on this path, so the record is not flagged as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column matches columnValue. columnName should be one of the
		''' strings in Columns so that it matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, so the schema always exists
		''' by the time the base class reads or writes a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets static members such as CreateQuery
		''' and the typed column accessors work before any instance has been constructed.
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
		''' The IsSchemaInitialized guard makes the build happen only once. The order in which
		''' columns are added fixes their indexes (Codigo 0, Descricao 1, PK_CentroCusto 2). The
		''' typed column accessors below read by those positions, so any reordering here must be
		''' matched there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("CentroCustos", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarPk_CentroCusto As New TableSchema.TableColumn(schema)
				colvarPk_CentroCusto.ColumnName = "PK_CentroCusto"
				colvarPk_CentroCusto.DataType = DbType.Int32
				colvarPk_CentroCusto.MaxLength = 0
				colvarPk_CentroCusto.AutoIncrement = True
				colvarPk_CentroCusto.IsNullable = False
				' This is the only column flagged as primary key, so key lookups such as the keyID
				' constructor match against it. It is also the only column that is
				' auto-incremented and not nullable.
				colvarPk_CentroCusto.IsPrimaryKey = True
				colvarPk_CentroCusto.IsForeignKey = False
				colvarPk_CentroCusto.IsReadOnly = False
				schema.Columns.Add(colvarPk_CentroCusto)

				BaseSchema = schema
				' Registers the schema under the same provider name that DB.Provider looks up, so
				' table queries and DB.Select share one provider.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("CentroCustos", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query over this table's schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		''' <summary>
		''' The XML attribute takes the property spelling Pk_CentroCusto, while the database column,
		''' as held in Columns, is PK_CentroCusto.
		''' </summary>
		<XmlAttribute("Pk_CentroCusto")> _
		Public Property Pk_CentroCusto() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CentroCusto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CentroCusto, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_CentroCustoColumn() As TableSchema.TableColumn
			Get
				' Index 2 holds only while PK_CentroCusto is the third column added in
				' GetTableSchema.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column-name strings passed to GetColumnValue and SetColumnValue. Each must
		''' equal a ColumnName set in GetTableSchema for the lookup to match.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Codigo As String = "Codigo"
			Public Shared Descricao As String = "Descricao"
			Public Shared Pk_CentroCusto As String = "PK_CentroCusto"
		End Structure
#End Region
	End Class
End Namespace
