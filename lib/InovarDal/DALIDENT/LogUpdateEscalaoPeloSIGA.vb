Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LogUpdateEscalaoPeloSIGA table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LogUpdateEscalaoPeloSIGA
		Inherits ActiveRecord(Of LogUpdateEscalaoPeloSIGA)

#Region ".ctors and Default Settings"
		''' <summary>
		''' A new row builds the schema first, because SetDefaults and MarkNew both work on the
		''' columns it defines. It is then flagged as new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only this constructor skips InitSetDefaults. With False the row starts without defaults;
		''' with True ForceDefaults supplies them before the row is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Kept as one private step so the default, key and column constructors apply defaults
		''' identically before their own final call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults come first and LoadByKey runs last, so values read from the stored row override
		''' the defaults for any column it fills.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a stored column name, so use a Columns string such as
		''' Columns.Fk_Aluno ("FK_Aluno") and not a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' This must run before any column access; the constructors call it first and Schema calls
		''' it when BaseSchema is still Nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The schema is built lazily on first use. CreateQuery and the twelve typed column
		''' accessors read it through here, so they never see Nothing.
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
		''' The body runs only while IsSchemaInitialized is False. It adds twelve columns, and their
		''' order sets the indexes used by the typed accessors: the key is 0, AnoLetivo 1, the five
		''' FK_ columns 5 to 9, and ModifiedOn 11. Moving or inserting an Add shifts every later
		''' index and breaks those accessors without any error at build time.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the SubSonicProviderIdentificacao provider in schema dbo,
				' and the same provider name must be used when registering it at the end.
				Dim schema As New TableSchema.Table("D_LogUpdateEscalaoPeloSIGA", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' This is the only non-nullable column and the only auto-increment one, so it is
				' the only Int32 property read without a null fallback.
				Dim colvarPk_LogUpdateEscalaoPeloSIGA As New TableSchema.TableColumn(schema)
				colvarPk_LogUpdateEscalaoPeloSIGA.ColumnName = "PK_LogUpdateEscalaoPeloSIGA"
				colvarPk_LogUpdateEscalaoPeloSIGA.DataType = DbType.Int32
				colvarPk_LogUpdateEscalaoPeloSIGA.MaxLength = 0
				colvarPk_LogUpdateEscalaoPeloSIGA.AutoIncrement = True
				colvarPk_LogUpdateEscalaoPeloSIGA.IsNullable = False
				colvarPk_LogUpdateEscalaoPeloSIGA.IsPrimaryKey = True
				colvarPk_LogUpdateEscalaoPeloSIGA.IsForeignKey = False
				colvarPk_LogUpdateEscalaoPeloSIGA.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogUpdateEscalaoPeloSIGA)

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

				Dim colvarEscalaoInicial As New TableSchema.TableColumn(schema)
				colvarEscalaoInicial.ColumnName = "EscalaoInicial"
				colvarEscalaoInicial.DataType = DbType.String
				colvarEscalaoInicial.MaxLength = 0
				colvarEscalaoInicial.AutoIncrement = False
				colvarEscalaoInicial.IsNullable = True
				colvarEscalaoInicial.IsPrimaryKey = False
				colvarEscalaoInicial.IsForeignKey = False
				colvarEscalaoInicial.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoInicial)

				Dim colvarEscalaoNEESIGA As New TableSchema.TableColumn(schema)
				colvarEscalaoNEESIGA.ColumnName = "EscalaoNEESIGA"
				colvarEscalaoNEESIGA.DataType = DbType.String
				colvarEscalaoNEESIGA.MaxLength = 0
				colvarEscalaoNEESIGA.AutoIncrement = False
				colvarEscalaoNEESIGA.IsNullable = True
				colvarEscalaoNEESIGA.IsPrimaryKey = False
				colvarEscalaoNEESIGA.IsForeignKey = False
				colvarEscalaoNEESIGA.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoNEESIGA)

				Dim colvarEscalaoSIGA As New TableSchema.TableColumn(schema)
				colvarEscalaoSIGA.ColumnName = "EscalaoSIGA"
				colvarEscalaoSIGA.DataType = DbType.String
				colvarEscalaoSIGA.MaxLength = 0
				colvarEscalaoSIGA.AutoIncrement = False
				colvarEscalaoSIGA.IsNullable = True
				colvarEscalaoSIGA.IsPrimaryKey = False
				colvarEscalaoSIGA.IsForeignKey = False
				colvarEscalaoSIGA.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoSIGA)

				' Five columns are flagged as foreign keys, each naming its referenced table
				' through ForeignKeyTableName. They are still nullable, so a log row may leave any
				' of them empty.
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

				Dim colvarFk_CandidaturaSase As New TableSchema.TableColumn(schema)
				colvarFk_CandidaturaSase.ColumnName = "FK_CandidaturaSase"
				colvarFk_CandidaturaSase.DataType = DbType.Int32
				colvarFk_CandidaturaSase.MaxLength = 0
				colvarFk_CandidaturaSase.AutoIncrement = False
				colvarFk_CandidaturaSase.IsNullable = True
				colvarFk_CandidaturaSase.IsPrimaryKey = False
				colvarFk_CandidaturaSase.IsForeignKey = True
				colvarFk_CandidaturaSase.IsReadOnly = False
				colvarFk_CandidaturaSase.ForeignKeyTableName = "D_CandidaturaSase"
				schema.Columns.Add(colvarFk_CandidaturaSase)

				Dim colvarFk_EscalaoSaseInicial As New TableSchema.TableColumn(schema)
				colvarFk_EscalaoSaseInicial.ColumnName = "FK_EscalaoSaseInicial"
				colvarFk_EscalaoSaseInicial.DataType = DbType.Int32
				colvarFk_EscalaoSaseInicial.MaxLength = 0
				colvarFk_EscalaoSaseInicial.AutoIncrement = False
				colvarFk_EscalaoSaseInicial.IsNullable = True
				colvarFk_EscalaoSaseInicial.IsPrimaryKey = False
				colvarFk_EscalaoSaseInicial.IsForeignKey = True
				colvarFk_EscalaoSaseInicial.IsReadOnly = False
				colvarFk_EscalaoSaseInicial.ForeignKeyTableName = "D_EscalaoSaseInicial"
				schema.Columns.Add(colvarFk_EscalaoSaseInicial)

				Dim colvarFk_MatriculaProfissional As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaProfissional.ColumnName = "FK_MatriculaProfissional"
				colvarFk_MatriculaProfissional.DataType = DbType.Int32
				colvarFk_MatriculaProfissional.MaxLength = 0
				colvarFk_MatriculaProfissional.AutoIncrement = False
				colvarFk_MatriculaProfissional.IsNullable = True
				colvarFk_MatriculaProfissional.IsPrimaryKey = False
				colvarFk_MatriculaProfissional.IsForeignKey = True
				colvarFk_MatriculaProfissional.IsReadOnly = False
				colvarFk_MatriculaProfissional.ForeignKeyTableName = "D_MatriculaProfissional"
				schema.Columns.Add(colvarFk_MatriculaProfissional)

				Dim colvarFk_MatriculaRegular As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaRegular.ColumnName = "FK_MatriculaRegular"
				colvarFk_MatriculaRegular.DataType = DbType.Int32
				colvarFk_MatriculaRegular.MaxLength = 0
				colvarFk_MatriculaRegular.AutoIncrement = False
				colvarFk_MatriculaRegular.IsNullable = True
				colvarFk_MatriculaRegular.IsPrimaryKey = False
				colvarFk_MatriculaRegular.IsForeignKey = True
				colvarFk_MatriculaRegular.IsReadOnly = False
				colvarFk_MatriculaRegular.ForeignKeyTableName = "D_MatriculaRegular"
				schema.Columns.Add(colvarFk_MatriculaRegular)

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

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' The table is stored as BaseSchema and registered with the provider under its
				' table name, so both this type and provider lookups by name share one definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_LogUpdateEscalaoPeloSIGA", schema)
			End If
		End Sub

		''' <summary>
		''' The query is built over Schema, which ensures the table definition exists even if no
		''' instance has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read straight as Integer, matching its non-nullable declaration in
		''' GetTableSchema.
		''' </summary>
		<XmlAttribute("Pk_LogUpdateEscalaoPeloSIGA")> _
		Public Property Pk_LogUpdateEscalaoPeloSIGA() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogUpdateEscalaoPeloSIGA)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogUpdateEscalaoPeloSIGA, value)
			End Set
		End Property

		''' <summary>
		''' A NULL AnoLetivo reads as 0, the same value as a stored 0. Use AnoLetivoHasValue to tell
		''' the two cases apart.
		''' </summary>
		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' The setter only writes when it changes NULL-ness. False always writes NULL, and True
		''' writes 0 only if the column is NULL. For example, with AnoLetivo NULL, assigning True
		''' makes it read 0 with HasValue True, and assigning False afterwards restores NULL. A year
		''' already stored stays unchanged when True is assigned again.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The three Escalao string columns pass values through unchanged, and a NULL column reads
		''' as Nothing with no fallback.
		''' </summary>
		<XmlAttribute("EscalaoInicial")> _
		Public Property EscalaoInicial() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoInicial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoInicial, value)
			End Set
		End Property

		<XmlAttribute("EscalaoNEESIGA")> _
		Public Property EscalaoNEESIGA() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoNEESIGA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoNEESIGA, value)
			End Set
		End Property

		<XmlAttribute("EscalaoSIGA")> _
		Public Property EscalaoSIGA() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoSIGA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoSIGA, value)
			End Set
		End Property

		''' <summary>
		''' Like every nullable FK_ property here, an empty reference reads as 0. Code that turns
		''' this value into a lookup in D_Aluno should first check Fk_AlunoHasValue so it does not
		''' look up key 0.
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
		''' XmlIgnore keeps this flag out of XML output, so a missing FK_Aluno serializes as 0.
		''' Assigning True on a NULL column stores 0 as the key value rather than leaving it unset.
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
		''' A NULL FK_CandidaturaSase reads as 0, so test Fk_CandidaturaSaseHasValue before using it
		''' as a D_CandidaturaSase key.
		''' </summary>
		<XmlAttribute("Fk_CandidaturaSase")> _
		Public Property Fk_CandidaturaSase() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CandidaturaSase)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_CandidaturaSase, value)
			End Set
		End Property

		''' <summary>
		''' This follows the same rules as Fk_AlunoHasValue. False stores NULL, and True stores 0
		''' only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CandidaturaSaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CandidaturaSase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CandidaturaSase)
				If Not value Then
					SetColumnValue(Columns.Fk_CandidaturaSase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CandidaturaSase, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A missing FK_EscalaoSaseInicial reads as 0, the same as a stored 0.
		''' </summary>
		<XmlAttribute("Fk_EscalaoSaseInicial")> _
		Public Property Fk_EscalaoSaseInicial() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscalaoSaseInicial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EscalaoSaseInicial, value)
			End Set
		End Property

		''' <summary>
		''' Assigning True never overwrites an existing reference; it only fills a NULL column with
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscalaoSaseInicialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscalaoSaseInicial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EscalaoSaseInicial)
				If Not value Then
					SetColumnValue(Columns.Fk_EscalaoSaseInicial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EscalaoSaseInicial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL FK_MatriculaProfissional reads as 0, and Fk_MatriculaProfissionalHasValue is the
		''' only way to tell the cases apart.
		''' </summary>
		<XmlAttribute("Fk_MatriculaProfissional")> _
		Public Property Fk_MatriculaProfissional() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaProfissional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaProfissional, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL. True stores 0 only when the column is NULL, and otherwise the stored
		''' key is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaProfissional)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaProfissional, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL FK_MatriculaRegular reads as 0, following the same rule as the other foreign key
		''' properties.
		''' </summary>
		<XmlAttribute("Fk_MatriculaRegular")> _
		Public Property Fk_MatriculaRegular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaRegular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaRegular, value)
			End Set
		End Property

		''' <summary>
		''' This flag is ignored by XML serialization. True on a NULL column stores 0, and False
		''' stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaRegularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaRegular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaRegular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaRegular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaRegular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The value is passed through unchanged, and a NULL column reads as Nothing.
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

		''' <summary>
		''' A NULL ModifiedOn reads as 1 January 1900, so this sentinel, not Nothing, is what
		''' callers and XML output see for a missing timestamp.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Assigning False writes NULL. Assigning True writes the 1900 sentinel only when no
		''' timestamp is stored, so an existing timestamp stays unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns the column at a fixed index, and this one depends on the key
		''' being the first column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogUpdateEscalaoPeloSIGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoNEESIGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoSIGAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 holds FK_Aluno only because the four columns before it are added first in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CandidaturaSaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscalaoSaseInicialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaRegularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is the last column added; a new column appended after ModifiedOn would need
		''' index 12.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These names are the keys used by every GetColumnValue and SetColumnValue call above.
		''' Each must equal a ColumnName in GetTableSchema, which is why the Fk_ and Pk_ fields map
		''' to upper-case FK_ and PK_ strings.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member, and x supplies it;
			''' callers use only the shared name fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LogUpdateEscalaoPeloSIGA As String = "PK_LogUpdateEscalaoPeloSIGA"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared EscalaoInicial As String = "EscalaoInicial"
			Public Shared EscalaoNEESIGA As String = "EscalaoNEESIGA"
			Public Shared EscalaoSIGA As String = "EscalaoSIGA"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_CandidaturaSase As String = "FK_CandidaturaSase"
			Public Shared Fk_EscalaoSaseInicial As String = "FK_EscalaoSaseInicial"
			Public Shared Fk_MatriculaProfissional As String = "FK_MatriculaProfissional"
			Public Shared Fk_MatriculaRegular As String = "FK_MatriculaRegular"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
		End Structure
#End Region
	End Class
End Namespace
