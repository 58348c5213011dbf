Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_MesOperacional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MesOperacional
		Inherits ActiveRecord(Of MesOperacional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an unsaved record. The shared schema is ensured first so column lookups have
		''' something to resolve against. The base class defaults are applied next, and MarkNew
		''' flags the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Does the same as the parameterless constructor, except that defaults come from the
		''' database only when useDatabaseDefaults is True. With False, neither SetDefaults nor
		''' ForceDefaults runs before MarkNew.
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
		''' Loads an existing row whose PK_MesOperacional equals keyID. The schema and defaults are
		''' set up before LoadByKey runs, so the load has its column list available.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be one of the Columns strings, for example
		''' Columns.Mes, so that it matches a ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before any instance reads or
		''' writes a column.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing. This lets
		''' CreateQuery and the typed column properties work without creating an instance first.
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
		''' Builds the table description only while IsSchemaInitialized is False, then stores it in
		''' BaseSchema and registers it with the SubSonicProviderSase provider. The order of the
		''' Columns.Add calls fixes the indexes the typed column properties use (0 key, 1 Ano, 2
		''' Mes, 3 NDias), so inserting a column in the middle shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_MesOperacional", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MesOperacional As New TableSchema.TableColumn(schema)
				colvarPk_MesOperacional.ColumnName = "PK_MesOperacional"
				colvarPk_MesOperacional.DataType = DbType.Int32
				colvarPk_MesOperacional.MaxLength = 0
				' The key is an auto-increment, non-nullable primary key, so the database supplies
				' its value.
				colvarPk_MesOperacional.AutoIncrement = True
				colvarPk_MesOperacional.IsNullable = False
				colvarPk_MesOperacional.IsPrimaryKey = True
				colvarPk_MesOperacional.IsForeignKey = False
				colvarPk_MesOperacional.IsReadOnly = False
				schema.Columns.Add(colvarPk_MesOperacional)

				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.String
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				Dim colvarNDias As New TableSchema.TableColumn(schema)
				colvarNDias.ColumnName = "NDias"
				colvarNDias.DataType = DbType.Int32
				colvarNDias.MaxLength = 0
				colvarNDias.AutoIncrement = False
				colvarNDias.IsNullable = True
				colvarNDias.IsPrimaryKey = False
				colvarNDias.IsForeignKey = False
				colvarNDias.IsReadOnly = False
				schema.Columns.Add(colvarNDias)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_MesOperacional", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table; reading Schema builds the schema if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MesOperacional")> _
		Public Property Pk_MesOperacional() As Integer
			Get
				' The key is read as a plain Integer rather than a Nullable, which matches its
				' non-nullable schema definition.
				Return GetColumnValue(Of Integer)(Columns.Pk_MesOperacional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MesOperacional, value)
			End Set
		End Property

		<XmlAttribute("Ano")> _
		Public Property Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				' A database null in Mes reads as 0, so 0 and null look the same through this
				' property. Use MesHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False writes null to Mes. Setting True on a null Mes writes
		''' 0. Setting True when a value exists leaves it alone, so Mes = 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NDias follows the same rule as Mes: null reads as 0.
		''' </summary>
		<XmlAttribute("NDias")> _
		Public Property NDias() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NDias, value)
			End Set
		End Property

		''' <summary>
		''' Works as the null switch for NDias, with the same rules as MesHasValue.
		''' </summary>
		<XmlIgnore()> _
		Public Property NDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NDias)
				If Not value Then
					SetColumnValue(Columns.NDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NDias, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 to 3 depend on the order in which GetTableSchema adds columns.
		''' </summary>
		Public Shared ReadOnly Property Pk_MesOperacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings used by GetColumnValue, SetColumnValue and LoadByParam.
		''' Each must equal a ColumnName set in GetTableSchema; note the key keeps the database
		''' spelling PK_ while the property uses Pk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one non-shared member, and every name
			''' below is shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MesOperacional As String = "PK_MesOperacional"
			Public Shared Ano As String = "Ano"
			Public Shared Mes As String = "Mes"
			Public Shared NDias As String = "NDias"
		End Structure
#End Region
	End Class
End Namespace
