Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the I_IdentAlunoLog table.
	''' </summary>
	<Serializable()> _
	Public Partial Class IdentAlunoLog
		Inherits ActiveRecord(Of IdentAlunoLog)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table schema first, because SetDefaults and all column
		''' access look columns up in it. Then it applies defaults and calls MarkNew, so a later
		''' save of this instance is treated as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is never called here. With False the record starts with no defaults at all;
		''' with True only ForceDefaults is applied before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Routes the base SetDefaults through one private call that the parameterless, key and
		''' column constructors share.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_IdentAlunoLog equals keyID. MarkNew is not called here, unlike
		''' the two constructors above.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. Pass a name from the Columns structure, for example
		''' Columns.Fk_IdentAluno, which holds "FK_IdentAluno", so the string matches the database
		''' column exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so both constructors and the static Schema accessor can call it. Repeated calls
		''' do little work because GetTableSchema checks IsSchemaInitialized first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access if BaseSchema is still Nothing. This lets CreateQuery
		''' and the typed column accessors work before any instance has been constructed.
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
		''' Describes I_IdentAlunoLog column by column and stores the result in the shared
		''' BaseSchema. The guard makes the build and the provider registration happen only while
		''' the schema is not yet initialized.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the table to the provider named SubSonicProviderIdentificacao. The
				' registration at the end of this method uses the same name, so the two must
				' change together.
				Dim schema As New TableSchema.Table("I_IdentAlunoLog", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Columns.Add calls fixes the indexes used by the typed
				' accessors: PK_IdentAlunoLog is 0, Alteracoes 1, Data 2, FK_IdentAluno 3,
				' IDUtilizador 4 and Ip 5.
				Dim colvarPk_IdentAlunoLog As New TableSchema.TableColumn(schema)
				colvarPk_IdentAlunoLog.ColumnName = "PK_IdentAlunoLog"
				colvarPk_IdentAlunoLog.DataType = DbType.Int32
				colvarPk_IdentAlunoLog.MaxLength = 0
				colvarPk_IdentAlunoLog.AutoIncrement = True
				colvarPk_IdentAlunoLog.IsNullable = False
				colvarPk_IdentAlunoLog.IsPrimaryKey = True
				colvarPk_IdentAlunoLog.IsForeignKey = False
				colvarPk_IdentAlunoLog.IsReadOnly = False
				schema.Columns.Add(colvarPk_IdentAlunoLog)

				Dim colvarAlteracoes As New TableSchema.TableColumn(schema)
				colvarAlteracoes.ColumnName = "Alteracoes"
				colvarAlteracoes.DataType = DbType.String
				colvarAlteracoes.MaxLength = 0
				colvarAlteracoes.AutoIncrement = False
				colvarAlteracoes.IsNullable = True
				colvarAlteracoes.IsPrimaryKey = False
				colvarAlteracoes.IsForeignKey = False
				colvarAlteracoes.IsReadOnly = False
				schema.Columns.Add(colvarAlteracoes)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				' Declared as a foreign key to I_IdentAluno but nullable, so the schema allows a
				' log row with no linked record.
				Dim colvarFk_IdentAluno As New TableSchema.TableColumn(schema)
				colvarFk_IdentAluno.ColumnName = "FK_IdentAluno"
				colvarFk_IdentAluno.DataType = DbType.Int32
				colvarFk_IdentAluno.MaxLength = 0
				colvarFk_IdentAluno.AutoIncrement = False
				colvarFk_IdentAluno.IsNullable = True
				colvarFk_IdentAluno.IsPrimaryKey = False
				colvarFk_IdentAluno.IsForeignKey = True
				colvarFk_IdentAluno.IsReadOnly = False
				colvarFk_IdentAluno.ForeignKeyTableName = "I_IdentAluno"
				schema.Columns.Add(colvarFk_IdentAluno)

				Dim colvarIDUtilizador As New TableSchema.TableColumn(schema)
				colvarIDUtilizador.ColumnName = "IDUtilizador"
				colvarIDUtilizador.DataType = DbType.Int32
				colvarIDUtilizador.MaxLength = 0
				colvarIDUtilizador.AutoIncrement = False
				colvarIDUtilizador.IsNullable = True
				colvarIDUtilizador.IsPrimaryKey = False
				colvarIDUtilizador.IsForeignKey = False
				colvarIDUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarIDUtilizador)

				Dim colvarIp As New TableSchema.TableColumn(schema)
				colvarIp.ColumnName = "Ip"
				colvarIp.DataType = DbType.String
				colvarIp.MaxLength = 0
				colvarIp.AutoIncrement = False
				colvarIp.IsNullable = True
				colvarIp.IsPrimaryKey = False
				colvarIp.IsForeignKey = False
				colvarIp.IsReadOnly = False
				schema.Columns.Add(colvarIp)

				' Assigned before registration, so from here on the Schema accessor sees a
				' non-Nothing value and skips rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("I_IdentAlunoLog", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, so calling this first triggers the schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer rather than a Nullable, because the key column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_IdentAlunoLog")> _
		Public Property Pk_IdentAlunoLog() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_IdentAlunoLog)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_IdentAlunoLog, value)
			End Set
		End Property

		<XmlAttribute("Alteracoes")> _
		Public Property Alteracoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Alteracoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Alteracoes, value)
			End Set
		End Property

		''' <summary>
		''' The column is nullable but exposed as a plain DateTime, and a null reads as 1 Jan 1900.
		''' Check DataHasValue to tell a real date from that placeholder. Because XML serialization
		''' reads this getter, a null Data is written as 1900-01-01.
		''' </summary>
		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False stores Nothing in Data. Setting True writes 1 Jan 1900
		''' only when Data is null and leaves an existing date untouched. Example: with Data null,
		''' DataHasValue = True makes Data read 1900-01-01 and DataHasValue read True.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_IdentAluno reads as 0, exactly like a stored 0. Use Fk_IdentAlunoHasValue to
		''' tell the two apart.
		''' </summary>
		<XmlAttribute("Fk_IdentAluno")> _
		Public Property Fk_IdentAluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_IdentAluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_IdentAluno, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern as DataHasValue, except that 0 is stored when switching from null to having
		''' a value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_IdentAlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_IdentAluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_IdentAluno)
				If Not value Then
					SetColumnValue(Columns.Fk_IdentAluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_IdentAluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as 0 here too, so only IDUtilizadorHasValue shows whether the column really
		''' holds a value.
		''' </summary>
		<XmlAttribute("IDUtilizador")> _
		Public Property IDUtilizador() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDUtilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDUtilizador, value)
			End Set
		End Property

		''' <summary>
		''' False writes Nothing; True writes 0, but only when the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDUtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDUtilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDUtilizador)
				If Not value Then
					SetColumnValue(Columns.IDUtilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDUtilizador, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns are returned as they are, so a null Ip reads as Nothing and no
		''' placeholder is used.
		''' </summary>
		<XmlAttribute("Ip")> _
		Public Property Ip() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ip)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ip, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors are index-based. Each position must match the Columns.Add order in
		''' GetTableSchema, or the accessor returns a different column.
		''' </summary>
		Public Shared ReadOnly Property Pk_IdentAlunoLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_IdentAlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property IDUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property IpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings, which the properties pass to
		''' GetColumnValue and SetColumnValue and callers pass to LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' meets that rule.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The field names use Pk/Fk casing, while the strings keep the database's PK/FK
			''' casing.
			''' </summary>
			Public Shared Pk_IdentAlunoLog As String = "PK_IdentAlunoLog"
			Public Shared Alteracoes As String = "Alteracoes"
			Public Shared Data As String = "Data"
			Public Shared Fk_IdentAluno As String = "FK_IdentAluno"
			Public Shared IDUtilizador As String = "IDUtilizador"
			Public Shared Ip As String = "Ip"
		End Structure
#End Region
	End Class
End Namespace
