Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the DocumentosEstatutoAluno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DocumentosEstatutoAluno
		Inherits ActiveRecord(Of DocumentosEstatutoAluno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. The schema is registered first because the default-setting and
		''' state calls that follow work from this table's column list. MarkNew flags the record as
		''' new, so a later Save inserts instead of updating.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This overload skips InitSetDefaults. When useDatabaseDefaults is False, no defaults are
		''' applied at all. When it is True, ForceDefaults runs in place of SetDefaults. In both
		''' cases the row is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single private entry point through which the default-applying constructors call
		''' SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. MarkNew is not called here, so the record's state
		''' comes from the load rather than being forced to new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass one of the Columns strings, such as
		''' Columns.NomeFicheiro, so the name matches a column registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column data, and so does the Schema
		''' property. It only forwards to GetTableSchema, whose guard makes repeated calls return
		''' without rebuilding anything.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing. This lets shared
		''' callers such as CreateQuery and the typed column properties work before any instance has
		''' been constructed.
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
		''' Builds the column definitions once per type, because the IsSchemaInitialized check skips
		''' the body on later calls. The finished table is stored in BaseSchema and registered under
		''' the provider named SubSonicProviderImagens, so this type's data access goes through that
		''' named provider. The order of the Add calls matters: the typed column properties below
		''' fetch columns by position.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DocumentosEstatutoAluno", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0, read by Pk_DocumentosEstatutoAlunoColumn. The key is auto-increment
				' and non-nullable, so the database assigns its value.
				Dim colvarPk_DocumentosEstatutoAluno As New TableSchema.TableColumn(schema)
				colvarPk_DocumentosEstatutoAluno.ColumnName = "PK_DocumentosEstatutoAluno"
				colvarPk_DocumentosEstatutoAluno.DataType = DbType.Int32
				colvarPk_DocumentosEstatutoAluno.MaxLength = 0
				colvarPk_DocumentosEstatutoAluno.AutoIncrement = True
				colvarPk_DocumentosEstatutoAluno.IsNullable = False
				colvarPk_DocumentosEstatutoAluno.IsPrimaryKey = True
				colvarPk_DocumentosEstatutoAluno.IsForeignKey = False
				colvarPk_DocumentosEstatutoAluno.IsReadOnly = False
				schema.Columns.Add(colvarPk_DocumentosEstatutoAluno)

				' This column and every one after it is nullable. The matching Integer and
				' DateTime properties map NULL to a fixed fallback value and expose a HasValue
				' companion so callers can tell the two apart.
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

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				' Binary document content at position 5. Like every column in this table,
				' MaxLength is 0, so no length limit is recorded in the schema.
				Dim colvarDocumento As New TableSchema.TableColumn(schema)
				colvarDocumento.ColumnName = "Documento"
				colvarDocumento.DataType = DbType.Binary
				colvarDocumento.MaxLength = 0
				colvarDocumento.AutoIncrement = False
				colvarDocumento.IsNullable = True
				colvarDocumento.IsPrimaryKey = False
				colvarDocumento.IsForeignKey = False
				colvarDocumento.IsReadOnly = False
				schema.Columns.Add(colvarDocumento)

				' Both foreign keys are nullable, so as far as the schema is concerned a row may
				' point to either parent, both, or neither. ForeignKeyTableName records the parent
				' table name in the column metadata.
				Dim colvarFk_EstatutoAlunoMedidaCorretiva As New TableSchema.TableColumn(schema)
				colvarFk_EstatutoAlunoMedidaCorretiva.ColumnName = "FK_EstatutoAlunoMedidaCorretiva"
				colvarFk_EstatutoAlunoMedidaCorretiva.DataType = DbType.Int32
				colvarFk_EstatutoAlunoMedidaCorretiva.MaxLength = 0
				colvarFk_EstatutoAlunoMedidaCorretiva.AutoIncrement = False
				colvarFk_EstatutoAlunoMedidaCorretiva.IsNullable = True
				colvarFk_EstatutoAlunoMedidaCorretiva.IsPrimaryKey = False
				colvarFk_EstatutoAlunoMedidaCorretiva.IsForeignKey = True
				colvarFk_EstatutoAlunoMedidaCorretiva.IsReadOnly = False
				colvarFk_EstatutoAlunoMedidaCorretiva.ForeignKeyTableName = "I_EstatutoAlunoMedidaCorretiva"
				schema.Columns.Add(colvarFk_EstatutoAlunoMedidaCorretiva)

				Dim colvarFk_EstatutoAlunoProvaRecuperacao As New TableSchema.TableColumn(schema)
				colvarFk_EstatutoAlunoProvaRecuperacao.ColumnName = "FK_EstatutoAlunoProvaRecuperacao"
				colvarFk_EstatutoAlunoProvaRecuperacao.DataType = DbType.Int32
				colvarFk_EstatutoAlunoProvaRecuperacao.MaxLength = 0
				colvarFk_EstatutoAlunoProvaRecuperacao.AutoIncrement = False
				colvarFk_EstatutoAlunoProvaRecuperacao.IsNullable = True
				colvarFk_EstatutoAlunoProvaRecuperacao.IsPrimaryKey = False
				colvarFk_EstatutoAlunoProvaRecuperacao.IsForeignKey = True
				colvarFk_EstatutoAlunoProvaRecuperacao.IsReadOnly = False
				colvarFk_EstatutoAlunoProvaRecuperacao.ForeignKeyTableName = "I_EstatutoAlunoProvaRecuperacao"
				schema.Columns.Add(colvarFk_EstatutoAlunoProvaRecuperacao)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' Assigned only after all nine columns are added, so the Schema property always
				' returns the complete column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("DocumentosEstatutoAluno", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table. Going through Schema means the column definitions
		''' are built first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DocumentosEstatutoAluno")> _
		Public Property Pk_DocumentosEstatutoAluno() As Integer
			Get
				' The non-nullable key is read directly as Integer, with no NULL fallback, unlike
				' the other numeric columns.
				Return GetColumnValue(Of Integer)(Columns.Pk_DocumentosEstatutoAluno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DocumentosEstatutoAluno, value)
			End Set
		End Property

		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				' NULL reads as 0, so a result of 0 cannot separate a stored zero from a missing
				' value. For example, a row with AplicacaoOrigem NULL gives AplicacaoOrigem = 0
				' and AplicacaoOrigemHasValue = False.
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

		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True writes 0 only when the column is
				' currently NULL, so an existing value such as 7 is kept. On a NULL row, setting
				' True makes HasValue True while AplicacaoOrigem still reads 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' NULL reads as 1 January 1900, a fixed sentinel. Check DeletedOnHasValue instead
				' of comparing against that date.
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

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as AplicacaoOrigemHasValue: False clears to NULL, and True
				' fills a NULL with 1900-01-01 while leaving an existing date unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Documento")> _
		Public Property Documento() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Documento)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Documento, value)
			End Set
		End Property

		<XmlAttribute("Fk_EstatutoAlunoMedidaCorretiva")> _
		Public Property Fk_EstatutoAlunoMedidaCorretiva() As Integer
			Get
				' NULL reads as 0. Check Fk_EstatutoAlunoMedidaCorretivaHasValue before treating
				' the result as a parent key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoMedidaCorretiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EstatutoAlunoMedidaCorretiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EstatutoAlunoMedidaCorretivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoMedidaCorretiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning this on for a NULL column stores 0 as the foreign key value, not a
				' reference chosen by the caller.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoMedidaCorretiva)
				If Not value Then
					SetColumnValue(Columns.Fk_EstatutoAlunoMedidaCorretiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EstatutoAlunoMedidaCorretiva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EstatutoAlunoProvaRecuperacao")> _
		Public Property Fk_EstatutoAlunoProvaRecuperacao() As Integer
			Get
				' Same NULL-to-0 mapping as the other foreign key, with
				' Fk_EstatutoAlunoProvaRecuperacaoHasValue as the way to tell NULL apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoProvaRecuperacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EstatutoAlunoProvaRecuperacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EstatutoAlunoProvaRecuperacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoProvaRecuperacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EstatutoAlunoProvaRecuperacao)
				If Not value Then
					SetColumnValue(Columns.Fk_EstatutoAlunoProvaRecuperacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EstatutoAlunoProvaRecuperacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_DocumentosEstatutoAlunoColumn() As TableSchema.TableColumn
			Get
				' Index 0 matches the first Columns.Add in GetTableSchema. Each of these positions
				' must track the order of the Add calls, so inserting or reordering columns there
				' means renumbering here.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EstatutoAlunoMedidaCorretivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EstatutoAlunoProvaRecuperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last column added, NomeFicheiro. The nine positions run from 0 to
				' 8.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names used by every GetColumnValue and SetColumnValue
		''' call above. The key and foreign-key strings keep the PK_ and FK_ prefixes, while the
		''' property names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and this field
			''' is the only one. The column names themselves are all Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DocumentosEstatutoAluno As String = "PK_DocumentosEstatutoAluno"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Descricao As String = "Descricao"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_EstatutoAlunoMedidaCorretiva As String = "FK_EstatutoAlunoMedidaCorretiva"
			Public Shared Fk_EstatutoAlunoProvaRecuperacao As String = "FK_EstatutoAlunoProvaRecuperacao"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
		End Structure
#End Region
	End Class
End Namespace
