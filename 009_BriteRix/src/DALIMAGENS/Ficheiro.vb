Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the Ficheiros table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Ficheiro
		Inherits ActiveRecord(Of Ficheiro)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is set up before SetDefaults needs the columns. MarkNew then makes the next
		''' save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False applies no defaults. True calls ForceDefaults rather than SetDefaults.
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
		''' Loads by the string key ID, so keyID is compared against a text value of up to 50
		''' characters.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. For example, Columns.Nome with "capa.png" selects by the Nome
		''' column.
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
		''' Creates the schema on first access, for static callers that run before any constructor.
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
		''' Runs once per type. The column order ID, Ficheiro, Legenda, Nome fixes indexes 0 to 3
		''' for the typed column properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("Ficheiros", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key here is a non-nullable string of at most 50 characters with
				' AutoIncrement False. Nothing in this class generates it, so Id must be assigned
				' before a new record is saved.
				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "ID"
				colvarId.DataType = DbType.String
				colvarId.MaxLength = 50
				colvarId.AutoIncrement = False
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				Dim colvarFicheiroX As New TableSchema.TableColumn(schema)
				colvarFicheiroX.ColumnName = "Ficheiro"
				colvarFicheiroX.DataType = DbType.Binary
				colvarFicheiroX.MaxLength = 0
				colvarFicheiroX.AutoIncrement = False
				colvarFicheiroX.IsNullable = True
				colvarFicheiroX.IsPrimaryKey = False
				colvarFicheiroX.IsForeignKey = False
				colvarFicheiroX.IsReadOnly = False
				schema.Columns.Add(colvarFicheiroX)

				' Legenda allows 400 characters and Nome 200. These are the only string lengths in
				' this table that differ from each other.
				Dim colvarLegenda As New TableSchema.TableColumn(schema)
				colvarLegenda.ColumnName = "Legenda"
				colvarLegenda.DataType = DbType.String
				colvarLegenda.MaxLength = 400
				colvarLegenda.AutoIncrement = False
				colvarLegenda.IsNullable = True
				colvarLegenda.IsPrimaryKey = False
				colvarLegenda.IsForeignKey = False
				colvarLegenda.IsReadOnly = False
				schema.Columns.Add(colvarLegenda)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 200
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' Stored in BaseSchema and registered with the "SubSonicProviderImagens" provider
				' as "Ficheiros".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("Ficheiros", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Id")> _
		Public Property Id() As String
			Get
				Return GetColumnValue(Of String)(Columns.Id)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		''' <summary>
		''' FicheiroX reads and writes the column named "Ficheiro", through Columns.FicheiroX.
		''' XmlSerializer writes this Byte() as base64 in the FicheiroX attribute.
		''' </summary>
		<XmlAttribute("FicheiroX")> _
		Public Property FicheiroX() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.FicheiroX)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.FicheiroX, value)
			End Set
		End Property

		<XmlAttribute("Legenda")> _
		Public Property Legenda() As String
			Get
				Return GetColumnValue(Of String)(Columns.Legenda)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Legenda, value)
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1 is the "Ficheiro" binary column, matching the second Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property FicheiroXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property LegendaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names for value access. Note that FicheiroX maps to "Ficheiro", and Id maps to
		''' the upper-case "ID".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic needs at least one instance member in a structure, so this field is
			''' present even though every name is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Id As String = "ID"
			Public Shared FicheiroX As String = "Ficheiro"
			Public Shared Legenda As String = "Legenda"
			Public Shared Nome As String = "Nome"
		End Structure
#End Region
	End Class
End Namespace
