Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_FolhaCofreEntrada table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FolhaCofreEntrada
		Inherits ActiveRecord(Of FolhaCofreEntrada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Makes sure the shared schema is ready, applies defaults through InitSetDefaults, then
		''' marks the instance as new. The order keeps defaults from being set before the column
		''' definitions exist.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Takes a different path from the parameterless constructor: InitSetDefaults is skipped.
		''' Only ForceDefaults runs, and only when useDatabaseDefaults is True. With False the new
		''' record starts with no defaults set.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The only caller of SetDefaults in this class. It is used by the parameterless, key and
		''' column constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Populates the instance from the row whose primary key equals keyID. There is no MarkNew
		''' call on this path. Defaults are applied before LoadByKey runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads using one column name and value. Passing a Columns string, such as
		''' Columns.Fk_Sector ("FK_Sector"), keeps the name in step with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor so the table definition is in place before any
		''' column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is Nothing. Shared callers such as
		''' CreateQuery or ValorColumn do not need an instance to exist first.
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
		''' Runs its body only while IsSchemaInitialized is false. It defines six columns, assigns
		''' the result to BaseSchema, and registers it under "S_FolhaCofreEntrada" with the provider
		''' it was created for. The typed column properties depend on the Add order here: index 0 is
		''' PK_FolhaCofreEntrada and index 5 is Valor.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_FolhaCofreEntrada", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Only this column is the primary key, auto-incremented and non-nullable. Every
				' other column in the table accepts null.
				Dim colvarPk_FolhaCofreEntrada As New TableSchema.TableColumn(schema)
				colvarPk_FolhaCofreEntrada.ColumnName = "PK_FolhaCofreEntrada"
				colvarPk_FolhaCofreEntrada.DataType = DbType.Int32
				colvarPk_FolhaCofreEntrada.MaxLength = 0
				colvarPk_FolhaCofreEntrada.AutoIncrement = True
				colvarPk_FolhaCofreEntrada.IsNullable = False
				colvarPk_FolhaCofreEntrada.IsPrimaryKey = True
				colvarPk_FolhaCofreEntrada.IsForeignKey = False
				colvarPk_FolhaCofreEntrada.IsReadOnly = False
				schema.Columns.Add(colvarPk_FolhaCofreEntrada)

				' The three FK_ columns record their target tables in ForeignKeyTableName:
				' F_FolhaCofreMovimento, E_Sector and S_TipoMovimentoFolhaCofre.
				Dim colvarFk_FolhaCofreMovimento As New TableSchema.TableColumn(schema)
				colvarFk_FolhaCofreMovimento.ColumnName = "FK_FolhaCofreMovimento"
				colvarFk_FolhaCofreMovimento.DataType = DbType.Int32
				colvarFk_FolhaCofreMovimento.MaxLength = 0
				colvarFk_FolhaCofreMovimento.AutoIncrement = False
				colvarFk_FolhaCofreMovimento.IsNullable = True
				colvarFk_FolhaCofreMovimento.IsPrimaryKey = False
				colvarFk_FolhaCofreMovimento.IsForeignKey = True
				colvarFk_FolhaCofreMovimento.IsReadOnly = False
				colvarFk_FolhaCofreMovimento.ForeignKeyTableName = "F_FolhaCofreMovimento"
				schema.Columns.Add(colvarFk_FolhaCofreMovimento)

				Dim colvarFk_Sector As New TableSchema.TableColumn(schema)
				colvarFk_Sector.ColumnName = "FK_Sector"
				colvarFk_Sector.DataType = DbType.Int32
				colvarFk_Sector.MaxLength = 0
				colvarFk_Sector.AutoIncrement = False
				colvarFk_Sector.IsNullable = True
				colvarFk_Sector.IsPrimaryKey = False
				colvarFk_Sector.IsForeignKey = True
				colvarFk_Sector.IsReadOnly = False
				colvarFk_Sector.ForeignKeyTableName = "E_Sector"
				schema.Columns.Add(colvarFk_Sector)

				Dim colvarFk_TipoMovimentoFolhaCofre As New TableSchema.TableColumn(schema)
				colvarFk_TipoMovimentoFolhaCofre.ColumnName = "FK_TipoMovimentoFolhaCofre"
				colvarFk_TipoMovimentoFolhaCofre.DataType = DbType.Int32
				colvarFk_TipoMovimentoFolhaCofre.MaxLength = 0
				colvarFk_TipoMovimentoFolhaCofre.AutoIncrement = False
				colvarFk_TipoMovimentoFolhaCofre.IsNullable = True
				colvarFk_TipoMovimentoFolhaCofre.IsPrimaryKey = False
				colvarFk_TipoMovimentoFolhaCofre.IsForeignKey = True
				colvarFk_TipoMovimentoFolhaCofre.IsReadOnly = False
				colvarFk_TipoMovimentoFolhaCofre.ForeignKeyTableName = "S_TipoMovimentoFolhaCofre"
				schema.Columns.Add(colvarFk_TipoMovimentoFolhaCofre)

				' NProp is a plain nullable Int32 with no foreign key. Its property still follows
				' the zero-plus-HasValue pattern.
				Dim colvarNProp As New TableSchema.TableColumn(schema)
				colvarNProp.ColumnName = "NProp"
				colvarNProp.DataType = DbType.Int32
				colvarNProp.MaxLength = 0
				colvarNProp.AutoIncrement = False
				colvarNProp.IsNullable = True
				colvarNProp.IsPrimaryKey = False
				colvarNProp.IsForeignKey = False
				colvarNProp.IsReadOnly = False
				schema.Columns.Add(colvarNProp)

				' Valor is the only Decimal column. Its property and HasValue flag use Nullable(Of
				' Decimal) instead of Nullable(Of Integer).
				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Decimal
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' Setting BaseSchema here is what the Schema property tests, so later accesses
				' return this same definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_FolhaCofreEntrada", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query bound to this table's schema. It reads through Schema, so calling it
		''' before any constructor still builds the definition.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read without a Nullable wrapper, because the key column is declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_FolhaCofreEntrada")> _
		Public Property Pk_FolhaCofreEntrada() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FolhaCofreEntrada)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FolhaCofreEntrada, value)
			End Set
		End Property

		''' <summary>
		''' Returns 0 when FK_FolhaCofreMovimento is null. Fk_FolhaCofreMovimentoHasValue is the way
		''' to tell a missing link from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_FolhaCofreMovimento")> _
		Public Property Fk_FolhaCofreMovimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FolhaCofreMovimento, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML output. Assigning False nulls the column. Assigning True writes 0 only
		''' if the column is null, and otherwise leaves the current value untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FolhaCofreMovimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento)
				If Not value Then
					SetColumnValue(Columns.Fk_FolhaCofreMovimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FolhaCofreMovimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sector")> _
		Public Property Fk_Sector() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sector, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SectorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sector)
				If Not value Then
					SetColumnValue(Columns.Fk_Sector, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sector, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as the other foreign keys: a null becomes 0 on read, and any assignment
		''' stores a non-null value.
		''' </summary>
		<XmlAttribute("Fk_TipoMovimentoFolhaCofre")> _
		Public Property Fk_TipoMovimentoFolhaCofre() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoMovimentoFolhaCofre)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoMovimentoFolhaCofre, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoMovimentoFolhaCofreHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoMovimentoFolhaCofre) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoMovimentoFolhaCofre)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoMovimentoFolhaCofre, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoMovimentoFolhaCofre, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NProp returns 0 for null. A record whose NProp was never set therefore reads the same as
		''' one set to 0.
		''' </summary>
		<XmlAttribute("NProp")> _
		Public Property NProp() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NProp)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NProp, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NPropHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NProp) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NProp)
				If Not value Then
					SetColumnValue(Columns.NProp, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NProp, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null maps to 0. For example, a row with Valor null gives Valor = 0 and ValorHasValue =
		''' False, while a stored 0.00 gives Valor = 0 and ValorHasValue = True.
		''' </summary>
		<XmlAttribute("Valor")> _
		Public Property Valor() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		''' <summary>
		''' False clears Valor to null. True fills a null with 0 but keeps an existing amount such
		''' as 12.50 unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns columns by position in Schema.Columns, so each index must match the Add order in
		''' GetTableSchema. Adding a column anywhere but the end would misalign every later
		''' accessor.
		''' </summary>
		Public Shared ReadOnly Property Pk_FolhaCofreEntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolhaCofreMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoMovimentoFolhaCofreColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NPropColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared name strings used by every property accessor. Each must match a ColumnName in
		''' GetTableSchema exactly; for example, Fk_TipoMovimentoFolhaCofre holds
		''' "FK_TipoMovimentoFolhaCofre".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic Structure needs at least one instance member. Nothing
			''' in this class reads it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FolhaCofreEntrada As String = "PK_FolhaCofreEntrada"
			Public Shared Fk_FolhaCofreMovimento As String = "FK_FolhaCofreMovimento"
			Public Shared Fk_Sector As String = "FK_Sector"
			Public Shared Fk_TipoMovimentoFolhaCofre As String = "FK_TipoMovimentoFolhaCofre"
			Public Shared NProp As String = "NProp"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
