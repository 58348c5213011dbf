Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_SumarioApagadoModulos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumarioApagadoModulo
		Inherits ActiveRecord(Of SumarioApagadoModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a record that is not yet in the database. SetSQLProps runs
		''' first so the table definition exists before anything reads columns. InitSetDefaults then
		''' applies the base class defaults. MarkNew comes last and flags the instance as new, so
		''' the base class handles a later save as an insert, not an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative constructor for a new record that skips InitSetDefaults. ForceDefaults from
		''' the base class runs only when useDatabaseDefaults is True. Passing False leaves the
		''' columns without the defaults that the other three constructors apply. MarkNew still runs
		''' in both cases, so the instance is always flagged as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper around the base class SetDefaults, shared by the parameterless, key and
		''' column-value constructors. It gives all three the same starting values before they mark
		''' or load the record; only the Boolean constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value through the base class LoadByKey. The
		''' schema is ensured and defaults applied first, in the same order as the parameterless
		''' constructor. MarkNew is not called, so the loaded instance is not flagged as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue through LoadByParam. columnName should
		''' be one of the strings held in the Columns structure, for example Columns.Fk_Turma, which
		''' is "FK_Turma". The setup order is the same as in the key constructor.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that it can run without an instance, from the Schema property and from the
		''' constructors. It only delegates to GetTableSchema, which does the actual work once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Single access point for the table definition, used by CreateQuery and by every typed
		''' column accessor below. When BaseSchema is still Nothing it triggers the build. This lets
		''' shared callers use the schema before any record has been constructed.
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
		''' Builds the table definition once, guarded by IsSchemaInitialized. Columns are added in a
		''' fixed order, and the typed column accessors depend on it. Pk_SumarioApagadoModulosColumn
		''' returns Columns(0) and HoraTermoColumn returns Columns(16), so inserting or reordering a
		''' column here shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Binds the table to the provider named "SubSonicProviderEnsinoBasico" under the
				' "dbo" schema. The same provider name is used when the schema is registered at
				' the end of this method, so both strings must change together.
				Dim schema As New TableSchema.Table("P_SumarioApagadoModulos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is the only auto-increment column and the only one marked
				' non-nullable. For that reason its property reads a plain Integer with no null
				' handling, while every other value property deals with nulls.
				Dim colvarPk_SumarioApagadoModulos As New TableSchema.TableColumn(schema)
				colvarPk_SumarioApagadoModulos.ColumnName = "PK_SumarioApagadoModulos"
				colvarPk_SumarioApagadoModulos.DataType = DbType.Int32
				colvarPk_SumarioApagadoModulos.MaxLength = 0
				colvarPk_SumarioApagadoModulos.AutoIncrement = True
				colvarPk_SumarioApagadoModulos.IsNullable = False
				colvarPk_SumarioApagadoModulos.IsPrimaryKey = True
				colvarPk_SumarioApagadoModulos.IsForeignKey = False
				colvarPk_SumarioApagadoModulos.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumarioApagadoModulos)

				' This and DataSumario are nullable DateTime columns. Their properties turn a
				' database null into 1 January 1900 instead of returning Nothing.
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

				' MaxLength is 0 for this and every other String column, so the schema itself sets
				' no length limit on the text it describes.
				Dim colvarDescricaoSumario As New TableSchema.TableColumn(schema)
				colvarDescricaoSumario.ColumnName = "DescricaoSumario"
				colvarDescricaoSumario.DataType = DbType.String
				colvarDescricaoSumario.MaxLength = 0
				colvarDescricaoSumario.AutoIncrement = False
				colvarDescricaoSumario.IsNullable = True
				colvarDescricaoSumario.IsPrimaryKey = False
				colvarDescricaoSumario.IsForeignKey = False
				colvarDescricaoSumario.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSumario)

				' Every integer column named FK_ is declared with IsForeignKey = False, so this
				' schema records no relationship to other tables. Their properties return 0 when
				' the stored value is null.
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

				Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
				colvarFk_OfertaTurno.DataType = DbType.Int32
				colvarFk_OfertaTurno.MaxLength = 0
				colvarFk_OfertaTurno.AutoIncrement = False
				colvarFk_OfertaTurno.IsNullable = True
				colvarFk_OfertaTurno.IsPrimaryKey = False
				colvarFk_OfertaTurno.IsForeignKey = False
				colvarFk_OfertaTurno.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurno)

				Dim colvarFk_OfertaTurnoModSubstituido As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoModSubstituido.ColumnName = "FK_OfertaTurnoModSubstituido"
				colvarFk_OfertaTurnoModSubstituido.DataType = DbType.Int32
				colvarFk_OfertaTurnoModSubstituido.MaxLength = 0
				colvarFk_OfertaTurnoModSubstituido.AutoIncrement = False
				colvarFk_OfertaTurnoModSubstituido.IsNullable = True
				colvarFk_OfertaTurnoModSubstituido.IsPrimaryKey = False
				colvarFk_OfertaTurnoModSubstituido.IsForeignKey = False
				colvarFk_OfertaTurnoModSubstituido.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoModSubstituido)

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

				Dim colvarFk_ProfessorSumarioModulo As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorSumarioModulo.ColumnName = "FK_ProfessorSumarioModulo"
				colvarFk_ProfessorSumarioModulo.DataType = DbType.Int32
				colvarFk_ProfessorSumarioModulo.MaxLength = 0
				colvarFk_ProfessorSumarioModulo.AutoIncrement = False
				colvarFk_ProfessorSumarioModulo.IsNullable = True
				colvarFk_ProfessorSumarioModulo.IsPrimaryKey = False
				colvarFk_ProfessorSumarioModulo.IsForeignKey = False
				colvarFk_ProfessorSumarioModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorSumarioModulo)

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

				' The only Boolean column; it is nullable, and its property turns a null into
				' False.
				Dim colvarMateriaDaDisciplina As New TableSchema.TableColumn(schema)
				colvarMateriaDaDisciplina.ColumnName = "MateriaDaDisciplina"
				colvarMateriaDaDisciplina.DataType = DbType.Boolean
				colvarMateriaDaDisciplina.MaxLength = 0
				colvarMateriaDaDisciplina.AutoIncrement = False
				colvarMateriaDaDisciplina.IsNullable = True
				colvarMateriaDaDisciplina.IsPrimaryKey = False
				colvarMateriaDaDisciplina.IsForeignKey = False
				colvarMateriaDaDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarMateriaDaDisciplina)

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

				' HoraInicio and HoraTermo are declared as strings, not as times. This class
				' therefore never parses, compares or validates them.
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

				' BaseSchema is assigned before the schema is registered with the provider. The
				' Schema property checks BaseSchema, so later calls return this same instance
				' without rebuilding it.
				BaseSchema = schema
				' Registers the definition under "P_SumarioApagadoModulos", the same table name
				' given to the Table constructor above. The provider name must match the one used
				' there.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_SumarioApagadoModulos", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh Query over this table on each call. Going through Schema rather than
		''' BaseSchema makes sure the definition is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the key directly as Integer because the column is declared non-nullable. It is the
		''' only value property without a HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_SumarioApagadoModulos")> _
		Public Property Pk_SumarioApagadoModulos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioApagadoModulos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioApagadoModulos, value)
			End Set
		End Property

		''' <summary>
		''' The getter returns 1 January 1900 when the column is null. A stored date equal to that
		''' value cannot be told apart from a null except through DataGravacaoHasValue. The setter
		''' always stores a real date; to store null, set DataGravacaoHasValue to False.
		''' </summary>
		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataGravacao, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag that XmlIgnore keeps out of XML serialization. Reading it reports whether
		''' the column is non-null. Setting it to False writes Nothing. Setting it to True writes 1
		''' January 1900 only when the column is null and leaves an existing date unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataGravacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not value Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null mapping as DataGravacao: a null column reads as 1 January 1900, and assigning
		''' a date always stores it as non-null.
		''' </summary>
		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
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

		''' <summary>
		''' Same flag pattern as DataGravacaoHasValue. True only fills in the 1900 date when the
		''' column is empty, so calling it twice changes nothing the second time.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Returns the stored string as it is, including Nothing for a null column. Unlike the
		''' numeric and date properties, it has no substitute value and no HasValue companion.
		''' </summary>
		<XmlAttribute("DescricaoSumario")> _
		Public Property DescricaoSumario() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSumario, value)
			End Set
		End Property

		''' <summary>
		''' Every integer property follows this pattern. For a row whose FK_Modulo is null,
		''' Fk_Modulo reads 0 and Fk_ModuloHasValue reads False. Setting Fk_ModuloHasValue to True
		''' then stores 0; after that Fk_Modulo still reads 0, but HasValue reads True.
		''' </summary>
		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo() As Integer
			Get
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

		''' <summary>
		''' Setting False writes Nothing to the column. Setting True fills in 0 only when the column
		''' is null, so it never overwrites an id that is already stored.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Modulo)
				If Not value Then
					SetColumnValue(Columns.Fk_Modulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Modulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as Fk_Modulo. Use Fk_ModuloQueFoiSubstituidoHasValue to tell a
		''' null apart from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_ModuloQueFoiSubstituido")> _
		Public Property Fk_ModuloQueFoiSubstituido() As Integer
			Get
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

		''' <summary>
		''' False clears the column; True writes 0 only if the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ModuloQueFoiSubstituidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloQueFoiSubstituido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloQueFoiSubstituido)
				If Not value Then
					SetColumnValue(Columns.Fk_ModuloQueFoiSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ModuloQueFoiSubstituido, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_OfertaTurno reads as 0. Assigning any Integer, including 0, stores a non-null
		''' value.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurno")> _
		Public Property Fk_OfertaTurno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern again. Its column name abbreviates the property name differently from the
		''' other "Substituido" columns, and the Columns structure supplies the exact string.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurnoModSubstituido")> _
		Public Property Fk_OfertaTurnoModSubstituido() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModSubstituido)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoModSubstituido, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoModSubstituidoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModSubstituido) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoModSubstituido)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoModSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoModSubstituido, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Professor reads as 0. Fk_ProfessorHasValue is the only way to see whether a
		''' value is really stored.
		''' </summary>
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, and setting stores the value as non-null. The clearing rules are the
		''' same as for Fk_Modulo.
		''' </summary>
		<XmlAttribute("Fk_ProfessorQueFoiSubstituido")> _
		Public Property Fk_ProfessorQueFoiSubstituido() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorQueFoiSubstituido)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorQueFoiSubstituido, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorQueFoiSubstituido, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 getter. The setter cannot store null; that is done through the HasValue
		''' companion.
		''' </summary>
		<XmlAttribute("Fk_ProfessorSumarioModulo")> _
		Public Property Fk_ProfessorSumarioModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumarioModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorSumarioModulo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorSumarioModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumarioModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorSumarioModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorSumarioModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorSumarioModulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0. Pair it with Fk_TempoLectivoTurmaHasValue when a missing value must be
		''' treated differently from 0.
		''' </summary>
		<XmlAttribute("Fk_TempoLectivoTurma")> _
		Public Property Fk_TempoLectivoTurma() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivoTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_TempoLectivoTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TempoLectivoTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0 through the same Nullable(Of Integer) check used by the other integer
		''' properties.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns False for a null column, so a False reading may mean either a stored False or no
		''' value at all. MateriaDaDisciplinaHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("MateriaDaDisciplina")> _
		Public Property MateriaDaDisciplina() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MateriaDaDisciplina)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MateriaDaDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, not True. The flag only controls whether a
		''' value exists; the value itself is set through MateriaDaDisciplina.
		''' </summary>
		<XmlIgnore()> _
		Public Property MateriaDaDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MateriaDaDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MateriaDaDisciplina)
				If Not value Then
					SetColumnValue(Columns.MateriaDaDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MateriaDaDisciplina, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string passthrough: a null column comes back as Nothing, and assigning Nothing
		''' stores null.
		''' </summary>
		<XmlAttribute("SumarioAulasConjuntas")> _
		Public Property SumarioAulasConjuntas() As String
			Get
				Return GetColumnValue(Of String)(Columns.SumarioAulasConjuntas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SumarioAulasConjuntas, value)
			End Set
		End Property

		''' <summary>
		''' The text is stored exactly as given. No format is checked here, and it is not compared
		''' with HoraTermo.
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
		''' Like HoraInicio, this is a free-form string with no null substitute.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors index Schema.Columns by position, not by name, so each index
		''' must match the order of the Add calls in GetTableSchema. Because they go through Schema,
		''' they are shared and build the definition on first use.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioApagadoModulosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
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

		''' <summary>
		''' Index 4 is FK_Modulo, the fifth column added, after the key, the two dates and
		''' DescricaoSumario.
		''' </summary>
		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloQueFoiSubstituidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoModSubstituidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorQueFoiSubstituidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorSumarioModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TempoLectivoTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is the Boolean column, added after the eight integer FK_ columns at indexes 4
		''' to 12.
		''' </summary>
		Public Shared ReadOnly Property MateriaDaDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioAulasConjuntasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16 is the last of the 17 columns added. A new column appended at the end of
		''' GetTableSchema would take index 17 and leave these indexes unchanged.
		''' </summary>
		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names that the properties pass to GetColumnValue and SetColumnValue,
		''' and that callers can pass to LoadByParam. Each string must equal a ColumnName set in
		''' GetTableSchema, so a renamed column needs changes in both places.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member, and this
			''' field meets that rule; all the names below are Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The property is named Pk_, but the string keeps the database spelling "PK_". Code
			''' that uses this field instead of a literal does not need to know the difference.
			''' </summary>
			Public Shared Pk_SumarioApagadoModulos As String = "PK_SumarioApagadoModulos"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared DescricaoSumario As String = "DescricaoSumario"
			''' <summary>
			''' The same Fk_ versus "FK_" difference applies to this and the following foreign key
			''' names.
			''' </summary>
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared Fk_ModuloQueFoiSubstituido As String = "FK_ModuloQueFoiSubstituido"
			Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
			Public Shared Fk_OfertaTurnoModSubstituido As String = "FK_OfertaTurnoModSubstituido"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_ProfessorQueFoiSubstituido As String = "FK_ProfessorQueFoiSubstituido"
			Public Shared Fk_ProfessorSumarioModulo As String = "FK_ProfessorSumarioModulo"
			Public Shared Fk_TempoLectivoTurma As String = "FK_TempoLectivoTurma"
			Public Shared Fk_Turma As String = "FK_Turma"
			''' <summary>
			''' The names from here to the end match the last four columns added, indexes 13 to 16.
			''' </summary>
			Public Shared MateriaDaDisciplina As String = "MateriaDaDisciplina"
			Public Shared SumarioAulasConjuntas As String = "SumarioAulasConjuntas"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
		End Structure
#End Region
	End Class
End Namespace
