Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacoesSecundario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesSecundario
		Inherits ActiveRecord(Of HabilitacoesSecundario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Produces a record that will be inserted on save. The schema is prepared first, then
		''' defaults are applied through InitSetDefaults, and MarkNew comes last so the new state is
		''' set after the defaults are written.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With False, none of the thirty columns receives a default until it is
		''' assigned; with True, ForceDefaults runs instead. The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private, so defaults are applied only from inside the constructors of this class.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Sets defaults, then looks up one row by its PK_HabilitacoesSecundario value through
		''' LoadByKey. The record is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Looks the record up by any column and value, for example Columns.Fk_Aluno with an
		''' integer key. The name must be one of the thirty registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the schema work belongs to the type rather than to any instance. It only
		''' forwards to GetTableSchema, whose guard makes repeat calls cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns BaseSchema and builds it on demand. Because of the Nothing check, static
		''' accessors such as ActivoColumn or CreateQuery work even when no instance has been
		''' created yet.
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
		''' Builds the definition of dbo.D_HabilitacoesSecundario for the
		''' "SubSonicProviderIdentificacao" provider, once, behind IsSchemaInitialized. Thirty
		''' columns are added in a fixed order, indexes 0 to 29, and each typed column accessor
		''' relies on its own index. Moving or inserting an Add call silently changes which column
		''' those accessors return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_HabilitacoesSecundario", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is the only non-nullable, auto-incremented column. The other twenty-nine
				' are all declared nullable, so each non-string one has a HasValue companion
				' property.
				Dim colvarPk_HabilitacoesSecundario As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesSecundario.ColumnName = "PK_HabilitacoesSecundario"
				colvarPk_HabilitacoesSecundario.DataType = DbType.Int32
				colvarPk_HabilitacoesSecundario.MaxLength = 0
				colvarPk_HabilitacoesSecundario.AutoIncrement = True
				colvarPk_HabilitacoesSecundario.IsNullable = False
				colvarPk_HabilitacoesSecundario.IsPrimaryKey = True
				colvarPk_HabilitacoesSecundario.IsForeignKey = False
				colvarPk_HabilitacoesSecundario.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesSecundario)

				' Activo is one of five Boolean columns, together with EnsinoArticulado,
				' RegistoManual and the three Transita columns. Each reads as False when null.
				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				' The six AnoLect columns are all strings, at positions 2 to 7. They come in pairs
				' for 10Ano, 11Ano and 12Ano, each pair a plain value followed by a Texto variant.
				Dim colvarAnoLect10Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect10Ano.ColumnName = "AnoLect10Ano"
				colvarAnoLect10Ano.DataType = DbType.String
				colvarAnoLect10Ano.MaxLength = 0
				colvarAnoLect10Ano.AutoIncrement = False
				colvarAnoLect10Ano.IsNullable = True
				colvarAnoLect10Ano.IsPrimaryKey = False
				colvarAnoLect10Ano.IsForeignKey = False
				colvarAnoLect10Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect10Ano)

				Dim colvarAnoLect10AnoTexto As New TableSchema.TableColumn(schema)
				colvarAnoLect10AnoTexto.ColumnName = "AnoLect10AnoTexto"
				colvarAnoLect10AnoTexto.DataType = DbType.String
				colvarAnoLect10AnoTexto.MaxLength = 0
				colvarAnoLect10AnoTexto.AutoIncrement = False
				colvarAnoLect10AnoTexto.IsNullable = True
				colvarAnoLect10AnoTexto.IsPrimaryKey = False
				colvarAnoLect10AnoTexto.IsForeignKey = False
				colvarAnoLect10AnoTexto.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect10AnoTexto)

				Dim colvarAnoLect11Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect11Ano.ColumnName = "AnoLect11Ano"
				colvarAnoLect11Ano.DataType = DbType.String
				colvarAnoLect11Ano.MaxLength = 0
				colvarAnoLect11Ano.AutoIncrement = False
				colvarAnoLect11Ano.IsNullable = True
				colvarAnoLect11Ano.IsPrimaryKey = False
				colvarAnoLect11Ano.IsForeignKey = False
				colvarAnoLect11Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect11Ano)

				Dim colvarAnoLect11AnoTexto As New TableSchema.TableColumn(schema)
				colvarAnoLect11AnoTexto.ColumnName = "AnoLect11AnoTexto"
				colvarAnoLect11AnoTexto.DataType = DbType.String
				colvarAnoLect11AnoTexto.MaxLength = 0
				colvarAnoLect11AnoTexto.AutoIncrement = False
				colvarAnoLect11AnoTexto.IsNullable = True
				colvarAnoLect11AnoTexto.IsPrimaryKey = False
				colvarAnoLect11AnoTexto.IsForeignKey = False
				colvarAnoLect11AnoTexto.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect11AnoTexto)

				Dim colvarAnoLect12Ano As New TableSchema.TableColumn(schema)
				colvarAnoLect12Ano.ColumnName = "AnoLect12Ano"
				colvarAnoLect12Ano.DataType = DbType.String
				colvarAnoLect12Ano.MaxLength = 0
				colvarAnoLect12Ano.AutoIncrement = False
				colvarAnoLect12Ano.IsNullable = True
				colvarAnoLect12Ano.IsPrimaryKey = False
				colvarAnoLect12Ano.IsForeignKey = False
				colvarAnoLect12Ano.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect12Ano)

				Dim colvarAnoLect12AnoTexto As New TableSchema.TableColumn(schema)
				colvarAnoLect12AnoTexto.ColumnName = "AnoLect12AnoTexto"
				colvarAnoLect12AnoTexto.DataType = DbType.String
				colvarAnoLect12AnoTexto.MaxLength = 0
				colvarAnoLect12AnoTexto.AutoIncrement = False
				colvarAnoLect12AnoTexto.IsNullable = True
				colvarAnoLect12AnoTexto.IsPrimaryKey = False
				colvarAnoLect12AnoTexto.IsForeignKey = False
				colvarAnoLect12AnoTexto.IsReadOnly = False
				schema.Columns.Add(colvarAnoLect12AnoTexto)

				' CodigoInternoCurso sits at position 8, right before the two date columns.
				Dim colvarCodigoInternoCurso As New TableSchema.TableColumn(schema)
				colvarCodigoInternoCurso.ColumnName = "CodigoInternoCurso"
				colvarCodigoInternoCurso.DataType = DbType.String
				colvarCodigoInternoCurso.MaxLength = 0
				colvarCodigoInternoCurso.AutoIncrement = False
				colvarCodigoInternoCurso.IsNullable = True
				colvarCodigoInternoCurso.IsPrimaryKey = False
				colvarCodigoInternoCurso.IsForeignKey = False
				colvarCodigoInternoCurso.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInternoCurso)

				' DataDiploma and DataProjecto, at positions 9 and 10, are the only DateTime
				' columns in this table. Both properties map null to 1 January 1900.
				Dim colvarDataDiploma As New TableSchema.TableColumn(schema)
				colvarDataDiploma.ColumnName = "DataDiploma"
				colvarDataDiploma.DataType = DbType.DateTime
				colvarDataDiploma.MaxLength = 0
				colvarDataDiploma.AutoIncrement = False
				colvarDataDiploma.IsNullable = True
				colvarDataDiploma.IsPrimaryKey = False
				colvarDataDiploma.IsForeignKey = False
				colvarDataDiploma.IsReadOnly = False
				schema.Columns.Add(colvarDataDiploma)

				Dim colvarDataProjecto As New TableSchema.TableColumn(schema)
				colvarDataProjecto.ColumnName = "DataProjecto"
				colvarDataProjecto.DataType = DbType.DateTime
				colvarDataProjecto.MaxLength = 0
				colvarDataProjecto.AutoIncrement = False
				colvarDataProjecto.IsNullable = True
				colvarDataProjecto.IsPrimaryKey = False
				colvarDataProjecto.IsForeignKey = False
				colvarDataProjecto.IsReadOnly = False
				schema.Columns.Add(colvarDataProjecto)

				Dim colvarEnsinoArticulado As New TableSchema.TableColumn(schema)
				colvarEnsinoArticulado.ColumnName = "EnsinoArticulado"
				colvarEnsinoArticulado.DataType = DbType.Boolean
				colvarEnsinoArticulado.MaxLength = 0
				colvarEnsinoArticulado.AutoIncrement = False
				colvarEnsinoArticulado.IsNullable = True
				colvarEnsinoArticulado.IsPrimaryKey = False
				colvarEnsinoArticulado.IsForeignKey = False
				colvarEnsinoArticulado.IsReadOnly = False
				schema.Columns.Add(colvarEnsinoArticulado)

				' Only the 11Ano year has an EquivalenciaEstrangeira column. It is a string at
				' position 12.
				Dim colvarEquivalenciaEstrangeira11Ano As New TableSchema.TableColumn(schema)
				colvarEquivalenciaEstrangeira11Ano.ColumnName = "EquivalenciaEstrangeira11Ano"
				colvarEquivalenciaEstrangeira11Ano.DataType = DbType.String
				colvarEquivalenciaEstrangeira11Ano.MaxLength = 0
				colvarEquivalenciaEstrangeira11Ano.AutoIncrement = False
				colvarEquivalenciaEstrangeira11Ano.IsNullable = True
				colvarEquivalenciaEstrangeira11Ano.IsPrimaryKey = False
				colvarEquivalenciaEstrangeira11Ano.IsForeignKey = False
				colvarEquivalenciaEstrangeira11Ano.IsReadOnly = False
				schema.Columns.Add(colvarEquivalenciaEstrangeira11Ano)

				' Four integer foreign keys follow at positions 13 to 16. Each names only its
				' referenced table: D_Aluno, D_Curriculoes, D_NivelEscolar and
				' D_ProfessorOrientador.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "D_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_Curriculo As New TableSchema.TableColumn(schema)
				colvarFk_Curriculo.ColumnName = "FK_Curriculo"
				colvarFk_Curriculo.DataType = DbType.Int32
				colvarFk_Curriculo.MaxLength = 0
				colvarFk_Curriculo.AutoIncrement = False
				colvarFk_Curriculo.IsNullable = True
				colvarFk_Curriculo.IsPrimaryKey = False
				colvarFk_Curriculo.IsForeignKey = True
				colvarFk_Curriculo.IsReadOnly = False
				' The referenced table name is used exactly as written here. Any lookup that
				' relies on it must use the same spelling.
				colvarFk_Curriculo.ForeignKeyTableName = "D_Curriculoes"
				schema.Columns.Add(colvarFk_Curriculo)

				Dim colvarFk_NivelEscolar As New TableSchema.TableColumn(schema)
				colvarFk_NivelEscolar.ColumnName = "FK_NivelEscolar"
				colvarFk_NivelEscolar.DataType = DbType.Int32
				colvarFk_NivelEscolar.MaxLength = 0
				colvarFk_NivelEscolar.AutoIncrement = False
				colvarFk_NivelEscolar.IsNullable = True
				colvarFk_NivelEscolar.IsPrimaryKey = False
				colvarFk_NivelEscolar.IsForeignKey = True
				colvarFk_NivelEscolar.IsReadOnly = False
				colvarFk_NivelEscolar.ForeignKeyTableName = "D_NivelEscolar"
				schema.Columns.Add(colvarFk_NivelEscolar)

				Dim colvarFk_ProfessorOrientador As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorOrientador.ColumnName = "FK_ProfessorOrientador"
				colvarFk_ProfessorOrientador.DataType = DbType.Int32
				colvarFk_ProfessorOrientador.MaxLength = 0
				colvarFk_ProfessorOrientador.AutoIncrement = False
				colvarFk_ProfessorOrientador.IsNullable = True
				colvarFk_ProfessorOrientador.IsPrimaryKey = False
				colvarFk_ProfessorOrientador.IsForeignKey = True
				colvarFk_ProfessorOrientador.IsReadOnly = False
				colvarFk_ProfessorOrientador.ForeignKeyTableName = "D_ProfessorOrientador"
				schema.Columns.Add(colvarFk_ProfessorOrientador)

				Dim colvarFolha As New TableSchema.TableColumn(schema)
				colvarFolha.ColumnName = "Folha"
				colvarFolha.DataType = DbType.String
				colvarFolha.MaxLength = 0
				colvarFolha.AutoIncrement = False
				colvarFolha.IsNullable = True
				colvarFolha.IsPrimaryKey = False
				colvarFolha.IsForeignKey = False
				colvarFolha.IsReadOnly = False
				schema.Columns.Add(colvarFolha)

				' IgnorarExames is declared as DbType.String, not Boolean. Its property therefore
				' exposes text and has no HasValue companion.
				Dim colvarIgnorarExames As New TableSchema.TableColumn(schema)
				colvarIgnorarExames.ColumnName = "IgnorarExames"
				colvarIgnorarExames.DataType = DbType.String
				colvarIgnorarExames.MaxLength = 0
				colvarIgnorarExames.AutoIncrement = False
				colvarIgnorarExames.IsNullable = True
				colvarIgnorarExames.IsPrimaryKey = False
				colvarIgnorarExames.IsForeignKey = False
				colvarIgnorarExames.IsReadOnly = False
				schema.Columns.Add(colvarIgnorarExames)

				Dim colvarLivro As New TableSchema.TableColumn(schema)
				colvarLivro.ColumnName = "Livro"
				colvarLivro.DataType = DbType.String
				colvarLivro.MaxLength = 0
				colvarLivro.AutoIncrement = False
				colvarLivro.IsNullable = True
				colvarLivro.IsPrimaryKey = False
				colvarLivro.IsForeignKey = False
				colvarLivro.IsReadOnly = False
				schema.Columns.Add(colvarLivro)

				' Media is the only Decimal column. MediaDeAcesso, added next, is a string, so the
				' two cannot be assigned to each other without conversion.
				Dim colvarMedia As New TableSchema.TableColumn(schema)
				colvarMedia.ColumnName = "Media"
				colvarMedia.DataType = DbType.Decimal
				colvarMedia.MaxLength = 0
				colvarMedia.AutoIncrement = False
				colvarMedia.IsNullable = True
				colvarMedia.IsPrimaryKey = False
				colvarMedia.IsForeignKey = False
				colvarMedia.IsReadOnly = False
				schema.Columns.Add(colvarMedia)

				Dim colvarMediaDeAcesso As New TableSchema.TableColumn(schema)
				colvarMediaDeAcesso.ColumnName = "MediaDeAcesso"
				colvarMediaDeAcesso.DataType = DbType.String
				colvarMediaDeAcesso.MaxLength = 0
				colvarMediaDeAcesso.AutoIncrement = False
				colvarMediaDeAcesso.IsNullable = True
				colvarMediaDeAcesso.IsPrimaryKey = False
				colvarMediaDeAcesso.IsForeignKey = False
				colvarMediaDeAcesso.IsReadOnly = False
				schema.Columns.Add(colvarMediaDeAcesso)

				' This table defines ModifiedBy but, unlike D_HabilitacoesNotas, has no ModifiedOn
				' column.
				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarNomeCurriculo As New TableSchema.TableColumn(schema)
				colvarNomeCurriculo.ColumnName = "NomeCurriculo"
				colvarNomeCurriculo.DataType = DbType.String
				colvarNomeCurriculo.MaxLength = 0
				colvarNomeCurriculo.AutoIncrement = False
				colvarNomeCurriculo.IsNullable = True
				colvarNomeCurriculo.IsPrimaryKey = False
				colvarNomeCurriculo.IsForeignKey = False
				colvarNomeCurriculo.IsReadOnly = False
				schema.Columns.Add(colvarNomeCurriculo)

				Dim colvarPat As New TableSchema.TableColumn(schema)
				colvarPat.ColumnName = "Pat"
				colvarPat.DataType = DbType.String
				colvarPat.MaxLength = 0
				colvarPat.AutoIncrement = False
				colvarPat.IsNullable = True
				colvarPat.IsPrimaryKey = False
				colvarPat.IsForeignKey = False
				colvarPat.IsReadOnly = False
				schema.Columns.Add(colvarPat)

				Dim colvarProjecto As New TableSchema.TableColumn(schema)
				colvarProjecto.ColumnName = "Projecto"
				colvarProjecto.DataType = DbType.String
				colvarProjecto.MaxLength = 0
				colvarProjecto.AutoIncrement = False
				colvarProjecto.IsNullable = True
				colvarProjecto.IsPrimaryKey = False
				colvarProjecto.IsForeignKey = False
				colvarProjecto.IsReadOnly = False
				schema.Columns.Add(colvarProjecto)

				' RegistoManual occupies position 26 here, while the same-named column is at
				' position 9 in D_HabilitacoesNotas. Each class's typed accessor uses its own
				' index.
				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				' The three Transita Boolean columns close the list at positions 27, 28 and 29.
				Dim colvarTransita10Ano As New TableSchema.TableColumn(schema)
				colvarTransita10Ano.ColumnName = "Transita10Ano"
				colvarTransita10Ano.DataType = DbType.Boolean
				colvarTransita10Ano.MaxLength = 0
				colvarTransita10Ano.AutoIncrement = False
				colvarTransita10Ano.IsNullable = True
				colvarTransita10Ano.IsPrimaryKey = False
				colvarTransita10Ano.IsForeignKey = False
				colvarTransita10Ano.IsReadOnly = False
				schema.Columns.Add(colvarTransita10Ano)

				Dim colvarTransita11Ano As New TableSchema.TableColumn(schema)
				colvarTransita11Ano.ColumnName = "Transita11Ano"
				colvarTransita11Ano.DataType = DbType.Boolean
				colvarTransita11Ano.MaxLength = 0
				colvarTransita11Ano.AutoIncrement = False
				colvarTransita11Ano.IsNullable = True
				colvarTransita11Ano.IsPrimaryKey = False
				colvarTransita11Ano.IsForeignKey = False
				colvarTransita11Ano.IsReadOnly = False
				schema.Columns.Add(colvarTransita11Ano)

				Dim colvarTransita12Ano As New TableSchema.TableColumn(schema)
				colvarTransita12Ano.ColumnName = "Transita12Ano"
				colvarTransita12Ano.DataType = DbType.Boolean
				colvarTransita12Ano.MaxLength = 0
				colvarTransita12Ano.AutoIncrement = False
				colvarTransita12Ano.IsNullable = True
				colvarTransita12Ano.IsPrimaryKey = False
				colvarTransita12Ano.IsForeignKey = False
				colvarTransita12Ano.IsReadOnly = False
				schema.Columns.Add(colvarTransita12Ano)

				' BaseSchema is set before registration, so the Schema getter stops rebuilding.
				' The table is then registered with the provider under the same name used to
				' construct it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacoesSecundario", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query bound to this table. Reading Schema first forces the thirty-column
		''' definition to exist.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer, because the schema marks it non-nullable. The other
		''' numeric properties go through Nullable first.
		''' </summary>
		<XmlAttribute("Pk_HabilitacoesSecundario")> _
		Public Property Pk_HabilitacoesSecundario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesSecundario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesSecundario, value)
			End Set
		End Property

		''' <summary>
		''' A null Activo reads as False. Since XmlSerializer takes the attribute value from this
		''' getter, an unset flag serializes as False.
		''' </summary>
		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes null. Setting True stores False only when the column is currently
		''' null. Example: the column holds True; setting ActivoHasValue to True leaves it True, and
		''' setting it to False clears it, after which Activo reads False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns are passed through GetColumnValue and SetColumnValue without any null
		''' mapping or companion flag.
		''' </summary>
		<XmlAttribute("AnoLect10Ano")> _
		Public Property AnoLect10Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect10Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect10Ano, value)
			End Set
		End Property

		''' <summary>
		''' The Texto variant is a separate column from AnoLect10Ano, so writing one does not update
		''' the other.
		''' </summary>
		<XmlAttribute("AnoLect10AnoTexto")> _
		Public Property AnoLect10AnoTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect10AnoTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect10AnoTexto, value)
			End Set
		End Property

		<XmlAttribute("AnoLect11Ano")> _
		Public Property AnoLect11Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect11Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect11Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect11AnoTexto")> _
		Public Property AnoLect11AnoTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect11AnoTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect11AnoTexto, value)
			End Set
		End Property

		<XmlAttribute("AnoLect12Ano")> _
		Public Property AnoLect12Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect12Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect12Ano, value)
			End Set
		End Property

		<XmlAttribute("AnoLect12AnoTexto")> _
		Public Property AnoLect12AnoTexto() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoLect12AnoTexto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoLect12AnoTexto, value)
			End Set
		End Property

		''' <summary>
		''' CodigoInternoCurso is text, and a value is stored exactly as given.
		''' </summary>
		<XmlAttribute("CodigoInternoCurso")> _
		Public Property CodigoInternoCurso() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoInternoCurso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoInternoCurso, value)
			End Set
		End Property

		''' <summary>
		''' A null date reads as 1900-01-01. Example: a row with no DataDiploma returns 1 January
		''' 1900 here, while DataDiplomaHasValue returns False.
		''' </summary>
		<XmlAttribute("DataDiploma")> _
		Public Property DataDiploma() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDiploma, value)
			End Set
		End Property

		''' <summary>
		''' When switched on over a null column, this writes 1900-01-01, so the DataDiploma getter
		''' keeps returning the same date. Switching it off writes null whatever date was stored.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDiplomaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDiploma)
				If Not value Then
					SetColumnValue(Columns.DataDiploma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDiploma, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' DataProjecto uses the same 1900-01-01 fallback as DataDiploma, so a missing date and a
		''' stored 1 January 1900 are only told apart through DataProjectoHasValue.
		''' </summary>
		<XmlAttribute("DataProjecto")> _
		Public Property DataProjecto() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProjecto)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataProjecto, value)
			End Set
		End Property

		''' <summary>
		''' A True assignment changes nothing when a date is already stored. Only a null column is
		''' filled with the 1900 fallback.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataProjectoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProjecto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataProjecto)
				If Not value Then
					SetColumnValue(Columns.DataProjecto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataProjecto, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, the same as an explicit False. EnsinoArticuladoHasValue below is
		''' the way to tell the two apart.
		''' </summary>
		<XmlAttribute("EnsinoArticulado")> _
		Public Property EnsinoArticulado() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArticulado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnsinoArticulado, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on over a null column stores False, matching what EnsinoArticulado already
		''' returned.
		''' </summary>
		<XmlIgnore()> _
		Public Property EnsinoArticuladoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArticulado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnsinoArticulado)
				If Not value Then
					SetColumnValue(Columns.EnsinoArticulado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnsinoArticulado, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Text column at index 12, with no numeric or date conversion.
		''' </summary>
		<XmlAttribute("EquivalenciaEstrangeira11Ano")> _
		Public Property EquivalenciaEstrangeira11Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.EquivalenciaEstrangeira11Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EquivalenciaEstrangeira11Ano, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_Aluno reads as 0. The setter always stores the given integer, so only
		''' Fk_AlunoHasValue can write null back to the column.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' Example: the column holds 42. Setting this to True keeps 42; setting it to False stores
		''' null, and Fk_Aluno then reads 0. If the column was null, setting True stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Links to D_Curriculoes and reads null as 0, so a record with no curriculum key reports 0
		''' here.
		''' </summary>
		<XmlAttribute("Fk_Curriculo")> _
		Public Property Fk_Curriculo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curriculo, value)
			End Set
		End Property

		''' <summary>
		''' This follows the same rule as the other integer companions: False clears the column, and
		''' True fills in 0 only when it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CurriculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curriculo)
				If Not value Then
					SetColumnValue(Columns.Fk_Curriculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curriculo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_NivelEscolar reads as 0. The XML attribute is taken from this getter, so null
		''' and 0 serialize identically.
		''' </summary>
		<XmlAttribute("Fk_NivelEscolar")> _
		Public Property Fk_NivelEscolar() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEscolar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEscolar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEscolarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEscolar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEscolar)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEscolar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEscolar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The last foreign key, index 16. Null reads as 0.
		''' </summary>
		<XmlAttribute("Fk_ProfessorOrientador")> _
		Public Property Fk_ProfessorOrientador() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorOrientador, value)
			End Set
		End Property

		''' <summary>
		''' Setting True over a stored value leaves it unchanged. Only a null column is replaced
		''' with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorOrientadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorOrientador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorOrientador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Folha")> _
		Public Property Folha() As String
			Get
				Return GetColumnValue(Of String)(Columns.Folha)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Folha, value)
			End Set
		End Property

		''' <summary>
		''' Typed as String, so whatever text is stored is returned as is. No Boolean conversion
		''' takes place.
		''' </summary>
		<XmlAttribute("IgnorarExames")> _
		Public Property IgnorarExames() As String
			Get
				Return GetColumnValue(Of String)(Columns.IgnorarExames)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.IgnorarExames, value)
			End Set
		End Property

		<XmlAttribute("Livro")> _
		Public Property Livro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Livro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Livro, value)
			End Set
		End Property

		''' <summary>
		''' Reads the column as Nullable(Of Decimal) and maps null to 0. Example: a stored 14.5
		''' returns 14.5, and a null returns 0, the same as a stored 0.
		''' </summary>
		<XmlAttribute("Media")> _
		Public Property Media() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Media)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Media, value)
			End Set
		End Property

		''' <summary>
		''' Setting True over a null Media stores the Integer literal 0, widened to Decimal 0.
		''' Setting False always clears the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property MediaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Media) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Media)
				If Not value Then
					SetColumnValue(Columns.Media, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Media, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' MediaDeAcesso is text, unlike Media, so callers must parse it before doing any
		''' arithmetic.
		''' </summary>
		<XmlAttribute("MediaDeAcesso")> _
		Public Property MediaDeAcesso() As String
			Get
				Return GetColumnValue(Of String)(Columns.MediaDeAcesso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MediaDeAcesso, value)
			End Set
		End Property

		''' <summary>
		''' ModifiedBy is a plain string here, and the record has no timestamp column alongside it.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("NomeCurriculo")> _
		Public Property NomeCurriculo() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeCurriculo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeCurriculo, value)
			End Set
		End Property

		<XmlAttribute("Pat")> _
		Public Property Pat() As String
			Get
				Return GetColumnValue(Of String)(Columns.Pat)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Pat, value)
			End Set
		End Property

		<XmlAttribute("Projecto")> _
		Public Property Projecto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Projecto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Projecto, value)
			End Set
		End Property

		''' <summary>
		''' A null RegistoManual reads as False, so a record that never set the flag looks the same
		''' as one that set it to False.
		''' </summary>
		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		''' <summary>
		''' Switching this on over a null column stores False. Switching it off clears the column
		''' even when it held True.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Each of the three Transita properties reads null as False independently. Setting one
		''' does not touch the other two.
		''' </summary>
		<XmlAttribute("Transita10Ano")> _
		Public Property Transita10Ano() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita10Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Transita10Ano, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on over a null column writes False. A stored True or False is left as it
		''' is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Transita10AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita10Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita10Ano)
				If Not value Then
					SetColumnValue(Columns.Transita10Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Transita10Ano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Transita11Ano")> _
		Public Property Transita11Ano() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita11Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Transita11Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Transita11AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita11Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita11Ano)
				If Not value Then
					SetColumnValue(Columns.Transita11Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Transita11Ano, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Last value property of the record. Like the other flags, null reads as False.
		''' </summary>
		<XmlAttribute("Transita12Ano")> _
		Public Property Transita12Ano() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita12Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Transita12Ano, value)
			End Set
		End Property

		''' <summary>
		''' Companion for the final column. False clears it, and True stores False only when it is
		''' null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Transita12AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita12Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita12Ano)
				If Not value Then
					SetColumnValue(Columns.Transita12Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Transita12Ano, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column accessor returns the entry at a fixed position in Schema.Columns.
		''' Index 0 is the first Add call in GetTableSchema, the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect10AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect10AnoTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect11AnoTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect12AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLect12AnoTextoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInternoCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 matches the position at which DataDiploma is added.
		''' </summary>
		Public Shared ReadOnly Property DataDiplomaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property DataProjectoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property EnsinoArticuladoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property EquivalenciaEstrangeira11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is the first of the four foreign keys, FK_Aluno.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CurriculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorOrientadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property FolhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property IgnorarExamesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property LivroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' Index 20 is Media, the only Decimal column.
		''' </summary>
		Public Shared ReadOnly Property MediaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property MediaDeAcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property NomeCurriculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property PatColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property ProjectoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Transita10AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property Transita11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Index 29 is the thirtieth and last column added, Transita12Ano.
		''' </summary>
		Public Shared ReadOnly Property Transita12AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared strings naming each database column, passed by every property to GetColumnValue
		''' and SetColumnValue. Some use different case from their property names, as with Fk_Aluno
		''' holding "FK_Aluno".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member. This field provides it,
			''' since the column names are all Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_HabilitacoesSecundario As String = "PK_HabilitacoesSecundario"
			Public Shared Activo As String = "Activo"
			Public Shared AnoLect10Ano As String = "AnoLect10Ano"
			Public Shared AnoLect10AnoTexto As String = "AnoLect10AnoTexto"
			Public Shared AnoLect11Ano As String = "AnoLect11Ano"
			Public Shared AnoLect11AnoTexto As String = "AnoLect11AnoTexto"
			Public Shared AnoLect12Ano As String = "AnoLect12Ano"
			Public Shared AnoLect12AnoTexto As String = "AnoLect12AnoTexto"
			Public Shared CodigoInternoCurso As String = "CodigoInternoCurso"
			Public Shared DataDiploma As String = "DataDiploma"
			Public Shared DataProjecto As String = "DataProjecto"
			Public Shared EnsinoArticulado As String = "EnsinoArticulado"
			Public Shared EquivalenciaEstrangeira11Ano As String = "EquivalenciaEstrangeira11Ano"
			''' <summary>
			''' The four foreign-key fields hold names spelled "FK_" in capitals, which match the
			''' ColumnName values set in GetTableSchema.
			''' </summary>
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Curriculo As String = "FK_Curriculo"
			Public Shared Fk_NivelEscolar As String = "FK_NivelEscolar"
			Public Shared Fk_ProfessorOrientador As String = "FK_ProfessorOrientador"
			Public Shared Folha As String = "Folha"
			Public Shared IgnorarExames As String = "IgnorarExames"
			Public Shared Livro As String = "Livro"
			Public Shared Media As String = "Media"
			Public Shared MediaDeAcesso As String = "MediaDeAcesso"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared NomeCurriculo As String = "NomeCurriculo"
			Public Shared Pat As String = "Pat"
			Public Shared Projecto As String = "Projecto"
			Public Shared RegistoManual As String = "RegistoManual"
			Public Shared Transita10Ano As String = "Transita10Ano"
			Public Shared Transita11Ano As String = "Transita11Ano"
			Public Shared Transita12Ano As String = "Transita12Ano"
		End Structure
#End Region
	End Class
End Namespace
