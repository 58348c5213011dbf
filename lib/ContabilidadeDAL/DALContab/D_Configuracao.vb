Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALContab
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Configuracao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_Configuracao
		Inherits ActiveRecord(Of D_Configuracao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The schema is registered first so the base-class calls that
		''' follow have this table's column list. SetDefaults then fills code-side defaults, and
		''' MarkNew flags the instance as unsaved, so a later save inserts a row instead of updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Builds a blank record without SetDefaults. With True it calls ForceDefaults instead.
		''' With False no defaults are applied at all. The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the three constructors that want code-side defaults one shared call to the base
		''' SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_Configuracao value, with defaults applied first. MarkNew
		''' is not called here, so whether the record counts as new or loaded is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column. Pass a name from the Columns structure, such as
		''' Columns.SMTP, because those strings are the exact database column names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It is Shared, so it acts on the one type-wide schema
		''' and not on the instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first use. This lets shared callers such as CreateQuery and
		''' the typed column properties work before any record is constructed.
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
			' The guard makes the build run once for the type. Without it, each constructor would
			' create a fresh table object and register it with the provider again.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderContabilidade". The
				' same name is used below to register the schema, so the two strings must change
				' together.
				Dim schema As New TableSchema.Table("D_Configuracao", TableType.Table, DataService.GetInstance("SubSonicProviderContabilidade"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: AutoIncrement together with IsPrimaryKey means the database
				' assigns the value on insert.
				Dim colvarPk_Configuracao As New TableSchema.TableColumn(schema)
				colvarPk_Configuracao.ColumnName = "PK_Configuracao"
				colvarPk_Configuracao.DataType = DbType.Int32
				colvarPk_Configuracao.MaxLength = 0
				colvarPk_Configuracao.AutoIncrement = True
				colvarPk_Configuracao.IsNullable = False
				colvarPk_Configuracao.IsPrimaryKey = True
				colvarPk_Configuracao.IsForeignKey = False
				colvarPk_Configuracao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Configuracao)

				Dim colvarSMTP As New TableSchema.TableColumn(schema)
				colvarSMTP.ColumnName = "SMTP"
				colvarSMTP.DataType = DbType.String
				colvarSMTP.MaxLength = 0
				colvarSMTP.AutoIncrement = False
				colvarSMTP.IsNullable = True
				colvarSMTP.IsPrimaryKey = False
				colvarSMTP.IsForeignKey = False
				colvarSMTP.IsReadOnly = False
				schema.Columns.Add(colvarSMTP)

				Dim colvarLoginSMTP As New TableSchema.TableColumn(schema)
				colvarLoginSMTP.ColumnName = "LoginSMTP"
				colvarLoginSMTP.DataType = DbType.String
				colvarLoginSMTP.MaxLength = 0
				colvarLoginSMTP.AutoIncrement = False
				colvarLoginSMTP.IsNullable = True
				colvarLoginSMTP.IsPrimaryKey = False
				colvarLoginSMTP.IsForeignKey = False
				colvarLoginSMTP.IsReadOnly = False
				schema.Columns.Add(colvarLoginSMTP)

				Dim colvarPasswordSMTP As New TableSchema.TableColumn(schema)
				colvarPasswordSMTP.ColumnName = "PasswordSMTP"
				colvarPasswordSMTP.DataType = DbType.String
				colvarPasswordSMTP.MaxLength = 0
				colvarPasswordSMTP.AutoIncrement = False
				colvarPasswordSMTP.IsNullable = True
				colvarPasswordSMTP.IsPrimaryKey = False
				colvarPasswordSMTP.IsForeignKey = False
				colvarPasswordSMTP.IsReadOnly = False
				schema.Columns.Add(colvarPasswordSMTP)

				' Only SMTPEnableSSL and PortaSMTP are non-nullable besides the key, which matches
				' their Boolean and Integer property types. Every string setting allows nulls.
				Dim colvarSMTPEnableSSL As New TableSchema.TableColumn(schema)
				colvarSMTPEnableSSL.ColumnName = "SMTPEnableSSL"
				colvarSMTPEnableSSL.DataType = DbType.Boolean
				colvarSMTPEnableSSL.MaxLength = 0
				colvarSMTPEnableSSL.AutoIncrement = False
				colvarSMTPEnableSSL.IsNullable = False
				colvarSMTPEnableSSL.IsPrimaryKey = False
				colvarSMTPEnableSSL.IsForeignKey = False
				colvarSMTPEnableSSL.IsReadOnly = False
				schema.Columns.Add(colvarSMTPEnableSSL)

				Dim colvarPortaSMTP As New TableSchema.TableColumn(schema)
				colvarPortaSMTP.ColumnName = "PortaSMTP"
				colvarPortaSMTP.DataType = DbType.Int32
				colvarPortaSMTP.MaxLength = 0
				colvarPortaSMTP.AutoIncrement = False
				colvarPortaSMTP.IsNullable = False
				colvarPortaSMTP.IsPrimaryKey = False
				colvarPortaSMTP.IsForeignKey = False
				colvarPortaSMTP.IsReadOnly = False
				schema.Columns.Add(colvarPortaSMTP)

				Dim colvarEmailRemetente As New TableSchema.TableColumn(schema)
				colvarEmailRemetente.ColumnName = "EmailRemetente"
				colvarEmailRemetente.DataType = DbType.String
				colvarEmailRemetente.MaxLength = 0
				colvarEmailRemetente.AutoIncrement = False
				colvarEmailRemetente.IsNullable = True
				colvarEmailRemetente.IsPrimaryKey = False
				colvarEmailRemetente.IsForeignKey = False
				colvarEmailRemetente.IsReadOnly = False
				schema.Columns.Add(colvarEmailRemetente)

				Dim colvarEmailResponderPara As New TableSchema.TableColumn(schema)
				colvarEmailResponderPara.ColumnName = "EmailResponderPara"
				colvarEmailResponderPara.DataType = DbType.String
				colvarEmailResponderPara.MaxLength = 0
				colvarEmailResponderPara.AutoIncrement = False
				colvarEmailResponderPara.IsNullable = True
				colvarEmailResponderPara.IsPrimaryKey = False
				colvarEmailResponderPara.IsForeignKey = False
				colvarEmailResponderPara.IsReadOnly = False
				schema.Columns.Add(colvarEmailResponderPara)

				' BaseSchema is set before the provider registration. The order of the Columns.Add
				' calls above fixes the indexes that the Typed Columns properties rely on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderContabilidade").AddSchema("D_Configuracao", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query over this table on each call. Because it goes through Schema, it
		''' also triggers the lazy build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The property is spelled Pk_ while the column is PK_Configuracao. Reads and writes go
		''' through Columns.Pk_Configuracao, which holds the real name, and the XML attribute
		''' follows the property spelling.
		''' </summary>
		<XmlAttribute("Pk_Configuracao")> _
		Public Property Pk_Configuracao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Configuracao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Configuracao, value)
			End Set
		End Property

		<XmlAttribute("SMTP")> _
		Public Property SMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.SMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SMTP, value)
			End Set
		End Property

		<XmlAttribute("LoginSMTP")> _
		Public Property LoginSMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.LoginSMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LoginSMTP, value)
			End Set
		End Property

		<XmlAttribute("PasswordSMTP")> _
		Public Property PasswordSMTP() As String
			Get
				Return GetColumnValue(Of String)(Columns.PasswordSMTP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PasswordSMTP, value)
			End Set
		End Property

		''' <summary>
		''' Boolean, matching the non-nullable SMTPEnableSSL column.
		''' </summary>
		<XmlAttribute("SMTPEnableSSL")> _
		Public Property SMTPEnableSSL() As Boolean
			Get
				Return GetColumnValue(Of Boolean)(Columns.SMTPEnableSSL)
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SMTPEnableSSL, value)
			End Set
		End Property

		''' <summary>
		''' Integer, matching the non-nullable PortaSMTP column.
		''' </summary>
		<XmlAttribute("PortaSMTP")> _
		Public Property PortaSMTP() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.PortaSMTP)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PortaSMTP, value)
			End Set
		End Property

		<XmlAttribute("EmailRemetente")> _
		Public Property EmailRemetente() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailRemetente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailRemetente, value)
			End Set
		End Property

		<XmlAttribute("EmailResponderPara")> _
		Public Property EmailResponderPara() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailResponderPara)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailResponderPara, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Lookup is by position. Columns(0) is PK_Configuracao only because it is added first in
		''' GetTableSchema, so inserting or reordering a column there shifts every index in this
		''' region.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property SMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LoginSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property PasswordSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' SMTPEnableSSL is the fifth column added, hence index 4.
		''' </summary>
		Public Shared ReadOnly Property SMTPEnableSSLColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PortaSMTPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EmailRemetenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EmailResponderParaColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the eighth and last column added, EmailResponderPara.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' A VB structure must declare at least one instance member, which x supplies. The Shared
		''' strings are the database column names that every property passes to GetColumnValue and
		''' SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The value is "PK_Configuracao", with an upper-case K, unlike the field name.
			''' </summary>
			Public Shared Pk_Configuracao As String = "PK_Configuracao"
			Public Shared SMTP As String = "SMTP"
			Public Shared LoginSMTP As String = "LoginSMTP"
			Public Shared PasswordSMTP As String = "PasswordSMTP"
			Public Shared SMTPEnableSSL As String = "SMTPEnableSSL"
			Public Shared PortaSMTP As String = "PortaSMTP"
			Public Shared EmailRemetente As String = "EmailRemetente"
			Public Shared EmailResponderPara As String = "EmailResponderPara"
		End Structure
#End Region
	End Class
End Namespace
