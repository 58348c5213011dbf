Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalHabilitacoes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalHabilitaco
		Inherits ActiveRecord(Of PessoalHabilitaco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an unsaved record. The shared schema is ensured first, then the base SetDefaults
		''' assigns column defaults, and MarkNew flags the instance as new, so saving it inserts a
		''' row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Works like the parameterless constructor except that SetDefaults is skipped. Defaults
		''' are applied only through ForceDefaults when useDatabaseDefaults is True, so passing
		''' False applies no defaults here at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			' ForceDefaults is used instead of SetDefaults, so only one of the two default
			' mechanisms runs for this constructor.
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the three constructors that apply base defaults a single shared call to
		''' SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_PessoalHabilitacoes equals keyID through the base LoadByKey.
		''' Unlike the new-record constructors it does not call MarkNew, so the instance stands for
		''' the loaded row. Defaults are set before the load, and the values the load fills in
		''' replace them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads through the base LoadByParam using a column name and value. Pass a Columns field,
		''' for example Columns.Curso with 3, so that the name matches a ColumnName in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first because the base class reads and writes columns
		''' against the shared schema. It only delegates to GetTableSchema, which does its work
		''' once.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still Nothing. This lets shared members
		''' such as CreateQuery and the typed column properties work before any instance exists.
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
		''' The body runs only while IsSchemaInitialized is false, so repeated calls do nothing. The
		''' order of the Add calls fixes each column's index: FK_Pessoal 0, Habilitacao 1,
		''' DataConclusao 2, Curso 3, PK_PessoalHabilitacoes 4, and so on up to AtoPublicacaoDR at
		''' 14. The typed column properties depend on those positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' DataService.GetInstance binds the table to the provider named
				' SubSonicProviderPessoal in schema dbo, so this class's reads and saves go
				' through that provider.
				Dim schema As New TableSchema.Table("PessoalHabilitacoes", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_Pessoal is nullable and has IsForeignKey False, so this schema records no
				' relation to another table. Because it is nullable, its property comes paired
				' with Fk_PessoalHasValue.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarHabilitacao As New TableSchema.TableColumn(schema)
				colvarHabilitacao.ColumnName = "Habilitacao"
				colvarHabilitacao.DataType = DbType.Int32
				colvarHabilitacao.MaxLength = 0
				colvarHabilitacao.AutoIncrement = False
				colvarHabilitacao.IsNullable = True
				colvarHabilitacao.IsPrimaryKey = False
				colvarHabilitacao.IsForeignKey = False
				colvarHabilitacao.IsReadOnly = False
				schema.Columns.Add(colvarHabilitacao)

				' Nullable DateTime columns such as this one are exposed through properties that
				' report a null as 1 January 1900.
				Dim colvarDataConclusao As New TableSchema.TableColumn(schema)
				colvarDataConclusao.ColumnName = "DataConclusao"
				colvarDataConclusao.DataType = DbType.DateTime
				colvarDataConclusao.MaxLength = 0
				colvarDataConclusao.AutoIncrement = False
				colvarDataConclusao.IsNullable = True
				colvarDataConclusao.IsPrimaryKey = False
				colvarDataConclusao.IsForeignKey = False
				colvarDataConclusao.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusao)

				Dim colvarCurso As New TableSchema.TableColumn(schema)
				colvarCurso.ColumnName = "Curso"
				colvarCurso.DataType = DbType.Int32
				colvarCurso.MaxLength = 0
				colvarCurso.AutoIncrement = False
				colvarCurso.IsNullable = True
				colvarCurso.IsPrimaryKey = False
				colvarCurso.IsForeignKey = False
				colvarCurso.IsReadOnly = False
				schema.Columns.Add(colvarCurso)

				' This is the only primary key: an auto-incrementing, non-nullable integer at
				' index 4. LoadByKey finds rows by it, and on insert its value comes from the
				' database.
				Dim colvarPk_PessoalHabilitacoes As New TableSchema.TableColumn(schema)
				colvarPk_PessoalHabilitacoes.ColumnName = "PK_PessoalHabilitacoes"
				colvarPk_PessoalHabilitacoes.DataType = DbType.Int32
				colvarPk_PessoalHabilitacoes.MaxLength = 0
				colvarPk_PessoalHabilitacoes.AutoIncrement = True
				colvarPk_PessoalHabilitacoes.IsNullable = False
				colvarPk_PessoalHabilitacoes.IsPrimaryKey = True
				colvarPk_PessoalHabilitacoes.IsForeignKey = False
				colvarPk_PessoalHabilitacoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalHabilitacoes)

				Dim colvarInstituicao As New TableSchema.TableColumn(schema)
				colvarInstituicao.ColumnName = "Instituicao"
				colvarInstituicao.DataType = DbType.Int32
				colvarInstituicao.MaxLength = 0
				colvarInstituicao.AutoIncrement = False
				colvarInstituicao.IsNullable = True
				colvarInstituicao.IsPrimaryKey = False
				colvarInstituicao.IsForeignKey = False
				colvarInstituicao.IsReadOnly = False
				schema.Columns.Add(colvarInstituicao)

				Dim colvarTipoEnsino As New TableSchema.TableColumn(schema)
				colvarTipoEnsino.ColumnName = "TipoEnsino"
				colvarTipoEnsino.DataType = DbType.Int32
				colvarTipoEnsino.MaxLength = 0
				colvarTipoEnsino.AutoIncrement = False
				colvarTipoEnsino.IsNullable = True
				colvarTipoEnsino.IsPrimaryKey = False
				colvarTipoEnsino.IsForeignKey = False
				colvarTipoEnsino.IsReadOnly = False
				schema.Columns.Add(colvarTipoEnsino)

				Dim colvarInstituicaoOutra As New TableSchema.TableColumn(schema)
				colvarInstituicaoOutra.ColumnName = "InstituicaoOutra"
				colvarInstituicaoOutra.DataType = DbType.String
				colvarInstituicaoOutra.MaxLength = 0
				colvarInstituicaoOutra.AutoIncrement = False
				colvarInstituicaoOutra.IsNullable = True
				colvarInstituicaoOutra.IsPrimaryKey = False
				colvarInstituicaoOutra.IsForeignKey = False
				colvarInstituicaoOutra.IsReadOnly = False
				schema.Columns.Add(colvarInstituicaoOutra)

				Dim colvarCursoOutro As New TableSchema.TableColumn(schema)
				colvarCursoOutro.ColumnName = "CursoOutro"
				colvarCursoOutro.DataType = DbType.String
				colvarCursoOutro.MaxLength = 0
				colvarCursoOutro.AutoIncrement = False
				colvarCursoOutro.IsNullable = True
				colvarCursoOutro.IsPrimaryKey = False
				colvarCursoOutro.IsForeignKey = False
				colvarCursoOutro.IsReadOnly = False
				schema.Columns.Add(colvarCursoOutro)

				Dim colvarDataEfetivacao As New TableSchema.TableColumn(schema)
				colvarDataEfetivacao.ColumnName = "DataEfetivacao"
				colvarDataEfetivacao.DataType = DbType.DateTime
				colvarDataEfetivacao.MaxLength = 0
				colvarDataEfetivacao.AutoIncrement = False
				colvarDataEfetivacao.IsNullable = True
				colvarDataEfetivacao.IsPrimaryKey = False
				colvarDataEfetivacao.IsForeignKey = False
				colvarDataEfetivacao.IsReadOnly = False
				schema.Columns.Add(colvarDataEfetivacao)

				Dim colvarClassificacao As New TableSchema.TableColumn(schema)
				colvarClassificacao.ColumnName = "Classificacao"
				colvarClassificacao.DataType = DbType.String
				colvarClassificacao.MaxLength = 0
				colvarClassificacao.AutoIncrement = False
				colvarClassificacao.IsNullable = True
				colvarClassificacao.IsPrimaryKey = False
				colvarClassificacao.IsForeignKey = False
				colvarClassificacao.IsReadOnly = False
				schema.Columns.Add(colvarClassificacao)

				' These three nullable Boolean flags, RequisitoParaProgressao, HabilitParaConcurso
				' and OrigemRegistoIGEFE, are exposed through properties that read a null as
				' False.
				Dim colvarRequisitoParaProgressao As New TableSchema.TableColumn(schema)
				colvarRequisitoParaProgressao.ColumnName = "RequisitoParaProgressao"
				colvarRequisitoParaProgressao.DataType = DbType.Boolean
				colvarRequisitoParaProgressao.MaxLength = 0
				colvarRequisitoParaProgressao.AutoIncrement = False
				colvarRequisitoParaProgressao.IsNullable = True
				colvarRequisitoParaProgressao.IsPrimaryKey = False
				colvarRequisitoParaProgressao.IsForeignKey = False
				colvarRequisitoParaProgressao.IsReadOnly = False
				schema.Columns.Add(colvarRequisitoParaProgressao)

				Dim colvarHabilitParaConcurso As New TableSchema.TableColumn(schema)
				colvarHabilitParaConcurso.ColumnName = "HabilitParaConcurso"
				colvarHabilitParaConcurso.DataType = DbType.Boolean
				colvarHabilitParaConcurso.MaxLength = 0
				colvarHabilitParaConcurso.AutoIncrement = False
				colvarHabilitParaConcurso.IsNullable = True
				colvarHabilitParaConcurso.IsPrimaryKey = False
				colvarHabilitParaConcurso.IsForeignKey = False
				colvarHabilitParaConcurso.IsReadOnly = False
				schema.Columns.Add(colvarHabilitParaConcurso)

				Dim colvarOrigemRegistoIGEFE As New TableSchema.TableColumn(schema)
				colvarOrigemRegistoIGEFE.ColumnName = "OrigemRegistoIGEFE"
				colvarOrigemRegistoIGEFE.DataType = DbType.Boolean
				colvarOrigemRegistoIGEFE.MaxLength = 0
				colvarOrigemRegistoIGEFE.AutoIncrement = False
				colvarOrigemRegistoIGEFE.IsNullable = True
				colvarOrigemRegistoIGEFE.IsPrimaryKey = False
				colvarOrigemRegistoIGEFE.IsForeignKey = False
				colvarOrigemRegistoIGEFE.IsReadOnly = False
				schema.Columns.Add(colvarOrigemRegistoIGEFE)

				Dim colvarAtoPublicacaoDR As New TableSchema.TableColumn(schema)
				colvarAtoPublicacaoDR.ColumnName = "AtoPublicacaoDR"
				colvarAtoPublicacaoDR.DataType = DbType.String
				colvarAtoPublicacaoDR.MaxLength = 0
				colvarAtoPublicacaoDR.AutoIncrement = False
				colvarAtoPublicacaoDR.IsNullable = True
				colvarAtoPublicacaoDR.IsPrimaryKey = False
				colvarAtoPublicacaoDR.IsForeignKey = False
				colvarAtoPublicacaoDR.IsReadOnly = False
				schema.Columns.Add(colvarAtoPublicacaoDR)

				' BaseSchema is assigned only after all fifteen columns are added, so the Schema
				' property sees the finished table.
				BaseSchema = schema
				' Registering the schema with the provider under the table name lets that provider
				' find it by the name PessoalHabilitacoes.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalHabilitacoes", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a SubSonic Query over this table. It goes through the Schema property, so the
		''' schema is built first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null column reads as 0, so a stored 0 and a null look the same here;
		''' Fk_PessoalHasValue tells them apart. The setter always writes a non-null value.
		''' XmlSerializer writes this attribute with whatever the getter returns, and the HasValue
		''' flag is ignored for XML, so the null state itself is not serialized.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				' A Nullable compared with Is Nothing is true when it holds no value, which is how
				' a database null reaches this getter.
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning 0 stores 0, not null. Only setting Fk_PessoalHasValue to False clears
				' the column.
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether FK_Pessoal is non-null. Setting False writes null. Setting True fills in
		''' 0 only when the column is null and keeps any existing value: with FK_Pessoal at 12, True
		''' leaves 12; from null, it becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before branching so that assigning True does not
				' overwrite a real value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 mapping as Fk_Pessoal. HabilitacaoHasValue separates a null
		''' Habilitacao from a stored 0.
		''' </summary>
		<XmlAttribute("Habilitacao")> _
		Public Property Habilitacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Habilitacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Habilitacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HabilitacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Habilitacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Habilitacao)
				If Not value Then
					SetColumnValue(Columns.Habilitacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Habilitacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null DataConclusao reads as 1 January 1900. Any date logic must treat that value as
		''' "no date" unless DataConclusaoHasValue says otherwise.
		''' </summary>
		<XmlAttribute("DataConclusao")> _
		Public Property DataConclusao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataConclusao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataConclusaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If Not value Then
					SetColumnValue(Columns.DataConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					' Setting DataConclusaoHasValue to True on a null column stores the same 1900
					' placeholder the getter was already reporting. The visible date does not
					' change; only HasValue becomes True.
					SetColumnValue(Columns.DataConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Curso maps null to 0 and pairs with CursoHasValue in the same way.
		''' </summary>
		<XmlAttribute("Curso")> _
		Public Property Curso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Curso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Curso)
				If Not value Then
					SetColumnValue(Columns.Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Curso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key getter reads a plain Integer rather than a Nullable, and there is no HasValue
		''' companion, which matches the non-nullable key column.
		''' </summary>
		<XmlAttribute("Pk_PessoalHabilitacoes")> _
		Public Property Pk_PessoalHabilitacoes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalHabilitacoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalHabilitacoes, value)
			End Set
		End Property

		''' <summary>
		''' Instituicao and TipoEnsino below follow the same null-to-0 rule, each with its own
		''' HasValue property.
		''' </summary>
		<XmlAttribute("Instituicao")> _
		Public Property Instituicao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Instituicao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Instituicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property InstituicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Instituicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Instituicao)
				If Not value Then
					SetColumnValue(Columns.Instituicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Instituicao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoEnsino")> _
		Public Property TipoEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TipoEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEnsino)
				If Not value Then
					SetColumnValue(Columns.TipoEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue pair. The getter returns the stored value as it is, so
		''' callers must handle Nothing when the column is null.
		''' </summary>
		<XmlAttribute("InstituicaoOutra")> _
		Public Property InstituicaoOutra() As String
			Get
				Return GetColumnValue(Of String)(Columns.InstituicaoOutra)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.InstituicaoOutra, value)
			End Set
		End Property

		<XmlAttribute("CursoOutro")> _
		Public Property CursoOutro() As String
			Get
				Return GetColumnValue(Of String)(Columns.CursoOutro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CursoOutro, value)
			End Set
		End Property

		<XmlAttribute("DataEfetivacao")> _
		Public Property DataEfetivacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfetivacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEfetivacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataEfetivacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfetivacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEfetivacao)
				If Not value Then
					SetColumnValue(Columns.DataEfetivacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEfetivacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Classificacao is a string column, so its value is passed through as text with no numeric
		''' conversion on read or write.
		''' </summary>
		<XmlAttribute("Classificacao")> _
		Public Property Classificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Classificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Classificacao, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as False, so False may mean either a stored False or no value.
		''' RequisitoParaProgressaoHasValue separates the two, and setting it to True on a null
		''' column stores False.
		''' </summary>
		<XmlAttribute("RequisitoParaProgressao")> _
		Public Property RequisitoParaProgressao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RequisitoParaProgressao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RequisitoParaProgressao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RequisitoParaProgressaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RequisitoParaProgressao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RequisitoParaProgressao)
				If Not value Then
					SetColumnValue(Columns.RequisitoParaProgressao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RequisitoParaProgressao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' HabilitParaConcurso uses the same null-to-False mapping, with
		''' HabilitParaConcursoHasValue to detect null.
		''' </summary>
		<XmlAttribute("HabilitParaConcurso")> _
		Public Property HabilitParaConcurso() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.HabilitParaConcurso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.HabilitParaConcurso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HabilitParaConcursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.HabilitParaConcurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.HabilitParaConcurso)
				If Not value Then
					SetColumnValue(Columns.HabilitParaConcurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HabilitParaConcurso, False)
				End If
			End Set
		End Property

		''' <summary>
		''' OrigemRegistoIGEFE also reads null as False; OrigemRegistoIGEFEHasValue is the only way
		''' to see the null.
		''' </summary>
		<XmlAttribute("OrigemRegistoIGEFE")> _
		Public Property OrigemRegistoIGEFE() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrigemRegistoIGEFE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.OrigemRegistoIGEFE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrigemRegistoIGEFEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.OrigemRegistoIGEFE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrigemRegistoIGEFE)
				If Not value Then
					SetColumnValue(Columns.OrigemRegistoIGEFE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrigemRegistoIGEFE, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns the stored text, or Nothing for a null AtoPublicacaoDR. This is the last column,
		''' at index 14.
		''' </summary>
		<XmlAttribute("AtoPublicacaoDR")> _
		Public Property AtoPublicacaoDR() As String
			Get
				Return GetColumnValue(Of String)(Columns.AtoPublicacaoDR)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AtoPublicacaoDR, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors index Schema.Columns by position. Their numbers must stay in
		''' step with the Add order in GetTableSchema, because inserting a column there shifts every
		''' later index.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property HabilitacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PessoalHabilitacoesColumn() As TableSchema.TableColumn
			Get
				' Index 4 is PK_PessoalHabilitacoes because it is the fifth column added, between
				' Curso and Instituicao, not the first.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property InstituicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TipoEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property InstituicaoOutraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CursoOutroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DataEfetivacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ClassificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property RequisitoParaProgressaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property HabilitParaConcursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property OrigemRegistoIGEFEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property AtoPublicacaoDRColumn() As TableSchema.TableColumn
			Get
				' Index 14 is the last of the fifteen columns added.
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property accessor uses as its key, and that
		''' the (columnName, columnValue) constructor can take. Each value should equal the
		''' ColumnName given in GetTableSchema, which spells FK_Pessoal and PK_PessoalHabilitacoes
		''' with capital prefixes even though the property names use Fk_ and Pk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member variable, and
			''' every name below is Shared, so x is that member.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Habilitacao As String = "Habilitacao"
			Public Shared DataConclusao As String = "DataConclusao"
			Public Shared Curso As String = "Curso"
			Public Shared Pk_PessoalHabilitacoes As String = "PK_PessoalHabilitacoes"
			Public Shared Instituicao As String = "Instituicao"
			Public Shared TipoEnsino As String = "TipoEnsino"
			Public Shared InstituicaoOutra As String = "InstituicaoOutra"
			Public Shared CursoOutro As String = "CursoOutro"
			Public Shared DataEfetivacao As String = "DataEfetivacao"
			Public Shared Classificacao As String = "Classificacao"
			Public Shared RequisitoParaProgressao As String = "RequisitoParaProgressao"
			Public Shared HabilitParaConcurso As String = "HabilitParaConcurso"
			Public Shared OrigemRegistoIGEFE As String = "OrigemRegistoIGEFE"
			Public Shared AtoPublicacaoDR As String = "AtoPublicacaoDR"
		End Structure
#End Region
	End Class
End Namespace
