Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_CodigosEstadoMatriculas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CodigosEstadoMatriculas
		Inherits ActiveRecord(Of CodigosEstadoMatriculas)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an empty record. SetSQLProps runs first because SetDefaults reads the column
		''' definitions from the schema. MarkNew makes a later Save insert a row instead of updating
		''' one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is false, no defaults are applied at all. When it is true,
		''' ForceDefaults takes the defaults from the column definitions in place of SetDefaults.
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
		''' Loads the row whose primary key equals keyID. The record is not marked new, so Save on
		''' it writes an update.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column. columnName should be one of the names in Columns, for example
		''' Columns.Pk_CodigosEstadoMatriculas.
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
		''' Builds the schema on first use, so CreateQuery and the typed column property work before
		''' any instance exists.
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
			' The table definition is built only once for the class; every later constructor
			' reuses the stored BaseSchema.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_CodigosEstadoMatriculas", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_CodigosEstadoMatriculas As New TableSchema.TableColumn(schema)
				colvarPk_CodigosEstadoMatriculas.ColumnName = "PK_CodigosEstadoMatriculas"
				colvarPk_CodigosEstadoMatriculas.DataType = DbType.Int32
				colvarPk_CodigosEstadoMatriculas.MaxLength = 0
				' The key is marked auto-increment, so the database assigns it when a new record
				' is inserted.
				colvarPk_CodigosEstadoMatriculas.AutoIncrement = True
				colvarPk_CodigosEstadoMatriculas.IsNullable = False
				colvarPk_CodigosEstadoMatriculas.IsPrimaryKey = True
				colvarPk_CodigosEstadoMatriculas.IsForeignKey = False
				colvarPk_CodigosEstadoMatriculas.IsReadOnly = False
				schema.Columns.Add(colvarPk_CodigosEstadoMatriculas)

				BaseSchema = schema
				' Registers the table under its name with the SubSonicProviderIdentificacao
				' provider, so provider lookups by D_CodigosEstadoMatriculas find this definition.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_CodigosEstadoMatriculas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CodigosEstadoMatriculas")> _
		Public Property Pk_CodigosEstadoMatriculas() As Integer
			Get
				' The key in Columns must equal the ColumnName set in GetTableSchema ("PK_…" in
				' upper case), or the value lookup misses.
				Return GetColumnValue(Of Integer)(Columns.Pk_CodigosEstadoMatriculas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CodigosEstadoMatriculas, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CodigosEstadoMatriculasColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the key because it is the first, and only, column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A VB structure needs at least one instance member to compile. Callers use only the
			''' shared names below.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_CodigosEstadoMatriculas As String = "PK_CodigosEstadoMatriculas"
		End Structure
#End Region
	End Class
End Namespace
