Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Preferencia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Preferencium
		Inherits ActiveRecord(Of Preferencium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a fresh row. It builds or reuses the shared schema first,
		''' because SetDefaults and MarkNew need the column list. It then applies the code-side
		''' defaults and flags the record as new, so that saving it inserts a row instead of
		''' updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, InitSetDefaults is skipped and no defaults are
		''' applied at all. When it is True, ForceDefaults runs in place of SetDefaults. In both
		''' cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so that the loading constructors also start from defaults, which the
		''' load then overwrites column by column.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key value. MarkNew is not called here, so the record's
		''' new or loaded state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matched by one column name and value. columnName is expected to be one of
		''' the Columns strings below, for example Columns.NumeroPreferencia.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through this shared step, so the table
		''' definition exists before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. Later calls return the cached BaseSchema
		''' without rebuilding it.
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
		''' Builds the D_Preferencia definition only while IsSchemaInitialized is false. It then
		''' registers the definition with the SubSonicProviderIdentificacao provider, so queries for
		''' "D_Preferencia" resolve to these four columns.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Preferencia", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes each column's index: PK_Preferencia 0,
				' FK_Inscricoes_Seriacao 1, FK_UnidadeFormacaoCurtaDuracao_Seriacao 2,
				' NumeroPreferencia 3. The typed column properties below depend on this order.
				Dim colvarPk_Preferencia As New TableSchema.TableColumn(schema)
				colvarPk_Preferencia.ColumnName = "PK_Preferencia"
				colvarPk_Preferencia.DataType = DbType.Int32
				colvarPk_Preferencia.MaxLength = 0
				' The key is generated by the database and declared not nullable, so a new record
				' gets its value on insert.
				colvarPk_Preferencia.AutoIncrement = True
				colvarPk_Preferencia.IsNullable = False
				colvarPk_Preferencia.IsPrimaryKey = True
				colvarPk_Preferencia.IsForeignKey = False
				colvarPk_Preferencia.IsReadOnly = False
				schema.Columns.Add(colvarPk_Preferencia)

				Dim colvarFk_Inscricoes_Seriacao As New TableSchema.TableColumn(schema)
				colvarFk_Inscricoes_Seriacao.ColumnName = "FK_Inscricoes_Seriacao"
				colvarFk_Inscricoes_Seriacao.DataType = DbType.Int32
				colvarFk_Inscricoes_Seriacao.MaxLength = 0
				colvarFk_Inscricoes_Seriacao.AutoIncrement = False
				colvarFk_Inscricoes_Seriacao.IsNullable = True
				colvarFk_Inscricoes_Seriacao.IsPrimaryKey = False
				colvarFk_Inscricoes_Seriacao.IsForeignKey = True
				colvarFk_Inscricoes_Seriacao.IsReadOnly = False
				' ForeignKeyTableName records the referenced table for this nullable link. The
				' next link column follows the same pattern with its own table.
				colvarFk_Inscricoes_Seriacao.ForeignKeyTableName = "D_Inscricoes_Seriacao"
				schema.Columns.Add(colvarFk_Inscricoes_Seriacao)

				Dim colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao As New TableSchema.TableColumn(schema)
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.ColumnName = "FK_UnidadeFormacaoCurtaDuracao_Seriacao"
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.DataType = DbType.Int32
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.MaxLength = 0
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.AutoIncrement = False
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.IsNullable = True
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.IsPrimaryKey = False
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.IsForeignKey = True
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.IsReadOnly = False
				colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao.ForeignKeyTableName = "D_UnidadeFormacaoCurtaDuracao_Seriacao"
				schema.Columns.Add(colvarFk_UnidadeFormacaoCurtaDuracao_Seriacao)

				Dim colvarNumeroPreferencia As New TableSchema.TableColumn(schema)
				colvarNumeroPreferencia.ColumnName = "NumeroPreferencia"
				colvarNumeroPreferencia.DataType = DbType.Int32
				colvarNumeroPreferencia.MaxLength = 0
				colvarNumeroPreferencia.AutoIncrement = False
				colvarNumeroPreferencia.IsNullable = True
				colvarNumeroPreferencia.IsPrimaryKey = False
				colvarNumeroPreferencia.IsForeignKey = False
				colvarNumeroPreferencia.IsReadOnly = False
				schema.Columns.Add(colvarNumeroPreferencia)

				' BaseSchema is assigned before registration, so Schema returns this table from
				' here on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Preferencia", schema)
			End If
		End Sub

		''' <summary>
		''' The query is built on Schema, so calling this also triggers schema construction if no
		''' record has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Preferencia")> _
		Public Property Pk_Preferencia() As Integer
			Get
				' Read as a plain Integer because the key column cannot be NULL.
				Return GetColumnValue(Of Integer)(Columns.Pk_Preferencia)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Preferencia, value)
			End Set
		End Property

		<XmlAttribute("Fk_Inscricoes_Seriacao")> _
		Public Property Fk_Inscricoes_Seriacao() As Integer
			Get
				' A NULL column comes back as Nothing and is reported as 0. A result of 0
				' therefore cannot tell an absent link from a stored 0;
				' Fk_Inscricoes_SeriacaoHasValue makes that distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Inscricoes_Seriacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores the given value, so assigning 0 stores 0, not NULL. Clearing the
				' column goes through the HasValue setter.
				SetColumnValue(Columns.Fk_Inscricoes_Seriacao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so serialized output carries only the main property, where NULL
		''' already appears as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Inscricoes_SeriacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Inscricoes_Seriacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is
				' currently NULL, so an existing value such as 7 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Inscricoes_Seriacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Inscricoes_Seriacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Inscricoes_Seriacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_UnidadeFormacaoCurtaDuracao_Seriacao")> _
		Public Property Fk_UnidadeFormacaoCurtaDuracao_Seriacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UnidadeFormacaoCurtaDuracao_Seriacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_UnidadeFormacaoCurtaDuracao_Seriacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_UnidadeFormacaoCurtaDuracao_SeriacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UnidadeFormacaoCurtaDuracao_Seriacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UnidadeFormacaoCurtaDuracao_Seriacao)
				If Not value Then
					SetColumnValue(Columns.Fk_UnidadeFormacaoCurtaDuracao_Seriacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_UnidadeFormacaoCurtaDuracao_Seriacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroPreferencia")> _
		Public Property NumeroPreferencia() As Integer
			Get
				' Example: a NULL NumeroPreferencia reads 0 here while NumeroPreferenciaHasValue
				' reads False. After NumeroPreferenciaHasValue is set to True, this still reads 0,
				' but HasValue reads True and a 0 is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPreferencia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroPreferencia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroPreferenciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPreferencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPreferencia)
				If Not value Then
					SetColumnValue(Columns.NumeroPreferencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroPreferencia, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns the column by position, so it is correct only while GetTableSchema adds
		''' PK_Preferencia first.
		''' </summary>
		Public Shared ReadOnly Property Pk_PreferenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Inscricoes_SeriacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UnidadeFormacaoCurtaDuracao_SeriacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroPreferenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the property getters and setters look up. Each
		''' string must match a ColumnName set in GetTableSchema, or the lookup by name will not
		''' find the column.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Preferencia As String = "PK_Preferencia"
			Public Shared Fk_Inscricoes_Seriacao As String = "FK_Inscricoes_Seriacao"
			Public Shared Fk_UnidadeFormacaoCurtaDuracao_Seriacao As String = "FK_UnidadeFormacaoCurtaDuracao_Seriacao"
			Public Shared NumeroPreferencia As String = "NumeroPreferencia"
		End Structure
#End Region
	End Class
End Namespace
