Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoFiltros table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_TipoFiltro
		Inherits ActiveRecord(Of D_TipoFiltro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema before anything else so that SetDefaults and MarkNew act on a
		''' table definition that already exists, then flags the instance as a new record.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False no defaults are applied at all, unlike the
		''' parameterless constructor. True calls ForceDefaults in place of SetDefaults.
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
		''' Loads the row whose primary key PK_TipoFiltro equals keyID. Defaults are set first, so
		''' every column the load fills overrides them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching columnName against columnValue. columnName should be one of the
		''' strings in Columns, for example Columns.Descricao.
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
		''' column properties work even before any instance is constructed.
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
		''' The columns are built only while IsSchemaInitialized is false. The order of the Add
		''' calls fixes the indexes the typed column properties read (PK_TipoFiltro 0, Descricao 1,
		''' DeletedOn 2, DeletedBy 3), so reordering them shifts those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoFiltros", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoFiltro As New TableSchema.TableColumn(schema)
				colvarPk_TipoFiltro.ColumnName = "PK_TipoFiltro"
				colvarPk_TipoFiltro.DataType = DbType.Int32
				colvarPk_TipoFiltro.MaxLength = 0
				colvarPk_TipoFiltro.AutoIncrement = True
				colvarPk_TipoFiltro.IsNullable = False
				colvarPk_TipoFiltro.IsPrimaryKey = True
				colvarPk_TipoFiltro.IsForeignKey = False
				colvarPk_TipoFiltro.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoFiltro)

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

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' Stores the table in BaseSchema for Schema to return, and registers it with the
				' same provider under the table name given to the Table constructor.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_TipoFiltros", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query built over this table's schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoFiltro")> _
		Public Property Pk_TipoFiltro() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoFiltro)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoFiltro, value)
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

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null DeletedOn is reported as 1 January 1900, so this getter alone cannot tell
				' a null column from that date. DeletedOnHasValue makes that distinction.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True writes the 1900-01-01 placeholder only
				' when the column is null, so an existing date is left unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_TipoFiltroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared strings holding the exact column names set in GetTableSchema; for example,
		''' Pk_TipoFiltro holds "PK_TipoFiltro" with an upper-case K. The property accessors pass
		''' these strings to GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoFiltro As String = "PK_TipoFiltro"
			Public Shared Descricao As String = "Descricao"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
