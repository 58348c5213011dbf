Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ApagouFaltaAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ApagouFaltaAluno
		Inherits ActiveRecord(Of ApagouFaltaAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built first because SetDefaults and
		''' every setter look columns up in it. Defaults are applied next, and MarkNew last, so that
		''' Save inserts a new row instead of updating.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False skips defaults entirely, so all fourteen columns start unset. True applies them
		''' through ForceDefaults instead of SetDefaults.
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
		''' Loads the row whose PK_ApagouFaltaAluno equals keyID. The schema must already exist
		''' because LoadByKey builds its query from the key column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row that matches a single column, for example (Columns.Fk_LinhaMatricula, id).
		''' Names from the Columns structure keep the exact "FK_"/"PK_" spelling the schema uses.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Built on first use, so the shared typed column accessors and CreateQuery work before any
		''' record has been created.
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
		''' IsSchemaInitialized makes this a one-time build. The order of the fourteen Columns.Add
		''' calls fixes the indexes 0 to 13 returned by the typed column accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ApagouFaltaAluno", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ApagouFaltaAluno As New TableSchema.TableColumn(schema)
				colvarPk_ApagouFaltaAluno.ColumnName = "PK_ApagouFaltaAluno"
				colvarPk_ApagouFaltaAluno.DataType = DbType.Int32
				colvarPk_ApagouFaltaAluno.MaxLength = 0
				' The key is auto-incremented and not nullable. This is why Pk_ApagouFaltaAluno
				' reads a plain Integer with no NULL fallback, while every other Integer column
				' maps NULL to 0.
				colvarPk_ApagouFaltaAluno.AutoIncrement = True
				colvarPk_ApagouFaltaAluno.IsNullable = False
				colvarPk_ApagouFaltaAluno.IsPrimaryKey = True
				colvarPk_ApagouFaltaAluno.IsForeignKey = False
				colvarPk_ApagouFaltaAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_ApagouFaltaAluno)

				Dim colvarFk_MotivoJustificacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_MotivoJustificacaoFalta.ColumnName = "FK_MotivoJustificacaoFalta"
				colvarFk_MotivoJustificacaoFalta.DataType = DbType.Int32
				colvarFk_MotivoJustificacaoFalta.MaxLength = 0
				colvarFk_MotivoJustificacaoFalta.AutoIncrement = False
				colvarFk_MotivoJustificacaoFalta.IsNullable = True
				colvarFk_MotivoJustificacaoFalta.IsPrimaryKey = False
				' This column is not flagged as a foreign key. Of the integer columns, only
				' FK_LinhaMatricula and FK_ProfessorSumario carry that flag and a target table.
				colvarFk_MotivoJustificacaoFalta.IsForeignKey = False
				colvarFk_MotivoJustificacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_MotivoJustificacaoFalta)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				' CreatedBy is declared with length 50 and TipoPrograma with 255. HoraInicio and
				' HoraTermo are left at 0.
				colvarCreatedBy.MaxLength = 50
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				' CreatedOn and DataFalta are the two DateTime columns. Both read back as
				' 1900-01-01 when NULL.
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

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

				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = True
				colvarFk_LinhaMatricula.IsReadOnly = False
				' Foreign key to M_LinhaMatricula. FK_LinhaMatriculaFalta, the next column, is
				' declared as a plain integer.
				colvarFk_LinhaMatricula.ForeignKeyTableName = "M_LinhaMatricula"
				schema.Columns.Add(colvarFk_LinhaMatricula)

				Dim colvarFk_LinhaMatriculaFalta As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaFalta.ColumnName = "FK_LinhaMatriculaFalta"
				colvarFk_LinhaMatriculaFalta.DataType = DbType.Int32
				colvarFk_LinhaMatriculaFalta.MaxLength = 0
				colvarFk_LinhaMatriculaFalta.AutoIncrement = False
				colvarFk_LinhaMatriculaFalta.IsNullable = True
				colvarFk_LinhaMatriculaFalta.IsPrimaryKey = False
				colvarFk_LinhaMatriculaFalta.IsForeignKey = False
				colvarFk_LinhaMatriculaFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaFalta)

				Dim colvarFk_ProfessorSumario As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSumario.ColumnName = "FK_ProfessorSumario"
				colvarFk_ProfessorSumario.DataType = DbType.Int32
				colvarFk_ProfessorSumario.MaxLength = 0
				colvarFk_ProfessorSumario.AutoIncrement = False
				colvarFk_ProfessorSumario.IsNullable = True
				colvarFk_ProfessorSumario.IsPrimaryKey = False
				colvarFk_ProfessorSumario.IsForeignKey = True
				colvarFk_ProfessorSumario.IsReadOnly = False
				' Foreign key to P_ProfessorSumario.
				colvarFk_ProfessorSumario.ForeignKeyTableName = "P_ProfessorSumario"
				schema.Columns.Add(colvarFk_ProfessorSumario)

				Dim colvarFk_TempoTipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TempoTipoFalta.ColumnName = "FK_TempoTipoFalta"
				colvarFk_TempoTipoFalta.DataType = DbType.Int32
				colvarFk_TempoTipoFalta.MaxLength = 0
				colvarFk_TempoTipoFalta.AutoIncrement = False
				colvarFk_TempoTipoFalta.IsNullable = True
				colvarFk_TempoTipoFalta.IsPrimaryKey = False
				colvarFk_TempoTipoFalta.IsForeignKey = False
				colvarFk_TempoTipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_TempoTipoFalta)

				Dim colvarFk_TipoFalta As New TableSchema.TableColumn(schema)
				colvarFk_TipoFalta.ColumnName = "FK_TipoFalta"
				colvarFk_TipoFalta.DataType = DbType.Int32
				colvarFk_TipoFalta.MaxLength = 0
				colvarFk_TipoFalta.AutoIncrement = False
				colvarFk_TipoFalta.IsNullable = True
				colvarFk_TipoFalta.IsPrimaryKey = False
				colvarFk_TipoFalta.IsForeignKey = False
				colvarFk_TipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoFalta)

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

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				Dim colvarTempo As New TableSchema.TableColumn(schema)
				colvarTempo.ColumnName = "Tempo"
				colvarTempo.DataType = DbType.Int32
				colvarTempo.MaxLength = 0
				colvarTempo.AutoIncrement = False
				colvarTempo.IsNullable = True
				colvarTempo.IsPrimaryKey = False
				colvarTempo.IsForeignKey = False
				colvarTempo.IsReadOnly = False
				schema.Columns.Add(colvarTempo)

				Dim colvarTipoPrograma As New TableSchema.TableColumn(schema)
				colvarTipoPrograma.ColumnName = "TipoPrograma"
				colvarTipoPrograma.DataType = DbType.String
				' TipoPrograma is the last column added, so it ends up at index 13.
				colvarTipoPrograma.MaxLength = 255
				colvarTipoPrograma.AutoIncrement = False
				colvarTipoPrograma.IsNullable = True
				colvarTipoPrograma.IsPrimaryKey = False
				colvarTipoPrograma.IsForeignKey = False
				colvarTipoPrograma.IsReadOnly = False
				schema.Columns.Add(colvarTipoPrograma)

				' BaseSchema is set before AddSchema, so Schema returns the same object that the
				' provider registers under D_ApagouFaltaAluno.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_ApagouFaltaAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, so calling it before any record exists still builds and registers the
		''' table first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ApagouFaltaAluno")> _
		Public Property Pk_ApagouFaltaAluno() As Integer
			Get
				' Read as a plain Integer because the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ApagouFaltaAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ApagouFaltaAluno, value)
			End Set
		End Property

		<XmlAttribute("Fk_MotivoJustificacaoFalta")> _
		Public Property Fk_MotivoJustificacaoFalta() As Integer
			Get
				' NULL reads as 0, which cannot be told apart from a stored 0 through this
				' property alone. Use Fk_MotivoJustificacaoFaltaHasValue for that.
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
		''' XmlIgnore keeps the HasValue helpers out of XML serialization. Only the attribute-marked
		''' column properties are written, so a NULL is serialized as its fallback value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MotivoJustificacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL
				' and leaves an existing value, such as 3, untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MotivoJustificacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MotivoJustificacaoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				' String columns are returned as GetColumnValue gives them, with no fallback
				' mapping like the Integer and DateTime properties have.
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A NULL date reads as 1 January 1900. A caller cannot tell this from a stored
				' 1900-01-01 without CreatedOnHasValue.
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

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL date stores 1900-01-01, the value the getter already
				' reported. CreatedOn therefore reads the same before and after, and only
				' CreatedOnHasValue changes.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataFalta")> _
		Public Property DataFalta() As DateTime
			Get
				' Uses the same 1900-01-01 fallback for NULL as CreatedOn.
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

		<XmlIgnore()> _
		Public Property DataFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears DataFalta to NULL. True fills in 1900-01-01 only over a NULL, so an
				' existing date is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If Not value Then
					SetColumnValue(Columns.DataFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFalta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				' NULL reads as 0. This column is the foreign key to M_LinhaMatricula, so 0 here
				' means either unset or a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other HasValue setters: False writes NULL, and True writes 0
				' only over a NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatriculaFalta")> _
		Public Property Fk_LinhaMatriculaFalta() As Integer
			Get
				' NULL reads as 0. This column holds an integer with no foreign key flag, unlike
				' Fk_LinhaMatricula.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorSumario")> _
		Public Property Fk_ProfessorSumario() As Integer
			Get
				' NULL reads as 0. Fk_ProfessorSumarioHasValue distinguishes an unset link to
				' P_ProfessorSumario.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSumario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumario)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSumario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TempoTipoFalta")> _
		Public Property Fk_TempoTipoFalta() As Integer
			Get
				' NULL reads as 0, the same as the other nullable Integer columns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoTipoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TempoTipoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TempoTipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoTipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoTipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoTipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoTipoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoFalta")> _
		Public Property Fk_TipoFalta() As Integer
			Get
				' NULL reads as 0, and Fk_TipoFaltaHasValue reports whether the column is actually
				' set.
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

		<XmlIgnore()> _
		Public Property Fk_TipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' HoraInicio and HoraTermo are plain strings, with no conversion to a time type in
				' this class.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		<XmlAttribute("Tempo")> _
		Public Property Tempo() As Integer
			Get
				' NULL reads as 0. TempoHasValue separates an unset Tempo from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tempo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL Tempo stores 0, which the getter already returned, so
				' only TempoHasValue changes.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo)
				If Not value Then
					SetColumnValue(Columns.Tempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tempo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoPrograma")> _
		Public Property TipoPrograma() As String
			Get
				' Declared with length 255 in the schema, and returned without any NULL fallback.
				Return GetColumnValue(Of String)(Columns.TipoPrograma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoPrograma, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ApagouFaltaAlunoColumn() As TableSchema.TableColumn
			Get
				' Each accessor returns Schema.Columns at the position of its add in
				' GetTableSchema. Index 0 is the auto-increment key.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MotivoJustificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataFaltaColumn() As TableSchema.TableColumn
			Get
				' Index 4 is DataFalta because it was the fifth column added, after the key,
				' FK_MotivoJustificacaoFalta, CreatedBy and CreatedOn.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSumarioColumn() As TableSchema.TableColumn
			Get
				' Index 7 is FK_ProfessorSumario, the second of the two columns flagged as a
				' foreign key.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TempoTipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property TempoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TipoProgramaColumn() As TableSchema.TableColumn
			Get
				' TipoPrograma is the fourteenth and last column. A column added after it in
				' GetTableSchema would take index 14 and needs its own accessor here.
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x exists only because a Visual Basic structure must have an instance member. The
			''' shared strings carry the schema's column names.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These strings must equal the ColumnName values in GetTableSchema, including the
			''' "PK_"/"FK_" spelling, which differs from the property names.
			''' </summary>
			Public Shared Pk_ApagouFaltaAluno As String = "PK_ApagouFaltaAluno"
			Public Shared Fk_MotivoJustificacaoFalta As String = "FK_MotivoJustificacaoFalta"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared DataFalta As String = "DataFalta"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared Fk_LinhaMatriculaFalta As String = "FK_LinhaMatriculaFalta"
			Public Shared Fk_ProfessorSumario As String = "FK_ProfessorSumario"
			Public Shared Fk_TempoTipoFalta As String = "FK_TempoTipoFalta"
			Public Shared Fk_TipoFalta As String = "FK_TipoFalta"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared Tempo As String = "Tempo"
			Public Shared TipoPrograma As String = "TipoPrograma"
		End Structure
#End Region
	End Class
End Namespace
