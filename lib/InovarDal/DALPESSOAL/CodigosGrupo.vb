Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the CodigosGrupos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CodigosGrupo
		Inherits ActiveRecord(Of CodigosGrupo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an unsaved record. The schema is set up first because SetDefaults and MarkNew
		''' both work on the column collection that GetTableSchema registers.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults. ForceDefaults runs only when useDatabaseDefaults is True; with
		''' False, no default routine runs before MarkNew.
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
		''' Loads an existing row by primary key. MarkNew is not called, so the record's state is
		''' left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is expected to be one of the ColumnName strings, such as Columns.CodGrupo,
		''' not a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor but cheap after the first time, because GetTableSchema
		''' builds only while IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when BaseSchema is Nothing, so shared members such as
		''' CreateQuery and the typed column properties work before any instance exists.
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
		''' Adds four columns in a fixed order, then stores the table in BaseSchema and registers it
		''' with the SubSonicProviderPessoal provider under the table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("CodigosGrupos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes the indexes read by the typed column
				' properties: CodGrupo 0, PK_CodigoGrupo 1, DescricaoGrupo 2, IDCategoria 3.
				' Reordering these calls shifts them.
				Dim colvarCodGrupo As New TableSchema.TableColumn(schema)
				colvarCodGrupo.ColumnName = "CodGrupo"
				colvarCodGrupo.DataType = DbType.String
				colvarCodGrupo.MaxLength = 0
				colvarCodGrupo.AutoIncrement = False
				colvarCodGrupo.IsNullable = True
				colvarCodGrupo.IsPrimaryKey = False
				colvarCodGrupo.IsForeignKey = False
				colvarCodGrupo.IsReadOnly = False
				schema.Columns.Add(colvarCodGrupo)

				' The single primary key is non-nullable and auto-incremented, so the database
				' supplies its value on insert.
				Dim colvarPk_CodigoGrupo As New TableSchema.TableColumn(schema)
				colvarPk_CodigoGrupo.ColumnName = "PK_CodigoGrupo"
				colvarPk_CodigoGrupo.DataType = DbType.Int32
				colvarPk_CodigoGrupo.MaxLength = 0
				colvarPk_CodigoGrupo.AutoIncrement = True
				colvarPk_CodigoGrupo.IsNullable = False
				colvarPk_CodigoGrupo.IsPrimaryKey = True
				colvarPk_CodigoGrupo.IsForeignKey = False
				colvarPk_CodigoGrupo.IsReadOnly = False
				schema.Columns.Add(colvarPk_CodigoGrupo)

				Dim colvarDescricaoGrupo As New TableSchema.TableColumn(schema)
				colvarDescricaoGrupo.ColumnName = "DescricaoGrupo"
				colvarDescricaoGrupo.DataType = DbType.String
				colvarDescricaoGrupo.MaxLength = 0
				colvarDescricaoGrupo.AutoIncrement = False
				colvarDescricaoGrupo.IsNullable = True
				colvarDescricaoGrupo.IsPrimaryKey = False
				colvarDescricaoGrupo.IsForeignKey = False
				colvarDescricaoGrupo.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoGrupo)

				Dim colvarIDCategoria As New TableSchema.TableColumn(schema)
				colvarIDCategoria.ColumnName = "IDCategoria"
				colvarIDCategoria.DataType = DbType.Int32
				colvarIDCategoria.MaxLength = 0
				colvarIDCategoria.AutoIncrement = False
				colvarIDCategoria.IsNullable = True
				colvarIDCategoria.IsPrimaryKey = False
				colvarIDCategoria.IsForeignKey = False
				colvarIDCategoria.IsReadOnly = False
				schema.Columns.Add(colvarIDCategoria)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("CodigosGrupos", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the schema first if needed, so the query is always bound to
		''' this table.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("CodGrupo")> _
		Public Property CodGrupo() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodGrupo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodGrupo, value)
			End Set
		End Property

		<XmlAttribute("Pk_CodigoGrupo")> _
		Public Property Pk_CodigoGrupo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CodigoGrupo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CodigoGrupo, value)
			End Set
		End Property

		<XmlAttribute("DescricaoGrupo")> _
		Public Property DescricaoGrupo() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoGrupo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoGrupo, value)
			End Set
		End Property

		<XmlAttribute("IDCategoria")> _
		Public Property IDCategoria() As Integer
			Get
				' A NULL column reads back as 0, the same as a stored 0. IDCategoriaHasValue tells
				' the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCategoria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDCategoria, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Setting False writes NULL. Setting True writes 0 only when the
		''' column is NULL, so a stored 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDCategoriaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDCategoria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCategoria)
				If Not value Then
					SetColumnValue(Columns.IDCategoria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDCategoria, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodGrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_CodigoGrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoGrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property IDCategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column names the property accessors use as lookup keys. Each must equal
		''' the ColumnName given in GetTableSchema, e.g. PK_CodigoGrupo with capital PK, even though
		''' the property is Pk_CodigoGrupo.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance field. This one meets that
			''' rule, since all the names are shared.
			''' </summary>
			Dim x As Integer
			Public Shared CodGrupo As String = "CodGrupo"
			Public Shared Pk_CodigoGrupo As String = "PK_CodigoGrupo"
			Public Shared DescricaoGrupo As String = "DescricaoGrupo"
			Public Shared IDCategoria As String = "IDCategoria"
		End Structure
#End Region
	End Class
End Namespace
