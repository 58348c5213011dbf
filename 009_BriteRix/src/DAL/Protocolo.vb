Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Protocolos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Protocolo
		Inherits ActiveRecord(Of Protocolo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Loads the schema, applies the code defaults and marks the record new, so a save inserts
		''' it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True takes the column defaults from the database. False sets no defaults at all, and
		''' InitSetDefaults is skipped in both cases.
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
		''' Defaults are applied before loading, so the loaded row's values replace them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose column named columnName equals columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the shared schema exists before any column value
		''' is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' The schema is built on first access, even when no instance has been created yet.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The schema is built once and shared by all instances. It is also registered with the
			' SubSonicProvider under the table name, so queries can resolve it by that name.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Protocolos", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order in which columns are added sets the indexes 0, 1 and 2 that the typed
				' column properties read.
				Dim colvarPk_Protocolo As New TableSchema.TableColumn(schema)
				colvarPk_Protocolo.ColumnName = "PK_Protocolo"
				colvarPk_Protocolo.DataType = DbType.Int32
				colvarPk_Protocolo.MaxLength = 0
				' This is the identity key, filled by the database when the row is inserted.
				colvarPk_Protocolo.AutoIncrement = True
				colvarPk_Protocolo.IsNullable = False
				colvarPk_Protocolo.IsPrimaryKey = True
				colvarPk_Protocolo.IsForeignKey = False
				colvarPk_Protocolo.IsReadOnly = False
				schema.Columns.Add(colvarPk_Protocolo)

				' FK_Empresa is a nullable foreign key to D_Empresas.
				Dim colvarFk_Empresa As New TableSchema.TableColumn(schema)
				colvarFk_Empresa.ColumnName = "FK_Empresa"
				colvarFk_Empresa.DataType = DbType.Int32
				colvarFk_Empresa.MaxLength = 0
				colvarFk_Empresa.AutoIncrement = False
				colvarFk_Empresa.IsNullable = True
				colvarFk_Empresa.IsPrimaryKey = False
				colvarFk_Empresa.IsForeignKey = True
				colvarFk_Empresa.IsReadOnly = False
				colvarFk_Empresa.ForeignKeyTableName = "D_Empresas"
				schema.Columns.Add(colvarFk_Empresa)

				Dim colvarProtocoloX As New TableSchema.TableColumn(schema)
				colvarProtocoloX.ColumnName = "ProtocoloX"
				colvarProtocoloX.DataType = DbType.String
				colvarProtocoloX.MaxLength = 0
				colvarProtocoloX.AutoIncrement = False
				colvarProtocoloX.IsNullable = True
				colvarProtocoloX.IsPrimaryKey = False
				colvarProtocoloX.IsForeignKey = False
				colvarProtocoloX.IsReadOnly = False
				schema.Columns.Add(colvarProtocoloX)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_Protocolos", schema)
			End If
		End Sub

		''' <summary>
		''' The query is built on the shared schema, which this call initialises if it is still
		''' missing.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Protocolo")> _
		Public Property Pk_Protocolo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Protocolo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Protocolo, value)
			End Set
		End Property

		<XmlAttribute("Fk_Empresa")> _
		Public Property Fk_Empresa() As Integer
			Get
				' A null company key reads as 0, so 0 cannot tell null apart from a stored 0.
				' Fk_EmpresaHasValue tells them apart.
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

		<XmlIgnore()> _
		Public Property Fk_EmpresaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the value is null, and keeps any
				' existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If Not value Then
					SetColumnValue(Columns.Fk_Empresa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Empresa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ProtocoloX")> _
		Public Property ProtocoloX() As String
			Get
				Return GetColumnValue(Of String)(Columns.ProtocoloX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ProtocoloX, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ProtocoloColumn() As TableSchema.TableColumn
			Get
				' The column is read by position, matching the order of the Add calls in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ProtocoloXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' These names are the database column names that the property accessors and the query
			''' builders use.
			''' </summary>
			Public Shared Pk_Protocolo As String = "PK_Protocolo"
			Public Shared Fk_Empresa As String = "FK_Empresa"
			Public Shared ProtocoloX As String = "ProtocoloX"
		End Structure
#End Region
	End Class
End Namespace
