Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_LocalEntrada table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LocalEntrada
		Inherits ActiveRecord(Of LocalEntrada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New, unsaved entry location: schema ensured, defaults applied, record marked new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' If useDatabaseDefaults is True, ForceDefaults replaces SetDefaults; if False, no
		''' defaults run.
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
		''' Defaults first, then LoadByKey overwrites them with the stored row for keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Picks the row by a column name and value instead of by key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor so the shared schema is in place.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' When BaseSchema is Nothing the schema is built here before being returned.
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
		''' Three columns in order PK_LocalEntrada 0, Designacao 1, FK_Freguesia 2; the typed column
		''' properties read by these positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_LocalEntrada", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LocalEntrada As New TableSchema.TableColumn(schema)
				colvarPk_LocalEntrada.ColumnName = "PK_LocalEntrada"
				colvarPk_LocalEntrada.DataType = DbType.Int32
				colvarPk_LocalEntrada.MaxLength = 0
				colvarPk_LocalEntrada.AutoIncrement = True
				colvarPk_LocalEntrada.IsNullable = False
				colvarPk_LocalEntrada.IsPrimaryKey = True
				colvarPk_LocalEntrada.IsForeignKey = False
				colvarPk_LocalEntrada.IsReadOnly = False
				schema.Columns.Add(colvarPk_LocalEntrada)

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

				' Nullable Int32 flagged as a foreign key to S_Freguesia.
				Dim colvarFk_Freguesia As New TableSchema.TableColumn(schema)
				colvarFk_Freguesia.ColumnName = "FK_Freguesia"
				colvarFk_Freguesia.DataType = DbType.Int32
				colvarFk_Freguesia.MaxLength = 0
				colvarFk_Freguesia.AutoIncrement = False
				colvarFk_Freguesia.IsNullable = True
				colvarFk_Freguesia.IsPrimaryKey = False
				colvarFk_Freguesia.IsForeignKey = True
				colvarFk_Freguesia.IsReadOnly = False
				colvarFk_Freguesia.ForeignKeyTableName = "S_Freguesia"
				schema.Columns.Add(colvarFk_Freguesia)

				' Schema assignment and provider registration both run only within the one-time
				' guard.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_LocalEntrada", schema)
			End If
		End Sub

		''' <summary>
		''' Ensures the schema through the Schema property before creating the query.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LocalEntrada")> _
		Public Property Pk_LocalEntrada() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LocalEntrada)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LocalEntrada, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		''' <summary>
		''' Use Fk_FreguesiaHasValue to tell a null column apart from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Freguesia")> _
		Public Property Fk_Freguesia() As Integer
			Get
				' Null in FK_Freguesia comes back as 0 from this getter.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Freguesia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always writes a non-null value; nulling the column is done through the HasValue
				' setter.
				SetColumnValue(Columns.Fk_Freguesia, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML; it only reports whether FK_Freguesia is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FreguesiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Freguesia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets null; True sets 0 only when the column is null, otherwise keeps the
				' existing value. Example: null, then True, gives Fk_Freguesia 0 and HasValue
				' True; a stored 5 remains 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Freguesia)
				If Not value Then
					SetColumnValue(Columns.Fk_Freguesia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Freguesia, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 must remain the primary key in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_LocalEntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1 is Designacao.
		''' </summary>
		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FreguesiaColumn() As TableSchema.TableColumn
			Get
				' Position 2, the last column, is FK_Freguesia; reordering the Add calls would
				' break this lookup.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names used by the accessors to reach each column; x is present because a VB structure
		''' needs one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LocalEntrada As String = "PK_LocalEntrada"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_Freguesia As String = "FK_Freguesia"
		End Structure
#End Region
	End Class
End Namespace
