Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the RM_Utilizador table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Utilizador
		Inherits ActiveRecord(Of Utilizador)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs SetSQLProps first so the shared table schema exists before SetDefaults touches the
		''' columns, then MarkNew leaves the record flagged as new, the IsNew state that the lookups
		''' in UtilService read on records of this kind as "no such row".
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, SetDefaults is never called here; with False the
		''' columns get no defaults at all, and with True only ForceDefaults applies them.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column constructors, so the defaults are in place
		''' before any load overwrites them with the row's values.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_Utilizador equals keyID; the schema must be built first because
		''' LoadByKey works from it.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column; the names in the Columns structure (for example
		''' Columns.Login) are the values columnName expects.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and cheap after the first call, since GetTableSchema does its work only while the
		''' schema is not yet initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily: the first read finds BaseSchema empty, calls SetSQLProps, and
		''' every later read returns the same table object.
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
		''' Columns are added in a fixed order, PK_Utilizador, FK_Professor, Login, Email,
		''' NomeUtilizador, Password, and the typed column properties below read them by that
		''' position (0 to 5). The finished schema is registered under the provider
		''' "SubSonicProvider", the same provider whose connection string UtilService uses.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("RM_Utilizador", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' AutoIncrement marks the key as filled by the database, not by the code.
				Dim colvarPk_Utilizador As New TableSchema.TableColumn(schema)
				colvarPk_Utilizador.ColumnName = "PK_Utilizador"
				colvarPk_Utilizador.DataType = DbType.Int32
				colvarPk_Utilizador.MaxLength = 0
				colvarPk_Utilizador.AutoIncrement = True
				colvarPk_Utilizador.IsNullable = False
				colvarPk_Utilizador.IsPrimaryKey = True
				colvarPk_Utilizador.IsForeignKey = False
				colvarPk_Utilizador.IsReadOnly = False
				schema.Columns.Add(colvarPk_Utilizador)

				' Nullable link to P_Professor; a user without a teacher holds NULL here, which
				' the Fk_Professor property reads as 0.
				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "P_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarLogin As New TableSchema.TableColumn(schema)
				colvarLogin.ColumnName = "Login"
				colvarLogin.DataType = DbType.String
				colvarLogin.MaxLength = 100
				colvarLogin.AutoIncrement = False
				colvarLogin.IsNullable = True
				colvarLogin.IsPrimaryKey = False
				colvarLogin.IsForeignKey = False
				colvarLogin.IsReadOnly = False
				schema.Columns.Add(colvarLogin)

				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 100
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				Dim colvarNomeUtilizador As New TableSchema.TableColumn(schema)
				colvarNomeUtilizador.ColumnName = "NomeUtilizador"
				colvarNomeUtilizador.DataType = DbType.String
				colvarNomeUtilizador.MaxLength = 255
				colvarNomeUtilizador.AutoIncrement = False
				colvarNomeUtilizador.IsNullable = True
				colvarNomeUtilizador.IsPrimaryKey = False
				colvarNomeUtilizador.IsForeignKey = False
				colvarNomeUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarNomeUtilizador)

				' Text longer than 50 characters does not fit this column.
				Dim colvarPassword As New TableSchema.TableColumn(schema)
				colvarPassword.ColumnName = "Password"
				colvarPassword.DataType = DbType.String
				colvarPassword.MaxLength = 50
				colvarPassword.AutoIncrement = False
				colvarPassword.IsNullable = True
				colvarPassword.IsPrimaryKey = False
				colvarPassword.IsForeignKey = False
				colvarPassword.IsReadOnly = False
				schema.Columns.Add(colvarPassword)

				' Must be set before leaving, since the Schema property tests BaseSchema, not
				' IsSchemaInitialized, to decide whether to build again.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("RM_Utilizador", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so calling it first on a fresh process still builds the table
		''' definition.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Utilizador")> _
		Public Property Pk_Utilizador() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Utilizador)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Utilizador, value)
			End Set
		End Property

		''' <summary>
		''' NULL and 0 both come back as 0; use Fk_ProfessorHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL; setting True changes the column only when it is NULL, turning
		''' it into 0, so a user linked to teacher 12 keeps 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Login")> _
		Public Property Login() As String
			Get
				Return GetColumnValue(Of String)(Columns.Login)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Login, value)
			End Set
		End Property

		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		<XmlAttribute("NomeUtilizador")> _
		Public Property NomeUtilizador() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeUtilizador)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeUtilizador, value)
			End Set
		End Property

		<XmlAttribute("Password")> _
		Public Property Password() As String
			Get
				Return GetColumnValue(Of String)(Columns.Password)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Password, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor indexes Schema.Columns by position, so adding a column in GetTableSchema
		''' anywhere but the end shifts every index after it.
		''' </summary>
		Public Shared ReadOnly Property Pk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LoginColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property NomeUtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PasswordColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The database column names, used by every property accessor and by LoadByParam; they must
		''' match the ColumnName values set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Utilizador As String = "PK_Utilizador"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Login As String = "Login"
			Public Shared Email As String = "Email"
			Public Shared NomeUtilizador As String = "NomeUtilizador"
			Public Shared Password As String = "Password"
		End Structure
#End Region
	End Class
End Namespace
