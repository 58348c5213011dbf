' Maps one row of the P_NotificacaoApagadaProfessorLog table, in the dbo schema of the
' "SubSonicProviderIdentificacao" provider, onto a SubSonic ActiveRecord object. GetTableSchema
' builds the shared table description once and registers it with the provider. Every constructor,
' the Schema property, CreateQuery and the typed column accessors then reuse that description.
' Instance properties read and write row values by the column names held in the Columns structure,
' and nullable integer and date columns also get a companion HasValue flag. The shared Insert and
' Update build a fresh instance from their arguments and save it under the current web or thread
' user name.
Imports SubSonic
Imports System.Xml.Serialization


Namespace DALIDENT

	''' <summary>
	''' ActiveRecord class which wraps the P_NotificacaoApagadaProfessorLog table.
	''' </summary>
	<Serializable()> _
    Public Class NotificacaoApagadaProfessorLog
        Inherits ActiveRecord(Of NotificacaoApagadaProfessorLog)

		#Region ".ctors and Default Settings"
		
		''' <summary>
		''' Applies the base class defaults through SetDefaults. The parameterless and loading
		''' constructors call it, while the Boolean constructor uses ForceDefaults only when asked.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults
		End Sub


		''' <summary>
		''' Unlike the parameterless constructor, passing False here applies no defaults at all, and
		''' True calls ForceDefaults instead of SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
            ' The schema must exist before defaults are applied or the record is marked, because
            ' both work on the registered columns.
            SetSQLProps()
			If useDatabaseDefaults = True Then
				ForceDefaults()
			End If
			' Marking the record new is what separates this path from Update, which sets IsNew to
			' false before saving.
			MarkNew()
		End Sub
		
		''' <summary>
		''' Initializes a new instance of the <see cref="NotificacaoApagadaProfessorLog"/> class.
		''' </summary>
		Public Sub New()
			' Builds the schema, then applies the defaults, then marks the record new. A later
			' Save therefore treats the object as a row that isn't yet stored.
			SetSQLProps()
            InitSetDefaults()
            MarkNew()
		End Sub
		
		''' <summary>
		''' Loads the row whose primary key equals keyID. Defaults are set before the load, so any
		''' column the load fills ends up with the stored value rather than the default.
		''' </summary>
		Public Sub New(keyID As Object)
			SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
		End Sub
		
		''' <summary>
		''' Loads by an arbitrary column. columnName is a database name such as Columns.Ip, which is
		''' "IP", not the property name.
		''' </summary>
		Public Sub New(columnName As String, columnValue As Object)
			SetSQLProps()
            InitSetDefaults()
            LoadByParam(columnName, columnValue)
		End Sub
		
		''' <summary>
		''' Delegates to GetTableSchema. Each constructor calls it first, and Schema calls it
		''' lazily, so the schema is ready however the class is first used.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub

		#End Region
		
		#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing. Shared callers such
		''' as CreateQuery and the typed column properties can therefore run before any instance
		''' exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If (BaseSchema Is Nothing) Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property
		
		''' <summary>
		''' Guarded by IsSchemaInitialized, so repeated construction doesn't rebuild or re-register
		''' the table. It adds 16 columns in a fixed order, and that order is relied on by the typed
		''' column properties, which fetch columns by index 0 to 15.
		''' </summary>
		Private Shared Sub GetTableSchema()           
			If (Not IsSchemaInitialized) Then
				'Schema declaration
				Dim schemaTable As TableSchema.Table = New TableSchema.Table("P_NotificacaoApagadaProfessorLog", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				' Starts with an empty column collection, so the Add calls below decide both the
				' set of columns and their positions.
				schemaTable.Columns = New TableSchema.TableColumnCollection()
                schemaTable.SchemaName = "dbo"
				'columns
				
				Dim colvarPk_NotificacaoApagadaProfessorLog As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				' Position 0 is the only column declared as primary key. It's auto-increment and
				' non-nullable, which is why Insert never assigns it.
				colvarPk_NotificacaoApagadaProfessorLog.ColumnName = "PK_NotificacaoApagadaProfessorLog"
				colvarPk_NotificacaoApagadaProfessorLog.DataType = DbType.Int32
				' MaxLength is 0 for the numeric and date columns. Only the AnsiString columns
				' carry a real length here: 250, 100, 8000 or 50.
				colvarPk_NotificacaoApagadaProfessorLog.MaxLength = 0
				colvarPk_NotificacaoApagadaProfessorLog.AutoIncrement = true
				colvarPk_NotificacaoApagadaProfessorLog.IsNullable = false
				colvarPk_NotificacaoApagadaProfessorLog.IsPrimaryKey = true
				colvarPk_NotificacaoApagadaProfessorLog.IsForeignKey = false
				colvarPk_NotificacaoApagadaProfessorLog.IsReadOnly = false
				schemaTable.Columns.Add(colvarPk_NotificacaoApagadaProfessorLog)
				
				' Position 1 is a non-Unicode string of up to 250 characters and is nullable. Its
				' property returns Nothing for NULL, with no HasValue companion.
				Dim colvarUtilizador As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarUtilizador.ColumnName = "Utilizador"
				colvarUtilizador.DataType = DbType.AnsiString
				colvarUtilizador.MaxLength = 250
				colvarUtilizador.AutoIncrement = false
				colvarUtilizador.IsNullable = true
				colvarUtilizador.IsPrimaryKey = false
				colvarUtilizador.IsForeignKey = false
				colvarUtilizador.IsReadOnly = false
				schemaTable.Columns.Add(colvarUtilizador)
				
				' Position 2 is the database column "IP", although the property and the Columns
				' field are spelled Ip.
				Dim colvarIp As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarIp.ColumnName = "IP"
				colvarIp.DataType = DbType.AnsiString
				colvarIp.MaxLength = 100
				colvarIp.AutoIncrement = false
				colvarIp.IsNullable = true
				colvarIp.IsPrimaryKey = false
				colvarIp.IsForeignKey = false
				colvarIp.IsReadOnly = false
				schemaTable.Columns.Add(colvarIp)
				
				' Position 3 is the first of five nullable Int32 columns. Their properties turn
				' NULL into 0 and expose a HasValue flag for telling the two apart.
				Dim colvarFk_NotificacaoProfessor As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFk_NotificacaoProfessor.ColumnName = "FK_NotificacaoProfessor"
				colvarFk_NotificacaoProfessor.DataType = DbType.Int32
				colvarFk_NotificacaoProfessor.MaxLength = 0
				colvarFk_NotificacaoProfessor.AutoIncrement = false
				colvarFk_NotificacaoProfessor.IsNullable = true
				colvarFk_NotificacaoProfessor.IsPrimaryKey = false
				colvarFk_NotificacaoProfessor.IsForeignKey = false
				colvarFk_NotificacaoProfessor.IsReadOnly = false
				schemaTable.Columns.Add(colvarFk_NotificacaoProfessor)
				
				Dim colvarFk_ProfessorAlunos As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFk_ProfessorAlunos.ColumnName = "FK_ProfessorAlunos"
				colvarFk_ProfessorAlunos.DataType = DbType.Int32
				colvarFk_ProfessorAlunos.MaxLength = 0
				colvarFk_ProfessorAlunos.AutoIncrement = false
				colvarFk_ProfessorAlunos.IsNullable = true
				colvarFk_ProfessorAlunos.IsPrimaryKey = false
				colvarFk_ProfessorAlunos.IsForeignKey = false
				colvarFk_ProfessorAlunos.IsReadOnly = false
				schemaTable.Columns.Add(colvarFk_ProfessorAlunos)
				
				Dim colvarFk_ProfessorProfissional As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFk_ProfessorProfissional.ColumnName = "FK_ProfessorProfissional"
				colvarFk_ProfessorProfissional.DataType = DbType.Int32
				colvarFk_ProfessorProfissional.MaxLength = 0
				colvarFk_ProfessorProfissional.AutoIncrement = false
				colvarFk_ProfessorProfissional.IsNullable = true
				colvarFk_ProfessorProfissional.IsPrimaryKey = false
				colvarFk_ProfessorProfissional.IsForeignKey = false
				colvarFk_ProfessorProfissional.IsReadOnly = false
				schemaTable.Columns.Add(colvarFk_ProfessorProfissional)
				
				' Position 6 is a nullable string of up to 100 characters.
				' NIFProfessorDestinatario at position 12 has the same shape.
				Dim colvarNIFProfessor As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarNIFProfessor.ColumnName = "NIFProfessor"
				colvarNIFProfessor.DataType = DbType.AnsiString
				colvarNIFProfessor.MaxLength = 100
				colvarNIFProfessor.AutoIncrement = false
				colvarNIFProfessor.IsNullable = true
				colvarNIFProfessor.IsPrimaryKey = false
				colvarNIFProfessor.IsForeignKey = false
				colvarNIFProfessor.IsReadOnly = false
				schemaTable.Columns.Add(colvarNIFProfessor)
				
				' Position 7 is a nullable DateTime. Its property reports NULL as 1 January 1900.
				Dim colvarData As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = false
				colvarData.IsNullable = true
				colvarData.IsPrimaryKey = false
				colvarData.IsForeignKey = false
				colvarData.IsReadOnly = false
				schemaTable.Columns.Add(colvarData)
				
				' Assunto and Notificacao, at positions 8 and 9, are the widest columns at 8000
				' characters each.
				Dim colvarAssunto As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarAssunto.ColumnName = "Assunto"
				colvarAssunto.DataType = DbType.AnsiString
				colvarAssunto.MaxLength = 8000
				colvarAssunto.AutoIncrement = false
				colvarAssunto.IsNullable = true
				colvarAssunto.IsPrimaryKey = false
				colvarAssunto.IsForeignKey = false
				colvarAssunto.IsReadOnly = false
				schemaTable.Columns.Add(colvarAssunto)
				
				Dim colvarNotificacao As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarNotificacao.ColumnName = "Notificacao"
				colvarNotificacao.DataType = DbType.AnsiString
				colvarNotificacao.MaxLength = 8000
				colvarNotificacao.AutoIncrement = false
				colvarNotificacao.IsNullable = true
				colvarNotificacao.IsPrimaryKey = false
				colvarNotificacao.IsForeignKey = false
				colvarNotificacao.IsReadOnly = false
				schemaTable.Columns.Add(colvarNotificacao)
				
				Dim colvarFk_ProfessorDestinatarioAlunos As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFk_ProfessorDestinatarioAlunos.ColumnName = "FK_ProfessorDestinatarioAlunos"
				colvarFk_ProfessorDestinatarioAlunos.DataType = DbType.Int32
				colvarFk_ProfessorDestinatarioAlunos.MaxLength = 0
				colvarFk_ProfessorDestinatarioAlunos.AutoIncrement = false
				colvarFk_ProfessorDestinatarioAlunos.IsNullable = true
				colvarFk_ProfessorDestinatarioAlunos.IsPrimaryKey = false
				colvarFk_ProfessorDestinatarioAlunos.IsForeignKey = false
				colvarFk_ProfessorDestinatarioAlunos.IsReadOnly = false
				schemaTable.Columns.Add(colvarFk_ProfessorDestinatarioAlunos)
				
				Dim colvarFk_ProfessorDestinatarioProfissional As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFk_ProfessorDestinatarioProfissional.ColumnName = "FK_ProfessorDestinatarioProfissional"
				colvarFk_ProfessorDestinatarioProfissional.DataType = DbType.Int32
				colvarFk_ProfessorDestinatarioProfissional.MaxLength = 0
				colvarFk_ProfessorDestinatarioProfissional.AutoIncrement = false
				colvarFk_ProfessorDestinatarioProfissional.IsNullable = true
				colvarFk_ProfessorDestinatarioProfissional.IsPrimaryKey = false
				colvarFk_ProfessorDestinatarioProfissional.IsForeignKey = false
				colvarFk_ProfessorDestinatarioProfissional.IsReadOnly = false
				schemaTable.Columns.Add(colvarFk_ProfessorDestinatarioProfissional)
				
				Dim colvarNIFProfessorDestinatario As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarNIFProfessorDestinatario.ColumnName = "NIFProfessorDestinatario"
				colvarNIFProfessorDestinatario.DataType = DbType.AnsiString
				colvarNIFProfessorDestinatario.MaxLength = 100
				colvarNIFProfessorDestinatario.AutoIncrement = false
				colvarNIFProfessorDestinatario.IsNullable = true
				colvarNIFProfessorDestinatario.IsPrimaryKey = false
				colvarNIFProfessorDestinatario.IsForeignKey = false
				colvarNIFProfessorDestinatario.IsReadOnly = false
				schemaTable.Columns.Add(colvarNIFProfessorDestinatario)
				
				' Position 13 is stored as a string of up to 50 characters, separate from the
				' DateTime in Data.
				Dim colvarHora As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarHora.ColumnName = "Hora"
				colvarHora.DataType = DbType.AnsiString
				colvarHora.MaxLength = 50
				colvarHora.AutoIncrement = false
				colvarHora.IsNullable = true
				colvarHora.IsPrimaryKey = false
				colvarHora.IsForeignKey = false
				colvarHora.IsReadOnly = false
				schemaTable.Columns.Add(colvarHora)
				
				' Positions 14 and 15 hold the creation date and the creator. Insert and Update
				' write them from their arguments like any other column.
				Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = false
				colvarCreatedOn.IsNullable = true
				colvarCreatedOn.IsPrimaryKey = false
				colvarCreatedOn.IsForeignKey = false
				colvarCreatedOn.IsReadOnly = false
				schemaTable.Columns.Add(colvarCreatedOn)
				
				Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.AnsiString
				colvarCreatedBy.MaxLength = 50
				colvarCreatedBy.AutoIncrement = false
				colvarCreatedBy.IsNullable = true
				colvarCreatedBy.IsPrimaryKey = false
				colvarCreatedBy.IsForeignKey = false
				colvarCreatedBy.IsReadOnly = false
				schemaTable.Columns.Add(colvarCreatedBy)
				
				' Storing the table in BaseSchema makes Schema return it from now on. Registering
				' it under the same provider name used above lets that provider find the table by
				' name.
				BaseSchema = schemaTable
                'add this schema to the provider
                'so we can query it later
                DataService.Providers("SubSonicProviderIdentificacao").AddSchema("P_NotificacaoApagadaProfessorLog", schemaTable)
			End If
		End Sub
		
		#Region "Query Accessor"
		''' <summary>
		''' Goes through Schema rather than BaseSchema, so a query can be created even if the schema
		''' hasn't been built yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
		#End Region
		
		#End Region	
		
		#Region "Props"
		
		''' <summary>
		''' Reads the key as a plain Integer. Unlike the nullable columns, it has no HasValue
		''' companion.
		''' </summary>
		<XmlAttribute("Pk_NotificacaoApagadaProfessorLog")> _
		Public Property Pk_NotificacaoApagadaProfessorLog As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_NotificacaoApagadaProfessorLog)
			End Get
			Set(value As Integer)
				SetColumnValue(Columns.Pk_NotificacaoApagadaProfessorLog, value)
			End Set
		End Property
		
		<XmlAttribute("Utilizador")> _
		Public Property Utilizador As String
			Get
				Return GetColumnValue(Of String)(Columns.Utilizador)
			End Get
			Set(value As String)
				SetColumnValue(Columns.Utilizador, value)
			End Set
		End Property
		
		<XmlAttribute("Ip")> _
		Public Property Ip As String
			Get
				Return GetColumnValue(Of String)(Columns.Ip)
			End Get
			Set(value As String)
				SetColumnValue(Columns.Ip, value)
			End Set
		End Property
		
		<XmlAttribute("Fk_NotificacaoProfessor")> _
		Public Property Fk_NotificacaoProfessor As Integer
			Get
				' Reads the column as a nullable integer and returns 0 when it's NULL. A stored 0
				' and a NULL therefore look the same here, and only
				' Fk_NotificacaoProfessorHasValue tells them apart.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NotificacaoProfessor)
				If Not temp.HasValue Then
					Return 0
				End If
				Return temp.Value
			End Get
			Set(value As Integer)
				' Always writes a number. Setting this property can't make the column NULL, so use
				' the HasValue property for that.
				SetColumnValue(Columns.Fk_NotificacaoProfessor, value)
			End Set
		End Property
		
		''' <summary>
		''' Excluded from XML because it only reflects whether Fk_NotificacaoProfessor is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NotificacaoProfessorHasValue As Boolean
			Get
				' Comparing the nullable to Nothing is true only when the column actually holds a
				' value, including 0.
				If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NotificacaoProfessor) IsNot Nothing Then
					Return True
				Else
					Return False
				End If
			End Get
			Set(value As Boolean)
				' The current value is read first, so the True branch can tell whether the column
				' is already set.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NotificacaoProfessor)
				' False clears the column to NULL. True writes 0 only when the column is NULL and
				' otherwise keeps the existing value. For example, 7 with True stays 7, and NULL
				' with True becomes 0.
				If Not value Then
					SetColumnValue(Columns.Fk_NotificacaoProfessor, Nothing)
				ElseIf value And Not temp.HasValue Then
					SetColumnValue(Columns.Fk_NotificacaoProfessor, 0)
				End If
			End Set
		End Property

		
		<XmlAttribute("Fk_ProfessorAlunos")> _
		Public Property Fk_ProfessorAlunos As Integer
			Get
				' Same NULL-to-0 mapping as Fk_NotificacaoProfessor, for the column at position 4.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAlunos)
				If Not temp.HasValue Then
					Return 0
				End If
				Return temp.Value
			End Get
			Set(value As Integer)
				SetColumnValue(Columns.Fk_ProfessorAlunos, value)
			End Set
		End Property
		
		<XmlIgnore()> _
		Public Property Fk_ProfessorAlunosHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAlunos) IsNot Nothing Then
					Return True
				Else
					Return False
				End If
			End Get
			Set(value As Boolean)
				' Same rules as Fk_NotificacaoProfessorHasValue: False stores NULL, and True
				' stores 0 only if the column is currently NULL.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAlunos)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorAlunos, Nothing)
				ElseIf value And Not temp.HasValue Then
					SetColumnValue(Columns.Fk_ProfessorAlunos, 0)
				End If
			End Set
		End Property

		
		<XmlAttribute("Fk_ProfessorProfissional")> _
		Public Property Fk_ProfessorProfissional As Integer
			Get
				' NULL is returned as 0, so check Fk_ProfessorProfissionalHasValue when 0 could be
				' a real value.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProfissional)
				If Not temp.HasValue Then
					Return 0
				End If
				Return temp.Value
			End Get
			Set(value As Integer)
				SetColumnValue(Columns.Fk_ProfessorProfissional, value)
			End Set
		End Property
		
		<XmlIgnore()> _
		Public Property Fk_ProfessorProfissionalHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProfissional) IsNot Nothing Then
					Return True
				Else
					Return False
				End If
			End Get
			Set(value As Boolean)
				' False stores NULL, and True fills in 0 only when no value is present.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProfissional)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorProfissional, Nothing)
				ElseIf value And Not temp.HasValue Then
					SetColumnValue(Columns.Fk_ProfessorProfissional, 0)
				End If
			End Set
		End Property

		
		<XmlAttribute("NIFProfessor")> _
		Public Property NIFProfessor As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFProfessor)
			End Get
			Set(value As String)
				SetColumnValue(Columns.NIFProfessor, value)
			End Set
		End Property
		
		<XmlAttribute("Data")> _
		Public Property Data As Date
			Get
				' Returns 1 January 1900 when the column is NULL, so callers see a fixed early
				' date instead of an exception or DateTime.MinValue.
				Dim temp As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not temp.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return temp.Value
			End Get
			Set(value As Date)
				' Writes the given date as is. Passing 1 January 1900 stores a real value, which
				' DataHasValue then reports as True.
				SetColumnValue(Columns.Data, value)
			End Set
		End Property
		
		<XmlIgnore()> _
		Public Property DataHasValue As Boolean
			Get
				' True whenever the column holds any date, including the 1900 date that the getter
				' also uses for NULL.
				If GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing Then
					Return True
				Else
					Return False
				End If
			End Get
			Set(value As Boolean)
				' False stores NULL. True stores 1 January 1900 only when the column is NULL, so
				' Data reads the same date before and after while DataHasValue changes from False
				' to True.
				Dim temp As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf value And Not temp.HasValue Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		
		<XmlAttribute("Assunto")> _
		Public Property Assunto As String
			Get
				Return GetColumnValue(Of String)(Columns.Assunto)
			End Get
			Set(value As String)
				SetColumnValue(Columns.Assunto, value)
			End Set
		End Property
		
		<XmlAttribute("Notificacao")> _
		Public Property Notificacao As String
			Get
				Return GetColumnValue(Of String)(Columns.Notificacao)
			End Get
			Set(value As String)
				SetColumnValue(Columns.Notificacao, value)
			End Set
		End Property
		
		<XmlAttribute("Fk_ProfessorDestinatarioAlunos")> _
		Public Property Fk_ProfessorDestinatarioAlunos As Integer
			Get
				' NULL is returned as 0 for the column at position 10.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioAlunos)
				If Not temp.HasValue Then
					Return 0
				End If
				Return temp.Value
			End Get
			Set(value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDestinatarioAlunos, value)
			End Set
		End Property
		
		<XmlIgnore()> _
		Public Property Fk_ProfessorDestinatarioAlunosHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioAlunos) IsNot Nothing Then
					Return True
				Else
					Return False
				End If
			End Get
			Set(value As Boolean)
				' False stores NULL. True writes 0 only into a NULL column and leaves any existing
				' number alone.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioAlunos)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDestinatarioAlunos, Nothing)
				ElseIf value And Not temp.HasValue Then
					SetColumnValue(Columns.Fk_ProfessorDestinatarioAlunos, 0)
				End If
			End Set
		End Property

		
		<XmlAttribute("Fk_ProfessorDestinatarioProfissional")> _
		Public Property Fk_ProfessorDestinatarioProfissional As Integer
			Get
				' NULL is returned as 0 for the column at position 11.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioProfissional)
				If Not temp.HasValue Then
					Return 0
				End If
				Return temp.Value
			End Get
			Set(value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDestinatarioProfissional, value)
			End Set
		End Property
		
		<XmlIgnore()> _
		Public Property Fk_ProfessorDestinatarioProfissionalHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioProfissional) IsNot Nothing Then
					Return True
				Else
					Return False
				End If
			End Get
			Set(value As Boolean)
				' Same rule as the other HasValue setters: clear to NULL on False, and fill in 0
				' on True only if the column is empty.
				Dim temp As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDestinatarioProfissional)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDestinatarioProfissional, Nothing)
				ElseIf value And Not temp.HasValue Then
					SetColumnValue(Columns.Fk_ProfessorDestinatarioProfissional, 0)
				End If
			End Set
		End Property

		
		<XmlAttribute("NIFProfessorDestinatario")> _
		Public Property NIFProfessorDestinatario As String
			Get
				Return GetColumnValue(Of String)(Columns.NIFProfessorDestinatario)
			End Get
			Set(value As String)
				SetColumnValue(Columns.NIFProfessorDestinatario, value)
			End Set
		End Property
		
		<XmlAttribute("Hora")> _
		Public Property Hora As String
			Get
				Return GetColumnValue(Of String)(Columns.Hora)
			End Get
			Set(value As String)
				SetColumnValue(Columns.Hora, value)
			End Set
		End Property
		
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn As Date
			Get
				' Like Data, NULL is returned as 1 January 1900.
				Dim temp As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not temp.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return temp.Value
			End Get
			Set(value As Date)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property
		
		<XmlIgnore()> _
		Public Property CreatedOnHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing Then
					Return True
				Else
					Return False
				End If
			End Get
			Set(value As Boolean)
				' False stores NULL, and True stores 1 January 1900 only when the column is
				' currently NULL.
				Dim temp As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf value And Not temp.HasValue Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property
		
		#End Region
	
		
		#Region "Inserts and Updates"
		''' <summary>
		''' Inserts a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Insert(varUtilizador As String,varIp As String,varFk_NotificacaoProfessor As Integer,varFk_ProfessorAlunos As Integer,varFk_ProfessorProfissional As Integer,varNIFProfessor As String,varData As Date,varAssunto As String,varNotificacao As String,varFk_ProfessorDestinatarioAlunos As Integer,varFk_ProfessorDestinatarioProfissional As Integer,varNIFProfessorDestinatario As String,varHora As String,varCreatedOn As Date,varCreatedBy As String)
			' A new instance gets the default values and is marked new, so the Save below inserts
			' it. The key isn't set because the column is auto-increment.
			Dim item As New NotificacaoApagadaProfessorLog()
			
			item.Utilizador = varUtilizador
			
			item.Ip = varIp
			
			' The integer and date parameters aren't nullable, so Insert always stores a number or
			' date in those columns and can't leave them NULL. A caller that passes 0 gets a
			' stored 0.
			item.Fk_NotificacaoProfessor = varFk_NotificacaoProfessor
			
			item.Fk_ProfessorAlunos = varFk_ProfessorAlunos
			
			item.Fk_ProfessorProfissional = varFk_ProfessorProfissional
			
			item.NIFProfessor = varNIFProfessor
			
			' A caller passing 1 January 1900 stores that date, which is indistinguishable through
			' Data from a NULL column.
			item.Data = varData
			
			item.Assunto = varAssunto
			
			item.Notificacao = varNotificacao
			
			item.Fk_ProfessorDestinatarioAlunos = varFk_ProfessorDestinatarioAlunos
			
			item.Fk_ProfessorDestinatarioProfissional = varFk_ProfessorDestinatarioProfissional
			
			item.NIFProfessorDestinatario = varNIFProfessorDestinatario
			
			item.Hora = varHora
			
			item.CreatedOn = varCreatedOn
			
			item.CreatedBy = varCreatedBy
			
		    ' Records the user name with the save. Under ASP.NET it's taken from the current
		    ' request, and otherwise from the thread's principal.
		    If (System.Web.HttpContext.Current IsNot Nothing) Then
               item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		    Else
		       item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		    End If
		End Sub
	
		''' <summary>
		''' Updates a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Update(varPk_NotificacaoApagadaProfessorLog As Integer,varUtilizador As String,varIp As String,varFk_NotificacaoProfessor As Integer,varFk_ProfessorAlunos As Integer,varFk_ProfessorProfissional As Integer,varNIFProfessor As String,varData As Date,varAssunto As String,varNotificacao As String,varFk_ProfessorDestinatarioAlunos As Integer,varFk_ProfessorDestinatarioProfissional As Integer,varNIFProfessorDestinatario As String,varHora As String,varCreatedOn As Date,varCreatedBy As String)
			' The object is built from the arguments alone, without loading the existing row.
			' Every column in the update therefore takes the value passed here, including
			' CreatedOn and CreatedBy.
			Dim item As New NotificacaoApagadaProfessorLog()
			
				' The key identifies which row the save will update.
				item.Pk_NotificacaoApagadaProfessorLog = varPk_NotificacaoApagadaProfessorLog
			
				item.Utilizador = varUtilizador
			
				item.Ip = varIp
			
				' As in Insert, these columns receive concrete numbers, so Update can't set them
				' back to NULL.
				item.Fk_NotificacaoProfessor = varFk_NotificacaoProfessor
			
				item.Fk_ProfessorAlunos = varFk_ProfessorAlunos
			
				item.Fk_ProfessorProfissional = varFk_ProfessorProfissional
			
				item.NIFProfessor = varNIFProfessor
			
				item.Data = varData
			
				item.Assunto = varAssunto
			
				item.Notificacao = varNotificacao
			
				item.Fk_ProfessorDestinatarioAlunos = varFk_ProfessorDestinatarioAlunos
			
				item.Fk_ProfessorDestinatarioProfissional = varFk_ProfessorDestinatarioProfissional
			
				item.NIFProfessorDestinatario = varNIFProfessorDestinatario
			
				item.Hora = varHora
			
				item.CreatedOn = varCreatedOn
			
				item.CreatedBy = varCreatedBy
			
			' Clearing IsNew makes Save update the row with the given key instead of inserting a
			' new one. It must come after the key is assigned and before Save.
			item.IsNew = false
		    ' The same user name rule as Insert: the request user when running under ASP.NET,
		    ' otherwise the thread principal.
		    If (System.Web.HttpContext.Current IsNot Nothing) Then
               item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		    Else
		       item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		    End If
		End Sub
		
		#End Region
	
		#Region "Typed Columns"
		
		
		''' <summary>
		''' Returns a column by position. The indexes match the order of the Add calls in
		''' GetTableSchema, so reordering those calls would make these properties return the wrong
		''' columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_NotificacaoApagadaProfessorLogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property UtilizadorColumn() As TableSchema.TableColumn
			Get
				' Index 1 is Utilizador, the second column added.
				Return Schema.Columns(1)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property IpColumn() As TableSchema.TableColumn
			Get
				' Index 2 is the column named "IP".
				Return Schema.Columns(2)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property Fk_NotificacaoProfessorColumn() As TableSchema.TableColumn
			Get
				' Index 3 is the first of the nullable integer columns.
				Return Schema.Columns(3)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property Fk_ProfessorAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property Fk_ProfessorProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property NIFProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the Data DateTime column.
				Return Schema.Columns(7)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property NotificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property Fk_ProfessorDestinatarioAlunosColumn() As TableSchema.TableColumn
			Get
				' Index 10 follows Notificacao at 9, in the order the schema was built.
				Return Schema.Columns(10)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property Fk_ProfessorDestinatarioProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property NIFProfessorDestinatarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property HoraColumn() As TableSchema.TableColumn
			Get
				' Index 13 is the string column Hora, not a time type.
				Return Schema.Columns(13)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property
		
		
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				' Index 15 is the last of the 16 columns added.
				Return Schema.Columns(15)
			End Get
		End Property
		
		#End Region
	
		#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by every property and by LoadByParam callers. Each
		''' string must match a ColumnName set in GetTableSchema, for example Ip maps to "IP" and
		''' Pk_NotificacaoApagadaProfessorLog maps to "PK_NotificacaoApagadaProfessorLog".
		''' </summary>
		Public Structure Columns
		''' <summary>
		''' Gives the structure the instance member that Visual Basic requires. It isn't used by
		''' this class.
		''' </summary>
		Dim x As Integer
		Public Shared Pk_NotificacaoApagadaProfessorLog As String = "PK_NotificacaoApagadaProfessorLog"
		Public Shared Utilizador As String = "Utilizador"
		''' <summary>
		''' The value is upper-case "IP" to match the schema, even though the field name is Ip.
		''' </summary>
		Public Shared Ip As String = "IP"
		Public Shared Fk_NotificacaoProfessor As String = "FK_NotificacaoProfessor"
		Public Shared Fk_ProfessorAlunos As String = "FK_ProfessorAlunos"
		Public Shared Fk_ProfessorProfissional As String = "FK_ProfessorProfissional"
		Public Shared NIFProfessor As String = "NIFProfessor"
		Public Shared Data As String = "Data"
		Public Shared Assunto As String = "Assunto"
		Public Shared Notificacao As String = "Notificacao"
		Public Shared Fk_ProfessorDestinatarioAlunos As String = "FK_ProfessorDestinatarioAlunos"
		Public Shared Fk_ProfessorDestinatarioProfissional As String = "FK_ProfessorDestinatarioProfissional"
		Public Shared NIFProfessorDestinatario As String = "NIFProfessorDestinatario"
		Public Shared Hora As String = "Hora"
		Public Shared CreatedOn As String = "CreatedOn"
		Public Shared CreatedBy As String = "CreatedBy"
		End Structure
		#End Region
	
	End Class
End Namespace
