' Maps one row of the E_EmailEnviado table to an object that is built, loaded and saved through
' SubSonic's ActiveRecord base class. The table schema is built once, lazily, by GetTableSchema
' and then registered with the named data provider. The typed properties read and write column
' values through the name strings kept in the Columns structure. Nullable numeric, boolean and
' date columns are exposed as plain values paired with HasValue flags. The shared Insert and
' Update methods fill a fresh instance from argument lists and save it under the current user's
' name.
Imports System
Imports System.Xml.Serialization
Imports SubSonic

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_EmailEnviado table.
	''' </summary>
	<Serializable()> _
	Public Class EmailEnviado
		Inherits ActiveRecord(Of EmailEnviado)
		#Region ".ctors and Default Settings"
		
		''' <summary>
		''' Builds a new, unsaved record. The schema must exist before SetDefaults runs, so
		''' SetSQLProps comes first, and MarkNew comes last so the next Save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub
		
		''' <summary>
		''' Builds a new, unsaved record and applies ForceDefaults only when asked. When
		''' useDatabaseDefaults is False, neither ForceDefaults nor InitSetDefaults runs, so no
		''' defaults are set at all.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub
        
		''' <summary>
		''' Wraps the base-class SetDefaults so each constructor that wants defaults applies them
		''' the same way, after the schema is in place.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub
		
		''' <summary>
		''' Loads an existing row by its primary key. MarkNew is not called here, so the instance
		''' keeps whatever new or existing state LoadByKey leaves on it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub
				
		''' <summary>
		''' Loads a row by matching columnName against columnValue. Because defaults are applied
		''' first, any column the load does not fill keeps its default value.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName,columnValue)
		End Sub
		
		''' <summary>
		''' Every constructor calls this first, and so does the Schema getter, so column lookups
		''' never run against an empty schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
            GetTableSchema()
		End Sub
				
		#End Region
		
		#Region "Schema and Query Accessor"
        ''' <summary>
        ''' Gives static callers such as CreateQuery and the typed column accessors a schema even
        ''' when no instance has been built yet. It builds the schema on first use.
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
    ''' Builds the column list in a fixed order: index 0 is the primary key and index 18 is
    ''' ModifiedBy. The typed column accessors further down read columns by these positions, so
    ''' adding, removing or reordering columns here shifts every index they rely on.
    ''' </summary>
    Private Shared Sub GetTableSchema()
        ' The IsSchemaInitialized guard keeps repeat calls from rebuilding the table or
        ' registering it with the provider a second time.
        If Not IsSchemaInitialized Then
            'Schema declaration
            Dim schemaTable As TableSchema.Table = New TableSchema.Table("E_EmailEnviado", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
            schemaTable.Columns = New TableSchema.TableColumnCollection()
            schemaTable.SchemaName = "dbo"
            'columns
            
            Dim colvarPk_EmailEnviado As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            ' This is the only column that is not nullable. AutoIncrement means the database
            ' assigns the value, so a new row's key is not known until it has been saved.
            colvarPk_EmailEnviado.ColumnName = "PK_EmailEnviado"
            colvarPk_EmailEnviado.DataType = DbType.Int32
            colvarPk_EmailEnviado.MaxLength = 0
            colvarPk_EmailEnviado.AutoIncrement = True
            colvarPk_EmailEnviado.IsNullable = False
            colvarPk_EmailEnviado.IsPrimaryKey = True
            colvarPk_EmailEnviado.IsForeignKey = False
            colvarPk_EmailEnviado.IsReadOnly = False
            
            ' This is the first column added, so it sits at index 0, which Pk_EmailEnviadoColumn
            ' reads.
            schemaTable.Columns.Add(colvarPk_EmailEnviado)
            
            ' For AnsiString columns, MaxLength gives the character limit, here 50. For Int32,
            ' DateTime and Boolean columns it is left at 0.
            Dim colvarPrograma As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarPrograma.ColumnName = "Programa"
            colvarPrograma.DataType = DbType.AnsiString
            colvarPrograma.MaxLength = 50
            colvarPrograma.AutoIncrement = False
            colvarPrograma.IsNullable = True
            colvarPrograma.IsPrimaryKey = False
            colvarPrograma.IsForeignKey = False
            colvarPrograma.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarPrograma)
            
            Dim colvarFk_Turma As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarFk_Turma.ColumnName = "FK_Turma"
            colvarFk_Turma.DataType = DbType.Int32
            colvarFk_Turma.MaxLength = 0
            colvarFk_Turma.AutoIncrement = False
            colvarFk_Turma.IsNullable = True
            colvarFk_Turma.IsPrimaryKey = False
            colvarFk_Turma.IsForeignKey = False
            colvarFk_Turma.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarFk_Turma)
            
            Dim colvarFk_Professor As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarFk_Professor.ColumnName = "FK_Professor"
            colvarFk_Professor.DataType = DbType.Int32
            colvarFk_Professor.MaxLength = 0
            colvarFk_Professor.AutoIncrement = False
            colvarFk_Professor.IsNullable = True
            colvarFk_Professor.IsPrimaryKey = False
            colvarFk_Professor.IsForeignKey = False
            colvarFk_Professor.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarFk_Professor)
            
            ' Stored as Int32 like the key columns, but IsForeignKey is False. The same is true of
            ' FK_Turma, FK_Professor and FK_Utilizador, so the schema records no links to other
            ' tables.
            Dim colvarNIFProfessor As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarNIFProfessor.ColumnName = "NIFProfessor"
            colvarNIFProfessor.DataType = DbType.Int32
            colvarNIFProfessor.MaxLength = 0
            colvarNIFProfessor.AutoIncrement = False
            colvarNIFProfessor.IsNullable = True
            colvarNIFProfessor.IsPrimaryKey = False
            colvarNIFProfessor.IsForeignKey = False
            colvarNIFProfessor.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarNIFProfessor)
            
            ' This DateTime column is nullable. Its property returns a fixed placeholder date when
            ' the column is null, and DataEnvioHasValue tells that case apart from a real value.
            Dim colvarDataEnvio As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarDataEnvio.ColumnName = "DataEnvio"
            colvarDataEnvio.DataType = DbType.DateTime
            colvarDataEnvio.MaxLength = 0
            colvarDataEnvio.AutoIncrement = False
            colvarDataEnvio.IsNullable = True
            colvarDataEnvio.IsPrimaryKey = False
            colvarDataEnvio.IsForeignKey = False
            colvarDataEnvio.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarDataEnvio)
            
            Dim colvarEmailDe As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarEmailDe.ColumnName = "EmailDe"
            colvarEmailDe.DataType = DbType.AnsiString
            colvarEmailDe.MaxLength = 255
            colvarEmailDe.AutoIncrement = False
            colvarEmailDe.IsNullable = True
            colvarEmailDe.IsPrimaryKey = False
            colvarEmailDe.IsForeignKey = False
            colvarEmailDe.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarEmailDe)
            
            Dim colvarEmailPara As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarEmailPara.ColumnName = "EmailPara"
            colvarEmailPara.DataType = DbType.AnsiString
            colvarEmailPara.MaxLength = 255
            colvarEmailPara.AutoIncrement = False
            colvarEmailPara.IsNullable = True
            colvarEmailPara.IsPrimaryKey = False
            colvarEmailPara.IsForeignKey = False
            colvarEmailPara.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarEmailPara)
            
            Dim colvarAssunto As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarAssunto.ColumnName = "Assunto"
            colvarAssunto.DataType = DbType.AnsiString
            colvarAssunto.MaxLength = 255
            colvarAssunto.AutoIncrement = False
            colvarAssunto.IsNullable = True
            colvarAssunto.IsPrimaryKey = False
            colvarAssunto.IsForeignKey = False
            colvarAssunto.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarAssunto)
            
            Dim colvarTextoEmail As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarTextoEmail.ColumnName = "TextoEmail"
            colvarTextoEmail.DataType = DbType.AnsiString
            ' The limit here is Integer.MaxValue, so the mail body has no practical length cap.
            ' The other text columns stop at 255 or 50 characters.
            colvarTextoEmail.MaxLength = 2147483647
            colvarTextoEmail.AutoIncrement = False
            colvarTextoEmail.IsNullable = True
            colvarTextoEmail.IsPrimaryKey = False
            colvarTextoEmail.IsForeignKey = False
            colvarTextoEmail.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarTextoEmail)
            
            Dim colvarNomeDestinatario As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarNomeDestinatario.ColumnName = "NomeDestinatario"
            colvarNomeDestinatario.DataType = DbType.AnsiString
            colvarNomeDestinatario.MaxLength = 255
            colvarNomeDestinatario.AutoIncrement = False
            colvarNomeDestinatario.IsNullable = True
            colvarNomeDestinatario.IsPrimaryKey = False
            colvarNomeDestinatario.IsForeignKey = False
            colvarNomeDestinatario.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarNomeDestinatario)
            
            ' This Boolean column can also be null, which gives three states: true, false and
            ' unset. The plain property can show only two of them.
            Dim colvarEnvioComSucesso As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarEnvioComSucesso.ColumnName = "EnvioComSucesso"
            colvarEnvioComSucesso.DataType = DbType.Boolean
            colvarEnvioComSucesso.MaxLength = 0
            colvarEnvioComSucesso.AutoIncrement = False
            colvarEnvioComSucesso.IsNullable = True
            colvarEnvioComSucesso.IsPrimaryKey = False
            colvarEnvioComSucesso.IsForeignKey = False
            colvarEnvioComSucesso.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarEnvioComSucesso)
            
            Dim colvarFk_Utilizador As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarFk_Utilizador.ColumnName = "FK_Utilizador"
            colvarFk_Utilizador.DataType = DbType.Int32
            colvarFk_Utilizador.MaxLength = 0
            colvarFk_Utilizador.AutoIncrement = False
            colvarFk_Utilizador.IsNullable = True
            colvarFk_Utilizador.IsPrimaryKey = False
            colvarFk_Utilizador.IsForeignKey = False
            colvarFk_Utilizador.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarFk_Utilizador)
            
            Dim colvarTipoUtilizador As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarTipoUtilizador.ColumnName = "TipoUtilizador"
            colvarTipoUtilizador.DataType = DbType.AnsiString
            colvarTipoUtilizador.MaxLength = 255
            colvarTipoUtilizador.AutoIncrement = False
            colvarTipoUtilizador.IsNullable = True
            colvarTipoUtilizador.IsPrimaryKey = False
            colvarTipoUtilizador.IsForeignKey = False
            colvarTipoUtilizador.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarTipoUtilizador)
            
            Dim colvarEnderecoIP As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarEnderecoIP.ColumnName = "EnderecoIP"
            colvarEnderecoIP.DataType = DbType.AnsiString
            colvarEnderecoIP.MaxLength = 50
            colvarEnderecoIP.AutoIncrement = False
            colvarEnderecoIP.IsNullable = True
            colvarEnderecoIP.IsPrimaryKey = False
            colvarEnderecoIP.IsForeignKey = False
            colvarEnderecoIP.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarEnderecoIP)
            
            ' The four audit columns come last, at indices 15 to 18. The Insert and Update methods
            ' fill them like any other column.
            Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarCreatedOn.ColumnName = "CreatedOn"
            colvarCreatedOn.DataType = DbType.DateTime
            colvarCreatedOn.MaxLength = 0
            colvarCreatedOn.AutoIncrement = False
            colvarCreatedOn.IsNullable = True
            colvarCreatedOn.IsPrimaryKey = False
            colvarCreatedOn.IsForeignKey = False
            colvarCreatedOn.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarCreatedOn)
            
            Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarCreatedBy.ColumnName = "CreatedBy"
            colvarCreatedBy.DataType = DbType.AnsiString
            colvarCreatedBy.MaxLength = 50
            colvarCreatedBy.AutoIncrement = False
            colvarCreatedBy.IsNullable = True
            colvarCreatedBy.IsPrimaryKey = False
            colvarCreatedBy.IsForeignKey = False
            colvarCreatedBy.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarCreatedBy)
            
            Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarModifiedOn.ColumnName = "ModifiedOn"
            colvarModifiedOn.DataType = DbType.DateTime
            colvarModifiedOn.MaxLength = 0
            colvarModifiedOn.AutoIncrement = False
            colvarModifiedOn.IsNullable = True
            colvarModifiedOn.IsPrimaryKey = False
            colvarModifiedOn.IsForeignKey = False
            colvarModifiedOn.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarModifiedOn)
            
            Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
            colvarModifiedBy.ColumnName = "ModifiedBy"
            colvarModifiedBy.DataType = DbType.AnsiString
            colvarModifiedBy.MaxLength = 50
            colvarModifiedBy.AutoIncrement = False
            colvarModifiedBy.IsNullable = True
            colvarModifiedBy.IsPrimaryKey = False
            colvarModifiedBy.IsForeignKey = False
            colvarModifiedBy.IsReadOnly = False
            
            schemaTable.Columns.Add(colvarModifiedBy)
            
            ' BaseSchema is assigned before the provider registration, so the Schema getter sees a
            ' non-null value from here on. Registering the schema with the provider lets queries
            ' against this table name find its columns.
            BaseSchema = schemaTable
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProviderIdentificacao").AddSchema("E_EmailEnviado",schemaTable)
        End If
    End Sub
    
    ''' <summary>
    ''' Returns a query bound to this table. Going through Schema means the schema gets built even
    ''' if no instance was ever constructed.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function
		
#End Region

#Region "Props"
  
		''' <summary>
		''' XmlAttribute makes this value serialize as an attribute. It is set only for Update,
		''' because on insert the database assigns it.
		''' </summary>
		<XmlAttribute("Pk_EmailEnviado")> _
		Public Property Pk_EmailEnviado() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EmailEnviado)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EmailEnviado,value)
			End Set
		End Property
		  
		''' <summary>
		''' String properties pass null through unchanged. Only the value-type columns below need a
		''' HasValue companion.
		''' </summary>
		<XmlAttribute("Programa")> _
		Public Property Programa() As String
			Get
				Return GetColumnValue(Of String)(Columns.Programa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Programa,value)
			End Set
		End Property
		  
		''' <summary>
		''' A null column reads as 0, so 0 is ambiguous. Use Fk_TurmaHasValue to tell a stored 0
		''' from no value. The setter always stores a non-null value, so assigning 0 makes HasValue
		''' True.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' The column is read as a nullable type because the stored value can be null, and
				' reading it straight into a plain Integer could not represent that.
				Dim propValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Turma)
				If Not propValue.HasValue Then
					Return 0
				End If
				Return propValue.Value
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag out of serialized output, since it is derived from the
        ''' Fk_Turma column rather than stored on its own.
        ''' </summary>
        <XmlIgnore()> _
	    Public Property Fk_TurmaHasValue() As Boolean
	        Get
	            ' True whenever the column holds any value, including 0.
	            If GetColumnValue(Of Integer?)(Columns.Fk_Turma) Is Nothing Then
	                Return False
	            End If
	            Return True
	        End Get
	        Set(ByVal value As Boolean)
	            ' Setting False writes null. Setting True fills in 0 only when the column is empty
	            ' and leaves an existing value alone. For example, with FK_Turma at 5, setting
	            ' True keeps 5; with FK_Turma null, setting True stores 0.
	            Dim tmpValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Turma)
	            If Not value Then
	                SetColumnValue(Columns.Fk_Turma, Nothing)
	            ElseIf value And Not tmpValue.HasValue Then
	                SetColumnValue(Columns.Fk_Turma, 0)
	            End If
	        End Set
	    End Property
    		  
		''' <summary>
		''' Works the same way as Fk_Turma: null reads as 0, and Fk_ProfessorHasValue reports
		''' whether a value is really stored.
		''' </summary>
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				Dim propValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
				If Not propValue.HasValue Then
					Return 0
				End If
				Return propValue.Value
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
            End Set
        End Property
        
        ''' <summary>
        ''' Setting False clears the column to null. Setting True stores 0 only if the column was
        ''' null.
        ''' </summary>
        <XmlIgnore()> _
	    Public Property Fk_ProfessorHasValue() As Boolean
	        Get
	            If GetColumnValue(Of Integer?)(Columns.Fk_Professor) Is Nothing Then
	                Return False
	            End If
	            Return True
	        End Get
	        Set(ByVal value As Boolean)
	            Dim tmpValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
	            If Not value Then
	                SetColumnValue(Columns.Fk_Professor, Nothing)
	            ElseIf value And Not tmpValue.HasValue Then
	                SetColumnValue(Columns.Fk_Professor, 0)
	            End If
	        End Set
	    End Property
    		  
		''' <summary>
		''' Null reads as 0. NIFProfessorHasValue separates a missing number from a stored 0.
		''' </summary>
		<XmlAttribute("NIFProfessor")> _
		Public Property NIFProfessor() As Integer
			Get
				Dim propValue As Integer? = GetColumnValue(Of Integer?)(Columns.NIFProfessor)
				If Not propValue.HasValue Then
					Return 0
				End If
				Return propValue.Value
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NIFProfessor, value)
            End Set
        End Property
        
        <XmlIgnore()> _
	    Public Property NIFProfessorHasValue() As Boolean
	        Get
	            If GetColumnValue(Of Integer?)(Columns.NIFProfessor) Is Nothing Then
	                Return False
	            End If
	            Return True
	        End Get
	        Set(ByVal value As Boolean)
	            Dim tmpValue As Integer? = GetColumnValue(Of Integer?)(Columns.NIFProfessor)
	            If Not value Then
	                SetColumnValue(Columns.NIFProfessor, Nothing)
	            ElseIf value And Not tmpValue.HasValue Then
	                SetColumnValue(Columns.NIFProfessor, 0)
	            End If
	        End Set
	    End Property
    		  
		''' <summary>
		''' Null reads as the fixed placeholder date built below rather than DateTime.MinValue.
		''' Callers comparing dates should check DataEnvioHasValue first.
		''' </summary>
		<XmlAttribute("DataEnvio")> _
		Public Property DataEnvio() As DateTime
			Get
				' The column is read as a nullable type so that a null column can be detected
				' before the placeholder is substituted.
				Dim propValue As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataEnvio)
				If Not propValue.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return propValue.Value
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEnvio, value)
            End Set
        End Property
        
        ''' <summary>
        ''' Setting True on an empty column stores the same placeholder date that the getter returns
        ''' for null. After that, the column holds a real value that equals the placeholder.
        ''' </summary>
        <XmlIgnore()> _
	    Public Property DataEnvioHasValue() As Boolean
	        Get
	            If GetColumnValue(Of DateTime?)(Columns.DataEnvio) Is Nothing Then
	                Return False
	            End If
	            Return True
	        End Get
	        Set(ByVal value As Boolean)
	            Dim tmpValue As DateTime? = GetColumnValue(Of DateTime?)(Columns.DataEnvio)
	            If Not value Then
	                SetColumnValue(Columns.DataEnvio, Nothing)
	            ElseIf value And Not tmpValue.HasValue Then
	                SetColumnValue(Columns.DataEnvio, New DateTime(1900,1,1))
	            End If
	        End Set
	    End Property
    		  
		''' <summary>
		''' Plain string pass-through with no default. A null column reads as Nothing.
		''' </summary>
		<XmlAttribute("EmailDe")> _
		Public Property EmailDe() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailDe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailDe,value)
			End Set
		End Property
		  
		<XmlAttribute("EmailPara")> _
		Public Property EmailPara() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailPara)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailPara,value)
			End Set
		End Property
		  
		<XmlAttribute("Assunto")> _
		Public Property Assunto() As String
			Get
				Return GetColumnValue(Of String)(Columns.Assunto)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Assunto,value)
			End Set
		End Property
		  
		''' <summary>
		''' Can hold very long text because of the Integer.MaxValue length in the schema.
		''' Serializing it as an XML attribute places the whole body inside one attribute value.
		''' </summary>
		<XmlAttribute("TextoEmail")> _
		Public Property TextoEmail() As String
			Get
				Return GetColumnValue(Of String)(Columns.TextoEmail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TextoEmail,value)
			End Set
		End Property
		  
		<XmlAttribute("NomeDestinatario")> _
		Public Property NomeDestinatario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDestinatario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDestinatario,value)
			End Set
		End Property
		  
		''' <summary>
		''' Null reads as False, so a send whose outcome is unset looks the same as a failed one.
		''' Check EnvioComSucessoHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("EnvioComSucesso")> _
		Public Property EnvioComSucesso() As Boolean
			Get
				' The column is read as Boolean? so the null state can be found before it is
				' collapsed to False.
				Dim propValue As Boolean? = GetColumnValue(Of Boolean?)(Columns.EnvioComSucesso)
				If Not propValue.HasValue Then
					Return False
				End If
				Return propValue.Value
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnvioComSucesso, value)
            End Set
        End Property
        
        ''' <summary>
        ''' Setting True on a null column stores False, which marks the value as present without
        ''' claiming success.
        ''' </summary>
        <XmlIgnore()> _
	    Public Property EnvioComSucessoHasValue() As Boolean
	        Get
	            If GetColumnValue(Of Boolean?)(Columns.EnvioComSucesso) Is Nothing Then
	                Return False
	            End If
	            Return True
	        End Get
	        Set(ByVal value As Boolean)
	            Dim tmpValue As Boolean? = GetColumnValue(Of Boolean?)(Columns.EnvioComSucesso)
	            If Not value Then
	                SetColumnValue(Columns.EnvioComSucesso, Nothing)
	            ElseIf value And Not tmpValue.HasValue Then
	                SetColumnValue(Columns.EnvioComSucesso, False)
	            End If
	        End Set
	    End Property
    		  
		''' <summary>
		''' Null reads as 0. Fk_UtilizadorHasValue tells whether a value is really stored.
		''' </summary>
		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				Dim propValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Utilizador)
				If Not propValue.HasValue Then
					Return 0
				End If
				Return propValue.Value
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
            End Set
        End Property
        
        <XmlIgnore()> _
	    Public Property Fk_UtilizadorHasValue() As Boolean
	        Get
	            If GetColumnValue(Of Integer?)(Columns.Fk_Utilizador) Is Nothing Then
	                Return False
	            End If
	            Return True
	        End Get
	        Set(ByVal value As Boolean)
	            Dim tmpValue As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Utilizador)
	            If Not value Then
	                SetColumnValue(Columns.Fk_Utilizador, Nothing)
	            ElseIf value And Not tmpValue.HasValue Then
	                SetColumnValue(Columns.Fk_Utilizador, 0)
	            End If
	        End Set
	    End Property
    		  
		''' <summary>
		''' Plain string pass-through, limited to 255 characters by the schema.
		''' </summary>
		<XmlAttribute("TipoUtilizador")> _
		Public Property TipoUtilizador() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoUtilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoUtilizador,value)
			End Set
		End Property
		  
		''' <summary>
		''' Plain string pass-through, limited to 50 characters by the schema.
		''' </summary>
		<XmlAttribute("EnderecoIP")> _
		Public Property EnderecoIP() As String
			Get
				Return GetColumnValue(Of String)(Columns.EnderecoIP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EnderecoIP,value)
			End Set
		End Property
		  
		''' <summary>
		''' Null reads as the placeholder date, just as DataEnvio does. CreatedOnHasValue tells
		''' whether a real value is stored.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim propValue As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
				If Not propValue.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return propValue.Value
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
            End Set
        End Property
        
        <XmlIgnore()> _
	    Public Property CreatedOnHasValue() As Boolean
	        Get
	            If GetColumnValue(Of DateTime?)(Columns.CreatedOn) Is Nothing Then
	                Return False
	            End If
	            Return True
	        End Get
	        Set(ByVal value As Boolean)
	            Dim tmpValue As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
	            If Not value Then
	                SetColumnValue(Columns.CreatedOn, Nothing)
	            ElseIf value And Not tmpValue.HasValue Then
	                SetColumnValue(Columns.CreatedOn, New DateTime(1900,1,1))
	            End If
	        End Set
	    End Property
    		  
		''' <summary>
		''' Plain string pass-through, limited to 50 characters by the schema.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy,value)
			End Set
		End Property
		  
		''' <summary>
		''' Null reads as the placeholder date. ModifiedOnHasValue tells whether a real value is
		''' stored.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim propValue As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
				If Not propValue.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return propValue.Value
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
            End Set
        End Property
        
        <XmlIgnore()> _
	    Public Property ModifiedOnHasValue() As Boolean
	        Get
	            If GetColumnValue(Of DateTime?)(Columns.ModifiedOn) Is Nothing Then
	                Return False
	            End If
	            Return True
	        End Get
	        Set(ByVal value As Boolean)
	            Dim tmpValue As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
	            If Not value Then
	                SetColumnValue(Columns.ModifiedOn, Nothing)
	            ElseIf value And Not tmpValue.HasValue Then
	                SetColumnValue(Columns.ModifiedOn, New DateTime(1900,1,1))
	            End If
	        End Set
	    End Property
    		  
		''' <summary>
		''' Plain string pass-through, limited to 50 characters by the schema.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy,value)
			End Set
		End Property
		  
#End Region

#Region "ObjectDataSource support"
	
	''' <summary>
	''' Builds a new record from one argument per column except the key, then saves it. The
	''' value-type parameters are not nullable, so every nullable numeric, boolean and date column
	''' is written non-null. For example, passing 0 for varFk_Turma stores 0, not null.
	''' </summary>
	Public Shared Sub Insert(ByVal varPrograma As String, ByVal varFk_Turma As Integer, ByVal varFk_Professor As Integer, ByVal varNIFProfessor As Integer, ByVal varDataEnvio As DateTime, ByVal varEmailDe As String, ByVal varEmailPara As String, ByVal varAssunto As String, ByVal varTextoEmail As String, ByVal varNomeDestinatario As String, ByVal varEnvioComSucesso As Boolean, ByVal varFk_Utilizador As Integer, ByVal varTipoUtilizador As String, ByVal varEnderecoIP As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
		' The parameterless constructor applies defaults and marks the instance new, so the Save
		' below inserts a row.
		Dim item As EmailEnviado = New EmailEnviado()
		item.Programa = varPrograma
		item.Fk_Turma = varFk_Turma
		item.Fk_Professor = varFk_Professor
		item.NIFProfessor = varNIFProfessor
		item.DataEnvio = varDataEnvio
		item.EmailDe = varEmailDe
		item.EmailPara = varEmailPara
		item.Assunto = varAssunto
		item.TextoEmail = varTextoEmail
		item.NomeDestinatario = varNomeDestinatario
		item.EnvioComSucesso = varEnvioComSucesso
		item.Fk_Utilizador = varFk_Utilizador
		item.TipoUtilizador = varTipoUtilizador
		item.EnderecoIP = varEnderecoIP
		item.CreatedOn = varCreatedOn
		item.CreatedBy = varCreatedBy
		item.ModifiedOn = varModifiedOn
		item.ModifiedBy = varModifiedBy
		' Inside a web request, the saving user name comes from the request's user.
		If System.Web.HttpContext.Current IsNot Nothing Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			' Outside a web request, such as in a background thread or a service, the name comes
			' from the thread's current principal.
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
	End Sub
	
	''' <summary>
	''' Overwrites an existing row, selected by varPk_EmailEnviado, without reading it first. Every
	''' column, including CreatedOn and CreatedBy, takes the value passed in, so callers must supply
	''' the current values of any columns they mean to keep.
	''' </summary>
	Public Shared Sub Update(ByVal varPk_EmailEnviado As Integer, ByVal varPrograma As String, ByVal varFk_Turma As Integer, ByVal varFk_Professor As Integer, ByVal varNIFProfessor As Integer, ByVal varDataEnvio As DateTime, ByVal varEmailDe As String, ByVal varEmailPara As String, ByVal varAssunto As String, ByVal varTextoEmail As String, ByVal varNomeDestinatario As String, ByVal varEnvioComSucesso As Boolean, ByVal varFk_Utilizador As Integer, ByVal varTipoUtilizador As String, ByVal varEnderecoIP As String, ByVal varCreatedOn As DateTime, ByVal varCreatedBy As String, ByVal varModifiedOn As DateTime, ByVal varModifiedBy As String)
		Dim item As EmailEnviado = New EmailEnviado()
		' The key is set explicitly, unlike in Insert, because it identifies which row to update.
		item.Pk_EmailEnviado = varPk_EmailEnviado
		item.Programa = varPrograma
		item.Fk_Turma = varFk_Turma
		item.Fk_Professor = varFk_Professor
		item.NIFProfessor = varNIFProfessor
		item.DataEnvio = varDataEnvio
		item.EmailDe = varEmailDe
		item.EmailPara = varEmailPara
		item.Assunto = varAssunto
		item.TextoEmail = varTextoEmail
		item.NomeDestinatario = varNomeDestinatario
		item.EnvioComSucesso = varEnvioComSucesso
		item.Fk_Utilizador = varFk_Utilizador
		item.TipoUtilizador = varTipoUtilizador
		item.EnderecoIP = varEnderecoIP
		item.CreatedOn = varCreatedOn
		item.CreatedBy = varCreatedBy
		item.ModifiedOn = varModifiedOn
		item.ModifiedBy = varModifiedBy
		' The constructor marked the instance new. Clearing that flag makes Save update the row
		' instead of inserting a duplicate.
		item.IsNew = False
		' Chooses the saving user name the same way Insert does: the web request's user when one
		' exists, otherwise the thread principal.
		If System.Web.HttpContext.Current IsNot Nothing Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
	End Sub
	
#End Region
	
#Region "Typed Columns"
	
	
	
	''' <summary>
	''' Returns the column by position, not by name. Index 0 matches the first column added in
	''' GetTableSchema.
	''' </summary>
	Public Shared ReadOnly Property Pk_EmailEnviadoColumn() As TableSchema.TableColumn
		Get
			' Reading Schema here builds the schema on demand, so this works before any instance
			' exists.
			Return Schema.Columns(0)
		End Get
	End Property
	
	
	Public Shared ReadOnly Property ProgramaColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(1)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(2)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(3)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property NIFProfessorColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(4)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property DataEnvioColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(5)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property EmailDeColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(6)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property EmailParaColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(7)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(8)
		End Get
	End Property
	
	
	
	''' <summary>
	''' Index 9 is TextoEmail, the tenth column added in GetTableSchema.
	''' </summary>
	Public Shared ReadOnly Property TextoEmailColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(9)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property NomeDestinatarioColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(10)
		End Get
	End Property
	
	
	
	''' <summary>
	''' Index 11 is EnvioComSucesso, the twelfth column added.
	''' </summary>
	Public Shared ReadOnly Property EnvioComSucessoColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(11)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(12)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(13)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property EnderecoIPColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(14)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(15)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(16)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
		Get
			Return Schema.Columns(17)
		End Get
	End Property
	
	
	
	Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
		Get
			' Index 18 is the last column added. Adding a column after ModifiedBy would need a new
			' accessor at index 19.
			Return Schema.Columns(18)
		End Get
	End Property
	
	
#End Region	
#Region "Columns Struct"
	''' <summary>
	''' Holds the column-name strings that every property passes to GetColumnValue and
	''' SetColumnValue. Each string must match a ColumnName in GetTableSchema exactly, or lookups
	''' find no column.
	''' </summary>
	Public Structure Columns
		
		Public x As Integer
		''' <summary>
		''' The field name differs in case from the stored string "PK_EmailEnviado". The string, not
		''' the field name, is what must match the schema.
		''' </summary>
		Public Shared Pk_EmailEnviado As String = "PK_EmailEnviado"
		 Public Shared Programa As String = "Programa"
		 Public Shared Fk_Turma As String = "FK_Turma"
		 Public Shared Fk_Professor As String = "FK_Professor"
		 Public Shared NIFProfessor As String = "NIFProfessor"
		 Public Shared DataEnvio As String = "DataEnvio"
		 Public Shared EmailDe As String = "EmailDe"
		 Public Shared EmailPara As String = "EmailPara"
		 Public Shared Assunto As String = "Assunto"
		 Public Shared TextoEmail As String = "TextoEmail"
		 Public Shared NomeDestinatario As String = "NomeDestinatario"
		 Public Shared EnvioComSucesso As String = "EnvioComSucesso"
		 ''' <summary>
		 ''' The value keeps the schema's "FK_" capitalisation even though the field is spelled
		 ''' Fk_Utilizador. The same holds for Fk_Turma and Fk_Professor.
		 ''' </summary>
		 Public Shared Fk_Utilizador As String = "FK_Utilizador"
		 Public Shared TipoUtilizador As String = "TipoUtilizador"
		 Public Shared EnderecoIP As String = "EnderecoIP"
		 Public Shared CreatedOn As String = "CreatedOn"
		 Public Shared CreatedBy As String = "CreatedBy"
		 Public Shared ModifiedOn As String = "ModifiedOn"
		 Public Shared ModifiedBy As String = "ModifiedBy"
	End Structure
	#End Region
	
End Class
End Namespace
