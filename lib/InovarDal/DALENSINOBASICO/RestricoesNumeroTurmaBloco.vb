Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RestricoesNumeroTurmaBlocos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RestricoesNumeroTurmaBloco
		Inherits ActiveRecord(Of RestricoesNumeroTurmaBloco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built before anything reads a column,
		''' SetDefaults fills initial values, and MarkNew makes a later save insert the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. True calls ForceDefaults instead, and False leaves
		''' the columns unset before MarkNew.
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
		''' Loads the row whose PK_RestricoesNumeroTurmaBloco equals keyID. The schema is prepared
		''' first because the load depends on it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by comparing one column with a value. Use a name from the Columns structure, such
		''' as Columns.Fk_Bloco, as columnName.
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
		''' Creates the schema lazily, so CreateQuery and the typed column properties can run
		''' without an instance having been constructed.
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
		''' Guarded by IsSchemaInitialized, so the table is built and registered only until the
		''' schema exists. The Columns.Add order sets the indexes that the typed column properties
		''' read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_RestricoesNumeroTurmaBlocos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RestricoesNumeroTurmaBloco As New TableSchema.TableColumn(schema)
				colvarPk_RestricoesNumeroTurmaBloco.ColumnName = "PK_RestricoesNumeroTurmaBloco"
				colvarPk_RestricoesNumeroTurmaBloco.DataType = DbType.Int32
				colvarPk_RestricoesNumeroTurmaBloco.MaxLength = 0
				colvarPk_RestricoesNumeroTurmaBloco.AutoIncrement = True
				colvarPk_RestricoesNumeroTurmaBloco.IsNullable = False
				colvarPk_RestricoesNumeroTurmaBloco.IsPrimaryKey = True
				colvarPk_RestricoesNumeroTurmaBloco.IsForeignKey = False
				colvarPk_RestricoesNumeroTurmaBloco.IsReadOnly = False
				schema.Columns.Add(colvarPk_RestricoesNumeroTurmaBloco)

				Dim colvarMaximoTurmaBloco As New TableSchema.TableColumn(schema)
				colvarMaximoTurmaBloco.ColumnName = "MaximoTurmaBloco"
				colvarMaximoTurmaBloco.DataType = DbType.String
				colvarMaximoTurmaBloco.MaxLength = 0
				colvarMaximoTurmaBloco.AutoIncrement = False
				colvarMaximoTurmaBloco.IsNullable = True
				colvarMaximoTurmaBloco.IsPrimaryKey = False
				colvarMaximoTurmaBloco.IsForeignKey = False
				colvarMaximoTurmaBloco.IsReadOnly = False
				schema.Columns.Add(colvarMaximoTurmaBloco)

				Dim colvarFk_Bloco As New TableSchema.TableColumn(schema)
				colvarFk_Bloco.ColumnName = "FK_Bloco"
				colvarFk_Bloco.DataType = DbType.Int32
				colvarFk_Bloco.MaxLength = 0
				colvarFk_Bloco.AutoIncrement = False
				colvarFk_Bloco.IsNullable = True
				colvarFk_Bloco.IsPrimaryKey = False
				colvarFk_Bloco.IsForeignKey = False
				colvarFk_Bloco.IsReadOnly = False
				schema.Columns.Add(colvarFk_Bloco)

				' The schema is kept as BaseSchema and registered with the same provider it was
				' created against, using the same table name. Those names must stay in step.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RestricoesNumeroTurmaBlocos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RestricoesNumeroTurmaBloco")> _
		Public Property Pk_RestricoesNumeroTurmaBloco() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RestricoesNumeroTurmaBloco)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RestricoesNumeroTurmaBloco, value)
			End Set
		End Property

		<XmlAttribute("MaximoTurmaBloco")> _
		Public Property MaximoTurmaBloco() As String
			Get
				' Unlike the integer column below, this string column has no substitute value and
				' no HasValue companion. The getter returns whatever GetColumnValue yields for the
				' column.
				Return GetColumnValue(Of String)(Columns.MaximoTurmaBloco)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MaximoTurmaBloco, value)
			End Set
		End Property

		<XmlAttribute("Fk_Bloco")> _
		Public Property Fk_Bloco() As Integer
			Get
				' A NULL FK_Bloco is returned as 0, so 0 and NULL cannot be told apart here.
				' Fk_BlocoHasValue makes the distinction.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bloco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Bloco, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_BlocoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bloco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True on a NULL column stores 0. True on a column that already
				' holds, say, 12 keeps the 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Bloco)
				If Not value Then
					SetColumnValue(Columns.Fk_Bloco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Bloco, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes follow the Add order in GetTableSchema: 0 is the key, 1 is MaximoTurmaBloco and
		''' 2 is FK_Bloco.
		''' </summary>
		Public Shared ReadOnly Property Pk_RestricoesNumeroTurmaBlocoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property MaximoTurmaBlocoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_BlocoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member to compile, which this
			''' field provides. The shared strings are the column names passed to GetColumnValue and
			''' SetColumnValue.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RestricoesNumeroTurmaBloco As String = "PK_RestricoesNumeroTurmaBloco"
			Public Shared MaximoTurmaBloco As String = "MaximoTurmaBloco"
			Public Shared Fk_Bloco As String = "FK_Bloco"
		End Structure
#End Region
	End Class
End Namespace
