Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_NomeAnoEscolar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class NomeAnoEscolar
		Inherits ActiveRecord(Of NomeAnoEscolar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema first so that SetDefaults has the column list to work from, then calls
		''' MarkNew last so the object ends in the new state after the defaults are written.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This path never calls SetDefaults. Only when useDatabaseDefaults is True does
		''' ForceDefaults fill columns from the database defaults; with False, no defaults are
		''' applied at all. The record is still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared defaults step for the parameterless, key and column/value constructors; the
		''' Boolean constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_NomeAnoEscolar value. Unlike the two constructors above,
		''' this one does not call MarkNew, so the object's state comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against a value. The column is named by a string such as
		''' Columns.Designacao.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called at the start of every constructor and from Schema. It only delegates, and the
		''' guard in GetTableSchema makes repeat calls do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: the schema is built on first use, so CreateQuery and the typed column
		''' properties work before any instance has been constructed.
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
		''' Builds the column metadata once per class; the IsSchemaInitialized check skips the work
		''' on later calls. The Add order fixes each column's index, and the typed column properties
		''' below read by those indices (0 to 4), so inserting or reordering columns here shifts
		''' them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_NomeAnoEscolar", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_NomeAnoEscolar As New TableSchema.TableColumn(schema)
				colvarPk_NomeAnoEscolar.ColumnName = "PK_NomeAnoEscolar"
				colvarPk_NomeAnoEscolar.DataType = DbType.Int32
				colvarPk_NomeAnoEscolar.MaxLength = 0
				' Declared as an auto-increment primary key, and it is the only non-nullable
				' column in this table.
				colvarPk_NomeAnoEscolar.AutoIncrement = True
				colvarPk_NomeAnoEscolar.IsNullable = False
				colvarPk_NomeAnoEscolar.IsPrimaryKey = True
				colvarPk_NomeAnoEscolar.IsForeignKey = False
				colvarPk_NomeAnoEscolar.IsReadOnly = False
				schema.Columns.Add(colvarPk_NomeAnoEscolar)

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

				Dim colvarOrdemNoNivel As New TableSchema.TableColumn(schema)
				colvarOrdemNoNivel.ColumnName = "OrdemNoNivel"
				colvarOrdemNoNivel.DataType = DbType.Int32
				colvarOrdemNoNivel.MaxLength = 0
				colvarOrdemNoNivel.AutoIncrement = False
				colvarOrdemNoNivel.IsNullable = True
				colvarOrdemNoNivel.IsPrimaryKey = False
				colvarOrdemNoNivel.IsForeignKey = False
				colvarOrdemNoNivel.IsReadOnly = False
				schema.Columns.Add(colvarOrdemNoNivel)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				' The one column here flagged as a foreign key, naming C_NivelEnsino as the table
				' it refers to.
				colvarFk_NivelEnsino.IsForeignKey = True
				colvarFk_NivelEnsino.IsReadOnly = False
				colvarFk_NivelEnsino.ForeignKeyTableName = "C_NivelEnsino"
				schema.Columns.Add(colvarFk_NivelEnsino)

				Dim colvarNomeAbreviadoParaTurma As New TableSchema.TableColumn(schema)
				colvarNomeAbreviadoParaTurma.ColumnName = "NomeAbreviadoParaTurma"
				colvarNomeAbreviadoParaTurma.DataType = DbType.String
				colvarNomeAbreviadoParaTurma.MaxLength = 0
				colvarNomeAbreviadoParaTurma.AutoIncrement = False
				colvarNomeAbreviadoParaTurma.IsNullable = True
				colvarNomeAbreviadoParaTurma.IsPrimaryKey = False
				colvarNomeAbreviadoParaTurma.IsForeignKey = False
				colvarNomeAbreviadoParaTurma.IsReadOnly = False
				schema.Columns.Add(colvarNomeAbreviadoParaTurma)

				' Publishes the finished schema twice: in BaseSchema for this class's accessors,
				' and in the provider registration under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_NomeAnoEscolar", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the schema is built before the query is
		''' bound to it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_NomeAnoEscolar")> _
		Public Property Pk_NomeAnoEscolar() As Integer
			Get
				' The key is read as a plain Integer rather than a nullable one, matching its
				' non-nullable column.
				Return GetColumnValue(Of Integer)(Columns.Pk_NomeAnoEscolar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_NomeAnoEscolar, value)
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

		<XmlAttribute("OrdemNoNivel")> _
		Public Property OrdemNoNivel() As Integer
			Get
				' The column is nullable, so the value is read as Nullable(Of Integer) and NULL is
				' mapped to 0. A stored 0 and NULL therefore look the same here;
				' OrdemNoNivelHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemNoNivel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.OrdemNoNivel, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this helper out of the serialized XML, which carries only the
		''' column-backed attributes.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemNoNivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemNoNivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is
				' currently NULL, and otherwise leaves the value alone. Example: with OrdemNoNivel
				' at 3, HasValue = True keeps 3; with NULL, it becomes 0 and the getter returns 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemNoNivel)
				If Not value Then
					SetColumnValue(Columns.OrdemNoNivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdemNoNivel, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' Same NULL-to-0 mapping as OrdemNoNivel. A returned 0 may mean no C_NivelEnsino
				' link is stored, so check Fk_NivelEnsinoHasValue before using it as a key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeAbreviadoParaTurma")> _
		Public Property NomeAbreviadoParaTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeAbreviadoParaTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeAbreviadoParaTurma, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema. Each typed column property
		''' below depends on that same order.
		''' </summary>
		Public Shared ReadOnly Property Pk_NomeAnoEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemNoNivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeAbreviadoParaTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings passed to GetColumnValue, SetColumnValue and LoadByParam.
		''' Each string must equal a ColumnName given in GetTableSchema. Note that the PK_ and FK_
		''' prefixes differ from the Pk_ and Fk_ used in the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member; this
			''' field fills that need, since every other member is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_NomeAnoEscolar As String = "PK_NomeAnoEscolar"
			Public Shared Designacao As String = "Designacao"
			Public Shared OrdemNoNivel As String = "OrdemNoNivel"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared NomeAbreviadoParaTurma As String = "NomeAbreviadoParaTurma"
		End Structure
#End Region
	End Class
End Namespace
