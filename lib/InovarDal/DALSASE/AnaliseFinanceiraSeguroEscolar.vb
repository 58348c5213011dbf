Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_AnaliseFinanceiraSeguroEscolar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnaliseFinanceiraSeguroEscolar
		Inherits ActiveRecord(Of AnaliseFinanceiraSeguroEscolar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema before SetDefaults and MarkNew touch any column; MarkNew makes a later
		''' save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no default is applied at all; True calls ForceDefaults instead of the
		''' SetDefaults used by the parameterless constructor.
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
		''' Loads by primary key value and does not call MarkNew, so the record's state comes from
		''' LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings so the lookup matches a real column of
		''' this table.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on demand when no constructor has run yet, so shared members
				' such as CreateQuery work without an instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Skips the build once the base class reports the schema initialized, so it is built
			' and registered a single time.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_AnaliseFinanceiraSeguroEscolar", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order here gives the indexes 0 and 1 read by the typed column properties;
				' keep the two in step.
				Dim colvarPk_AnaliseFinanceiraSeguroEscolar As New TableSchema.TableColumn(schema)
				colvarPk_AnaliseFinanceiraSeguroEscolar.ColumnName = "PK_AnaliseFinanceiraSeguroEscolar"
				colvarPk_AnaliseFinanceiraSeguroEscolar.DataType = DbType.Int32
				colvarPk_AnaliseFinanceiraSeguroEscolar.MaxLength = 0
				' The database assigns this auto-increment primary key on insert.
				colvarPk_AnaliseFinanceiraSeguroEscolar.AutoIncrement = True
				colvarPk_AnaliseFinanceiraSeguroEscolar.IsNullable = False
				colvarPk_AnaliseFinanceiraSeguroEscolar.IsPrimaryKey = True
				colvarPk_AnaliseFinanceiraSeguroEscolar.IsForeignKey = False
				colvarPk_AnaliseFinanceiraSeguroEscolar.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnaliseFinanceiraSeguroEscolar)

				Dim colvarFk_AnaliseFinanceira As New TableSchema.TableColumn(schema)
				colvarFk_AnaliseFinanceira.ColumnName = "FK_AnaliseFinanceira"
				colvarFk_AnaliseFinanceira.DataType = DbType.Int32
				colvarFk_AnaliseFinanceira.MaxLength = 0
				colvarFk_AnaliseFinanceira.AutoIncrement = False
				colvarFk_AnaliseFinanceira.IsNullable = True
				colvarFk_AnaliseFinanceira.IsPrimaryKey = False
				' Nullable foreign key to S_AnaliseFinanceira; this class itself does not check
				' that the referenced row exists.
				colvarFk_AnaliseFinanceira.IsForeignKey = True
				colvarFk_AnaliseFinanceira.IsReadOnly = False
				colvarFk_AnaliseFinanceira.ForeignKeyTableName = "S_AnaliseFinanceira"
				schema.Columns.Add(colvarFk_AnaliseFinanceira)

				BaseSchema = schema
				' Registers the schema with the named provider only after BaseSchema has been set.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_AnaliseFinanceiraSeguroEscolar", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AnaliseFinanceiraSeguroEscolar")> _
		Public Property Pk_AnaliseFinanceiraSeguroEscolar() As Integer
			Get
				' Read as a plain Integer since the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_AnaliseFinanceiraSeguroEscolar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnaliseFinanceiraSeguroEscolar, value)
			End Set
		End Property

		<XmlAttribute("Fk_AnaliseFinanceira")> _
		Public Property Fk_AnaliseFinanceira() As Integer
			Get
				' A null column reads as 0, so a row without a parent looks like one pointing at
				' 0; Fk_AnaliseFinanceiraHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnaliseFinanceira)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnaliseFinanceira, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnaliseFinanceiraHasValue() As Boolean
			Get
				' Kept out of XML by XmlIgnore, so null-ness is lost when the record is serialized
				' through the Fk_AnaliseFinanceira attribute.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnaliseFinanceira) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnaliseFinanceira)
				' False stores null; True stores 0 only when the column is null, so an existing 12
				' stays 12.
				If Not value Then
					SetColumnValue(Columns.Fk_AnaliseFinanceira, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnaliseFinanceira, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AnaliseFinanceiraSeguroEscolarColumn() As TableSchema.TableColumn
			Get
				' Indexes here rely on the Columns.Add order in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnaliseFinanceiraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Present because a VB Structure needs an instance member; the shared name strings are
			''' what the accessors use.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Must match the ColumnName strings in GetTableSchema exactly, since column values are
			''' looked up by these names.
			''' </summary>
			Public Shared Pk_AnaliseFinanceiraSeguroEscolar As String = "PK_AnaliseFinanceiraSeguroEscolar"
			Public Shared Fk_AnaliseFinanceira As String = "FK_AnaliseFinanceira"
		End Structure
#End Region
	End Class
End Namespace
