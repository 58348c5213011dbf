Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSumarioModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSumarioModulo
		Inherits ActiveRecord(Of ProfessorSumarioModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. SetSQLProps runs first so that SetDefaults has a schema to
		''' work with, and MarkNew makes the first save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False leaves the record without defaults, because SetDefaults is not called on
		''' this path. Passing True applies the database column defaults instead.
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
		''' Loads by primary key, which is PK_ProfessorSumario for this table. The loaded record is
		''' not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals columnValue. Use the Columns strings for
		''' columnName.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Protected and shared, so it can be called without an instance. It delegates to
		''' GetTableSchema, which does nothing once the schema is initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: the first call builds the schema and later calls return the cached
		''' BaseSchema.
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
		''' Builds the sixteen-column description once. The add order is significant because the
		''' typed column properties use fixed indexes from 0 to 15, and moving a single Add call
		''' would make those accessors return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name must be identical here and in the registration call at the
				' end.
				Dim schema As New TableSchema.Table("P_ProfessorSumarioModulo", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProfessorSumario As New TableSchema.TableColumn(schema)
				' The key column is named PK_ProfessorSumario, not after the table. The property,
				' the Columns string and the typed accessor all use that name.
				colvarPk_ProfessorSumario.ColumnName = "PK_ProfessorSumario"
				colvarPk_ProfessorSumario.DataType = DbType.Int32
				colvarPk_ProfessorSumario.MaxLength = 0
				' The key is auto-increment, so new records should leave Pk_ProfessorSumario unset
				' and let the database assign it.
				colvarPk_ProfessorSumario.AutoIncrement = True
				colvarPk_ProfessorSumario.IsNullable = False
				colvarPk_ProfessorSumario.IsPrimaryKey = True
				colvarPk_ProfessorSumario.IsForeignKey = False
				colvarPk_ProfessorSumario.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSumario)

				' The two nullable DateTime columns are surfaced by properties that return
				' 1900-01-01 when the column is NULL.
				Dim colvarDataGravacao As New TableSchema.TableColumn(schema)
				colvarDataGravacao.ColumnName = "DataGravacao"
				colvarDataGravacao.DataType = DbType.DateTime
				colvarDataGravacao.MaxLength = 0
				colvarDataGravacao.AutoIncrement = False
				colvarDataGravacao.IsNullable = True
				colvarDataGravacao.IsPrimaryKey = False
				colvarDataGravacao.IsForeignKey = False
				colvarDataGravacao.IsReadOnly = False
				schema.Columns.Add(colvarDataGravacao)

				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				Dim colvarDescricaoSumario As New TableSchema.TableColumn(schema)
				colvarDescricaoSumario.ColumnName = "DescricaoSumario"
				colvarDescricaoSumario.DataType = DbType.String
				' A MaxLength of 0 is used for every string column here, including the time and
				' text fields, so this schema imposes no length.
				colvarDescricaoSumario.MaxLength = 0
				colvarDescricaoSumario.AutoIncrement = False
				colvarDescricaoSumario.IsNullable = True
				colvarDescricaoSumario.IsPrimaryKey = False
				colvarDescricaoSumario.IsForeignKey = False
				colvarDescricaoSumario.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSumario)

				' Every FK_ column in this table is a nullable Int32 declared with IsForeignKey
				' False. Their properties turn NULL into 0.
				Dim colvarFk_Modulo As New TableSchema.TableColumn(schema)
				colvarFk_Modulo.ColumnName = "FK_Modulo"
				colvarFk_Modulo.DataType = DbType.Int32
				colvarFk_Modulo.MaxLength = 0
				colvarFk_Modulo.AutoIncrement = False
				colvarFk_Modulo.IsNullable = True
				colvarFk_Modulo.IsPrimaryKey = False
				colvarFk_Modulo.IsForeignKey = False
				colvarFk_Modulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Modulo)

				Dim colvarFk_OfertaTurnoModulo As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoModulo.ColumnName = "FK_OfertaTurnoModulo"
				colvarFk_OfertaTurnoModulo.DataType = DbType.Int32
				colvarFk_OfertaTurnoModulo.MaxLength = 0
				colvarFk_OfertaTurnoModulo.AutoIncrement = False
				colvarFk_OfertaTurnoModulo.IsNullable = True
				colvarFk_OfertaTurnoModulo.IsPrimaryKey = False
				colvarFk_OfertaTurnoModulo.IsForeignKey = False
				colvarFk_OfertaTurnoModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoModulo)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

				' FK_ProfessorQueFoiSubstituido is a second professor reference alongside
				' FK_Professor and is stored in its own column.
				Dim colvarFk_ProfessorQueFoiSubstituido As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorQueFoiSubstituido.ColumnName = "FK_ProfessorQueFoiSubstituido"
				colvarFk_ProfessorQueFoiSubstituido.DataType = DbType.Int32
				colvarFk_ProfessorQueFoiSubstituido.MaxLength = 0
				colvarFk_ProfessorQueFoiSubstituido.AutoIncrement = False
				colvarFk_ProfessorQueFoiSubstituido.IsNullable = True
				colvarFk_ProfessorQueFoiSubstituido.IsPrimaryKey = False
				colvarFk_ProfessorQueFoiSubstituido.IsForeignKey = False
				colvarFk_ProfessorQueFoiSubstituido.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorQueFoiSubstituido)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				' HoraInicio and HoraTermo are held as strings, so nothing in this class parses or
				' validates them as times.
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

				' MateriaDaModulo is another nullable text column that is passed through
				' unchanged.
				Dim colvarMateriaDaModulo As New TableSchema.TableColumn(schema)
				colvarMateriaDaModulo.ColumnName = "MateriaDaModulo"
				colvarMateriaDaModulo.DataType = DbType.String
				colvarMateriaDaModulo.MaxLength = 0
				colvarMateriaDaModulo.AutoIncrement = False
				colvarMateriaDaModulo.IsNullable = True
				colvarMateriaDaModulo.IsPrimaryKey = False
				colvarMateriaDaModulo.IsForeignKey = False
				colvarMateriaDaModulo.IsReadOnly = False
				schema.Columns.Add(colvarMateriaDaModulo)

				' SumarioAulasConjuntas is added at index 12, ahead of the three replacement and
				' time-slot columns that follow it.
				Dim colvarSumarioAulasConjuntas As New TableSchema.TableColumn(schema)
				colvarSumarioAulasConjuntas.ColumnName = "SumarioAulasConjuntas"
				colvarSumarioAulasConjuntas.DataType = DbType.String
				colvarSumarioAulasConjuntas.MaxLength = 0
				colvarSumarioAulasConjuntas.AutoIncrement = False
				colvarSumarioAulasConjuntas.IsNullable = True
				colvarSumarioAulasConjuntas.IsPrimaryKey = False
				colvarSumarioAulasConjuntas.IsForeignKey = False
				colvarSumarioAulasConjuntas.IsReadOnly = False
				schema.Columns.Add(colvarSumarioAulasConjuntas)

				' FK_ModuloQueFoiSubstituido, FK_OfertaTurnoModuloSubstituido and
				' FK_TempoLectivoTurma come after the text columns and take indexes 13, 14 and 15.
				Dim colvarFk_ModuloQueFoiSubstituido As New TableSchema.TableColumn(schema)
				colvarFk_ModuloQueFoiSubstituido.ColumnName = "FK_ModuloQueFoiSubstituido"
				colvarFk_ModuloQueFoiSubstituido.DataType = DbType.Int32
				colvarFk_ModuloQueFoiSubstituido.MaxLength = 0
				colvarFk_ModuloQueFoiSubstituido.AutoIncrement = False
				colvarFk_ModuloQueFoiSubstituido.IsNullable = True
				colvarFk_ModuloQueFoiSubstituido.IsPrimaryKey = False
				colvarFk_ModuloQueFoiSubstituido.IsForeignKey = False
				colvarFk_ModuloQueFoiSubstituido.IsReadOnly = False
				schema.Columns.Add(colvarFk_ModuloQueFoiSubstituido)

				Dim colvarFk_OfertaTurnoModuloSubstituido As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoModuloSubstituido.ColumnName = "FK_OfertaTurnoModuloSubstituido"
				colvarFk_OfertaTurnoModuloSubstituido.DataType = DbType.Int32
				colvarFk_OfertaTurnoModuloSubstituido.MaxLength = 0
				colvarFk_OfertaTurnoModuloSubstituido.AutoIncrement = False
				colvarFk_OfertaTurnoModuloSubstituido.IsNullable = True
				colvarFk_OfertaTurnoModuloSubstituido.IsPrimaryKey = False
				colvarFk_OfertaTurnoModuloSubstituido.IsForeignKey = False
				colvarFk_OfertaTurnoModuloSubstituido.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoModuloSubstituido)

				Dim colvarFk_TempoLectivoTurma As New TableSchema.TableColumn(schema)
				colvarFk_TempoLectivoTurma.ColumnName = "FK_TempoLectivoTurma"
				colvarFk_TempoLectivoTurma.DataType = DbType.Int32
				colvarFk_TempoLectivoTurma.MaxLength = 0
				colvarFk_TempoLectivoTurma.AutoIncrement = False
				colvarFk_TempoLectivoTurma.IsNullable = True
				colvarFk_TempoLectivoTurma.IsPrimaryKey = False
				colvarFk_TempoLectivoTurma.IsForeignKey = False
				colvarFk_TempoLectivoTurma.IsReadOnly = False
				schema.Columns.Add(colvarFk_TempoLectivoTurma)

				' The schema is cached in BaseSchema before it is registered, so concurrent Schema
				' reads after this point reuse it.
				BaseSchema = schema
				' Registration with the provider makes the table available to SubSonic under this
				' name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorSumarioModulo", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table. Because it goes through Schema, it builds the schema
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorSumario")> _
		Public Property Pk_ProfessorSumario() As Integer
			Get
				' The key is read without NULL handling, which relies on the column being
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSumario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSumario, value)
			End Set
		End Property

		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao() As DateTime
			Get
				' A NULL DataGravacao reads as 1900-01-01, so a caller cannot distinguish it from
				' a stored 1900-01-01 without DataGravacaoHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime assigned here is stored as a value, including 1900-01-01. Use
				' DataGravacaoHasValue = False to store NULL.
				SetColumnValue(Columns.DataGravacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataGravacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 1900-01-01 only when the column is NULL and
				' otherwise keeps the existing date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not value Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				' DataSumario uses the same placeholder: NULL reads as 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: starting from NULL, True stores 1900-01-01 and the getter still returns
				' 1900-01-01, but HasValue now reads True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoSumario")> _
		Public Property DescricaoSumario() As String
			Get
				' Text columns return Nothing for NULL. There is no placeholder for them.
				Return GetColumnValue(Of String)(Columns.DescricaoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSumario, value)
			End Set
		End Property

		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
				' A NULL FK_Modulo reads as 0. Callers that need to detect a missing module should
				' use Fk_ModuloHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Modulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL column stores 0. True on an existing value such as 5 leaves it at
				' 5, and False stores NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_OfertaTurnoModulo")> _
		Public Property Fk_OfertaTurnoModulo() As Integer
			Get
				' FK_OfertaTurnoModulo maps NULL to 0 in the same way as the other integer
				' references.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears FK_OfertaTurnoModulo. True fills in 0 only when the column is
				' empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoModulo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' A NULL FK_Professor reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' This follows the same three-way rule: False gives NULL, True on NULL gives 0,
				' and True on a value keeps it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorQueFoiSubstituido")> _
		Public Property Fk_ProfessorQueFoiSubstituido() As Integer
			Get
				' A NULL in the replaced-professor column reads as 0, so 0 is returned both when
				' no replacement is recorded and when 0 is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorQueFoiSubstituido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorQueFoiSubstituido, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorQueFoiSubstituidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorQueFoiSubstituido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing with False writes NULL. Setting True on an empty column writes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorQueFoiSubstituido)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorQueFoiSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorQueFoiSubstituido, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A NULL FK_Turma reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL in FK_Turma. True stores 0 only if the column was NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' The start time comes back exactly as stored, or Nothing for NULL.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				' The end time is passed through as raw text, like HoraInicio, so any comparison
				' between the two is string-based unless callers convert them.
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		<XmlAttribute("MateriaDaModulo")> _
		Public Property MateriaDaModulo() As String
			Get
				' Plain text pass-through. NULL reads as Nothing.
				Return GetColumnValue(Of String)(Columns.MateriaDaModulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MateriaDaModulo, value)
			End Set
		End Property

		<XmlAttribute("SumarioAulasConjuntas")> _
		Public Property SumarioAulasConjuntas() As String
			Get
				' Plain text pass-through for SumarioAulasConjuntas. NULL reads as Nothing.
				Return GetColumnValue(Of String)(Columns.SumarioAulasConjuntas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SumarioAulasConjuntas, value)
			End Set
		End Property

		<XmlAttribute("Fk_ModuloQueFoiSubstituido")> _
		Public Property Fk_ModuloQueFoiSubstituido() As Integer
			Get
				' A NULL in the replaced-module column reads as 0. Check
				' Fk_ModuloQueFoiSubstituidoHasValue to tell that apart from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloQueFoiSubstituido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ModuloQueFoiSubstituido, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModuloQueFoiSubstituidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloQueFoiSubstituido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloQueFoiSubstituido)
				If Not value Then
					SetColumnValue(Columns.Fk_ModuloQueFoiSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ModuloQueFoiSubstituido, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_OfertaTurnoModuloSubstituido")> _
		Public Property Fk_OfertaTurnoModuloSubstituido() As Integer
			Get
				' A NULL FK_OfertaTurnoModuloSubstituido comes back as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModuloSubstituido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoModuloSubstituido, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoModuloSubstituidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModuloSubstituido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The same HasValue rule applies, so an existing 9 stays 9 when True is assigned.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModuloSubstituido)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoModuloSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoModuloSubstituido, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TempoLectivoTurma")> _
		Public Property Fk_TempoLectivoTurma() As Integer
			Get
				' A NULL FK_TempoLectivoTurma comes back as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TempoLectivoTurma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TempoLectivoTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True on NULL writes 0, and True on an existing value leaves
				' it unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoLectivoTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoLectivoTurma, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ProfessorSumarioColumn() As TableSchema.TableColumn
			Get
				' The typed column accessors below return Schema.Columns by position, and each
				' index must match the add order in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
				' Index 1 is DataGravacao because it is the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				' Index 4 is FK_Modulo, the first integer reference after the three leading data
				' columns.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorQueFoiSubstituidoColumn() As TableSchema.TableColumn
			Get
				' Index 7 is FK_ProfessorQueFoiSubstituido, which sits between FK_Professor at 6
				' and FK_Turma at 8.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				' Index 9 is HoraInicio, which is followed by HoraTermo at 10.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property MateriaDaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioAulasConjuntasColumn() As TableSchema.TableColumn
			Get
				' Index 12 is SumarioAulasConjuntas. It is not the last column, because three
				' integer columns were added after it.
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloQueFoiSubstituidoColumn() As TableSchema.TableColumn
			Get
				' Index 13 is FK_ModuloQueFoiSubstituido, added after SumarioAulasConjuntas.
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoModuloSubstituidoColumn() As TableSchema.TableColumn
			Get
				' Index 14 is FK_OfertaTurnoModuloSubstituido.
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TempoLectivoTurmaColumn() As TableSchema.TableColumn
			Get
				' Index 15 is the last column. A new column added to the schema needs a new
				' accessor at index 16.
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This field is present only because a VB structure needs an instance member. All real
			''' content is in the shared strings.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are the database column names with their exact "PK_"/"FK_" casing. Every
			''' property getter and setter looks its column up through one of these strings.
			''' </summary>
			Public Shared Pk_ProfessorSumario As String = "PK_ProfessorSumario"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared DescricaoSumario As String = "DescricaoSumario"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared Fk_OfertaTurnoModulo As String = "FK_OfertaTurnoModulo"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_ProfessorQueFoiSubstituido As String = "FK_ProfessorQueFoiSubstituido"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared MateriaDaModulo As String = "MateriaDaModulo"
			Public Shared SumarioAulasConjuntas As String = "SumarioAulasConjuntas"
			Public Shared Fk_ModuloQueFoiSubstituido As String = "FK_ModuloQueFoiSubstituido"
			Public Shared Fk_OfertaTurnoModuloSubstituido As String = "FK_OfertaTurnoModuloSubstituido"
			Public Shared Fk_TempoLectivoTurma As String = "FK_TempoLectivoTurma"
		End Structure
#End Region
	End Class
End Namespace
