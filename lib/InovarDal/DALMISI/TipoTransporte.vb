Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoTransporte table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoTransporte
		Inherits ActiveRecord(Of TipoTransporte)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved row. SetSQLProps runs first so that the shared schema exists before
		''' SetDefaults touches any column. MarkNew then makes a later Save insert the row instead
		''' of updating it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so the
		''' new row starts with no default values at all. When it is True, the defaults come from
		''' ForceDefaults.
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
		''' Loads the row whose PK_TipoTransporte equals keyID. Unlike the parameterless
		''' constructor, this one never calls MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column. columnName must be a database name as held in Columns, for
		''' example "Designacao", not a property name.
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
				' Builds the schema on first access, so shared members such as CreateQuery work
				' before any instance has been constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The IsSchemaInitialized guard means the table description is built and registered
			' with the provider once per type, not once per object.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoTransporte", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoTransporte As New TableSchema.TableColumn(schema)
				colvarPk_TipoTransporte.ColumnName = "PK_TipoTransporte"
				colvarPk_TipoTransporte.DataType = DbType.Int32
				colvarPk_TipoTransporte.MaxLength = 0
				' Because the column is auto-incremented, the database assigns the key on insert,
				' and Pk_TipoTransporte stays unset on a new row until it is saved.
				colvarPk_TipoTransporte.AutoIncrement = True
				colvarPk_TipoTransporte.IsNullable = False
				colvarPk_TipoTransporte.IsPrimaryKey = True
				colvarPk_TipoTransporte.IsForeignKey = False
				colvarPk_TipoTransporte.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoTransporte)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' BaseSchema is assigned here, which ends the Is Nothing check in Schema on later
				' calls.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("D_TipoTransporte", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoTransporte")> _
		Public Property Pk_TipoTransporte() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoTransporte)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoTransporte, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The index is the position at which GetTableSchema added the column. Inserting a column
		''' anywhere but the end shifts both accessors.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoTransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, which is why x
			''' is there. The shared strings are the database column names passed to GetColumnValue
			''' and SetColumnValue.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The property is spelled Pk_ but this string is PK_, and the string is what names the
			''' column in the database.
			''' </summary>
			Public Shared Pk_TipoTransporte As String = "PK_TipoTransporte"
			Public Shared Designacao As String = "Designacao"
		End Structure
#End Region
	End Class
End Namespace
