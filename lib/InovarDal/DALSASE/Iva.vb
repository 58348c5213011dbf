Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Iva table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Iva
		Inherits ActiveRecord(Of Iva)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares a new, unsaved Iva: the schema is ensured, defaults are applied, then the
		''' record is marked new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True forces database defaults; False skips every default step, so only the schema setup
		''' and MarkNew run.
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
		''' Loads the row whose primary key equals keyID, on top of the defaults set just before.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; columnName should come from the Columns structure so it
		''' matches the schema.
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
		''' Lazy accessor: a Nothing BaseSchema triggers the one-time build before returning.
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
		''' Three columns are added in the order PK_Iva, DescricaoIVA, Iva, which the typed column
		''' properties rely on as indexes 0, 1 and 2.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Iva", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Iva As New TableSchema.TableColumn(schema)
				colvarPk_Iva.ColumnName = "PK_Iva"
				colvarPk_Iva.DataType = DbType.Int32
				colvarPk_Iva.MaxLength = 0
				colvarPk_Iva.AutoIncrement = True
				colvarPk_Iva.IsNullable = False
				colvarPk_Iva.IsPrimaryKey = True
				colvarPk_Iva.IsForeignKey = False
				colvarPk_Iva.IsReadOnly = False
				schema.Columns.Add(colvarPk_Iva)

				Dim colvarDescricaoIVA As New TableSchema.TableColumn(schema)
				colvarDescricaoIVA.ColumnName = "DescricaoIVA"
				colvarDescricaoIVA.DataType = DbType.String
				colvarDescricaoIVA.MaxLength = 0
				colvarDescricaoIVA.AutoIncrement = False
				colvarDescricaoIVA.IsNullable = True
				colvarDescricaoIVA.IsPrimaryKey = False
				colvarDescricaoIVA.IsForeignKey = False
				colvarDescricaoIVA.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoIVA)

				' The local is named colvarIvaX, yet the database column it describes is "Iva".
				Dim colvarIvaX As New TableSchema.TableColumn(schema)
				colvarIvaX.ColumnName = "Iva"
				colvarIvaX.DataType = DbType.String
				colvarIvaX.MaxLength = 0
				colvarIvaX.AutoIncrement = False
				colvarIvaX.IsNullable = True
				colvarIvaX.IsPrimaryKey = False
				colvarIvaX.IsForeignKey = False
				colvarIvaX.IsReadOnly = False
				schema.Columns.Add(colvarIvaX)

				' Registration with the provider happens once, inside the same guard that builds
				' the schema.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Iva", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Iva")> _
		Public Property Pk_Iva() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Iva)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Iva, value)
			End Set
		End Property

		<XmlAttribute("DescricaoIVA")> _
		Public Property DescricaoIVA() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoIVA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoIVA, value)
			End Set
		End Property

		''' <summary>
		''' Serialized XML uses the attribute name IvaX, so the XML name and the database column
		''' name Iva differ for this field.
		''' </summary>
		<XmlAttribute("IvaX")> _
		Public Property IvaX() As String
			Get
				' Columns.IvaX holds the string "Iva", which is how this property reaches the Iva
				' column.
				Return GetColumnValue(Of String)(Columns.IvaX)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.IvaX, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_IvaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoIVAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is the column named "Iva" in the database.
		''' </summary>
		Public Shared ReadOnly Property IvaXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Field names mirror the properties; IvaX is the one whose value differs from its name,
		''' and changing that string would detach the IvaX property from the table.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Iva As String = "PK_Iva"
			Public Shared DescricaoIVA As String = "DescricaoIVA"
			Public Shared IvaX As String = "Iva"
		End Structure
#End Region
	End Class
End Namespace
