Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_MonitorEmpresa table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MonitorEmpresa
		Inherits ActiveRecord(Of MonitorEmpresa)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. The schema is set up first so the column
		''' definitions exist before SetDefaults touches them. MarkNew then flags the object as not
		''' yet stored in D_MonitorEmpresa.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all. When it is True,
		''' ForceDefaults is used instead of the SetDefaults call the other constructors make.
		''' Either way the object ends up marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper through which the parameterless constructor and both loading
		''' constructors apply column defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Prepares the schema and defaults before LoadByKey reads the row whose PK_MonitorEmpresa
		''' equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName is expected to be one of the Columns strings,
		''' for example Columns.EMail, and columnValue is the value to match against it.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Declared Shared so it can run before any instance exists. Every constructor and the
		''' Schema getter reach GetTableSchema through it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so the Typed Columns accessors and CreateQuery
		''' work without constructing a record.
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
			' The IsSchemaInitialized guard means the table definition is built and registered
			' once. Later calls return without touching the provider.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderEnsinoBasico". The
				' AddSchema call at the end uses the same provider name and table name, so both
				' must change together.
				Dim schema As New TableSchema.Table("D_MonitorEmpresa", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order: this key at index 0, through EMail at index
				' 6. The Typed Columns accessors read them by position, so reordering or inserting
				' an Add here shifts what every accessor returns.
				Dim colvarPk_MonitorEmpresa As New TableSchema.TableColumn(schema)
				colvarPk_MonitorEmpresa.ColumnName = "PK_MonitorEmpresa"
				colvarPk_MonitorEmpresa.DataType = DbType.Int32
				colvarPk_MonitorEmpresa.MaxLength = 0
				colvarPk_MonitorEmpresa.AutoIncrement = True
				colvarPk_MonitorEmpresa.IsNullable = False
				colvarPk_MonitorEmpresa.IsPrimaryKey = True
				colvarPk_MonitorEmpresa.IsForeignKey = False
				colvarPk_MonitorEmpresa.IsReadOnly = False
				schema.Columns.Add(colvarPk_MonitorEmpresa)

				' Declared nullable. The Fk_Empresa property maps its NULL to 0, and
				' Fk_EmpresaHasValue reports whether a value is really present.
				Dim colvarFk_Empresa As New TableSchema.TableColumn(schema)
				colvarFk_Empresa.ColumnName = "FK_Empresa"
				colvarFk_Empresa.DataType = DbType.Int32
				colvarFk_Empresa.MaxLength = 0
				colvarFk_Empresa.AutoIncrement = False
				colvarFk_Empresa.IsNullable = True
				colvarFk_Empresa.IsPrimaryKey = False
				colvarFk_Empresa.IsForeignKey = False
				colvarFk_Empresa.IsReadOnly = False
				schema.Columns.Add(colvarFk_Empresa)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarNomeReduzido As New TableSchema.TableColumn(schema)
				colvarNomeReduzido.ColumnName = "NomeReduzido"
				colvarNomeReduzido.DataType = DbType.String
				colvarNomeReduzido.MaxLength = 0
				colvarNomeReduzido.AutoIncrement = False
				colvarNomeReduzido.IsNullable = True
				colvarNomeReduzido.IsPrimaryKey = False
				colvarNomeReduzido.IsForeignKey = False
				colvarNomeReduzido.IsReadOnly = False
				schema.Columns.Add(colvarNomeReduzido)

				Dim colvarCargo As New TableSchema.TableColumn(schema)
				colvarCargo.ColumnName = "Cargo"
				colvarCargo.DataType = DbType.String
				colvarCargo.MaxLength = 0
				colvarCargo.AutoIncrement = False
				colvarCargo.IsNullable = True
				colvarCargo.IsPrimaryKey = False
				colvarCargo.IsForeignKey = False
				colvarCargo.IsReadOnly = False
				schema.Columns.Add(colvarCargo)

				Dim colvarTelefone As New TableSchema.TableColumn(schema)
				colvarTelefone.ColumnName = "Telefone"
				colvarTelefone.DataType = DbType.String
				colvarTelefone.MaxLength = 0
				colvarTelefone.AutoIncrement = False
				colvarTelefone.IsNullable = True
				colvarTelefone.IsPrimaryKey = False
				colvarTelefone.IsForeignKey = False
				colvarTelefone.IsReadOnly = False
				schema.Columns.Add(colvarTelefone)

				Dim colvarEMail As New TableSchema.TableColumn(schema)
				colvarEMail.ColumnName = "EMail"
				colvarEMail.DataType = DbType.String
				colvarEMail.MaxLength = 0
				colvarEMail.AutoIncrement = False
				colvarEMail.IsNullable = True
				colvarEMail.IsPrimaryKey = False
				colvarEMail.IsForeignKey = False
				colvarEMail.IsReadOnly = False
				schema.Columns.Add(colvarEMail)

				' BaseSchema is assigned before the provider registration. From this point the
				' Schema getter sees a non-null value and no longer calls SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_MonitorEmpresa", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no NULL mapping, matching the non-nullable, auto-increment
		''' key column defined in GetTableSchema.
		''' </summary>
		<XmlAttribute("Pk_MonitorEmpresa")> _
		Public Property Pk_MonitorEmpresa() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MonitorEmpresa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MonitorEmpresa, value)
			End Set
		End Property

		''' <summary>
		''' The getter turns a database NULL into 0, so a stored 0 and a missing value read the same
		''' here. For example, a row with FK_Empresa NULL reads 0 with Fk_EmpresaHasValue False,
		''' while a row holding 0 reads 0 with True. XML serialization uses this getter, so NULL is
		''' written out as 0.
		''' </summary>
		<XmlAttribute("Fk_Empresa")> _
		Public Property Fk_Empresa() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Empresa, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of the XML. Setting False writes NULL. Setting True writes
		''' 0 only when the column is currently NULL, so an existing value such as 12 is left
		''' untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EmpresaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If Not value Then
					SetColumnValue(Columns.Fk_Empresa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Empresa, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns pass straight through: a NULL comes back as Nothing, with no
		''' substitution.
		''' </summary>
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

		<XmlAttribute("Cargo")> _
		Public Property Cargo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cargo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cargo, value)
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

		<XmlAttribute("EMail")> _
		Public Property EMail() As String
			Get
				Return GetColumnValue(Of String)(Columns.EMail)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EMail, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor returns the column at the position it was added in GetTableSchema. It goes
		''' through Schema, so the schema is built first if needed.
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

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared strings are the database column names used as keys by GetColumnValue and
		''' SetColumnValue. Each must equal a ColumnName set in GetTableSchema. Their casing differs
		''' from the property names, for example "PK_MonitorEmpresa" for Pk_MonitorEmpresa.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member. This field meets that
			''' requirement and is never read.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MonitorEmpresa As String = "PK_MonitorEmpresa"
			Public Shared Fk_Empresa As String = "FK_Empresa"
			Public Shared Nome As String = "Nome"
			Public Shared NomeReduzido As String = "NomeReduzido"
			Public Shared Cargo As String = "Cargo"
			Public Shared Telefone As String = "Telefone"
			Public Shared EMail As String = "EMail"
		End Structure
#End Region
	End Class
End Namespace
