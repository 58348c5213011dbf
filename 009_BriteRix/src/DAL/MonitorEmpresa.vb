' Maps one row of the dbo.D_MonitorEmpresa table onto an ActiveRecord object through the SubSonic
' library. The table's column layout is built once into a shared schema, registered with the
' "SubSonicProvider" data provider, and then reused by every instance, query and column accessor.
' Each constructor builds or reuses that schema before it sets defaults or loads data. Typed
' properties read and write column values by the names held in the Columns structure, and they map
' database nulls in the integer and date columns to fixed fallback values. The shared Insert and
' Update methods build a record from plain arguments and save it under the current web or thread
' user name.
Option Explicit On

Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel

Namespace DAL
	
	''' <summary>
	''' ActiveRecord class which wraps the D_MonitorEmpresa table.
	''' </summary>
	<Serializable()> _
	Public Class MonitorEmpresa
		Inherits ActiveRecord(Of MonitorEmpresa)
		
		#Region ".ctors and Default Settings"
		
		''' <summary>
		''' Creates an unsaved record. The schema must exist before SetDefaults can fill column
		''' defaults, and MarkNew makes a later Save issue an insert rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub
		
		
		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all, so every column
		''' starts empty. When it is True, ForceDefaults fills the columns from the schema. In both
		''' cases the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub
		
		''' <summary>
		''' Gives the constructors one shared defaulting step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub
		
		''' <summary>
		''' Loads the row whose primary key equals keyID. Defaults are set first and are then
		''' replaced by whatever the load reads.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)			
		End Sub
		
		''' <summary>
		''' Loads by any single column, named as in the Columns structure, for example Columns.Nome
		''' with the value to match. Defaults are set first, as in the key constructor.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName,columnValue)
		End Sub
		
		''' <summary>
		''' Protected and shared so that the constructors and the Schema property can force the
		''' one-time schema build without needing an instance.
		''' </summary>
		Protected Shared Sub SetSQLProps() 
			GetTableSchema()
		End Sub
		
		#End Region
	    
		#Region "Schema and Query Accessor"
	    
		''' <summary>
		''' Builds the schema lazily on first access, so shared members such as CreateQuery and the
		''' column accessors work even before any instance has been constructed.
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
		''' Does its work only while IsSchemaInitialized is false, so later calls return at once.
		''' The order of the Add calls below fixes each column's index, and the Column accessors
		''' further down read columns by that position. Reordering or inserting a column here shifts
		''' every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				'Schema declaration
				Dim schema As TableSchema.Table = New TableSchema.Table("D_MonitorEmpresa", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				' Starts an empty column list; columns are appended below in table order, with the
				' primary key first.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"
				'columns
				
				Dim colvarPk_MonitorEmpresa As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarPk_MonitorEmpresa.ColumnName = "PK_MonitorEmpresa"
				colvarPk_MonitorEmpresa.DataType = DbType.Int32
				colvarPk_MonitorEmpresa.MaxLength = 0
				' The database generates the key on insert, so a new record needs no key value
				' before Save.
				colvarPk_MonitorEmpresa.AutoIncrement = true
				colvarPk_MonitorEmpresa.IsNullable = false
				colvarPk_MonitorEmpresa.IsPrimaryKey = true
				colvarPk_MonitorEmpresa.IsForeignKey = false
				colvarPk_MonitorEmpresa.IsReadOnly = false
				
				schema.Columns.Add(colvarPk_MonitorEmpresa)
				
				Dim colvarFk_Empresa As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarFk_Empresa.ColumnName = "FK_Empresa"
				colvarFk_Empresa.DataType = DbType.Int32
				colvarFk_Empresa.MaxLength = 0
				colvarFk_Empresa.AutoIncrement = false
				colvarFk_Empresa.IsNullable = true
				colvarFk_Empresa.IsPrimaryKey = false
				colvarFk_Empresa.IsForeignKey = false
				colvarFk_Empresa.IsReadOnly = false
				
				schema.Columns.Add(colvarFk_Empresa)
				
				Dim colvarNome As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				' AnsiString marks a non-Unicode text column. MaxLength holds its declared width:
				' 255 here, and 50 for Telefone, CreatedBy and ModifiedBy. The numeric and date
				' columns use 0 because width does not apply to them.
				colvarNome.DataType = DbType.AnsiString
				colvarNome.MaxLength = 255
				colvarNome.AutoIncrement = false
				colvarNome.IsNullable = true
				colvarNome.IsPrimaryKey = false
				colvarNome.IsForeignKey = false
				colvarNome.IsReadOnly = false
				
				schema.Columns.Add(colvarNome)
				
				Dim colvarNomeReduzido As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarNomeReduzido.ColumnName = "NomeReduzido"
				colvarNomeReduzido.DataType = DbType.AnsiString
				colvarNomeReduzido.MaxLength = 255
				colvarNomeReduzido.AutoIncrement = false
				colvarNomeReduzido.IsNullable = true
				colvarNomeReduzido.IsPrimaryKey = false
				colvarNomeReduzido.IsForeignKey = false
				colvarNomeReduzido.IsReadOnly = false
				
				schema.Columns.Add(colvarNomeReduzido)
				
				Dim colvarCargo As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarCargo.ColumnName = "Cargo"
				colvarCargo.DataType = DbType.AnsiString
				colvarCargo.MaxLength = 255
				colvarCargo.AutoIncrement = false
				colvarCargo.IsNullable = true
				colvarCargo.IsPrimaryKey = false
				colvarCargo.IsForeignKey = false
				colvarCargo.IsReadOnly = false
				
				schema.Columns.Add(colvarCargo)
				
				Dim colvarTelefone As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarTelefone.ColumnName = "Telefone"
				colvarTelefone.DataType = DbType.AnsiString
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
				
				Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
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
				
				
				' Storing the finished schema in BaseSchema makes it the one that the Schema
				' property and every instance use. Registering it with the provider under the
				' table name lets later queries resolve this table's columns.
				BaseSchema = schema
				'add this schema to the provider
				'so we can query it later
				DataService.Providers("SubSonicProvider").AddSchema("D_MonitorEmpresa",schema)
			End If
		End Sub
		
		''' <summary>
		''' Returns a query over this table with no conditions; callers add conditions before
		''' running it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function

		#End Region
		
		#Region "Props"
		
		''' <summary>
		''' XmlAttribute makes each column serialize as an attribute of the record element when the
		''' object is written with XmlSerializer.
		''' </summary>
		<System.Xml.Serialization.XmlAttribute("Pk_MonitorEmpresa")> _
		Public Property Pk_MonitorEmpresa() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MonitorEmpresa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MonitorEmpresa, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("Fk_Empresa")> _
		Public Property Fk_Empresa() As Integer
			Get
				' A null foreign key reads as 0, so this property cannot tell null apart from a
				' stored 0. Fk_EmpresaHasValue makes that distinction.
				Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Empresa)
				If Not current.HasValue Then
					Return 0
				End If
				Return current.Value
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Empresa, value)
			End Set
		End Property
		
		''' <summary>
		''' XmlIgnore keeps this flag out of serialized output, because it is derived from the
		''' Fk_Empresa column.
		''' </summary>
		<System.Xml.Serialization.XmlIgnore()> _
		Public Property Fk_EmpresaHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Integer?)(Columns.Fk_Empresa).HasValue
			End Get 
			Set (ByVal value As Boolean)
				Dim current As Integer? = GetColumnValue(Of Integer?)(Columns.Fk_Empresa)
				' Setting False stores a database null. Setting True on a null column stores 0.
				' Setting True when a value already exists leaves that value untouched; for
				' example, a row with FK_Empresa 7 still holds 7 after Fk_EmpresaHasValue = True.
				If Not value Then
					SetColumnValue(Columns.Fk_Empresa, Nothing)
				ElseIf value And Not current.HasValue Then
					SetColumnValue(Columns.Fk_Empresa, 0)
				End If
				
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("NomeReduzido")> _
		Public Property NomeReduzido() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeReduzido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeReduzido, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("Cargo")> _
		Public Property Cargo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cargo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cargo, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("Telefone")> _
		Public Property Telefone() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telefone)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telefone, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("EMail")> _
		Public Property EMail() As String
			Get
				Return GetColumnValue(Of String)(Columns.EMail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EMail, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' A null date reads as the fixed fallback date built below, so that value doubles
				' as the "no value" marker. CreatedOnHasValue tells a genuinely stored fallback
				' date apart from null.
				Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
				If Not current.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return current.Value
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get 
				Return GetColumnValue(Of DateTime?)(Columns.CreatedOn).HasValue
			End Get 
			Set (ByVal value As Boolean)
				' Follows the same pattern as Fk_EmpresaHasValue. False stores null, True on a
				' null column stores the fallback date, and True on a column that already has a
				' value keeps it.
				Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf value And Not current.HasValue Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
				
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' Applies the same null-to-fallback-date rule as CreatedOn.
				Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
				If Not current.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return current.Value
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property
		
		<System.Xml.Serialization.XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get 
				Return GetColumnValue(Of DateTime?)(Columns.ModifiedOn).HasValue
			End Get 
			Set (ByVal value As Boolean)
				Dim current As DateTime? = GetColumnValue(Of DateTime?)(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf value And Not current.HasValue Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
				
			End Set
		End Property
		
		<System.Xml.Serialization.XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
		
		#End Region
		
		#Region "Shared Insert"
		
		''' <summary>
		''' Builds a new record from the arguments and saves it as an insert, leaving the key to the
		''' database. Fk_Empresa, CreatedOn and ModifiedOn always receive a value here, so this path
		''' never writes null to them.
		''' </summary>
		Public Shared Sub Insert(ByVal varFk_Empresa As Integer, _
								ByVal varNome As String, _
								ByVal varNomeReduzido As String, _
								ByVal varCargo As String, _
								ByVal varTelefone As String, _
								ByVal varEMail As String, _
								ByVal varCreatedOn As DateTime, _
								ByVal varCreatedBy As String, _
								ByVal varModifiedOn As DateTime, _
								ByVal varModifiedBy As String)
			Dim item As New MonitorEmpresa()
					
			item.Fk_Empresa = varFk_Empresa
					
			item.Nome = varNome
					
			item.NomeReduzido = varNomeReduzido
					
			item.Cargo = varCargo
					
			item.Telefone = varTelefone
					
			item.EMail = varEMail
					
			item.CreatedOn = varCreatedOn
					
			item.CreatedBy = varCreatedBy
					
			item.ModifiedOn = varModifiedOn
					
			item.ModifiedBy = varModifiedBy
					
			' Inside a web request, the acting user comes from the request's identity. Outside
			' one, such as in a service or a test, it falls back to the current thread's
			' principal. The resulting name is passed to Save.
			If Not System.Web.HttpContext.Current Is Nothing Then
				item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			Else
				item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			End If
		End Sub

    		#End Region
    	
	    	#Region "Shared Update"
	    
		''' <summary>
		''' Overwrites every column of the row whose key is varPk_MonitorEmpresa with the given
		''' values, without reading the row first. Through this method a column cannot be left
		''' unchanged or set to null.
		''' </summary>
		Public Shared Sub Update(ByVal varPk_MonitorEmpresa As Integer, _
								ByVal varFk_Empresa As Integer, _
								ByVal varNome As String, _
								ByVal varNomeReduzido As String, _
								ByVal varCargo As String, _
								ByVal varTelefone As String, _
								ByVal varEMail As String, _
								ByVal varCreatedOn As DateTime, _
								ByVal varCreatedBy As String, _
								ByVal varModifiedOn As DateTime, _
								ByVal varModifiedBy As String)
			Dim item As New MonitorEmpresa()
		
				item.Pk_MonitorEmpresa = varPk_MonitorEmpresa
			
				item.Fk_Empresa = varFk_Empresa
			
				item.Nome = varNome
			
				item.NomeReduzido = varNomeReduzido
			
				item.Cargo = varCargo
			
				item.Telefone = varTelefone
			
				item.EMail = varEMail
			
				item.CreatedOn = varCreatedOn
			
				item.CreatedBy = varCreatedBy
			
				item.ModifiedOn = varModifiedOn
			
				item.ModifiedBy = varModifiedBy
			
				' The parameterless constructor marked the record new. Clearing IsNew makes Save
				' update the row with the supplied key instead of inserting a second row.
				item.IsNew = false
		
			If Not System.Web.HttpContext.Current Is Nothing Then
				item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			Else
				item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			End If
		End Sub
	
    		#End Region
    	
	    	#Region "Table Query Properties"
		
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema; each accessor below depends on
		''' that same add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_MonitorEmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_EmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property
		
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property
		
		Public Shared ReadOnly Property NomeReduzidoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property
		
		Public Shared ReadOnly Property CargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property
		
		Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property
		
		Public Shared ReadOnly Property EMailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property
		
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property
		
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property
		
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property
		
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property
		
			#End Region
    	
    		#Region "Columns Struct"
				''' <summary>
				''' Holds the column names as the database spells them. The properties above use
				''' them, and callers can pass them to queries and to the column-and-value
				''' constructor instead of repeating string literals.
				''' </summary>
				Public Structure Columns
	    			
	    		Public x As Integer
	    		''' <summary>
	    		''' The value keeps the database spelling PK_, which differs in case from the
	    		''' property name Pk_MonitorEmpresa.
	    		''' </summary>
	    		Public Shared Pk_MonitorEmpresa As String = "PK_MonitorEmpresa"
	    					Public Shared Fk_Empresa As String = "FK_Empresa"
	    					Public Shared Nome As String = "Nome"
	    					Public Shared NomeReduzido As String = "NomeReduzido"
	    					Public Shared Cargo As String = "Cargo"
	    					Public Shared Telefone As String = "Telefone"
	    					Public Shared EMail As String = "EMail"
	    					Public Shared CreatedOn As String = "CreatedOn"
	    					Public Shared CreatedBy As String = "CreatedBy"
	    					Public Shared ModifiedOn As String = "ModifiedOn"
	    					Public Shared ModifiedBy As String = "ModifiedBy"
		
							
	    	End Structure
	   	 	#End Region  	
	End Class
End Namespace
