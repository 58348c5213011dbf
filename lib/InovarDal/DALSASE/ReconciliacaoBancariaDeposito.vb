Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ReconciliacaoBancariaDeposito table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ReconciliacaoBancariaDeposito
		Inherits ActiveRecord(Of ReconciliacaoBancariaDeposito)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The shared schema is built first so that
		''' SetDefaults and MarkNew have column metadata to work with. The record is then flagged
		''' new, so a later save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips SetDefaults. Defaults are applied
		''' through ForceDefaults only when useDatabaseDefaults is True, so passing False leaves
		''' every column unset.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the base SetDefaults call used by the constructors that apply defaults; the
		''' useDatabaseDefaults constructor does not go through it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. Defaults are applied first, and LoadByKey then
		''' replaces the column values with the stored ones.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column, where columnName is expected to match one of the names
		''' held in Columns, such as Columns.Deposito.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor and by Schema, so the table metadata is in
		''' place before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared callers such as CreateQuery and the typed
		''' column accessors work before any instance has been constructed.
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
		''' The IsSchemaInitialized guard means the schema is built once per table. Afterwards
		''' BaseSchema holds the result, and the same object is registered with the
		''' "SubSonicProviderSase" provider under the table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ReconciliacaoBancariaDeposito", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column accessors below read
				' them by position, so inserting, removing or reordering a column here shifts
				' every index after it.
				Dim colvarPk_ReconciliacaoBancariaDeposito As New TableSchema.TableColumn(schema)
				colvarPk_ReconciliacaoBancariaDeposito.ColumnName = "PK_ReconciliacaoBancariaDeposito"
				colvarPk_ReconciliacaoBancariaDeposito.DataType = DbType.Int32
				colvarPk_ReconciliacaoBancariaDeposito.MaxLength = 0
				' The key is auto-incremented and not nullable, so it is described as a value
				' generated by the database rather than one the caller supplies on insert.
				colvarPk_ReconciliacaoBancariaDeposito.AutoIncrement = True
				colvarPk_ReconciliacaoBancariaDeposito.IsNullable = False
				colvarPk_ReconciliacaoBancariaDeposito.IsPrimaryKey = True
				colvarPk_ReconciliacaoBancariaDeposito.IsForeignKey = False
				colvarPk_ReconciliacaoBancariaDeposito.IsReadOnly = False
				schema.Columns.Add(colvarPk_ReconciliacaoBancariaDeposito)

				Dim colvarDeposito As New TableSchema.TableColumn(schema)
				colvarDeposito.ColumnName = "Deposito"
				colvarDeposito.DataType = DbType.Decimal
				colvarDeposito.MaxLength = 0
				colvarDeposito.AutoIncrement = False
				colvarDeposito.IsNullable = True
				colvarDeposito.IsPrimaryKey = False
				colvarDeposito.IsForeignKey = False
				colvarDeposito.IsReadOnly = False
				schema.Columns.Add(colvarDeposito)

				Dim colvarFk_ReconciliacaoBancaria As New TableSchema.TableColumn(schema)
				colvarFk_ReconciliacaoBancaria.ColumnName = "FK_ReconciliacaoBancaria"
				colvarFk_ReconciliacaoBancaria.DataType = DbType.Int32
				colvarFk_ReconciliacaoBancaria.MaxLength = 0
				colvarFk_ReconciliacaoBancaria.AutoIncrement = False
				colvarFk_ReconciliacaoBancaria.IsNullable = True
				colvarFk_ReconciliacaoBancaria.IsPrimaryKey = False
				' The foreign key points at S_ReconciliacaoBancaria, yet the column stays
				' nullable, so a deposit row may exist with no parent reconciliation.
				colvarFk_ReconciliacaoBancaria.IsForeignKey = True
				colvarFk_ReconciliacaoBancaria.IsReadOnly = False
				colvarFk_ReconciliacaoBancaria.ForeignKeyTableName = "S_ReconciliacaoBancaria"
				schema.Columns.Add(colvarFk_ReconciliacaoBancaria)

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

				' BaseSchema is assigned only after all five columns are added, so the schema
				' handed out by Schema is complete once assigned.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ReconciliacaoBancariaDeposito", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema, building the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ReconciliacaoBancariaDeposito")> _
		Public Property Pk_ReconciliacaoBancariaDeposito() As Integer
			Get
				' Read without a Nullable wrapper because the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ReconciliacaoBancariaDeposito)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ReconciliacaoBancariaDeposito, value)
			End Set
		End Property

		<XmlAttribute("Deposito")> _
		Public Property Deposito() As Decimal
			Get
				' A null Deposito is reported as 0, so this getter alone cannot tell a stored zero
				' from a missing value; DepositoHasValue makes that distinction.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Deposito)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Deposito, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DepositoHasValue() As Boolean
			Get
				' Checks the raw nullable value, so it ignores the 0 fallback that Deposito
				' applies.
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Deposito) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes a database null. Setting True fills a null with 0 and
				' leaves an existing value untouched. For example, with Deposito null,
				' DepositoHasValue = True stores 0, while with Deposito at 150.25 it keeps 150.25.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Deposito)
				If Not value Then
					SetColumnValue(Columns.Deposito, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Deposito, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ReconciliacaoBancaria")> _
		Public Property Fk_ReconciliacaoBancaria() As Integer
			Get
				' A null foreign key reads as 0, which looks like a key value; check
				' Fk_ReconciliacaoBancariaHasValue before treating it as a link.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReconciliacaoBancaria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ReconciliacaoBancaria, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ReconciliacaoBancariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReconciliacaoBancaria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReconciliacaoBancaria)
				If Not value Then
					SetColumnValue(Columns.Fk_ReconciliacaoBancaria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ReconciliacaoBancaria, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A null ModifiedOn reads back as 1 January 1900 instead of failing. The HasValue
				' setter below uses the same date when turning a null into a value.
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
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Valor")> _
		Public Property Valor() As Decimal
			Get
				' Follows the same null-to-zero rule as Deposito, so a null Valor and a stored 0
				' both read as 0.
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
		''' Indexes 0 to 4 follow the order in which GetTableSchema adds the columns; the key was
		''' added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_ReconciliacaoBancariaDepositoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DepositoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ReconciliacaoBancariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Valor was the fifth column added, hence index 4.
		''' </summary>
		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names used by every property accessor. A VB structure
		''' needs at least one instance field, which x supplies.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ReconciliacaoBancariaDeposito As String = "PK_ReconciliacaoBancariaDeposito"
			Public Shared Deposito As String = "Deposito"
			Public Shared Fk_ReconciliacaoBancaria As String = "FK_ReconciliacaoBancaria"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
