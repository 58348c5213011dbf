Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LogIdentificacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_LogIdentificacao
		Inherits ActiveRecord(Of D_LogIdentificacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema first, so that SetDefaults and MarkNew have column metadata to
		''' work on. MarkNew then flags the instance as a new row, so a later save inserts it rather
		''' than updating an existing one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, the defaults come from ForceDefaults instead of
		''' SetDefaults. When it is False, neither default step runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Keeps the default step in one place, so every constructor that does not take
		''' useDatabaseDefaults applies SetDefaults the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the stored row whose primary key equals keyID. Defaults are set before LoadByKey,
		''' so the loaded values are written over them. Unlike the parameterless constructor, this
		''' one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be one of the database names held in
		''' Columns, for example Columns.TipoRegisto, and columnValue is the value matched against
		''' that column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property funnel through here. GetTableSchema builds the
		''' schema only the first time, so calling this repeatedly is harmless.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared table schema on first access. This lets CreateQuery and the typed
		''' column properties work before any instance exists.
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
		''' Builds the column metadata once per type, guarded by IsSchemaInitialized. It then
		''' publishes the schema in BaseSchema and registers it with the provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name given here must match the one used in the AddSchema call
				' below; otherwise the schema is bound to one provider and registered with
				' another.
				Dim schema As New TableSchema.Table("D_LogIdentificacao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls below fixes each column's position. The typed column
				' properties depend on it: FK_Pessoal is index 0, PK_LogIdentificacao 1, and so on
				' through CreatedBy at 6.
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

				Dim colvarPk_LogIdentificacao As New TableSchema.TableColumn(schema)
				colvarPk_LogIdentificacao.ColumnName = "PK_LogIdentificacao"
				colvarPk_LogIdentificacao.DataType = DbType.Int32
				colvarPk_LogIdentificacao.MaxLength = 0
				' The only primary key. AutoIncrement True marks its value as generated by the
				' database rather than supplied by this class.
				colvarPk_LogIdentificacao.AutoIncrement = True
				colvarPk_LogIdentificacao.IsNullable = False
				colvarPk_LogIdentificacao.IsPrimaryKey = True
				colvarPk_LogIdentificacao.IsForeignKey = False
				colvarPk_LogIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogIdentificacao)

				' Nullable text column, so TipoRegisto can read back as Nothing.
				Dim colvarTipoRegisto As New TableSchema.TableColumn(schema)
				colvarTipoRegisto.ColumnName = "TipoRegisto"
				colvarTipoRegisto.DataType = DbType.String
				colvarTipoRegisto.MaxLength = 0
				colvarTipoRegisto.AutoIncrement = False
				colvarTipoRegisto.IsNullable = True
				colvarTipoRegisto.IsPrimaryKey = False
				colvarTipoRegisto.IsForeignKey = False
				colvarTipoRegisto.IsReadOnly = False
				schema.Columns.Add(colvarTipoRegisto)

				Dim colvarSituacaoAnterior As New TableSchema.TableColumn(schema)
				colvarSituacaoAnterior.ColumnName = "SituacaoAnterior"
				colvarSituacaoAnterior.DataType = DbType.Int32
				colvarSituacaoAnterior.MaxLength = 0
				colvarSituacaoAnterior.AutoIncrement = False
				colvarSituacaoAnterior.IsNullable = True
				colvarSituacaoAnterior.IsPrimaryKey = False
				colvarSituacaoAnterior.IsForeignKey = False
				colvarSituacaoAnterior.IsReadOnly = False
				schema.Columns.Add(colvarSituacaoAnterior)

				Dim colvarSituacaoAtual As New TableSchema.TableColumn(schema)
				colvarSituacaoAtual.ColumnName = "SituacaoAtual"
				colvarSituacaoAtual.DataType = DbType.Int32
				colvarSituacaoAtual.MaxLength = 0
				colvarSituacaoAtual.AutoIncrement = False
				colvarSituacaoAtual.IsNullable = True
				colvarSituacaoAtual.IsPrimaryKey = False
				colvarSituacaoAtual.IsForeignKey = False
				colvarSituacaoAtual.IsReadOnly = False
				schema.Columns.Add(colvarSituacaoAtual)

				' CreatedOn and CreatedBy are declared as ordinary nullable columns, and nothing
				' in this class sets them.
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

				' Once BaseSchema is set, the Schema property stops calling SetSQLProps on later
				' reads.
				BaseSchema = schema
				' Registers the schema under the table name with the same named provider, so that
				' provider can resolve this table.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("D_LogIdentificacao", schema)
			End If
		End Sub

		''' <summary>
		''' Reads the Schema property rather than BaseSchema directly, so the schema is guaranteed
		''' to exist even if no instance has been built yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Exposes the nullable FK_Pessoal column as a plain Integer, with NULL read as 0. Callers
		''' that must tell NULL apart from a stored 0 should check Fk_PessoalHasValue.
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
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				' True whenever the column holds any value, including a stored 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is
				' currently NULL and leaves any existing value alone. For example, a stored 7
				' stays 7, while a NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The key column is not nullable, so it is read as a plain Integer with no NULL
		''' substitute.
		''' </summary>
		<XmlAttribute("Pk_LogIdentificacao")> _
		Public Property Pk_LogIdentificacao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogIdentificacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogIdentificacao, value)
			End Set
		End Property

		''' <summary>
		''' Strings pass straight through, with no substitute value for NULL.
		''' </summary>
		<XmlAttribute("TipoRegisto")> _
		Public Property TipoRegisto() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoRegisto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoRegisto, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping as Fk_Pessoal. SituacaoAnteriorHasValue tells NULL apart
		''' from 0.
		''' </summary>
		<XmlAttribute("SituacaoAnterior")> _
		Public Property SituacaoAnterior() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SituacaoAnterior)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SituacaoAnterior, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same read and write rules as Fk_PessoalHasValue, applied to
		''' SituacaoAnterior.
		''' </summary>
		<XmlIgnore()> _
		Public Property SituacaoAnteriorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SituacaoAnterior) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SituacaoAnterior)
				If Not value Then
					SetColumnValue(Columns.SituacaoAnterior, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SituacaoAnterior, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping. Comparing SituacaoAnterior with SituacaoAtual only
		''' makes sense after checking both HasValue flags, because two NULLs read as 0 and 0.
		''' </summary>
		<XmlAttribute("SituacaoAtual")> _
		Public Property SituacaoAtual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SituacaoAtual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.SituacaoAtual, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SituacaoAtualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SituacaoAtual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SituacaoAtual)
				If Not value Then
					SetColumnValue(Columns.SituacaoAtual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SituacaoAtual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as the fixed DateTime built below. A stored value equal to it cannot be told
		''' apart from NULL without checking CreatedOnHasValue.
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
					' Seeds the column with the same placeholder DateTime that the getter returns
					' for NULL. Reads of CreatedOn therefore look unchanged, but the column is no
					' longer NULL.
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property reads Schema.Columns by position. It stays correct only while
		''' the Add order in GetTableSchema is unchanged.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_LogIdentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoRegistoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property SituacaoAnteriorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SituacaoAtualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings, used by the property accessors and
		''' suitable for LoadByParam. The FK_ and PK_ prefixes differ in case from the property
		''' names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member; shared
			''' fields do not count, so this field fills that requirement.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Pk_LogIdentificacao As String = "PK_LogIdentificacao"
			Public Shared TipoRegisto As String = "TipoRegisto"
			Public Shared SituacaoAnterior As String = "SituacaoAnterior"
			Public Shared SituacaoAtual As String = "SituacaoAtual"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
		End Structure
#End Region
	End Class
End Namespace
