Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ManualEscolar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ManualEscolar
		Inherits ActiveRecord(Of ManualEscolar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of dbo.D_ManualEscolar, through the SubSonicProviderIdentificacao provider,
		''' onto a SubSonic ActiveRecord holding a key, descriptive strings (Autores, Codigo,
		''' Disciplina, Editora, Isbn, Titulo), an optional FK_AnoEscolarRefer reference to
		''' D_AnoEscolarRefer, a nullable Double PrecoReferencia and a nullable Boolean
		''' EstaDisponivel. Every constructor runs SetSQLProps first so the shared column metadata
		''' exists before defaults, MarkNew or a load touch column values. Each nullable non-string
		''' column is exposed as a value property that turns NULL into 0 or False plus a HasValue
		''' property that reports and controls the NULL state. Properties go by the names in Columns
		''' and the static accessors by position, both tied to GetTableSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults; applies ForceDefaults only when useDatabaseDefaults is True, then
		''' marks the record new either way.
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
		''' Loads by the PK_ManualEscolar key after building the schema and applying defaults;
		''' unlike the parameterless constructors it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column given by its database name, for example Columns.Isbn or
		''' Columns.Codigo, together with the value to match.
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
		''' Runs SetSQLProps when BaseSchema is Nothing, so shared code can reach the metadata
		''' before any ManualEscolar is constructed.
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
			' Once IsSchemaInitialized is set, later constructor and Schema calls skip this whole
			' block and reuse the stored BaseSchema.
			If Not IsSchemaInitialized Then
				' Same provider name as the AddSchema registration at the end; the two must change
				' together.
				Dim schema As New TableSchema.Table("D_ManualEscolar", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Ten columns are added in a fixed order; the accessors under Typed Columns map
				' index 0 to this key through index 9 to EstaDisponivel, so the Add order here is
				' part of their contract.
				Dim colvarPk_ManualEscolar As New TableSchema.TableColumn(schema)
				colvarPk_ManualEscolar.ColumnName = "PK_ManualEscolar"
				colvarPk_ManualEscolar.DataType = DbType.Int32
				colvarPk_ManualEscolar.MaxLength = 0
				colvarPk_ManualEscolar.AutoIncrement = True
				colvarPk_ManualEscolar.IsNullable = False
				colvarPk_ManualEscolar.IsPrimaryKey = True
				colvarPk_ManualEscolar.IsForeignKey = False
				colvarPk_ManualEscolar.IsReadOnly = False
				schema.Columns.Add(colvarPk_ManualEscolar)

				Dim colvarAutores As New TableSchema.TableColumn(schema)
				colvarAutores.ColumnName = "Autores"
				colvarAutores.DataType = DbType.String
				colvarAutores.MaxLength = 0
				colvarAutores.AutoIncrement = False
				colvarAutores.IsNullable = True
				colvarAutores.IsPrimaryKey = False
				colvarAutores.IsForeignKey = False
				colvarAutores.IsReadOnly = False
				schema.Columns.Add(colvarAutores)

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarDisciplina As New TableSchema.TableColumn(schema)
				colvarDisciplina.ColumnName = "Disciplina"
				colvarDisciplina.DataType = DbType.String
				colvarDisciplina.MaxLength = 0
				colvarDisciplina.AutoIncrement = False
				colvarDisciplina.IsNullable = True
				colvarDisciplina.IsPrimaryKey = False
				colvarDisciplina.IsForeignKey = False
				colvarDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarDisciplina)

				Dim colvarEditora As New TableSchema.TableColumn(schema)
				colvarEditora.ColumnName = "Editora"
				colvarEditora.DataType = DbType.String
				colvarEditora.MaxLength = 0
				colvarEditora.AutoIncrement = False
				colvarEditora.IsNullable = True
				colvarEditora.IsPrimaryKey = False
				colvarEditora.IsForeignKey = False
				colvarEditora.IsReadOnly = False
				schema.Columns.Add(colvarEditora)

				' The only foreign key in this table: nullable, pointing at D_AnoEscolarRefer by
				' table name only, with no referenced column recorded in this metadata.
				Dim colvarFk_AnoEscolarRefer As New TableSchema.TableColumn(schema)
				colvarFk_AnoEscolarRefer.ColumnName = "FK_AnoEscolarRefer"
				colvarFk_AnoEscolarRefer.DataType = DbType.Int32
				colvarFk_AnoEscolarRefer.MaxLength = 0
				colvarFk_AnoEscolarRefer.AutoIncrement = False
				colvarFk_AnoEscolarRefer.IsNullable = True
				colvarFk_AnoEscolarRefer.IsPrimaryKey = False
				colvarFk_AnoEscolarRefer.IsForeignKey = True
				colvarFk_AnoEscolarRefer.IsReadOnly = False
				colvarFk_AnoEscolarRefer.ForeignKeyTableName = "D_AnoEscolarRefer"
				schema.Columns.Add(colvarFk_AnoEscolarRefer)

				Dim colvarIsbn As New TableSchema.TableColumn(schema)
				colvarIsbn.ColumnName = "Isbn"
				colvarIsbn.DataType = DbType.String
				colvarIsbn.MaxLength = 0
				colvarIsbn.AutoIncrement = False
				colvarIsbn.IsNullable = True
				colvarIsbn.IsPrimaryKey = False
				colvarIsbn.IsForeignKey = False
				colvarIsbn.IsReadOnly = False
				schema.Columns.Add(colvarIsbn)

				' Declared DbType.Double, which is why PrecoReferencia and its HasValue companion
				' use Nullable(Of Double).
				Dim colvarPrecoReferencia As New TableSchema.TableColumn(schema)
				colvarPrecoReferencia.ColumnName = "PrecoReferencia"
				colvarPrecoReferencia.DataType = DbType.Double
				colvarPrecoReferencia.MaxLength = 0
				colvarPrecoReferencia.AutoIncrement = False
				colvarPrecoReferencia.IsNullable = True
				colvarPrecoReferencia.IsPrimaryKey = False
				colvarPrecoReferencia.IsForeignKey = False
				colvarPrecoReferencia.IsReadOnly = False
				schema.Columns.Add(colvarPrecoReferencia)

				Dim colvarTitulo As New TableSchema.TableColumn(schema)
				colvarTitulo.ColumnName = "Titulo"
				colvarTitulo.DataType = DbType.String
				colvarTitulo.MaxLength = 0
				colvarTitulo.AutoIncrement = False
				colvarTitulo.IsNullable = True
				colvarTitulo.IsPrimaryKey = False
				colvarTitulo.IsForeignKey = False
				colvarTitulo.IsReadOnly = False
				schema.Columns.Add(colvarTitulo)

				' Nullable Boolean, so the property layer has three states to carry: True, False
				' and NULL, the last shown as False by EstaDisponivel.
				Dim colvarEstaDisponivel As New TableSchema.TableColumn(schema)
				colvarEstaDisponivel.ColumnName = "EstaDisponivel"
				colvarEstaDisponivel.DataType = DbType.Boolean
				colvarEstaDisponivel.MaxLength = 0
				colvarEstaDisponivel.AutoIncrement = False
				colvarEstaDisponivel.IsNullable = True
				colvarEstaDisponivel.IsPrimaryKey = False
				colvarEstaDisponivel.IsForeignKey = False
				colvarEstaDisponivel.IsReadOnly = False
				schema.Columns.Add(colvarEstaDisponivel)

				' BaseSchema is a shared member of ActiveRecord(Of ManualEscolar), so this table's
				' metadata is kept per record class and not mixed with the other tables' classes.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_ManualEscolar", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a SubSonic Query against D_ManualEscolar; going through Schema builds the
		''' metadata first if nothing has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ManualEscolar")> _
		Public Property Pk_ManualEscolar() As Integer
			Get
				' Plain Integer read because PK_ManualEscolar is declared non-nullable and
				' auto-increment.
				Return GetColumnValue(Of Integer)(Columns.Pk_ManualEscolar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ManualEscolar, value)
			End Set
		End Property

		<XmlAttribute("Autores")> _
		Public Property Autores() As String
			Get
				Return GetColumnValue(Of String)(Columns.Autores)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Autores, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("Disciplina")> _
		Public Property Disciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disciplina, value)
			End Set
		End Property

		<XmlAttribute("Editora")> _
		Public Property Editora() As String
			Get
				Return GetColumnValue(Of String)(Columns.Editora)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Editora, value)
			End Set
		End Property

		<XmlAttribute("Fk_AnoEscolarRefer")> _
		Public Property Fk_AnoEscolarRefer() As Integer
			Get
				' NULL is returned as 0, so a missing link to D_AnoEscolarRefer and one stored as
				' 0 read the same; Fk_AnoEscolarReferHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolarRefer)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AnoEscolarRefer, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether FK_AnoEscolarRefer is non-NULL. Setting False stores NULL; setting True
		''' stores 0 only when the column is NULL. Example: column 7, set True, stays 7; column
		''' NULL, set True, becomes 0; set False, NULL again.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoEscolarReferHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolarRefer) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AnoEscolarRefer)
				If Not value Then
					SetColumnValue(Columns.Fk_AnoEscolarRefer, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AnoEscolarRefer, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Isbn")> _
		Public Property Isbn() As String
			Get
				Return GetColumnValue(Of String)(Columns.Isbn)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Isbn, value)
			End Set
		End Property

		<XmlAttribute("PrecoReferencia")> _
		Public Property PrecoReferencia() As Double
			Get
				' NULL comes back as 0, so a price stored as 0 and a NULL price cannot be told
				' apart through this property alone.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.PrecoReferencia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.PrecoReferencia, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL price stores 0, since no earlier value is kept; setting True
		''' while a price such as 12.5 is stored leaves 12.5 untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property PrecoReferenciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.PrecoReferencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.PrecoReferencia)
				If Not value Then
					SetColumnValue(Columns.PrecoReferencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PrecoReferencia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Titulo")> _
		Public Property Titulo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Titulo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Titulo, value)
			End Set
		End Property

		<XmlAttribute("EstaDisponivel")> _
		Public Property EstaDisponivel() As Boolean
			Get
				' NULL is returned as False, matching the False written by EstaDisponivelHasValue
				' when it turns NULL into a value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EstaDisponivel)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EstaDisponivel, value)
			End Set
		End Property

		''' <summary>
		''' False clears EstaDisponivel to NULL; True on NULL stores False, so switching HasValue on
		''' never makes the manual read as available by itself.
		''' </summary>
		<XmlIgnore()> _
		Public Property EstaDisponivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EstaDisponivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EstaDisponivel)
				If Not value Then
					SetColumnValue(Columns.EstaDisponivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EstaDisponivel, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column accessor indexes Schema.Columns by position, so it returns the right
		''' metadata only while the Add order in GetTableSchema is unchanged.
		''' </summary>
		Public Shared ReadOnly Property Pk_ManualEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AutoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EditoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is FK_AnoEscolarRefer because it is the sixth column added, after the key,
		''' Autores, Codigo, Disciplina and Editora.
		''' </summary>
		Public Shared ReadOnly Property Fk_AnoEscolarReferColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property IsbnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property PrecoReferenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property TituloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 is the last of the ten columns; adding a column before EstaDisponivel in
		''' GetTableSchema would make this return a different column.
		''' </summary>
		Public Shared ReadOnly Property EstaDisponivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names for GetColumnValue and SetColumnValue; the PK_ and FK_ spellings
		''' must match GetTableSchema, while the property and XML attribute names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ManualEscolar As String = "PK_ManualEscolar"
			Public Shared Autores As String = "Autores"
			Public Shared Codigo As String = "Codigo"
			Public Shared Disciplina As String = "Disciplina"
			Public Shared Editora As String = "Editora"
			Public Shared Fk_AnoEscolarRefer As String = "FK_AnoEscolarRefer"
			Public Shared Isbn As String = "Isbn"
			Public Shared PrecoReferencia As String = "PrecoReferencia"
			Public Shared Titulo As String = "Titulo"
			Public Shared EstaDisponivel As String = "EstaDisponivel"
		End Structure
#End Region
	End Class
End Namespace
