Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALFORMACOES
	''' <summary>
	''' This is an ActiveRecord class which wraps the F_AlunosTurma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AlunosTurma
		Inherits ActiveRecord(Of AlunosTurma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record for insert: the schema is set up first, then column defaults are applied,
		''' then the record is flagged as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls SetDefaults; ForceDefaults runs only when the flag is True, and the record
		''' is marked new either way.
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
		''' Loads the F_AlunosTurma row with this key. No MarkNew is called, so the record's state
		''' comes from the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must use the database spelling, so take it from Columns, for example
		''' Columns.Processo.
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
		''' Builds the schema on demand so the shared query and column accessors work without an
		''' instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Builds the schema once, guarded by IsSchemaInitialized. Although this class sits in
			' DALFORMACOES, the table is bound to the same "SubSonicProviderEFA" provider the
			' DALEducacaoFormacaoAdultos classes use.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("F_AlunosTurma", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order fixes the indexes that the typed column properties read:
				' PK_AlunosTurma 0, Certificacao 1, FK_FormacaoModular_FModular 2, Nome 3,
				' PK_AlunosTurmas 4, Presencas 5, Processo 6.
				Dim colvarPk_AlunosTurma As New TableSchema.TableColumn(schema)
				colvarPk_AlunosTurma.ColumnName = "PK_AlunosTurma"
				colvarPk_AlunosTurma.DataType = DbType.Int32
				colvarPk_AlunosTurma.MaxLength = 0
				colvarPk_AlunosTurma.AutoIncrement = True
				colvarPk_AlunosTurma.IsNullable = False
				colvarPk_AlunosTurma.IsPrimaryKey = True
				colvarPk_AlunosTurma.IsForeignKey = False
				colvarPk_AlunosTurma.IsReadOnly = False
				schema.Columns.Add(colvarPk_AlunosTurma)

				Dim colvarCertificacao As New TableSchema.TableColumn(schema)
				colvarCertificacao.ColumnName = "Certificacao"
				colvarCertificacao.DataType = DbType.String
				colvarCertificacao.MaxLength = 0
				colvarCertificacao.AutoIncrement = False
				colvarCertificacao.IsNullable = True
				colvarCertificacao.IsPrimaryKey = False
				colvarCertificacao.IsForeignKey = False
				colvarCertificacao.IsReadOnly = False
				schema.Columns.Add(colvarCertificacao)

				' This is the only foreign key in the table. It references
				' F_FormacaoModular_FModular, which F_Ausencia's column of the same name also
				' references.
				Dim colvarFk_FormacaoModular_FModular As New TableSchema.TableColumn(schema)
				colvarFk_FormacaoModular_FModular.ColumnName = "FK_FormacaoModular_FModular"
				colvarFk_FormacaoModular_FModular.DataType = DbType.Int32
				colvarFk_FormacaoModular_FModular.MaxLength = 0
				colvarFk_FormacaoModular_FModular.AutoIncrement = False
				colvarFk_FormacaoModular_FModular.IsNullable = True
				colvarFk_FormacaoModular_FModular.IsPrimaryKey = False
				colvarFk_FormacaoModular_FModular.IsForeignKey = True
				colvarFk_FormacaoModular_FModular.IsReadOnly = False
				colvarFk_FormacaoModular_FModular.ForeignKeyTableName = "F_FormacaoModular_FModular"
				schema.Columns.Add(colvarFk_FormacaoModular_FModular)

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

				' PK_AlunosTurmas is a separate nullable integer column with IsPrimaryKey False.
				' The real key is PK_AlunosTurma at index 0, and the two names differ only by the
				' trailing s, so Columns.Pk_AlunosTurma and Columns.Pk_AlunosTurmas are easy to
				' swap.
				Dim colvarPk_AlunosTurmas As New TableSchema.TableColumn(schema)
				colvarPk_AlunosTurmas.ColumnName = "PK_AlunosTurmas"
				colvarPk_AlunosTurmas.DataType = DbType.Int32
				colvarPk_AlunosTurmas.MaxLength = 0
				colvarPk_AlunosTurmas.AutoIncrement = False
				colvarPk_AlunosTurmas.IsNullable = True
				colvarPk_AlunosTurmas.IsPrimaryKey = False
				colvarPk_AlunosTurmas.IsForeignKey = False
				colvarPk_AlunosTurmas.IsReadOnly = False
				schema.Columns.Add(colvarPk_AlunosTurmas)

				' Presencas is a plain string column, and this class does no parsing or checking
				' of its content.
				Dim colvarPresencas As New TableSchema.TableColumn(schema)
				colvarPresencas.ColumnName = "Presencas"
				colvarPresencas.DataType = DbType.String
				colvarPresencas.MaxLength = 0
				colvarPresencas.AutoIncrement = False
				colvarPresencas.IsNullable = True
				colvarPresencas.IsPrimaryKey = False
				colvarPresencas.IsForeignKey = False
				colvarPresencas.IsReadOnly = False
				schema.Columns.Add(colvarPresencas)

				Dim colvarProcesso As New TableSchema.TableColumn(schema)
				colvarProcesso.ColumnName = "Processo"
				colvarProcesso.DataType = DbType.String
				colvarProcesso.MaxLength = 0
				colvarProcesso.AutoIncrement = False
				colvarProcesso.IsNullable = True
				colvarProcesso.IsPrimaryKey = False
				colvarProcesso.IsForeignKey = False
				colvarProcesso.IsReadOnly = False
				schema.Columns.Add(colvarProcesso)

				' The schema is stored and registered only after all seven columns are in place.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("F_AlunosTurma", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over F_AlunosTurma, going through Schema so the schema exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AlunosTurma")> _
		Public Property Pk_AlunosTurma() As Integer
			Get
				' The key column is non-nullable and auto-increment, so it is read as a plain
				' Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_AlunosTurma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AlunosTurma, value)
			End Set
		End Property

		<XmlAttribute("Certificacao")> _
		Public Property Certificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Certificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Certificacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_FormacaoModular_FModular")> _
		Public Property Fk_FormacaoModular_FModular() As Integer
			Get
				' A null link reads as 0; Fk_FormacaoModular_FModularHasValue tells a null link
				' from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FormacaoModular_FModular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FormacaoModular_FModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the link; True writes 0 only when the column is null and otherwise
				' keeps the current value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FormacaoModular_FModular)
				If Not value Then
					SetColumnValue(Columns.Fk_FormacaoModular_FModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FormacaoModular_FModular, 0)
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

		<XmlAttribute("Pk_AlunosTurmas")> _
		Public Property Pk_AlunosTurmas() As Integer
			Get
				' Pk_AlunosTurmas gets the same nullable treatment as a foreign key: null reads as
				' 0, and its HasValue pair controls the null. Assigning it never touches the real
				' key Pk_AlunosTurma.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_AlunosTurmas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AlunosTurmas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_AlunosTurmasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_AlunosTurmas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Assigning True on a null column stores 0; assigning True when a value exists
				' keeps it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_AlunosTurmas)
				If Not value Then
					SetColumnValue(Columns.Pk_AlunosTurmas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_AlunosTurmas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Presencas")> _
		Public Property Presencas() As String
			Get
				' Presencas and Processo pass their strings through unchanged, with no HasValue
				' property.
				Return GetColumnValue(Of String)(Columns.Presencas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Presencas, value)
			End Set
		End Property

		<XmlAttribute("Processo")> _
		Public Property Processo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Processo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Processo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index here must track the Add order in GetTableSchema. Accessing one builds the
		''' schema if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_AlunosTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CertificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FormacaoModular_FModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is PK_AlunosTurmas, not the primary key; the key column comes from
		''' Pk_AlunosTurmaColumn at index 0.
		''' </summary>
		Public Shared ReadOnly Property Pk_AlunosTurmasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PresencasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ProcessoColumn() As TableSchema.TableColumn
			Get
				' Index 6 is Processo, the last of the seven columns.
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because a Structure needs an instance member. The shared strings carry the
		''' database column names, including the near-duplicate pair PK_AlunosTurma and
		''' PK_AlunosTurmas.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AlunosTurma As String = "PK_AlunosTurma"
			Public Shared Certificacao As String = "Certificacao"
			Public Shared Fk_FormacaoModular_FModular As String = "FK_FormacaoModular_FModular"
			Public Shared Nome As String = "Nome"
			Public Shared Pk_AlunosTurmas As String = "PK_AlunosTurmas"
			Public Shared Presencas As String = "Presencas"
			Public Shared Processo As String = "Processo"
		End Structure
#End Region
	End Class
End Namespace
