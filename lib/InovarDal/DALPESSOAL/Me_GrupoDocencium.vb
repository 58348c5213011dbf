Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_GrupoDocencia table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_GrupoDocencium
		Inherits ActiveRecord(Of Me_GrupoDocencium)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New-row constructor. The schema has to exist before SetDefaults and MarkNew, and the new
		''' flag makes a save insert the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This is the only constructor without InitSetDefaults. True applies defaults through
		''' ForceDefaults, while False applies none.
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
		''' Loads the row whose PK_GrupoDocencium equals keyID. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column. Names should come from the Columns structure, for example
		''' Columns.CodGrup, because the database spellings differ from some property names.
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
		''' Builds the table definition on first use. This is why CreateQuery and the column
		''' accessors do not need an instance.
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
			' The table is built and registered only once per type. Later calls reuse BaseSchema.
			If Not IsSchemaInitialized Then
				' The table name "ME_GrupoDocencia" differs from the class and key spelling
				' "Docencium". Table-level lookups use this name, and the key column uses
				' "PK_GrupoDocencium".
				Dim schema As New TableSchema.Table("ME_GrupoDocencia", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarCodGrup As New TableSchema.TableColumn(schema)
				colvarCodGrup.ColumnName = "CodGrup"
				colvarCodGrup.DataType = DbType.String
				colvarCodGrup.MaxLength = 0
				colvarCodGrup.AutoIncrement = False
				colvarCodGrup.IsNullable = True
				colvarCodGrup.IsPrimaryKey = False
				colvarCodGrup.IsForeignKey = False
				colvarCodGrup.IsReadOnly = False
				schema.Columns.Add(colvarCodGrup)

				' GrupoDocencia is a nullable integer. Its property therefore reads a Nullable(Of
				' Integer) and maps null to 0.
				Dim colvarGrupoDocencia As New TableSchema.TableColumn(schema)
				colvarGrupoDocencia.ColumnName = "GrupoDocencia"
				colvarGrupoDocencia.DataType = DbType.Int32
				colvarGrupoDocencia.MaxLength = 0
				colvarGrupoDocencia.AutoIncrement = False
				colvarGrupoDocencia.IsNullable = True
				colvarGrupoDocencia.IsPrimaryKey = False
				colvarGrupoDocencia.IsForeignKey = False
				colvarGrupoDocencia.IsReadOnly = False
				schema.Columns.Add(colvarGrupoDocencia)

				Dim colvarPk_GrupoDocencium As New TableSchema.TableColumn(schema)
				colvarPk_GrupoDocencium.ColumnName = "PK_GrupoDocencium"
				colvarPk_GrupoDocencium.DataType = DbType.Int32
				colvarPk_GrupoDocencium.MaxLength = 0
				colvarPk_GrupoDocencium.AutoIncrement = True
				colvarPk_GrupoDocencium.IsNullable = False
				colvarPk_GrupoDocencium.IsPrimaryKey = True
				colvarPk_GrupoDocencium.IsForeignKey = False
				colvarPk_GrupoDocencium.IsReadOnly = False
				schema.Columns.Add(colvarPk_GrupoDocencium)

				' BaseSchema and the provider registration refer to the same schema object under
				' "ME_GrupoDocencia".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ME_GrupoDocencia", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("CodGrup")> _
		Public Property CodGrup() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodGrup)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodGrup, value)
			End Set
		End Property

		<XmlAttribute("GrupoDocencia")> _
		Public Property GrupoDocencia() As Integer
			Get
				' A null column yields 0, which is indistinguishable from a stored 0 through this
				' property. GrupoDocenciaHasValue tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoDocencia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.GrupoDocencia, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML output. It only reports on and adjusts the null
		''' state of GrupoDocencia.
		''' </summary>
		<XmlIgnore()> _
		Public Property GrupoDocenciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoDocencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the column to Nothing no matter what it holds. True sets 0 only when
				' the column is null. For example, a stored 3 stays 3 after setting True, while a
				' null becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoDocencia)
				If Not value Then
					SetColumnValue(Columns.GrupoDocencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GrupoDocencia, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_GrupoDocencium")> _
		Public Property Pk_GrupoDocencium() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GrupoDocencium)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GrupoDocencium, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is CodGrup because that column is added first in GetTableSchema. All three
		''' accessors follow the add order, so reordering the adds changes their results.
		''' </summary>
		Public Shared ReadOnly Property CodGrupColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoDocenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_GrupoDocenciumColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the database column names used by the accessors. The field x satisfies the
		''' rule that a Visual Basic structure must have an instance member besides its shared
		''' fields.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared CodGrup As String = "CodGrup"
			Public Shared GrupoDocencia As String = "GrupoDocencia"
			Public Shared Pk_GrupoDocencium As String = "PK_GrupoDocencium"
		End Structure
#End Region
	End Class
End Namespace
