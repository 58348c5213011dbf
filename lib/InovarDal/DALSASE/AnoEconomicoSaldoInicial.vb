Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_AnoEconomicoSaldoInicial table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnoEconomicoSaldoInicial
		Inherits ActiveRecord(Of AnoEconomicoSaldoInicial)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built first so that column lookups work,
		''' then base-class defaults are applied. MarkNew flags the row so that a later save inserts
		''' it rather than updating it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no defaults are applied at all, because SetDefaults is
		''' skipped. With True, ForceDefaults runs instead. Either way the record is marked new.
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
		''' Loads the row whose PK_AnoEconomicoSaldoInicial equals keyID. Defaults are set first and
		''' are then replaced by whatever the load fills in. Unlike the other constructors, no
		''' MarkNew call is made here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName is expected to be one of the strings in
		''' Columns, for example Columns.Fk_Sector paired with the sector key to match.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching any column. It only delegates to
		''' GetTableSchema, whose guard means the real work happens once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand if no record has been constructed yet, so that CreateQuery
		''' and the typed column accessors work without an instance.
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
			' The IsSchemaInitialized guard stops the table definition from being rebuilt and
			' registered again on every construction.
			If Not IsSchemaInitialized Then
				' The table is bound to the "SubSonicProviderSase" provider. The same name is used
				' to register the schema at the end, and the two must agree.
				Dim schema As New TableSchema.Table("S_AnoEconomicoSaldoInicial", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order: key, FK_AnoEconomico, FK_Sector, Valor. The
				' typed column accessors read them back by position 0 to 3, so reordering or
				' inserting a column here shifts those indexes.
				Dim colvarPk_AnoEconomicoSaldoInicial As New TableSchema.TableColumn(schema)
				colvarPk_AnoEconomicoSaldoInicial.ColumnName = "PK_AnoEconomicoSaldoInicial"
				colvarPk_AnoEconomicoSaldoInicial.DataType = DbType.Int32
				colvarPk_AnoEconomicoSaldoInicial.MaxLength = 0
				' The key is generated by the database on insert, so new records leave it unset.
				colvarPk_AnoEconomicoSaldoInicial.AutoIncrement = True
				colvarPk_AnoEconomicoSaldoInicial.IsNullable = False
				colvarPk_AnoEconomicoSaldoInicial.IsPrimaryKey = True
				colvarPk_AnoEconomicoSaldoInicial.IsForeignKey = False
				colvarPk_AnoEconomicoSaldoInicial.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnoEconomicoSaldoInicial)

				Dim colvarFk_AnoEconomico As New TableSchema.TableColumn(schema)
				colvarFk_AnoEconomico.ColumnName = "FK_AnoEconomico"
				colvarFk_AnoEconomico.DataType = DbType.Int32
				colvarFk_AnoEconomico.MaxLength = 0
				colvarFk_AnoEconomico.AutoIncrement = False
				colvarFk_AnoEconomico.IsNullable = True
				colvarFk_AnoEconomico.IsPrimaryKey = False
				colvarFk_AnoEconomico.IsForeignKey = True
				colvarFk_AnoEconomico.IsReadOnly = False
				' Declared as referencing S_AnoEconomico. Because it is nullable, a row may exist
				' with no year linked.
				colvarFk_AnoEconomico.ForeignKeyTableName = "S_AnoEconomico"
				schema.Columns.Add(colvarFk_AnoEconomico)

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

				' BaseSchema is assigned before registration, and it is what the Schema property
				' checks on later calls.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_AnoEconomicoSaldoInicial", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnoEconomicoSaldoInicial")> _
		Public Property Pk_AnoEconomicoSaldoInicial() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AnoEconomicoSaldoInicial)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnoEconomicoSaldoInicial, value)
			End Set
		End Property

		<XmlAttribute("Fk_AnoEconomico")> _
		Public Property Fk_AnoEconomico() As Integer
			Get
				' A database NULL reads as 0, which cannot be told apart from a stored 0 here;
				' Fk_AnoEconomicoHasValue separates the two.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEconomico)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEconomico, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML serialization, so only the value attribute is written, and a NULL column
		''' serializes as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoEconomicoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEconomico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is
				' currently NULL, so an existing value such as 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEconomico)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEconomico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEconomico, 0)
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

		<XmlAttribute("Valor")> _
		Public Property Valor() As Decimal
			Get
				' Example: for a row with Valor NULL, this returns 0 while ValorHasValue returns
				' False.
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
		Public Shared ReadOnly Property Pk_AnoEconomicoSaldoInicialColumn() As TableSchema.TableColumn
			Get
				' A positional lookup that relies on the order columns were added in
				' GetTableSchema: index 0 is the key and index 3 is Valor.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoEconomicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member; this field
			''' exists only for that, and the shared strings carry the meaning.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are the exact database column names passed to GetColumnValue and
			''' SetColumnValue. Each must match the ColumnName given in GetTableSchema.
			''' </summary>
			Public Shared Pk_AnoEconomicoSaldoInicial As String = "PK_AnoEconomicoSaldoInicial"
			Public Shared Fk_AnoEconomico As String = "FK_AnoEconomico"
			Public Shared Fk_Sector As String = "FK_Sector"
			Public Shared Valor As String = "Valor"
		End Structure
#End Region
	End Class
End Namespace
