Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_CargoContaGerencia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CargoContaGerencium
		Inherits ActiveRecord(Of CargoContaGerencium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record not yet stored: it builds the schema, applies defaults, then calls
		''' MarkNew. Defaults must come after the schema because they read its column definitions.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True; otherwise
		''' no defaults are set.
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
		''' Loads by PK_CargoContaGerencia. The instance is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a column name and value, for example Columns.Fk_Cargo with the key of a row in
		''' S_Cargo.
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
		''' Builds the schema on first use, so shared accessors work before any instance exists.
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
		''' Builds the five-column definition of S_CargoContaGerencia once. It has two foreign keys,
		''' to S_Cargo and S_ContaGerencia, and two nullable DateTime columns. The Add order fixes
		''' the indexes 0 to 4 used in Typed Columns.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_CargoContaGerencia", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented, non-nullable key, read without a Nullable wrapper by its
				' property.
				Dim colvarPk_CargoContaGerencia As New TableSchema.TableColumn(schema)
				colvarPk_CargoContaGerencia.ColumnName = "PK_CargoContaGerencia"
				colvarPk_CargoContaGerencia.DataType = DbType.Int32
				colvarPk_CargoContaGerencia.MaxLength = 0
				colvarPk_CargoContaGerencia.AutoIncrement = True
				colvarPk_CargoContaGerencia.IsNullable = False
				colvarPk_CargoContaGerencia.IsPrimaryKey = True
				colvarPk_CargoContaGerencia.IsForeignKey = False
				colvarPk_CargoContaGerencia.IsReadOnly = False
				schema.Columns.Add(colvarPk_CargoContaGerencia)

				' Foreign key to S_Cargo, the table described by the Cargo class. It is nullable.
				Dim colvarFk_Cargo As New TableSchema.TableColumn(schema)
				colvarFk_Cargo.ColumnName = "FK_Cargo"
				colvarFk_Cargo.DataType = DbType.Int32
				colvarFk_Cargo.MaxLength = 0
				colvarFk_Cargo.AutoIncrement = False
				colvarFk_Cargo.IsNullable = True
				colvarFk_Cargo.IsPrimaryKey = False
				colvarFk_Cargo.IsForeignKey = True
				colvarFk_Cargo.IsReadOnly = False
				colvarFk_Cargo.ForeignKeyTableName = "S_Cargo"
				schema.Columns.Add(colvarFk_Cargo)

				' Second foreign key, pointing at S_ContaGerencia. It is also nullable, so a row
				' may reference one side, both or neither.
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

				' Nullable DateTime. Its property substitutes a fixed placeholder DateTime for
				' null.
				Dim colvarInicioCargo As New TableSchema.TableColumn(schema)
				colvarInicioCargo.ColumnName = "InicioCargo"
				colvarInicioCargo.DataType = DbType.DateTime
				colvarInicioCargo.MaxLength = 0
				colvarInicioCargo.AutoIncrement = False
				colvarInicioCargo.IsNullable = True
				colvarInicioCargo.IsPrimaryKey = False
				colvarInicioCargo.IsForeignKey = False
				colvarInicioCargo.IsReadOnly = False
				schema.Columns.Add(colvarInicioCargo)

				Dim colvarTermoCargo As New TableSchema.TableColumn(schema)
				colvarTermoCargo.ColumnName = "TermoCargo"
				colvarTermoCargo.DataType = DbType.DateTime
				colvarTermoCargo.MaxLength = 0
				colvarTermoCargo.AutoIncrement = False
				colvarTermoCargo.IsNullable = True
				colvarTermoCargo.IsPrimaryKey = False
				colvarTermoCargo.IsForeignKey = False
				colvarTermoCargo.IsReadOnly = False
				schema.Columns.Add(colvarTermoCargo)

				' BaseSchema is assigned after all five columns are added. The table is then
				' registered with the SubSonicProviderSase provider under its name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_CargoContaGerencia", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so the definition exists before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CargoContaGerencia")> _
		Public Property Pk_CargoContaGerencia() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CargoContaGerencia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CargoContaGerencia, value)
			End Set
		End Property

		<XmlAttribute("Fk_Cargo")> _
		Public Property Fk_Cargo() As Integer
			Get
				' A null foreign key reads as 0. Fk_CargoHasValue distinguishes that from a stored
				' 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Cargo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Cargo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Cargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True stores 0 only when the column is null; an existing key
				' is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Cargo)
				If Not value Then
					SetColumnValue(Columns.Fk_Cargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Cargo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ContaGerencia")> _
		Public Property Fk_ContaGerencia() As Integer
			Get
				' Same null-to-0 fold as Fk_Cargo.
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
				' Example: with the column null, HasValue = True stores 0 and HasValue then reads
				' True; HasValue = False returns it to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContaGerencia)
				If Not value Then
					SetColumnValue(Columns.Fk_ContaGerencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ContaGerencia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("InicioCargo")> _
		Public Property InicioCargo() As DateTime
			Get
				' A null returns the placeholder built by New DateTime(1900, 1, 1), so callers
				' comparing dates see that value rather than a missing one. Check
				' InicioCargoHasValue first.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioCargo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.InicioCargo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property InicioCargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioCargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a null column writes the same placeholder the getter returns. From then
				' on the column holds a real value equal to it, and HasValue reads True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioCargo)
				If Not value Then
					SetColumnValue(Columns.InicioCargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.InicioCargo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("TermoCargo")> _
		Public Property TermoCargo() As DateTime
			Get
				' Same placeholder substitution as InicioCargo, so a null here is
				' indistinguishable by value from a stored placeholder.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoCargo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.TermoCargo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TermoCargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoCargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null. True fills a null column with the placeholder and leaves
				' an existing date unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoCargo)
				If Not value Then
					SetColumnValue(Columns.TermoCargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TermoCargo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema. Each accessor below depends on that
		''' insertion order.
		''' </summary>
		Public Shared ReadOnly Property Pk_CargoContaGerenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ContaGerenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property InicioCargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the last of the five columns.
		''' </summary>
		Public Shared ReadOnly Property TermoCargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings passed to GetColumnValue and SetColumnValue. Each must match the
		''' ColumnName in GetTableSchema, for example "FK_Cargo" rather than the property name
		''' Fk_Cargo.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CargoContaGerencia As String = "PK_CargoContaGerencia"
			Public Shared Fk_Cargo As String = "FK_Cargo"
			Public Shared Fk_ContaGerencia As String = "FK_ContaGerencia"
			Public Shared InicioCargo As String = "InicioCargo"
			Public Shared TermoCargo As String = "TermoCargo"
		End Structure
#End Region
	End Class
End Namespace
