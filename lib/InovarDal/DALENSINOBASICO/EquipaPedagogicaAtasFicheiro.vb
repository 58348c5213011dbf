Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquipaPedagogicaAtasFicheiros table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagogicaAtasFicheiro
		Inherits ActiveRecord(Of EquipaPedagogicaAtasFicheiro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The shared schema is ensured first so that
		''' column lookups have a table to resolve against. Defaults are applied next, and MarkNew
		''' then flags the instance so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls InitSetDefaults. With False, the record gets neither the
		''' code defaults nor the database defaults before MarkNew, so its columns hold whatever the
		''' base class starts with.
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
		''' Loads the row whose primary key equals keyID. Defaults are set first and are then
		''' overwritten by the values the load reads.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name, such as the strings in Columns (for example
		''' "FK_EquipaPedagogicaAta"), not a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching any column value, because the record's
		''' columns come from the schema that GetTableSchema builds.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first shared access, so CreateQuery and the typed column accessors
		''' work before any instance has been constructed.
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
			' Once BaseSchema holds the table built below, this guard skips rebuilding it and
			' registering it with the provider again.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EquipaPedagogicaAtasFicheiros", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Columns.Add calls fixes the indexes 0, 1 and 2 that the typed
				' column accessors return. Inserting or reordering a column here shifts those
				' accessors onto the wrong columns.
				Dim colvarPk_EquipaPedagogicaAtasFicheiros As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagogicaAtasFicheiros.ColumnName = "PK_EquipaPedagogicaAtasFicheiros"
				colvarPk_EquipaPedagogicaAtasFicheiros.DataType = DbType.Int32
				colvarPk_EquipaPedagogicaAtasFicheiros.MaxLength = 0
				colvarPk_EquipaPedagogicaAtasFicheiros.AutoIncrement = True
				colvarPk_EquipaPedagogicaAtasFicheiros.IsNullable = False
				' This is the only primary key, and the database generates its value
				' (AutoIncrement), so a new row should not set Pk_EquipaPedagogicaAtasFicheiros
				' itself.
				colvarPk_EquipaPedagogicaAtasFicheiros.IsPrimaryKey = True
				colvarPk_EquipaPedagogicaAtasFicheiros.IsForeignKey = False
				colvarPk_EquipaPedagogicaAtasFicheiros.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagogicaAtasFicheiros)

				Dim colvarFk_EquipaPedagogicaAta As New TableSchema.TableColumn(schema)
				colvarFk_EquipaPedagogicaAta.ColumnName = "FK_EquipaPedagogicaAta"
				colvarFk_EquipaPedagogicaAta.DataType = DbType.Int32
				colvarFk_EquipaPedagogicaAta.MaxLength = 0
				colvarFk_EquipaPedagogicaAta.AutoIncrement = False
				' Because this column accepts NULL, its property maps NULL to 0 and has a HasValue
				' companion.
				colvarFk_EquipaPedagogicaAta.IsNullable = True
				colvarFk_EquipaPedagogicaAta.IsPrimaryKey = False
				colvarFk_EquipaPedagogicaAta.IsForeignKey = False
				colvarFk_EquipaPedagogicaAta.IsReadOnly = False
				schema.Columns.Add(colvarFk_EquipaPedagogicaAta)

				Dim colvarFk_FicheirosEquipaPedagogicaActas As New TableSchema.TableColumn(schema)
				colvarFk_FicheirosEquipaPedagogicaActas.ColumnName = "FK_FicheirosEquipaPedagogicaActas"
				colvarFk_FicheirosEquipaPedagogicaActas.DataType = DbType.Int32
				colvarFk_FicheirosEquipaPedagogicaActas.MaxLength = 0
				colvarFk_FicheirosEquipaPedagogicaActas.AutoIncrement = False
				colvarFk_FicheirosEquipaPedagogicaActas.IsNullable = True
				colvarFk_FicheirosEquipaPedagogicaActas.IsPrimaryKey = False
				colvarFk_FicheirosEquipaPedagogicaActas.IsForeignKey = False
				colvarFk_FicheirosEquipaPedagogicaActas.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheirosEquipaPedagogicaActas)

				BaseSchema = schema
				' Registers the table by name on the same provider it was created against, so
				' queries through that provider can resolve M_EquipaPedagogicaAtasFicheiros.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_EquipaPedagogicaAtasFicheiros", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquipaPedagogicaAtasFicheiros")> _
		Public Property Pk_EquipaPedagogicaAtasFicheiros() As Integer
			Get
				' There is no null handling here, because GetTableSchema declares this column
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaAtasFicheiros)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagogicaAtasFicheiros, value)
			End Set
		End Property

		<XmlAttribute("Fk_EquipaPedagogicaAta")> _
		Public Property Fk_EquipaPedagogicaAta() As Integer
			Get
				' A NULL reads as 0, so a row with NULL in FK_EquipaPedagogicaAta and a row with 0
				' look the same; check Fk_EquipaPedagogicaAtaHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaAta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EquipaPedagogicaAta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EquipaPedagogicaAtaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaAta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL,
				' so a stored 42 stays 42 and a NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaAta)
				If Not value Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaAta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaAta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_FicheirosEquipaPedagogicaActas")> _
		Public Property Fk_FicheirosEquipaPedagogicaActas() As Integer
			Get
				' NULL maps to 0 in the same way as Fk_EquipaPedagogicaAta; use the HasValue
				' property below to detect NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheirosEquipaPedagogicaActas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheirosEquipaPedagogicaActas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FicheirosEquipaPedagogicaActasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheirosEquipaPedagogicaActas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL. Setting True turns a NULL into 0 and
				' leaves an existing value untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheirosEquipaPedagogicaActas)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheirosEquipaPedagogicaActas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheirosEquipaPedagogicaActas, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EquipaPedagogicaAtasFicheirosColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the first column added in GetTableSchema, the primary key; indexes 1
				' and 2 below follow the same add order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquipaPedagogicaAtaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FicheirosEquipaPedagogicaActasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties pass to GetColumnValue and
		''' SetColumnValue. They differ in case from the property names (PK_ versus Pk_), so they
		''' must match GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance field, and none
			''' of the shown code reads this one.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EquipaPedagogicaAtasFicheiros As String = "PK_EquipaPedagogicaAtasFicheiros"
			Public Shared Fk_EquipaPedagogicaAta As String = "FK_EquipaPedagogicaAta"
			Public Shared Fk_FicheirosEquipaPedagogicaActas As String = "FK_FicheirosEquipaPedagogicaActas"
		End Structure
#End Region
	End Class
End Namespace
