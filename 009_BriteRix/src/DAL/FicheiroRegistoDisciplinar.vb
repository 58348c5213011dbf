' ActiveRecord mapping for the M_FicheiroRegistoDisciplinar table, with three columns: an identity
' key, a nullable integer link to M_RegistoDisciplinar and a string of up to 50 characters. Every
' constructor first makes sure the table schema exists. It is built once, cached in BaseSchema and
' registered with the "SubSonicProvider" provider. After that, an instance is either marked new or
' loaded from a stored row. The properties read and write values through the names in the Columns
' structure, while the typed column accessors look columns up by their position in the schema.
Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_FicheiroRegistoDisciplinar table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroRegistoDisciplinar
		Inherits ActiveRecord(Of FicheiroRegistoDisciplinar)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The record starts empty, with the defaults set by SetDefaults, and is marked new; the
		''' key and parameter constructors load a stored row instead.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults fills in the database defaults; with False, no defaults are set
		''' at all, because InitSetDefaults is not called.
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
		''' Elsewhere in this document, callers check IsNew after this constructor to learn whether
		''' a row with that key exists.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this first, so the schema is in place before any defaults are set
		''' or any row is loaded.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Schema can be read before any instance exists, for example through CreateQuery
				' or the typed column accessors, so it builds itself here when needed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' This guard builds the schema only once; later calls leave the cached BaseSchema as
			' it is.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_FicheiroRegistoDisciplinar", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_FicheiroRegistoDisciplinar As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroRegistoDisciplinar.ColumnName = "PK_FicheiroRegistoDisciplinar"
				colvarPk_FicheiroRegistoDisciplinar.DataType = DbType.Int32
				colvarPk_FicheiroRegistoDisciplinar.MaxLength = 0
				colvarPk_FicheiroRegistoDisciplinar.AutoIncrement = True
				colvarPk_FicheiroRegistoDisciplinar.IsNullable = False
				colvarPk_FicheiroRegistoDisciplinar.IsPrimaryKey = True
				colvarPk_FicheiroRegistoDisciplinar.IsForeignKey = False
				colvarPk_FicheiroRegistoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroRegistoDisciplinar)

				Dim colvarFk_RegistoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_RegistoDisciplinar.ColumnName = "FK_RegistoDisciplinar"
				colvarFk_RegistoDisciplinar.DataType = DbType.Int32
				colvarFk_RegistoDisciplinar.MaxLength = 0
				colvarFk_RegistoDisciplinar.AutoIncrement = False
				colvarFk_RegistoDisciplinar.IsNullable = True
				colvarFk_RegistoDisciplinar.IsPrimaryKey = False
				colvarFk_RegistoDisciplinar.IsForeignKey = True
				colvarFk_RegistoDisciplinar.IsReadOnly = False
				colvarFk_RegistoDisciplinar.ForeignKeyTableName = "M_RegistoDisciplinar"
				schema.Columns.Add(colvarFk_RegistoDisciplinar)

				Dim colvarFk_Ficheiro As New TableSchema.TableColumn(schema)
				colvarFk_Ficheiro.ColumnName = "FK_Ficheiro"
				colvarFk_Ficheiro.DataType = DbType.String
				colvarFk_Ficheiro.MaxLength = 50
				colvarFk_Ficheiro.AutoIncrement = False
				colvarFk_Ficheiro.IsNullable = True
				colvarFk_Ficheiro.IsPrimaryKey = False
				colvarFk_Ficheiro.IsForeignKey = False
				colvarFk_Ficheiro.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ficheiro)

				' The order of the Columns.Add calls sets the indexes 0, 1 and 2 that the typed
				' column accessors rely on, so inserting or reordering columns would shift them.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_FicheiroRegistoDisciplinar", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FicheiroRegistoDisciplinar")> _
		Public Property Pk_FicheiroRegistoDisciplinar() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroRegistoDisciplinar)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroRegistoDisciplinar, value)
			End Set
		End Property

		<XmlAttribute("Fk_RegistoDisciplinar")> _
		Public Property Fk_RegistoDisciplinar() As Integer
			Get
				' A null FK_RegistoDisciplinar reads as 0, so "no link" and a stored 0 look the
				' same here; Fk_RegistoDisciplinarHasValue tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RegistoDisciplinar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RegistoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores Nothing. Setting True stores 0 only when the column is
				' currently null, so an existing value such as 7 stays 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RegistoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_RegistoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RegistoDisciplinar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Ficheiro")> _
		Public Property Fk_Ficheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fk_Ficheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Fk_Ficheiro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The column is looked up by position, so it matches only while the schema keeps its
		''' current column order.
		''' </summary>
		Public Shared ReadOnly Property Pk_FicheiroRegistoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RegistoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the database column names that the property getters, setters and query
		''' builders use as keys.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_FicheiroRegistoDisciplinar As String = "PK_FicheiroRegistoDisciplinar"
			Public Shared Fk_RegistoDisciplinar As String = "FK_RegistoDisciplinar"
			Public Shared Fk_Ficheiro As String = "FK_Ficheiro"
		End Structure
#End Region
	End Class
End Namespace
