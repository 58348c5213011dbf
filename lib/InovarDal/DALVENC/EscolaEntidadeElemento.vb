Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the EscolaEntidadeElementos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EscolaEntidadeElemento
		Inherits ActiveRecord(Of EscolaEntidadeElemento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. With only an auto-increment key, defaults and MarkNew are all
		''' that prepare it for an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults applies only when the flag is True, and the record is
		''' marked new regardless.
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
		''' Loads by PK_EscolaEntidadeElemento, the table's only column and its key.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Defines a single column, so this table holds nothing but its auto-increment key.
		''' Registration with the provider happens only while IsSchemaInitialized is false.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("EscolaEntidadeElementos", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The database spelling is PK_EscolaEntidadeElemento; the property uses Pk_, and
				' the Columns entry holds the database form.
				Dim colvarPk_EscolaEntidadeElemento As New TableSchema.TableColumn(schema)
				colvarPk_EscolaEntidadeElemento.ColumnName = "PK_EscolaEntidadeElemento"
				colvarPk_EscolaEntidadeElemento.DataType = DbType.Int32
				colvarPk_EscolaEntidadeElemento.MaxLength = 0
				colvarPk_EscolaEntidadeElemento.AutoIncrement = True
				colvarPk_EscolaEntidadeElemento.IsNullable = False
				colvarPk_EscolaEntidadeElemento.IsPrimaryKey = True
				colvarPk_EscolaEntidadeElemento.IsForeignKey = False
				colvarPk_EscolaEntidadeElemento.IsReadOnly = False
				schema.Columns.Add(colvarPk_EscolaEntidadeElemento)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("EscolaEntidadeElementos", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so a query can be created before any instance has been constructed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EscolaEntidadeElemento")> _
		Public Property Pk_EscolaEntidadeElemento() As Integer
			Get
				' Plain Integer read without null handling, relying on the key being declared
				' non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EscolaEntidadeElemento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EscolaEntidadeElemento, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is valid because the key is the first and only column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_EscolaEntidadeElementoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The instance field x only meets the structure rule. The shared string carries the
		''' database casing of the key name.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EscolaEntidadeElemento As String = "PK_EscolaEntidadeElemento"
		End Structure
#End Region
	End Class
End Namespace
