Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_Curso table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Curso
		Inherits ActiveRecord(Of Curso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved course row: the table description is built if needed, SetDefaults
		''' runs through InitSetDefaults, and MarkNew flags the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The variant that never calls SetDefaults. When useDatabaseDefaults is True,
		''' ForceDefaults supplies the values; when False, every column starts without defaults
		''' before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' A single shared entry to SetDefaults for the constructors that want class defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the course whose primary key equals keyID; it is not marked new, so the row's
		''' state reflects the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the course matching columnName = columnValue. The name should come from the
		''' Columns structure, for example Columns.Codigo_Interno, so it matches a column in the
		''' schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' The first step of every constructor, so that the seventeen column definitions exist
		''' before defaults or loading read them.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily triggers schema construction, so shared callers such as CreateQuery or NomeColumn
		''' work even before any Curso has been created.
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
		''' Builds and registers the C_Curso description only while IsSchemaInitialized is False;
		''' once registered, calls return immediately.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name here must stay identical to the one given to AddSchema at the end
				' of this method, and the provider name must match a configured SubSonic provider.
				Dim schema As New TableSchema.Table("C_Curso", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the positional indexes used by the typed column accessors,
				' running from PK_Curso at 0 to DiretorDeCursoPodeEditarCurso at 16. Inserting a
				' column anywhere but the end shifts every accessor after it.
				Dim colvarPk_Curso As New TableSchema.TableColumn(schema)
				colvarPk_Curso.ColumnName = "PK_Curso"
				colvarPk_Curso.DataType = DbType.Int32
				colvarPk_Curso.MaxLength = 0
				' An identity key: AutoIncrement and not nullable, so the database supplies the
				' value on insert.
				colvarPk_Curso.AutoIncrement = True
				colvarPk_Curso.IsNullable = False
				colvarPk_Curso.IsPrimaryKey = True
				colvarPk_Curso.IsForeignKey = False
				colvarPk_Curso.IsReadOnly = False
				schema.Columns.Add(colvarPk_Curso)

				' A nullable string; like the other string columns here, its MaxLength is 0 and
				' its property has no HasValue companion.
				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				' AnoLectivoFim (index 2) and AnoLectivoInicio (index 3) are nullable Int32, and
				' their properties expose them through the 0 plus HasValue pattern.
				Dim colvarAnoLectivoFim As New TableSchema.TableColumn(schema)
				colvarAnoLectivoFim.ColumnName = "AnoLectivoFim"
				colvarAnoLectivoFim.DataType = DbType.Int32
				colvarAnoLectivoFim.MaxLength = 0
				colvarAnoLectivoFim.AutoIncrement = False
				colvarAnoLectivoFim.IsNullable = True
				colvarAnoLectivoFim.IsPrimaryKey = False
				colvarAnoLectivoFim.IsForeignKey = False
				colvarAnoLectivoFim.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivoFim)

				Dim colvarAnoLectivoInicio As New TableSchema.TableColumn(schema)
				colvarAnoLectivoInicio.ColumnName = "AnoLectivoInicio"
				colvarAnoLectivoInicio.DataType = DbType.Int32
				colvarAnoLectivoInicio.MaxLength = 0
				colvarAnoLectivoInicio.AutoIncrement = False
				colvarAnoLectivoInicio.IsNullable = True
				colvarAnoLectivoInicio.IsPrimaryKey = False
				colvarAnoLectivoInicio.IsForeignKey = False
				colvarAnoLectivoInicio.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivoInicio)

				' Codigo_Interno is an ordinary nullable Int32 and is not part of the key.
				Dim colvarCodigo_Interno As New TableSchema.TableColumn(schema)
				colvarCodigo_Interno.ColumnName = "Codigo_Interno"
				colvarCodigo_Interno.DataType = DbType.Int32
				colvarCodigo_Interno.MaxLength = 0
				colvarCodigo_Interno.AutoIncrement = False
				colvarCodigo_Interno.IsNullable = True
				colvarCodigo_Interno.IsPrimaryKey = False
				colvarCodigo_Interno.IsForeignKey = False
				colvarCodigo_Interno.IsReadOnly = False
				schema.Columns.Add(colvarCodigo_Interno)

				' Three nullable Boolean columns follow (indexes 5 to 7); their properties map
				' NULL to False and add a HasValue flag to tell the two apart.
				Dim colvarCurriculoAcores As New TableSchema.TableColumn(schema)
				colvarCurriculoAcores.ColumnName = "CurriculoAcores"
				colvarCurriculoAcores.DataType = DbType.Boolean
				colvarCurriculoAcores.MaxLength = 0
				colvarCurriculoAcores.AutoIncrement = False
				colvarCurriculoAcores.IsNullable = True
				colvarCurriculoAcores.IsPrimaryKey = False
				colvarCurriculoAcores.IsForeignKey = False
				colvarCurriculoAcores.IsReadOnly = False
				schema.Columns.Add(colvarCurriculoAcores)

				Dim colvarCursoComUC As New TableSchema.TableColumn(schema)
				colvarCursoComUC.ColumnName = "CursoComUC"
				colvarCursoComUC.DataType = DbType.Boolean
				colvarCursoComUC.MaxLength = 0
				colvarCursoComUC.AutoIncrement = False
				colvarCursoComUC.IsNullable = True
				colvarCursoComUC.IsPrimaryKey = False
				colvarCursoComUC.IsForeignKey = False
				colvarCursoComUC.IsReadOnly = False
				schema.Columns.Add(colvarCursoComUC)

				Dim colvarCursoOficial As New TableSchema.TableColumn(schema)
				colvarCursoOficial.ColumnName = "CursoOficial"
				colvarCursoOficial.DataType = DbType.Boolean
				colvarCursoOficial.MaxLength = 0
				colvarCursoOficial.AutoIncrement = False
				colvarCursoOficial.IsNullable = True
				colvarCursoOficial.IsPrimaryKey = False
				colvarCursoOficial.IsForeignKey = False
				colvarCursoOficial.IsReadOnly = False
				schema.Columns.Add(colvarCursoOficial)

				' DecretoLei is a nullable string at index 8.
				Dim colvarDecretoLei As New TableSchema.TableColumn(schema)
				colvarDecretoLei.ColumnName = "DecretoLei"
				colvarDecretoLei.DataType = DbType.String
				colvarDecretoLei.MaxLength = 0
				colvarDecretoLei.AutoIncrement = False
				colvarDecretoLei.IsNullable = True
				colvarDecretoLei.IsPrimaryKey = False
				colvarDecretoLei.IsForeignKey = False
				colvarDecretoLei.IsReadOnly = False
				schema.Columns.Add(colvarDecretoLei)

				' The FK_ columns from index 9 to 13 are nullable Int32 with IsForeignKey False,
				' so this description declares no relationships for them.
				Dim colvarFk_CEFAreaFormacao As New TableSchema.TableColumn(schema)
				colvarFk_CEFAreaFormacao.ColumnName = "FK_CEFAreaFormacao"
				colvarFk_CEFAreaFormacao.DataType = DbType.Int32
				colvarFk_CEFAreaFormacao.MaxLength = 0
				colvarFk_CEFAreaFormacao.AutoIncrement = False
				colvarFk_CEFAreaFormacao.IsNullable = True
				colvarFk_CEFAreaFormacao.IsPrimaryKey = False
				colvarFk_CEFAreaFormacao.IsForeignKey = False
				colvarFk_CEFAreaFormacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_CEFAreaFormacao)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				Dim colvarFk_ProfessorDirectorCurso As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDirectorCurso.ColumnName = "FK_ProfessorDirectorCurso"
				colvarFk_ProfessorDirectorCurso.DataType = DbType.Int32
				colvarFk_ProfessorDirectorCurso.MaxLength = 0
				colvarFk_ProfessorDirectorCurso.AutoIncrement = False
				colvarFk_ProfessorDirectorCurso.IsNullable = True
				colvarFk_ProfessorDirectorCurso.IsPrimaryKey = False
				colvarFk_ProfessorDirectorCurso.IsForeignKey = False
				colvarFk_ProfessorDirectorCurso.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorDirectorCurso)

				Dim colvarFk_TipoAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacao.ColumnName = "FK_TipoAvaliacao"
				colvarFk_TipoAvaliacao.DataType = DbType.Int32
				colvarFk_TipoAvaliacao.MaxLength = 0
				colvarFk_TipoAvaliacao.AutoIncrement = False
				colvarFk_TipoAvaliacao.IsNullable = True
				colvarFk_TipoAvaliacao.IsPrimaryKey = False
				colvarFk_TipoAvaliacao.IsForeignKey = False
				colvarFk_TipoAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoAvaliacao)

				' Nome (14) and SaidaProfissional (15) are nullable strings read and written as
				' is.
				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarSaidaProfissional As New TableSchema.TableColumn(schema)
				colvarSaidaProfissional.ColumnName = "SaidaProfissional"
				colvarSaidaProfissional.DataType = DbType.String
				colvarSaidaProfissional.MaxLength = 0
				colvarSaidaProfissional.AutoIncrement = False
				colvarSaidaProfissional.IsNullable = True
				colvarSaidaProfissional.IsPrimaryKey = False
				colvarSaidaProfissional.IsForeignKey = False
				colvarSaidaProfissional.IsReadOnly = False
				schema.Columns.Add(colvarSaidaProfissional)

				' Although the name reads like a yes/no flag, this column is declared
				' DbType.String, and its property exposes it as a String.
				Dim colvarDiretorDeCursoPodeEditarCurso As New TableSchema.TableColumn(schema)
				colvarDiretorDeCursoPodeEditarCurso.ColumnName = "DiretorDeCursoPodeEditarCurso"
				colvarDiretorDeCursoPodeEditarCurso.DataType = DbType.String
				colvarDiretorDeCursoPodeEditarCurso.MaxLength = 0
				colvarDiretorDeCursoPodeEditarCurso.AutoIncrement = False
				colvarDiretorDeCursoPodeEditarCurso.IsNullable = True
				colvarDiretorDeCursoPodeEditarCurso.IsPrimaryKey = False
				colvarDiretorDeCursoPodeEditarCurso.IsForeignKey = False
				colvarDiretorDeCursoPodeEditarCurso.IsReadOnly = False
				schema.Columns.Add(colvarDiretorDeCursoPodeEditarCurso)

				' BaseSchema is set first so the Schema property returns this description, and
				' then the table is registered with the provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_Curso", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query over C_Curso; calling Schema ensures the description is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Curso")> _
		Public Property Pk_Curso() As Integer
			Get
				' The key is non-nullable and is read directly as an Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_Curso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Curso, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				' String columns pass the stored value straight through, with no HasValue
				' companion and no substitution.
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivoFim")> _
		Public Property AnoLectivoFim() As Integer
			Get
				' NULL reads as 0, so a course with no end year and one stored as 0 look the same;
				' check AnoLectivoFimHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoFim)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivoFim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only if the column is NULL, so an existing year
				' is kept. For example, NULL set True becomes 0, while a stored year set True is
				' unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoFim)
				If Not value Then
					SetColumnValue(Columns.AnoLectivoFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivoFim, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AnoLectivoInicio")> _
		Public Property AnoLectivoInicio() As Integer
			Get
				' Uses the same NULL-to-0 mapping as AnoLectivoFim; AnoLectivoInicioHasValue
				' reports whether a start year is actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoInicio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivoInicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing stores NULL; setting True only replaces NULL with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoInicio)
				If Not value Then
					SetColumnValue(Columns.AnoLectivoInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivoInicio, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Codigo_Interno")> _
		Public Property Codigo_Interno() As Integer
			Get
				' A NULL Codigo_Interno returns 0, indistinguishable from a stored 0 without
				' Codigo_InternoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Interno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Codigo_Interno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Codigo_InternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Interno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other nullable integers: False writes NULL, and True fills 0
				' only on NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Interno)
				If Not value Then
					SetColumnValue(Columns.Codigo_Interno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Codigo_Interno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CurriculoAcores")> _
		Public Property CurriculoAcores() As Boolean
			Get
				' NULL reads as False, so an unset flag and an explicit False look alike;
				' CurriculoAcoresHasValue separates them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CurriculoAcores)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.CurriculoAcores, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CurriculoAcoresHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CurriculoAcores) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL, which is not the same as storing False. True fills False only
				' when the column is NULL, so a stored True stays True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CurriculoAcores)
				If Not value Then
					SetColumnValue(Columns.CurriculoAcores, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CurriculoAcores, False)
				End If
			End Set
		End Property

		<XmlAttribute("CursoComUC")> _
		Public Property CursoComUC() As Boolean
			Get
				' Uses the same NULL-to-False mapping as CurriculoAcores; check CursoComUCHasValue
				' to detect NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CursoComUC)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.CursoComUC, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CursoComUCHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CursoComUC) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing writes NULL; setting True writes False only when nothing is stored.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CursoComUC)
				If Not value Then
					SetColumnValue(Columns.CursoComUC, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CursoComUC, False)
				End If
			End Set
		End Property

		<XmlAttribute("CursoOficial")> _
		Public Property CursoOficial() As Boolean
			Get
				' NULL becomes False here; use CursoOficialHasValue when the difference between
				' unset and False matters.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CursoOficial)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.CursoOficial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CursoOficialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CursoOficial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the Boolean HasValue rule: False stores NULL, and True supplies False
				' only in place of NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CursoOficial)
				If Not value Then
					SetColumnValue(Columns.CursoOficial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CursoOficial, False)
				End If
			End Set
		End Property

		<XmlAttribute("DecretoLei")> _
		Public Property DecretoLei() As String
			Get
				' Passed through as stored, with no HasValue companion.
				Return GetColumnValue(Of String)(Columns.DecretoLei)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DecretoLei, value)
			End Set
		End Property

		<XmlAttribute("Fk_CEFAreaFormacao")> _
		Public Property Fk_CEFAreaFormacao() As Integer
			Get
				' Returns 0 for NULL; Fk_CEFAreaFormacaoHasValue shows whether any value is really
				' stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CEFAreaFormacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_CEFAreaFormacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CEFAreaFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CEFAreaFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True leaves any existing value in place and
				' only turns NULL into 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CEFAreaFormacao)
				If Not value Then
					SetColumnValue(Columns.Fk_CEFAreaFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CEFAreaFormacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' NULL maps to 0; check Fk_EscolaHasValue before treating 0 as a real value.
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

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule: clearing writes NULL, and True writes 0 only when the column is NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' Returns 0 for NULL, the same as every nullable integer property in this class.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL; True keeps a stored value such as 3 and only replaces NULL
				' with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorDirectorCurso")> _
		Public Property Fk_ProfessorDirectorCurso() As Integer
			Get
				' NULL is returned as 0; Fk_ProfessorDirectorCursoHasValue distinguishes an
				' unassigned value from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDirectorCurso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorDirectorCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing stores NULL; True fills 0 only when empty.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorCurso)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDirectorCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDirectorCurso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoAvaliacao")> _
		Public Property Fk_TipoAvaliacao() As Integer
			Get
				' NULL becomes 0; check Fk_TipoAvaliacaoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoAvaliacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other integer flags: False writes NULL, and True writes 0 only
				' in place of NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("SaidaProfissional")> _
		Public Property SaidaProfissional() As String
			Get
				Return GetColumnValue(Of String)(Columns.SaidaProfissional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SaidaProfissional, value)
			End Set
		End Property

		<XmlAttribute("DiretorDeCursoPodeEditarCurso")> _
		Public Property DiretorDeCursoPodeEditarCurso() As String
			Get
				' Typed as String to match the DbType.String column, so callers compare text
				' rather than a Boolean.
				Return GetColumnValue(Of String)(Columns.DiretorDeCursoPodeEditarCurso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DiretorDeCursoPodeEditarCurso, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CursoColumn() As TableSchema.TableColumn
			Get
				' Positional lookups from here on mirror the Add order in GetTableSchema; index 0
				' is PK_Curso.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Codigo_InternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CurriculoAcoresColumn() As TableSchema.TableColumn
			Get
				' Index 5 is CurriculoAcores, the sixth column added.
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CursoComUCColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CursoOficialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property DecretoLeiColumn() As TableSchema.TableColumn
			Get
				' Index 8 points at DecretoLei, the ninth Add, and would shift if a column were
				' inserted earlier in GetTableSchema.
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CEFAreaFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDirectorCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				' NomeColumn uses index 14 because Nome is the fifteenth column added, after the
				' five FK_ columns at 9 to 13.
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property SaidaProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property DiretorDeCursoPodeEditarCursoColumn() As TableSchema.TableColumn
			Get
				' Index 16 is the last of the seventeen columns, so DiretorDeCursoPodeEditarCurso
				' must remain the final Add.
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings used by every property accessor; each must equal its
		''' ColumnName in GetTableSchema exactly, including the "PK_" and "FK_" casing that the
		''' property names spell "Pk_" and "Fk_".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member; this field
			''' fulfils that requirement and is never read.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Curso As String = "PK_Curso"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared AnoLectivoFim As String = "AnoLectivoFim"
			Public Shared AnoLectivoInicio As String = "AnoLectivoInicio"
			Public Shared Codigo_Interno As String = "Codigo_Interno"
			Public Shared CurriculoAcores As String = "CurriculoAcores"
			Public Shared CursoComUC As String = "CursoComUC"
			Public Shared CursoOficial As String = "CursoOficial"
			Public Shared DecretoLei As String = "DecretoLei"
			Public Shared Fk_CEFAreaFormacao As String = "FK_CEFAreaFormacao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Fk_ProfessorDirectorCurso As String = "FK_ProfessorDirectorCurso"
			Public Shared Fk_TipoAvaliacao As String = "FK_TipoAvaliacao"
			Public Shared Nome As String = "Nome"
			Public Shared SaidaProfissional As String = "SaidaProfissional"
			Public Shared DiretorDeCursoPodeEditarCurso As String = "DiretorDeCursoPodeEditarCurso"
		End Structure
#End Region
	End Class
End Namespace
