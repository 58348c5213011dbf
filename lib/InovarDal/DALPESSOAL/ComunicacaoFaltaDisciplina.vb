Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ComunicacaoFaltaDisciplinas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ComunicacaoFaltaDisciplina
		Inherits ActiveRecord(Of ComunicacaoFaltaDisciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs the schema setup first so that column access works, then applies SetDefaults and
		''' marks the record new, so a later save treats it as a fresh row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With true it
		''' applies ForceDefaults instead; with false no defaults are applied before MarkNew.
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
		''' There is no MarkNew here; the record's state is left to LoadByKey, which fills the
		''' columns from the row whose primary key equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings, such as Columns.Turma_Ano, so that it
		''' matches a column registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching any column, so the shared schema exists
		''' before any column value is read or set.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so shared callers such as CreateQuery and the typed column
		''' accessors work even when no instance has been constructed.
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
		''' The IsSchemaInitialized guard means the column list is built and registered with the
		''' provider once, not once per constructed record. The order of the Columns.Add calls fixes
		''' the indexes 0 to 6 that the typed column accessors read, so inserting or reordering a
		''' column shifts them all.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and the provider name here must match the AddSchema call at the
				' end, or queries would resolve a different schema.
				Dim schema As New TableSchema.Table("ComunicacaoFaltaDisciplinas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Of the seven columns, this is the only integer that is nullable, which is why
				' its property comes with a HasValue companion.
				Dim colvarFk_ComunicacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_ComunicacaoFalta.ColumnName = "FK_ComunicacaoFalta"
				colvarFk_ComunicacaoFalta.DataType = DbType.Int32
				colvarFk_ComunicacaoFalta.MaxLength = 0
				colvarFk_ComunicacaoFalta.AutoIncrement = False
				colvarFk_ComunicacaoFalta.IsNullable = True
				colvarFk_ComunicacaoFalta.IsPrimaryKey = False
				colvarFk_ComunicacaoFalta.IsForeignKey = False
				colvarFk_ComunicacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_ComunicacaoFalta)

				Dim colvarTurma_Disciplina As New TableSchema.TableColumn(schema)
				colvarTurma_Disciplina.ColumnName = "Turma_Disciplina"
				colvarTurma_Disciplina.DataType = DbType.String
				colvarTurma_Disciplina.MaxLength = 0
				colvarTurma_Disciplina.AutoIncrement = False
				colvarTurma_Disciplina.IsNullable = True
				colvarTurma_Disciplina.IsPrimaryKey = False
				colvarTurma_Disciplina.IsForeignKey = False
				colvarTurma_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarTurma_Disciplina)

				Dim colvarTurma_Ano As New TableSchema.TableColumn(schema)
				colvarTurma_Ano.ColumnName = "Turma_Ano"
				colvarTurma_Ano.DataType = DbType.String
				colvarTurma_Ano.MaxLength = 0
				colvarTurma_Ano.AutoIncrement = False
				colvarTurma_Ano.IsNullable = True
				colvarTurma_Ano.IsPrimaryKey = False
				colvarTurma_Ano.IsForeignKey = False
				colvarTurma_Ano.IsReadOnly = False
				schema.Columns.Add(colvarTurma_Ano)

				Dim colvarTurma_Nome As New TableSchema.TableColumn(schema)
				colvarTurma_Nome.ColumnName = "Turma_Nome"
				colvarTurma_Nome.DataType = DbType.String
				colvarTurma_Nome.MaxLength = 0
				colvarTurma_Nome.AutoIncrement = False
				colvarTurma_Nome.IsNullable = True
				colvarTurma_Nome.IsPrimaryKey = False
				colvarTurma_Nome.IsForeignKey = False
				colvarTurma_Nome.IsReadOnly = False
				schema.Columns.Add(colvarTurma_Nome)

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraFim As New TableSchema.TableColumn(schema)
				colvarHoraFim.ColumnName = "HoraFim"
				colvarHoraFim.DataType = DbType.String
				colvarHoraFim.MaxLength = 0
				colvarHoraFim.AutoIncrement = False
				colvarHoraFim.IsNullable = True
				colvarHoraFim.IsPrimaryKey = False
				colvarHoraFim.IsForeignKey = False
				colvarHoraFim.IsReadOnly = False
				schema.Columns.Add(colvarHoraFim)

				' AutoIncrement makes the database assign this key on insert, so a new record's
				' value is only meaningful after it is saved.
				Dim colvarPk_ComunicacaoFaltaDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_ComunicacaoFaltaDisciplina.ColumnName = "PK_ComunicacaoFaltaDisciplina"
				colvarPk_ComunicacaoFaltaDisciplina.DataType = DbType.Int32
				colvarPk_ComunicacaoFaltaDisciplina.MaxLength = 0
				colvarPk_ComunicacaoFaltaDisciplina.AutoIncrement = True
				colvarPk_ComunicacaoFaltaDisciplina.IsNullable = False
				colvarPk_ComunicacaoFaltaDisciplina.IsPrimaryKey = True
				colvarPk_ComunicacaoFaltaDisciplina.IsForeignKey = False
				colvarPk_ComunicacaoFaltaDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_ComunicacaoFaltaDisciplina)

				' BaseSchema is what the Schema property returns; setting it here ends the lazy
				' build that Schema triggers when it is Nothing.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ComunicacaoFaltaDisciplinas", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query over this table's schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_ComunicacaoFalta")> _
		Public Property Fk_ComunicacaoFalta() As Integer
			Get
				' A database null reads back as 0, so a stored 0 and a missing link look the same
				' here; use Fk_ComunicacaoFaltaHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ComunicacaoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ComunicacaoFaltaHasValue() As Boolean
			Get
				' True only when the column holds a non-null value, including a stored 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to null. Setting True on a null column stores 0.
				' Setting True on a column that already holds a value, for example 42, leaves 42
				' unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_ComunicacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ComunicacaoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Turma_Disciplina")> _
		Public Property Turma_Disciplina() As String
			Get
				' The text columns are returned exactly as stored, so a database null comes back
				' as Nothing rather than an empty string.
				Return GetColumnValue(Of String)(Columns.Turma_Disciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Turma_Disciplina, value)
			End Set
		End Property

		<XmlAttribute("Turma_Ano")> _
		Public Property Turma_Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Turma_Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Turma_Ano, value)
			End Set
		End Property

		<XmlAttribute("Turma_Nome")> _
		Public Property Turma_Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Turma_Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Turma_Nome, value)
			End Set
		End Property

		''' <summary>
		''' HoraInicio and HoraFim are kept as strings in the schema, so no time parsing or ordering
		''' check happens in this class.
		''' </summary>
		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraFim")> _
		Public Property HoraFim() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraFim)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraFim, value)
			End Set
		End Property

		<XmlAttribute("Pk_ComunicacaoFaltaDisciplina")> _
		Public Property Pk_ComunicacaoFaltaDisciplina() As Integer
			Get
				' This reads the value directly, without the null handling used for
				' Fk_ComunicacaoFalta, which fits a key column the schema declares non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ComunicacaoFaltaDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ComunicacaoFaltaDisciplina, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index below must match the position at which GetTableSchema added that column.
		''' Index 0 is FK_ComunicacaoFalta and index 6 is the primary key.
		''' </summary>
		Public Shared ReadOnly Property Fk_ComunicacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Turma_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Turma_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Turma_NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HoraFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_ComunicacaoFaltaDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings that the properties pass to GetColumnValue and
		''' SetColumnValue, so each string must equal the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' is that member; the names themselves are all shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The property is spelled Fk_ but the column is FK_ComunicacaoFalta; this string, not
			''' the property name, is what reaches the schema.
			''' </summary>
			Public Shared Fk_ComunicacaoFalta As String = "FK_ComunicacaoFalta"
			Public Shared Turma_Disciplina As String = "Turma_Disciplina"
			Public Shared Turma_Ano As String = "Turma_Ano"
			Public Shared Turma_Nome As String = "Turma_Nome"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraFim As String = "HoraFim"
			Public Shared Pk_ComunicacaoFaltaDisciplina As String = "PK_ComunicacaoFaltaDisciplina"
		End Structure
#End Region
	End Class
End Namespace
