Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_NotificacaoProfessor table.
	''' </summary>
	<Serializable()> _
	Public Partial Class NotificacaoProfessor
		Inherits ActiveRecord(Of NotificacaoProfessor)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is built first so that the column names
		''' used by SetDefaults can be resolved. The in-code defaults are then applied, and MarkNew
		''' flags the instance as new, so that a save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This new-record constructor skips InitSetDefaults. When useDatabaseDefaults is True, the
		''' base ForceDefaults runs in its place. When it is False, no defaults of either kind are
		''' applied before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the default constructor and both loading constructors a single defaults step that
		''' calls the base SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. The defaults set just before are overwritten by
		''' whatever LoadByKey reads, and MarkNew is not called because the record comes from the
		''' table.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record that matches one column value. columnName should be one of the Columns
		''' strings, for example Columns.NIFProfessor, so that it matches a name registered in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point called at the start of every constructor and by Schema, so the table
		''' definition exists before any column value is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. CreateQuery and every typed column accessor go
		''' through this property, so they work even before any instance has been constructed.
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
		''' Builds the column metadata for P_NotificacaoProfessor on the
		''' SubSonicProviderIdentificacao provider, in the dbo schema.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Once IsSchemaInitialized is true, later calls skip the whole body, so the definition
			' is built only on the first call in the process.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_NotificacaoProfessor", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and that order is the index used by the
				' Typed Columns region. PK_NotificacaoProfessor is index 0 and
				' NIFProfessorDestinatario is index 12, so inserting or moving an Add here shifts
				' every typed accessor after it.
				Dim colvarPk_NotificacaoProfessor As New TableSchema.TableColumn(schema)
				colvarPk_NotificacaoProfessor.ColumnName = "PK_NotificacaoProfessor"
				colvarPk_NotificacaoProfessor.DataType = DbType.Int32
				colvarPk_NotificacaoProfessor.MaxLength = 0
				' The key is marked auto-increment and not nullable, so its value is left for the
				' database to generate.
				colvarPk_NotificacaoProfessor.AutoIncrement = True
				colvarPk_NotificacaoProfessor.IsNullable = False
				colvarPk_NotificacaoProfessor.IsPrimaryKey = True
				colvarPk_NotificacaoProfessor.IsForeignKey = False
				colvarPk_NotificacaoProfessor.IsReadOnly = False
				schema.Columns.Add(colvarPk_NotificacaoProfessor)

				' Apagado and ApagadoDestinatario, the next column, are separate nullable Boolean
				' columns, and the properties below read NULL in either one as False.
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

				Dim colvarApagadoDestinatario As New TableSchema.TableColumn(schema)
				colvarApagadoDestinatario.ColumnName = "ApagadoDestinatario"
				colvarApagadoDestinatario.DataType = DbType.Boolean
				colvarApagadoDestinatario.MaxLength = 0
				colvarApagadoDestinatario.AutoIncrement = False
				colvarApagadoDestinatario.IsNullable = True
				colvarApagadoDestinatario.IsPrimaryKey = False
				colvarApagadoDestinatario.IsForeignKey = False
				colvarApagadoDestinatario.IsReadOnly = False
				schema.Columns.Add(colvarApagadoDestinatario)

				Dim colvarAssunto As New TableSchema.TableColumn(schema)
				colvarAssunto.ColumnName = "Assunto"
				colvarAssunto.DataType = DbType.String
				' Assunto and Notificacao both allow 8000 characters. The MaxLength of 0 on the
				' non-string columns means no length limit applies to them.
				colvarAssunto.MaxLength = 8000
				colvarAssunto.AutoIncrement = False
				colvarAssunto.IsNullable = True
				colvarAssunto.IsPrimaryKey = False
				colvarAssunto.IsForeignKey = False
				colvarAssunto.IsReadOnly = False
				schema.Columns.Add(colvarAssunto)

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

				' The four FK_ columns are nullable Int32 columns marked IsForeignKey False, like
				' every other column in this table, so this schema records no link from them to
				' other tables.
				Dim colvarFk_ProfessorAlunos As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorAlunos.ColumnName = "FK_ProfessorAlunos"
				colvarFk_ProfessorAlunos.DataType = DbType.Int32
				colvarFk_ProfessorAlunos.MaxLength = 0
				colvarFk_ProfessorAlunos.AutoIncrement = False
				colvarFk_ProfessorAlunos.IsNullable = True
				colvarFk_ProfessorAlunos.IsPrimaryKey = False
				colvarFk_ProfessorAlunos.IsForeignKey = False
				colvarFk_ProfessorAlunos.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorAlunos)

				Dim colvarFk_ProfessorDestinatarioAlunos As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDestinatarioAlunos.ColumnName = "FK_ProfessorDestinatarioAlunos"
				colvarFk_ProfessorDestinatarioAlunos.DataType = DbType.Int32
				colvarFk_ProfessorDestinatarioAlunos.MaxLength = 0
				colvarFk_ProfessorDestinatarioAlunos.AutoIncrement = False
				colvarFk_ProfessorDestinatarioAlunos.IsNullable = True
				colvarFk_ProfessorDestinatarioAlunos.IsPrimaryKey = False
				colvarFk_ProfessorDestinatarioAlunos.IsForeignKey = False
				colvarFk_ProfessorDestinatarioAlunos.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorDestinatarioAlunos)

				Dim colvarFk_ProfessorDestinatarioProfissional As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDestinatarioProfissional.ColumnName = "FK_ProfessorDestinatarioProfissional"
				colvarFk_ProfessorDestinatarioProfissional.DataType = DbType.Int32
				colvarFk_ProfessorDestinatarioProfissional.MaxLength = 0
				colvarFk_ProfessorDestinatarioProfissional.AutoIncrement = False
				colvarFk_ProfessorDestinatarioProfissional.IsNullable = True
				colvarFk_ProfessorDestinatarioProfissional.IsPrimaryKey = False
				colvarFk_ProfessorDestinatarioProfissional.IsForeignKey = False
				colvarFk_ProfessorDestinatarioProfissional.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorDestinatarioProfissional)

				Dim colvarFk_ProfessorProfissional As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorProfissional.ColumnName = "FK_ProfessorProfissional"
				colvarFk_ProfessorProfissional.DataType = DbType.Int32
				colvarFk_ProfessorProfissional.MaxLength = 0
				colvarFk_ProfessorProfissional.AutoIncrement = False
				colvarFk_ProfessorProfissional.IsNullable = True
				colvarFk_ProfessorProfissional.IsPrimaryKey = False
				colvarFk_ProfessorProfissional.IsForeignKey = False
				colvarFk_ProfessorProfissional.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorProfissional)

				Dim colvarNotificacao As New TableSchema.TableColumn(schema)
				colvarNotificacao.ColumnName = "Notificacao"
				colvarNotificacao.DataType = DbType.String
				colvarNotificacao.MaxLength = 8000
				colvarNotificacao.AutoIncrement = False
				colvarNotificacao.IsNullable = True
				colvarNotificacao.IsPrimaryKey = False
				colvarNotificacao.IsForeignKey = False
				colvarNotificacao.IsReadOnly = False
				schema.Columns.Add(colvarNotificacao)

				' Hora is held as text of at most 50 characters, apart from the DateTime column
				' Data, so no time value is parsed or checked here.
				Dim colvarHora As New TableSchema.TableColumn(schema)
				colvarHora.ColumnName = "Hora"
				colvarHora.DataType = DbType.String
				colvarHora.MaxLength = 50
				colvarHora.AutoIncrement = False
				colvarHora.IsNullable = True
				colvarHora.IsPrimaryKey = False
				colvarHora.IsForeignKey = False
				colvarHora.IsReadOnly = False
				schema.Columns.Add(colvarHora)

				' NIFProfessor and NIFProfessorDestinatario are strings of up to 100 characters,
				' not numbers, so they are compared and stored as text.
				Dim colvarNIFProfessor As New TableSchema.TableColumn(schema)
				colvarNIFProfessor.ColumnName = "NIFProfessor"
				colvarNIFProfessor.DataType = DbType.String
				colvarNIFProfessor.MaxLength = 100
				colvarNIFProfessor.AutoIncrement = False
				colvarNIFProfessor.IsNullable = True
				colvarNIFProfessor.IsPrimaryKey = False
				colvarNIFProfessor.IsForeignKey = False
				colvarNIFProfessor.IsReadOnly = False
				schema.Columns.Add(colvarNIFProfessor)

				Dim colvarNIFProfessorDestinatario As New TableSchema.TableColumn(schema)
				colvarNIFProfessorDestinatario.ColumnName = "NIFProfessorDestinatario"
				colvarNIFProfessorDestinatario.DataType = DbType.String
				colvarNIFProfessorDestinatario.MaxLength = 100
				colvarNIFProfessorDestinatario.AutoIncrement = False
				colvarNIFProfessorDestinatario.IsNullable = True
				colvarNIFProfessorDestinatario.IsPrimaryKey = False
				colvarNIFProfessorDestinatario.IsForeignKey = False
				colvarNIFProfessorDestinatario.IsReadOnly = False
				schema.Columns.Add(colvarNIFProfessorDestinatario)

				' Assigning BaseSchema here makes later Schema calls return at once. The provider
				' also receives the same table under the name P_NotificacaoProfessor.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("P_NotificacaoProfessor", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query over this table. It goes through Schema rather than BaseSchema, which
		''' makes sure the definition is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The primary key is read as a plain Integer with no NULL handling, because the column is
		''' declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_NotificacaoProfessor")> _
		Public Property Pk_NotificacaoProfessor() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_NotificacaoProfessor)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_NotificacaoProfessor, value)
			End Set
		End Property

		<XmlAttribute("Apagado")> _
		Public Property Apagado() As Boolean
			Get
				' NULL reads back as False, so this property cannot tell an unset flag from a
				' stored False. ApagadoHasValue tells the two apart.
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

		''' <summary>
		''' Reports and controls whether Apagado is NULL. It is excluded from XML, so only the flag
		''' itself is serialized.
		''' </summary>
		<XmlIgnore()> _
		Public Property ApagadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Apagado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Apagado)
				' Setting False stores Nothing, which makes the column NULL. Setting True acts
				' only when the column is NULL, and then stores False. For example, NULL with
				' HasValue = True becomes False, while a stored True with HasValue = True stays
				' True.
				If Not value Then
					SetColumnValue(Columns.Apagado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Apagado, False)
				End If
			End Set
		End Property

		<XmlAttribute("ApagadoDestinatario")> _
		Public Property ApagadoDestinatario() As Boolean
			Get
				' Uses the same NULL-to-False rule as Apagado, with ApagadoDestinatarioHasValue as
				' the test for NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ApagadoDestinatario)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ApagadoDestinatario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ApagadoDestinatarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ApagadoDestinatario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rules as ApagadoHasValue. False clears the column to NULL, and
				' True fills a NULL with False while leaving any stored value alone.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ApagadoDestinatario)
				If Not value Then
					SetColumnValue(Columns.ApagadoDestinatario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ApagadoDestinatario, False)
				End If
			End Set
		End Property

		<XmlAttribute("Assunto")> _
		Public Property Assunto() As String
			Get
				' String columns are returned as stored, with no substitute value for NULL, unlike
				' the value-type properties in this class.
				Return GetColumnValue(Of String)(Columns.Assunto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Assunto, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A NULL Data reads back as the fixed sentinel DateTime constructed below, never
				' as Nothing. Use DataHasValue to detect a missing date, because a stored value
				' equal to the sentinel looks the same.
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

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning HasValue on while the column is NULL writes the same sentinel that the
				' getter returns. The visible Data value therefore stays the same, but the column
				' stops being NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorAlunos")> _
		Public Property Fk_ProfessorAlunos() As Integer
			Get
				' NULL maps to 0, so a 0 from this getter means either no value or a stored 0.
				' Fk_ProfessorAlunosHasValue separates the two cases.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAlunos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorAlunos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorAlunosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAlunos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True stores 0 only when the column is NULL, and
				' a column that already holds a number is left unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAlunos)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorAlunos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorAlunos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorDestinatarioAlunos")> _
		Public Property Fk_ProfessorDestinatarioAlunos() As Integer
			Get
				' Uses the same NULL-to-0 mapping as Fk_ProfessorAlunos, with
				' Fk_ProfessorDestinatarioAlunosHasValue as the NULL test.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioAlunos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDestinatarioAlunos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorDestinatarioAlunosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioAlunos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as the other HasValue setters. With HasValue = True on NULL the
				' column becomes 0, and with HasValue = False it becomes NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioAlunos)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDestinatarioAlunos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDestinatarioAlunos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorDestinatarioProfissional")> _
		Public Property Fk_ProfessorDestinatarioProfissional() As Integer
			Get
				' A NULL FK_ProfessorDestinatarioProfissional reads as 0. Check the matching
				' HasValue property before treating 0 as a real key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioProfissional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDestinatarioProfissional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorDestinatarioProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioProfissional)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDestinatarioProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDestinatarioProfissional, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorProfissional")> _
		Public Property Fk_ProfessorProfissional() As Integer
			Get
				' Same NULL-to-0 rule, with Fk_ProfessorProfissionalHasValue as the NULL test.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProfissional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorProfissional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorProfissionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProfissional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only over a NULL, so an existing value such as
				' 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProfissional)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorProfissional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorProfissional, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Notificacao")> _
		Public Property Notificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Notificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Notificacao, value)
			End Set
		End Property

		<XmlAttribute("Hora")> _
		Public Property Hora() As String
			Get
				' Hora returns the stored text as it is, with no conversion to or from the Data
				' column.
				Return GetColumnValue(Of String)(Columns.Hora)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Hora, value)
			End Set
		End Property

		<XmlAttribute("NIFProfessor")> _
		Public Property NIFProfessor() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFProfessor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFProfessor, value)
			End Set
		End Property

		<XmlAttribute("NIFProfessorDestinatario")> _
		Public Property NIFProfessorDestinatario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFProfessorDestinatario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NIFProfessorDestinatario, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor here is bound by position in the Columns collection. This one, index
		''' 0, returns the key column only while the Add order in GetTableSchema stays unchanged.
		''' </summary>
		Public Shared ReadOnly Property Pk_NotificacaoProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ApagadoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ApagadoDestinatarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the sixth Add in GetTableSchema, which is FK_ProfessorAlunos.
		''' </summary>
		Public Shared ReadOnly Property Fk_ProfessorAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDestinatarioAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDestinatarioProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property NotificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is the eleventh Add, which is Hora.
		''' </summary>
		Public Shared ReadOnly Property HoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NIFProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is the last of the thirteen columns added, and the highest index this table
		''' defines.
		''' </summary>
		Public Shared ReadOnly Property NIFProfessorDestinatarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings that every property passes as its key to GetColumnValue
		''' and SetColumnValue. Each string must equal a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The field names use Pk_ and Fk_, but the values keep the table's PK_ and FK_
			''' spelling, and it is the values that lookups must match.
			''' </summary>
			Public Shared Pk_NotificacaoProfessor As String = "PK_NotificacaoProfessor"
			Public Shared Apagado As String = "Apagado"
			Public Shared ApagadoDestinatario As String = "ApagadoDestinatario"
			Public Shared Assunto As String = "Assunto"
			Public Shared Data As String = "Data"
			Public Shared Fk_ProfessorAlunos As String = "FK_ProfessorAlunos"
			Public Shared Fk_ProfessorDestinatarioAlunos As String = "FK_ProfessorDestinatarioAlunos"
			Public Shared Fk_ProfessorDestinatarioProfissional As String = "FK_ProfessorDestinatarioProfissional"
			Public Shared Fk_ProfessorProfissional As String = "FK_ProfessorProfissional"
			Public Shared Notificacao As String = "Notificacao"
			Public Shared Hora As String = "Hora"
			Public Shared NIFProfessor As String = "NIFProfessor"
			Public Shared NIFProfessorDestinatario As String = "NIFProfessorDestinatario"
		End Structure
#End Region
	End Class
End Namespace
