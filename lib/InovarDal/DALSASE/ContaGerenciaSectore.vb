Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ContaGerenciaSectores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ContaGerenciaSectore
		Inherits ActiveRecord(Of ContaGerenciaSectore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The schema comes first so that defaults and column lookups have a
		''' table definition to work against. Defaults come next, and MarkNew comes last so that a
		''' later save treats this instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs here, but
		''' the record is still marked new.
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
		''' Loads the row whose PK_ContaGerenciaSectores equals keyID. Defaults are applied before
		''' LoadByKey runs, and this constructor does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Works like the key constructor but matches on a column given by name; the Columns
		''' structure holds names that agree with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, and so does Schema, so the table definition exists
		''' before any instance reads or writes a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members such as CreateQuery and the typed
		''' column accessors work without constructing a record.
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
			' The IsSchemaInitialized guard stops the column list from being rebuilt and
			' re-registered with the provider on later calls.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ContaGerenciaSectores", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order: key, foreign key, then ModifiedOn. The typed
				' column accessors below read them by index 0 to 2, so reordering these blocks
				' changes what those accessors return.
				Dim colvarPk_ContaGerenciaSectores As New TableSchema.TableColumn(schema)
				colvarPk_ContaGerenciaSectores.ColumnName = "PK_ContaGerenciaSectores"
				colvarPk_ContaGerenciaSectores.DataType = DbType.Int32
				colvarPk_ContaGerenciaSectores.MaxLength = 0
				colvarPk_ContaGerenciaSectores.AutoIncrement = True
				colvarPk_ContaGerenciaSectores.IsNullable = False
				colvarPk_ContaGerenciaSectores.IsPrimaryKey = True
				colvarPk_ContaGerenciaSectores.IsForeignKey = False
				colvarPk_ContaGerenciaSectores.IsReadOnly = False
				schema.Columns.Add(colvarPk_ContaGerenciaSectores)

				Dim colvarFk_ContaGerencia As New TableSchema.TableColumn(schema)
				colvarFk_ContaGerencia.ColumnName = "FK_ContaGerencia"
				colvarFk_ContaGerencia.DataType = DbType.Int32
				colvarFk_ContaGerencia.MaxLength = 0
				colvarFk_ContaGerencia.AutoIncrement = False
				colvarFk_ContaGerencia.IsNullable = True
				colvarFk_ContaGerencia.IsPrimaryKey = False
				colvarFk_ContaGerencia.IsForeignKey = True
				colvarFk_ContaGerencia.IsReadOnly = False
				colvarFk_ContaGerencia.ForeignKeyTableName = "S_ContaGerencia"
				schema.Columns.Add(colvarFk_ContaGerencia)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' BaseSchema is assigned, and the schema registered with the provider under the
				' table name, only after all three columns are in place.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ContaGerenciaSectores", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ContaGerenciaSectores")> _
		Public Property Pk_ContaGerenciaSectores() As Integer
			Get
				' The key is read as a plain Integer with no null handling, because the column is
				' declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ContaGerenciaSectores)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ContaGerenciaSectores, value)
			End Set
		End Property

		<XmlAttribute("Fk_ContaGerencia")> _
		Public Property Fk_ContaGerencia() As Integer
			Get
				' A null FK_ContaGerencia reads as 0, so this property cannot tell null from a
				' stored 0; Fk_ContaGerenciaHasValue does that.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContaGerencia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ContaGerencia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ContaGerenciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContaGerencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes Nothing to the column. Setting True writes 0 only when the
				' column is currently null and leaves an existing value alone. Example: a stored 7
				' set to True stays 7; a null set to True becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContaGerencia)
				If Not value Then
					SetColumnValue(Columns.Fk_ContaGerencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ContaGerencia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Null reads as 1 January 1900; ModifiedOnHasValue tells a real value apart from
				' null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as Fk_ContaGerenciaHasValue, with 1 January 1900 written
				' when True is set on a null column.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ContaGerenciaSectoresColumn() As TableSchema.TableColumn
			Get
				' Index 0 relies on the order in which GetTableSchema adds the columns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ContaGerenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds shared column-name strings used as keys by GetColumnValue and SetColumnValue, so
		''' that property code and schema agree on spelling.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ContaGerenciaSectores As String = "PK_ContaGerenciaSectores"
			Public Shared Fk_ContaGerencia As String = "FK_ContaGerencia"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
