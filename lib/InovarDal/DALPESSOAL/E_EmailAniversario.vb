Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_EmailAniversarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class E_EmailAniversario
		Inherits ActiveRecord(Of E_EmailAniversario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The schema is built or reused first because
		''' SetDefaults and MarkNew work against it. MarkNew then flags the object so that a later
		''' save inserts a row rather than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This blank-record constructor skips the SetDefaults step. When useDatabaseDefaults is
		''' True, ForceDefaults fills the columns from the database defaults instead. When it is
		''' False, neither default step runs before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults so that the parameterless, key and parameter constructors share the
		''' same default step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the existing row whose primary key, PK_EmailAniversario, equals keyID. The schema
		''' is set up first so that the load knows the table and its key column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where the named column equals columnValue. columnName should come from the
		''' Columns structure, for example Columns.EmailPara, so it matches the database spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' This is the single entry point that the constructors and Schema use to make sure the
		''' table definition exists before anything reads it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access while BaseSchema is still Nothing. Because of
		''' this, shared helpers such as the typed column properties and CreateQuery work before any
		''' instance has been created.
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
			' The column list is built only while IsSchemaInitialized reports False, so repeated
			' constructor calls reuse one definition instead of rebuilding it.
			If Not IsSchemaInitialized Then
				' The table is in the dbo schema of the data source registered as
				' SubSonicProviderPessoal. The table name here and the one passed to AddSchema
				' below must be the same.
				Dim schema As New TableSchema.Table("E_EmailAniversarios", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties read them
				' back by position. Dia must stay at index 0, FK_Pessoal at 1, and so on through
				' EmailPara at 8. Inserting or reordering a column here shifts every index after
				' it.
				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarEnvioComSucesso As New TableSchema.TableColumn(schema)
				colvarEnvioComSucesso.ColumnName = "EnvioComSucesso"
				colvarEnvioComSucesso.DataType = DbType.Boolean
				colvarEnvioComSucesso.MaxLength = 0
				colvarEnvioComSucesso.AutoIncrement = False
				colvarEnvioComSucesso.IsNullable = True
				colvarEnvioComSucesso.IsPrimaryKey = False
				colvarEnvioComSucesso.IsForeignKey = False
				colvarEnvioComSucesso.IsReadOnly = False
				schema.Columns.Add(colvarEnvioComSucesso)

				' This is the only non-nullable column and it is the primary key. AutoIncrement
				' marks it as generated by the database on insert, so new records normally leave
				' it unset.
				Dim colvarPk_EmailAniversario As New TableSchema.TableColumn(schema)
				colvarPk_EmailAniversario.ColumnName = "PK_EmailAniversario"
				colvarPk_EmailAniversario.DataType = DbType.Int32
				colvarPk_EmailAniversario.MaxLength = 0
				colvarPk_EmailAniversario.AutoIncrement = True
				colvarPk_EmailAniversario.IsNullable = False
				colvarPk_EmailAniversario.IsPrimaryKey = True
				colvarPk_EmailAniversario.IsForeignKey = False
				colvarPk_EmailAniversario.IsReadOnly = False
				schema.Columns.Add(colvarPk_EmailAniversario)

				Dim colvarEmailCC As New TableSchema.TableColumn(schema)
				colvarEmailCC.ColumnName = "EmailCC"
				colvarEmailCC.DataType = DbType.String
				colvarEmailCC.MaxLength = 0
				colvarEmailCC.AutoIncrement = False
				colvarEmailCC.IsNullable = True
				colvarEmailCC.IsPrimaryKey = False
				colvarEmailCC.IsForeignKey = False
				colvarEmailCC.IsReadOnly = False
				schema.Columns.Add(colvarEmailCC)

				Dim colvarErroEnvio As New TableSchema.TableColumn(schema)
				colvarErroEnvio.ColumnName = "ErroEnvio"
				colvarErroEnvio.DataType = DbType.String
				colvarErroEnvio.MaxLength = 0
				colvarErroEnvio.AutoIncrement = False
				colvarErroEnvio.IsNullable = True
				colvarErroEnvio.IsPrimaryKey = False
				colvarErroEnvio.IsForeignKey = False
				colvarErroEnvio.IsReadOnly = False
				schema.Columns.Add(colvarErroEnvio)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarEmailDe As New TableSchema.TableColumn(schema)
				colvarEmailDe.ColumnName = "EmailDe"
				colvarEmailDe.DataType = DbType.String
				colvarEmailDe.MaxLength = 0
				colvarEmailDe.AutoIncrement = False
				colvarEmailDe.IsNullable = True
				colvarEmailDe.IsPrimaryKey = False
				colvarEmailDe.IsForeignKey = False
				colvarEmailDe.IsReadOnly = False
				schema.Columns.Add(colvarEmailDe)

				Dim colvarEmailPara As New TableSchema.TableColumn(schema)
				colvarEmailPara.ColumnName = "EmailPara"
				colvarEmailPara.DataType = DbType.String
				colvarEmailPara.MaxLength = 0
				colvarEmailPara.AutoIncrement = False
				colvarEmailPara.IsNullable = True
				colvarEmailPara.IsPrimaryKey = False
				colvarEmailPara.IsForeignKey = False
				colvarEmailPara.IsReadOnly = False
				schema.Columns.Add(colvarEmailPara)

				' Storing the table in BaseSchema is what the Schema property checks for.
				' AddSchema registers it with the provider under the table name so the provider
				' can resolve it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("E_EmailAniversarios", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query against this table. Going through Schema guarantees the definition is
		''' built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Exposes the nullable Dia column as a plain DateTime, and a database NULL reads back as 1
		''' January 1900. Use DiaHasValue to tell a stored 1900-01-01 apart from a missing date.
		''' </summary>
		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether Dia holds a value. Setting False writes NULL, and setting True on a NULL
		''' column writes the 1900-01-01 placeholder. Setting True when a date is already present
		''' leaves that date unchanged. For example, a row loaded with Dia NULL gives DiaHasValue
		''' False and Dia 1900-01-01; after DiaHasValue = True it gives True and the same date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Reads FK_Pessoal and maps NULL to 0. The property's casing differs from the column name;
		''' Columns.Fk_Pessoal carries the database spelling.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-flag pattern as DiaHasValue, with 0 as the placeholder written when
		''' the flag is switched on for a NULL column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads back as False, so an unset EnvioComSucesso and a stored False look the same
		''' here. EnvioComSucessoHasValue separates the two cases.
		''' </summary>
		<XmlAttribute("EnvioComSucesso")> _
		Public Property EnvioComSucesso() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EnvioComSucesso, value)
			End Set
		End Property

		''' <summary>
		''' Setting the flag to True on a NULL column stores False, which makes the column non-null
		''' without changing what the EnvioComSucesso getter returns.
		''' </summary>
		<XmlIgnore()> _
		Public Property EnvioComSucessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EnvioComSucesso)
				If Not value Then
					SetColumnValue(Columns.EnvioComSucesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EnvioComSucesso, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer rather than Nullable because the key column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_EmailAniversario")> _
		Public Property Pk_EmailAniversario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EmailAniversario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EmailAniversario, value)
			End Set
		End Property

		''' <summary>
		''' Unlike the value-type columns, the string columns have no placeholder and no HasValue
		''' companion. The getter returns GetColumnValue's result unchanged.
		''' </summary>
		<XmlAttribute("EmailCC")> _
		Public Property EmailCC() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailCC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailCC, value)
			End Set
		End Property

		<XmlAttribute("ErroEnvio")> _
		Public Property ErroEnvio() As String
			Get
				Return GetColumnValue(Of String)(Columns.ErroEnvio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ErroEnvio, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same 1900-01-01 placeholder rule as Dia. Check CreatedOnHasValue before
		''' relying on the date.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("EmailDe")> _
		Public Property EmailDe() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailDe)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailDe, value)
			End Set
		End Property

		<XmlAttribute("EmailPara")> _
		Public Property EmailPara() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailPara)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailPara, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors index Schema.Columns by position to match the add order in
		''' GetTableSchema. This one returns index 0, which is Dia.
		''' </summary>
		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property EnvioComSucessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is PK_EmailAniversario, the fourth column added. The key sits in the middle of
		''' the list, not at the start.
		''' </summary>
		Public Shared ReadOnly Property Pk_EmailAniversarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EmailCCColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ErroEnvioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property EmailDeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is EmailPara, the last of the nine columns added.
		''' </summary>
		Public Shared ReadOnly Property EmailParaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every getter and setter passes on. The instance
		''' field x exists because a Visual Basic structure must declare at least one instance
		''' member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Dia As String = "Dia"
			''' <summary>
			''' The database name uses an uppercase FK, while the property is named Fk_Pessoal.
			''' </summary>
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared EnvioComSucesso As String = "EnvioComSucesso"
			Public Shared Pk_EmailAniversario As String = "PK_EmailAniversario"
			Public Shared EmailCC As String = "EmailCC"
			Public Shared ErroEnvio As String = "ErroEnvio"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared EmailDe As String = "EmailDe"
			Public Shared EmailPara As String = "EmailPara"
		End Structure
#End Region
	End Class
End Namespace
