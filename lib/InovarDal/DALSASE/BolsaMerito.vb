Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_BolsaMerito table.
	''' </summary>
	<Serializable()> _
	Public Partial Class BolsaMerito
		Inherits ActiveRecord(Of BolsaMerito)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is built first so that column lookups work,
		''' SetDefaults then fills the column defaults, and MarkNew flags the record so that a later
		''' save inserts it rather than updating it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Works like the parameterless constructor but skips SetDefaults. When useDatabaseDefaults
		''' is True, ForceDefaults applies the defaults held by the schema instead; when it is
		''' False, the columns are left unset.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the base SetDefaults so that the key and parameter constructors share one default
		''' step before they load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. MarkNew is not called here, so the instance keeps
		''' whatever state the load leaves it in.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose columnName column equals columnValue. columnName should be one of
		''' the names in Columns, such as FK_Candidatura.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, because GetColumnValue and SetColumnValue look up
		''' columns in the shared schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared schema the first time it is read. Static callers such as CreateQuery
		''' and the typed column properties therefore work before any instance exists.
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
			' This guard means the definition is built once per type; later calls reuse
			' BaseSchema.
			If Not IsSchemaInitialized Then
				' Defines table S_BolsaMerito in schema dbo, bound to the provider named
				' SubSonicProviderSase. The same provider name is used to register the schema at
				' the end of this block.
				Dim schema As New TableSchema.Table("S_BolsaMerito", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity primary key. AutoIncrement lets the database assign it on insert, and
				' it is the only non-nullable column in this table.
				Dim colvarPk_BolsaMerito As New TableSchema.TableColumn(schema)
				colvarPk_BolsaMerito.ColumnName = "PK_BolsaMerito"
				colvarPk_BolsaMerito.DataType = DbType.Int32
				colvarPk_BolsaMerito.MaxLength = 0
				colvarPk_BolsaMerito.AutoIncrement = True
				colvarPk_BolsaMerito.IsNullable = False
				colvarPk_BolsaMerito.IsPrimaryKey = True
				colvarPk_BolsaMerito.IsForeignKey = False
				colvarPk_BolsaMerito.IsReadOnly = False
				schema.Columns.Add(colvarPk_BolsaMerito)

				Dim colvarAtribuirBolsa As New TableSchema.TableColumn(schema)
				colvarAtribuirBolsa.ColumnName = "AtribuirBolsa"
				colvarAtribuirBolsa.DataType = DbType.Boolean
				colvarAtribuirBolsa.MaxLength = 0
				colvarAtribuirBolsa.AutoIncrement = False
				colvarAtribuirBolsa.IsNullable = True
				colvarAtribuirBolsa.IsPrimaryKey = False
				colvarAtribuirBolsa.IsForeignKey = False
				colvarAtribuirBolsa.IsReadOnly = False
				schema.Columns.Add(colvarAtribuirBolsa)

				' Nullable foreign key into S_Candidaturas, declared as Int32 like the key column
				' of that table.
				Dim colvarFk_Candidatura As New TableSchema.TableColumn(schema)
				colvarFk_Candidatura.ColumnName = "FK_Candidatura"
				colvarFk_Candidatura.DataType = DbType.Int32
				colvarFk_Candidatura.MaxLength = 0
				colvarFk_Candidatura.AutoIncrement = False
				colvarFk_Candidatura.IsNullable = True
				colvarFk_Candidatura.IsPrimaryKey = False
				colvarFk_Candidatura.IsForeignKey = True
				colvarFk_Candidatura.IsReadOnly = False
				colvarFk_Candidatura.ForeignKeyTableName = "S_Candidaturas"
				schema.Columns.Add(colvarFk_Candidatura)

				' Storing BaseSchema before registering it makes later IsSchemaInitialized checks
				' pass, so this block is not rebuilt.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_BolsaMerito", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query over S_BolsaMerito. Reading Schema builds the definition first if that
		''' has not happened yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_BolsaMerito")> _
		Public Property Pk_BolsaMerito() As Integer
			Get
				' Read as a plain Integer because the column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_BolsaMerito)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_BolsaMerito, value)
			End Set
		End Property

		<XmlAttribute("AtribuirBolsa")> _
		Public Property AtribuirBolsa() As Boolean
			Get
				' A database null is reported as False. Use AtribuirBolsaHasValue to tell a null
				' from a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AtribuirBolsa)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AtribuirBolsa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtribuirBolsaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AtribuirBolsa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes False only when the column is
				' null, so an existing True or False is kept.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AtribuirBolsa)
				If Not value Then
					SetColumnValue(Columns.AtribuirBolsa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AtribuirBolsa, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Candidatura")> _
		Public Property Fk_Candidatura() As Integer
			Get
				' A null reads as 0, which cannot be told apart from a stored 0 except through
				' Fk_CandidaturaHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Candidatura, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CandidaturaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with the column null, setting True stores 0. With the column holding
				' 12, setting True keeps 12, and setting False clears it to null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If Not value Then
					SetColumnValue(Columns.Fk_Candidatura, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Candidatura, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The index matches the order in which GetTableSchema adds the columns: PK_BolsaMerito is
		''' 0, AtribuirBolsa 1 and FK_Candidatura 2. Reordering those adds changes what these
		''' properties return.
		''' </summary>
		Public Shared ReadOnly Property Pk_BolsaMeritoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AtribuirBolsaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CandidaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names used by the property accessors; they also suit LoadByParam.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member. x exists only
			''' for that, since the other members are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_BolsaMerito As String = "PK_BolsaMerito"
			Public Shared AtribuirBolsa As String = "AtribuirBolsa"
			Public Shared Fk_Candidatura As String = "FK_Candidatura"
		End Structure
#End Region
	End Class
End Namespace
