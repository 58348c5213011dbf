Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_EmailApagado table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EmailApagado
		Inherits ActiveRecord(Of EmailApagado)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an empty record. SetSQLProps runs before SetDefaults and MarkNew so both can
		''' rely on the E_EmailApagado schema. MarkNew makes the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, nothing is defaulted. With True, ForceDefaults is used
		''' instead of the SetDefaults call made by the other constructors.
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
		''' Loads by the auto-increment primary key PK_EmailApagado. The schema and defaults are
		''' prepared before LoadByKey runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one arbitrary column. Pass a name from the Columns structure so it matches a
		''' ColumnName defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point used by every constructor and by the Schema getter. Building happens only
		''' once, behind the IsSchemaInitialized check in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily initialises the schema so shared members such as CreateQuery and the *Column
		''' accessors can be used without first creating an instance.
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
		''' Defines 20 columns in a fixed order. The typed accessors Pk_EmailApagadoColumn through
		''' TipoUtilizadorApagouColumn read Schema.Columns by positions 0 to 19, so inserting,
		''' removing or reordering an Add call shifts every later accessor onto the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The schema is bound to the "SubSonicProviderIdentificacao" provider, which is
				' the same provider it is registered into at the end of this method.
				Dim schema As New TableSchema.Table("E_EmailApagado", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' PK_EmailApagado is the only column here with IsNullable False. Being
				' AutoIncrement, its value comes from the database on insert.
				Dim colvarPk_EmailApagado As New TableSchema.TableColumn(schema)
				colvarPk_EmailApagado.ColumnName = "PK_EmailApagado"
				colvarPk_EmailApagado.DataType = DbType.Int32
				colvarPk_EmailApagado.MaxLength = 0
				colvarPk_EmailApagado.AutoIncrement = True
				colvarPk_EmailApagado.IsNullable = False
				colvarPk_EmailApagado.IsPrimaryKey = True
				colvarPk_EmailApagado.IsForeignKey = False
				colvarPk_EmailApagado.IsReadOnly = False
				schema.Columns.Add(colvarPk_EmailApagado)

				Dim colvarAnexos As New TableSchema.TableColumn(schema)
				colvarAnexos.ColumnName = "Anexos"
				colvarAnexos.DataType = DbType.String
				colvarAnexos.MaxLength = 0
				colvarAnexos.AutoIncrement = False
				colvarAnexos.IsNullable = True
				colvarAnexos.IsPrimaryKey = False
				colvarAnexos.IsForeignKey = False
				colvarAnexos.IsReadOnly = False
				schema.Columns.Add(colvarAnexos)

				Dim colvarAssunto As New TableSchema.TableColumn(schema)
				colvarAssunto.ColumnName = "Assunto"
				colvarAssunto.DataType = DbType.String
				colvarAssunto.MaxLength = 0
				colvarAssunto.AutoIncrement = False
				colvarAssunto.IsNullable = True
				colvarAssunto.IsPrimaryKey = False
				colvarAssunto.IsForeignKey = False
				colvarAssunto.IsReadOnly = False
				schema.Columns.Add(colvarAssunto)

				' DataEnvio is the only DateTime column and it is nullable. The DataEnvio property
				' below turns a NULL into a fixed date rather than exposing Nothing.
				Dim colvarDataEnvio As New TableSchema.TableColumn(schema)
				colvarDataEnvio.ColumnName = "DataEnvio"
				colvarDataEnvio.DataType = DbType.DateTime
				colvarDataEnvio.MaxLength = 0
				colvarDataEnvio.AutoIncrement = False
				colvarDataEnvio.IsNullable = True
				colvarDataEnvio.IsPrimaryKey = False
				colvarDataEnvio.IsForeignKey = False
				colvarDataEnvio.IsReadOnly = False
				schema.Columns.Add(colvarDataEnvio)

				Dim colvarEmailDe As New TableSchema.TableColumn(schema)
				colvarEmailDe.ColumnName = "EmailDe"
				colvarEmailDe.DataType = DbType.String
				colvarEmailDe.MaxLength = 0
				colvarEmailDe.AutoIncrement = False
				colvarEmailDe.IsNullable = True
				colvarEmailDe.IsPrimaryKey = False
				colvarEmailDe.IsForeignKey = False
				colvarEmailDe.IsReadOnly = False
				schema.Columns.Add(colvarEmailDe)

				Dim colvarEmailPara As New TableSchema.TableColumn(schema)
				colvarEmailPara.ColumnName = "EmailPara"
				colvarEmailPara.DataType = DbType.String
				colvarEmailPara.MaxLength = 0
				colvarEmailPara.AutoIncrement = False
				colvarEmailPara.IsNullable = True
				colvarEmailPara.IsPrimaryKey = False
				colvarEmailPara.IsForeignKey = False
				colvarEmailPara.IsReadOnly = False
				schema.Columns.Add(colvarEmailPara)

				Dim colvarEnderecoIP As New TableSchema.TableColumn(schema)
				colvarEnderecoIP.ColumnName = "EnderecoIP"
				colvarEnderecoIP.DataType = DbType.String
				colvarEnderecoIP.MaxLength = 0
				colvarEnderecoIP.AutoIncrement = False
				colvarEnderecoIP.IsNullable = True
				colvarEnderecoIP.IsPrimaryKey = False
				colvarEnderecoIP.IsForeignKey = False
				colvarEnderecoIP.IsReadOnly = False
				schema.Columns.Add(colvarEnderecoIP)

				Dim colvarEnderecoIPApagou As New TableSchema.TableColumn(schema)
				colvarEnderecoIPApagou.ColumnName = "EnderecoIPApagou"
				colvarEnderecoIPApagou.DataType = DbType.String
				colvarEnderecoIPApagou.MaxLength = 0
				colvarEnderecoIPApagou.AutoIncrement = False
				colvarEnderecoIPApagou.IsNullable = True
				colvarEnderecoIPApagou.IsPrimaryKey = False
				colvarEnderecoIPApagou.IsForeignKey = False
				colvarEnderecoIPApagou.IsReadOnly = False
				schema.Columns.Add(colvarEnderecoIPApagou)

				' This nullable Boolean column is exposed through a non-nullable Boolean property,
				' with EnvioComSucessoHasValue reporting whether it is actually NULL.
				Dim colvarEnvioComSucesso As New TableSchema.TableColumn(schema)
				colvarEnvioComSucesso.ColumnName = "EnvioComSucesso"
				colvarEnvioComSucesso.DataType = DbType.Boolean
				colvarEnvioComSucesso.MaxLength = 0
				colvarEnvioComSucesso.AutoIncrement = False
				colvarEnvioComSucesso.IsNullable = True
				colvarEnvioComSucesso.IsPrimaryKey = False
				colvarEnvioComSucesso.IsForeignKey = False
				colvarEnvioComSucesso.IsReadOnly = False
				schema.Columns.Add(colvarEnvioComSucesso)

				' This is the first of five Int32 foreign-key columns, together with FK_Professor,
				' FK_Turma, FK_Utilizador and FK_UtilizadorApagou. Each is nullable and carries a
				' ForeignKeyTableName, and each property maps NULL to 0.
				Dim colvarFk_EmailEnviado As New TableSchema.TableColumn(schema)
				colvarFk_EmailEnviado.ColumnName = "FK_EmailEnviado"
				colvarFk_EmailEnviado.DataType = DbType.Int32
				colvarFk_EmailEnviado.MaxLength = 0
				colvarFk_EmailEnviado.AutoIncrement = False
				colvarFk_EmailEnviado.IsNullable = True
				colvarFk_EmailEnviado.IsPrimaryKey = False
				colvarFk_EmailEnviado.IsForeignKey = True
				colvarFk_EmailEnviado.IsReadOnly = False
				colvarFk_EmailEnviado.ForeignKeyTableName = "E_EmailEnviado"
				schema.Columns.Add(colvarFk_EmailEnviado)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "D_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "D_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = True
				colvarFk_Utilizador.IsReadOnly = False
				colvarFk_Utilizador.ForeignKeyTableName = "D_Utilizador"
				schema.Columns.Add(colvarFk_Utilizador)

				' The column that refers to the record of whoever deleted the email is kept
				' separate from FK_Utilizador, so both the original and the deleting user can be
				' stored on one row.
				Dim colvarFk_UtilizadorApagou As New TableSchema.TableColumn(schema)
				colvarFk_UtilizadorApagou.ColumnName = "FK_UtilizadorApagou"
				colvarFk_UtilizadorApagou.DataType = DbType.Int32
				colvarFk_UtilizadorApagou.MaxLength = 0
				colvarFk_UtilizadorApagou.AutoIncrement = False
				colvarFk_UtilizadorApagou.IsNullable = True
				colvarFk_UtilizadorApagou.IsPrimaryKey = False
				colvarFk_UtilizadorApagou.IsForeignKey = True
				colvarFk_UtilizadorApagou.IsReadOnly = False
				colvarFk_UtilizadorApagou.ForeignKeyTableName = "D_UtilizadorApagou"
				schema.Columns.Add(colvarFk_UtilizadorApagou)

				' The remaining columns from here on are plain nullable strings with no key flags.
				' Their properties pass values through without any null substitution.
				Dim colvarNIFProfessor As New TableSchema.TableColumn(schema)
				colvarNIFProfessor.ColumnName = "NIFProfessor"
				colvarNIFProfessor.DataType = DbType.String
				colvarNIFProfessor.MaxLength = 0
				colvarNIFProfessor.AutoIncrement = False
				colvarNIFProfessor.IsNullable = True
				colvarNIFProfessor.IsPrimaryKey = False
				colvarNIFProfessor.IsForeignKey = False
				colvarNIFProfessor.IsReadOnly = False
				schema.Columns.Add(colvarNIFProfessor)

				Dim colvarNomeDestinatario As New TableSchema.TableColumn(schema)
				colvarNomeDestinatario.ColumnName = "NomeDestinatario"
				colvarNomeDestinatario.DataType = DbType.String
				colvarNomeDestinatario.MaxLength = 0
				colvarNomeDestinatario.AutoIncrement = False
				colvarNomeDestinatario.IsNullable = True
				colvarNomeDestinatario.IsPrimaryKey = False
				colvarNomeDestinatario.IsForeignKey = False
				colvarNomeDestinatario.IsReadOnly = False
				schema.Columns.Add(colvarNomeDestinatario)

				Dim colvarPrograma As New TableSchema.TableColumn(schema)
				colvarPrograma.ColumnName = "Programa"
				colvarPrograma.DataType = DbType.String
				colvarPrograma.MaxLength = 0
				colvarPrograma.AutoIncrement = False
				colvarPrograma.IsNullable = True
				colvarPrograma.IsPrimaryKey = False
				colvarPrograma.IsForeignKey = False
				colvarPrograma.IsReadOnly = False
				schema.Columns.Add(colvarPrograma)

				Dim colvarTextoEmail As New TableSchema.TableColumn(schema)
				colvarTextoEmail.ColumnName = "TextoEmail"
				colvarTextoEmail.DataType = DbType.String
				colvarTextoEmail.MaxLength = 0
				colvarTextoEmail.AutoIncrement = False
				colvarTextoEmail.IsNullable = True
				colvarTextoEmail.IsPrimaryKey = False
				colvarTextoEmail.IsForeignKey = False
				colvarTextoEmail.IsReadOnly = False
				schema.Columns.Add(colvarTextoEmail)

				Dim colvarTipoUtilizador As New TableSchema.TableColumn(schema)
				colvarTipoUtilizador.ColumnName = "TipoUtilizador"
				colvarTipoUtilizador.DataType = DbType.String
				colvarTipoUtilizador.MaxLength = 0
				colvarTipoUtilizador.AutoIncrement = False
				colvarTipoUtilizador.IsNullable = True
				colvarTipoUtilizador.IsPrimaryKey = False
				colvarTipoUtilizador.IsForeignKey = False
				colvarTipoUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarTipoUtilizador)

				Dim colvarTipoUtilizadorApagou As New TableSchema.TableColumn(schema)
				colvarTipoUtilizadorApagou.ColumnName = "TipoUtilizadorApagou"
				colvarTipoUtilizadorApagou.DataType = DbType.String
				colvarTipoUtilizadorApagou.MaxLength = 0
				colvarTipoUtilizadorApagou.AutoIncrement = False
				colvarTipoUtilizadorApagou.IsNullable = True
				colvarTipoUtilizadorApagou.IsPrimaryKey = False
				colvarTipoUtilizadorApagou.IsForeignKey = False
				colvarTipoUtilizadorApagou.IsReadOnly = False
				schema.Columns.Add(colvarTipoUtilizadorApagou)

				' From here on, the Schema getter returns this instance instead of calling
				' SetSQLProps again.
				BaseSchema = schema
				' Registered under the table name "E_EmailApagado", the same name the
				' TableSchema.Table was created with.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("E_EmailApagado", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a Query over E_EmailApagado. Going through Schema guarantees the column list
		''' exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EmailApagado")> _
		Public Property Pk_EmailApagado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EmailApagado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EmailApagado, value)
			End Set
		End Property

		<XmlAttribute("Anexos")> _
		Public Property Anexos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Anexos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Anexos, value)
			End Set
		End Property

		<XmlAttribute("Assunto")> _
		Public Property Assunto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Assunto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Assunto, value)
			End Set
		End Property

		<XmlAttribute("DataEnvio")> _
		Public Property DataEnvio() As DateTime
			Get
				' NULL is read as 1 January 1900. For example, a row whose DataEnvio is NULL
				' returns New DateTime(1900, 1, 1), which cannot be told apart from a stored
				' 1900-01-01. Use DataEnvioHasValue to distinguish the two.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' The setter always writes a non-null DateTime. The only way to store NULL through
				' this class is DataEnvioHasValue = False.
				SetColumnValue(Columns.DataEnvio, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this helper out of XML output. Only the DataEnvio attribute is
		''' serialised, and it carries the 1900-01-01 substitute when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEnvioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True on a NULL column writes 1900-01-01, the
				' same value the getter would show. True on a column that already holds a date
				' leaves that date unchanged, so setting True twice is harmless.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEnvio)
				If Not value Then
					SetColumnValue(Columns.DataEnvio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEnvio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("EmailDe")> _
		Public Property EmailDe() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailDe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailDe, value)
			End Set
		End Property

		<XmlAttribute("EmailPara")> _
		Public Property EmailPara() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailPara)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailPara, value)
			End Set
		End Property

		<XmlAttribute("EnderecoIP")> _
		Public Property EnderecoIP() As String
			Get
				Return GetColumnValue(Of String)(Columns.EnderecoIP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EnderecoIP, value)
			End Set
		End Property

		<XmlAttribute("EnderecoIPApagou")> _
		Public Property EnderecoIPApagou() As String
			Get
				Return GetColumnValue(Of String)(Columns.EnderecoIPApagou)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EnderecoIPApagou, value)
			End Set
		End Property

		<XmlAttribute("EnvioComSucesso")> _
		Public Property EnvioComSucesso() As Boolean
			Get
				' NULL is reported as False. A row with EnvioComSucesso NULL and one storing False
				' look identical here, which is why EnvioComSucessoHasValue exists.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Assigning False stores an actual False rather than NULL. Use
				' EnvioComSucessoHasValue = False to clear the column.
				SetColumnValue(Columns.EnvioComSucesso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EnvioComSucessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True fills a NULL column with False. An
				' existing True or False is left as it is.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso)
				If Not value Then
					SetColumnValue(Columns.EnvioComSucesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnvioComSucesso, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EmailEnviado")> _
		Public Property Fk_EmailEnviado() As Integer
			Get
				' NULL becomes 0. For example, an email row with no FK_EmailEnviado reads
				' Fk_EmailEnviado = 0, so callers must check Fk_EmailEnviadoHasValue rather than
				' treat 0 as a key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EmailEnviado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writing 0 stores the integer 0, not NULL. To unlink the foreign key, set
				' Fk_EmailEnviadoHasValue to False.
				SetColumnValue(Columns.Fk_EmailEnviado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EmailEnviadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EmailEnviado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True on a NULL column stores 0, and True on an
				' existing key keeps that key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EmailEnviado)
				If Not value Then
					SetColumnValue(Columns.Fk_EmailEnviado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EmailEnviado, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' NULL becomes 0, with the same convention as every other foreign-key property in
				' this class.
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

		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True on a NULL column writes 0. An existing FK_Professor
				' value is preserved.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' NULL is reported as 0. Fk_TurmaHasValue tells a missing value apart from a
				' stored 0.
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

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column. True on a NULL column stores 0 and otherwise changes
				' nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				' NULL is reported as 0. Fk_UtilizadorHasValue tells whether a user is really
				' linked.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when the column is currently NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_UtilizadorApagou")> _
		Public Property Fk_UtilizadorApagou() As Integer
			Get
				' NULL is reported as 0. Fk_UtilizadorApagouHasValue shows whether a deleting user
				' is actually recorded.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UtilizadorApagou)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_UtilizadorApagou, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_UtilizadorApagouHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UtilizadorApagou) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True on a NULL column stores 0, and an existing
				' value is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_UtilizadorApagou)
				If Not value Then
					SetColumnValue(Columns.Fk_UtilizadorApagou, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_UtilizadorApagou, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NIFProfessor")> _
		Public Property NIFProfessor() As String
			Get
				' String columns need no HasValue companion, because the property type is a
				' reference type and is passed straight to and from GetColumnValue and
				' SetColumnValue.
				Return GetColumnValue(Of String)(Columns.NIFProfessor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFProfessor, value)
			End Set
		End Property

		<XmlAttribute("NomeDestinatario")> _
		Public Property NomeDestinatario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDestinatario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDestinatario, value)
			End Set
		End Property

		<XmlAttribute("Programa")> _
		Public Property Programa() As String
			Get
				Return GetColumnValue(Of String)(Columns.Programa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Programa, value)
			End Set
		End Property

		<XmlAttribute("TextoEmail")> _
		Public Property TextoEmail() As String
			Get
				' TextoEmail is stored with MaxLength 0 in the schema like every string column
				' here, so this class itself imposes no length check before saving.
				Return GetColumnValue(Of String)(Columns.TextoEmail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TextoEmail, value)
			End Set
		End Property

		<XmlAttribute("TipoUtilizador")> _
		Public Property TipoUtilizador() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoUtilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoUtilizador, value)
			End Set
		End Property

		<XmlAttribute("TipoUtilizadorApagou")> _
		Public Property TipoUtilizadorApagou() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoUtilizadorApagou)
			End Get
			Set(ByVal value As String)
				' This is the last property. It pairs with TipoUtilizadorApagouColumn at position
				' 19, the final column added in GetTableSchema.
				SetColumnValue(Columns.TipoUtilizadorApagou, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first Add in GetTableSchema. All of these accessors depend on
		''' that order rather than on the column name.
		''' </summary>
		Public Shared ReadOnly Property Pk_EmailApagadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnexosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataEnvioColumn() As TableSchema.TableColumn
			Get
				' Position 3 is DataEnvio because Anexos and Assunto were added at positions 1 and
				' 2.
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EmailDeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EmailParaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EnderecoIPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EnderecoIPApagouColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property EnvioComSucessoColumn() As TableSchema.TableColumn
			Get
				' Position 8 is EnvioComSucesso. Positions 9 to 13 that follow are the five
				' foreign-key columns, in the order they were added.
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EmailEnviadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorApagouColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property NIFProfessorColumn() As TableSchema.TableColumn
			Get
				' Position 14 is NIFProfessor, the first of the plain string columns that follow
				' the foreign keys.
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property NomeDestinatarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property ProgramaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property TextoEmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property TipoUtilizadorApagouColumn() As TableSchema.TableColumn
			Get
				' Position 19 is the last entry. Adding a new column at the end of GetTableSchema
				' would take position 20 and leave these indexes valid.
				Return Schema.Columns(19)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the names used by every property to read and write values. Each string must
		''' equal the ColumnName given in GetTableSchema, or GetColumnValue and SetColumnValue will
		''' address a column that the schema does not define.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EmailApagado As String = "PK_EmailApagado"
			Public Shared Anexos As String = "Anexos"
			Public Shared Assunto As String = "Assunto"
			Public Shared DataEnvio As String = "DataEnvio"
			Public Shared EmailDe As String = "EmailDe"
			Public Shared EmailPara As String = "EmailPara"
			Public Shared EnderecoIP As String = "EnderecoIP"
			Public Shared EnderecoIPApagou As String = "EnderecoIPApagou"
			Public Shared EnvioComSucesso As String = "EnvioComSucesso"
			''' <summary>
			''' The stored names keep the upper-case "FK_" prefix used in GetTableSchema, while the
			''' field and property names use "Fk_". The string, not the field name, is what reaches
			''' the schema.
			''' </summary>
			Public Shared Fk_EmailEnviado As String = "FK_EmailEnviado"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
			Public Shared Fk_UtilizadorApagou As String = "FK_UtilizadorApagou"
			Public Shared NIFProfessor As String = "NIFProfessor"
			Public Shared NomeDestinatario As String = "NomeDestinatario"
			Public Shared Programa As String = "Programa"
			Public Shared TextoEmail As String = "TextoEmail"
			Public Shared TipoUtilizador As String = "TipoUtilizador"
			Public Shared TipoUtilizadorApagou As String = "TipoUtilizadorApagou"
		End Structure
#End Region
	End Class
End Namespace
