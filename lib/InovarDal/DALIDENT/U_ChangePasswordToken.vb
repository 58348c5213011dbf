Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the U_ChangePasswordToken table.
	''' </summary>
	<Serializable()> _
	Public Partial Class U_ChangePasswordToken
		Inherits ActiveRecord(Of U_ChangePasswordToken)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The shared schema must exist before SetDefaults and MarkNew, because they and every
		''' accessor resolve columns through it. The record starts unsaved, so a save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. True applies ForceDefaults; False applies no defaults. Either way the
		''' record is marked new.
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
		''' Defaults first, then LoadByKey reads the row whose PK_ChangePasswordToken equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a Columns string, for example Columns.Token, so a record can be
		''' found by a column other than its key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The first read builds the schema if it is still Nothing, so CreateQuery and the typed
		''' column properties need no instance.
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
		''' Built once and registered with the SubSonicProviderIdentificacao provider under
		''' "U_ChangePasswordToken". Columns are added in the order key (0), Ativo (1), Email (2),
		''' Token (3), and the typed column properties read those positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("U_ChangePasswordToken", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ChangePasswordToken As New TableSchema.TableColumn(schema)
				colvarPk_ChangePasswordToken.ColumnName = "PK_ChangePasswordToken"
				colvarPk_ChangePasswordToken.DataType = DbType.Int32
				colvarPk_ChangePasswordToken.MaxLength = 0
				' Auto-increment and not nullable: a new row's key comes from the database on
				' insert.
				colvarPk_ChangePasswordToken.AutoIncrement = True
				colvarPk_ChangePasswordToken.IsNullable = False
				colvarPk_ChangePasswordToken.IsPrimaryKey = True
				colvarPk_ChangePasswordToken.IsForeignKey = False
				colvarPk_ChangePasswordToken.IsReadOnly = False
				schema.Columns.Add(colvarPk_ChangePasswordToken)

				Dim colvarAtivo As New TableSchema.TableColumn(schema)
				colvarAtivo.ColumnName = "Ativo"
				' A nullable boolean column, so a row can hold true, false or null.
				colvarAtivo.DataType = DbType.Boolean
				colvarAtivo.MaxLength = 0
				colvarAtivo.AutoIncrement = False
				colvarAtivo.IsNullable = True
				colvarAtivo.IsPrimaryKey = False
				colvarAtivo.IsForeignKey = False
				colvarAtivo.IsReadOnly = False
				schema.Columns.Add(colvarAtivo)

				Dim colvarEmail As New TableSchema.TableColumn(schema)
				colvarEmail.ColumnName = "Email"
				colvarEmail.DataType = DbType.String
				colvarEmail.MaxLength = 0
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				schema.Columns.Add(colvarEmail)

				Dim colvarToken As New TableSchema.TableColumn(schema)
				colvarToken.ColumnName = "Token"
				colvarToken.DataType = DbType.String
				colvarToken.MaxLength = 0
				colvarToken.AutoIncrement = False
				colvarToken.IsNullable = True
				colvarToken.IsPrimaryKey = False
				colvarToken.IsForeignKey = False
				colvarToken.IsReadOnly = False
				schema.Columns.Add(colvarToken)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("U_ChangePasswordToken", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ChangePasswordToken")> _
		Public Property Pk_ChangePasswordToken() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ChangePasswordToken)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ChangePasswordToken, value)
			End Set
		End Property

		<XmlAttribute("Ativo")> _
		Public Property Ativo() As Boolean
			Get
				' A null is reported as False, so a null flag and a stored False look the same
				' here. AtivoHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Stores True or False only; null can be set only through AtivoHasValue = False.
				SetColumnValue(Columns.Ativo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes False only when the column is currently null, and
				' otherwise keeps the stored value. For example, a stored True stays True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If Not value Then
					SetColumnValue(Columns.Ativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored and returned as plain text, nullable, with no format check in this class.
		''' </summary>
		<XmlAttribute("Email")> _
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Email, value)
			End Set
		End Property

		''' <summary>
		''' A nullable string column, read and written as is; this class does not generate or check
		''' its value.
		''' </summary>
		<XmlAttribute("Token")> _
		Public Property Token() As String
			Get
				Return GetColumnValue(Of String)(Columns.Token)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Token, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional access: these indexes depend on the order of the Add calls in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ChangePasswordTokenColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AtivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TokenColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings used by the accessors and by LoadByParam. The key string is
		''' "PK_ChangePasswordToken", while the property is Pk_ChangePasswordToken.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to have at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ChangePasswordToken As String = "PK_ChangePasswordToken"
			Public Shared Ativo As String = "Ativo"
			Public Shared Email As String = "Email"
			Public Shared Token As String = "Token"
		End Structure
#End Region
	End Class
End Namespace
