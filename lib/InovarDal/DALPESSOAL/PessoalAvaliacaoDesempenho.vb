Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalAvaliacaoDesempenho table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalAvaliacaoDesempenho
		Inherits ActiveRecord(Of PessoalAvaliacaoDesempenho)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Sets up a fresh evaluation record. Schema registration comes first so the table
		''' description exists before defaults are applied, then MarkNew marks the instance as
		''' unsaved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False leaves every column without defaults, because SetDefaults is not called on
		''' this path; passing True applies ForceDefaults instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless and loading constructors so they apply defaults in the same
		''' way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_PessoalAvalDesempenho equals keyID. Defaults are set first and
		''' then overwritten by the loaded data.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a value from the Columns structure so it names a schema column. For
		''' example, Columns.AnoLetivo gives "AnoLetivo" to select by school year.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point for schema setup, used by every constructor and by Schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is still Nothing, so shared callers such as
		''' CreateQuery and the typed column properties can run without an instance.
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
		''' Describes the twelve columns in a fixed order and registers the result. Each Columns.Add
		''' position becomes the index read by the typed column properties, from 0 for FK_Pessoal to
		''' 11 for DataPlanoFormacao. Any change to this sequence must be mirrored there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Skips the build on later calls, so the provider registration below is not repeated
			' for each constructor call.
			If Not IsSchemaInitialized Then
				' Uses the same provider name as the AddSchema call at the end; the two must
				' change together.
				Dim schema As New TableSchema.Table("PessoalAvaliacaoDesempenho", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0. It is nullable and not marked as a foreign key, so the schema imposes
				' no link to another table.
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

				' Index 1, a nullable Int32 exposed through AnoLetivo and AnoLetivoHasValue.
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

				' Index 2, a nullable DateTime whose property substitutes 1 January 1900 for NULL.
				Dim colvarDataAvaliacao As New TableSchema.TableColumn(schema)
				colvarDataAvaliacao.ColumnName = "DataAvaliacao"
				colvarDataAvaliacao.DataType = DbType.DateTime
				colvarDataAvaliacao.MaxLength = 0
				colvarDataAvaliacao.AutoIncrement = False
				colvarDataAvaliacao.IsNullable = True
				colvarDataAvaliacao.IsPrimaryKey = False
				colvarDataAvaliacao.IsForeignKey = False
				colvarDataAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarDataAvaliacao)

				' Index 3. It is the primary key, auto-increment and not nullable, so its value is
				' expected to come from the database. This is the column matched by the keyID
				' constructor.
				Dim colvarPk_PessoalAvalDesempenho As New TableSchema.TableColumn(schema)
				colvarPk_PessoalAvalDesempenho.ColumnName = "PK_PessoalAvalDesempenho"
				colvarPk_PessoalAvalDesempenho.DataType = DbType.Int32
				colvarPk_PessoalAvalDesempenho.MaxLength = 0
				colvarPk_PessoalAvalDesempenho.AutoIncrement = True
				colvarPk_PessoalAvalDesempenho.IsNullable = False
				colvarPk_PessoalAvalDesempenho.IsPrimaryKey = True
				colvarPk_PessoalAvalDesempenho.IsForeignKey = False
				colvarPk_PessoalAvalDesempenho.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalAvalDesempenho)

				' Index 4, a nullable Int32 read as 0 when NULL.
				Dim colvarEscalaoAtual As New TableSchema.TableColumn(schema)
				colvarEscalaoAtual.ColumnName = "EscalaoAtual"
				colvarEscalaoAtual.DataType = DbType.Int32
				colvarEscalaoAtual.MaxLength = 0
				colvarEscalaoAtual.AutoIncrement = False
				colvarEscalaoAtual.IsNullable = True
				colvarEscalaoAtual.IsPrimaryKey = False
				colvarEscalaoAtual.IsForeignKey = False
				colvarEscalaoAtual.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoAtual)

				' Index 5, nullable, and read with the 1900 placeholder like the other DateTime
				' columns.
				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' Index 6, the only Double column. Its property maps NULL to 0.0, just as the
				' Integer properties map NULL to 0.
				Dim colvarAvaliacaoQuantitativa As New TableSchema.TableColumn(schema)
				colvarAvaliacaoQuantitativa.ColumnName = "AvaliacaoQuantitativa"
				colvarAvaliacaoQuantitativa.DataType = DbType.Double
				colvarAvaliacaoQuantitativa.MaxLength = 0
				colvarAvaliacaoQuantitativa.AutoIncrement = False
				colvarAvaliacaoQuantitativa.IsNullable = True
				colvarAvaliacaoQuantitativa.IsPrimaryKey = False
				colvarAvaliacaoQuantitativa.IsForeignKey = False
				colvarAvaliacaoQuantitativa.IsReadOnly = False
				schema.Columns.Add(colvarAvaliacaoQuantitativa)

				' Index 7, a string column passed through without a placeholder.
				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' Index 8. All the string columns here have MaxLength 0 and get neither a
				' placeholder nor a HasValue property.
				Dim colvarCodAvaliacao As New TableSchema.TableColumn(schema)
				colvarCodAvaliacao.ColumnName = "CodAvaliacao"
				colvarCodAvaliacao.DataType = DbType.String
				colvarCodAvaliacao.MaxLength = 0
				colvarCodAvaliacao.AutoIncrement = False
				colvarCodAvaliacao.IsNullable = True
				colvarCodAvaliacao.IsPrimaryKey = False
				colvarCodAvaliacao.IsForeignKey = False
				colvarCodAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarCodAvaliacao)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				' Index 11, the last column; DataPlanoFormacaoColumn depends on it staying last.
				Dim colvarDataPlanoFormacao As New TableSchema.TableColumn(schema)
				colvarDataPlanoFormacao.ColumnName = "DataPlanoFormacao"
				colvarDataPlanoFormacao.DataType = DbType.DateTime
				colvarDataPlanoFormacao.MaxLength = 0
				colvarDataPlanoFormacao.AutoIncrement = False
				colvarDataPlanoFormacao.IsNullable = True
				colvarDataPlanoFormacao.IsPrimaryKey = False
				colvarDataPlanoFormacao.IsForeignKey = False
				colvarDataPlanoFormacao.IsReadOnly = False
				schema.Columns.Add(colvarDataPlanoFormacao)

				' The finished table becomes BaseSchema, which Schema returns, and is also
				' registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalAvaliacaoDesempenho", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query for this table through Schema, which initialises the schema first if
		''' needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Returns 0 when the column is NULL. A row whose FK_Pessoal is really 0 looks the same, so
		''' test Fk_PessoalHasValue when the difference matters.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writes the integer as given; NULL cannot be stored through this setter.
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Not serialised to XML; it only reports or changes the NULL state of FK_Pessoal.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True only replaces a NULL with 0 and leaves any
				' stored number untouched. Example: a stored 42 stays 42 after setting True, while
				' NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 rule, so an unset school year reads as 0.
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
		''' Example: after AnoLetivoHasValue = False, AnoLetivo returns 0 and this getter returns
		''' False. After AnoLetivo = 0, AnoLetivo still returns 0 but this getter returns True.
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
		''' A NULL evaluation date reads as 1 January 1900.
		''' </summary>
		<XmlAttribute("DataAvaliacao")> _
		Public Property DataAvaliacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAvaliacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores 1 January 1900 as a real value. From then on DataAvaliacao
		''' still returns 1900-01-01, but the column is no longer NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAvaliacao)
				If Not value Then
					SetColumnValue(Columns.DataAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAvaliacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Read straight as Integer because the column is declared non-nullable; the key has no
		''' HasValue property.
		''' </summary>
		<XmlAttribute("Pk_PessoalAvalDesempenho")> _
		Public Property Pk_PessoalAvalDesempenho() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalAvalDesempenho)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalAvalDesempenho, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0; EscalaoAtualHasValue tells a missing value from a stored 0.
		''' </summary>
		<XmlAttribute("EscalaoAtual")> _
		Public Property EscalaoAtual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAtual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscalaoAtual, value)
			End Set
		End Property

		''' <summary>
		''' Same flag rules as Fk_PessoalHasValue: False stores NULL, and True stores 0 only when
		''' the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property EscalaoAtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAtual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAtual)
				If Not value Then
					SetColumnValue(Columns.EscalaoAtual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscalaoAtual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 1 January 1900. Comparing DeletedOn against that date cannot tell a
		''' missing deletion date from one stored on that day, so use DeletedOnHasValue.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' False clears the deletion date to NULL, and True on a NULL column stores 1 January 1900.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Read as Nullable(Of Double), with NULL becoming 0. For example, a missing score and a
		''' stored 0.0 both return 0.
		''' </summary>
		<XmlAttribute("AvaliacaoQuantitativa")> _
		Public Property AvaliacaoQuantitativa() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AvaliacaoQuantitativa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AvaliacaoQuantitativa, value)
			End Set
		End Property

		''' <summary>
		''' Example: with the column NULL, setting True stores 0.0, while with 7.5 stored, setting
		''' True keeps 7.5.
		''' </summary>
		<XmlIgnore()> _
		Public Property AvaliacaoQuantitativaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AvaliacaoQuantitativa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AvaliacaoQuantitativa)
				If Not value Then
					SetColumnValue(Columns.AvaliacaoQuantitativa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AvaliacaoQuantitativa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Passed through as is; NULL is not replaced by a placeholder.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		''' <summary>
		''' Same pass-through behaviour as DeletedBy.
		''' </summary>
		<XmlAttribute("CodAvaliacao")> _
		Public Property CodAvaliacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodAvaliacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' A pass-through string like the other text columns, with no HasValue companion.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' A NULL creation date reads as 1 January 1900, like the other DateTime properties.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' False clears CreatedOn to NULL, and True stores 1 January 1900 only when the column was
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL plan date reads as 1 January 1900; DataPlanoFormacaoHasValue distinguishes it
		''' from a stored date.
		''' </summary>
		<XmlAttribute("DataPlanoFormacao")> _
		Public Property DataPlanoFormacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPlanoFormacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataPlanoFormacao, value)
			End Set
		End Property

		''' <summary>
		''' Same placeholder rule as DataAvaliacaoHasValue: True on a NULL column stores 1 January
		''' 1900, and any stored date is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataPlanoFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPlanoFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataPlanoFormacao)
				If Not value Then
					SetColumnValue(Columns.DataPlanoFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataPlanoFormacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based, so index 0 must stay FK_Pessoal in GetTableSchema or this returns
		''' another column.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the primary key, the fourth column in the Add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalAvalDesempenhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoAtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is AvaliacaoQuantitativa, the Double column.
		''' </summary>
		Public Shared ReadOnly Property AvaliacaoQuantitativaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property CodAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11 is the last column added; with twelve columns this is the highest valid index.
		''' </summary>
		Public Shared ReadOnly Property DataPlanoFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names passed to GetColumnValue and SetColumnValue by every property. Each must equal the
		''' ColumnName set in GetTableSchema, for example "FK_Pessoal" with upper-case FK even
		''' though the property is named Fk_Pessoal.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member, which this field
			''' provides while the names stay Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared DataAvaliacao As String = "DataAvaliacao"
			''' <summary>
			''' Must match the ColumnName of the primary key set in GetTableSchema, because
			''' Pk_PessoalAvalDesempenho reads and writes through it.
			''' </summary>
			Public Shared Pk_PessoalAvalDesempenho As String = "PK_PessoalAvalDesempenho"
			Public Shared EscalaoAtual As String = "EscalaoAtual"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared AvaliacaoQuantitativa As String = "AvaliacaoQuantitativa"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared CodAvaliacao As String = "CodAvaliacao"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared DataPlanoFormacao As String = "DataPlanoFormacao"
		End Structure
#End Region
	End Class
End Namespace
