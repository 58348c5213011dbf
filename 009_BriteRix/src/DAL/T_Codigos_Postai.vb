Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the T_CODIGOS_POSTAIS table.
	''' </summary>
	<Serializable()> _
	Public Partial Class T_Codigos_Postai
		Inherits ActiveRecord(Of T_Codigos_Postai)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The schema is built first so SetDefaults can see the
		''' columns, and MarkNew comes last so the record counts as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, neither SetDefaults nor ForceDefaults runs, so the record starts without
		''' defaults. With True, only the inherited ForceDefaults is used.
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
		''' Loads the row whose ID equals keyID, after building the schema that the lookup depends
		''' on. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. Pass a name from the Columns structure, for example
		''' Columns.Codigo, so that it matches the schema.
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
		''' Builds the schema lazily, so static members such as CreateQuery and the typed column
		''' properties can be used without creating an instance.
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
		''' Defines the table once, stores it in BaseSchema and registers it with SubSonicProvider
		''' under T_CODIGOS_POSTAIS. The Add order gives positions 0 to 5, which are exactly what
		''' the typed column properties read.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("T_CODIGOS_POSTAIS", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' ID is the auto-incremented primary key and cannot be null.
				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "ID"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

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

				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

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

				' Antigos is a nullable Boolean, so a row can hold true, false or no value.
				Dim colvarAntigos As New TableSchema.TableColumn(schema)
				colvarAntigos.ColumnName = "Antigos"
				colvarAntigos.DataType = DbType.Boolean
				colvarAntigos.MaxLength = 0
				colvarAntigos.AutoIncrement = False
				colvarAntigos.IsNullable = True
				colvarAntigos.IsPrimaryKey = False
				colvarAntigos.IsForeignKey = False
				colvarAntigos.IsReadOnly = False
				schema.Columns.Add(colvarAntigos)

				' Plain nullable integer that is not marked as a foreign key, so no referenced
				' table is recorded for it.
				Dim colvarIDCodigoPostal_Winga As New TableSchema.TableColumn(schema)
				colvarIDCodigoPostal_Winga.ColumnName = "IDCodigoPostal_Winga"
				colvarIDCodigoPostal_Winga.DataType = DbType.Int32
				colvarIDCodigoPostal_Winga.MaxLength = 0
				colvarIDCodigoPostal_Winga.AutoIncrement = False
				colvarIDCodigoPostal_Winga.IsNullable = True
				colvarIDCodigoPostal_Winga.IsPrimaryKey = False
				colvarIDCodigoPostal_Winga.IsForeignKey = False
				colvarIDCodigoPostal_Winga.IsReadOnly = False
				schema.Columns.Add(colvarIDCodigoPostal_Winga)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("T_CODIGOS_POSTAIS", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, which matches the non-nullable key
		''' column.
		''' </summary>
		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		''' <summary>
		''' String columns pass a null value through as Nothing; this property neither trims nor
		''' validates the value.
		''' </summary>
		<XmlAttribute("CP3")> _
		Public Property CP3() As String
			Get
				Return GetColumnValue(Of String)(Columns.CP3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CP3, value)
			End Set
		End Property

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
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

		''' <summary>
		''' A null Antigos reads as False, the same as a stored false. Only AntigosHasValue tells
		''' the two apart.
		''' </summary>
		<XmlAttribute("Antigos")> _
		Public Property Antigos() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Antigos)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Antigos, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so a null Antigos is serialized as False. Setting
		''' False writes null. Setting True writes False only when the column is null, and keeps an
		''' existing true or false.
		''' </summary>
		<XmlIgnore()> _
		Public Property AntigosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Antigos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Antigos)
				If Not value Then
					SetColumnValue(Columns.Antigos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Antigos, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null value reads as 0. The setter always stores the given integer and never null.
		''' </summary>
		<XmlAttribute("IDCodigoPostal_Winga")> _
		Public Property IDCodigoPostal_Winga() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal_Winga)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDCodigoPostal_Winga, value)
			End Set
		End Property

		''' <summary>
		''' True on a null column stores 0 and leaves an existing value alone; False clears the
		''' column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDCodigoPostal_WingaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal_Winga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal_Winga)
				If Not value Then
					SetColumnValue(Columns.IDCodigoPostal_Winga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDCodigoPostal_Winga, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These properties read fixed positions in Schema.Columns, from ID at 0 through
		''' IDCodigoPostal_Winga at 5, tied to the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CP3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property LocalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property AntigosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property IDCodigoPostal_WingaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names as registered in the schema; the ID name is upper-case while the property is Id.
		''' The instance field x exists because a Visual Basic structure needs at least one
		''' non-shared member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Id As String = "ID"
			Public Shared CP3 As String = "CP3"
			Public Shared Codigo As String = "Codigo"
			Public Shared Localidade As String = "Localidade"
			Public Shared Antigos As String = "Antigos"
			Public Shared IDCodigoPostal_Winga As String = "IDCodigoPostal_Winga"
		End Structure
#End Region
	End Class
End Namespace
