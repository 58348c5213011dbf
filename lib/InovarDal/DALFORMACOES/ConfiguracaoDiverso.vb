Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALFORMACOES
	''' <summary>
	''' This is an ActiveRecord class which wraps the F_ConfiguracaoDiverso table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracaoDiverso
		Inherits ActiveRecord(Of ConfiguracaoDiverso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record: the shared schema is made ready first, then SetDefaults applies
		''' the column defaults, and MarkNew flags the record as not yet stored in the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With True, ForceDefaults applies the database defaults. With False no defaults are
		''' applied, because this overload never calls InitSetDefaults. In both cases the record is
		''' marked new.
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
		''' Loads the row whose PK_ConfiguracaoDiverso equals keyID, after the schema and defaults
		''' are in place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by comparing the named column with columnValue. The name should be one of the
		''' strings in Columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema is registered before any column value
		''' is read or set.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use, so shared helpers such as CreateQuery work before any
		''' instance exists.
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
		''' The body runs only while IsSchemaInitialized is False. It describes each column, stores
		''' the table in BaseSchema and registers it with the SubSonicProviderEFA provider. The
		''' order of Columns.Add fixes the indexes used by the typed column accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("F_ConfiguracaoDiverso", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ConfiguracaoDiverso As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracaoDiverso.ColumnName = "PK_ConfiguracaoDiverso"
				colvarPk_ConfiguracaoDiverso.DataType = DbType.Int32
				colvarPk_ConfiguracaoDiverso.MaxLength = 0
				colvarPk_ConfiguracaoDiverso.AutoIncrement = True
				colvarPk_ConfiguracaoDiverso.IsNullable = False
				colvarPk_ConfiguracaoDiverso.IsPrimaryKey = True
				colvarPk_ConfiguracaoDiverso.IsForeignKey = False
				colvarPk_ConfiguracaoDiverso.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracaoDiverso)

				Dim colvarUsaProgramaWinga As New TableSchema.TableColumn(schema)
				colvarUsaProgramaWinga.ColumnName = "UsaProgramaWinga"
				colvarUsaProgramaWinga.DataType = DbType.Boolean
				colvarUsaProgramaWinga.MaxLength = 0
				colvarUsaProgramaWinga.AutoIncrement = False
				colvarUsaProgramaWinga.IsNullable = True
				colvarUsaProgramaWinga.IsPrimaryKey = False
				colvarUsaProgramaWinga.IsForeignKey = False
				colvarUsaProgramaWinga.IsReadOnly = False
				schema.Columns.Add(colvarUsaProgramaWinga)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("F_ConfiguracaoDiverso", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ConfiguracaoDiverso")> _
		Public Property Pk_ConfiguracaoDiverso() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracaoDiverso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracaoDiverso, value)
			End Set
		End Property

		<XmlAttribute("UsaProgramaWinga")> _
		Public Property UsaProgramaWinga() As Boolean
			Get
				' A NULL reads as False, so this getter cannot tell NULL apart from a stored
				' False. UsaProgramaWingaHasValue can.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaWinga)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaProgramaWinga, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaProgramaWingaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaWinga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL. Setting True writes False only when the
				' column is NULL and leaves a stored value alone. Example: NULL then True gives
				' False; a stored True then True stays True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaProgramaWinga)
				If Not value Then
					SetColumnValue(Columns.UsaProgramaWinga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaProgramaWinga, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ConfiguracaoDiversoColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the first column added in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property UsaProgramaWingaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A VB structure needs at least one instance field, and x meets that rule. The shared
			''' strings are the column keys passed to GetColumnValue and SetColumnValue.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ConfiguracaoDiverso As String = "PK_ConfiguracaoDiverso"
			Public Shared UsaProgramaWinga As String = "UsaProgramaWinga"
		End Structure
#End Region
	End Class
End Namespace
