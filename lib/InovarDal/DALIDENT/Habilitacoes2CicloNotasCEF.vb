Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Habilitacoes2CicloNotasCEF table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Habilitacoes2CicloNotasCEF
		Inherits ActiveRecord(Of Habilitacoes2CicloNotasCEF)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps one row of the D_Habilitacoes2CicloNotasCEF table onto a SubSonic ActiveRecord
		''' through a shared, code-built column schema registered with the
		''' SubSonicProviderIdentificacao provider. Each constructor calls SetSQLProps before
		''' anything else, so the base class has the eleven column definitions before it applies
		''' defaults, marks the record new or loads it. Property accessors pass the names in Columns
		''' to GetColumnValue and SetColumnValue, while the static column accessors pick schema
		''' entries by position, so the Add order in GetTableSchema is a contract they depend on.
		''' Nullable Int32, DateTime and Boolean columns each pair a fallback value with a HasValue
		''' flag.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This overload skips InitSetDefaults: False leaves the record with no defaults applied,
		''' and True runs only ForceDefaults. Because a Boolean argument binds here and not to
		''' New(keyID As Object), New(False) creates a new record instead of looking up a key.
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
		''' No MarkNew here; after the defaults are set, LoadByKey finds the row by
		''' PK_Habilitacoes2CicloNotasCEF and determines the record's state.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a database column name such as a Columns value; for example
		''' Columns.CodigoDisciplina loads the row whose CodigoDisciplina equals columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter call this, and it does real work only on the
		''' first call because of the guard in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema when BaseSchema is Nothing, so CreateQuery and the column
		''' accessors can be used without constructing a record first.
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
			' Guarded by the base class's initialization check, so the column list is built once;
			' repeated calls leave the existing schema untouched.
			If Not IsSchemaInitialized Then
				' Uses the same provider name and table name that AddSchema receives at the end of
				' this block, so the registered schema and this object describe the same table.
				Dim schema As New TableSchema.Table("D_Habilitacoes2CicloNotasCEF", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order defines the indices used under Typed Columns: 0 primary key, 1
				' CodigoDisciplina, 2 FK_Disciplina, 3 FK_Habilitacoes2CicloCEF, 4 ModifiedBy, 5
				' ModifiedOn, 6 NomeDisciplina, 7 Nota5Ano, 8 Nota6Ano, 9 Ordem, 10 RegistoManual.
				Dim colvarPk_Habilitacoes2CicloNotasCEF As New TableSchema.TableColumn(schema)
				colvarPk_Habilitacoes2CicloNotasCEF.ColumnName = "PK_Habilitacoes2CicloNotasCEF"
				colvarPk_Habilitacoes2CicloNotasCEF.DataType = DbType.Int32
				colvarPk_Habilitacoes2CicloNotasCEF.MaxLength = 0
				colvarPk_Habilitacoes2CicloNotasCEF.AutoIncrement = True
				colvarPk_Habilitacoes2CicloNotasCEF.IsNullable = False
				colvarPk_Habilitacoes2CicloNotasCEF.IsPrimaryKey = True
				colvarPk_Habilitacoes2CicloNotasCEF.IsForeignKey = False
				colvarPk_Habilitacoes2CicloNotasCEF.IsReadOnly = False
				schema.Columns.Add(colvarPk_Habilitacoes2CicloNotasCEF)

				' CodigoDisciplina is a nullable String with no foreign-key link, so it is kept
				' apart from FK_Disciplina and nothing here forces the two to agree.
				Dim colvarCodigoDisciplina As New TableSchema.TableColumn(schema)
				colvarCodigoDisciplina.ColumnName = "CodigoDisciplina"
				colvarCodigoDisciplina.DataType = DbType.String
				colvarCodigoDisciplina.MaxLength = 0
				colvarCodigoDisciplina.AutoIncrement = False
				colvarCodigoDisciplina.IsNullable = True
				colvarCodigoDisciplina.IsPrimaryKey = False
				colvarCodigoDisciplina.IsForeignKey = False
				colvarCodigoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarCodigoDisciplina)

				' Because CodigoDisciplina sits before it, FK_Disciplina is at index 2 in this
				' table, whereas in D_Habilitacoes2CicloNota it is at index 1; index numbers
				' cannot be copied between the two classes.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "D_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				' Nullable foreign key to D_Habilitacoes2CicloCEF; the null case is handled by
				' Fk_Habilitacoes2CicloCEFHasValue below.
				Dim colvarFk_Habilitacoes2CicloCEF As New TableSchema.TableColumn(schema)
				colvarFk_Habilitacoes2CicloCEF.ColumnName = "FK_Habilitacoes2CicloCEF"
				colvarFk_Habilitacoes2CicloCEF.DataType = DbType.Int32
				colvarFk_Habilitacoes2CicloCEF.MaxLength = 0
				colvarFk_Habilitacoes2CicloCEF.AutoIncrement = False
				colvarFk_Habilitacoes2CicloCEF.IsNullable = True
				colvarFk_Habilitacoes2CicloCEF.IsPrimaryKey = False
				colvarFk_Habilitacoes2CicloCEF.IsForeignKey = True
				colvarFk_Habilitacoes2CicloCEF.IsReadOnly = False
				colvarFk_Habilitacoes2CicloCEF.ForeignKeyTableName = "D_Habilitacoes2CicloCEF"
				schema.Columns.Add(colvarFk_Habilitacoes2CicloCEF)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				Dim colvarNomeDisciplina As New TableSchema.TableColumn(schema)
				colvarNomeDisciplina.ColumnName = "NomeDisciplina"
				colvarNomeDisciplina.DataType = DbType.String
				colvarNomeDisciplina.MaxLength = 0
				colvarNomeDisciplina.AutoIncrement = False
				colvarNomeDisciplina.IsNullable = True
				colvarNomeDisciplina.IsPrimaryKey = False
				colvarNomeDisciplina.IsForeignKey = False
				colvarNomeDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarNomeDisciplina)

				' Both Nota columns are String, so whatever text is stored comes back unchanged,
				' with no numeric parsing or range check in this class.
				Dim colvarNota5Ano As New TableSchema.TableColumn(schema)
				colvarNota5Ano.ColumnName = "Nota5Ano"
				colvarNota5Ano.DataType = DbType.String
				colvarNota5Ano.MaxLength = 0
				colvarNota5Ano.AutoIncrement = False
				colvarNota5Ano.IsNullable = True
				colvarNota5Ano.IsPrimaryKey = False
				colvarNota5Ano.IsForeignKey = False
				colvarNota5Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota5Ano)

				Dim colvarNota6Ano As New TableSchema.TableColumn(schema)
				colvarNota6Ano.ColumnName = "Nota6Ano"
				colvarNota6Ano.DataType = DbType.String
				colvarNota6Ano.MaxLength = 0
				colvarNota6Ano.AutoIncrement = False
				colvarNota6Ano.IsNullable = True
				colvarNota6Ano.IsPrimaryKey = False
				colvarNota6Ano.IsForeignKey = False
				colvarNota6Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota6Ano)

				' Ordem is a nullable Int32; its property reports null as 0, so an unset order and
				' an explicit 0 look the same unless OrdemHasValue is checked.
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

				' RegistoManual is a nullable Boolean, giving three stored states (True, False,
				' null) that the property below collapses to two.
				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				' BaseSchema feeds Schema and the typed accessors, and AddSchema makes the same
				' schema available from the provider under the table name; dropping either step
				' leaves one of those paths without the columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Habilitacoes2CicloNotasCEF", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, not BaseSchema, so the query is built on a schema that is guaranteed to
		''' exist.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Value properties are serialized as XML attributes and every HasValue flag is XmlIgnore,
		''' so a null Ordem is written as 0 and a null RegistoManual as False, indistinguishable
		''' from stored values.
		''' </summary>
		<XmlAttribute("Pk_Habilitacoes2CicloNotasCEF")> _
		Public Property Pk_Habilitacoes2CicloNotasCEF() As Integer
			Get
				' The primary key is not nullable, so it is read directly as Integer with no
				' fallback or HasValue companion.
				Return GetColumnValue(Of Integer)(Columns.Pk_Habilitacoes2CicloNotasCEF)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Habilitacoes2CicloNotasCEF, value)
			End Set
		End Property

		<XmlAttribute("CodigoDisciplina")> _
		Public Property CodigoDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoDisciplina, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A null FK_Disciplina reads as 0; use Fk_DisciplinaHasValue to separate that from
				' a stored key of 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always writes null; True writes 0 only when the column is null. A column
				' holding 12 keeps 12 after HasValue = True, while a null column becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Habilitacoes2CicloCEF")> _
		Public Property Fk_Habilitacoes2CicloCEF() As Integer
			Get
				' Null maps to 0 here as well, so callers should test
				' Fk_Habilitacoes2CicloCEFHasValue before treating 0 as a real parent key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes2CicloCEF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Habilitacoes2CicloCEF, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Habilitacoes2CicloCEFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes2CicloCEF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same flag rules as the other foreign key: clearing sets null, and setting only
				' fills in 0 when nothing is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Habilitacoes2CicloCEF)
				If Not value Then
					SetColumnValue(Columns.Fk_Habilitacoes2CicloCEF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Habilitacoes2CicloCEF, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A null ModifiedOn is returned as 1 January 1900; that fallback is
				' indistinguishable from a stored 1900-01-01 unless ModifiedOnHasValue is read.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					' Turning the flag on for a null column stores exactly the 1900-01-01 fallback
					' the getter would have returned.
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("NomeDisciplina")> _
		Public Property NomeDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDisciplina, value)
			End Set
		End Property

		<XmlAttribute("Nota5Ano")> _
		Public Property Nota5Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota5Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota5Ano, value)
			End Set
		End Property

		<XmlAttribute("Nota6Ano")> _
		Public Property Nota6Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota6Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota6Ano, value)
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' Null becomes 0, so code that sorts by Ordem places rows with no order alongside
				' rows explicitly ordered 0.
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
				' OrdemHasValue = False writes null; True on a null column writes 0 and on a
				' non-null column, e.g. 3, keeps 3.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				' A null RegistoManual is reported as False, so False from this getter does not
				' prove that False was stored.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing the flag stores null; setting it on a null column stores False, and on
				' a column already True or False changes nothing.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_Habilitacoes2CicloNotasCEFColumn() As TableSchema.TableColumn
			Get
				' Position 0 is the primary key because it is the first Add in GetTableSchema;
				' reading Schema here builds the schema if needed.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				' Index 2, not 1, because CodigoDisciplina was added before FK_Disciplina in this
				' table.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Habilitacoes2CicloCEFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NomeDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Nota5AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Nota6AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				' Ordem is the tenth column added, hence index 9.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				' RegistoManual is the eleventh and last column, index 10; any column appended
				' after it would take index 11.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys for GetColumnValue and SetColumnValue; each string must be spelled as
		''' the ColumnName in GetTableSchema, e.g. Fk_Habilitacoes2CicloCEF holds
		''' "FK_Habilitacoes2CicloCEF".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to have at least one non-Shared member variable,
			''' and every column name here is Shared, so this field meets that requirement.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Habilitacoes2CicloNotasCEF As String = "PK_Habilitacoes2CicloNotasCEF"
			Public Shared CodigoDisciplina As String = "CodigoDisciplina"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Habilitacoes2CicloCEF As String = "FK_Habilitacoes2CicloCEF"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NomeDisciplina As String = "NomeDisciplina"
			Public Shared Nota5Ano As String = "Nota5Ano"
			Public Shared Nota6Ano As String = "Nota6Ano"
			Public Shared Ordem As String = "Ordem"
			Public Shared RegistoManual As String = "RegistoManual"
		End Structure
#End Region
	End Class
End Namespace
