Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_MotivosSumarioNaoNumerado table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MotivosSumarioNaoNumerado
		Inherits ActiveRecord(Of MotivosSumarioNaoNumerado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies SetDefaults, then calls MarkNew so that a later save inserts
		''' a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults stands in for SetDefaults. When it is
		''' False, no defaults are applied before MarkNew.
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
		''' Fetches the row whose PK_MotivosSumarioNaoNumerado equals keyID. The defaults are set
		''' first, so the loaded values replace them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is matched as a database column name, for example Columns.Designacao, against
		''' columnValue.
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
		''' Lazily builds the schema when BaseSchema is Nothing, so shared callers such as
		''' CreateQuery can use it before any instance exists.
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
			' Guarded by IsSchemaInitialized, so the three columns are built and registered with
			' the SubSonicProviderIdentificacao provider only once, however many constructors call
			' in.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_MotivosSumarioNaoNumerado", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MotivosSumarioNaoNumerado As New TableSchema.TableColumn(schema)
				colvarPk_MotivosSumarioNaoNumerado.ColumnName = "PK_MotivosSumarioNaoNumerado"
				colvarPk_MotivosSumarioNaoNumerado.DataType = DbType.Int32
				colvarPk_MotivosSumarioNaoNumerado.MaxLength = 0
				' The database generates this key on insert. It is the only non-nullable column in
				' the table.
				colvarPk_MotivosSumarioNaoNumerado.AutoIncrement = True
				colvarPk_MotivosSumarioNaoNumerado.IsNullable = False
				colvarPk_MotivosSumarioNaoNumerado.IsPrimaryKey = True
				colvarPk_MotivosSumarioNaoNumerado.IsForeignKey = False
				colvarPk_MotivosSumarioNaoNumerado.IsReadOnly = False
				schema.Columns.Add(colvarPk_MotivosSumarioNaoNumerado)

				Dim colvarAtivo As New TableSchema.TableColumn(schema)
				' This column is spelled Ativo, whereas the table above uses Activo. The names in
				' Columns must follow each table's spelling exactly.
				colvarAtivo.ColumnName = "Ativo"
				colvarAtivo.DataType = DbType.Boolean
				colvarAtivo.MaxLength = 0
				colvarAtivo.AutoIncrement = False
				colvarAtivo.IsNullable = True
				colvarAtivo.IsPrimaryKey = False
				colvarAtivo.IsForeignKey = False
				colvarAtivo.IsReadOnly = False
				schema.Columns.Add(colvarAtivo)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' The Typed Columns properties read these columns by index 0 to 2, so the Add
				' order above must be preserved.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_MotivosSumarioNaoNumerado", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MotivosSumarioNaoNumerado")> _
		Public Property Pk_MotivosSumarioNaoNumerado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MotivosSumarioNaoNumerado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MotivosSumarioNaoNumerado, value)
			End Set
		End Property

		<XmlAttribute("Ativo")> _
		Public Property Ativo() As Boolean
			Get
				' A NULL Ativo reads as False. Use AtivoHasValue to tell NULL apart from a stored
				' False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the column to NULL. True turns a NULL into a stored False. True on an
				' existing value keeps that value. Example: if Ativo holds True, setting
				' AtivoHasValue to True leaves it True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If Not value Then
					SetColumnValue(Columns.Ativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				' Designacao is returned as stored, so a NULL column gives Nothing.
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These are positional lookups: index 0 is the key, 1 is Ativo and 2 is Designacao,
		''' matching the Add calls in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_MotivosSumarioNaoNumeradoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AtivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names passed to GetColumnValue and SetColumnValue. x exists only
		''' because a Visual Basic structure needs at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MotivosSumarioNaoNumerado As String = "PK_MotivosSumarioNaoNumerado"
			Public Shared Ativo As String = "Ativo"
			Public Shared Designacao As String = "Designacao"
		End Structure
#End Region
	End Class
End Namespace
