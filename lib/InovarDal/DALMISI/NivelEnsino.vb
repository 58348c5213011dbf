Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_NivelEnsino table.
	''' </summary>
	<Serializable()> _
	Public Partial Class NivelEnsino
		Inherits ActiveRecord(Of NivelEnsino)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: schema first, then defaults, then MarkNew, so Save inserts
		''' it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True pulls defaults from the database through ForceDefaults. False leaves every column
		''' without defaults, since this overload skips InitSetDefaults.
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
		''' Defaults are set, and then LoadByKey fills the record from the row whose PK_NivelEnsino
		''' matches keyID. No MarkNew call is made.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads through one column, for example Columns.NivelEnsino_Id with its string value,
		''' after the usual schema and default setup.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by each constructor so the shared column list exists before any value is read or
		''' written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so static members work without an instance.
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
		''' Describes six columns once per type and registers them with SubSonicProviderMISI. The
		''' add order gives indexes 0 to 5, which the typed column properties read by position, so
		''' inserting a column in the middle shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_NivelEnsino", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only primary key, non-null and auto-increment. LoadByKey matches on it.
				Dim colvarPk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarPk_NivelEnsino.ColumnName = "PK_NivelEnsino"
				colvarPk_NivelEnsino.DataType = DbType.Int32
				colvarPk_NivelEnsino.MaxLength = 0
				colvarPk_NivelEnsino.AutoIncrement = True
				colvarPk_NivelEnsino.IsNullable = False
				colvarPk_NivelEnsino.IsPrimaryKey = True
				colvarPk_NivelEnsino.IsForeignKey = False
				colvarPk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarPk_NivelEnsino)

				Dim colvarAbreviatura As New TableSchema.TableColumn(schema)
				colvarAbreviatura.ColumnName = "Abreviatura"
				colvarAbreviatura.DataType = DbType.String
				colvarAbreviatura.MaxLength = 0
				colvarAbreviatura.AutoIncrement = False
				colvarAbreviatura.IsNullable = True
				colvarAbreviatura.IsPrimaryKey = False
				colvarAbreviatura.IsForeignKey = False
				colvarAbreviatura.IsReadOnly = False
				schema.Columns.Add(colvarAbreviatura)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' Although its name ends in _Id, this column is declared as a nullable String, so
				' its property returns a String rather than a number.
				Dim colvarNivelEnsino_Id As New TableSchema.TableColumn(schema)
				colvarNivelEnsino_Id.ColumnName = "NivelEnsino_Id"
				colvarNivelEnsino_Id.DataType = DbType.String
				colvarNivelEnsino_Id.MaxLength = 0
				colvarNivelEnsino_Id.AutoIncrement = False
				colvarNivelEnsino_Id.IsNullable = True
				colvarNivelEnsino_Id.IsPrimaryKey = False
				colvarNivelEnsino_Id.IsForeignKey = False
				colvarNivelEnsino_Id.IsReadOnly = False
				schema.Columns.Add(colvarNivelEnsino_Id)

				' Declared as a nullable Boolean, so its property maps NULL to False and offers
				' OrdemHasValue to detect NULL.
				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Boolean
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				Dim colvarTipo As New TableSchema.TableColumn(schema)
				colvarTipo.ColumnName = "Tipo"
				colvarTipo.DataType = DbType.String
				colvarTipo.MaxLength = 0
				colvarTipo.AutoIncrement = False
				colvarTipo.IsNullable = True
				colvarTipo.IsPrimaryKey = False
				colvarTipo.IsForeignKey = False
				colvarTipo.IsReadOnly = False
				schema.Columns.Add(colvarTipo)

				' BaseSchema is set before registration, so later reads of Schema return this
				' instance.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("C_NivelEnsino", schema)
			End If
		End Sub

		''' <summary>
		''' Each call yields a new Query over C_NivelEnsino.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer because the key column is non-null.
		''' </summary>
		<XmlAttribute("Pk_NivelEnsino")> _
		Public Property Pk_NivelEnsino() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_NivelEnsino)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_NivelEnsino, value)
			End Set
		End Property

		<XmlAttribute("Abreviatura")> _
		Public Property Abreviatura() As String
			Get
				Return GetColumnValue(Of String)(Columns.Abreviatura)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Abreviatura, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		''' <summary>
		''' Returns Nothing when the database value is NULL, because the column is a nullable
		''' String.
		''' </summary>
		<XmlAttribute("NivelEnsino_Id")> _
		Public Property NivelEnsino_Id() As String
			Get
				Return GetColumnValue(Of String)(Columns.NivelEnsino_Id)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NivelEnsino_Id, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, the same as a stored False. Use OrdemHasValue to tell them apart.
		''' </summary>
		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes False only when the column is NULL, so
		''' NULL becomes False but a stored True stays True. The property is excluded from XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, False)
				End If
			End Set
		End Property

		<XmlAttribute("Tipo")> _
		Public Property Tipo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Tipo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Tipo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Depends on PK_NivelEnsino being added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NivelEnsino_IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is Tipo because it is the sixth and last column added.
		''' </summary>
		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Name strings passed to GetColumnValue and SetColumnValue. Each must match a ColumnName
		''' in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the VB requirement that a Structure declare an instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_NivelEnsino As String = "PK_NivelEnsino"
			Public Shared Abreviatura As String = "Abreviatura"
			Public Shared Designacao As String = "Designacao"
			Public Shared NivelEnsino_Id As String = "NivelEnsino_Id"
			Public Shared Ordem As String = "Ordem"
			Public Shared Tipo As String = "Tipo"
		End Structure
#End Region
	End Class
End Namespace
