Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_DominiosParaCriteriosProfissional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DominiosParaCriteriosProfissional
		Inherits ActiveRecord(Of DominiosParaCriteriosProfissional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record not yet in the table. The schema has to be set up before SetDefaults
		''' reads column definitions, and MarkNew makes Save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, defaults come from ForceDefaults. With False, no defaults are applied and
		''' NumeroOfertaCurso and Ordem stay NULL.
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
		''' Loads the row with this key. Because it is not marked new, Save updates that row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the first match on one column, for example LoadByParam(Columns.Abreviatura,
		''' value).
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
		''' Shared access to the definition. The first call builds it, so CreateQuery and the column
		''' properties need no instance.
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
			' The definition is created only while the schema is uninitialised, so all instances
			' share one copy.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_DominiosParaCriteriosProfissional", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DominiosParaCriteriosProfissional As New TableSchema.TableColumn(schema)
				colvarPk_DominiosParaCriteriosProfissional.ColumnName = "PK_DominiosParaCriteriosProfissional"
				colvarPk_DominiosParaCriteriosProfissional.DataType = DbType.Int32
				colvarPk_DominiosParaCriteriosProfissional.MaxLength = 0
				' The database generates the key on insert.
				colvarPk_DominiosParaCriteriosProfissional.AutoIncrement = True
				colvarPk_DominiosParaCriteriosProfissional.IsNullable = False
				colvarPk_DominiosParaCriteriosProfissional.IsPrimaryKey = True
				colvarPk_DominiosParaCriteriosProfissional.IsForeignKey = False
				colvarPk_DominiosParaCriteriosProfissional.IsReadOnly = False
				schema.Columns.Add(colvarPk_DominiosParaCriteriosProfissional)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				' MaxLength 0 sets no length bound in the schema. Descricao has the same setting.
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' NumeroOfertaCurso and Ordem are nullable integers, which is why their properties
				' below come with a HasValue companion.
				Dim colvarNumeroOfertaCurso As New TableSchema.TableColumn(schema)
				colvarNumeroOfertaCurso.ColumnName = "NumeroOfertaCurso"
				colvarNumeroOfertaCurso.DataType = DbType.Int32
				colvarNumeroOfertaCurso.MaxLength = 0
				colvarNumeroOfertaCurso.AutoIncrement = False
				colvarNumeroOfertaCurso.IsNullable = True
				colvarNumeroOfertaCurso.IsPrimaryKey = False
				colvarNumeroOfertaCurso.IsForeignKey = False
				colvarNumeroOfertaCurso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroOfertaCurso)

				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				' The columns were added in order 0 to 4 (key, Abreviatura, Descricao,
				' NumeroOfertaCurso, Ordem), and the typed column properties rely on that order.
				BaseSchema = schema
				' Registered with the SubSonicProviderIdentificacao provider under the table name,
				' so lookups by D_DominiosParaCriteriosProfissional resolve here.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_DominiosParaCriteriosProfissional", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query on this table. Reading Schema builds the definition first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DominiosParaCriteriosProfissional")> _
		Public Property Pk_DominiosParaCriteriosProfissional() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DominiosParaCriteriosProfissional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DominiosParaCriteriosProfissional, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				' Strings pass through unchanged, so a NULL Abreviatura reads as Nothing.
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("NumeroOfertaCurso")> _
		Public Property NumeroOfertaCurso() As Integer
			Get
				' NULL is reported as 0, so a row with no NumeroOfertaCurso and one with 0 look
				' the same here; NumeroOfertaCursoHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any assignment stores a real value. NULL can be written back only through
				' NumeroOfertaCursoHasValue = False.
				SetColumnValue(Columns.NumeroOfertaCurso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroOfertaCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True on a NULL column writes 0, and a value already there,
				' for example 3, is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso)
				If Not value Then
					SetColumnValue(Columns.NumeroOfertaCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroOfertaCurso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' A NULL Ordem reads as 0, the same as an explicit 0. Use OrdemHasValue to tell
				' them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing stores NULL. Setting True fills 0 only when the column was NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key, the first column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_DominiosParaCriteriosProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroOfertaCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				' Columns(4) is Ordem, the fifth and last column added.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' The instance field is needed only because a VB structure must declare one. Callers
			''' use the shared column names below.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DominiosParaCriteriosProfissional As String = "PK_DominiosParaCriteriosProfissional"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared Descricao As String = "Descricao"
			Public Shared NumeroOfertaCurso As String = "NumeroOfertaCurso"
			Public Shared Ordem As String = "Ordem"
		End Structure
#End Region
	End Class
End Namespace
