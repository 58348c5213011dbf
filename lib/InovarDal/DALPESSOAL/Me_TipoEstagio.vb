Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_TipoEstagios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_TipoEstagio
		Inherits ActiveRecord(Of Me_TipoEstagio)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies defaults, then calls MarkNew, so a save of this instance
		''' inserts.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, Tipo and the key stay unset because no default step runs; with True,
		''' ForceDefaults is used.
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
		''' Loads the row keyed by PK_TipoEstagio rather than making a new record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column, using a name from Columns such as Columns.Tipo.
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
		''' Builds the schema lazily so static access works without an instance.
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
		''' Runs once while IsSchemaInitialized is false. Tipo is added first and the key second, so
		''' the key is at index 1.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_TipoEstagios", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.Int32
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				Dim colvarPk_TipoEstagio As New TableSchema.TableColumn(schema)
				colvarPk_TipoEstagio.ColumnName = "PK_TipoEstagio"
				colvarPk_TipoEstagio.DataType = DbType.Int32
				colvarPk_TipoEstagio.MaxLength = 0
				' Generated by the database on insert, so it has no useful value before the first
				' save.
				colvarPk_TipoEstagio.AutoIncrement = True
				colvarPk_TipoEstagio.IsNullable = False
				colvarPk_TipoEstagio.IsPrimaryKey = True
				colvarPk_TipoEstagio.IsForeignKey = False
				colvarPk_TipoEstagio.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoEstagio)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_TipoEstagios", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As Integer
			Get
				' NULL maps to 0, so a Tipo of 0 and an absent Tipo read the same here; check
				' TipoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML output because it only reports whether Tipo is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only if Tipo is currently NULL and otherwise
				' leaves it alone: a Tipo of 3 stays 3, and NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tipo)
				If Not value Then
					SetColumnValue(Columns.Tipo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tipo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_TipoEstagio")> _
		Public Property Pk_TipoEstagio() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoEstagio)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoEstagio, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 depends on Tipo being the first column added.
		''' </summary>
		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 depends on the key being added second.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoEstagioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names; note "PK_TipoEstagio" versus the property Pk_TipoEstagio.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Tipo As String = "Tipo"
			Public Shared Pk_TipoEstagio As String = "PK_TipoEstagio"
		End Structure
#End Region
	End Class
End Namespace
