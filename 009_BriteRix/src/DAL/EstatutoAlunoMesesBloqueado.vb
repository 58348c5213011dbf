Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EstatutoAlunoMesesBloqueados table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EstatutoAlunoMesesBloqueado
		Inherits ActiveRecord(Of EstatutoAlunoMesesBloqueado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an unsaved row. The schema is registered first because SetDefaults and every
		''' later column read or write depend on it. MarkNew makes the next save insert a row rather
		''' than update one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. When
		''' useDatabaseDefaults is True, ForceDefaults applies defaults instead. When it is False,
		''' every column stays unset until it is assigned.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The parameterless constructor and both loading constructors apply column defaults
		''' through here; the boolean constructor does not.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are applied first, then LoadByKey replaces them with the stored row whose
		''' primary key is keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching columnName against columnValue instead of by key. Pass a name from the
		''' Columns structure so it matches a ColumnName defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so every constructor and the Schema property work from one table definition for
		''' the class.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing. This lets shared
		''' callers such as CreateQuery run before any record has been constructed.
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
		''' The IsSchemaInitialized check keeps repeat calls from building the table again. The
		''' order in which columns are added here fixes the indexes used by the typed column
		''' properties, 0 through 4. A new column must be appended at the end, or those properties
		''' would return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EstatutoAlunoMesesBloqueados", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EstatutoAlunoMesesBloqueados As New TableSchema.TableColumn(schema)
				colvarPk_EstatutoAlunoMesesBloqueados.ColumnName = "PK_EstatutoAlunoMesesBloqueados"
				colvarPk_EstatutoAlunoMesesBloqueados.DataType = DbType.Int32
				colvarPk_EstatutoAlunoMesesBloqueados.MaxLength = 0
				' The key is an identity value produced by the database on insert, so a new record
				' needs no key assigned.
				colvarPk_EstatutoAlunoMesesBloqueados.AutoIncrement = True
				colvarPk_EstatutoAlunoMesesBloqueados.IsNullable = False
				colvarPk_EstatutoAlunoMesesBloqueados.IsPrimaryKey = True
				colvarPk_EstatutoAlunoMesesBloqueados.IsForeignKey = False
				colvarPk_EstatutoAlunoMesesBloqueados.IsReadOnly = False
				schema.Columns.Add(colvarPk_EstatutoAlunoMesesBloqueados)

				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarBloqueado As New TableSchema.TableColumn(schema)
				colvarBloqueado.ColumnName = "Bloqueado"
				colvarBloqueado.DataType = DbType.Boolean
				colvarBloqueado.MaxLength = 0
				colvarBloqueado.AutoIncrement = False
				colvarBloqueado.IsNullable = True
				colvarBloqueado.IsPrimaryKey = False
				colvarBloqueado.IsForeignKey = False
				colvarBloqueado.IsReadOnly = False
				schema.Columns.Add(colvarBloqueado)

				' FK_Escola is the table's only column marked as a foreign key, and it points at
				' D_Escola.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				' Setting BaseSchema is what makes the Schema property stop rebuilding on later
				' calls.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_EstatutoAlunoMesesBloqueados", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a SubSonic query over this table, using the lazily built schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, because the column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_EstatutoAlunoMesesBloqueados")> _
		Public Property Pk_EstatutoAlunoMesesBloqueados() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EstatutoAlunoMesesBloqueados)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EstatutoAlunoMesesBloqueados, value)
			End Set
		End Property

		''' <summary>
		''' A null AnoLetivo reads as 0, so a 0 here cannot be told apart from a stored zero. Check
		''' AnoLetivoHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' Reading returns whether the column is non-null. Setting False writes null. Setting True
		''' stores 0 only when the column is null and otherwise keeps the existing value: null
		''' becomes 0, but 2014 stays 2014.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Bloqueado reads as False, the same as a stored False. BloqueadoHasValue separates
		''' the two cases.
		''' </summary>
		<XmlAttribute("Bloqueado")> _
		Public Property Bloqueado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloqueado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Bloqueado, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column writes an explicit False; setting False clears the column
		''' back to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property BloqueadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloqueado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Bloqueado)
				If Not value Then
					SetColumnValue(Columns.Bloqueado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Bloqueado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when FK_Escola is null, so check Fk_EscolaHasValue before using the result as
		''' a key.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' False writes null to FK_Escola; True turns a null into 0 and leaves any existing value
		''' as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Mes reads as 0. Neither the getter nor the setter checks the range of the value.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null Mes stores 0. An existing value such as 3 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 holds only because the primary key is added first in GetTableSchema; each Column
		''' property below relies on that same order.
		''' </summary>
		Public Shared ReadOnly Property Pk_EstatutoAlunoMesesBloqueadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property BloqueadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names passed to GetColumnValue and SetColumnValue. The strings
		''' keep the database's capitals, for example "PK_..." for the field
		''' Pk_EstatutoAlunoMesesBloqueados.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and every name
			''' below is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EstatutoAlunoMesesBloqueados As String = "PK_EstatutoAlunoMesesBloqueados"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Bloqueado As String = "Bloqueado"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Mes As String = "Mes"
		End Structure
#End Region
	End Class
End Namespace
