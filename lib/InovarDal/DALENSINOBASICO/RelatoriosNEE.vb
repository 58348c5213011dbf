Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_RelatoriosNEE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RelatoriosNEE
		Inherits ActiveRecord(Of RelatoriosNEE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema first, then applies defaults, then flags the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' No SetDefaults call here. False leaves the record without defaults; True applies
		''' ForceDefaults instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless, key and column constructors only.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Applies defaults, then loads the row with the given key over them. No MarkNew call
		''' follows.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Use a Columns string such as Columns.Fk_ProcessoNEE for columnName so it matches a
		''' registered column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before any column value is read
		''' or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first read if BaseSchema is still unset, so static callers need no
		''' instance.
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
		''' Only the first call, before IsSchemaInitialized reports True, builds the four columns
		''' and registers the table.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("A_RelatoriosNEE", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order gives the typed column indexes: PK_RelatorioNEE 0, DataRelatorio
				' 1, FK_ProcessoNEE 2, Relatorio 3.
				Dim colvarPk_RelatorioNEE As New TableSchema.TableColumn(schema)
				colvarPk_RelatorioNEE.ColumnName = "PK_RelatorioNEE"
				colvarPk_RelatorioNEE.DataType = DbType.Int32
				colvarPk_RelatorioNEE.MaxLength = 0
				colvarPk_RelatorioNEE.AutoIncrement = True
				colvarPk_RelatorioNEE.IsNullable = False
				colvarPk_RelatorioNEE.IsPrimaryKey = True
				colvarPk_RelatorioNEE.IsForeignKey = False
				colvarPk_RelatorioNEE.IsReadOnly = False
				schema.Columns.Add(colvarPk_RelatorioNEE)

				Dim colvarDataRelatorio As New TableSchema.TableColumn(schema)
				colvarDataRelatorio.ColumnName = "DataRelatorio"
				colvarDataRelatorio.DataType = DbType.DateTime
				colvarDataRelatorio.MaxLength = 0
				colvarDataRelatorio.AutoIncrement = False
				colvarDataRelatorio.IsNullable = True
				colvarDataRelatorio.IsPrimaryKey = False
				colvarDataRelatorio.IsForeignKey = False
				colvarDataRelatorio.IsReadOnly = False
				schema.Columns.Add(colvarDataRelatorio)

				' Nullable integer; its property maps NULL to 0 and has a HasValue companion.
				Dim colvarFk_ProcessoNEE As New TableSchema.TableColumn(schema)
				colvarFk_ProcessoNEE.ColumnName = "FK_ProcessoNEE"
				colvarFk_ProcessoNEE.DataType = DbType.Int32
				colvarFk_ProcessoNEE.MaxLength = 0
				colvarFk_ProcessoNEE.AutoIncrement = False
				colvarFk_ProcessoNEE.IsNullable = True
				colvarFk_ProcessoNEE.IsPrimaryKey = False
				colvarFk_ProcessoNEE.IsForeignKey = False
				colvarFk_ProcessoNEE.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProcessoNEE)

				' Relatorio is the only string column and has no HasValue companion.
				Dim colvarRelatorio As New TableSchema.TableColumn(schema)
				colvarRelatorio.ColumnName = "Relatorio"
				colvarRelatorio.DataType = DbType.String
				colvarRelatorio.MaxLength = 0
				colvarRelatorio.AutoIncrement = False
				colvarRelatorio.IsNullable = True
				colvarRelatorio.IsPrimaryKey = False
				colvarRelatorio.IsForeignKey = False
				colvarRelatorio.IsReadOnly = False
				schema.Columns.Add(colvarRelatorio)

				' BaseSchema is what Schema tests; AddSchema registers the table with the same
				' provider used to build it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_RelatoriosNEE", schema)
			End If
		End Sub

		''' <summary>
		''' Calls Schema, not BaseSchema, so this works even when no record has been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The non-nullable, database-generated key is read straight as Integer.
		''' </summary>
		<XmlAttribute("Pk_RelatorioNEE")> _
		Public Property Pk_RelatorioNEE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RelatorioNEE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RelatorioNEE, value)
			End Set
		End Property

		''' <summary>
		''' A NULL date reads as 1 January 1900, the same as a stored 1900-01-01;
		''' DataRelatorioHasValue separates the two.
		''' </summary>
		<XmlAttribute("DataRelatorio")> _
		Public Property DataRelatorio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataRelatorio, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL. True fills a NULL with 1900-01-01 and leaves any real date unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataRelatorioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorio)
				If Not value Then
					SetColumnValue(Columns.DataRelatorio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataRelatorio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Because the setter always writes a number, only Fk_ProcessoNEEHasValue
		''' can clear the column.
		''' </summary>
		<XmlAttribute("Fk_ProcessoNEE")> _
		Public Property Fk_ProcessoNEE() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProcessoNEE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProcessoNEE, value)
			End Set
		End Property

		''' <summary>
		''' Writing True on an existing value such as 9 keeps 9; only a NULL becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProcessoNEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProcessoNEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProcessoNEE)
				If Not value Then
					SetColumnValue(Columns.Fk_ProcessoNEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProcessoNEE, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns the stored text unchanged, with no default substituted.
		''' </summary>
		<XmlAttribute("Relatorio")> _
		Public Property Relatorio() As String
			Get
				Return GetColumnValue(Of String)(Columns.Relatorio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Relatorio, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup tied to the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_RelatorioNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataRelatorioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProcessoNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the last column, Relatorio, for as long as nothing is inserted before it.
		''' </summary>
		Public Shared ReadOnly Property RelatorioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Keys for GetColumnValue and SetColumnValue. Each string must equal the ColumnName set in
		''' GetTableSchema, in the schema's spelling (PK_, FK_).
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member; this one serves only
			''' that purpose.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RelatorioNEE As String = "PK_RelatorioNEE"
			Public Shared DataRelatorio As String = "DataRelatorio"
			Public Shared Fk_ProcessoNEE As String = "FK_ProcessoNEE"
			Public Shared Relatorio As String = "Relatorio"
		End Structure
#End Region
	End Class
End Namespace
