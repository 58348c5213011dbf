Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the JustificacaoFaltas_Pessoal table.
	''' </summary>
	<Serializable()> _
	Public Partial Class JustificacaoFaltas_Pessoal
		Inherits ActiveRecord(Of JustificacaoFaltas_Pessoal)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares an unsaved JustificacaoFaltas_Pessoal record. The schema must exist before
		''' SetDefaults runs, and MarkNew makes the first save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, no defaults of any kind are applied. With True, ForceDefaults supplies them.
		''' In both cases the record is marked new.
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
		''' Loads the row identified by PK_JustificacaoFaltas_Pessoal. The object is left unmarked
		''' as new, so later saves target that existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name such as Columns.Fk_ComunicacaoFalta
		''' ("FK_ComunicacaoFalta"), because the lookup is done against the schema, not against
		''' property names.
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
		''' Guarantees a built schema for static callers by triggering SetSQLProps the first time
		''' BaseSchema is found empty.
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
			' The IsSchemaInitialized check makes the build run once. After that, BaseSchema and
			' the provider registration under "JustificacaoFaltas_Pessoal" are reused by every
			' instance and query.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("JustificacaoFaltas_Pessoal", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_JustificacaoFaltas_Pessoal As New TableSchema.TableColumn(schema)
				colvarPk_JustificacaoFaltas_Pessoal.ColumnName = "PK_JustificacaoFaltas_Pessoal"
				colvarPk_JustificacaoFaltas_Pessoal.DataType = DbType.Int32
				colvarPk_JustificacaoFaltas_Pessoal.MaxLength = 0
				colvarPk_JustificacaoFaltas_Pessoal.AutoIncrement = True
				colvarPk_JustificacaoFaltas_Pessoal.IsNullable = False
				colvarPk_JustificacaoFaltas_Pessoal.IsPrimaryKey = True
				colvarPk_JustificacaoFaltas_Pessoal.IsForeignKey = False
				colvarPk_JustificacaoFaltas_Pessoal.IsReadOnly = False
				' PK_JustificacaoFaltas_Pessoal is the only primary key and the only
				' auto-increment column. The database fills it on insert, so new records should
				' not assign it.
				schema.Columns.Add(colvarPk_JustificacaoFaltas_Pessoal)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				' CreatedOn and DeletedOn are both nullable DateTime columns. The properties
				' further down turn their nulls into 1900-01-01.
				schema.Columns.Add(colvarCreatedOn)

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

				Dim colvarDescricaoFicheiro As New TableSchema.TableColumn(schema)
				colvarDescricaoFicheiro.ColumnName = "DescricaoFicheiro"
				colvarDescricaoFicheiro.DataType = DbType.String
				colvarDescricaoFicheiro.MaxLength = 0
				colvarDescricaoFicheiro.AutoIncrement = False
				colvarDescricaoFicheiro.IsNullable = True
				colvarDescricaoFicheiro.IsPrimaryKey = False
				colvarDescricaoFicheiro.IsForeignKey = False
				colvarDescricaoFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoFicheiro)

				Dim colvarDocumento As New TableSchema.TableColumn(schema)
				colvarDocumento.ColumnName = "Documento"
				colvarDocumento.DataType = DbType.Binary
				colvarDocumento.MaxLength = 0
				colvarDocumento.AutoIncrement = False
				colvarDocumento.IsNullable = True
				colvarDocumento.IsPrimaryKey = False
				colvarDocumento.IsForeignKey = False
				colvarDocumento.IsReadOnly = False
				' Documento holds the file contents as binary. DescricaoFicheiro and NomeFicheiro
				' are the text columns stored alongside it.
				schema.Columns.Add(colvarDocumento)

				Dim colvarFk_ComunicacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_ComunicacaoFalta.ColumnName = "FK_ComunicacaoFalta"
				colvarFk_ComunicacaoFalta.DataType = DbType.Int32
				colvarFk_ComunicacaoFalta.MaxLength = 0
				colvarFk_ComunicacaoFalta.AutoIncrement = False
				colvarFk_ComunicacaoFalta.IsNullable = True
				colvarFk_ComunicacaoFalta.IsPrimaryKey = False
				colvarFk_ComunicacaoFalta.IsForeignKey = True
				colvarFk_ComunicacaoFalta.IsReadOnly = False
				colvarFk_ComunicacaoFalta.ForeignKeyTableName = "I_ComunicacaoFalta"
				' FK_ComunicacaoFalta and FK_JustificacaoFalta are both nullable foreign keys, to
				' I_ComunicacaoFalta and I_JustificacaoFalta respectively, so a row may reference
				' either, both or neither.
				schema.Columns.Add(colvarFk_ComunicacaoFalta)

				Dim colvarFk_JustificacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_JustificacaoFalta.ColumnName = "FK_JustificacaoFalta"
				colvarFk_JustificacaoFalta.DataType = DbType.Int32
				colvarFk_JustificacaoFalta.MaxLength = 0
				colvarFk_JustificacaoFalta.AutoIncrement = False
				colvarFk_JustificacaoFalta.IsNullable = True
				colvarFk_JustificacaoFalta.IsPrimaryKey = False
				colvarFk_JustificacaoFalta.IsForeignKey = True
				colvarFk_JustificacaoFalta.IsReadOnly = False
				colvarFk_JustificacaoFalta.ForeignKeyTableName = "I_JustificacaoFalta"
				schema.Columns.Add(colvarFk_JustificacaoFalta)

				Dim colvarGrupoComunicacao As New TableSchema.TableColumn(schema)
				colvarGrupoComunicacao.ColumnName = "GrupoComunicacao"
				colvarGrupoComunicacao.DataType = DbType.Int32
				colvarGrupoComunicacao.MaxLength = 0
				colvarGrupoComunicacao.AutoIncrement = False
				colvarGrupoComunicacao.IsNullable = True
				colvarGrupoComunicacao.IsPrimaryKey = False
				colvarGrupoComunicacao.IsForeignKey = False
				colvarGrupoComunicacao.IsReadOnly = False
				' GrupoComunicacao is a nullable integer with no foreign key declared, so the
				' schema places no referential check on its values.
				schema.Columns.Add(colvarGrupoComunicacao)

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

				Dim colvarPk_JustificacaoFaltaPessoal As New TableSchema.TableColumn(schema)
				colvarPk_JustificacaoFaltaPessoal.ColumnName = "PK_JustificacaoFaltaPessoal"
				colvarPk_JustificacaoFaltaPessoal.DataType = DbType.Int32
				colvarPk_JustificacaoFaltaPessoal.MaxLength = 0
				colvarPk_JustificacaoFaltaPessoal.AutoIncrement = False
				colvarPk_JustificacaoFaltaPessoal.IsNullable = True
				colvarPk_JustificacaoFaltaPessoal.IsPrimaryKey = False
				colvarPk_JustificacaoFaltaPessoal.IsForeignKey = False
				colvarPk_JustificacaoFaltaPessoal.IsReadOnly = False
				' PK_JustificacaoFaltaPessoal is nullable and not a key, unlike
				' PK_JustificacaoFaltas_Pessoal at index 0. The names differ only by "s_" and
				' "Faltas" versus "Falta". This is the tenth and last column, at index 9.
				schema.Columns.Add(colvarPk_JustificacaoFaltaPessoal)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("JustificacaoFaltas_Pessoal", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_JustificacaoFaltas_Pessoal")> _
		Public Property Pk_JustificacaoFaltas_Pessoal() As Integer
			Get
				' A non-nullable Integer read matches the schema, which forbids null in the
				' primary key.
				Return GetColumnValue(Of Integer)(Columns.Pk_JustificacaoFaltas_Pessoal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_JustificacaoFaltas_Pessoal, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A null CreatedOn reads as New DateTime(1900, 1, 1). A stored 1900-01-01 is
				' therefore indistinguishable from null unless CreatedOnHasValue is checked.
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
				' False writes null. True writes 1900-01-01 only when the column is null, so an
				' existing timestamp is preserved.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' DeletedOn follows the same rule: null becomes 1900-01-01. Test DeletedOnHasValue
				' rather than comparing against that date.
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
				' Setting True on a null DeletedOn stores 1900-01-01 as a real value, which then
				' persists on save.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoFicheiro")> _
		Public Property DescricaoFicheiro() As String
			Get
				' Returned exactly as stored. Unlike the numeric and date columns, no substitute
				' value is supplied for null text.
				Return GetColumnValue(Of String)(Columns.DescricaoFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoFicheiro, value)
			End Set
		End Property

		<XmlAttribute("Documento")> _
		Public Property Documento() As Byte()
			Get
				' Binary content is passed through to and from the column without conversion.
				Return GetColumnValue(Of Byte())(Columns.Documento)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Documento, value)
			End Set
		End Property

		<XmlAttribute("Fk_ComunicacaoFalta")> _
		Public Property Fk_ComunicacaoFalta() As Integer
			Get
				' A null FK_ComunicacaoFalta reads as 0. Fk_ComunicacaoFaltaHasValue is the only
				' way to detect that no reference is set.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ComunicacaoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ComunicacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False removes the reference by writing null. True only fills a null with 0 and
				' keeps an existing id.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComunicacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_ComunicacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ComunicacaoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_JustificacaoFalta")> _
		Public Property Fk_JustificacaoFalta() As Integer
			Get
				' Maps null to 0 in the same way. A reference to id 0 and no reference at all look
				' identical through this getter.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_JustificacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_JustificacaoFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_JustificacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_JustificacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clears FK_JustificacaoFalta on False. On True it stores 0 only if nothing is set
				' yet.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_JustificacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_JustificacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_JustificacaoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("GrupoComunicacao")> _
		Public Property GrupoComunicacao() As Integer
			Get
				' GrupoComunicacao null is read as 0. Pair it with GrupoComunicacaoHasValue when 0
				' could be a real group.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoComunicacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.GrupoComunicacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property GrupoComunicacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoComunicacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' With an existing value such as 3, setting True changes nothing. With null,
				' setting True stores 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoComunicacao)
				If Not value Then
					SetColumnValue(Columns.GrupoComunicacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GrupoComunicacao, 0)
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

		<XmlAttribute("Pk_JustificacaoFaltaPessoal")> _
		Public Property Pk_JustificacaoFaltaPessoal() As Integer
			Get
				' Despite the PK prefix, this column is nullable in the schema, so the getter
				' applies the null-to-0 mapping.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_JustificacaoFaltaPessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_JustificacaoFaltaPessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_JustificacaoFaltaPessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_JustificacaoFaltaPessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null PK_JustificacaoFaltaPessoal stores 0. False always writes
				' null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_JustificacaoFaltaPessoal)
				If Not value Then
					SetColumnValue(Columns.Pk_JustificacaoFaltaPessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_JustificacaoFaltaPessoal, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_JustificacaoFaltas_PessoalColumn() As TableSchema.TableColumn
			Get
				' The typed column accessors rely on the Add order in GetTableSchema. Indexes 0 to
				' 9 follow that order exactly.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DocumentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ComunicacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_JustificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoComunicacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_JustificacaoFaltaPessoalColumn() As TableSchema.TableColumn
			Get
				' Index 9 resolves to PK_JustificacaoFaltaPessoal only while it remains the last
				' column added.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Dim x satisfies the Visual Basic requirement that a structure have an instance
			''' member. The shared strings give the exact database spellings, including FK_ and PK_
			''' upper-case prefixes.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_JustificacaoFaltas_Pessoal As String = "PK_JustificacaoFaltas_Pessoal"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DescricaoFicheiro As String = "DescricaoFicheiro"
			Public Shared Documento As String = "Documento"
			Public Shared Fk_ComunicacaoFalta As String = "FK_ComunicacaoFalta"
			Public Shared Fk_JustificacaoFalta As String = "FK_JustificacaoFalta"
			Public Shared GrupoComunicacao As String = "GrupoComunicacao"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared Pk_JustificacaoFaltaPessoal As String = "PK_JustificacaoFaltaPessoal"
		End Structure
#End Region
	End Class
End Namespace
