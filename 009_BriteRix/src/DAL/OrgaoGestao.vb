' Maps the D_OrgaoGestao table to a SubSonic ActiveRecord class with three columns, plus a typed
' collection of those records. Every constructor first calls SetSQLProps, which builds the table
' schema once, stores it in BaseSchema and registers it with the "SubSonicProvider" provider, so
' the schema exists before defaults are applied or rows are loaded. Properties read and write
' column values by the names in the Columns structure. The collection's Filter trims loaded items
' in memory. The shared Insert and Update save with the user name from the web request, or from
' the thread principal outside a request.
Option Strict Off
Option Explicit On

Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel
Imports System.Web
Imports System.Collections.Generic
Imports System.Xml.Serialization


Namespace DAL
	''' <summary>
	''' Strongly-typed collection for the OrgaoGestao class.
	''' </summary>
	<Serializable()> _
	Public Class OrgaoGestaoCollection
		Inherits ActiveList(Of OrgaoGestao, OrgaoGestaoCollection)
		''' <summary>
		''' Applies the collection's stored where conditions to items already in memory and returns
		''' this same instance. Only Equals comparisons can remove an item; any other comparison
		''' keeps it.
		''' </summary>
		Public Function Filter() As OrgaoGestaoCollection
            ' Walks backwards so removing the item at i leaves the indexes still to visit
            ' unchanged. For example, with three items, removing index 2 does not move items 0 and
            ' 1.
            For i As Integer = Me.Count - 1 To 0 Step -1
                Dim item As OrgaoGestao = Me(i)
                For Each where As SubSonic.Where In Me.wheres
                    
                    Dim bRemoveIt As Boolean = false
					
					' The condition's column name is used as a property name of OrgaoGestao,
					' ignoring case, so database column names such as "PK_OrgaoGestao" also match.
					Dim pInfo As Reflection.PropertyInfo = item.GetType().GetProperty(where.ColumnName, Reflection.BindingFlags.IgnoreCase Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)

                    ' A condition on a property that cannot be read removes nothing.
                    If pInfo.CanRead Then

                        Dim val As Object = pInfo.GetValue(item, Nothing)
                    
                        Select Case where.Comparison
						
                            Case SubSonic.Comparison.Equals 
                                ' Matching uses the value's own Equals, so types must agree: an
                                ' Integer property holding 5 matches a parameter of Integer 5, but
                                ' not one of Long 5.
                                If Not val.Equals(where.ParameterValue) Then
                                    bRemoveIt = True
                                End If
                           End Select
                        End If

                        If bRemoveIt Then
                            Me.Remove(item)
                            ' Once an item is removed, its remaining conditions are skipped, so it
                            ' is never removed twice.
                            Exit For
                        End If
                    Next
                Next
            Return Me
        End Function
		
End Class

''' <summary>
	''' This is an ActiveRecord class which wraps the D_OrgaoGestao table.
	''' </summary>
	<Serializable()> _
	Public Class OrgaoGestao
		Inherits ActiveRecord(Of OrgaoGestao)
#Region "Default Constructors"
		''' <summary>
		''' Builds a new unsaved record, with values from the SetDefaults hook. MarkNew makes the
		''' next Save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub
		''' <summary>
		''' Skips the SetDefaults hook. When the flag is true, it takes the database defaults
		''' through ForceDefaults instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If 
			MarkNew()
		End Sub
		'------------------------------------------
		'Set Properties And Defaults in Partial Hook
		'------------------------------------------
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub
		
        ''' <summary>
        ''' Loads the existing row whose primary key equals keyID.
        ''' </summary>
        Public Sub New(ByVal keyID As Object)
            SetSQLProps()
            InitSetDefaults()
            LoadByKey(keyID)
		End Sub
		
		''' <summary>
		''' Loads the row where the named column holds columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName,columnValue)
		End Sub
		
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

		#Region ".ctors and Default Settings"
		
		#End Region
		
		#Region "Schema Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first shared access, so CreateQuery and the column
				' properties work before any instance exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property
		
		Private Shared Sub GetTableSchema()           
			' The guard means the columns are defined and registered with the provider only once.
			If Not IsSchemaInitialized Then        
				'Schema declaration
				Dim schema As TableSchema.Table = New TableSchema.Table("D_OrgaoGestao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"
				'columns
				
				Dim colvarPkOrgaoGestao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarPkOrgaoGestao.ColumnName = "PK_OrgaoGestao"
				colvarPkOrgaoGestao.DataType = DbType.Int32
				colvarPkOrgaoGestao.MaxLength = 0
				' The database assigns this key, so Insert never sets it.
				colvarPkOrgaoGestao.AutoIncrement = True
				colvarPkOrgaoGestao.IsNullable = False
				colvarPkOrgaoGestao.IsPrimaryKey = True
				colvarPkOrgaoGestao.IsForeignKey = False
				colvarPkOrgaoGestao.IsReadOnly = False
				
				schema.Columns.Add(colvarPkOrgaoGestao)
				
				Dim colvarDescricao As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.AnsiString
				' Holds up to 255 ANSI characters and may be NULL.
				colvarDescricao.MaxLength = 255
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				
				schema.Columns.Add(colvarDescricao)
				
				Dim colvarCodigoDAPP As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarCodigoDAPP.ColumnName = "CodigoDAPP"
				colvarCodigoDAPP.DataType = DbType.Int32
				colvarCodigoDAPP.MaxLength = 0
				colvarCodigoDAPP.AutoIncrement = False
				colvarCodigoDAPP.IsNullable = True
				colvarCodigoDAPP.IsPrimaryKey = False
				colvarCodigoDAPP.IsForeignKey = False
				colvarCodigoDAPP.IsReadOnly = False
				
				schema.Columns.Add(colvarCodigoDAPP)
				
				' The schema is published in BaseSchema before it is registered, so the Schema
				' property sees it from now on.
				BaseSchema = schema
				'add this schema to the provider
				'so we can query it later
				DataService.Providers("SubSonicProvider").AddSchema("D_OrgaoGestao",schema)
			End If
		End Sub
		
#End Region
		
		#Region "Query Accessor"
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
		#End Region
		
		#Region "Columns Struct"
		Public Structure Columns
			
			Dim x As Integer
			''' <summary>
			''' These strings are database column names. For example, the key is "PK_OrgaoGestao",
			''' which differs in case from the property name.
			''' </summary>
			Public Shared Pk_OrgaoGestao As String = "PK_OrgaoGestao"
			Public Shared Descricao As String = "Descricao"
			Public Shared CodigoDAPP As String = "CodigoDAPP"
			
		End Structure
		#End Region
		
		#Region "Props"
		
		
		<XmlAttribute("Pk_OrgaoGestao")> _
		Public Property Pk_OrgaoGestao() As Integer 
		Get
			return GetColumnValue(Of Integer)(Columns.Pk_OrgaoGestao)
		End Get
		Set(ByVal value As Integer)
			SetColumnValue(Columns.Pk_OrgaoGestao, value)
		End Set
		
		End Property
		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String 
		Get
			return GetColumnValue(Of String)(Columns.Descricao)
		End Get
		Set(ByVal value As String )
			SetColumnValue(Columns.Descricao, value)
		End Set
		
		End Property
		<XmlAttribute("CodigoDAPP")> _
		Public Property CodigoDAPP() As Integer 
		Get
			' A NULL in the database reads as 0, so 0 and NULL look alike here. Use
			' CodigoDAPPHasValue to tell them apart.
			Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoDAPP)
				If columnValue Is Nothing Then
				Return 0
			Else
				Return columnValue.Value
			End If 
		End Get
		Set(ByVal value As Integer)
			SetColumnValue(Columns.CodigoDAPP, value)
		End Set
		
		End Property
		<XmlIgnore()> _
		Public Property CodigoDAPPHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoDAPP) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoDAPP)					
				' False writes NULL. True writes 0 only when the column is NULL, so an existing
				' value of 7 stays 7.
				If Not value
				SetColumnValue(Columns.CodigoDAPP, Nothing)
			ElseIf value And columnValue is Nothing Then
					SetColumnValue(Columns.CodigoDAPP, 0)
				End If 
			End Set
		End Property
		
		#End Region
		
		#Region "Foreign Keys"
		#End Region
		
		#Region "ParentTables"
		#End Region
		
		#Region "ForeignKey Properties"		
		
		#End Region
		
		#Region "Views"
		#End Region
		
		#Region "Many To Many Helpers"
		
		#End Region
		
	
		#Region "Saving"
		''' <summary>
		''' The key is left unset for the database to assign.
		''' </summary>
		Public Shared Sub Insert(ByVal varDescricao As String,varCodigoDAPP As Integer)
			Dim item As New OrgaoGestao()
			item.Descricao = varDescricao
			item.CodigoDAPP = varCodigoDAPP
			
		If System.Web.HttpContext.Current IsNot Nothing Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
	    
		End Sub
		
		''' <summary>
		''' Builds a fresh instance instead of loading the row, so every column is overwritten with
		''' the given values. A CodigoDAPP of 0 is stored as 0, not NULL.
		''' </summary>
		Public Shared Sub Update(ByVal varPk_OrgaoGestao As Integer,varDescricao As String,varCodigoDAPP As Integer)
			Dim item As New OrgaoGestao()
			item.Pk_OrgaoGestao = varPk_OrgaoGestao
				item.Descricao = varDescricao
				item.CodigoDAPP = varCodigoDAPP
			' Clearing IsNew before Save makes Save update the row with this key rather than
			' insert a new one.
			item.IsNew = False
			If System.Web.HttpContext.Current IsNot Nothing Then
			    item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			Else
			    item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			End If
		End Sub
		
		#End Region
	

		#Region "Table Methods"
		
		#End Region
		
		#Region "Columns"
		Public Shared ReadOnly Property Pk_OrgaoGestaoColumn() As TableSchema.TableColumn
			Get
				' These positions follow the order of Add calls in GetTableSchema, so reordering
				' those calls changes what each property returns.
				Return Schema.Columns(0)
			End Get
		End Property
		
		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property
		
		Public Shared ReadOnly Property CodigoDAPPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property
		
		#End Region	
		
	
	End Class
End Namespace
