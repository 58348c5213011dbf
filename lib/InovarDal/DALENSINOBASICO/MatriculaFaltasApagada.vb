Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaFaltasApagadas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaFaltasApagada
		Inherits ActiveRecord(Of MatriculaFaltasApagada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The shared table schema is built first, then
		''' SetDefaults fills initial column values, and MarkNew flags the instance as unsaved so a
		''' later save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' A second blank constructor that never calls SetDefaults. ForceDefaults runs only when
		''' useDatabaseDefaults is True, so passing False applies neither default step before
		''' MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper so the parameterless constructor and both loading constructors make the
		''' same single call into the base SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its key column, PK_MatriculaFaltasApagadas, after the schema
		''' exists and defaults are applied. MarkNew is not called here, so the instance reflects
		''' whatever the load found.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column instead of the key. columnName should be one of the Columns
		''' strings, such as Columns.NomeTurma, so that it matches a column registered in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property call this. It only forwards to GetTableSchema,
		''' whose initialization guard turns repeated calls into no-ops after the first build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared accessor used by CreateQuery and by all the typed-column properties. When
		''' BaseSchema is still Nothing it builds the schema on demand, so static callers can use it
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
		''' Builds this type's table definition once. Fourteen columns are added in a fixed order,
		''' the result is stored in BaseSchema, and it is registered with the
		''' SubSonicProviderEnsinoBasico provider under the table name. The position-based
		''' typed-column properties depend on the order of these Add calls.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Skips the whole build when the base already reports the schema as initialized, so
			' the provider does not receive the same table twice.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaFaltasApagadas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key. It is auto-increment and not nullable, so a new record leaves it
				' for the database to assign on insert.
				Dim colvarPk_MatriculaFaltasApagadas As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaFaltasApagadas.ColumnName = "PK_MatriculaFaltasApagadas"
				colvarPk_MatriculaFaltasApagadas.DataType = DbType.Int32
				colvarPk_MatriculaFaltasApagadas.MaxLength = 0
				colvarPk_MatriculaFaltasApagadas.AutoIncrement = True
				colvarPk_MatriculaFaltasApagadas.IsNullable = False
				colvarPk_MatriculaFaltasApagadas.IsPrimaryKey = True
				colvarPk_MatriculaFaltasApagadas.IsForeignKey = False
				colvarPk_MatriculaFaltasApagadas.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaFaltasApagadas)

				' This column and every one after it is declared nullable, which is why the
				' matching properties read through Nullable and substitute 0 or 1900-01-01.
				' IsForeignKey is False on every column here, so the schema declares no relations
				' despite the FK prefixes.
				Dim colvarFk_AlunoFaltasNotasApagadas As New TableSchema.TableColumn(schema)
				colvarFk_AlunoFaltasNotasApagadas.ColumnName = "FK_AlunoFaltasNotasApagadas"
				colvarFk_AlunoFaltasNotasApagadas.DataType = DbType.Int32
				colvarFk_AlunoFaltasNotasApagadas.MaxLength = 0
				colvarFk_AlunoFaltasNotasApagadas.AutoIncrement = False
				colvarFk_AlunoFaltasNotasApagadas.IsNullable = True
				colvarFk_AlunoFaltasNotasApagadas.IsPrimaryKey = False
				colvarFk_AlunoFaltasNotasApagadas.IsForeignKey = False
				colvarFk_AlunoFaltasNotasApagadas.IsReadOnly = False
				schema.Columns.Add(colvarFk_AlunoFaltasNotasApagadas)

				Dim colvarFk_MotivoJustificacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_MotivoJustificacaoFalta.ColumnName = "FK_MotivoJustificacaoFalta"
				colvarFk_MotivoJustificacaoFalta.DataType = DbType.Int32
				colvarFk_MotivoJustificacaoFalta.MaxLength = 0
				colvarFk_MotivoJustificacaoFalta.AutoIncrement = False
				colvarFk_MotivoJustificacaoFalta.IsNullable = True
				colvarFk_MotivoJustificacaoFalta.IsPrimaryKey = False
				colvarFk_MotivoJustificacaoFalta.IsForeignKey = False
				colvarFk_MotivoJustificacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_MotivoJustificacaoFalta)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "Fk_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "Fk_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplinar.ColumnName = "Fk_GrupoOpcaoDisciplinar"
				colvarFk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplinar.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplinar.IsNullable = True
				colvarFk_GrupoOpcaoDisciplinar.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsForeignKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

				' First text column. Its MaxLength of 100 compares with 10 for HoraInicio and
				' HoraTermo and 255 for DeletedBy further on.
				Dim colvarNomeTurma As New TableSchema.TableColumn(schema)
				colvarNomeTurma.ColumnName = "NomeTurma"
				colvarNomeTurma.DataType = DbType.String
				colvarNomeTurma.MaxLength = 100
				colvarNomeTurma.AutoIncrement = False
				colvarNomeTurma.IsNullable = True
				colvarNomeTurma.IsPrimaryKey = False
				colvarNomeTurma.IsForeignKey = False
				colvarNomeTurma.IsReadOnly = False
				schema.Columns.Add(colvarNomeTurma)

				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "Fk_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				' DataFalta and DeletedOn are the only DateTime columns in this table, and their
				' getters return 1900-01-01 when the column is null.
				Dim colvarDataFalta As New TableSchema.TableColumn(schema)
				colvarDataFalta.ColumnName = "DataFalta"
				colvarDataFalta.DataType = DbType.DateTime
				colvarDataFalta.MaxLength = 0
				colvarDataFalta.AutoIncrement = False
				colvarDataFalta.IsNullable = True
				colvarDataFalta.IsPrimaryKey = False
				colvarDataFalta.IsForeignKey = False
				colvarDataFalta.IsReadOnly = False
				schema.Columns.Add(colvarDataFalta)

				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 10
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 10
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				Dim colvarFk_TipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TipoFalta.ColumnName = "Fk_TipoFalta"
				colvarFk_TipoFalta.DataType = DbType.Int32
				colvarFk_TipoFalta.MaxLength = 0
				colvarFk_TipoFalta.AutoIncrement = False
				colvarFk_TipoFalta.IsNullable = True
				colvarFk_TipoFalta.IsPrimaryKey = False
				colvarFk_TipoFalta.IsForeignKey = False
				colvarFk_TipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoFalta)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 255
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' BaseSchema is assigned before provider registration. The Schema property tests
				' BaseSchema, so once this line runs, later lookups return without rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaFaltasApagadas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query bound to this table. It goes through Schema, so it works even when
		''' no instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer with no null handling because the column is declared
		''' not nullable. The XML attribute name uses Pk_ while the database column uses PK_; the
		''' two names are set independently.
		''' </summary>
		<XmlAttribute("Pk_MatriculaFaltasApagadas")> _
		Public Property Pk_MatriculaFaltasApagadas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaFaltasApagadas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaFaltasApagadas, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads back as 0, so this property alone cannot tell a missing reference
		''' from a stored 0. The companion HasValue flag is XmlIgnore, so XML serialization writes a
		''' null as 0. The setter always stores the given value and never stores null.
		''' </summary>
		<XmlAttribute("Fk_AlunoFaltasNotasApagadas")> _
		Public Property Fk_AlunoFaltasNotasApagadas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes null. Setting True writes 0 only when the column is currently null
		''' and leaves an existing value untouched. Example: with the column null, assigning True
		''' stores 0, after which Fk_AlunoFaltasNotasApagadas reads 0 and this flag reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoFaltasNotasApagadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas)
				If Not value Then
					SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 read as Fk_AlunoFaltasNotasApagadas, paired with the HasValue
		''' flag that follows.
		''' </summary>
		<XmlAttribute("Fk_MotivoJustificacaoFalta")> _
		Public Property Fk_MotivoJustificacaoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same two-way rule as Fk_AlunoFaltasNotasApagadasHasValue, including storing
		''' 0 when True is assigned to a null column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MotivoJustificacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0. Use Fk_MatrizCurricularHasValue to tell null apart from a
		''' stored 0.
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
		''' Unlike the two flags above, this setter acts only on False, clearing the column to null.
		''' Assigning True to a null column leaves it null, so the flag still reads False
		''' afterwards. Every later HasValue setter in this class follows this one-sided rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0, so check Fk_DisciplinaHasValue before treating 0 as a real
		''' reference.
		''' </summary>
		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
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

		''' <summary>
		''' Assigning False nulls the column; assigning True has no effect.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_Disciplina, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0, following the same pattern as the other integer references.
		''' </summary>
		<XmlAttribute("Fk_GrupoOpcaoDisciplinar")> _
		Public Property Fk_GrupoOpcaoDisciplinar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, value)
			End Set
		End Property

		''' <summary>
		''' Only False takes effect, clearing the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
			End Set
		End Property

		''' <summary>
		''' Text columns have no HasValue companion. Assigning Nothing passes it straight to
		''' SetColumnValue, which is the same call the HasValue setters use to clear a column.
		''' </summary>
		<XmlAttribute("NomeTurma")> _
		Public Property NomeTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTurma, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		''' <summary>
		''' Assigning False nulls the column; assigning True is ignored.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_Ano, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null DataFalta reads as 1900-01-01 rather than failing, so date comparisons should
		''' check DataFaltaHasValue first. Assigning a date always stores it.
		''' </summary>
		<XmlAttribute("DataFalta")> _
		Public Property DataFalta() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFalta, value)
			End Set
		End Property

		''' <summary>
		''' Only False has an effect, nulling the column. Assigning True to a null column does not
		''' store 1900-01-01, so DataFalta keeps reading the fallback and this flag stays False.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.DataFalta, Nothing)
			End Set
		End Property

		''' <summary>
		''' Stored as a string rather than a time value. The schema declares a maximum of 10
		''' characters.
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

		''' <summary>
		''' Same 10-character string column as HoraInicio, with no parsing or validation in this
		''' class.
		''' </summary>
		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0.
		''' </summary>
		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoFalta, value)
			End Set
		End Property

		''' <summary>
		''' Assigning False clears the column to null; assigning True is ignored.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_TipoFalta, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 1900-01-01, so check DeletedOnHasValue before treating the value
		''' as a real timestamp.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same one-sided setter: False nulls the column and True does nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.DeletedOn, Nothing)
			End Set
		End Property

		''' <summary>
		''' Plain string column, declared in the schema with a maximum of 255 characters.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors return schema entries by position. Index 0 is only correct
		''' while PK_MatriculaFaltasApagadas stays the first column added in GetTableSchema, and
		''' inserting or reordering an Add call shifts every index after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaFaltasApagadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoFaltasNotasApagadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MotivoJustificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is NomeTurma, the seventh Add, which follows the six integer columns.
		''' </summary>
		Public Shared ReadOnly Property NomeTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is DataFalta. It comes after Fk_Ano at 7, matching the Add order rather than the
		''' grouping of the properties.
		''' </summary>
		Public Shared ReadOnly Property DataFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is the last of the fourteen columns added, so it is the highest valid index.
		''' </summary>
		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants used by every property getter and setter. Each string must match a
		''' ColumnName from GetTableSchema exactly, including the upper-case PK_ and FK_ prefixes on
		''' the first three.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, so this field
			''' only lets the type compile. The useful members are the Shared strings.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatriculaFaltasApagadas As String = "PK_MatriculaFaltasApagadas"
			Public Shared Fk_AlunoFaltasNotasApagadas As String = "FK_AlunoFaltasNotasApagadas"
			Public Shared Fk_MotivoJustificacaoFalta As String = "FK_MotivoJustificacaoFalta"
			Public Shared Fk_MatrizCurricular As String = "Fk_MatrizCurricular"
			Public Shared Fk_Disciplina As String = "Fk_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "Fk_GrupoOpcaoDisciplinar"
			Public Shared NomeTurma As String = "NomeTurma"
			Public Shared Fk_Ano As String = "Fk_Ano"
			Public Shared DataFalta As String = "DataFalta"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared Fk_TipoFalta As String = "Fk_TipoFalta"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
