Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalActivLectiva table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalActivLectiva
		Inherits ActiveRecord(Of PessoalActivLectiva)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared table schema on first use, applies the default column values through
		''' InitSetDefaults, and then calls MarkNew. The record is therefore flagged as a new row
		''' and not as one loaded from the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Works like the parameterless constructor, but it applies defaults only when
		''' useDatabaseDefaults is True, and it does so through ForceDefaults instead of
		''' SetDefaults. When the argument is False, the record is marked new with no default values
		''' applied at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' A thin wrapper around the inherited SetDefaults. Three constructors call it: the
		''' parameterless one, the key loader and the column/value loader.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key and never calls MarkNew. The schema must exist
		''' before LoadByKey runs, because the key column is found from the table metadata built in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column to a value. The names in the Columns structure below,
		''' such as Columns.IDFuncionario, are valid values for columnName.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Can be called repeatedly. GetTableSchema does its work only while IsSchemaInitialized is
		''' false, so every constructor can call this without rebuilding the schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing. Because of this, the shared
		''' column accessors and CreateQuery work even before any instance has been constructed.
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
		''' Describes the table once, for provider "SubSonicProviderVencimentos" and schema "dbo".
		''' The order in which columns are added fixes their positions, from DiretorDeTurma at 0 to
		''' PK_PessoalActivLectiva at 10. The typed column properties rely on those exact indexes,
		''' so inserting, removing or reordering a column here means renumbering them as well.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must match the name used for registration at the end of
				' this method. Otherwise the schema would be built for one provider and stored
				' with another.
				Dim schema As New TableSchema.Table("PessoalActivLectiva", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Every column before the key has the same settings: nullable, not a key, not
				' auto-increment and not read-only. Only the name and DbType differ, which is what
				' the property types below follow (Boolean, Int32, String, Double).
				Dim colvarDiretorDeTurma As New TableSchema.TableColumn(schema)
				colvarDiretorDeTurma.ColumnName = "DiretorDeTurma"
				colvarDiretorDeTurma.DataType = DbType.Boolean
				colvarDiretorDeTurma.MaxLength = 0
				colvarDiretorDeTurma.AutoIncrement = False
				colvarDiretorDeTurma.IsNullable = True
				colvarDiretorDeTurma.IsPrimaryKey = False
				colvarDiretorDeTurma.IsForeignKey = False
				colvarDiretorDeTurma.IsReadOnly = False
				schema.Columns.Add(colvarDiretorDeTurma)

				Dim colvarIDDisciplina As New TableSchema.TableColumn(schema)
				colvarIDDisciplina.ColumnName = "IDDisciplina"
				colvarIDDisciplina.DataType = DbType.Int32
				colvarIDDisciplina.MaxLength = 0
				colvarIDDisciplina.AutoIncrement = False
				colvarIDDisciplina.IsNullable = True
				colvarIDDisciplina.IsPrimaryKey = False
				colvarIDDisciplina.IsForeignKey = False
				colvarIDDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarIDDisciplina)

				Dim colvarIDFuncionario As New TableSchema.TableColumn(schema)
				colvarIDFuncionario.ColumnName = "IDFuncionario"
				colvarIDFuncionario.DataType = DbType.Int32
				colvarIDFuncionario.MaxLength = 0
				colvarIDFuncionario.AutoIncrement = False
				colvarIDFuncionario.IsNullable = True
				colvarIDFuncionario.IsPrimaryKey = False
				colvarIDFuncionario.IsForeignKey = False
				colvarIDFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarIDFuncionario)

				Dim colvarDisciplina As New TableSchema.TableColumn(schema)
				colvarDisciplina.ColumnName = "Disciplina"
				colvarDisciplina.DataType = DbType.String
				colvarDisciplina.MaxLength = 0
				colvarDisciplina.AutoIncrement = False
				colvarDisciplina.IsNullable = True
				colvarDisciplina.IsPrimaryKey = False
				colvarDisciplina.IsForeignKey = False
				colvarDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarDisciplina)

				Dim colvarTurma As New TableSchema.TableColumn(schema)
				colvarTurma.ColumnName = "Turma"
				colvarTurma.DataType = DbType.String
				colvarTurma.MaxLength = 0
				colvarTurma.AutoIncrement = False
				colvarTurma.IsNullable = True
				colvarTurma.IsPrimaryKey = False
				colvarTurma.IsForeignKey = False
				colvarTurma.IsReadOnly = False
				schema.Columns.Add(colvarTurma)

				Dim colvarIDCurso As New TableSchema.TableColumn(schema)
				colvarIDCurso.ColumnName = "IDCurso"
				colvarIDCurso.DataType = DbType.Int32
				colvarIDCurso.MaxLength = 0
				colvarIDCurso.AutoIncrement = False
				colvarIDCurso.IsNullable = True
				colvarIDCurso.IsPrimaryKey = False
				colvarIDCurso.IsForeignKey = False
				colvarIDCurso.IsReadOnly = False
				schema.Columns.Add(colvarIDCurso)

				' The three hour columns are stored as Double, so they can hold fractional
				' amounts; the matching properties expose them as Double.
				Dim colvarHorasTeoricas As New TableSchema.TableColumn(schema)
				colvarHorasTeoricas.ColumnName = "HorasTeoricas"
				colvarHorasTeoricas.DataType = DbType.Double
				colvarHorasTeoricas.MaxLength = 0
				colvarHorasTeoricas.AutoIncrement = False
				colvarHorasTeoricas.IsNullable = True
				colvarHorasTeoricas.IsPrimaryKey = False
				colvarHorasTeoricas.IsForeignKey = False
				colvarHorasTeoricas.IsReadOnly = False
				schema.Columns.Add(colvarHorasTeoricas)

				Dim colvarHorasPraticas As New TableSchema.TableColumn(schema)
				colvarHorasPraticas.ColumnName = "HorasPraticas"
				colvarHorasPraticas.DataType = DbType.Double
				colvarHorasPraticas.MaxLength = 0
				colvarHorasPraticas.AutoIncrement = False
				colvarHorasPraticas.IsNullable = True
				colvarHorasPraticas.IsPrimaryKey = False
				colvarHorasPraticas.IsForeignKey = False
				colvarHorasPraticas.IsReadOnly = False
				schema.Columns.Add(colvarHorasPraticas)

				Dim colvarHorasPCT As New TableSchema.TableColumn(schema)
				colvarHorasPCT.ColumnName = "HorasPCT"
				colvarHorasPCT.DataType = DbType.Double
				colvarHorasPCT.MaxLength = 0
				colvarHorasPCT.AutoIncrement = False
				colvarHorasPCT.IsNullable = True
				colvarHorasPCT.IsPrimaryKey = False
				colvarHorasPCT.IsForeignKey = False
				colvarHorasPCT.IsReadOnly = False
				schema.Columns.Add(colvarHorasPCT)

				' AnoLectivo is a String column and not a number, so any comparison or sorting on
				' it follows text rules.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.String
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' This is the only column that is the primary key, auto-increment and
				' non-nullable. It is also the one that LoadByKey in the keyID constructor matches
				' against.
				Dim colvarPk_PessoalActivLectiva As New TableSchema.TableColumn(schema)
				colvarPk_PessoalActivLectiva.ColumnName = "PK_PessoalActivLectiva"
				colvarPk_PessoalActivLectiva.DataType = DbType.Int32
				colvarPk_PessoalActivLectiva.MaxLength = 0
				colvarPk_PessoalActivLectiva.AutoIncrement = True
				colvarPk_PessoalActivLectiva.IsNullable = False
				colvarPk_PessoalActivLectiva.IsPrimaryKey = True
				colvarPk_PessoalActivLectiva.IsForeignKey = False
				colvarPk_PessoalActivLectiva.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalActivLectiva)

				' The finished schema becomes the shared BaseSchema used by Schema and the typed
				' column accessors. It is also registered with the provider under the table name
				' "PessoalActivLectiva".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("PessoalActivLectiva", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so a query can be created before any
		''' instance exists and the schema is built on demand.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The nullable column is exposed as a plain Boolean, so a stored NULL reads as False.
		''' Callers who need to tell NULL apart from a stored False must check
		''' DiretorDeTurmaHasValue. The setter always writes a non-null value.
		''' </summary>
		<XmlAttribute("DiretorDeTurma")> _
		Public Property DiretorDeTurma() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DiretorDeTurma)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.DiretorDeTurma, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML output by XmlIgnore. Setting False writes NULL. Setting True writes
		''' False only when the column is currently NULL, and otherwise leaves it alone. For
		''' example, a NULL column becomes False, while a stored True stays True.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiretorDeTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.DiretorDeTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DiretorDeTurma)
				If Not value Then
					SetColumnValue(Columns.DiretorDeTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiretorDeTurma, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern for an Int32 column: NULL reads as 0, so a returned 0 is ambiguous until
		''' IDDisciplinaHasValue is checked.
		''' </summary>
		<XmlAttribute("IDDisciplina")> _
		Public Property IDDisciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True on a NULL column writes 0 and leaves an existing
		''' value, such as 12, unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDDisciplina)
				If Not value Then
					SetColumnValue(Columns.IDDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDDisciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, exactly as with IDDisciplina. The setter always stores the given
		''' Integer.
		''' </summary>
		<XmlAttribute("IDFuncionario")> _
		Public Property IDFuncionario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL. True fills in 0 only when no value is present.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFuncionario)
				If Not value Then
					SetColumnValue(Columns.IDFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns are read directly, so a NULL comes back as Nothing rather than an empty
		''' string. For this reason they have no HasValue companion.
		''' </summary>
		<XmlAttribute("Disciplina")> _
		Public Property Disciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disciplina, value)
			End Set
		End Property

		''' <summary>
		''' Like Disciplina, this is a direct read and write of a nullable string column.
		''' </summary>
		<XmlAttribute("Turma")> _
		Public Property Turma() As String
			Get
				Return GetColumnValue(Of String)(Columns.Turma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Turma, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Check IDCursoHasValue to tell a missing course apart from a stored 0.
		''' </summary>
		<XmlAttribute("IDCurso")> _
		Public Property IDCurso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDCurso, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True writes 0 only over a NULL and keeps any existing value.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCurso)
				If Not value Then
					SetColumnValue(Columns.IDCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDCurso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A Double column read through Nullable(Of Double), where NULL reads as 0. For example, a
		''' stored 2.5 returns 2.5 and a NULL returns 0.
		''' </summary>
		<XmlAttribute("HorasTeoricas")> _
		Public Property HorasTeoricas() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasTeoricas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasTeoricas, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0, so a later read returns 0 and this flag reports
		''' True.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasTeoricasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasTeoricas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasTeoricas)
				If Not value Then
					SetColumnValue(Columns.HorasTeoricas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasTeoricas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 rule as HorasTeoricas.
		''' </summary>
		<XmlAttribute("HorasPraticas")> _
		Public Property HorasPraticas() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasPraticas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasPraticas, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column. True fills in 0 only when it is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasPraticasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasPraticas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasPraticas)
				If Not value Then
					SetColumnValue(Columns.HorasPraticas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasPraticas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 rule as the other hour columns.
		''' </summary>
		<XmlAttribute("HorasPCT")> _
		Public Property HorasPCT() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasPCT)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasPCT, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True writes 0 only over a NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasPCTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasPCT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasPCT)
				If Not value Then
					SetColumnValue(Columns.HorasPCT, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasPCT, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A plain nullable string, where NULL comes back as Nothing.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLectivo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Read as a non-nullable Integer, unlike the other integer columns, because the schema
		''' marks this column non-nullable. It has no HasValue companion for the same reason.
		''' </summary>
		<XmlAttribute("Pk_PessoalActivLectiva")> _
		Public Property Pk_PessoalActivLectiva() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalActivLectiva)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalActivLectiva, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid only because DiretorDeTurma is the first column added in
		''' GetTableSchema. Each accessor here depends on that insertion order.
		''' </summary>
		Public Shared ReadOnly Property DiretorDeTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IDDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property IDFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property IDCursoColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the sixth column added, IDCurso. This holds only while the columns
				' before it keep their places.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property HorasTeoricasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property HorasPraticasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property HorasPCTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PessoalActivLectivaColumn() As TableSchema.TableColumn
			Get
				' Index 10 is the last column added, the primary key. Adding a column in
				' GetTableSchema after it would not shift this index, but adding one before it
				' would.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the shared column-name strings that every property getter and setter passes to
		''' GetColumnValue and SetColumnValue. These same strings can be passed to the column/value
		''' constructor.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared DiretorDeTurma As String = "DiretorDeTurma"
			Public Shared IDDisciplina As String = "IDDisciplina"
			Public Shared IDFuncionario As String = "IDFuncionario"
			Public Shared Disciplina As String = "Disciplina"
			Public Shared Turma As String = "Turma"
			Public Shared IDCurso As String = "IDCurso"
			Public Shared HorasTeoricas As String = "HorasTeoricas"
			Public Shared HorasPraticas As String = "HorasPraticas"
			Public Shared HorasPCT As String = "HorasPCT"
			Public Shared AnoLectivo As String = "AnoLectivo"
			''' <summary>
			''' The member is spelled Pk_, but its value uses "PK_", which matches the ColumnName
			''' given in GetTableSchema. The value must match the schema name, not the member name.
			''' </summary>
			Public Shared Pk_PessoalActivLectiva As String = "PK_PessoalActivLectiva"
		End Structure
#End Region
	End Class
End Namespace
