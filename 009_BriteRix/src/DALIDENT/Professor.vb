Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Professor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Professor
		Inherits ActiveRecord(Of Professor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved D_Professor record. The schema is built first, then the in-code
		''' defaults are applied, and then MarkNew flags the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. Only when useDatabaseDefaults is True does
		''' ForceDefaults fill in values before MarkNew; otherwise the record starts with no
		''' defaults applied.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The default constructor and both loading constructors use this as their single defaults
		''' step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches an existing professor row by PK_Professor. The defaults set first are
		''' overwritten by the loaded values, and the record is not marked as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches a row by any one column, such as Columns.Email. The name must match a ColumnName
		''' defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by Schema, so the D_Professor definition exists
		''' before any property is accessed.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand, so static users such as CreateQuery or EmailColumn work
		''' without an instance.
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
		''' Builds the D_Professor metadata once on the SubSonicProviderIdentificacao provider.
		''' After IsSchemaInitialized becomes true, the body is skipped.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Professor", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order here fixes the indexes used in Typed Columns, from PK_Professor at
				' 0 to ProfessorExternoEscola at 11, so the two regions must be kept in step.
				Dim colvarPk_Professor As New TableSchema.TableColumn(schema)
				colvarPk_Professor.ColumnName = "PK_Professor"
				colvarPk_Professor.DataType = DbType.Int32
				colvarPk_Professor.MaxLength = 0
				' The key is auto-increment and not nullable, so the database supplies its value.
				colvarPk_Professor.AutoIncrement = True
				colvarPk_Professor.IsNullable = False
				colvarPk_Professor.IsPrimaryKey = True
				colvarPk_Professor.IsForeignKey = False
				colvarPk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarPk_Professor)

				Dim colvarApagado As New TableSchema.TableColumn(schema)
				colvarApagado.ColumnName = "Apagado"
				colvarApagado.DataType = DbType.Boolean
				colvarApagado.MaxLength = 0
				colvarApagado.AutoIncrement = False
				colvarApagado.IsNullable = True
				colvarApagado.IsPrimaryKey = False
				colvarApagado.IsForeignKey = False
				colvarApagado.IsReadOnly = False
				schema.Columns.Add(colvarApagado)

				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 255
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				' FK_Escola and FK_Pessoal are nullable Int32 columns marked IsForeignKey False,
				' so this schema describes no relation for them.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 255
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarNomeReduzido As New TableSchema.TableColumn(schema)
				colvarNomeReduzido.ColumnName = "NomeReduzido"
				colvarNomeReduzido.DataType = DbType.String
				colvarNomeReduzido.MaxLength = 50
				colvarNomeReduzido.AutoIncrement = False
				colvarNomeReduzido.IsNullable = True
				colvarNomeReduzido.IsPrimaryKey = False
				colvarNomeReduzido.IsForeignKey = False
				colvarNomeReduzido.IsReadOnly = False
				schema.Columns.Add(colvarNomeReduzido)

				Dim colvarNumID As New TableSchema.TableColumn(schema)
				colvarNumID.ColumnName = "NumID"
				colvarNumID.DataType = DbType.String
				colvarNumID.MaxLength = 255
				colvarNumID.AutoIncrement = False
				colvarNumID.IsNullable = True
				colvarNumID.IsPrimaryKey = False
				colvarNumID.IsForeignKey = False
				colvarNumID.IsReadOnly = False
				schema.Columns.Add(colvarNumID)

				' NumeroContribuinte is text of up to 50 characters, while NumeroDeProcesso below
				' is an Int32. Their getters therefore differ: the text is returned as stored, and
				' the number reads 0 when NULL.
				Dim colvarNumeroContribuinte As New TableSchema.TableColumn(schema)
				colvarNumeroContribuinte.ColumnName = "NumeroContribuinte"
				colvarNumeroContribuinte.DataType = DbType.String
				colvarNumeroContribuinte.MaxLength = 50
				colvarNumeroContribuinte.AutoIncrement = False
				colvarNumeroContribuinte.IsNullable = True
				colvarNumeroContribuinte.IsPrimaryKey = False
				colvarNumeroContribuinte.IsForeignKey = False
				colvarNumeroContribuinte.IsReadOnly = False
				schema.Columns.Add(colvarNumeroContribuinte)

				Dim colvarNumeroDeProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroDeProcesso.ColumnName = "NumeroDeProcesso"
				colvarNumeroDeProcesso.DataType = DbType.Int32
				colvarNumeroDeProcesso.MaxLength = 0
				colvarNumeroDeProcesso.AutoIncrement = False
				colvarNumeroDeProcesso.IsNullable = True
				colvarNumeroDeProcesso.IsPrimaryKey = False
				colvarNumeroDeProcesso.IsForeignKey = False
				colvarNumeroDeProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDeProcesso)

				Dim colvarTelefone As New TableSchema.TableColumn(schema)
				colvarTelefone.ColumnName = "Telefone"
				colvarTelefone.DataType = DbType.String
				colvarTelefone.MaxLength = 50
				colvarTelefone.AutoIncrement = False
				colvarTelefone.IsNullable = True
				colvarTelefone.IsPrimaryKey = False
				colvarTelefone.IsForeignKey = False
				colvarTelefone.IsReadOnly = False
				schema.Columns.Add(colvarTelefone)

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

				' This is the last column, index 11. It is a nullable Boolean that the property
				' reads as False when NULL.
				Dim colvarProfessorExternoEscola As New TableSchema.TableColumn(schema)
				colvarProfessorExternoEscola.ColumnName = "ProfessorExternoEscola"
				colvarProfessorExternoEscola.DataType = DbType.Boolean
				colvarProfessorExternoEscola.MaxLength = 0
				colvarProfessorExternoEscola.AutoIncrement = False
				colvarProfessorExternoEscola.IsNullable = True
				colvarProfessorExternoEscola.IsPrimaryKey = False
				colvarProfessorExternoEscola.IsForeignKey = False
				colvarProfessorExternoEscola.IsReadOnly = False
				schema.Columns.Add(colvarProfessorExternoEscola)

				' Publishing BaseSchema lets later Schema calls return without rebuilding. The
				' provider registers the table under the name D_Professor.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Professor", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema, not BaseSchema, so the table definition is built before the query object is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Professor")> _
		Public Property Pk_Professor() As Integer
			Get
				' The non-nullable key is read directly as an Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_Professor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Professor, value)
			End Set
		End Property

		<XmlAttribute("Apagado")> _
		Public Property Apagado() As Boolean
			Get
				' A NULL Apagado reads as False. Use ApagadoHasValue to learn whether the column
				' holds a value at all.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Apagado)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Apagado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ApagadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Apagado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' HasValue = False writes NULL, and True writes False only over a NULL, keeping
				' any stored value. For example, stored True, then HasValue = False, then True
				' ends with False, because the first step cleared it.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Apagado)
				If Not value Then
					SetColumnValue(Columns.Apagado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Apagado, False)
				End If
			End Set
		End Property

		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				' Text columns pass values through without a substitute for NULL.
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A NULL FK_Escola reads as 0, so 0 is ambiguous. Fk_EscolaHasValue reports
				' whether a value is actually stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to NULL. True stores 0 only if the column is NULL, and an existing
				' number is left as it is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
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

		<XmlAttribute("NomeReduzido")> _
		Public Property NomeReduzido() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeReduzido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeReduzido, value)
			End Set
		End Property

		<XmlAttribute("NumID")> _
		Public Property NumID() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumID)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumID, value)
			End Set
		End Property

		<XmlAttribute("NumeroContribuinte")> _
		Public Property NumeroContribuinte() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroContribuinte)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroContribuinte, value)
			End Set
		End Property

		<XmlAttribute("NumeroDeProcesso")> _
		Public Property NumeroDeProcesso() As Integer
			Get
				' A NULL NumeroDeProcesso reads as 0, like the FK columns, and
				' NumeroDeProcessoHasValue tells a NULL apart from a real 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeProcesso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroDeProcesso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDeProcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeProcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same HasValue rules as Fk_EscolaHasValue, with 0 as the value filled
				' in.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeProcesso)
				If Not value Then
					SetColumnValue(Columns.NumeroDeProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDeProcesso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Telefone")> _
		Public Property Telefone() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telefone)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telefone, value)
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' Same NULL-to-0 rule, with Fk_PessoalHasValue as the NULL test.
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
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ProfessorExternoEscola")> _
		Public Property ProfessorExternoEscola() As Boolean
			Get
				' A NULL ProfessorExternoEscola reads as False, which cannot be told apart from a
				' stored False without ProfessorExternoEscolaHasValue.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ProfessorExternoEscola)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ProfessorExternoEscola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ProfessorExternoEscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ProfessorExternoEscola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes False only when the column is NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ProfessorExternoEscola)
				If Not value Then
					SetColumnValue(Columns.ProfessorExternoEscola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ProfessorExternoEscola, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors fetch columns by position. Pk_ProfessorColumn is index 0, the first Add
		''' in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ApagadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is Nome, the fifth column added. Inserting an Add before it in GetTableSchema
		''' would make this return a different column.
		''' </summary>
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeReduzidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumIDColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroContribuinteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDeProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ProfessorExternoEscolaColumn() As TableSchema.TableColumn
			Get
				' Index 11 is the final column, ProfessorExternoEscola.
				Return Schema.Columns(11)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the name keys passed to GetColumnValue and SetColumnValue. Each value must match
		''' the ColumnName given in GetTableSchema, or a lookup will not find its column.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The member names use Pk_ and Fk_ casing, but the strings keep the table's PK_ and
			''' FK_ spelling.
			''' </summary>
			Public Shared Pk_Professor As String = "PK_Professor"
			Public Shared Apagado As String = "Apagado"
			Public Shared Email As String = "Email"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Nome As String = "Nome"
			Public Shared NomeReduzido As String = "NomeReduzido"
			Public Shared NumID As String = "NumID"
			Public Shared NumeroContribuinte As String = "NumeroContribuinte"
			Public Shared NumeroDeProcesso As String = "NumeroDeProcesso"
			Public Shared Telefone As String = "Telefone"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared ProfessorExternoEscola As String = "ProfessorExternoEscola"
		End Structure
#End Region
	End Class
End Namespace
