' Maps one row of the E_EmailApagado table onto a SubSonic ActiveRecord object, so callers can
' read, change and save it as typed properties. GetTableSchema builds the column list once and
' registers it with the "SubSonicProviderIdentificacao" provider, and the constructors, Schema and
' CreateQuery all go through it before touching data. Each property reads or writes its column
' through GetColumnValue and SetColumnValue, keyed by the names in the Columns structure. Nullable
' columns get a paired HasValue property, because their getters turn NULL into 0, 1900-01-01 or
' False. The shared Insert and Update methods fill a fresh instance from their arguments and save
' it under the current user's identity name.
Option Explicit On
Option Strict On
Imports System
Imports System.Data
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace DALIDENT
''' <summary>
''' ActiveRecord class which wraps the E_EmailApagado table.
''' </summary>
<Serializable()> _
Public Class EmailApagado
    Inherits ActiveRecord(Of EmailApagado)
#Region ".ctors and Default Settings"
    ''' <summary>
    ''' Creates an empty record for a new row. The schema is set up first so the later steps can
    ''' find the column list, then the class defaults are applied, and MarkNew flags the object so
    ''' that Save inserts rather than updates.
    ''' </summary>
    Public Sub New()
        Me.SetSQLProps()
        ' Runs before MarkNew, so any values SetDefaults assigns count as part of the new row
        ' rather than as edits to a loaded one.
        Me.InitSetDefaults()
        Me.MarkNew()
    End Sub
    ''' <summary>
    ''' Creates a new record without calling InitSetDefaults. With True, ForceDefaults is applied
    ''' instead; with False, the record starts with neither set of defaults. In both cases it is
    ''' still marked new, so Save inserts it.
    ''' </summary>
    Public Sub New(ByVal useDatabaseDefaults As Boolean)
        Me.SetSQLProps()
		' Only this branch applies defaults; the False path skips every default-setting call,
		' unlike the parameterless constructor.
		If useDatabaseDefaults Then
			Me.ForceDefaults()
		End If
        Me.MarkNew()
    End Sub

    ''' <summary>
    ''' Thin wrapper so that every constructor that wants defaults goes through one private step
    ''' rather than calling SetDefaults directly.
    ''' </summary>
    Private Sub InitSetDefaults()
    SetDefaults()
    End Sub

    ''' <summary>
    ''' Loads an existing row by primary key, which here is the PK_EmailApagado integer. Defaults
    ''' are set before the load, so columns the load fills replace them.
    ''' </summary>
    Public Sub New(ByVal keyID As Object)
        Me.SetSQLProps()
        Me.InitSetDefaults()
        ' Runs after SetSQLProps, because LoadByKey needs the schema to know the key column and
        ' table name.
        Me.LoadByKey(keyID)
    End Sub

    ''' <summary>
    ''' Loads a row by matching one named column against a value. The column name is best taken from
    ''' the Columns structure so it matches the schema spelling, for example Columns.EmailPara.
    ''' </summary>
    Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
        Me.SetSQLProps()
		Me.InitSetDefaults()
        ' Like LoadByKey, this depends on the schema already being built by the SetSQLProps call
        ' above.
        Me.LoadByParam(columnName, columnValue)
    End Sub
#End Region

#Region "Schema and Query Accessor"
	''' <summary>
	''' Shared entry point that makes sure the table schema exists; it is called from every
	''' constructor and from Schema, so all paths share the one build in GetTableSchema.
	''' </summary>
	Protected Shared  Sub SetSQLProps()
		GetTableSchema()
    End Sub

   ''' <summary>
   ''' Returns the table schema, building it on first use. Code that only needs column metadata,
   ''' such as the column accessor properties and CreateQuery, can use this without creating an
   ''' instance.
   ''' </summary>
   Public Shared ReadOnly Property Schema() As TableSchema.Table
        Get
            ' BaseSchema stays Nothing until GetTableSchema assigns it, so the first read of
            ' Schema triggers the build.
            If BaseSchema Is Nothing Then
                SetSQLProps()
				End If
            Return BaseSchema
        End Get
    End Property

    ''' <summary>
    ''' Declares every column of E_EmailApagado in a fixed order, stores the result as BaseSchema
    ''' and registers it with the provider. The order of the Add calls matters: the column accessor
    ''' properties further down read Schema.Columns by index, so index 0 must be PK_EmailApagado and
    ''' index 23 must be ModifiedBy.
    ''' </summary>
    Private Shared Sub GetTableSchema()
        ' Skips the whole build once the base class reports the schema as initialized, so repeated
        ' constructor calls do not add the columns or register the schema again.
        If Not IsSchemaInitialized Then
        'Schema declaration
        Dim schemaTable As TableSchema.Table
        ' Binds the table to the "SubSonicProviderIdentificacao" data provider. The same provider
        ' name is used again when the schema is registered below, so the two strings must match.
        schemaTable = New TableSchema.Table("E_EmailApagado", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
        schemaTable.Columns = New TableSchema.TableColumnCollection()
        ' Queries built from this schema target the table in the dbo schema.
        schemaTable.SchemaName = "dbo"
        'columns
        
            Dim colvarPk_EmailApagado As TableSchema.TableColumn
            ' The primary key is an auto-increment Int32, so the database assigns its value on
            ' insert; this is why Insert never sets Pk_EmailApagado.
            colvarPk_EmailApagado = New TableSchema.TableColumn(schemaTable)
            colvarPk_EmailApagado.ColumnName = "PK_EmailApagado"
            colvarPk_EmailApagado.DataType = DbType.Int32
            colvarPk_EmailApagado.MaxLength = 0
            ' Auto-increment together with IsPrimaryKey tells SubSonic to leave this column out of
            ' insert statements and to use it as the key for updates and loads.
            colvarPk_EmailApagado.AutoIncrement = True
            colvarPk_EmailApagado.IsNullable = False
            colvarPk_EmailApagado.IsPrimaryKey = True
            colvarPk_EmailApagado.IsForeignKey = False
            colvarPk_EmailApagado.IsReadOnly = False
            schemaTable.Columns.Add(colvarPk_EmailApagado)
            
            ' Every column after the primary key is declared nullable. The typed properties below
            ' cover this with default values on read and with HasValue flags.
            Dim colvarFk_EmailEnviado As TableSchema.TableColumn
            colvarFk_EmailEnviado = New TableSchema.TableColumn(schemaTable)
            colvarFk_EmailEnviado.ColumnName = "FK_EmailEnviado"
            colvarFk_EmailEnviado.DataType = DbType.Int32
            colvarFk_EmailEnviado.MaxLength = 0
            colvarFk_EmailEnviado.AutoIncrement = False
            colvarFk_EmailEnviado.IsNullable = True
            colvarFk_EmailEnviado.IsPrimaryKey = False
            ' Every column here has IsForeignKey set to False, including those with an FK_ prefix,
            ' so the schema records no links to other tables.
            colvarFk_EmailEnviado.IsForeignKey = False
            colvarFk_EmailEnviado.IsReadOnly = False
            schemaTable.Columns.Add(colvarFk_EmailEnviado)
            
            ' AnsiString columns are non-Unicode text in DbType terms. MaxLength gives the
            ' declared size, here 50 characters.
            Dim colvarPrograma As TableSchema.TableColumn
            colvarPrograma = New TableSchema.TableColumn(schemaTable)
            colvarPrograma.ColumnName = "Programa"
            colvarPrograma.DataType = DbType.AnsiString
            colvarPrograma.MaxLength = 50
            colvarPrograma.AutoIncrement = False
            colvarPrograma.IsNullable = True
            colvarPrograma.IsPrimaryKey = False
            colvarPrograma.IsForeignKey = False
            colvarPrograma.IsReadOnly = False
            schemaTable.Columns.Add(colvarPrograma)
            
            Dim colvarFk_Turma As TableSchema.TableColumn
            colvarFk_Turma = New TableSchema.TableColumn(schemaTable)
            colvarFk_Turma.ColumnName = "FK_Turma"
            colvarFk_Turma.DataType = DbType.Int32
            colvarFk_Turma.MaxLength = 0
            colvarFk_Turma.AutoIncrement = False
            colvarFk_Turma.IsNullable = True
            colvarFk_Turma.IsPrimaryKey = False
            colvarFk_Turma.IsForeignKey = False
            colvarFk_Turma.IsReadOnly = False
            schemaTable.Columns.Add(colvarFk_Turma)
            
            Dim colvarFk_Professor As TableSchema.TableColumn
            colvarFk_Professor = New TableSchema.TableColumn(schemaTable)
            colvarFk_Professor.ColumnName = "FK_Professor"
            colvarFk_Professor.DataType = DbType.Int32
            colvarFk_Professor.MaxLength = 0
            colvarFk_Professor.AutoIncrement = False
            colvarFk_Professor.IsNullable = True
            colvarFk_Professor.IsPrimaryKey = False
            colvarFk_Professor.IsForeignKey = False
            colvarFk_Professor.IsReadOnly = False
            schemaTable.Columns.Add(colvarFk_Professor)
            
            ' Declared as Int32, so the NIFProfessor property and Insert take it as an Integer
            ' rather than as text.
            Dim colvarNIFProfessor As TableSchema.TableColumn
            colvarNIFProfessor = New TableSchema.TableColumn(schemaTable)
            colvarNIFProfessor.ColumnName = "NIFProfessor"
            colvarNIFProfessor.DataType = DbType.Int32
            colvarNIFProfessor.MaxLength = 0
            colvarNIFProfessor.AutoIncrement = False
            colvarNIFProfessor.IsNullable = True
            colvarNIFProfessor.IsPrimaryKey = False
            colvarNIFProfessor.IsForeignKey = False
            colvarNIFProfessor.IsReadOnly = False
            schemaTable.Columns.Add(colvarNIFProfessor)
            
            ' DataEnvio is a nullable DateTime; its property reads NULL as 1900-01-01.
            Dim colvarDataEnvio As TableSchema.TableColumn
            colvarDataEnvio = New TableSchema.TableColumn(schemaTable)
            colvarDataEnvio.ColumnName = "DataEnvio"
            colvarDataEnvio.DataType = DbType.DateTime
            colvarDataEnvio.MaxLength = 0
            colvarDataEnvio.AutoIncrement = False
            colvarDataEnvio.IsNullable = True
            colvarDataEnvio.IsPrimaryKey = False
            colvarDataEnvio.IsForeignKey = False
            colvarDataEnvio.IsReadOnly = False
            schemaTable.Columns.Add(colvarDataEnvio)
            
            Dim colvarEmailDe As TableSchema.TableColumn
            colvarEmailDe = New TableSchema.TableColumn(schemaTable)
            colvarEmailDe.ColumnName = "EmailDe"
            colvarEmailDe.DataType = DbType.AnsiString
            colvarEmailDe.MaxLength = 255
            colvarEmailDe.AutoIncrement = False
            colvarEmailDe.IsNullable = True
            colvarEmailDe.IsPrimaryKey = False
            colvarEmailDe.IsForeignKey = False
            colvarEmailDe.IsReadOnly = False
            schemaTable.Columns.Add(colvarEmailDe)
            
            Dim colvarEmailPara As TableSchema.TableColumn
            colvarEmailPara = New TableSchema.TableColumn(schemaTable)
            colvarEmailPara.ColumnName = "EmailPara"
            colvarEmailPara.DataType = DbType.AnsiString
            colvarEmailPara.MaxLength = 255
            colvarEmailPara.AutoIncrement = False
            colvarEmailPara.IsNullable = True
            colvarEmailPara.IsPrimaryKey = False
            colvarEmailPara.IsForeignKey = False
            colvarEmailPara.IsReadOnly = False
            schemaTable.Columns.Add(colvarEmailPara)
            
            Dim colvarAssunto As TableSchema.TableColumn
            colvarAssunto = New TableSchema.TableColumn(schemaTable)
            colvarAssunto.ColumnName = "Assunto"
            colvarAssunto.DataType = DbType.AnsiString
            colvarAssunto.MaxLength = 255
            colvarAssunto.AutoIncrement = False
            colvarAssunto.IsNullable = True
            colvarAssunto.IsPrimaryKey = False
            colvarAssunto.IsForeignKey = False
            colvarAssunto.IsReadOnly = False
            schemaTable.Columns.Add(colvarAssunto)
            
            Dim colvarTextoEmail As TableSchema.TableColumn
            colvarTextoEmail = New TableSchema.TableColumn(schemaTable)
            colvarTextoEmail.ColumnName = "TextoEmail"
            colvarTextoEmail.DataType = DbType.AnsiString
            ' TextoEmail takes Integer.MaxValue as its length, so the schema sets no practical
            ' limit on it, unlike the 255-character text columns around it.
            colvarTextoEmail.MaxLength = Integer.MaxValue
            colvarTextoEmail.AutoIncrement = False
            colvarTextoEmail.IsNullable = True
            colvarTextoEmail.IsPrimaryKey = False
            colvarTextoEmail.IsForeignKey = False
            colvarTextoEmail.IsReadOnly = False
            schemaTable.Columns.Add(colvarTextoEmail)
            
            Dim colvarNomeDestinatario As TableSchema.TableColumn
            colvarNomeDestinatario = New TableSchema.TableColumn(schemaTable)
            colvarNomeDestinatario.ColumnName = "NomeDestinatario"
            colvarNomeDestinatario.DataType = DbType.AnsiString
            colvarNomeDestinatario.MaxLength = 255
            colvarNomeDestinatario.AutoIncrement = False
            colvarNomeDestinatario.IsNullable = True
            colvarNomeDestinatario.IsPrimaryKey = False
            colvarNomeDestinatario.IsForeignKey = False
            colvarNomeDestinatario.IsReadOnly = False
            schemaTable.Columns.Add(colvarNomeDestinatario)
            
            ' The only Boolean column. Its property reads NULL as False, so
            ' EnvioComSucessoHasValue is the only way to tell an unknown result from a recorded
            ' False.
            Dim colvarEnvioComSucesso As TableSchema.TableColumn
            colvarEnvioComSucesso = New TableSchema.TableColumn(schemaTable)
            colvarEnvioComSucesso.ColumnName = "EnvioComSucesso"
            colvarEnvioComSucesso.DataType = DbType.Boolean
            colvarEnvioComSucesso.MaxLength = 0
            colvarEnvioComSucesso.AutoIncrement = False
            colvarEnvioComSucesso.IsNullable = True
            colvarEnvioComSucesso.IsPrimaryKey = False
            colvarEnvioComSucesso.IsForeignKey = False
            colvarEnvioComSucesso.IsReadOnly = False
            schemaTable.Columns.Add(colvarEnvioComSucesso)
            
            Dim colvarAnexos As TableSchema.TableColumn
            colvarAnexos = New TableSchema.TableColumn(schemaTable)
            colvarAnexos.ColumnName = "Anexos"
            colvarAnexos.DataType = DbType.AnsiString
            colvarAnexos.MaxLength = 255
            colvarAnexos.AutoIncrement = False
            colvarAnexos.IsNullable = True
            colvarAnexos.IsPrimaryKey = False
            colvarAnexos.IsForeignKey = False
            colvarAnexos.IsReadOnly = False
            schemaTable.Columns.Add(colvarAnexos)
            
            Dim colvarFk_Utilizador As TableSchema.TableColumn
            colvarFk_Utilizador = New TableSchema.TableColumn(schemaTable)
            colvarFk_Utilizador.ColumnName = "FK_Utilizador"
            colvarFk_Utilizador.DataType = DbType.Int32
            colvarFk_Utilizador.MaxLength = 0
            colvarFk_Utilizador.AutoIncrement = False
            colvarFk_Utilizador.IsNullable = True
            colvarFk_Utilizador.IsPrimaryKey = False
            colvarFk_Utilizador.IsForeignKey = False
            colvarFk_Utilizador.IsReadOnly = False
            schemaTable.Columns.Add(colvarFk_Utilizador)
            
            Dim colvarTipoUtilizador As TableSchema.TableColumn
            colvarTipoUtilizador = New TableSchema.TableColumn(schemaTable)
            colvarTipoUtilizador.ColumnName = "TipoUtilizador"
            colvarTipoUtilizador.DataType = DbType.AnsiString
            colvarTipoUtilizador.MaxLength = 255
            colvarTipoUtilizador.AutoIncrement = False
            colvarTipoUtilizador.IsNullable = True
            colvarTipoUtilizador.IsPrimaryKey = False
            colvarTipoUtilizador.IsForeignKey = False
            colvarTipoUtilizador.IsReadOnly = False
            schemaTable.Columns.Add(colvarTipoUtilizador)
            
            Dim colvarEnderecoIP As TableSchema.TableColumn
            colvarEnderecoIP = New TableSchema.TableColumn(schemaTable)
            colvarEnderecoIP.ColumnName = "EnderecoIP"
            colvarEnderecoIP.DataType = DbType.AnsiString
            colvarEnderecoIP.MaxLength = 50
            colvarEnderecoIP.AutoIncrement = False
            colvarEnderecoIP.IsNullable = True
            colvarEnderecoIP.IsPrimaryKey = False
            colvarEnderecoIP.IsForeignKey = False
            colvarEnderecoIP.IsReadOnly = False
            schemaTable.Columns.Add(colvarEnderecoIP)
            
            ' FK_UtilizadorApagou, TipoUtilizadorApagou and EnderecoIPApagou have the same types
            ' and sizes as FK_Utilizador, TipoUtilizador and EnderecoIP above.
            Dim colvarFk_UtilizadorApagou As TableSchema.TableColumn
            colvarFk_UtilizadorApagou = New TableSchema.TableColumn(schemaTable)
            colvarFk_UtilizadorApagou.ColumnName = "FK_UtilizadorApagou"
            colvarFk_UtilizadorApagou.DataType = DbType.Int32
            colvarFk_UtilizadorApagou.MaxLength = 0
            colvarFk_UtilizadorApagou.AutoIncrement = False
            colvarFk_UtilizadorApagou.IsNullable = True
            colvarFk_UtilizadorApagou.IsPrimaryKey = False
            colvarFk_UtilizadorApagou.IsForeignKey = False
            colvarFk_UtilizadorApagou.IsReadOnly = False
            schemaTable.Columns.Add(colvarFk_UtilizadorApagou)
            
            Dim colvarTipoUtilizadorApagou As TableSchema.TableColumn
            colvarTipoUtilizadorApagou = New TableSchema.TableColumn(schemaTable)
            colvarTipoUtilizadorApagou.ColumnName = "TipoUtilizadorApagou"
            colvarTipoUtilizadorApagou.DataType = DbType.AnsiString
            colvarTipoUtilizadorApagou.MaxLength = 255
            colvarTipoUtilizadorApagou.AutoIncrement = False
            colvarTipoUtilizadorApagou.IsNullable = True
            colvarTipoUtilizadorApagou.IsPrimaryKey = False
            colvarTipoUtilizadorApagou.IsForeignKey = False
            colvarTipoUtilizadorApagou.IsReadOnly = False
            schemaTable.Columns.Add(colvarTipoUtilizadorApagou)
            
            Dim colvarEnderecoIPApagou As TableSchema.TableColumn
            colvarEnderecoIPApagou = New TableSchema.TableColumn(schemaTable)
            colvarEnderecoIPApagou.ColumnName = "EnderecoIPApagou"
            colvarEnderecoIPApagou.DataType = DbType.AnsiString
            colvarEnderecoIPApagou.MaxLength = 50
            colvarEnderecoIPApagou.AutoIncrement = False
            colvarEnderecoIPApagou.IsNullable = True
            colvarEnderecoIPApagou.IsPrimaryKey = False
            colvarEnderecoIPApagou.IsForeignKey = False
            colvarEnderecoIPApagou.IsReadOnly = False
            schemaTable.Columns.Add(colvarEnderecoIPApagou)
            
            ' The four audit columns come last, at indexes 20 to 23. CreatedOn and ModifiedOn are
            ' nullable DateTimes; CreatedBy and ModifiedBy hold up to 50 characters.
            Dim colvarCreatedOn As TableSchema.TableColumn
            colvarCreatedOn = New TableSchema.TableColumn(schemaTable)
            colvarCreatedOn.ColumnName = "CreatedOn"
            colvarCreatedOn.DataType = DbType.DateTime
            colvarCreatedOn.MaxLength = 0
            colvarCreatedOn.AutoIncrement = False
            colvarCreatedOn.IsNullable = True
            colvarCreatedOn.IsPrimaryKey = False
            colvarCreatedOn.IsForeignKey = False
            colvarCreatedOn.IsReadOnly = False
            schemaTable.Columns.Add(colvarCreatedOn)
            
            Dim colvarCreatedBy As TableSchema.TableColumn
            colvarCreatedBy = New TableSchema.TableColumn(schemaTable)
            colvarCreatedBy.ColumnName = "CreatedBy"
            colvarCreatedBy.DataType = DbType.AnsiString
            colvarCreatedBy.MaxLength = 50
            colvarCreatedBy.AutoIncrement = False
            colvarCreatedBy.IsNullable = True
            colvarCreatedBy.IsPrimaryKey = False
            colvarCreatedBy.IsForeignKey = False
            colvarCreatedBy.IsReadOnly = False
            schemaTable.Columns.Add(colvarCreatedBy)
            
            Dim colvarModifiedOn As TableSchema.TableColumn
            colvarModifiedOn = New TableSchema.TableColumn(schemaTable)
            colvarModifiedOn.ColumnName = "ModifiedOn"
            colvarModifiedOn.DataType = DbType.DateTime
            colvarModifiedOn.MaxLength = 0
            colvarModifiedOn.AutoIncrement = False
            colvarModifiedOn.IsNullable = True
            colvarModifiedOn.IsPrimaryKey = False
            colvarModifiedOn.IsForeignKey = False
            colvarModifiedOn.IsReadOnly = False
            schemaTable.Columns.Add(colvarModifiedOn)
            
            Dim colvarModifiedBy As TableSchema.TableColumn
            colvarModifiedBy = New TableSchema.TableColumn(schemaTable)
            colvarModifiedBy.ColumnName = "ModifiedBy"
            colvarModifiedBy.DataType = DbType.AnsiString
            colvarModifiedBy.MaxLength = 50
            colvarModifiedBy.AutoIncrement = False
            colvarModifiedBy.IsNullable = True
            colvarModifiedBy.IsPrimaryKey = False
            colvarModifiedBy.IsForeignKey = False
            colvarModifiedBy.IsReadOnly = False
            schemaTable.Columns.Add(colvarModifiedBy)
            
            ' Assigned only after all 24 columns are added, so code that finds BaseSchema set
            ' never sees a part-built column list.
            BaseSchema = schemaTable
            'add this schema to the provider
            'so we can query it later
            DataService.Providers("SubSonicProviderIdentificacao").AddSchema("E_EmailApagado",schemaTable)
        End If
    End Sub

    ''' <summary>
    ''' Returns a SubSonic Query over this table. It goes through Schema rather than BaseSchema so
    ''' the schema is built even if no instance has been created yet.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function
#End Region

#Region "Props"
  
    ''' <summary>
    ''' Primary key value. It reads without a null check because the column is declared
    ''' non-nullable; on a new record it holds whatever the defaults gave it until the database
    ''' assigns the identity on save.
    ''' </summary>
    <XmlAttribute("Pk_EmailApagado")> _
    Public Property [Pk_EmailApagado]() As Integer
        Get
            Return GetColumnValue(Of Integer)(Columns.Pk_EmailApagado)
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Pk_EmailApagado, value)
        End Set
    End Property
      
    ''' <summary>
    ''' Reads through a nullable Integer so a NULL column does not fail to convert. NULL comes back
    ''' as 0, which cannot be told apart from a stored 0 without Fk_EmailEnviadoHasValue.
    ''' </summary>
    <XmlAttribute("Fk_EmailEnviado")> _
    Public Property [Fk_EmailEnviado]() As Integer
        Get
            ' Example: a row with FK_EmailEnviado NULL gives val with no value and the getter
            ' returns 0; a row with 42 returns 42.
            Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_EmailEnviado)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_EmailEnviado, value)
        End Set
    End Property
    
    ''' <summary>
    ''' Marked XmlIgnore so only the value property is serialized. Reading it reports whether the
    ''' column is non-NULL; writing it is the only way through this class to put NULL back into the
    ''' column.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_EmailEnviadoHasValue() As Boolean
        Get
            If (GetColumnValue(Of Integer?)(Columns.Fk_EmailEnviado) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	' The current value is read first so that setting True on a column that already has a
        	' value leaves that value alone.
        	Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_EmailEnviado)
            ' False always clears the column to NULL, whatever it held. True sets 0 only when the
            ' column is NULL; for example, HasValue = True on a column holding 7 keeps 7.
            If (Not value) Then
		        SetColumnValue(Columns.Fk_EmailEnviado, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	' Placeholder used when HasValue is turned on for a NULL column; the record then
            	' reads 0 and HasValue reports True.
            	SetColumnValue(Columns.Fk_EmailEnviado, 0)
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' String columns are passed through as they are: NULL reads as Nothing and there is no
    ''' HasValue companion. Length limits from the schema are not checked here.
    ''' </summary>
    <XmlAttribute("Programa")> _
    Public Property [Programa]() As String
        Get
            Return GetColumnValue(Of String)(Columns.Programa)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Programa, value)
        End Set
    End Property
      
    ''' <summary>
    ''' Same read rule as Fk_EmailEnviado: NULL reads as 0, and Fk_TurmaHasValue tells NULL apart
    ''' from a real 0.
    ''' </summary>
    <XmlAttribute("Fk_Turma")> _
    Public Property [Fk_Turma]() As Integer
        Get
            Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Turma)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Turma, value)
        End Set
    End Property
    
    ''' <summary>
    ''' Same set rule as the other HasValue properties: False stores NULL, and True stores 0 only
    ''' when the column was NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_TurmaHasValue() As Boolean
        Get
            If (GetColumnValue(Of Integer?)(Columns.Fk_Turma) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Turma)
            If (Not value) Then
		        SetColumnValue(Columns.Fk_Turma, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	SetColumnValue(Columns.Fk_Turma, 0)
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' NULL reads as 0; Fk_ProfessorHasValue tells NULL apart from a stored 0.
    ''' </summary>
    <XmlAttribute("Fk_Professor")> _
    Public Property [Fk_Professor]() As Integer
        Get
            Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Professor, value)
        End Set
    End Property
    
    ''' <summary>
    ''' False clears FK_Professor to NULL; True fills in 0 only if it was NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_ProfessorHasValue() As Boolean
        Get
            If (GetColumnValue(Of Integer?)(Columns.Fk_Professor) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Professor)
            If (Not value) Then
		        SetColumnValue(Columns.Fk_Professor, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	SetColumnValue(Columns.Fk_Professor, 0)
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' NULL reads as 0, so a caller that must tell a missing NIFProfessor from 0 should check
    ''' NIFProfessorHasValue.
    ''' </summary>
    <XmlAttribute("NIFProfessor")> _
    Public Property [NIFProfessor]() As Integer
        Get
            Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.NIFProfessor)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.NIFProfessor, value)
        End Set
    End Property
    
    ''' <summary>
    ''' False clears NIFProfessor to NULL; True fills in 0 only if it was NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property NIFProfessorHasValue() As Boolean
        Get
            If (GetColumnValue(Of Integer?)(Columns.NIFProfessor) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.NIFProfessor)
            If (Not value) Then
		        SetColumnValue(Columns.NIFProfessor, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	SetColumnValue(Columns.NIFProfessor, 0)
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' Reads NULL as 1 January 1900 instead of DateTime.MinValue, so date comparisons against a
    ''' NULL DataEnvio see that fixed date.
    ''' </summary>
    <XmlAttribute("DataEnvio")> _
    Public Property [DataEnvio]() As DateTime
        Get
            Dim val as DateTime? = GetColumnValue(Of DateTime?)(Columns.DataEnvio)
            If Not val.HasValue Then
                ' Example: a row with DataEnvio NULL makes the getter return 1900-01-01 00:00;
                ' DataEnvioHasValue returns False for the same row.
                Return new DateTime(1900, 1, 1)
            End If
            Return val.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.DataEnvio, value)
        End Set
    End Property
    
    ''' <summary>
    ''' Tells a real DataEnvio apart from the 1900-01-01 substitute, which matters if 1900-01-01
    ''' could also be stored as a real date.
    ''' </summary>
    <XmlIgnore()> _
    Public Property DataEnvioHasValue() As Boolean
        Get
            If (GetColumnValue(Of DateTime?)(Columns.DataEnvio) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as DateTime? = GetColumnValue(Of DateTime?)(Columns.DataEnvio)
            If (Not value) Then
		        SetColumnValue(Columns.DataEnvio, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	' Uses the same 1900-01-01 value the getter uses for NULL, so after HasValue =
            	' True on a NULL column the property reads the same as before but the column is no
            	' longer NULL.
            	SetColumnValue(Columns.DataEnvio, new DateTime(1900, 1, 1))
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' Sender address text, up to 255 characters in the schema; NULL reads as Nothing.
    ''' </summary>
    <XmlAttribute("EmailDe")> _
    Public Property [EmailDe]() As String
        Get
            Return GetColumnValue(Of String)(Columns.EmailDe)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.EmailDe, value)
        End Set
    End Property
      
    <XmlAttribute("EmailPara")> _
    Public Property [EmailPara]() As String
        Get
            Return GetColumnValue(Of String)(Columns.EmailPara)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.EmailPara, value)
        End Set
    End Property
      
    <XmlAttribute("Assunto")> _
    Public Property [Assunto]() As String
        Get
            Return GetColumnValue(Of String)(Columns.Assunto)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Assunto, value)
        End Set
    End Property
      
    ''' <summary>
    ''' Body text, passed through as is; the schema length is Integer.MaxValue, so there is no size
    ''' limit to stay within here.
    ''' </summary>
    <XmlAttribute("TextoEmail")> _
    Public Property [TextoEmail]() As String
        Get
            Return GetColumnValue(Of String)(Columns.TextoEmail)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.TextoEmail, value)
        End Set
    End Property
      
    <XmlAttribute("NomeDestinatario")> _
    Public Property [NomeDestinatario]() As String
        Get
            Return GetColumnValue(Of String)(Columns.NomeDestinatario)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.NomeDestinatario, value)
        End Set
    End Property
      
    ''' <summary>
    ''' Reads NULL as False, so an unset result and a recorded failure both read False.
    ''' </summary>
    <XmlAttribute("EnvioComSucesso")> _
    Public Property [EnvioComSucesso]() As Boolean
        Get
            Dim val as Boolean? = GetColumnValue(Of Boolean?)(Columns.EnvioComSucesso)
            If Not val.HasValue Then
                ' Example: a row with EnvioComSucesso NULL returns False here while
                ' EnvioComSucessoHasValue also returns False; a stored False returns False with
                ' HasValue True.
                Return False
            End If
            Return val.Value
        End Get
        Set(ByVal value As Boolean)
            SetColumnValue(Columns.EnvioComSucesso, value)
        End Set
    End Property
    
    ''' <summary>
    ''' The only way through this class to tell a NULL EnvioComSucesso from a stored False.
    ''' </summary>
    <XmlIgnore()> _
    Public Property EnvioComSucessoHasValue() As Boolean
        Get
            If (GetColumnValue(Of Boolean?)(Columns.EnvioComSucesso) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as Boolean? = GetColumnValue(Of Boolean?)(Columns.EnvioComSucesso)
            If (Not value) Then
		        SetColumnValue(Columns.EnvioComSucesso, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	' Turning HasValue on for a NULL column stores False, which keeps the property
            	' value unchanged while making the column non-NULL.
            	SetColumnValue(Columns.EnvioComSucesso, False)
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' Anexos is a single text value of up to 255 characters in the schema; this property does not
    ''' split or parse it.
    ''' </summary>
    <XmlAttribute("Anexos")> _
    Public Property [Anexos]() As String
        Get
            Return GetColumnValue(Of String)(Columns.Anexos)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.Anexos, value)
        End Set
    End Property
      
    ''' <summary>
    ''' NULL reads as 0; Fk_UtilizadorHasValue tells NULL apart from a stored 0.
    ''' </summary>
    <XmlAttribute("Fk_Utilizador")> _
    Public Property [Fk_Utilizador]() As Integer
        Get
            Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Utilizador)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_Utilizador, value)
        End Set
    End Property
    
    ''' <summary>
    ''' False clears FK_Utilizador to NULL; True fills in 0 only when it was NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_UtilizadorHasValue() As Boolean
        Get
            If (GetColumnValue(Of Integer?)(Columns.Fk_Utilizador) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Utilizador)
            If (Not value) Then
		        SetColumnValue(Columns.Fk_Utilizador, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	SetColumnValue(Columns.Fk_Utilizador, 0)
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' Text up to 255 characters, passed through unchanged; NULL reads as Nothing.
    ''' </summary>
    <XmlAttribute("TipoUtilizador")> _
    Public Property [TipoUtilizador]() As String
        Get
            Return GetColumnValue(Of String)(Columns.TipoUtilizador)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.TipoUtilizador, value)
        End Set
    End Property
      
    <XmlAttribute("EnderecoIP")> _
    Public Property [EnderecoIP]() As String
        Get
            Return GetColumnValue(Of String)(Columns.EnderecoIP)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.EnderecoIP, value)
        End Set
    End Property
      
    ''' <summary>
    ''' NULL reads as 0; Fk_UtilizadorApagouHasValue tells NULL apart from a stored 0.
    ''' </summary>
    <XmlAttribute("Fk_UtilizadorApagou")> _
    Public Property [Fk_UtilizadorApagou]() As Integer
        Get
            Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_UtilizadorApagou)
            If Not val.HasValue Then
                Return 0
            End If
            Return val.Value
        End Get
        Set(ByVal value As Integer)
            SetColumnValue(Columns.Fk_UtilizadorApagou, value)
        End Set
    End Property
    
    ''' <summary>
    ''' False clears FK_UtilizadorApagou to NULL; True fills in 0 only when it was NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property Fk_UtilizadorApagouHasValue() As Boolean
        Get
            If (GetColumnValue(Of Integer?)(Columns.Fk_UtilizadorApagou) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as Integer? = GetColumnValue(Of Integer?)(Columns.Fk_UtilizadorApagou)
            If (Not value) Then
		        SetColumnValue(Columns.Fk_UtilizadorApagou, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	SetColumnValue(Columns.Fk_UtilizadorApagou, 0)
            End If
        End Set
    End Property
      
    <XmlAttribute("TipoUtilizadorApagou")> _
    Public Property [TipoUtilizadorApagou]() As String
        Get
            Return GetColumnValue(Of String)(Columns.TipoUtilizadorApagou)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.TipoUtilizadorApagou, value)
        End Set
    End Property
      
    <XmlAttribute("EnderecoIPApagou")> _
    Public Property [EnderecoIPApagou]() As String
        Get
            Return GetColumnValue(Of String)(Columns.EnderecoIPApagou)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.EnderecoIPApagou, value)
        End Set
    End Property
      
    ''' <summary>
    ''' Audit date; NULL reads as 1900-01-01, the same substitute as DataEnvio.
    ''' </summary>
    <XmlAttribute("CreatedOn")> _
    Public Property [CreatedOn]() As DateTime
        Get
            Dim val as DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            If Not val.HasValue Then
                Return new DateTime(1900, 1, 1)
            End If
            Return val.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.CreatedOn, value)
        End Set
    End Property
    
    ''' <summary>
    ''' False clears CreatedOn to NULL; True stores 1900-01-01 only when it was NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property CreatedOnHasValue() As Boolean
        Get
            If (GetColumnValue(Of DateTime?)(Columns.CreatedOn) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
            If (Not value) Then
		        SetColumnValue(Columns.CreatedOn, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	SetColumnValue(Columns.CreatedOn, new DateTime(1900, 1, 1))
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' Audit text up to 50 characters in the schema; passed through unchanged.
    ''' </summary>
    <XmlAttribute("CreatedBy")> _
    Public Property [CreatedBy]() As String
        Get
            Return GetColumnValue(Of String)(Columns.CreatedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.CreatedBy, value)
        End Set
    End Property
      
    ''' <summary>
    ''' Audit date; NULL reads as 1900-01-01, the same substitute as CreatedOn.
    ''' </summary>
    <XmlAttribute("ModifiedOn")> _
    Public Property [ModifiedOn]() As DateTime
        Get
            Dim val as DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            If Not val.HasValue Then
                Return new DateTime(1900, 1, 1)
            End If
            Return val.Value
        End Get
        Set(ByVal value As DateTime)
            SetColumnValue(Columns.ModifiedOn, value)
        End Set
    End Property
    
    ''' <summary>
    ''' False clears ModifiedOn to NULL; True stores 1900-01-01 only when it was NULL.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ModifiedOnHasValue() As Boolean
        Get
            If (GetColumnValue(Of DateTime?)(Columns.ModifiedOn) Is Nothing) Then
            	Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal value As Boolean)
        	Dim val as DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
            If (Not value) Then
		        SetColumnValue(Columns.ModifiedOn, Nothing)
        	ElseIf (value And Not val.HasValue) Then
            	SetColumnValue(Columns.ModifiedOn, new DateTime(1900, 1, 1))
            End If
        End Set
    End Property
      
    ''' <summary>
    ''' Audit text up to 50 characters in the schema; passed through unchanged.
    ''' </summary>
    <XmlAttribute("ModifiedBy")> _
    Public Property [ModifiedBy]() As String
        Get
            Return GetColumnValue(Of String)(Columns.ModifiedBy)
        End Get
        Set(ByVal value As String)
            SetColumnValue(Columns.ModifiedBy, value)
        End Set
    End Property
      
#End Region


  
#Region "Shared Query Methods"
    
		''' <summary>
		''' Builds a new record from 23 column values (every column except the auto-increment key)
		''' and saves it as an insert. Nullable numeric and date arguments are value types here, so
		''' this path cannot store NULL in them: passing 0 stores 0, and passing 1900-01-01 stores
		''' that date. Callers needing NULL must build an instance, set the HasValue properties to
		''' False and save it themselves.
		''' </summary>
		Public Shared Sub Insert(varFk_EmailEnviado As Integer,varPrograma As String,varFk_Turma As Integer,varFk_Professor As Integer,varNIFProfessor As Integer,varDataEnvio As DateTime,varEmailDe As String,varEmailPara As String,varAssunto As String,varTextoEmail As String,varNomeDestinatario As String,varEnvioComSucesso As Boolean,varAnexos As String,varFk_Utilizador As Integer,varTipoUtilizador As String,varEnderecoIP As String,varFk_UtilizadorApagou As Integer,varTipoUtilizadorApagou As String,varEnderecoIPApagou As String,varCreatedOn As DateTime,varCreatedBy As String,varModifiedOn As DateTime,varModifiedBy As String)
	    ' The parameterless constructor applies defaults and marks the record new, so the Save
	    ' below inserts a row.
	    Dim newItem As New EmailApagado()

		' Each assignment goes through the public property setter, so every column is set
		' explicitly, including to 0, an empty string or Nothing, and overrides any default.
		newItem.Fk_EmailEnviado = varFk_EmailEnviado
    		
		newItem.Programa = varPrograma
    		
		newItem.Fk_Turma = varFk_Turma
    		
		newItem.Fk_Professor = varFk_Professor
    		
		newItem.NIFProfessor = varNIFProfessor
    		
		newItem.DataEnvio = varDataEnvio
    		
		newItem.EmailDe = varEmailDe
    		
		newItem.EmailPara = varEmailPara
    		
		newItem.Assunto = varAssunto
    		
		newItem.TextoEmail = varTextoEmail
    		
		newItem.NomeDestinatario = varNomeDestinatario
    		
		' A False argument is stored as False, not NULL; the Boolean column cannot be left unset
		' through this method.
		newItem.EnvioComSucesso = varEnvioComSucesso
    		
		newItem.Anexos = varAnexos
    		
		newItem.Fk_Utilizador = varFk_Utilizador
    		
		newItem.TipoUtilizador = varTipoUtilizador
    		
		newItem.EnderecoIP = varEnderecoIP
    		
		newItem.Fk_UtilizadorApagou = varFk_UtilizadorApagou
    		
		newItem.TipoUtilizadorApagou = varTipoUtilizadorApagou
    		
		newItem.EnderecoIPApagou = varEnderecoIPApagou
    		
		' The audit columns are taken from the arguments like any other column, so the caller
		' supplies both dates and user names.
		newItem.CreatedOn = varCreatedOn
    		
		newItem.CreatedBy = varCreatedBy
    		
		newItem.ModifiedOn = varModifiedOn
    		
		newItem.ModifiedBy = varModifiedBy
    	
	    ' Inside a web request, the HTTP context's user name is passed to Save; outside one, for
	    ' example in a service or test, the thread principal's name is used instead.
	    If System.Web.HttpContext.Current IsNot Nothing Then
			newItem.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
	       	' Used when there is no current HTTP context; the name passed to Save comes from
	       	' Thread.CurrentPrincipal.
	       	newItem.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
    End Sub
    
		''' <summary>
		''' Overwrites an existing row identified by varPk_EmailApagado with all 24 supplied values,
		''' without loading the row first. Every column is written from the arguments, so a caller
		''' must pass the current values for any columns it means to keep. As with Insert, nullable
		''' columns cannot be set to NULL through these value-type parameters.
		''' </summary>
		Public Shared Sub Update(varPk_EmailApagado As Integer,varFk_EmailEnviado As Integer,varPrograma As String,varFk_Turma As Integer,varFk_Professor As Integer,varNIFProfessor As Integer,varDataEnvio As DateTime,varEmailDe As String,varEmailPara As String,varAssunto As String,varTextoEmail As String,varNomeDestinatario As String,varEnvioComSucesso As Boolean,varAnexos As String,varFk_Utilizador As Integer,varTipoUtilizador As String,varEnderecoIP As String,varFk_UtilizadorApagou As Integer,varTipoUtilizadorApagou As String,varEnderecoIPApagou As String,varCreatedOn As DateTime,varCreatedBy As String,varModifiedOn As DateTime,varModifiedBy As String)
	    ' A fresh instance is used rather than a loaded one; it is marked as an existing row a few
	    ' lines below, before saving.
	    Dim newItem As New EmailApagado()

 		' The key must be set so the save targets the intended row; a key that matches no row
 		' leaves the table unchanged.
 		newItem.Pk_EmailApagado = varPk_EmailApagado
		newItem.Fk_EmailEnviado = varFk_EmailEnviado
    		
		newItem.Programa = varPrograma
    		
		newItem.Fk_Turma = varFk_Turma
    		
		newItem.Fk_Professor = varFk_Professor
    		
		newItem.NIFProfessor = varNIFProfessor
    		
		newItem.DataEnvio = varDataEnvio
    		
		newItem.EmailDe = varEmailDe
    		
		newItem.EmailPara = varEmailPara
    		
		newItem.Assunto = varAssunto
    		
		newItem.TextoEmail = varTextoEmail
    		
		newItem.NomeDestinatario = varNomeDestinatario
    		
		newItem.EnvioComSucesso = varEnvioComSucesso
    		
		newItem.Anexos = varAnexos
    		
		newItem.Fk_Utilizador = varFk_Utilizador
    		
		newItem.TipoUtilizador = varTipoUtilizador
    		
		newItem.EnderecoIP = varEnderecoIP
    		
		newItem.Fk_UtilizadorApagou = varFk_UtilizadorApagou
    		
		newItem.TipoUtilizadorApagou = varTipoUtilizadorApagou
    		
		newItem.EnderecoIPApagou = varEnderecoIPApagou
    		
		newItem.CreatedOn = varCreatedOn
    		
		newItem.CreatedBy = varCreatedBy
    		
		newItem.ModifiedOn = varModifiedOn
    		
		newItem.ModifiedBy = varModifiedBy
    	' Clears the new-record flag set by the constructor, so Save issues an update keyed on
    	' PK_EmailApagado instead of inserting a second row.
    	newItem.IsNew = False
        
	    ' The same identity choice as Insert: the web request user when a context exists,
	    ' otherwise the thread principal.
	    If System.Web.HttpContext.Current IsNot Nothing Then
			newItem.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
	       	newItem.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
    End Sub
    
#End Region

	#Region "Columns Struct"
	''' <summary>
	''' Shared accessors return column metadata by position, so they depend on the Add order in
	''' GetTableSchema: index 0 is the key and each later index follows that order.
	''' </summary>
	Public Shared ReadOnly Property Pk_EmailApagadoColumn() As TableSchema.TableColumn
        Get
            ' Goes through Schema, so reading any column accessor builds the schema on first use
            ' if needed.
            Return Schema.Columns(0)
        End Get
    End Property
    
    Public Shared ReadOnly Property Fk_EmailEnviadoColumn() As TableSchema.TableColumn
        Get
            ' Index 1 is FK_EmailEnviado, the second column added in GetTableSchema.
            Return Schema.Columns(1)
        End Get
    End Property
    
    Public Shared ReadOnly Property ProgramaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(2)
        End Get
    End Property
    
    Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(3)
        End Get
    End Property
    
    Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(4)
        End Get
    End Property
    
    Public Shared ReadOnly Property NIFProfessorColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(5)
        End Get
    End Property
    
    Public Shared ReadOnly Property DataEnvioColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(6)
        End Get
    End Property
    
    Public Shared ReadOnly Property EmailDeColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(7)
        End Get
    End Property
    
    Public Shared ReadOnly Property EmailParaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(8)
        End Get
    End Property
    
    Public Shared ReadOnly Property AssuntoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(9)
        End Get
    End Property
    
    Public Shared ReadOnly Property TextoEmailColumn() As TableSchema.TableColumn
        Get
            ' Index 10 is TextoEmail, the column with the Integer.MaxValue length.
            Return Schema.Columns(10)
        End Get
    End Property
    
    Public Shared ReadOnly Property NomeDestinatarioColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(11)
        End Get
    End Property
    
    Public Shared ReadOnly Property EnvioComSucessoColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(12)
        End Get
    End Property
    
    Public Shared ReadOnly Property AnexosColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(13)
        End Get
    End Property
    
    Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(14)
        End Get
    End Property
    
    Public Shared ReadOnly Property TipoUtilizadorColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(15)
        End Get
    End Property
    
    Public Shared ReadOnly Property EnderecoIPColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(16)
        End Get
    End Property
    
    Public Shared ReadOnly Property Fk_UtilizadorApagouColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(17)
        End Get
    End Property
    
    Public Shared ReadOnly Property TipoUtilizadorApagouColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(18)
        End Get
    End Property
    
    Public Shared ReadOnly Property EnderecoIPApagouColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(19)
        End Get
    End Property
    
    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            ' Index 20 is CreatedOn, the first of the four audit columns that end the list.
            Return Schema.Columns(20)
        End Get
    End Property
    
    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(21)
        End Get
    End Property
    
    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(22)
        End Get
    End Property
    
    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            ' Index 23 is the last column, ModifiedBy; with 24 columns added, any higher index
            ' would be out of range.
            Return Schema.Columns(23)
        End Get
    End Property
    
	#End Region	

#Region "Columns Struct"
	''' <summary>
	''' Holds the database column names as shared strings, which the properties pass to
	''' GetColumnValue and SetColumnValue. The values must match the ColumnName strings in
	''' GetTableSchema exactly, including the upper-case FK_ and PK_ prefixes that differ from the
	''' member names.
	''' </summary>
	Public Structure Columns
		''' <summary>
		''' Visual Basic requires a structure to declare at least one instance member; this field
		''' meets that rule and is read nowhere in this class.
		''' </summary>
		Public x As Integer
        ''' <summary>
        ''' The member names follow the property names while the values follow the database, for
        ''' example Pk_EmailApagado maps to "PK_EmailApagado". Look-ups go by the string value, not
        ''' the member name.
        ''' </summary>
        Public Shared Pk_EmailApagado As String = "PK_EmailApagado" 
						        Public Shared Fk_EmailEnviado As String = "FK_EmailEnviado" 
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
						        Public Shared Anexos As String = "Anexos" 
						        Public Shared Fk_Utilizador As String = "FK_Utilizador" 
						        Public Shared TipoUtilizador As String = "TipoUtilizador" 
						        Public Shared EnderecoIP As String = "EnderecoIP" 
						        Public Shared Fk_UtilizadorApagou As String = "FK_UtilizadorApagou" 
						        Public Shared TipoUtilizadorApagou As String = "TipoUtilizadorApagou" 
						        Public Shared EnderecoIPApagou As String = "EnderecoIPApagou" 
						        Public Shared CreatedOn As String = "CreatedOn" 
						        Public Shared CreatedBy As String = "CreatedBy" 
						        Public Shared ModifiedOn As String = "ModifiedOn" 
						        Public Shared ModifiedBy As String = "ModifiedBy" 
					End Structure
#End Region

End Class
End Namespace
