Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoFalta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoFaltum
		Inherits ActiveRecord(Of TipoFaltum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Uses the same order as the other constructors here: schema, then defaults, then MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Without useDatabaseDefaults, neither defaults routine runs before MarkNew.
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
		''' Loads by PK_TipoFalta, and the record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Use a Columns name such as Columns.Letra for columnName.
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
		''' Builds the schema lazily for static callers such as CreateQuery and the typed column
		''' properties.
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
			' The guard keeps the four columns from being built and registered more than once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoFalta", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order fixes the typed column indices: PK_TipoFalta 0, Descricao 1, Letra 2,
				' TipoFalta 3.
				Dim colvarPk_TipoFalta As New TableSchema.TableColumn(schema)
				colvarPk_TipoFalta.ColumnName = "PK_TipoFalta"
				colvarPk_TipoFalta.DataType = DbType.Int32
				colvarPk_TipoFalta.MaxLength = 0
				' This is the sole primary key and auto-increment column; Descricao, Letra and
				' TipoFalta are nullable.
				colvarPk_TipoFalta.AutoIncrement = True
				colvarPk_TipoFalta.IsNullable = False
				colvarPk_TipoFalta.IsPrimaryKey = True
				colvarPk_TipoFalta.IsForeignKey = False
				colvarPk_TipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoFalta)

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

				Dim colvarLetra As New TableSchema.TableColumn(schema)
				colvarLetra.ColumnName = "Letra"
				colvarLetra.DataType = DbType.String
				colvarLetra.MaxLength = 0
				colvarLetra.AutoIncrement = False
				colvarLetra.IsNullable = True
				colvarLetra.IsPrimaryKey = False
				colvarLetra.IsForeignKey = False
				colvarLetra.IsReadOnly = False
				schema.Columns.Add(colvarLetra)

				' TipoFalta is a nullable integer column that shares its name with the D_TipoFalta
				' table; it is not the table's key.
				Dim colvarTipoFalta As New TableSchema.TableColumn(schema)
				colvarTipoFalta.ColumnName = "TipoFalta"
				colvarTipoFalta.DataType = DbType.Int32
				colvarTipoFalta.MaxLength = 0
				colvarTipoFalta.AutoIncrement = False
				colvarTipoFalta.IsNullable = True
				colvarTipoFalta.IsPrimaryKey = False
				colvarTipoFalta.IsForeignKey = False
				colvarTipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarTipoFalta)

				' Registers as "D_TipoFalta", the value of DALMISISharedTables.Tables.TipoFaltum.
				' The provider name matches the one passed to GetInstance above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("D_TipoFalta", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query per call over the shared schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is non-nullable, so it is read as a plain Integer with no HasValue property.
		''' </summary>
		<XmlAttribute("Pk_TipoFalta")> _
		Public Property Pk_TipoFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoFalta, value)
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

		<XmlAttribute("Letra")> _
		Public Property Letra() As String
			Get
				Return GetColumnValue(Of String)(Columns.Letra)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Letra, value)
			End Set
		End Property

		''' <summary>
		''' A NULL TipoFalta reads as 0, so TipoFaltaHasValue is the way to tell NULL from a stored
		''' 0.
		''' </summary>
		<XmlAttribute("TipoFalta")> _
		Public Property TipoFalta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoFalta, value)
			End Set
		End Property

		''' <summary>
		''' Derived and kept out of XML. False stores NULL; True stores 0 only when the column is
		''' NULL. Example: TipoFalta NULL, set True, reads 0. TipoFalta 2, set True, stays 2.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Read before writing so that a True assignment keeps an existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoFalta)
				If Not value Then
					SetColumnValue(Columns.TipoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoFalta, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup; the indices hold only while GetTableSchema keeps its column order.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LetraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the last column added, so a new column appended to the schema would take
		''' index 4.
		''' </summary>
		Public Shared ReadOnly Property TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings must match the ColumnName values in GetTableSchema, since the properties
		''' locate columns through them.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Required because a Visual Basic structure needs at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_TipoFalta As String = "PK_TipoFalta"
			Public Shared Descricao As String = "Descricao"
			Public Shared Letra As String = "Letra"
			Public Shared TipoFalta As String = "TipoFalta"
		End Structure
#End Region
	End Class
End Namespace
