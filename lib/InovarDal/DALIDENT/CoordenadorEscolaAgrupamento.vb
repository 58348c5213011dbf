Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_CoordenadorEscolaAgrupamento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CoordenadorEscolaAgrupamento
		Inherits ActiveRecord(Of CoordenadorEscolaAgrupamento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record that is not yet stored. The schema must exist before SetDefaults reads
		''' it, and MarkNew makes Save insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing True applies defaults through ForceDefaults. Passing False leaves every column
		''' unset, because SetDefaults is skipped too.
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
		''' Fetches the row with this primary key. Without MarkNew, a later Save updates that row
		''' instead of adding one.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by a column named as in Columns, for example
		''' LoadByParam(Columns.Pk_CoordenadorEscolaAgrupamento, 5).
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema is in place before any column value is
		''' read or set.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared entry to the table definition. It builds the definition when BaseSchema is still
		''' Nothing, so static callers need no instance.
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
			' Guarded so the definition is created once and not rebuilt on each new instance.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_CoordenadorEscolaAgrupamento", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_CoordenadorEscolaAgrupamento As New TableSchema.TableColumn(schema)
				colvarPk_CoordenadorEscolaAgrupamento.ColumnName = "PK_CoordenadorEscolaAgrupamento"
				colvarPk_CoordenadorEscolaAgrupamento.DataType = DbType.Int32
				colvarPk_CoordenadorEscolaAgrupamento.MaxLength = 0
				' The database generates this key on insert.
				colvarPk_CoordenadorEscolaAgrupamento.AutoIncrement = True
				colvarPk_CoordenadorEscolaAgrupamento.IsNullable = False
				colvarPk_CoordenadorEscolaAgrupamento.IsPrimaryKey = True
				colvarPk_CoordenadorEscolaAgrupamento.IsForeignKey = False
				colvarPk_CoordenadorEscolaAgrupamento.IsReadOnly = False
				schema.Columns.Add(colvarPk_CoordenadorEscolaAgrupamento)

				BaseSchema = schema
				' Adding the schema to the provider under the table name lets provider-level code
				' resolve D_CoordenadorEscolaAgrupamento to this definition.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_CoordenadorEscolaAgrupamento", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CoordenadorEscolaAgrupamento")> _
		Public Property Pk_CoordenadorEscolaAgrupamento() As Integer
			Get
				' Reads through the name in Columns, which has to match the ColumnName
				' "PK_CoordenadorEscolaAgrupamento" given to the schema.
				Return GetColumnValue(Of Integer)(Columns.Pk_CoordenadorEscolaAgrupamento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CoordenadorEscolaAgrupamento, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CoordenadorEscolaAgrupamentoColumn() As TableSchema.TableColumn
			Get
				' Position 0 holds the key because GetTableSchema adds it first.
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This instance field exists only because a VB structure must have one. The shared
			''' field below is the name callers use.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CoordenadorEscolaAgrupamento As String = "PK_CoordenadorEscolaAgrupamento"
		End Structure
#End Region
	End Class
End Namespace
