Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_RefeicaoSenhasSige table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RefeicaoSenhasSige
		Inherits ActiveRecord(Of RefeicaoSenhasSige)

#Region ".ctors and Default Settings"
		''' <summary>
		''' A fresh record: the S_RefeicaoSenhasSige schema is ensured, SetDefaults applies column
		''' defaults, and MarkNew marks the record as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False applies no defaults at all, and passing True uses ForceDefaults in place
		''' of SetDefaults. In both cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The parameterless constructor and both loading constructors reach SetDefaults through
		''' this method. The useDatabaseDefaults constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set first, then LoadByKey reads the row whose PK_RefeicaoSenhasSige equals
		''' keyID. Unlike the other two constructors, MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is passed straight to LoadByParam. Use a Columns constant such as
		''' Columns.FK_Aluno so it matches the schema's ColumnName exactly.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor, so the 18-column definition exists before defaults
		''' are applied or a row is loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' When BaseSchema is Nothing this runs SetSQLProps. That lets the typed column accessors
		''' and CreateQuery be used without first creating an instance.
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
		''' The body runs only while IsSchemaInitialized is False. Afterwards every instance shares
		''' the one table held in BaseSchema.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' "SubSonicProviderSase" must be the same provider the schema is registered with
				' at the end of this method, or lookups by table name would miss it.
				Dim schema As New TableSchema.Table("S_RefeicaoSenhasSige", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Only this key column is auto-incremented and non-nullable. Each of the other 17
				' columns is nullable, which is why they all get a HasValue companion or return
				' Nothing.
				Dim colvarPk_RefeicaoSenhasSige As New TableSchema.TableColumn(schema)
				colvarPk_RefeicaoSenhasSige.ColumnName = "PK_RefeicaoSenhasSige"
				colvarPk_RefeicaoSenhasSige.DataType = DbType.Int32
				colvarPk_RefeicaoSenhasSige.MaxLength = 0
				colvarPk_RefeicaoSenhasSige.AutoIncrement = True
				colvarPk_RefeicaoSenhasSige.IsNullable = False
				colvarPk_RefeicaoSenhasSige.IsPrimaryKey = True
				colvarPk_RefeicaoSenhasSige.IsForeignKey = False
				colvarPk_RefeicaoSenhasSige.IsReadOnly = False
				schema.Columns.Add(colvarPk_RefeicaoSenhasSige)

				' AnoExterno is a plain Int32 that is not marked as a foreign key, unlike FK_Ano
				' added further down.
				Dim colvarAnoExterno As New TableSchema.TableColumn(schema)
				colvarAnoExterno.ColumnName = "AnoExterno"
				colvarAnoExterno.DataType = DbType.Int32
				colvarAnoExterno.MaxLength = 0
				colvarAnoExterno.AutoIncrement = False
				colvarAnoExterno.IsNullable = True
				colvarAnoExterno.IsPrimaryKey = False
				colvarAnoExterno.IsForeignKey = False
				colvarAnoExterno.IsReadOnly = False
				schema.Columns.Add(colvarAnoExterno)

				' EscalaoExterno holds text and is separate from the integer FK_EscalaoExterno
				' column added later. Nothing in this class keeps the two in step.
				Dim colvarEscalaoExterno As New TableSchema.TableColumn(schema)
				colvarEscalaoExterno.ColumnName = "EscalaoExterno"
				colvarEscalaoExterno.DataType = DbType.String
				colvarEscalaoExterno.MaxLength = 0
				colvarEscalaoExterno.AutoIncrement = False
				colvarEscalaoExterno.IsNullable = True
				colvarEscalaoExterno.IsPrimaryKey = False
				colvarEscalaoExterno.IsForeignKey = False
				colvarEscalaoExterno.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoExterno)

				' The nine columns from FK_Aluno through FK_UtilizadorExterno are foreign keys.
				' Each records its referenced table name, but no join or existence check is done
				' here.
				Dim colvarFK_Aluno As New TableSchema.TableColumn(schema)
				colvarFK_Aluno.ColumnName = "FK_Aluno"
				colvarFK_Aluno.DataType = DbType.Int32
				colvarFK_Aluno.MaxLength = 0
				colvarFK_Aluno.AutoIncrement = False
				colvarFK_Aluno.IsNullable = True
				colvarFK_Aluno.IsPrimaryKey = False
				colvarFK_Aluno.IsForeignKey = True
				colvarFK_Aluno.IsReadOnly = False
				colvarFK_Aluno.ForeignKeyTableName = "S_Aluno"
				schema.Columns.Add(colvarFK_Aluno)

				Dim colvarFK_Ano As New TableSchema.TableColumn(schema)
				colvarFK_Ano.ColumnName = "FK_Ano"
				colvarFK_Ano.DataType = DbType.Int32
				colvarFK_Ano.MaxLength = 0
				colvarFK_Ano.AutoIncrement = False
				colvarFK_Ano.IsNullable = True
				colvarFK_Ano.IsPrimaryKey = False
				colvarFK_Ano.IsForeignKey = True
				colvarFK_Ano.IsReadOnly = False
				colvarFK_Ano.ForeignKeyTableName = "S_Ano"
				schema.Columns.Add(colvarFK_Ano)

				Dim colvarFK_Candidatura As New TableSchema.TableColumn(schema)
				colvarFK_Candidatura.ColumnName = "FK_Candidatura"
				colvarFK_Candidatura.DataType = DbType.Int32
				colvarFK_Candidatura.MaxLength = 0
				colvarFK_Candidatura.AutoIncrement = False
				colvarFK_Candidatura.IsNullable = True
				colvarFK_Candidatura.IsPrimaryKey = False
				colvarFK_Candidatura.IsForeignKey = True
				colvarFK_Candidatura.IsReadOnly = False
				colvarFK_Candidatura.ForeignKeyTableName = "S_Candidaturas"
				schema.Columns.Add(colvarFK_Candidatura)

				Dim colvarFK_Escalao As New TableSchema.TableColumn(schema)
				colvarFK_Escalao.ColumnName = "FK_Escalao"
				colvarFK_Escalao.DataType = DbType.Int32
				colvarFK_Escalao.MaxLength = 0
				colvarFK_Escalao.AutoIncrement = False
				colvarFK_Escalao.IsNullable = True
				colvarFK_Escalao.IsPrimaryKey = False
				colvarFK_Escalao.IsForeignKey = True
				colvarFK_Escalao.IsReadOnly = False
				colvarFK_Escalao.ForeignKeyTableName = "S_Escalao"
				schema.Columns.Add(colvarFK_Escalao)

				Dim colvarFK_EscalaoExterno As New TableSchema.TableColumn(schema)
				colvarFK_EscalaoExterno.ColumnName = "FK_EscalaoExterno"
				colvarFK_EscalaoExterno.DataType = DbType.Int32
				colvarFK_EscalaoExterno.MaxLength = 0
				colvarFK_EscalaoExterno.AutoIncrement = False
				colvarFK_EscalaoExterno.IsNullable = True
				colvarFK_EscalaoExterno.IsPrimaryKey = False
				colvarFK_EscalaoExterno.IsForeignKey = True
				colvarFK_EscalaoExterno.IsReadOnly = False
				colvarFK_EscalaoExterno.ForeignKeyTableName = "S_EscalaoExterno"
				schema.Columns.Add(colvarFK_EscalaoExterno)

				Dim colvarFK_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFK_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFK_NivelEnsino.DataType = DbType.Int32
				colvarFK_NivelEnsino.MaxLength = 0
				colvarFK_NivelEnsino.AutoIncrement = False
				colvarFK_NivelEnsino.IsNullable = True
				colvarFK_NivelEnsino.IsPrimaryKey = False
				colvarFK_NivelEnsino.IsForeignKey = True
				colvarFK_NivelEnsino.IsReadOnly = False
				colvarFK_NivelEnsino.ForeignKeyTableName = "S_NivelEnsino"
				schema.Columns.Add(colvarFK_NivelEnsino)

				Dim colvarFK_RefeicaoDia As New TableSchema.TableColumn(schema)
				colvarFK_RefeicaoDia.ColumnName = "FK_RefeicaoDia"
				colvarFK_RefeicaoDia.DataType = DbType.Int32
				colvarFK_RefeicaoDia.MaxLength = 0
				colvarFK_RefeicaoDia.AutoIncrement = False
				colvarFK_RefeicaoDia.IsNullable = True
				colvarFK_RefeicaoDia.IsPrimaryKey = False
				colvarFK_RefeicaoDia.IsForeignKey = True
				colvarFK_RefeicaoDia.IsReadOnly = False
				colvarFK_RefeicaoDia.ForeignKeyTableName = "S_RefeicaoDia"
				schema.Columns.Add(colvarFK_RefeicaoDia)

				Dim colvarFK_RefeicaoExterno As New TableSchema.TableColumn(schema)
				colvarFK_RefeicaoExterno.ColumnName = "FK_RefeicaoExterno"
				colvarFK_RefeicaoExterno.DataType = DbType.Int32
				colvarFK_RefeicaoExterno.MaxLength = 0
				colvarFK_RefeicaoExterno.AutoIncrement = False
				colvarFK_RefeicaoExterno.IsNullable = True
				colvarFK_RefeicaoExterno.IsPrimaryKey = False
				colvarFK_RefeicaoExterno.IsForeignKey = True
				colvarFK_RefeicaoExterno.IsReadOnly = False
				colvarFK_RefeicaoExterno.ForeignKeyTableName = "S_RefeicaoExterno"
				schema.Columns.Add(colvarFK_RefeicaoExterno)

				Dim colvarFK_UtilizadorExterno As New TableSchema.TableColumn(schema)
				colvarFK_UtilizadorExterno.ColumnName = "FK_UtilizadorExterno"
				colvarFK_UtilizadorExterno.DataType = DbType.Int32
				colvarFK_UtilizadorExterno.MaxLength = 0
				colvarFK_UtilizadorExterno.AutoIncrement = False
				colvarFK_UtilizadorExterno.IsNullable = True
				colvarFK_UtilizadorExterno.IsPrimaryKey = False
				colvarFK_UtilizadorExterno.IsForeignKey = True
				colvarFK_UtilizadorExterno.IsReadOnly = False
				colvarFK_UtilizadorExterno.ForeignKeyTableName = "S_UtilizadorExterno"
				schema.Columns.Add(colvarFK_UtilizadorExterno)

				Dim colvarNomeUtilizadorExterno As New TableSchema.TableColumn(schema)
				colvarNomeUtilizadorExterno.ColumnName = "NomeUtilizadorExterno"
				colvarNomeUtilizadorExterno.DataType = DbType.String
				colvarNomeUtilizadorExterno.MaxLength = 0
				colvarNomeUtilizadorExterno.AutoIncrement = False
				colvarNomeUtilizadorExterno.IsNullable = True
				colvarNomeUtilizadorExterno.IsPrimaryKey = False
				colvarNomeUtilizadorExterno.IsForeignKey = False
				colvarNomeUtilizadorExterno.IsReadOnly = False
				schema.Columns.Add(colvarNomeUtilizadorExterno)

				' PrecoSenha and ValorMulta are the two Decimal columns. Their properties read
				' null as 0.
				Dim colvarPrecoSenha As New TableSchema.TableColumn(schema)
				colvarPrecoSenha.ColumnName = "PrecoSenha"
				colvarPrecoSenha.DataType = DbType.Decimal
				colvarPrecoSenha.MaxLength = 0
				colvarPrecoSenha.AutoIncrement = False
				colvarPrecoSenha.IsNullable = True
				colvarPrecoSenha.IsPrimaryKey = False
				colvarPrecoSenha.IsForeignKey = False
				colvarPrecoSenha.IsReadOnly = False
				schema.Columns.Add(colvarPrecoSenha)

				' RefeicaoServida and SenhaComMulta are Boolean columns. Their properties read
				' null as False, so null and an explicit False look alike unless the HasValue
				' property is checked.
				Dim colvarRefeicaoServida As New TableSchema.TableColumn(schema)
				colvarRefeicaoServida.ColumnName = "RefeicaoServida"
				colvarRefeicaoServida.DataType = DbType.Boolean
				colvarRefeicaoServida.MaxLength = 0
				colvarRefeicaoServida.AutoIncrement = False
				colvarRefeicaoServida.IsNullable = True
				colvarRefeicaoServida.IsPrimaryKey = False
				colvarRefeicaoServida.IsForeignKey = False
				colvarRefeicaoServida.IsReadOnly = False
				schema.Columns.Add(colvarRefeicaoServida)

				Dim colvarSenhaComMulta As New TableSchema.TableColumn(schema)
				colvarSenhaComMulta.ColumnName = "SenhaComMulta"
				colvarSenhaComMulta.DataType = DbType.Boolean
				colvarSenhaComMulta.MaxLength = 0
				colvarSenhaComMulta.AutoIncrement = False
				colvarSenhaComMulta.IsNullable = True
				colvarSenhaComMulta.IsPrimaryKey = False
				colvarSenhaComMulta.IsForeignKey = False
				colvarSenhaComMulta.IsReadOnly = False
				schema.Columns.Add(colvarSenhaComMulta)

				Dim colvarTipoUtilizador As New TableSchema.TableColumn(schema)
				colvarTipoUtilizador.ColumnName = "TipoUtilizador"
				colvarTipoUtilizador.DataType = DbType.String
				colvarTipoUtilizador.MaxLength = 0
				colvarTipoUtilizador.AutoIncrement = False
				colvarTipoUtilizador.IsNullable = True
				colvarTipoUtilizador.IsPrimaryKey = False
				colvarTipoUtilizador.IsForeignKey = False
				colvarTipoUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarTipoUtilizador)

				Dim colvarValorMulta As New TableSchema.TableColumn(schema)
				colvarValorMulta.ColumnName = "ValorMulta"
				colvarValorMulta.DataType = DbType.Decimal
				colvarValorMulta.MaxLength = 0
				colvarValorMulta.AutoIncrement = False
				colvarValorMulta.IsNullable = True
				colvarValorMulta.IsPrimaryKey = False
				colvarValorMulta.IsForeignKey = False
				colvarValorMulta.IsReadOnly = False
				schema.Columns.Add(colvarValorMulta)

				' BaseSchema is set only after all 18 Add calls. It then holds the full column
				' list in the order the typed accessors index into.
				BaseSchema = schema
				' Registers the table with the provider under its table name, so provider lookups
				' by "S_RefeicaoSenhasSige" find this definition.
				DataService.Providers("SubSonicProviderSase").AddSchema("S_RefeicaoSenhasSige", schema)
			End If
		End Sub

		''' <summary>
		''' Each call builds a new Query. Because it goes through Schema, it works even as the first
		''' use of the type.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RefeicaoSenhasSige")> _
		Public Property Pk_RefeicaoSenhasSige() As Integer
			Get
				' The key is read as a plain Integer with no null handling, since the schema marks
				' it non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_RefeicaoSenhasSige)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RefeicaoSenhasSige, value)
			End Set
		End Property

		<XmlAttribute("AnoExterno")> _
		Public Property AnoExterno() As Integer
			Get
				' AnoExterno reads 0 when null. AnoExternoHasValue is what tells a stored 0 from a
				' missing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoExterno, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so only AnoExterno is written. A null value
		''' serializes as 0 and comes back as a stored 0 on deserialization.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoExterno)
				' Example: with AnoExterno holding 5, setting True keeps 5 and setting False makes
				' it null. With the column null, setting True stores 0.
				If Not value Then
					SetColumnValue(Columns.AnoExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoExterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("EscalaoExterno")> _
		Public Property EscalaoExterno() As String
			Get
				' Text column with no HasValue companion. The getter passes through whatever
				' GetColumnValue returns, with no default substituted.
				Return GetColumnValue(Of String)(Columns.EscalaoExterno)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoExterno, value)
			End Set
		End Property

		<XmlAttribute("FK_Aluno")> _
		Public Property FK_Aluno() As Integer
			Get
				' FK_Aluno reads 0 when null. Code that must tell "not set" from 0 should test
				' FK_AlunoHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_Aluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read before branching so that True never overwrites an
				' existing value. Only a null column is replaced with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Aluno)
				If Not value Then
					SetColumnValue(Columns.FK_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_Ano")> _
		Public Property FK_Ano() As Integer
			Get
				' FK_Ano follows the same rule: null reads as 0, and FK_AnoHasValue reveals the
				' difference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Ano)
				If Not value Then
					SetColumnValue(Columns.FK_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_Candidatura")> _
		Public Property FK_Candidatura() As Integer
			Get
				' FK_Candidatura maps to a column whose foreign key table is "S_Candidaturas". The
				' getter still only returns the stored integer, or 0 for null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Candidatura)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_Candidatura, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_CandidaturaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Candidatura) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Candidatura)
				If Not value Then
					SetColumnValue(Columns.FK_Candidatura, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_Candidatura, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_Escalao")> _
		Public Property FK_Escalao() As Integer
			Get
				' FK_Escalao and FK_EscalaoExterno are separate nullable columns, each with its
				' own 0-for-null getter and HasValue flag.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Escalao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_Escalao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_EscalaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Escalao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Escalao)
				If Not value Then
					SetColumnValue(Columns.FK_Escalao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_Escalao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_EscalaoExterno")> _
		Public Property FK_EscalaoExterno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_EscalaoExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_EscalaoExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_EscalaoExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_EscalaoExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_EscalaoExterno)
				If Not value Then
					SetColumnValue(Columns.FK_EscalaoExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_EscalaoExterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_NivelEnsino")> _
		Public Property FK_NivelEnsino() As Integer
			Get
				' These properties use FK_ capitals, while RefeicaoSenha uses Fk_NivelEnsino. Both
				' map to the column "FK_NivelEnsino" through their Columns constants.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.FK_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_RefeicaoDia")> _
		Public Property FK_RefeicaoDia() As Integer
			Get
				' Same null-to-0 handling. FK_RefeicaoDiaHasValue = False writes null back to the
				' column.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_RefeicaoDia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_RefeicaoDia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_RefeicaoDiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_RefeicaoDia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_RefeicaoDia)
				If Not value Then
					SetColumnValue(Columns.FK_RefeicaoDia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_RefeicaoDia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_RefeicaoExterno")> _
		Public Property FK_RefeicaoExterno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_RefeicaoExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_RefeicaoExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_RefeicaoExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_RefeicaoExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_RefeicaoExterno)
				If Not value Then
					SetColumnValue(Columns.FK_RefeicaoExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_RefeicaoExterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_UtilizadorExterno")> _
		Public Property FK_UtilizadorExterno() As Integer
			Get
				' FK_UtilizadorExterno and NomeUtilizadorExterno are independent columns. Setting
				' one never changes the other.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_UtilizadorExterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_UtilizadorExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_UtilizadorExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_UtilizadorExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_UtilizadorExterno)
				If Not value Then
					SetColumnValue(Columns.FK_UtilizadorExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_UtilizadorExterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeUtilizadorExterno")> _
		Public Property NomeUtilizadorExterno() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeUtilizadorExterno)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeUtilizadorExterno, value)
			End Set
		End Property

		<XmlAttribute("PrecoSenha")> _
		Public Property PrecoSenha() As Decimal
			Get
				' Null becomes 0. With PrecoSenhaHasValue False the getter still returns 0, so a
				' stored 0 and a null PrecoSenha look alike.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSenha)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.PrecoSenha, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PrecoSenhaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSenha) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing passes Nothing to SetColumnValue. Enabling a null column stores a
				' Decimal 0, and an existing amount is left untouched.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.PrecoSenha)
				If Not value Then
					SetColumnValue(Columns.PrecoSenha, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrecoSenha, 0)
				End If
			End Set
		End Property

		<XmlAttribute("RefeicaoServida")> _
		Public Property RefeicaoServida() As Boolean
			Get
				' Null becomes False. Example: with the column null, both RefeicaoServida and
				' RefeicaoServidaHasValue return False. After setting RefeicaoServidaHasValue =
				' True, RefeicaoServida is still False but the HasValue flag is True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RefeicaoServida)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RefeicaoServida, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property RefeicaoServidaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RefeicaoServida) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' For Boolean columns, turning HasValue on fills in False rather than 0, and only
				' when the column is null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RefeicaoServida)
				If Not value Then
					SetColumnValue(Columns.RefeicaoServida, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RefeicaoServida, False)
				End If
			End Set
		End Property

		<XmlAttribute("SenhaComMulta")> _
		Public Property SenhaComMulta() As Boolean
			Get
				' SenhaComMulta and ValorMulta are separate columns. Nothing here requires
				' ValorMulta to be set when SenhaComMulta is True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SenhaComMulta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SenhaComMulta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SenhaComMultaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SenhaComMulta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SenhaComMulta)
				If Not value Then
					SetColumnValue(Columns.SenhaComMulta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SenhaComMulta, False)
				End If
			End Set
		End Property

		<XmlAttribute("TipoUtilizador")> _
		Public Property TipoUtilizador() As String
			Get
				' Text column without a HasValue companion, read and written as-is.
				Return GetColumnValue(Of String)(Columns.TipoUtilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoUtilizador, value)
			End Set
		End Property

		<XmlAttribute("ValorMulta")> _
		Public Property ValorMulta() As Decimal
			Get
				' Same Decimal handling as PrecoSenha: null reads as 0.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorMulta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorMulta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorMultaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorMulta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Mirrors the other HasValue setters: False writes null, and True writes 0 only if
				' the column is currently null.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorMulta)
				If Not value Then
					SetColumnValue(Columns.ValorMulta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorMulta, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor indexes Schema.Columns by position, so every index must match the
		''' Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_RefeicaoSenhasSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property FK_AlunoColumn() As TableSchema.TableColumn
			Get
				' Example: FK_Aluno was the fourth column added, after the key, AnoExterno and
				' EscalaoExterno, so its index is 3.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FK_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FK_CandidaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FK_EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property FK_EscalaoExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property FK_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				' FK_NivelEnsino sits at index 8 here but at index 1 in RefeicaoSenha, because
				' each table adds its columns in its own order.
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property FK_RefeicaoDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property FK_RefeicaoExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property FK_UtilizadorExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property NomeUtilizadorExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoSenhaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property RefeicaoServidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property SenhaComMultaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property ValorMultaColumn() As TableSchema.TableColumn
			Get
				' ValorMulta was the last of the 18 columns added, which gives it the highest
				' index, 17.
				Return Schema.Columns(17)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants passed to GetColumnValue and SetColumnValue. Each string must
		''' equal the ColumnName given in GetTableSchema, or the property would address a column the
		''' schema does not define.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a Visual Basic Structure needs at least one instance member. The
			''' shared strings alone would not compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RefeicaoSenhasSige As String = "PK_RefeicaoSenhasSige"
			Public Shared AnoExterno As String = "AnoExterno"
			Public Shared EscalaoExterno As String = "EscalaoExterno"
			Public Shared FK_Aluno As String = "FK_Aluno"
			Public Shared FK_Ano As String = "FK_Ano"
			Public Shared FK_Candidatura As String = "FK_Candidatura"
			Public Shared FK_Escalao As String = "FK_Escalao"
			Public Shared FK_EscalaoExterno As String = "FK_EscalaoExterno"
			Public Shared FK_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared FK_RefeicaoDia As String = "FK_RefeicaoDia"
			Public Shared FK_RefeicaoExterno As String = "FK_RefeicaoExterno"
			Public Shared FK_UtilizadorExterno As String = "FK_UtilizadorExterno"
			Public Shared NomeUtilizadorExterno As String = "NomeUtilizadorExterno"
			Public Shared PrecoSenha As String = "PrecoSenha"
			Public Shared RefeicaoServida As String = "RefeicaoServida"
			Public Shared SenhaComMulta As String = "SenhaComMulta"
			Public Shared TipoUtilizador As String = "TipoUtilizador"
			Public Shared ValorMulta As String = "ValorMulta"
		End Structure
#End Region
	End Class
End Namespace
