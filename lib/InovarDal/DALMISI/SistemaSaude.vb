Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_SistemaSaude table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SistemaSaude
		Inherits ActiveRecord(Of SistemaSaude)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Order matters: schema first, then defaults, then MarkNew so the record counts as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only ForceDefaults, and only for True; SetDefaults is never called on this path.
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
		''' Loads by key without MarkNew, so the record is not flagged as new.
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

		''' <summary>
		''' Runs before every base-class call in the constructors so BaseSchema is ready.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds on first access when no constructor has run yet.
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
			' Table D_SistemaSaude is built once; the same name is repeated in AddSchema below.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_SistemaSaude", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Adds two columns, the auto-increment key at index 0 and Nome at index 1; the
				' Typed Columns properties depend on this order.
				Dim colvarPk_SistemaSaude As New TableSchema.TableColumn(schema)
				colvarPk_SistemaSaude.ColumnName = "PK_SistemaSaude"
				colvarPk_SistemaSaude.DataType = DbType.Int32
				colvarPk_SistemaSaude.MaxLength = 0
				colvarPk_SistemaSaude.AutoIncrement = True
				colvarPk_SistemaSaude.IsNullable = False
				colvarPk_SistemaSaude.IsPrimaryKey = True
				colvarPk_SistemaSaude.IsForeignKey = False
				colvarPk_SistemaSaude.IsReadOnly = False
				schema.Columns.Add(colvarPk_SistemaSaude)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("D_SistemaSaude", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read for the non-nullable key.
		''' </summary>
		<XmlAttribute("Pk_SistemaSaude")> _
		Public Property Pk_SistemaSaude() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SistemaSaude)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SistemaSaude, value)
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
		''' <summary>
		''' Relies on the key being the first column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_SistemaSaudeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The field x exists only because a structure requires an instance member; the Shared
		''' names are what GetColumnValue uses.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_SistemaSaude As String = "PK_SistemaSaude"
			Public Shared Nome As String = "Nome"
		End Structure
#End Region
	End Class
End Namespace
