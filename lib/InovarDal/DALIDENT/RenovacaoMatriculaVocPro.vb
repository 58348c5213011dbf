Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization
Imports MilaLia.Core
Imports MilaLia.Core.Shared

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_RenovacaoMatriculaVocPro table: one vocational student's enrolment renewal of a
	''' school year (RenovacaoMatriculaProVoc), with the course asked for, the class it went to and the guardian's data.
	''' </summary>
	<Serializable()> _
	Public Partial Class RenovacaoMatriculaVocPro
		Inherits ActiveRecord(Of RenovacaoMatriculaVocPro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an empty record for inserting. The schema is built first so that SetDefaults and
		''' MarkNew have columns to work on. The record is then marked new, so a later save inserts
		''' a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False the record gets neither SetDefaults nor ForceDefaults, so
		''' no defaults are applied to its columns. With True, ForceDefaults is used instead of
		''' SetDefaults. In both cases MarkNew follows, so the record is treated as new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Only wraps SetDefaults. Every constructor that uses it calls it after SetSQLProps,
		''' because defaults need the registered columns.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_RenovacaoMatriculaVocPro equals keyID. Defaults are applied
		''' before the load, and the record is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. columnName must be the database spelling held in Columns,
		''' not the property name. For example, New(Columns.Fk_Aluno, 42) passes "FK_Aluno".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property pass through here, so the table schema is
		''' registered before any column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so the shared members (the typed columns and CreateQuery) work
		''' without first constructing a record. Once BaseSchema is set, later reads return it
		''' without rebuilding.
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
		''' Runs its body only while the schema is not yet initialized. It calls CriaTabela before
		''' describing the columns, so the database table exists by the time the schema is
		''' registered. The order of the Add calls below fixes the column indexes that the typed
		''' column properties depend on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				CriaTabela()
				' The provider name here and in the AddSchema call at the end must be the same, so
				' the schema is built for and registered with one provider.
				Dim schema As New TableSchema.Table("D_RenovacaoMatriculaVocPro", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is an identity column, which matches identity(1,1) in CriaTabela. So
				' AutoIncrement is True and the database assigns the value on insert.
				Dim colvarPk_RenovacaoMatriculaVocPro As New TableSchema.TableColumn(schema)
				colvarPk_RenovacaoMatriculaVocPro.ColumnName = "PK_RenovacaoMatriculaVocPro"
				colvarPk_RenovacaoMatriculaVocPro.DataType = DbType.Int32
				colvarPk_RenovacaoMatriculaVocPro.MaxLength = 0
				colvarPk_RenovacaoMatriculaVocPro.AutoIncrement = True
				colvarPk_RenovacaoMatriculaVocPro.IsNullable = False
				colvarPk_RenovacaoMatriculaVocPro.IsPrimaryKey = True
				colvarPk_RenovacaoMatriculaVocPro.IsForeignKey = False
				colvarPk_RenovacaoMatriculaVocPro.IsReadOnly = False
				schema.Columns.Add(colvarPk_RenovacaoMatriculaVocPro)

				' FK_Aluno is declared without IsForeignKey or ForeignKeyTableName, so this schema
				' records no link to another table. It is a plain nullable int.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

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

				' MaxLength 0 on this and the other string columns matches nvarchar(max) in
				' CriaTabela, so neither side sets a fixed length.
				Dim colvarCurso As New TableSchema.TableColumn(schema)
				colvarCurso.ColumnName = "Curso"
				colvarCurso.DataType = DbType.String
				colvarCurso.MaxLength = 0
				colvarCurso.AutoIncrement = False
				colvarCurso.IsNullable = True
				colvarCurso.IsPrimaryKey = False
				colvarCurso.IsForeignKey = False
				colvarCurso.IsReadOnly = False
				schema.Columns.Add(colvarCurso)

				Dim colvarFk_TurmaDestino As New TableSchema.TableColumn(schema)
				colvarFk_TurmaDestino.ColumnName = "FK_TurmaDestino"
				colvarFk_TurmaDestino.DataType = DbType.Int32
				colvarFk_TurmaDestino.MaxLength = 0
				colvarFk_TurmaDestino.AutoIncrement = False
				colvarFk_TurmaDestino.IsNullable = True
				colvarFk_TurmaDestino.IsPrimaryKey = False
				colvarFk_TurmaDestino.IsForeignKey = False
				colvarFk_TurmaDestino.IsReadOnly = False
				schema.Columns.Add(colvarFk_TurmaDestino)

				Dim colvarProfissional As New TableSchema.TableColumn(schema)
				colvarProfissional.ColumnName = "Profissional"
				colvarProfissional.DataType = DbType.Boolean
				colvarProfissional.MaxLength = 0
				colvarProfissional.AutoIncrement = False
				colvarProfissional.IsNullable = True
				colvarProfissional.IsPrimaryKey = False
				colvarProfissional.IsForeignKey = False
				colvarProfissional.IsReadOnly = False
				schema.Columns.Add(colvarProfissional)

				Dim colvarTipoEE As New TableSchema.TableColumn(schema)
				colvarTipoEE.ColumnName = "TipoEE"
				colvarTipoEE.DataType = DbType.Int32
				colvarTipoEE.MaxLength = 0
				colvarTipoEE.AutoIncrement = False
				colvarTipoEE.IsNullable = True
				colvarTipoEE.IsPrimaryKey = False
				colvarTipoEE.IsForeignKey = False
				colvarTipoEE.IsReadOnly = False
				schema.Columns.Add(colvarTipoEE)

				Dim colvarNomeEE As New TableSchema.TableColumn(schema)
				colvarNomeEE.ColumnName = "NomeEE"
				colvarNomeEE.DataType = DbType.String
				colvarNomeEE.MaxLength = 0
				colvarNomeEE.AutoIncrement = False
				colvarNomeEE.IsNullable = True
				colvarNomeEE.IsPrimaryKey = False
				colvarNomeEE.IsForeignKey = False
				colvarNomeEE.IsReadOnly = False
				schema.Columns.Add(colvarNomeEE)

				Dim colvarMoradaEE As New TableSchema.TableColumn(schema)
				colvarMoradaEE.ColumnName = "MoradaEE"
				colvarMoradaEE.DataType = DbType.String
				colvarMoradaEE.MaxLength = 0
				colvarMoradaEE.AutoIncrement = False
				colvarMoradaEE.IsNullable = True
				colvarMoradaEE.IsPrimaryKey = False
				colvarMoradaEE.IsForeignKey = False
				colvarMoradaEE.IsReadOnly = False
				schema.Columns.Add(colvarMoradaEE)

				Dim colvarCodPostalEE As New TableSchema.TableColumn(schema)
				colvarCodPostalEE.ColumnName = "CodPostalEE"
				colvarCodPostalEE.DataType = DbType.String
				colvarCodPostalEE.MaxLength = 0
				colvarCodPostalEE.AutoIncrement = False
				colvarCodPostalEE.IsNullable = True
				colvarCodPostalEE.IsPrimaryKey = False
				colvarCodPostalEE.IsForeignKey = False
				colvarCodPostalEE.IsReadOnly = False
				schema.Columns.Add(colvarCodPostalEE)

				Dim colvarLocalidadeEE As New TableSchema.TableColumn(schema)
				colvarLocalidadeEE.ColumnName = "LocalidadeEE"
				colvarLocalidadeEE.DataType = DbType.String
				colvarLocalidadeEE.MaxLength = 0
				colvarLocalidadeEE.AutoIncrement = False
				colvarLocalidadeEE.IsNullable = True
				colvarLocalidadeEE.IsPrimaryKey = False
				colvarLocalidadeEE.IsForeignKey = False
				colvarLocalidadeEE.IsReadOnly = False
				schema.Columns.Add(colvarLocalidadeEE)

				Dim colvarTelefoneEE As New TableSchema.TableColumn(schema)
				colvarTelefoneEE.ColumnName = "TelefoneEE"
				colvarTelefoneEE.DataType = DbType.String
				colvarTelefoneEE.MaxLength = 0
				colvarTelefoneEE.AutoIncrement = False
				colvarTelefoneEE.IsNullable = True
				colvarTelefoneEE.IsPrimaryKey = False
				colvarTelefoneEE.IsForeignKey = False
				colvarTelefoneEE.IsReadOnly = False
				schema.Columns.Add(colvarTelefoneEE)

				Dim colvarEMRStatus As New TableSchema.TableColumn(schema)
				colvarEMRStatus.ColumnName = "EMRStatus"
				colvarEMRStatus.DataType = DbType.Int32
				colvarEMRStatus.MaxLength = 0
				colvarEMRStatus.AutoIncrement = False
				colvarEMRStatus.IsNullable = True
				colvarEMRStatus.IsPrimaryKey = False
				colvarEMRStatus.IsForeignKey = False
				colvarEMRStatus.IsReadOnly = False
				schema.Columns.Add(colvarEMRStatus)

				Dim colvarEMRDescricao As New TableSchema.TableColumn(schema)
				colvarEMRDescricao.ColumnName = "EMRDescricao"
				colvarEMRDescricao.DataType = DbType.String
				colvarEMRDescricao.MaxLength = 0
				colvarEMRDescricao.AutoIncrement = False
				colvarEMRDescricao.IsNullable = True
				colvarEMRDescricao.IsPrimaryKey = False
				colvarEMRDescricao.IsForeignKey = False
				colvarEMRDescricao.IsReadOnly = False
				schema.Columns.Add(colvarEMRDescricao)

				' Setting BaseSchema is what the Schema property tests for, so after this line
				' Schema stops calling SetSQLProps.
				BaseSchema = schema
				' Registers the schema under the table name with the identification provider, so
				' provider-level lookups of D_RenovacaoMatriculaVocPro find these column
				' definitions.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_RenovacaoMatriculaVocPro", schema)
			End If
		End Sub

		' No file of the source shows this table: it is created when missing, in the identification database
		' its neighbours use, with the columns RenovacaoMatriculaProVoc reads and writes (as NewModelPersistence's).
		Private Shared Sub CriaTabela()
			' The existence test and the create statement run as one batch, so a second run
			' against an existing table does nothing. Column names and types must stay aligned
			' with GetTableSchema. For example, Profissional is bit here and DbType.Boolean there,
			' and Curso is nvarchar(max) here and DbType.String there.
			SQL.X(BdItem.Identificacao, "if not exists (select table_name from information_schema.tables where table_name = 'D_RenovacaoMatriculaVocPro') " &
				  "create table dbo.D_RenovacaoMatriculaVocPro (PK_RenovacaoMatriculaVocPro int identity(1,1) primary key, FK_Aluno int null, AnoLetivo int null, Curso nvarchar(max) null, FK_TurmaDestino int null, Profissional bit null, TipoEE int null, NomeEE nvarchar(max) null, MoradaEE nvarchar(max) null, CodPostalEE nvarchar(max) null, LocalidadeEE nvarchar(max) null, TelefoneEE nvarchar(max) null, EMRStatus int null, EMRDescricao nvarchar(max) null)")
		End Sub

		''' <summary>
		''' Returns a new Query over this table on each call. Reading Schema builds the schema first
		''' if it is still missing.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Identity key, filled in by the database on insert. All properties address their column
		''' through the names in Columns.
		''' </summary>
		<XmlAttribute("Pk_RenovacaoMatriculaVocPro")> _
		Public Property Pk_RenovacaoMatriculaVocPro() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RenovacaoMatriculaVocPro)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RenovacaoMatriculaVocPro, value)
			End Set
		End Property

		''' <summary>
		''' The Integer and Boolean properties of this class read GetColumnValue(Of Integer) or
		''' GetColumnValue(Of Boolean) directly, and they have no HasValue companion. Their setters
		''' always store a number or flag, so a null cannot be written through them even though
		''' every non-key column allows null.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Fk_Aluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.AnoLetivo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		<XmlAttribute("Curso")> _
		Public Property Curso() As String
			Get
				Return GetColumnValue(Of String)(Columns.Curso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Curso, value)
			End Set
		End Property

		<XmlAttribute("Fk_TurmaDestino")> _
		Public Property Fk_TurmaDestino() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Fk_TurmaDestino)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TurmaDestino, value)
			End Set
		End Property

		''' <summary>
		''' A nullable bit column exposed as a plain Boolean. The setter stores only True or False.
		''' </summary>
		<XmlAttribute("Profissional")> _
		Public Property Profissional() As Boolean
			Get
				Return GetColumnValue(Of Boolean)(Columns.Profissional)
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Profissional, value)
			End Set
		End Property

		''' <summary>
		''' Stored as int. This class gives no meaning to its values.
		''' </summary>
		<XmlAttribute("TipoEE")> _
		Public Property TipoEE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.TipoEE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoEE, value)
			End Set
		End Property

		<XmlAttribute("NomeEE")> _
		Public Property NomeEE() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEE, value)
			End Set
		End Property

		<XmlAttribute("MoradaEE")> _
		Public Property MoradaEE() As String
			Get
				Return GetColumnValue(Of String)(Columns.MoradaEE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MoradaEE, value)
			End Set
		End Property

		<XmlAttribute("CodPostalEE")> _
		Public Property CodPostalEE() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodPostalEE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodPostalEE, value)
			End Set
		End Property

		<XmlAttribute("LocalidadeEE")> _
		Public Property LocalidadeEE() As String
			Get
				Return GetColumnValue(Of String)(Columns.LocalidadeEE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LocalidadeEE, value)
			End Set
		End Property

		<XmlAttribute("TelefoneEE")> _
		Public Property TelefoneEE() As String
			Get
				Return GetColumnValue(Of String)(Columns.TelefoneEE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TelefoneEE, value)
			End Set
		End Property

		<XmlAttribute("EMRStatus")> _
		Public Property EMRStatus() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.EMRStatus)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EMRStatus, value)
			End Set
		End Property

		<XmlAttribute("EMRDescricao")> _
		Public Property EMRDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.EMRDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EMRDescricao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column properties index Schema.Columns by position, so each index depends on
		''' the order of the Add calls in GetTableSchema. Example: Fk_TurmaDestinoColumn returns
		''' Columns(4), the fifth column added after PK, FK_Aluno, AnoLetivo and Curso. Inserting a
		''' column earlier in GetTableSchema would shift this index and every later one.
		''' </summary>
		Public Shared ReadOnly Property Pk_RenovacaoMatriculaVocProColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaDestinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TipoEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CodPostalEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property LocalidadeEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property TelefoneEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property EMRStatusColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13 is the last of the fourteen columns added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property EMRDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that the properties pass to GetColumnValue and
		''' SetColumnValue, and that callers can pass to LoadByParam. The casing follows the
		''' database. For example, the member Fk_Aluno holds "FK_Aluno".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and x fills that
			''' rule. Nothing in this class reads it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RenovacaoMatriculaVocPro As String = "PK_RenovacaoMatriculaVocPro"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Curso As String = "Curso"
			Public Shared Fk_TurmaDestino As String = "FK_TurmaDestino"
			Public Shared Profissional As String = "Profissional"
			Public Shared TipoEE As String = "TipoEE"
			Public Shared NomeEE As String = "NomeEE"
			Public Shared MoradaEE As String = "MoradaEE"
			Public Shared CodPostalEE As String = "CodPostalEE"
			Public Shared LocalidadeEE As String = "LocalidadeEE"
			Public Shared TelefoneEE As String = "TelefoneEE"
			Public Shared EMRStatus As String = "EMRStatus"
			Public Shared EMRDescricao As String = "EMRDescricao"
		End Structure
#End Region
	End Class
End Namespace
