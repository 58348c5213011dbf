Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_ParametroCurriculoDisciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ParametroCurriculoDisciplina
		Inherits ActiveRecord(Of ParametroCurriculoDisciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The table schema is set up first because the
		''' defaults and every column accessor read it. SetDefaults then fills the column values.
		''' Finally MarkNew flags the record as new, so saving it inserts a row instead of updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank-record constructor that never goes through SetDefaults. With useDatabaseDefaults
		''' False no defaults are applied at all and every column starts unset; with True
		''' ForceDefaults is used instead. Either way the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single place where the other constructors apply SetDefaults; the useDatabaseDefaults
		''' constructor bypasses it, which is what distinguishes the two kinds of blank record.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads a stored row by its primary key. MarkNew is not called, so the instance stands for
		''' an existing row rather than a pending insert.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching columnValue against the column named columnName. Pass one of the
		''' Columns constants, such as Columns.Parametro, so the name matches the database spelling
		''' exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by the Schema property. It only
		''' delegates to GetTableSchema, whose IsSchemaInitialized check turns later calls into
		''' no-ops.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily built table description. The first read while BaseSchema is still Nothing runs
		''' GetTableSchema. Because of this, CreateQuery and the typed column properties work even
		''' before any instance has been constructed.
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
		''' Describes dbo.C_ParametroCurriculoDisciplina for the SubSonicProviderEnsinoBasico
		''' provider. The order of the Columns.Add calls is a contract: the typed column properties
		''' read Schema.Columns by position 0 to 9. Inserting, removing or reordering a column here
		''' requires renumbering them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binding the table to this named provider determines which configured connection
				' its queries use.
				Dim schema As New TableSchema.Table("C_ParametroCurriculoDisciplina", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ParametroCurriculoDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_ParametroCurriculoDisciplina.ColumnName = "PK_ParametroCurriculoDisciplina"
				colvarPk_ParametroCurriculoDisciplina.DataType = DbType.Int32
				colvarPk_ParametroCurriculoDisciplina.MaxLength = 0
				' The key is an identity column, so its value comes from the database rather than
				' from code that builds a new record.
				colvarPk_ParametroCurriculoDisciplina.AutoIncrement = True
				colvarPk_ParametroCurriculoDisciplina.IsNullable = False
				colvarPk_ParametroCurriculoDisciplina.IsPrimaryKey = True
				colvarPk_ParametroCurriculoDisciplina.IsForeignKey = False
				colvarPk_ParametroCurriculoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_ParametroCurriculoDisciplina)

				Dim colvarAnoLectivoParametro As New TableSchema.TableColumn(schema)
				colvarAnoLectivoParametro.ColumnName = "AnoLectivoParametro"
				colvarAnoLectivoParametro.DataType = DbType.Int32
				colvarAnoLectivoParametro.MaxLength = 0
				colvarAnoLectivoParametro.AutoIncrement = False
				colvarAnoLectivoParametro.IsNullable = True
				colvarAnoLectivoParametro.IsPrimaryKey = False
				colvarAnoLectivoParametro.IsForeignKey = False
				colvarAnoLectivoParametro.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivoParametro)

				Dim colvarAppItem As New TableSchema.TableColumn(schema)
				colvarAppItem.ColumnName = "AppItem"
				colvarAppItem.DataType = DbType.Int32
				colvarAppItem.MaxLength = 0
				colvarAppItem.AutoIncrement = False
				colvarAppItem.IsNullable = True
				colvarAppItem.IsPrimaryKey = False
				colvarAppItem.IsForeignKey = False
				colvarAppItem.IsReadOnly = False
				schema.Columns.Add(colvarAppItem)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				' Text columns are declared with MaxLength 0 just like the numeric ones, so no
				' length limit is recorded at this layer.
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarFk_AreaParametroCurriculoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_AreaParametroCurriculoDisciplina.ColumnName = "FK_AreaParametroCurriculoDisciplina"
				colvarFk_AreaParametroCurriculoDisciplina.DataType = DbType.Int32
				colvarFk_AreaParametroCurriculoDisciplina.MaxLength = 0
				colvarFk_AreaParametroCurriculoDisciplina.AutoIncrement = False
				colvarFk_AreaParametroCurriculoDisciplina.IsNullable = True
				colvarFk_AreaParametroCurriculoDisciplina.IsPrimaryKey = False
				colvarFk_AreaParametroCurriculoDisciplina.IsForeignKey = False
				colvarFk_AreaParametroCurriculoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_AreaParametroCurriculoDisciplina)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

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

				Dim colvarOrdemParametro As New TableSchema.TableColumn(schema)
				colvarOrdemParametro.ColumnName = "OrdemParametro"
				colvarOrdemParametro.DataType = DbType.Int32
				colvarOrdemParametro.MaxLength = 0
				colvarOrdemParametro.AutoIncrement = False
				colvarOrdemParametro.IsNullable = True
				colvarOrdemParametro.IsPrimaryKey = False
				colvarOrdemParametro.IsForeignKey = False
				colvarOrdemParametro.IsReadOnly = False
				schema.Columns.Add(colvarOrdemParametro)

				Dim colvarParametro As New TableSchema.TableColumn(schema)
				colvarParametro.ColumnName = "Parametro"
				colvarParametro.DataType = DbType.String
				colvarParametro.MaxLength = 0
				colvarParametro.AutoIncrement = False
				colvarParametro.IsNullable = True
				colvarParametro.IsPrimaryKey = False
				colvarParametro.IsForeignKey = False
				colvarParametro.IsReadOnly = False
				schema.Columns.Add(colvarParametro)

				' The finished schema is stored in the shared BaseSchema, so the Schema property
				' returns it on later calls. It is then registered with the provider under the
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_ParametroCurriculoDisciplina", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. Reading Schema here builds the schema on demand, so
		''' this can be called before any record exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, not Nullable, because its column is declared
		''' non-nullable. The property and XML name use Pk_ while the database column is PK_; the
		''' Columns structure maps between the two.
		''' </summary>
		<XmlAttribute("Pk_ParametroCurriculoDisciplina")> _
		Public Property Pk_ParametroCurriculoDisciplina() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ParametroCurriculoDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ParametroCurriculoDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' A nullable integer exposed as a plain Integer: a NULL column reads back as 0. A stored 0
		''' also reads as 0, so use AnoLectivoParametroHasValue to tell the cases apart. For
		''' example, NULL gives 0 with HasValue False, while a stored 0 gives 0 with HasValue True.
		''' </summary>
		<XmlAttribute("AnoLectivoParametro")> _
		Public Property AnoLectivoParametro() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoParametro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivoParametro, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag, kept out of XML serialization. Reading it reports whether the column is
		''' non-NULL. Setting False writes NULL. Setting True writes 0 only when the column is NULL
		''' and leaves an existing value alone, so a stored 2015 stays 2015.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoParametroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoParametro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that setting the flag to True never
				' overwrites a value already present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoParametro)
				If Not value Then
					SetColumnValue(Columns.AnoLectivoParametro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivoParametro, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as AnoLectivoParametro; AppItemHasValue is the only way to
		''' distinguish NULL from a stored 0.
		''' </summary>
		<XmlAttribute("AppItem")> _
		Public Property AppItem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AppItem, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears AppItem to NULL; setting True turns NULL into 0 and otherwise
		''' changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property AppItemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem)
				If Not value Then
					SetColumnValue(Columns.AppItem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AppItem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text column passed straight through. A NULL column reads as Nothing, with no substitute
		''' value as the integer columns have.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' A NULL CreatedOn reads as 1 January 1900 rather than Nothing. A real stored 1900-01-01
		''' is therefore indistinguishable from NULL here; test CreatedOnHasValue instead of
		''' comparing dates.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL CreatedOn stores the same 1 January 1900 the getter already
		''' returned. CreatedOn therefore reads unchanged while HasValue flips to True. Setting
		''' False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, the same as a stored 0; use Fk_AreaParametroCurriculoDisciplinaHasValue
		''' to detect an unset value.
		''' </summary>
		<XmlAttribute("Fk_AreaParametroCurriculoDisciplina")> _
		Public Property Fk_AreaParametroCurriculoDisciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AreaParametroCurriculoDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same clear-or-initialise rule: False stores NULL, and True stores 0 only if
		''' the column is currently NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AreaParametroCurriculoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_AreaParametroCurriculoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AreaParametroCurriculoDisciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads 0 when the column is NULL; pair it with Fk_MatrizCurricularHasValue when the
		''' difference matters.
		''' </summary>
		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True writes 0 only over NULL, so an existing value survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL is reported as 0, so a caller that needs to know whether a number was ever set must
		''' check NumeroOfertaCursoHasValue.
		''' </summary>
		<XmlAttribute("NumeroOfertaCurso")> _
		Public Property NumeroOfertaCurso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroOfertaCurso, value)
			End Set
		End Property

		''' <summary>
		''' Clears the column to NULL on False; on True initialises a NULL column to 0 and leaves
		''' any other value untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroOfertaCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOfertaCurso)
				If Not value Then
					SetColumnValue(Columns.NumeroOfertaCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroOfertaCurso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL maps to 0 here too. Records sorted by this value therefore place unset ones
		''' together with those stored as 0.
		''' </summary>
		<XmlAttribute("OrdemParametro")> _
		Public Property OrdemParametro() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemParametro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.OrdemParametro, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL; True stores 0 only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemParametroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemParametro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.OrdemParametro)
				If Not value Then
					SetColumnValue(Columns.OrdemParametro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdemParametro, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returned as stored, so a NULL column yields Nothing and callers must allow for it before
		''' using string members.
		''' </summary>
		<XmlAttribute("Parametro")> _
		Public Property Parametro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Parametro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Parametro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property picks its column by index, in the order GetTableSchema adds
		''' them. Index 0 is PK_ParametroCurriculoDisciplina. Every call goes through Schema, so the
		''' first one can build the schema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ParametroCurriculoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AppItemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AreaParametroCurriculoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroOfertaCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last column added. A column appended after Parametro in GetTableSchema
		''' would take index 10 and need its own accessor.
		''' </summary>
		Public Shared ReadOnly Property ParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants used by the properties above and available to callers building
		''' queries. Each string must match the database column exactly; for example, it is
		''' FK_MatrizCurricular with upper-case FK although the member is Fk_MatrizCurricular.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member. This
			''' field satisfies that rule, since every name constant is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ParametroCurriculoDisciplina As String = "PK_ParametroCurriculoDisciplina"
			Public Shared AnoLectivoParametro As String = "AnoLectivoParametro"
			Public Shared AppItem As String = "AppItem"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Fk_AreaParametroCurriculoDisciplina As String = "FK_AreaParametroCurriculoDisciplina"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared NumeroOfertaCurso As String = "NumeroOfertaCurso"
			Public Shared OrdemParametro As String = "OrdemParametro"
			Public Shared Parametro As String = "Parametro"
		End Structure
#End Region
	End Class
End Namespace
