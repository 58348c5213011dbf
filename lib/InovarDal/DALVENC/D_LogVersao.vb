Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_LogVersao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class D_LogVersao
		Inherits ActiveRecord(Of D_LogVersao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares a blank record for insertion. The schema is built first, then defaults are
		''' applied, then MarkNew flags the record so a save inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. The base ForceDefaults runs only when True is passed, and the record
		''' is marked new either way.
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
		''' Loads an existing row by the PK_LogVersao key. This constructor does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Expects a database column name from the Columns structure, for example "FK_Escola",
		''' together with the value to match.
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
		''' Builds the shared schema lazily if BaseSchema is still Nothing, so CreateQuery and the
		''' typed column properties work without a constructor having run.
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
		''' Runs once per process, guarded by IsSchemaInitialized. Unlike the detail table, the
		''' primary key here is added second, so it sits at index 1 and Dia moves to index 2. The
		''' typed column properties depend on exactly this order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_LogVersao", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				' Index 1. This is the auto-increment, non-nullable primary key that LoadByKey
				' uses.
				Dim colvarPk_LogVersao As New TableSchema.TableColumn(schema)
				colvarPk_LogVersao.ColumnName = "PK_LogVersao"
				colvarPk_LogVersao.DataType = DbType.Int32
				colvarPk_LogVersao.MaxLength = 0
				colvarPk_LogVersao.AutoIncrement = True
				colvarPk_LogVersao.IsNullable = False
				colvarPk_LogVersao.IsPrimaryKey = True
				colvarPk_LogVersao.IsForeignKey = False
				colvarPk_LogVersao.IsReadOnly = False
				schema.Columns.Add(colvarPk_LogVersao)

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

				Dim colvarVersao As New TableSchema.TableColumn(schema)
				colvarVersao.ColumnName = "Versao"
				colvarVersao.DataType = DbType.String
				colvarVersao.MaxLength = 0
				colvarVersao.AutoIncrement = False
				colvarVersao.IsNullable = True
				colvarVersao.IsPrimaryKey = False
				colvarVersao.IsForeignKey = False
				colvarVersao.IsReadOnly = False
				schema.Columns.Add(colvarVersao)

				Dim colvarLogURL As New TableSchema.TableColumn(schema)
				colvarLogURL.ColumnName = "LogURL"
				colvarLogURL.DataType = DbType.String
				colvarLogURL.MaxLength = 0
				colvarLogURL.AutoIncrement = False
				colvarLogURL.IsNullable = True
				colvarLogURL.IsPrimaryKey = False
				colvarLogURL.IsForeignKey = False
				colvarLogURL.IsReadOnly = False
				schema.Columns.Add(colvarLogURL)

				Dim colvarErro As New TableSchema.TableColumn(schema)
				colvarErro.ColumnName = "Erro"
				colvarErro.DataType = DbType.String
				colvarErro.MaxLength = 0
				colvarErro.AutoIncrement = False
				colvarErro.IsNullable = True
				colvarErro.IsPrimaryKey = False
				colvarErro.IsForeignKey = False
				colvarErro.IsReadOnly = False
				schema.Columns.Add(colvarErro)

				' Exposes the schema through BaseSchema and registers it with the same provider
				' name used when the Table was created.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("D_LogVersao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null FK_Escola reads as 0. Use Fk_EscolaHasValue to tell a null apart from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only when the column is null
				' and otherwise keeps the current value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer because the schema declares this column non-nullable.
		''' </summary>
		<XmlAttribute("Pk_LogVersao")> _
		Public Property Pk_LogVersao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LogVersao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LogVersao, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 1 January 1900, so copying Dia between records turns a null into that date
		''' unless DiaHasValue is checked.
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
		''' String columns return Nothing for a null, so no placeholder value or HasValue property
		''' is needed.
		''' </summary>
		<XmlAttribute("Versao")> _
		Public Property Versao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Versao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Versao, value)
			End Set
		End Property

		<XmlAttribute("LogURL")> _
		Public Property LogURL() As String
			Get
				Return GetColumnValue(Of String)(Columns.LogURL)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.LogURL, value)
			End Set
		End Property

		<XmlAttribute("Erro")> _
		Public Property Erro() As String
			Get
				Return GetColumnValue(Of String)(Columns.Erro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Erro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1, matching the second Add call in GetTableSchema. This differs from the detail
		''' table, where the key is last.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogVersaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property VersaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property LogURLColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ErroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names for the accessors above. The instance field x exists because a
		''' Visual Basic Structure must declare at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Pk_LogVersao As String = "PK_LogVersao"
			Public Shared Dia As String = "Dia"
			Public Shared Versao As String = "Versao"
			Public Shared LogURL As String = "LogURL"
			Public Shared Erro As String = "Erro"
		End Structure
#End Region
	End Class
End Namespace
