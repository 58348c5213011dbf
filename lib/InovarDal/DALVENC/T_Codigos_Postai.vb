Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the T_CODIGOS_POSTAIS table.
	''' </summary>
	<Serializable()> _
	Public Partial Class T_Codigos_Postai
		Inherits ActiveRecord(Of T_Codigos_Postai)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank postal-code row: the schema is ensured, SetDefaults runs, and MarkNew flags the
		''' record so that a save inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is not called here. Only ForceDefaults applies defaults, and only when
		''' useDatabaseDefaults is True.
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
		''' Loads the row whose Id_Codigo_Postal equals keyID. No MarkNew call is made.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column. For example, New T_Codigos_Postai(Columns.Codigo, "1000") has
		''' LoadByParam look for that Codigo.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on demand, so the shared accessors work before any instance
				' exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Single build per type; once initialized, the existing BaseSchema is kept.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("T_CODIGOS_POSTAIS", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Unlike the other tables here, the key is added first, so it sits at position 0,
				' followed by Codigo 1, CP3 2 and Localidade 3.
				Dim colvarId_Codigo_Postal As New TableSchema.TableColumn(schema)
				colvarId_Codigo_Postal.ColumnName = "Id_Codigo_Postal"
				colvarId_Codigo_Postal.DataType = DbType.Int32
				colvarId_Codigo_Postal.MaxLength = 0
				' The database generates this non-null key, so Id_Codigo_Postal reads a plain
				' Integer and has no HasValue companion.
				colvarId_Codigo_Postal.AutoIncrement = True
				colvarId_Codigo_Postal.IsNullable = False
				colvarId_Codigo_Postal.IsPrimaryKey = True
				colvarId_Codigo_Postal.IsForeignKey = False
				colvarId_Codigo_Postal.IsReadOnly = False
				schema.Columns.Add(colvarId_Codigo_Postal)

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				' Codigo, CP3 and Localidade are all string columns, so the postal code parts keep
				' their text form, including leading zeros.
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarCP3 As New TableSchema.TableColumn(schema)
				colvarCP3.ColumnName = "CP3"
				colvarCP3.DataType = DbType.String
				colvarCP3.MaxLength = 0
				colvarCP3.AutoIncrement = False
				colvarCP3.IsNullable = True
				colvarCP3.IsPrimaryKey = False
				colvarCP3.IsForeignKey = False
				colvarCP3.IsReadOnly = False
				schema.Columns.Add(colvarCP3)

				Dim colvarLocalidade As New TableSchema.TableColumn(schema)
				colvarLocalidade.ColumnName = "Localidade"
				colvarLocalidade.DataType = DbType.String
				colvarLocalidade.MaxLength = 0
				colvarLocalidade.AutoIncrement = False
				colvarLocalidade.IsNullable = True
				colvarLocalidade.IsPrimaryKey = False
				colvarLocalidade.IsForeignKey = False
				colvarLocalidade.IsReadOnly = False
				schema.Columns.Add(colvarLocalidade)

				BaseSchema = schema
				' Registers the schema under the table name with the provider it was built
				' against.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("T_CODIGOS_POSTAIS", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id_Codigo_Postal")> _
		Public Property Id_Codigo_Postal() As Integer
			Get
				' Non-nullable read, matching the key column's IsNullable False.
				Return GetColumnValue(Of Integer)(Columns.Id_Codigo_Postal)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Codigo_Postal, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				' The string columns are nullable, so this getter and the other string getters can
				' return Nothing.
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		<XmlAttribute("CP3")> _
		Public Property CP3() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP3, value)
			End Set
		End Property

		<XmlAttribute("Localidade")> _
		Public Property Localidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.Localidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Localidade, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Id_Codigo_PostalColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the key here because Id_Codigo_Postal is the first column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CP3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property LocalidadeColumn() As TableSchema.TableColumn
			Get
				' Position 3, Localidade, is the last column added. Inserting a column earlier in
				' GetTableSchema would shift this index.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member; this field meets that
			''' rule.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Name keys for GetColumnValue, SetColumnValue and LoadByParam; each equals a
			''' ColumnName set in GetTableSchema.
			''' </summary>
			Public Shared Id_Codigo_Postal As String = "Id_Codigo_Postal"
			Public Shared Codigo As String = "Codigo"
			Public Shared CP3 As String = "CP3"
			Public Shared Localidade As String = "Localidade"
		End Structure
#End Region
	End Class
End Namespace
