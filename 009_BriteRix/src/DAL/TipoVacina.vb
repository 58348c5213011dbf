Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoVacina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoVacina
		Inherits ActiveRecord(Of TipoVacina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The order matters: the schema is built first, so SetDefaults and MarkNew act on a record
		''' whose D_TipoVacina columns are already known.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False leaves every column unset, since neither SetDefaults nor ForceDefaults
		''' runs. Passing True takes the defaults from ForceDefaults.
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
		''' Defaults are applied before LoadByKey, so the load runs on a record already initialized
		''' by SetDefaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must match a ColumnName in the schema, such as Columns.Vacina, for
		''' LoadByParam to find the column.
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
		''' Any static use, including CreateQuery and the three typed column properties, triggers
		''' the one-time build here if it has not happened yet.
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
			' Runs the build only once. Each constructor calls it, but after the first build it
			' does nothing.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoVacina", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoVacina As New TableSchema.TableColumn(schema)
				colvarPk_TipoVacina.ColumnName = "PK_TipoVacina"
				colvarPk_TipoVacina.DataType = DbType.Int32
				colvarPk_TipoVacina.MaxLength = 0
				colvarPk_TipoVacina.AutoIncrement = True
				colvarPk_TipoVacina.IsNullable = False
				colvarPk_TipoVacina.IsPrimaryKey = True
				colvarPk_TipoVacina.IsForeignKey = False
				colvarPk_TipoVacina.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoVacina)

				Dim colvarVacina As New TableSchema.TableColumn(schema)
				colvarVacina.ColumnName = "Vacina"
				colvarVacina.DataType = DbType.String
				colvarVacina.MaxLength = 0
				colvarVacina.AutoIncrement = False
				colvarVacina.IsNullable = True
				colvarVacina.IsPrimaryKey = False
				colvarVacina.IsForeignKey = False
				colvarVacina.IsReadOnly = False
				schema.Columns.Add(colvarVacina)

				' Obrigatoria is the one nullable Boolean column in this table. Its accessors
				' below turn a database null into False.
				Dim colvarObrigatoria As New TableSchema.TableColumn(schema)
				colvarObrigatoria.ColumnName = "Obrigatoria"
				colvarObrigatoria.DataType = DbType.Boolean
				colvarObrigatoria.MaxLength = 0
				colvarObrigatoria.AutoIncrement = False
				colvarObrigatoria.IsNullable = True
				colvarObrigatoria.IsPrimaryKey = False
				colvarObrigatoria.IsForeignKey = False
				colvarObrigatoria.IsReadOnly = False
				schema.Columns.Add(colvarObrigatoria)

				BaseSchema = schema
				' Registers the definition with the SubSonicProvider under D_TipoVacina, using the
				' same provider the table object was created with.
				DataService.Providers("SubSonicProvider").AddSchema("D_TipoVacina", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoVacina")> _
		Public Property Pk_TipoVacina() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoVacina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoVacina, value)
			End Set
		End Property

		<XmlAttribute("Vacina")> _
		Public Property Vacina() As String
			Get
				Return GetColumnValue(Of String)(Columns.Vacina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Vacina, value)
			End Set
		End Property

		''' <summary>
		''' Returns False for both a stored False and a null. Use ObrigatoriaHasValue to tell the
		''' two apart.
		''' </summary>
		<XmlAttribute("Obrigatoria")> _
		Public Property Obrigatoria() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Obrigatoria)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Obrigatoria, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML because it is derived from Obrigatoria rather than
		''' stored. Assigning False always writes null. Assigning True writes False only when the
		''' column is null and keeps an existing True unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property ObrigatoriaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Obrigatoria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Obrigatoria)
				If Not value Then
					SetColumnValue(Columns.Obrigatoria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Obrigatoria, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 to 2 follow the order of the Add calls in GetTableSchema. Going through Schema
		''' ensures the definition exists first.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoVacinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property VacinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ObrigatoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each shared string must equal the ColumnName used in GetTableSchema, for example
		''' Pk_TipoVacina holds "PK_TipoVacina". Dim x satisfies the Visual Basic rule that a
		''' structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoVacina As String = "PK_TipoVacina"
			Public Shared Vacina As String = "Vacina"
			Public Shared Obrigatoria As String = "Obrigatoria"
		End Structure
#End Region
	End Class
End Namespace
