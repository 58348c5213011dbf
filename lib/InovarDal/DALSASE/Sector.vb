Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_Sector table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Sector
		Inherits ActiveRecord(Of Sector)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps rows of the E_Sector table, in schema dbo on the SubSonicProviderSase provider,
		''' onto a SubSonic ActiveRecord. The record has an auto-increment integer key and five
		''' nullable string columns. Every constructor calls SetSQLProps first, which builds and
		''' registers the schema only once per type, before defaults are applied and the record is
		''' either marked new or loaded. The string properties read and write through the Columns
		''' name constants and return Nothing for database null, so no HasValue companions are
		''' needed. The typed column accessors index the schema in the order GetTableSchema adds the
		''' columns.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			' Flags the instance as new, so a save inserts a row.
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are set, because SetDefaults is skipped.
		''' When it is True, ForceDefaults is used instead.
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
		''' Loads an existing sector by primary key. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by a column match. columnName should be one of the Columns constants.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, so the schema exists before any defaults or loading
		''' touch the columns.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily triggers the schema build, so static use such as CreateQuery works without an
		''' instance.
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
			' This check keeps the table from being built and registered more than once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("E_Sector", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order that the typed accessors depend on: key 0,
				' AbreviaturaSector 1, DescricaoSector 2, GrupoSector 3, SubSector 4 and
				' TipoSector 5.
				Dim colvarPk_Sector As New TableSchema.TableColumn(schema)
				colvarPk_Sector.ColumnName = "PK_Sector"
				colvarPk_Sector.DataType = DbType.Int32
				colvarPk_Sector.MaxLength = 0
				colvarPk_Sector.AutoIncrement = True
				colvarPk_Sector.IsNullable = False
				colvarPk_Sector.IsPrimaryKey = True
				colvarPk_Sector.IsForeignKey = False
				colvarPk_Sector.IsReadOnly = False
				schema.Columns.Add(colvarPk_Sector)

				Dim colvarAbreviaturaSector As New TableSchema.TableColumn(schema)
				colvarAbreviaturaSector.ColumnName = "AbreviaturaSector"
				colvarAbreviaturaSector.DataType = DbType.String
				colvarAbreviaturaSector.MaxLength = 0
				colvarAbreviaturaSector.AutoIncrement = False
				colvarAbreviaturaSector.IsNullable = True
				colvarAbreviaturaSector.IsPrimaryKey = False
				colvarAbreviaturaSector.IsForeignKey = False
				colvarAbreviaturaSector.IsReadOnly = False
				schema.Columns.Add(colvarAbreviaturaSector)

				Dim colvarDescricaoSector As New TableSchema.TableColumn(schema)
				colvarDescricaoSector.ColumnName = "DescricaoSector"
				colvarDescricaoSector.DataType = DbType.String
				colvarDescricaoSector.MaxLength = 0
				colvarDescricaoSector.AutoIncrement = False
				colvarDescricaoSector.IsNullable = True
				colvarDescricaoSector.IsPrimaryKey = False
				colvarDescricaoSector.IsForeignKey = False
				colvarDescricaoSector.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSector)

				Dim colvarGrupoSector As New TableSchema.TableColumn(schema)
				colvarGrupoSector.ColumnName = "GrupoSector"
				colvarGrupoSector.DataType = DbType.String
				colvarGrupoSector.MaxLength = 0
				colvarGrupoSector.AutoIncrement = False
				colvarGrupoSector.IsNullable = True
				colvarGrupoSector.IsPrimaryKey = False
				colvarGrupoSector.IsForeignKey = False
				colvarGrupoSector.IsReadOnly = False
				schema.Columns.Add(colvarGrupoSector)

				Dim colvarSubSector As New TableSchema.TableColumn(schema)
				colvarSubSector.ColumnName = "SubSector"
				colvarSubSector.DataType = DbType.String
				colvarSubSector.MaxLength = 0
				colvarSubSector.AutoIncrement = False
				colvarSubSector.IsNullable = True
				colvarSubSector.IsPrimaryKey = False
				colvarSubSector.IsForeignKey = False
				colvarSubSector.IsReadOnly = False
				schema.Columns.Add(colvarSubSector)

				Dim colvarTipoSector As New TableSchema.TableColumn(schema)
				colvarTipoSector.ColumnName = "TipoSector"
				colvarTipoSector.DataType = DbType.String
				colvarTipoSector.MaxLength = 0
				colvarTipoSector.AutoIncrement = False
				colvarTipoSector.IsNullable = True
				colvarTipoSector.IsPrimaryKey = False
				colvarTipoSector.IsForeignKey = False
				colvarTipoSector.IsReadOnly = False
				schema.Columns.Add(colvarTipoSector)

				' Stores the schema for the type and registers it with the provider under
				' E_Sector.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("E_Sector", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over E_Sector, built from the lazily created schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Sector")> _
		Public Property Pk_Sector() As Integer
			Get
				' Read as a plain Integer, because the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Sector)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Sector, value)
			End Set
		End Property

		<XmlAttribute("AbreviaturaSector")> _
		Public Property AbreviaturaSector() As String
			Get
				' Returned as stored, so a database null becomes Nothing, not an empty string. The
				' same holds for the other string properties.
				Return GetColumnValue(Of String)(Columns.AbreviaturaSector)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AbreviaturaSector, value)
			End Set
		End Property

		<XmlAttribute("DescricaoSector")> _
		Public Property DescricaoSector() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSector)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSector, value)
			End Set
		End Property

		<XmlAttribute("GrupoSector")> _
		Public Property GrupoSector() As String
			Get
				Return GetColumnValue(Of String)(Columns.GrupoSector)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.GrupoSector, value)
			End Set
		End Property

		<XmlAttribute("SubSector")> _
		Public Property SubSector() As String
			Get
				Return GetColumnValue(Of String)(Columns.SubSector)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SubSector, value)
			End Set
		End Property

		<XmlAttribute("TipoSector")> _
		Public Property TipoSector() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoSector)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoSector, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Selected by index 0, matching the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AbreviaturaSectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoSectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SubSectorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TipoSectorColumn() As TableSchema.TableColumn
			Get
				' Index 5 is the last column added, so it depends on the count and order of the
				' earlier Add calls.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name strings that the properties use as keys. They must equal the database names,
		''' for example PK_Sector, even though the property is spelled Pk_Sector.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Sector As String = "PK_Sector"
			Public Shared AbreviaturaSector As String = "AbreviaturaSector"
			Public Shared DescricaoSector As String = "DescricaoSector"
			Public Shared GrupoSector As String = "GrupoSector"
			Public Shared SubSector As String = "SubSector"
			Public Shared TipoSector As String = "TipoSector"
		End Structure
#End Region
	End Class
End Namespace
