' Maps the dbo.D_Empresas table onto a SubSonic ActiveRecord class, Empresa, where each instance
' holds one row. GetTableSchema builds a shared schema once and registers it with the
' SubSonicProvider data provider. The constructors, the Schema property, CreateQuery and the typed
' column accessors all read that schema, and every constructor builds it before it touches row
' data. Properties read and write row values by the database names in the Columns structure. A
' null number reads as 0 and a null date as 1 January 1900, with paired HasValue properties to
' tell null apart. The shared Insert and Update methods fill a fresh instance from their arguments
' and save it under the current web or thread user name.
Imports System
Imports System.Data
Imports SubSonic
Imports SubSonic.Schema
Imports SubSonic.DataService
Imports SubSonic.SqlGeneration.Schema
Imports System.Xml.Serialization
Imports System.Web
Imports System.ComponentModel

Namespace DAL
''' <summary>
''' Serializable, and each value property carries an XmlAttribute, so an instance can be written as
''' XML. The HasValue flags are excluded, and serialization reads through the getters, so a null
''' number is written as 0 and a null date as 1900-01-01.
''' </summary>
<Serializable()> _
Public Class Empresa
    Inherits ActiveRecord(Of Empresa)
    
    #Region ".ctors and Default Settings"
    
    ''' <summary>
    ''' Builds the schema first so the column list exists. It then applies defaults through
    ''' SetDefaults and marks the instance as new, so a later Save inserts a row rather than
    ''' updating one.
    ''' </summary>
    Public Sub New()
      SetSQLProps
      InitSetDefaults
      MarkNew
    End Sub

    ''' <summary>
    ''' Unlike the parameterless constructor, no default step runs when useDatabaseDefaults is
    ''' False. When it is True, ForceDefaults is used instead of SetDefaults. In both cases the
    ''' instance is marked new.
    ''' </summary>
    Public Sub New(useDatabaseDefaults As Boolean)
      SetSQLProps
      if useDatabaseDefaults then
        ForceDefaults
      End if
      MarkNew
    End Sub
    
    ''' <summary>
    ''' Gives the loading constructors and the parameterless one a single call for applying default
    ''' values.
    ''' </summary>
    Private Sub InitSetDefaults()
        SetDefaults()
    End Sub
	
	
	''' <summary>
	''' Loads the row whose primary key equals keyID. SetSQLProps runs first because loading needs
	''' the column list from the schema. Defaults are applied before the load, so the loaded values
	''' replace them.
	''' </summary>
	Public Sub New(keyID as Object)
		SetSQLProps
		InitSetDefaults
		LoadByKey(keyID)
	End Sub
		 
	''' <summary>
	''' Loads by any single column. columnName must be a database name as held in the Columns
	''' structure, such as "NIF", not a property name such as Nif.
	''' </summary>
	Public Sub New(columnName as String, columnValue as Object)
		SetSQLProps
		InitSetDefaults
		LoadByParam(columnName,columnValue)
	End Sub
	
    ''' <summary>
    ''' Cheap to call repeatedly, because GetTableSchema does nothing once the schema is
    ''' initialized. That is why every constructor can call it without cost after the first.
    ''' </summary>
    Protected Shared Sub SetSQLProps()
          GetTableSchema()
    End Sub
    
	
	#End Region
	  
	
		
	#Region "Schema and Query Accessor"
	''' <summary>
	''' Builds the schema on first access when BaseSchema is still Nothing. This lets shared members
	''' such as CreateQuery and the typed column accessors work before any instance has been
	''' constructed.
	''' </summary>
	Public Shared ReadOnly Property Schema() As TableSchema.Table
	  Get
        If BaseSchema Is Nothing Then
			SetSQLProps
        End If
		Return BaseSchema
	  End Get
    End Property
    
    ''' <summary>
    ''' Defines the columns only while IsSchemaInitialized is False, stores the result in BaseSchema
    ''' and registers it with the provider. The order of the Add calls below fixes each column's
    ''' position, and the typed column accessors read columns by that position. Inserting, removing
    ''' or reordering a column here therefore shifts every later index.
    ''' </summary>
    Private Shared Sub GetTableSchema() 
		If Not IsSchemaInitialized Then
		'Schema declaration
		Dim schema as TableSchema.Table = New TableSchema.Table("D_Empresas", TableType.Table, DataService.GetInstance("SubSonicProvider"))
		schema.Columns = New TableSchema.TableColumnCollection()
		schema.SchemaName = "dbo"
		'columns
		
		Dim colvarPk_Empresa As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		' Identity primary key: AutoIncrement and not nullable. The database assigns the value on
		' insert, which is why the Insert method never sets Pk_Empresa.
		colvarPk_Empresa.ColumnName = "PK_Empresa"
		colvarPk_Empresa.DataType = DbType.Int32
		colvarPk_Empresa.MaxLength = 0
		colvarPk_Empresa.AutoIncrement = true
		colvarPk_Empresa.IsNullable = false
		colvarPk_Empresa.IsPrimaryKey = true
		colvarPk_Empresa.IsForeignKey = false
		colvarPk_Empresa.IsReadOnly = false
				
		schema.Columns.Add(colvarPk_Empresa)
				
		' The remaining columns follow one pattern: nullable, not a primary key and writable.
		' Int32 columns use MaxLength 0 because a length does not apply to them. AnsiString
		' columns carry their character limit.
		Dim colvarFk_Escola As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarFk_Escola.ColumnName = "FK_Escola"
		colvarFk_Escola.DataType = DbType.Int32
		colvarFk_Escola.MaxLength = 0
		colvarFk_Escola.AutoIncrement = false
		colvarFk_Escola.IsNullable = true
		colvarFk_Escola.IsPrimaryKey = false
		colvarFk_Escola.IsForeignKey = false
		colvarFk_Escola.IsReadOnly = false
				
		schema.Columns.Add(colvarFk_Escola)
				
		Dim colvarDesignacaoSocial As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarDesignacaoSocial.ColumnName = "DesignacaoSocial"
		' AnsiString maps to non-Unicode text. DesignacaoSocial is limited to 255 characters.
		colvarDesignacaoSocial.DataType = DbType.AnsiString
		colvarDesignacaoSocial.MaxLength = 255
		colvarDesignacaoSocial.AutoIncrement = false
		colvarDesignacaoSocial.IsNullable = true
		colvarDesignacaoSocial.IsPrimaryKey = false
		colvarDesignacaoSocial.IsForeignKey = false
		colvarDesignacaoSocial.IsReadOnly = false
				
		schema.Columns.Add(colvarDesignacaoSocial)
				
		Dim colvarNif As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarNif.ColumnName = "NIF"
		' NIF is stored as Int32, so its property is an Integer and a null value reads back as 0.
		colvarNif.DataType = DbType.Int32
		colvarNif.MaxLength = 0
		colvarNif.AutoIncrement = false
		colvarNif.IsNullable = true
		colvarNif.IsPrimaryKey = false
		colvarNif.IsForeignKey = false
		colvarNif.IsReadOnly = false
				
		schema.Columns.Add(colvarNif)
				
		Dim colvarMorada As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarMorada.ColumnName = "Morada"
		colvarMorada.DataType = DbType.AnsiString
		colvarMorada.MaxLength = 255
		colvarMorada.AutoIncrement = false
		colvarMorada.IsNullable = true
		colvarMorada.IsPrimaryKey = false
		colvarMorada.IsForeignKey = false
		colvarMorada.IsReadOnly = false
				
		schema.Columns.Add(colvarMorada)
				
		Dim colvarFk_CodigoPostal As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarFk_CodigoPostal.ColumnName = "FK_CodigoPostal"
		colvarFk_CodigoPostal.DataType = DbType.Int32
		colvarFk_CodigoPostal.MaxLength = 0
		colvarFk_CodigoPostal.AutoIncrement = false
		colvarFk_CodigoPostal.IsNullable = true
		colvarFk_CodigoPostal.IsPrimaryKey = false
		colvarFk_CodigoPostal.IsForeignKey = false
		colvarFk_CodigoPostal.IsReadOnly = false
				
		schema.Columns.Add(colvarFk_CodigoPostal)
				
		Dim colvarTelefone As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarTelefone.ColumnName = "Telefone"
		colvarTelefone.DataType = DbType.AnsiString
		' Telefone is text capped at 50 characters, so the value is kept exactly as the string
		' given, including any leading zeros or symbols.
		colvarTelefone.MaxLength = 50
		colvarTelefone.AutoIncrement = false
		colvarTelefone.IsNullable = true
		colvarTelefone.IsPrimaryKey = false
		colvarTelefone.IsForeignKey = false
		colvarTelefone.IsReadOnly = false
				
		schema.Columns.Add(colvarTelefone)
				
		Dim colvarEMail As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarEMail.ColumnName = "EMail"
		colvarEMail.DataType = DbType.AnsiString
		colvarEMail.MaxLength = 255
		colvarEMail.AutoIncrement = false
		colvarEMail.IsNullable = true
		colvarEMail.IsPrimaryKey = false
		colvarEMail.IsForeignKey = false
		colvarEMail.IsReadOnly = false
				
		schema.Columns.Add(colvarEMail)
				
		Dim colvarNaturezaJuridica As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarNaturezaJuridica.ColumnName = "NaturezaJuridica"
		colvarNaturezaJuridica.DataType = DbType.AnsiString
		colvarNaturezaJuridica.MaxLength = 255
		colvarNaturezaJuridica.AutoIncrement = false
		colvarNaturezaJuridica.IsNullable = true
		colvarNaturezaJuridica.IsPrimaryKey = false
		colvarNaturezaJuridica.IsForeignKey = false
		colvarNaturezaJuridica.IsReadOnly = false
				
		schema.Columns.Add(colvarNaturezaJuridica)
				
		Dim colvarActividadePrincipal As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarActividadePrincipal.ColumnName = "ActividadePrincipal"
		colvarActividadePrincipal.DataType = DbType.AnsiString
		colvarActividadePrincipal.MaxLength = 255
		colvarActividadePrincipal.AutoIncrement = false
		colvarActividadePrincipal.IsNullable = true
		colvarActividadePrincipal.IsPrimaryKey = false
		colvarActividadePrincipal.IsForeignKey = false
		colvarActividadePrincipal.IsReadOnly = false
				
		schema.Columns.Add(colvarActividadePrincipal)
				
		Dim colvarCae As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarCae.ColumnName = "CAE"
		colvarCae.DataType = DbType.Int32
		colvarCae.MaxLength = 0
		colvarCae.AutoIncrement = false
		colvarCae.IsNullable = true
		colvarCae.IsPrimaryKey = false
		colvarCae.IsForeignKey = false
		colvarCae.IsReadOnly = false
				
		schema.Columns.Add(colvarCae)
				
		Dim colvarObservacoes As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarObservacoes.ColumnName = "Observacoes"
		colvarObservacoes.DataType = DbType.AnsiString
		' Integer.MaxValue gives Observacoes no fixed length limit, unlike the 255-character text
		' columns.
		colvarObservacoes.MaxLength = Integer.MaxValue
		colvarObservacoes.AutoIncrement = false
		colvarObservacoes.IsNullable = true
		colvarObservacoes.IsPrimaryKey = false
		colvarObservacoes.IsForeignKey = false
		colvarObservacoes.IsReadOnly = false
				
		schema.Columns.Add(colvarObservacoes)
				
		Dim colvarRepresentanteEmpresa As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarRepresentanteEmpresa.ColumnName = "RepresentanteEmpresa"
		colvarRepresentanteEmpresa.DataType = DbType.AnsiString
		colvarRepresentanteEmpresa.MaxLength = 255
		colvarRepresentanteEmpresa.AutoIncrement = false
		colvarRepresentanteEmpresa.IsNullable = true
		colvarRepresentanteEmpresa.IsPrimaryKey = false
		colvarRepresentanteEmpresa.IsForeignKey = false
		colvarRepresentanteEmpresa.IsReadOnly = false
				
		schema.Columns.Add(colvarRepresentanteEmpresa)
				
		Dim colvarCargoRepresentante As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarCargoRepresentante.ColumnName = "CargoRepresentante"
		colvarCargoRepresentante.DataType = DbType.AnsiString
		colvarCargoRepresentante.MaxLength = 255
		colvarCargoRepresentante.AutoIncrement = false
		colvarCargoRepresentante.IsNullable = true
		colvarCargoRepresentante.IsPrimaryKey = false
		colvarCargoRepresentante.IsForeignKey = false
		colvarCargoRepresentante.IsReadOnly = false
				
		schema.Columns.Add(colvarCargoRepresentante)
				
		Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarCreatedOn.ColumnName = "CreatedOn"
		' CreatedOn and ModifiedOn are nullable dates. Their properties substitute 1900-01-01 for
		' null, and their HasValue properties report whether a real value is present.
		colvarCreatedOn.DataType = DbType.DateTime
		colvarCreatedOn.MaxLength = 0
		colvarCreatedOn.AutoIncrement = false
		colvarCreatedOn.IsNullable = true
		colvarCreatedOn.IsPrimaryKey = false
		colvarCreatedOn.IsForeignKey = false
		colvarCreatedOn.IsReadOnly = false
				
		schema.Columns.Add(colvarCreatedOn)
				
		Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarCreatedBy.ColumnName = "CreatedBy"
		colvarCreatedBy.DataType = DbType.AnsiString
		colvarCreatedBy.MaxLength = 50
		colvarCreatedBy.AutoIncrement = false
		colvarCreatedBy.IsNullable = true
		colvarCreatedBy.IsPrimaryKey = false
		colvarCreatedBy.IsForeignKey = false
		colvarCreatedBy.IsReadOnly = false
				
		schema.Columns.Add(colvarCreatedBy)
				
		Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarModifiedOn.ColumnName = "ModifiedOn"
		colvarModifiedOn.DataType = DbType.DateTime
		colvarModifiedOn.MaxLength = 0
		colvarModifiedOn.AutoIncrement = false
		colvarModifiedOn.IsNullable = true
		colvarModifiedOn.IsPrimaryKey = false
		colvarModifiedOn.IsForeignKey = false
		colvarModifiedOn.IsReadOnly = false
				
		schema.Columns.Add(colvarModifiedOn)
				
		Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
		colvarModifiedBy.ColumnName = "ModifiedBy"
		colvarModifiedBy.DataType = DbType.AnsiString
		colvarModifiedBy.MaxLength = 50
		colvarModifiedBy.AutoIncrement = false
		colvarModifiedBy.IsNullable = true
		colvarModifiedBy.IsPrimaryKey = false
		colvarModifiedBy.IsForeignKey = false
		colvarModifiedBy.IsReadOnly = false
				
		schema.Columns.Add(colvarModifiedBy)
				
		' Publishes the finished schema through BaseSchema, which the Schema property and the base
		' class read. Registering it with the provider under "D_Empresas" lets queries built
		' against that table name find these column definitions.
		BaseSchema = schema
		'add this schema to the provider
		'so we can query it later
		DataService.Providers("SubSonicProvider").AddSchema("D_Empresas",schema)
        End If
    End Sub
    
    ''' <summary>
    ''' Returns a Query over D_Empresas. It goes through Schema, so it works even when no Empresa
    ''' has been created yet.
    ''' </summary>
    Public Shared Function CreateQuery() As Query
        Return New Query(Schema)
    End Function
	
	#End Region
	
	#Region "Props"
	  
	<XmlAttribute("Pk_Empresa")> _
	Public Property Pk_Empresa As Integer
		Get
			' Read as a plain Integer, not a nullable one, because the key column is declared not
			' nullable.
			Return GetColumnValue(Of Integer)(Columns.Pk_Empresa)
		End Get
		Set(value As Integer)
			SetColumnValue(Columns.Pk_Empresa, value)
		End Set
	End Property
	  
	<XmlAttribute("Fk_Escola")> _
	Public Property Fk_Escola As Integer
		Get
			' Reads the column as a nullable Integer so a null value becomes 0 instead of failing
			' the conversion. A stored 0 and a null therefore look the same here; use
			' Fk_EscolaHasValue to tell them apart. Example: a row with FK_Escola null gives
			' Fk_Escola = 0 and Fk_EscolaHasValue = False.
			Dim ret As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Escola)
			If Not ret is Nothing Then
			    Return ret
			Else
			    Return 0
			End If
		End Get
		Set(value As Integer)
			' The setter always writes a number, so it cannot put null back into the column. Set
			' Fk_EscolaHasValue to False to do that.
			SetColumnValue(Columns.Fk_Escola, value)
		End Set
	End Property
	  
	<XmlIgnore()> _
	Public Property Fk_EscolaHasValue As Boolean
		Get
			' True exactly when the column currently holds a non-null value, whatever that value
			' is.
			If GetColumnValue(Of Integer?)(Columns.Fk_Escola) Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Get
		Set(value As Boolean)
		    ' The current value is read first so that setting True changes the column only when it
		    ' is null. Setting False always writes Nothing. Example: a column holding 7 stays 7
		    ' after True; a null column becomes 0 after True.
		    Dim ret As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Escola)
		    If Not value Then
			    SetColumnValue(Columns.Fk_Escola, Nothing)
			ElseIf value And ret is Nothing Then
			    SetColumnValue(Columns.Fk_Escola, 0)
		    End If
		End Set
	End Property
  
	<XmlAttribute("DesignacaoSocial")> _
	Public Property DesignacaoSocial As String
		Get
			Return GetColumnValue(Of String)(Columns.DesignacaoSocial)
		End Get
		Set(value As String)
			SetColumnValue(Columns.DesignacaoSocial, value)
		End Set
	End Property
	  
	<XmlAttribute("Nif")> _
	Public Property Nif As Integer
		Get
			' NIF follows the same null-to-0 rule, so a company with no NIF and one whose NIF is
			' stored as 0 both read as 0. NifHasValue distinguishes them.
			Dim ret As Integer? = GetColumnValue(Of Integer?)(Columns.Nif)
			If Not ret is Nothing Then
			    Return ret
			Else
			    Return 0
			End If
		End Get
		Set(value As Integer)
			SetColumnValue(Columns.Nif, value)
		End Set
	End Property
	  
	<XmlIgnore()> _
	Public Property NifHasValue As Boolean
		Get
			If GetColumnValue(Of Integer?)(Columns.Nif) Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Get
		Set(value As Boolean)
		    ' Setting False clears NIF to null. Setting True on a null NIF writes 0, which leaves
		    ' Nif reading 0 but makes NifHasValue True.
		    Dim ret As Integer? = GetColumnValue(Of Integer?)(Columns.Nif)
		    If Not value Then
			    SetColumnValue(Columns.Nif, Nothing)
			ElseIf value And ret is Nothing Then
			    SetColumnValue(Columns.Nif, 0)
		    End If
		End Set
	End Property
  
	<XmlAttribute("Morada")> _
	Public Property Morada As String
		Get
			Return GetColumnValue(Of String)(Columns.Morada)
		End Get
		Set(value As String)
			SetColumnValue(Columns.Morada, value)
		End Set
	End Property
	  
	<XmlAttribute("Fk_CodigoPostal")> _
	Public Property Fk_CodigoPostal As Integer
		Get
			' A null FK_CodigoPostal reads as 0. Code that follows this value to another table
			' should check Fk_CodigoPostalHasValue first, because 0 may stand for "no value".
			Dim ret As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal)
			If Not ret is Nothing Then
			    Return ret
			Else
			    Return 0
			End If
		End Get
		Set(value As Integer)
			SetColumnValue(Columns.Fk_CodigoPostal, value)
		End Set
	End Property
	  
	<XmlIgnore()> _
	Public Property Fk_CodigoPostalHasValue As Boolean
		Get
			If GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal) Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Get
		Set(value As Boolean)
		    ' Same rules as the other HasValue setters: False clears the column, and True fills 0
		    ' only when the column is null.
		    Dim ret As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_CodigoPostal)
		    If Not value Then
			    SetColumnValue(Columns.Fk_CodigoPostal, Nothing)
			ElseIf value And ret is Nothing Then
			    SetColumnValue(Columns.Fk_CodigoPostal, 0)
		    End If
		End Set
	End Property
  
	<XmlAttribute("Telefone")> _
	Public Property Telefone As String
		Get
			Return GetColumnValue(Of String)(Columns.Telefone)
		End Get
		Set(value As String)
			SetColumnValue(Columns.Telefone, value)
		End Set
	End Property
	  
	<XmlAttribute("EMail")> _
	Public Property EMail As String
		Get
			Return GetColumnValue(Of String)(Columns.EMail)
		End Get
		Set(value As String)
			SetColumnValue(Columns.EMail, value)
		End Set
	End Property
	  
	<XmlAttribute("NaturezaJuridica")> _
	Public Property NaturezaJuridica As String
		Get
			Return GetColumnValue(Of String)(Columns.NaturezaJuridica)
		End Get
		Set(value As String)
			SetColumnValue(Columns.NaturezaJuridica, value)
		End Set
	End Property
	  
	<XmlAttribute("ActividadePrincipal")> _
	Public Property ActividadePrincipal As String
		Get
			Return GetColumnValue(Of String)(Columns.ActividadePrincipal)
		End Get
		Set(value As String)
			SetColumnValue(Columns.ActividadePrincipal, value)
		End Set
	End Property
	  
	<XmlAttribute("Cae")> _
	Public Property Cae As Integer
		Get
			' A null CAE reads as 0. Use CaeHasValue when 0 must be told apart from a missing
			' code.
			Dim ret As Integer? = GetColumnValue(Of Integer?)(Columns.Cae)
			If Not ret is Nothing Then
			    Return ret
			Else
			    Return 0
			End If
		End Get
		Set(value As Integer)
			SetColumnValue(Columns.Cae, value)
		End Set
	End Property
	  
	<XmlIgnore()> _
	Public Property CaeHasValue As Boolean
		Get
			If GetColumnValue(Of Integer?)(Columns.Cae) Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Get
		Set(value As Boolean)
		    ' Setting True keeps any existing CAE value and writes 0 only into a null column.
		    Dim ret As Integer? = GetColumnValue(Of Integer?)(Columns.Cae)
		    If Not value Then
			    SetColumnValue(Columns.Cae, Nothing)
			ElseIf value And ret is Nothing Then
			    SetColumnValue(Columns.Cae, 0)
		    End If
		End Set
	End Property
  
	<XmlAttribute("Observacoes")> _
	Public Property Observacoes As String
		Get
			Return GetColumnValue(Of String)(Columns.Observacoes)
		End Get
		Set(value As String)
			SetColumnValue(Columns.Observacoes, value)
		End Set
	End Property
	  
	<XmlAttribute("RepresentanteEmpresa")> _
	Public Property RepresentanteEmpresa As String
		Get
			Return GetColumnValue(Of String)(Columns.RepresentanteEmpresa)
		End Get
		Set(value As String)
			SetColumnValue(Columns.RepresentanteEmpresa, value)
		End Set
	End Property
	  
	<XmlAttribute("CargoRepresentante")> _
	Public Property CargoRepresentante As String
		Get
			Return GetColumnValue(Of String)(Columns.CargoRepresentante)
		End Get
		Set(value As String)
			SetColumnValue(Columns.CargoRepresentante, value)
		End Set
	End Property
	  
	<XmlAttribute("CreatedOn")> _
	Public Property CreatedOn As DateTime
		Get
			' A null CreatedOn reads as 1 January 1900 rather than DateTime.MinValue. Callers
			' comparing dates will see that sentinel for rows with no creation date. Check
			' CreatedOnHasValue when the difference matters.
			Dim ret As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
			If Not ret is Nothing Then
			    Return ret
			Else
			    Return new DateTime(1900,1,1)
			End If
		End Get
		Set(value As DateTime)
			' Any DateTime written here is stored as given, including 1900-01-01. After that,
			' CreatedOnHasValue is True even though the getter returns the same date it returns
			' for null.
			SetColumnValue(Columns.CreatedOn, value)
		End Set
	End Property
	  
	<XmlIgnore()> _
	Public Property CreatedOnHasValue As Boolean
		Get
			If GetColumnValue(Of DateTime?)(Columns.CreatedOn) Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Get
		Set(value As Boolean)
		    ' Setting True on a null column writes 1900-01-01, the same date the getter already
		    ' returned. Reads look unchanged, but CreatedOnHasValue becomes True and a Save stores
		    ' that date instead of null.
		    Dim ret As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
		    If Not value Then
			    SetColumnValue(Columns.CreatedOn, Nothing)
			ElseIf value And ret is Nothing Then
			    SetColumnValue(Columns.CreatedOn, new DateTime(1900,1,1))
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
	  
	<XmlAttribute("ModifiedOn")> _
	Public Property ModifiedOn As DateTime
		Get
			' Same sentinel as CreatedOn: a null ModifiedOn reads as 1 January 1900.
			Dim ret As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
			If Not ret is Nothing Then
			    Return ret
			Else
			    Return new DateTime(1900,1,1)
			End If
		End Get
		Set(value As DateTime)
			SetColumnValue(Columns.ModifiedOn, value)
		End Set
	End Property
	  
	<XmlIgnore()> _
	Public Property ModifiedOnHasValue As Boolean
		Get
			If GetColumnValue(Of DateTime?)(Columns.ModifiedOn) Is Nothing Then
				Return False
			Else
				Return True
			End If
		End Get
		Set(value As Boolean)
		    ' Setting False clears ModifiedOn. Setting True fills 1900-01-01 only when the column
		    ' is null and keeps an existing date otherwise.
		    Dim ret As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
		    If Not value Then
			    SetColumnValue(Columns.ModifiedOn, Nothing)
			ElseIf value And ret is Nothing Then
			    SetColumnValue(Columns.ModifiedOn, new DateTime(1900,1,1))
		    End If
		End Set
	End Property
  
	<XmlAttribute("ModifiedBy")> _
	Public Property ModifiedBy As String
		Get
			Return GetColumnValue(Of String)(Columns.ModifiedBy)
		End Get
		Set(value As String)
			SetColumnValue(Columns.ModifiedBy, value)
		End Set
	End Property
	
	
	#End Region
	
	#Region "Methods"
		
	''' <summary>
	''' Creates a row from the arguments. The parameterless constructor applies defaults and marks
	''' the instance new, so Save inserts. Every column except the identity key is assigned. The
	''' integer and date parameters are not nullable and their setters always write a value, so this
	''' method stores 0 or a date rather than null in those columns.
	''' </summary>
	Public Shared Sub Insert(varFk_Escola As Integer, varDesignacaoSocial As String, varNif As Integer, varMorada As String, varFk_CodigoPostal As Integer, varTelefone As String, varEMail As String, varNaturezaJuridica As String, varActividadePrincipal As String, varCae As Integer, varObservacoes As String, varRepresentanteEmpresa As String, varCargoRepresentante As String, varCreatedOn As DateTime, varCreatedBy As String, varModifiedOn As DateTime, varModifiedBy As String)
		Dim item As Empresa = New Empresa()
		item.Fk_Escola = varFk_Escola
		item.DesignacaoSocial = varDesignacaoSocial
		item.Nif = varNif
		item.Morada = varMorada
		item.Fk_CodigoPostal = varFk_CodigoPostal
		item.Telefone = varTelefone
		item.EMail = varEMail
		item.NaturezaJuridica = varNaturezaJuridica
		item.ActividadePrincipal = varActividadePrincipal
		item.Cae = varCae
		item.Observacoes = varObservacoes
		item.RepresentanteEmpresa = varRepresentanteEmpresa
		item.CargoRepresentante = varCargoRepresentante
		item.CreatedOn = varCreatedOn
		item.CreatedBy = varCreatedBy
		item.ModifiedOn = varModifiedOn
		item.ModifiedBy = varModifiedBy
		' The user name passed to Save comes from the web request's user when an HttpContext
		' exists. Otherwise it comes from the current thread principal, so the method works
		' outside ASP.NET too.
		If Not System.Web.HttpContext.Current Is Nothing Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
	End Sub
	
	''' <summary>
	''' Overwrites the row identified by varPk_Empresa without reading it first. Every column,
	''' CreatedOn and CreatedBy included, takes the argument value, so callers must pass the
	''' existing values for anything they mean to keep.
	''' </summary>
	Public Shared Sub Update(varPk_Empresa As Integer, varFk_Escola As Integer, varDesignacaoSocial As String, varNif As Integer, varMorada As String, varFk_CodigoPostal As Integer, varTelefone As String, varEMail As String, varNaturezaJuridica As String, varActividadePrincipal As String, varCae As Integer, varObservacoes As String, varRepresentanteEmpresa As String, varCargoRepresentante As String, varCreatedOn As DateTime, varCreatedBy As String, varModifiedOn As DateTime, varModifiedBy As String)
		Dim item As Empresa = New Empresa()
		item.Pk_Empresa = varPk_Empresa
		item.Fk_Escola = varFk_Escola
		item.DesignacaoSocial = varDesignacaoSocial
		item.Nif = varNif
		item.Morada = varMorada
		item.Fk_CodigoPostal = varFk_CodigoPostal
		item.Telefone = varTelefone
		item.EMail = varEMail
		item.NaturezaJuridica = varNaturezaJuridica
		item.ActividadePrincipal = varActividadePrincipal
		item.Cae = varCae
		item.Observacoes = varObservacoes
		item.RepresentanteEmpresa = varRepresentanteEmpresa
		item.CargoRepresentante = varCargoRepresentante
		item.CreatedOn = varCreatedOn
		item.CreatedBy = varCreatedBy
		item.ModifiedOn = varModifiedOn
		item.ModifiedBy = varModifiedBy
		' The parameterless constructor marked the instance new. Clearing IsNew makes Save update
		' the row with key Pk_Empresa instead of inserting a new one. Without this line, Update
		' would insert a duplicate company.
		item.IsNew = False
		' Picks the saving user name the same way Insert does: the web user when an HttpContext
		' exists, otherwise the thread principal.
		If Not System.Web.HttpContext.Current Is Nothing Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
	End Sub
	
	#End Region
	
    #Region "Typed Columns"
    
        
    Public Shared ReadOnly Property Pk_EmpresaColumn() As TableSchema.TableColumn
        Get
            ' Index 0 is the first column added in GetTableSchema. Each accessor below depends on
            ' that same Add order. Example: NifColumn uses index 3 because NIF is the fourth
            ' column added.
            Return Schema.Columns(0)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(1)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property DesignacaoSocialColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(2)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property NifColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(3)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(4)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property Fk_CodigoPostalColumn() As TableSchema.TableColumn
        Get
            ' Index 5 matches FK_CodigoPostal, the sixth Add call after PK_Empresa, FK_Escola,
            ' DesignacaoSocial, NIF and Morada.
            Return Schema.Columns(5)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(6)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property EMailColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(7)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property NaturezaJuridicaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(8)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property ActividadePrincipalColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(9)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property CaeColumn() As TableSchema.TableColumn
        Get
            ' Index 10 is CAE, the eleventh column added.
            Return Schema.Columns(10)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(11)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property RepresentanteEmpresaColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(12)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property CargoRepresentanteColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(13)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
        Get
            ' Index 14 is CreatedOn, the first of the four audit columns added at the end of the
            ' schema.
            Return Schema.Columns(14)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(15)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
        Get
            Return Schema.Columns(16)
        End Get
    End Property
    
        
    Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
        Get
            ' Index 17 is ModifiedBy, the last of the eighteen columns GetTableSchema adds.
            Return Schema.Columns(17)
        End Get
    End Property
    
    #End Region
    
    #Region "Columns Struct"
    ''' <summary>
    ''' Holds the database column names used by every property getter and setter, and usable with
    ''' the column-name constructor. Each must match a ColumnName string in GetTableSchema exactly.
    ''' Some differ in case from their property names, for example Pk_Empresa maps to "PK_Empresa",
    ''' Nif to "NIF" and Cae to "CAE".
    ''' </summary>
    Public Structure Columns
		
		 Public x As Integer
		 ''' <summary>
		 ''' The two key-style names keep the upper-case prefixes used in the schema: "PK_Empresa"
		 ''' here and "FK_Escola" on the next line.
		 ''' </summary>
		 Public Shared Pk_Empresa As String =  "PK_Empresa"
		 Public Shared Fk_Escola As String =  "FK_Escola"
		 Public Shared DesignacaoSocial As String =  "DesignacaoSocial"
		 ''' <summary>
		 ''' Upper case, matching the schema's "NIF" rather than the property name Nif.
		 ''' </summary>
		 Public Shared Nif As String =  "NIF"
		 Public Shared Morada As String =  "Morada"
		 Public Shared Fk_CodigoPostal As String =  "FK_CodigoPostal"
		 Public Shared Telefone As String =  "Telefone"
		 Public Shared EMail As String =  "EMail"
		 Public Shared NaturezaJuridica As String =  "NaturezaJuridica"
		 Public Shared ActividadePrincipal As String =  "ActividadePrincipal"
		 ''' <summary>
		 ''' Upper case, matching the schema's "CAE" rather than the property name Cae.
		 ''' </summary>
		 Public Shared Cae As String =  "CAE"
		 Public Shared Observacoes As String =  "Observacoes"
		 Public Shared RepresentanteEmpresa As String =  "RepresentanteEmpresa"
		 Public Shared CargoRepresentante As String =  "CargoRepresentante"
		 Public Shared CreatedOn As String =  "CreatedOn"
		 Public Shared CreatedBy As String =  "CreatedBy"
		 Public Shared ModifiedOn As String =  "ModifiedOn"
		 Public Shared ModifiedBy As String =  "ModifiedBy"
	End Structure
    #End Region
	


End Class
End Namespace
