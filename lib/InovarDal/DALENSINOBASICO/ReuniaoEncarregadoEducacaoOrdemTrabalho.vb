Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ReuniaoEncarregadoEducacaoOrdemTrabalho table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ReuniaoEncarregadoEducacaoOrdemTrabalho
		Inherits ActiveRecord(Of ReuniaoEncarregadoEducacaoOrdemTrabalho)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the schema, applies defaults, then marks the record as new, which is the usual
		''' way to start an item before saving it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely; ForceDefaults runs only when useDatabaseDefaults is True.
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
		''' Loads one agenda item by its key value; no MarkNew call follows the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column, e.g. Columns.Fk_ReuniaoEncarregadoEducacao, whose string must match
		''' a schema column name.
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
		''' Builds the schema on first use if BaseSchema is still empty.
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
		''' Builds the three-column schema once, while IsSchemaInitialized is false. The typed
		''' column properties read positions 0 key, 1 FK_ReuniaoEncarregadoEducacao and 2
		''' OrdemTrabalho, so the Add order must not change.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Uses the same provider name as the AddSchema registration further down.
				Dim schema As New TableSchema.Table("M_ReuniaoEncarregadoEducacaoOrdemTrabalho", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho As New TableSchema.TableColumn(schema)
				colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho.ColumnName = "PK_ReuniaoEncarregadoEducacaoOrdemTrabalho"
				colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho.DataType = DbType.Int32
				colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho.MaxLength = 0
				' The database generates this key; it is the only non-nullable column here.
				colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho.AutoIncrement = True
				colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho.IsNullable = False
				colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho.IsPrimaryKey = True
				colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho.IsForeignKey = False
				colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho.IsReadOnly = False
				schema.Columns.Add(colvarPk_ReuniaoEncarregadoEducacaoOrdemTrabalho)

				' FK_ReuniaoEncarregadoEducacao is an Int32 column with IsForeignKey False, so no
				' relationship to the meeting table is recorded in this schema.
				Dim colvarFk_ReuniaoEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarFk_ReuniaoEncarregadoEducacao.ColumnName = "FK_ReuniaoEncarregadoEducacao"
				colvarFk_ReuniaoEncarregadoEducacao.DataType = DbType.Int32
				colvarFk_ReuniaoEncarregadoEducacao.MaxLength = 0
				colvarFk_ReuniaoEncarregadoEducacao.AutoIncrement = False
				colvarFk_ReuniaoEncarregadoEducacao.IsNullable = True
				colvarFk_ReuniaoEncarregadoEducacao.IsPrimaryKey = False
				colvarFk_ReuniaoEncarregadoEducacao.IsForeignKey = False
				colvarFk_ReuniaoEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_ReuniaoEncarregadoEducacao)

				' OrdemTrabalho is a nullable Int32; its property maps null to 0.
				Dim colvarOrdemTrabalho As New TableSchema.TableColumn(schema)
				colvarOrdemTrabalho.ColumnName = "OrdemTrabalho"
				colvarOrdemTrabalho.DataType = DbType.Int32
				colvarOrdemTrabalho.MaxLength = 0
				colvarOrdemTrabalho.AutoIncrement = False
				colvarOrdemTrabalho.IsNullable = True
				colvarOrdemTrabalho.IsPrimaryKey = False
				colvarOrdemTrabalho.IsForeignKey = False
				colvarOrdemTrabalho.IsReadOnly = False
				schema.Columns.Add(colvarOrdemTrabalho)

				' Assigning BaseSchema stops the Schema property from calling SetSQLProps again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ReuniaoEncarregadoEducacaoOrdemTrabalho", schema)
			End If
		End Sub

		''' <summary>
		''' Query bound to this table, with the schema built on demand.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ReuniaoEncarregadoEducacaoOrdemTrabalho")> _
		Public Property Pk_ReuniaoEncarregadoEducacaoOrdemTrabalho() As Integer
			Get
				' Read directly as Integer, since the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ReuniaoEncarregadoEducacaoOrdemTrabalho)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ReuniaoEncarregadoEducacaoOrdemTrabalho, value)
			End Set
		End Property

		<XmlAttribute("Fk_ReuniaoEncarregadoEducacao")> _
		Public Property Fk_ReuniaoEncarregadoEducacao() As Integer
			Get
				' Null reads back as 0; Fk_ReuniaoEncarregadoEducacaoHasValue shows whether a
				' meeting is actually referenced.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReuniaoEncarregadoEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ReuniaoEncarregadoEducacao, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Setting False nulls the column; setting True stores 0 only when
		''' the column is null and otherwise changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ReuniaoEncarregadoEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReuniaoEncarregadoEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ReuniaoEncarregadoEducacao)
				If Not value Then
					SetColumnValue(Columns.Fk_ReuniaoEncarregadoEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ReuniaoEncarregadoEducacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("OrdemTrabalho")> _
		Public Property OrdemTrabalho() As Integer
			Get
				' Null reads back as 0, so a stored 0 and an unset value look the same here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.OrdemTrabalho, value)
			End Set
		End Property

		''' <summary>
		''' For example, with OrdemTrabalho null, setting True makes it 0 and HasValue True; with
		''' OrdemTrabalho 3, setting True keeps 3, and setting False makes it null.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemTrabalhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemTrabalho)
				If Not value Then
					SetColumnValue(Columns.OrdemTrabalho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdemTrabalho, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based lookups, which depend on the order the columns were added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ReuniaoEncarregadoEducacaoOrdemTrabalhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ReuniaoEncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemTrabalhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Exact database column names keyed by the property accessors; each must equal its
		''' ColumnName in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ReuniaoEncarregadoEducacaoOrdemTrabalho As String = "PK_ReuniaoEncarregadoEducacaoOrdemTrabalho"
			Public Shared Fk_ReuniaoEncarregadoEducacao As String = "FK_ReuniaoEncarregadoEducacao"
			Public Shared OrdemTrabalho As String = "OrdemTrabalho"
		End Structure
#End Region
	End Class
End Namespace
