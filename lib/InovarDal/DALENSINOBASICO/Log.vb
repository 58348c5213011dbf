Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Log table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Log
		Inherits ActiveRecord(Of Log)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares the D_Log schema, applies defaults and marks the instance new, so that saving
		''' it adds a log row. The schema must exist before SetDefaults runs.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' New-record path without SetDefaults. When useDatabaseDefaults is False, no defaults are
		''' applied at all before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Used only by constructors that have already run SetSQLProps.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the log row whose PK_Log equals keyID, after applying defaults. The record is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the log row where the given column matches columnValue. Pass a Columns constant,
		''' for example Columns.Tipo.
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
		''' Builds the schema when first read if BaseSchema is Nothing, so static helpers work
		''' before any Log object exists.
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
		''' Defines D_Log as eight columns in fixed order, assigns BaseSchema and registers the
		''' table on the SubSonicProviderEnsinoBasico provider. Reordering these additions shifts
		''' the indexes relied on by the Typed Columns region.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Log", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Log As New TableSchema.TableColumn(schema)
				colvarPk_Log.ColumnName = "PK_Log"
				colvarPk_Log.DataType = DbType.Int32
				colvarPk_Log.MaxLength = 0
				' The key is AutoIncrement and not nullable, so it is filled by the database on
				' insert.
				colvarPk_Log.AutoIncrement = True
				colvarPk_Log.IsNullable = False
				colvarPk_Log.IsPrimaryKey = True
				colvarPk_Log.IsForeignKey = False
				colvarPk_Log.IsReadOnly = False
				schema.Columns.Add(colvarPk_Log)

				Dim colvarIp As New TableSchema.TableColumn(schema)
				' The database column name is upper-case IP, while the property is Ip. Columns.Ip
				' therefore holds "IP" so that lookups match this ColumnName.
				colvarIp.ColumnName = "IP"
				colvarIp.DataType = DbType.String
				colvarIp.MaxLength = 0
				colvarIp.AutoIncrement = False
				colvarIp.IsNullable = True
				colvarIp.IsPrimaryKey = False
				colvarIp.IsForeignKey = False
				colvarIp.IsReadOnly = False
				schema.Columns.Add(colvarIp)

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

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarFicheiro As New TableSchema.TableColumn(schema)
				colvarFicheiro.ColumnName = "Ficheiro"
				' Ficheiro is the only Binary column and holds raw bytes; NomeFicheiro is a
				' separate nullable string column.
				colvarFicheiro.DataType = DbType.Binary
				colvarFicheiro.MaxLength = 0
				colvarFicheiro.AutoIncrement = False
				colvarFicheiro.IsNullable = True
				colvarFicheiro.IsPrimaryKey = False
				colvarFicheiro.IsForeignKey = False
				colvarFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarFicheiro)

				Dim colvarNomeFicheiro As New TableSchema.TableColumn(schema)
				colvarNomeFicheiro.ColumnName = "NomeFicheiro"
				colvarNomeFicheiro.DataType = DbType.String
				colvarNomeFicheiro.MaxLength = 0
				colvarNomeFicheiro.AutoIncrement = False
				colvarNomeFicheiro.IsNullable = True
				colvarNomeFicheiro.IsPrimaryKey = False
				colvarNomeFicheiro.IsForeignKey = False
				colvarNomeFicheiro.IsReadOnly = False
				schema.Columns.Add(colvarNomeFicheiro)

				' CreatedOn and CreatedBy are ordinary nullable columns. Nothing in this class
				' fills them automatically, so the caller sets them.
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

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				' BaseSchema is published only once every column is in place.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_Log", schema)
			End If
		End Sub

		''' <summary>
		''' Query over D_Log. Schema is built on demand if no Log has been constructed yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Log")> _
		Public Property Pk_Log() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Log)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Log, value)
			End Set
		End Property

		<XmlAttribute("Ip")> _
		Public Property Ip() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ip)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ip, value)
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

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		''' <summary>
		''' Returns and stores the byte array for the Binary Ficheiro column without conversion.
		''' </summary>
		<XmlAttribute("Ficheiro")> _
		Public Property Ficheiro() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.Ficheiro)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.Ficheiro, value)
			End Set
		End Property

		<XmlAttribute("NomeFicheiro")> _
		Public Property NomeFicheiro() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFicheiro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFicheiro, value)
			End Set
		End Property

		''' <summary>
		''' A null CreatedOn reads as 1 January 1900. Check CreatedOnHasValue to tell it from a real
		''' timestamp. The setter always writes a date.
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

		''' <summary>
		''' Not serialised. False stores null, and True writes 1900-01-01 only into a null column.
		''' For example, a fresh record with CreatedOn unset, set True, then reads 1900-01-01.
		''' </summary>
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

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns columns by position, 0 for PK_Log through 7 for CreatedBy, in the order
		''' GetTableSchema added them.
		''' </summary>
		Public Shared ReadOnly Property Pk_LogColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TipoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFicheiroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Property accessors find their columns through these strings, which must equal the
		''' ColumnName values in GetTableSchema, including the upper-case "IP". The instance field x
		''' meets the Visual Basic requirement that a Structure declare an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Log As String = "PK_Log"
			Public Shared Ip As String = "IP"
			Public Shared Tipo As String = "Tipo"
			Public Shared Descricao As String = "Descricao"
			Public Shared Ficheiro As String = "Ficheiro"
			Public Shared NomeFicheiro As String = "NomeFicheiro"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
		End Structure
#End Region
	End Class
End Namespace
