Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoRegisto table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoRegisto
		Inherits ActiveRecord(Of TipoRegisto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The shared schema is prepared before defaults are applied and the record is marked new.
		''' A later save therefore inserts a row into D_TipoRegisto.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and the
		''' record is marked new in both cases.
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
		''' Defaults first, then LoadByKey reads the row whose PK_TipoRegisto equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
		''' Builds the schema on first read if needed, so static users such as CreateQuery and
		''' Pk_TipoRegistoColumn work without an instance.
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
		''' Built once, then stored in BaseSchema and in the SubSonicProviderIdentificacao provider
		''' under "D_TipoRegisto". The Add order places the key at index 0 and Descricao at index 1.
		''' Descricao declares MaxLength 255, where the other string columns in these classes
		''' declare 0.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoRegisto", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoRegisto As New TableSchema.TableColumn(schema)
				colvarPk_TipoRegisto.ColumnName = "PK_TipoRegisto"
				colvarPk_TipoRegisto.DataType = DbType.Int32
				colvarPk_TipoRegisto.MaxLength = 0
				colvarPk_TipoRegisto.AutoIncrement = True
				colvarPk_TipoRegisto.IsNullable = False
				colvarPk_TipoRegisto.IsPrimaryKey = True
				colvarPk_TipoRegisto.IsForeignKey = False
				colvarPk_TipoRegisto.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoRegisto)

				' The type's name, as the other type tables (TipoFaltum, ActividadesNaoLectiva) name theirs.
				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 255
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_TipoRegisto", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema, so the query gets a fully built table.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoRegisto")> _
		Public Property Pk_TipoRegisto() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoRegisto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoRegisto, value)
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Only the key has a typed column property. Descricao is reached through Columns.Descricao
		''' or by its position, Schema.Columns(1).
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoRegistoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings; the key is "PK_TipoRegisto", while the property is Pk_TipoRegisto.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_TipoRegisto As String = "PK_TipoRegisto"
			Public Shared Descricao As String = "Descricao"
		End Structure
#End Region
	End Class
End Namespace
