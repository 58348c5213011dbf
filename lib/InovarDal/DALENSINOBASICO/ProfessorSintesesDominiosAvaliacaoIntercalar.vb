Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSintesesDominiosAvaliacaoIntercalar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSintesesDominiosAvaliacaoIntercalar
		Inherits ActiveRecord(Of ProfessorSintesesDominiosAvaliacaoIntercalar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record meant for insertion. The schema step comes first because
		''' SetDefaults and every column accessor work from the column list. MarkNew then flags the
		''' instance as new, so a save through the SubSonic base inserts a row instead of updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no default step runs at all, so every column starts
		''' unset. With True, ForceDefaults takes the place of the SetDefaults call that the other
		''' constructors make. In both cases the record ends up marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Used by the parameterless, key and column-value constructors, so each of them applies
		''' defaults through the same single call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row through the base LoadByKey, matching keyID against the primary
		''' key, which is column 0 of the schema. Defaults are applied before the load, and the
		''' schema must exist before either step.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals the given value, for example Columns.Periodo
		''' with 2. Passing a name from the Columns structure keeps it identical to a column
		''' registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Forwards to GetTableSchema. It is Shared so that the Schema property can call it without
		''' an instance, and it runs at the start of every constructor.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use while BaseSchema is still Nothing, and otherwise returns
		''' the stored one. This lets shared members such as CreateQuery and the typed column
		''' properties work before any record is created.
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
		''' Describes the table once: its name, the dbo schema, the provider, and nine columns added
		''' in a fixed order that the typed column properties rely on. The IsSchemaInitialized guard
		''' stops the build from running again once the base holds a schema.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider named here is the same one that the finished schema is registered
				' with at the end of this method.
				Dim schema As New TableSchema.Table("P_ProfessorSintesesDominiosAvaliacaoIntercalar", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column 0 is the identity key. It is AutoIncrement and not nullable, so its value
				' comes from the database rather than from the caller.
				Dim colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar.ColumnName = "PK_ProfessorSinteseDominioAvaliacaoIntercalar"
				colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar.DataType = DbType.Int32
				colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar.MaxLength = 0
				colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar.AutoIncrement = True
				colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar.IsNullable = False
				colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar.IsPrimaryKey = True
				colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar.IsForeignKey = False
				colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSinteseDominioAvaliacaoIntercalar)

				' Every Int32 column from here on is nullable. Each maps to an Integer property
				' that reads null as 0, plus a HasValue flag that tells a stored 0 from a missing
				' value.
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

				Dim colvarFk_LinhaMatriculaNotasIntercalares As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaNotasIntercalares.ColumnName = "FK_LinhaMatriculaNotasIntercalares"
				colvarFk_LinhaMatriculaNotasIntercalares.DataType = DbType.Int32
				colvarFk_LinhaMatriculaNotasIntercalares.MaxLength = 0
				colvarFk_LinhaMatriculaNotasIntercalares.AutoIncrement = False
				colvarFk_LinhaMatriculaNotasIntercalares.IsNullable = True
				colvarFk_LinhaMatriculaNotasIntercalares.IsPrimaryKey = False
				colvarFk_LinhaMatriculaNotasIntercalares.IsForeignKey = False
				colvarFk_LinhaMatriculaNotasIntercalares.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaNotasIntercalares)

				' The three String columns (Nota, NotaDescricao and Sintese) get plain String
				' properties with no substitute value and no HasValue flag.
				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarNotaDescricao As New TableSchema.TableColumn(schema)
				colvarNotaDescricao.ColumnName = "NotaDescricao"
				colvarNotaDescricao.DataType = DbType.String
				colvarNotaDescricao.MaxLength = 0
				colvarNotaDescricao.AutoIncrement = False
				colvarNotaDescricao.IsNullable = True
				colvarNotaDescricao.IsPrimaryKey = False
				colvarNotaDescricao.IsForeignKey = False
				colvarNotaDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNotaDescricao)

				' The one Boolean column. Its property reads null as False.
				Dim colvarNotaPositiva As New TableSchema.TableColumn(schema)
				colvarNotaPositiva.ColumnName = "NotaPositiva"
				colvarNotaPositiva.DataType = DbType.Boolean
				colvarNotaPositiva.MaxLength = 0
				colvarNotaPositiva.AutoIncrement = False
				colvarNotaPositiva.IsNullable = True
				colvarNotaPositiva.IsPrimaryKey = False
				colvarNotaPositiva.IsForeignKey = False
				colvarNotaPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaPositiva)

				Dim colvarPeriodo As New TableSchema.TableColumn(schema)
				colvarPeriodo.ColumnName = "Periodo"
				colvarPeriodo.DataType = DbType.Int32
				colvarPeriodo.MaxLength = 0
				colvarPeriodo.AutoIncrement = False
				colvarPeriodo.IsNullable = True
				colvarPeriodo.IsPrimaryKey = False
				colvarPeriodo.IsForeignKey = False
				colvarPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarPeriodo)

				Dim colvarSintese As New TableSchema.TableColumn(schema)
				colvarSintese.ColumnName = "Sintese"
				colvarSintese.DataType = DbType.String
				colvarSintese.MaxLength = 0
				colvarSintese.AutoIncrement = False
				colvarSintese.IsNullable = True
				colvarSintese.IsPrimaryKey = False
				colvarSintese.IsForeignKey = False
				colvarSintese.IsReadOnly = False
				schema.Columns.Add(colvarSintese)

				' Stores the schema on the base class, which is what Schema checks, and registers
				' it with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorSintesesDominiosAvaliacaoIntercalar", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table. It goes through Schema, so the column list is built
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer rather than through Nullable, because the key column is declared
		''' not nullable. There is no HasValue flag for it.
		''' </summary>
		<XmlAttribute("Pk_ProfessorSinteseDominioAvaliacaoIntercalar")> _
		Public Property Pk_ProfessorSinteseDominioAvaliacaoIntercalar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSinteseDominioAvaliacaoIntercalar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSinteseDominioAvaliacaoIntercalar, value)
			End Set
		End Property

		''' <summary>
		''' Reads through Nullable(Of Integer) so that a null column becomes 0 instead of failing
		''' the conversion: null gives 0 and 7 gives 7. The setter always stores a number, so this
		''' property by itself never puts the column back to null.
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
		''' Null marker for AppItem, kept out of XML by XmlIgnore. Setting False stores null.
		''' Setting True on a null column stores 0. Setting True when a value exists changes
		''' nothing, so 7 stays 7.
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
		''' Follows the same null-to-0 rule as AppItem, so a 0 here could be a stored 0 or no value
		''' at all. The flag below tells the two apart.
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
		''' Among this class's properties, setting this flag to False is the only one that stores
		''' null in FK_AreaParametroCurriculoDisciplina.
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
		''' A null column reads as 0. Assigning any number, 0 included, stores it as a real value.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatriculaNotasIntercalares")> _
		Public Property Fk_LinhaMatriculaNotasIntercalares() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotasIntercalares)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaNotasIntercalares, value)
			End Set
		End Property

		''' <summary>
		''' The value property is an XML attribute while this flag is ignored. As a result, a null
		''' column is serialized as 0, and reading that XML back stores 0, not null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaNotasIntercalaresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotasIntercalares) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotasIntercalares)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaNotasIntercalares, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaNotasIntercalares, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Passed through as a String with no default substituted, unlike the numeric and Boolean
		''' properties.
		''' </summary>
		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		''' <summary>
		''' Like Nota, read and written as a String without any substitution.
		''' </summary>
		<XmlAttribute("NotaDescricao")> _
		Public Property NotaDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaDescricao, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as False, so False alone does not show whether False was stored or
		''' nothing was. NotaPositivaHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("NotaPositiva")> _
		Public Property NotaPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Turning the flag on over a null column stores False, the value the getter was already
		''' returning. Only the stored state changes, not what NotaPositiva reports.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A row with Periodo null and a row with Periodo 0 both return 0 here.
		''' </summary>
		<XmlAttribute("Periodo")> _
		Public Property Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Periodo, value)
			End Set
		End Property

		''' <summary>
		''' With Periodo stored as 3, setting this to False stores null; Periodo then reads 0 and
		''' this flag reads False. Setting it back to True stores 0, not 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If Not value Then
					SetColumnValue(Columns.Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Sintese is the last column added, at index 8, which is why SinteseColumn reads
		''' Schema.Columns(8).
		''' </summary>
		<XmlAttribute("Sintese")> _
		Public Property Sintese() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sintese)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sintese, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property indexes Schema.Columns by position, so the numbers must
		''' follow the Columns.Add order in GetTableSchema: 0 is the key and 8 is Sintese. Adding or
		''' moving a column there shifts every index after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSinteseDominioAvaliacaoIntercalarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AppItemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AreaParametroCurriculoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaNotasIntercalaresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NotaDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NotaPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property SinteseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as strings, used by every property accessor. The string values are what
		''' reach the data layer; for example, Pk_ProfessorSinteseDominioAvaliacaoIntercalar holds
		''' "PK_ProfessorSinteseDominioAvaliacaoIntercalar".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member, and every other member
			''' here is Shared, so this field fills that role.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorSinteseDominioAvaliacaoIntercalar As String = "PK_ProfessorSinteseDominioAvaliacaoIntercalar"
			Public Shared AppItem As String = "AppItem"
			Public Shared Fk_AreaParametroCurriculoDisciplina As String = "FK_AreaParametroCurriculoDisciplina"
			Public Shared Fk_LinhaMatriculaNotasIntercalares As String = "FK_LinhaMatriculaNotasIntercalares"
			Public Shared Nota As String = "Nota"
			Public Shared NotaDescricao As String = "NotaDescricao"
			Public Shared NotaPositiva As String = "NotaPositiva"
			Public Shared Periodo As String = "Periodo"
			Public Shared Sintese As String = "Sintese"
		End Structure
#End Region
	End Class
End Namespace
