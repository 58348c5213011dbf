Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorTestes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorTeste
		Inherits ActiveRecord(Of ProfessorTeste)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: the table schema is built first, then SetDefaults runs
		''' through InitSetDefaults, and MarkNew flags the object as new so that the base class
		''' treats a later save as a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults.
		''' ForceDefaults runs only when the argument is True; with False, the column values are
		''' left as the base class sets them before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the constructors that start from defaults. The New(Boolean) overload is the
		''' only constructor that bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row through LoadByKey instead of calling MarkNew, so the record's
		''' state comes from the load. SetSQLProps runs first so the schema is in place before the
		''' key lookup.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be the database column name as held in the Columns structure, for
		''' example "FK_Turma", and not the property name. LoadByParam fills this instance from the
		''' lookup on that column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before anything else, and the Schema property calls it when
		''' BaseSchema is still Nothing. Repeat calls are harmless because GetTableSchema checks
		''' IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by the typed column properties and by CreateQuery. Static callers
		''' therefore get a built schema even when no instance has been constructed yet.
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
		''' Builds the column list once, guarded by IsSchemaInitialized. The order of the Add calls
		''' fixes each column's position, and the typed column properties below read columns by
		''' those positions (0 for PK_ProfessorTeste through 16 for FK_Ano). Inserting a column
		''' anywhere but at the end shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name "SubSonicProviderEnsinoBasico" and the table name must match
				' the registration at the end of this method, so that the same schema is found
				' through that provider.
				Dim schema As New TableSchema.Table("P_ProfessorTestes", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only key column: auto-incremented, not nullable and marked as the primary
				' key. It is the only column whose property reads a plain Integer rather than a
				' Nullable.
				Dim colvarPk_ProfessorTeste As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorTeste.ColumnName = "PK_ProfessorTeste"
				colvarPk_ProfessorTeste.DataType = DbType.Int32
				colvarPk_ProfessorTeste.MaxLength = 0
				colvarPk_ProfessorTeste.AutoIncrement = True
				colvarPk_ProfessorTeste.IsNullable = False
				colvarPk_ProfessorTeste.IsPrimaryKey = True
				colvarPk_ProfessorTeste.IsForeignKey = False
				colvarPk_ProfessorTeste.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorTeste)

				' This column and every column after it is nullable and not a key. The FK_ columns
				' also have IsForeignKey set to False, so this schema records no relations to
				' other tables.
				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

				Dim colvarCodigoInstrumento As New TableSchema.TableColumn(schema)
				colvarCodigoInstrumento.ColumnName = "CodigoInstrumento"
				colvarCodigoInstrumento.DataType = DbType.Int32
				colvarCodigoInstrumento.MaxLength = 0
				colvarCodigoInstrumento.AutoIncrement = False
				colvarCodigoInstrumento.IsNullable = True
				colvarCodigoInstrumento.IsPrimaryKey = False
				colvarCodigoInstrumento.IsForeignKey = False
				colvarCodigoInstrumento.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInstrumento)

				' The only DateTime column. Its property maps a null value to the fixed date
				' 1900-01-01.
				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarDescricaoInstrumento As New TableSchema.TableColumn(schema)
				colvarDescricaoInstrumento.ColumnName = "DescricaoInstrumento"
				colvarDescricaoInstrumento.DataType = DbType.String
				colvarDescricaoInstrumento.MaxLength = 0
				colvarDescricaoInstrumento.AutoIncrement = False
				colvarDescricaoInstrumento.IsNullable = True
				colvarDescricaoInstrumento.IsPrimaryKey = False
				colvarDescricaoInstrumento.IsForeignKey = False
				colvarDescricaoInstrumento.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoInstrumento)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_Dominio As New TableSchema.TableColumn(schema)
				colvarFk_Dominio.ColumnName = "FK_Dominio"
				colvarFk_Dominio.DataType = DbType.Int32
				colvarFk_Dominio.MaxLength = 0
				colvarFk_Dominio.AutoIncrement = False
				colvarFk_Dominio.IsNullable = True
				colvarFk_Dominio.IsPrimaryKey = False
				colvarFk_Dominio.IsForeignKey = False
				colvarFk_Dominio.IsReadOnly = False
				schema.Columns.Add(colvarFk_Dominio)

				Dim colvarFk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplinar.ColumnName = "FK_GrupoOpcaoDisciplinar"
				colvarFk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplinar.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplinar.IsNullable = True
				colvarFk_GrupoOpcaoDisciplinar.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsForeignKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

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

				Dim colvarFk_TipoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_TipoDisciplina.ColumnName = "FK_TipoDisciplina"
				colvarFk_TipoDisciplina.DataType = DbType.Int32
				colvarFk_TipoDisciplina.MaxLength = 0
				colvarFk_TipoDisciplina.AutoIncrement = False
				colvarFk_TipoDisciplina.IsNullable = True
				colvarFk_TipoDisciplina.IsPrimaryKey = False
				colvarFk_TipoDisciplina.IsForeignKey = False
				colvarFk_TipoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_TipoDisciplina)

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

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				Dim colvarPublicarObservacao As New TableSchema.TableColumn(schema)
				colvarPublicarObservacao.ColumnName = "PublicarObservacao"
				colvarPublicarObservacao.DataType = DbType.Boolean
				colvarPublicarObservacao.MaxLength = 0
				colvarPublicarObservacao.AutoIncrement = False
				colvarPublicarObservacao.IsNullable = True
				colvarPublicarObservacao.IsPrimaryKey = False
				colvarPublicarObservacao.IsForeignKey = False
				colvarPublicarObservacao.IsReadOnly = False
				schema.Columns.Add(colvarPublicarObservacao)

				' The only Decimal column. A null value reads back as 0 through the Peso property.
				Dim colvarPeso As New TableSchema.TableColumn(schema)
				colvarPeso.ColumnName = "Peso"
				colvarPeso.DataType = DbType.Decimal
				colvarPeso.MaxLength = 0
				colvarPeso.AutoIncrement = False
				colvarPeso.IsNullable = True
				colvarPeso.IsPrimaryKey = False
				colvarPeso.IsForeignKey = False
				colvarPeso.IsReadOnly = False
				schema.Columns.Add(colvarPeso)

				' Added last, so it takes position 16, which FK_AnoColumn depends on.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				' Once BaseSchema is assigned here, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				' Registers the schema with the named provider under the same table name used when
				' the schema was created.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorTestes", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property, so the schema is built on demand before the Query is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key column is read as a plain Integer with no null fallback, because the schema
		''' marks it as not nullable.
		''' </summary>
		<XmlAttribute("Pk_ProfessorTeste")> _
		Public Property Pk_ProfessorTeste() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorTeste)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorTeste, value)
			End Set
		End Property

		''' <summary>
		''' A database null reads as 0, so a returned 0 cannot tell an unset column from a stored 0;
		''' use AplicacaoOrigemHasValue for that. The setter always stores a non-null value, so
		''' assigning 0 makes HasValue True.
		''' </summary>
		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Reading it tells whether the column holds a non-null value.
		''' Setting False stores a database null; setting True only fills a null column with 0 and
		''' leaves an existing value alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					' Passing Nothing stores a database null, after which AplicacaoOrigem reads 0
					' and AplicacaoOrigemHasValue reads False.
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					' This runs only when the column is null. If the column already holds 7,
					' setting True keeps 7; if it is null, it becomes 0 and the getter returns the
					' same 0 as before, but HasValue now reads True.
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable pattern as AplicacaoOrigem: a null reads as 0, and
		''' CodigoInstrumentoHasValue distinguishes the two cases.
		''' </summary>
		<XmlAttribute("CodigoInstrumento")> _
		Public Property CodigoInstrumento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInstrumento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoInstrumento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodigoInstrumentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInstrumento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInstrumento)
				If Not value Then
					SetColumnValue(Columns.CodigoInstrumento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoInstrumento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column reads as 1900-01-01, so that date cannot be told apart from an unset value
		''' without checking DataHasValue.
		''' </summary>
		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' Works like the other HasValue properties, but the value it fills in is 1900-01-01 rather
		''' than 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					' Example: with Data null, setting DataHasValue = True stores 1900-01-01. Data
					' then reads the same date it showed before, but DataHasValue reads True and a
					' non-null value is now held.
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue companion and no fallback, so this returns whatever the
		''' record holds, including Nothing for a database null.
		''' </summary>
		<XmlAttribute("DescricaoInstrumento")> _
		Public Property DescricaoInstrumento() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoInstrumento)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoInstrumento, value)
			End Set
		End Property

		''' <summary>
		''' Like the other FK_ properties, this reads a null as 0 and pairs with a HasValue property
		''' that can clear or restore the column.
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
		''' Setting False clears FK_Disciplina to a database null; setting True only fills a null
		''' with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Dominio")> _
		Public Property Fk_Dominio() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Dominio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DominioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Dominio)
				If Not value Then
					SetColumnValue(Columns.Fk_Dominio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Dominio, 0)
				End If
			End Set
		End Property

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

		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, 0)
				End If
			End Set
		End Property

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
		''' A null FK_Professor reads as 0. Check Fk_ProfessorHasValue before treating 0 as a real
		''' reference.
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

		''' <summary>
		''' Setting False stores a database null in FK_Professor; setting True when the column is
		''' already set changes nothing.
		''' </summary>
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

		<XmlAttribute("Fk_TipoAvaliacao")> _
		Public Property Fk_TipoAvaliacao() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoDisciplina")> _
		Public Property Fk_TipoDisciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoDisciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDisciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable pattern: a null FK_Turma reads as 0.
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

		''' <summary>
		''' Setting False stores a database null in FK_Turma; setting True only fills a null with 0.
		''' </summary>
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
		''' Returned as stored, with no fallback and no HasValue companion, the same as
		''' DescricaoInstrumento.
		''' </summary>
		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		''' <summary>
		''' A database null reads as False, so False alone does not show whether a value was ever
		''' stored; PublicarObservacaoHasValue does.
		''' </summary>
		<XmlAttribute("PublicarObservacao")> _
		Public Property PublicarObservacao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarObservacao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PublicarObservacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PublicarObservacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarObservacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PublicarObservacao)
				If Not value Then
					SetColumnValue(Columns.PublicarObservacao, Nothing)
				ElseIf columnValue Is Nothing Then
					' Setting HasValue to True on a null column stores False, so the getter's
					' result is unchanged but the column is no longer null.
					SetColumnValue(Columns.PublicarObservacao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as 0. Because the setter always stores a value, writing 0 leaves
		''' PesoHasValue True.
		''' </summary>
		<XmlAttribute("Peso")> _
		Public Property Peso() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Peso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Peso, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores a database null in Peso; setting True on a null stores 0 and keeps
		''' any existing value.
		''' </summary>
		<XmlIgnore()> _
		Public Property PesoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Peso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Peso)
				If Not value Then
					SetColumnValue(Columns.Peso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Peso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Ano reads as 0, like the other FK_ properties.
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
		''' Setting False clears FK_Ano to a database null; setting True only fills a null with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property reads Schema.Columns by position, so each index must match
		''' the order of the Add calls in GetTableSchema. Going through Schema builds the schema
		''' first when needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorTesteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				' Position 1 is AplicacaoOrigem, the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInstrumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				' Position 3 is the Data column, the fourth column added.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoInstrumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DominioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				' Position 9 is FK_Professor.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property PublicarObservacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property PesoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				' Position 16 is the last of the 17 columns added in GetTableSchema.
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The database column names used by the property accessors, by LoadByParam and by queries.
		''' Each string must match a ColumnName set in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The string keeps the database spelling "PK_", which differs in case from the
			''' property name Pk_ProfessorTeste; the FK_ entries below follow the same rule.
			''' </summary>
			Public Shared Pk_ProfessorTeste As String = "PK_ProfessorTeste"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared CodigoInstrumento As String = "CodigoInstrumento"
			Public Shared Data As String = "Data"
			Public Shared DescricaoInstrumento As String = "DescricaoInstrumento"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Dominio As String = "FK_Dominio"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_TipoAvaliacao As String = "FK_TipoAvaliacao"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared PublicarObservacao As String = "PublicarObservacao"
			Public Shared Peso As String = "Peso"
			Public Shared Fk_Ano As String = "FK_Ano"
		End Structure
#End Region
	End Class
End Namespace
