Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ArmazemLeiteEscolarUtilizador table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ArmazemLeiteEscolarUtilizador
		Inherits ActiveRecord(Of ArmazemLeiteEscolarUtilizador)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema before applying defaults, then marks the record new so that a
		''' save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults. Initial values come only from ForceDefaults, and only when
		''' useDatabaseDefaults is True.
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
		''' Loads the row whose PK_ArmazemLeiteEscolarUtilizador equals keyID, without marking the
		''' record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a database name from Columns, such as "FK_Utilizador", so that it
		''' matches a column in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Repeated calls rebuild nothing, because GetTableSchema checks IsSchemaInitialized first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so shared members such as CreateQuery work without an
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
		''' Defines the three columns once per type. Their Add order sets indexes 0 to 2, which the
		''' typed column accessors below rely on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ArmazemLeiteEscolarUtilizador", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' A database-generated, non-nullable key; new records leave it unset until insert.
				Dim colvarPk_ArmazemLeiteEscolarUtilizador As New TableSchema.TableColumn(schema)
				colvarPk_ArmazemLeiteEscolarUtilizador.ColumnName = "PK_ArmazemLeiteEscolarUtilizador"
				colvarPk_ArmazemLeiteEscolarUtilizador.DataType = DbType.Int32
				colvarPk_ArmazemLeiteEscolarUtilizador.MaxLength = 0
				colvarPk_ArmazemLeiteEscolarUtilizador.AutoIncrement = True
				colvarPk_ArmazemLeiteEscolarUtilizador.IsNullable = False
				colvarPk_ArmazemLeiteEscolarUtilizador.IsPrimaryKey = True
				colvarPk_ArmazemLeiteEscolarUtilizador.IsForeignKey = False
				colvarPk_ArmazemLeiteEscolarUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarPk_ArmazemLeiteEscolarUtilizador)

				' Links to S_Armazem here and to S_Utilizador below. Both columns are nullable, so
				' a row may reference neither.
				Dim colvarFk_Armazem As New TableSchema.TableColumn(schema)
				colvarFk_Armazem.ColumnName = "FK_Armazem"
				colvarFk_Armazem.DataType = DbType.Int32
				colvarFk_Armazem.MaxLength = 0
				colvarFk_Armazem.AutoIncrement = False
				colvarFk_Armazem.IsNullable = True
				colvarFk_Armazem.IsPrimaryKey = False
				colvarFk_Armazem.IsForeignKey = True
				colvarFk_Armazem.IsReadOnly = False
				colvarFk_Armazem.ForeignKeyTableName = "S_Armazem"
				schema.Columns.Add(colvarFk_Armazem)

				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = True
				colvarFk_Utilizador.IsReadOnly = False
				colvarFk_Utilizador.ForeignKeyTableName = "S_Utilizador"
				schema.Columns.Add(colvarFk_Utilizador)

				' Stores the schema for the Schema property and registers it with the same
				' provider named when the table was created.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ArmazemLeiteEscolarUtilizador", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema, so the table definition exists before the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The non-nullable key is read directly as an Integer.
		''' </summary>
		<XmlAttribute("Pk_ArmazemLeiteEscolarUtilizador")> _
		Public Property Pk_ArmazemLeiteEscolarUtilizador() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ArmazemLeiteEscolarUtilizador)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ArmazemLeiteEscolarUtilizador, value)
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0, which cannot be told apart from a stored 0 without
		''' Fk_ArmazemHasValue.
		''' </summary>
		<XmlAttribute("Fk_Armazem")> _
		Public Property Fk_Armazem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Armazem, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False sets NULL; True writes 0 only when the column is null, so
		''' an existing link such as 4 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ArmazemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Armazem)
				If Not value Then
					SetColumnValue(Columns.Fk_Armazem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Armazem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 reading, for FK_Utilizador.
		''' </summary>
		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positions 0 to 2 follow the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ArmazemLeiteEscolarUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ArmazemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Keys passed to GetColumnValue and SetColumnValue. Each must equal a ColumnName defined
		''' in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic Structure must have at least one instance
			''' member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ArmazemLeiteEscolarUtilizador As String = "PK_ArmazemLeiteEscolarUtilizador"
			Public Shared Fk_Armazem As String = "FK_Armazem"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
		End Structure
#End Region
	End Class
End Namespace
