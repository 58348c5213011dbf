Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquipaPedagogicaActasOrdemTrabalhos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagogicaActasOrdemTrabalho
		Inherits ActiveRecord(Of EquipaPedagogicaActasOrdemTrabalho)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table schema first, then applies the base class defaults,
		''' then flags the record as new so that a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs, so the
		''' columns start without defaults; in both cases the record is marked new.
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
		''' Unlike the parameterless constructor, this one does not call MarkNew, because the row is
		''' filled from the database by its primary key value.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record whose column named columnName equals columnValue; pass a name from the
		''' Columns structure so that it matches the schema.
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
		''' Builds the schema on first access, so shared helpers such as CreateQuery and the typed
		''' column properties work before any instance exists.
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
		''' The body runs only while IsSchemaInitialized is False; it defines the table and
		''' registers it with the SubSonicProvider data provider under the table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EquipaPedagogicaActasOrdemTrabalhos", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties below read
				' them by position, so adding or reordering columns here must be matched there;
				' AutoIncrement means the database assigns the key on insert.
				Dim colvarPk_EquipaPedagogicaActasOrdemTrabalhos As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagogicaActasOrdemTrabalhos.ColumnName = "PK_EquipaPedagogicaActasOrdemTrabalhos"
				colvarPk_EquipaPedagogicaActasOrdemTrabalhos.DataType = DbType.Int32
				colvarPk_EquipaPedagogicaActasOrdemTrabalhos.MaxLength = 0
				colvarPk_EquipaPedagogicaActasOrdemTrabalhos.AutoIncrement = True
				colvarPk_EquipaPedagogicaActasOrdemTrabalhos.IsNullable = False
				colvarPk_EquipaPedagogicaActasOrdemTrabalhos.IsPrimaryKey = True
				colvarPk_EquipaPedagogicaActasOrdemTrabalhos.IsForeignKey = False
				colvarPk_EquipaPedagogicaActasOrdemTrabalhos.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagogicaActasOrdemTrabalhos)

				Dim colvarFk_EquipaPedagogicaActas As New TableSchema.TableColumn(schema)
				colvarFk_EquipaPedagogicaActas.ColumnName = "FK_EquipaPedagogicaActas"
				colvarFk_EquipaPedagogicaActas.DataType = DbType.Int32
				colvarFk_EquipaPedagogicaActas.MaxLength = 0
				colvarFk_EquipaPedagogicaActas.AutoIncrement = False
				colvarFk_EquipaPedagogicaActas.IsNullable = True
				colvarFk_EquipaPedagogicaActas.IsPrimaryKey = False
				colvarFk_EquipaPedagogicaActas.IsForeignKey = False
				colvarFk_EquipaPedagogicaActas.IsReadOnly = False
				schema.Columns.Add(colvarFk_EquipaPedagogicaActas)

				Dim colvarOrdemTrabalhos As New TableSchema.TableColumn(schema)
				colvarOrdemTrabalhos.ColumnName = "OrdemTrabalhos"
				colvarOrdemTrabalhos.DataType = DbType.String
				colvarOrdemTrabalhos.MaxLength = 255
				colvarOrdemTrabalhos.AutoIncrement = False
				colvarOrdemTrabalhos.IsNullable = True
				colvarOrdemTrabalhos.IsPrimaryKey = False
				colvarOrdemTrabalhos.IsForeignKey = False
				colvarOrdemTrabalhos.IsReadOnly = False
				schema.Columns.Add(colvarOrdemTrabalhos)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_EquipaPedagogicaActasOrdemTrabalhos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquipaPedagogicaActasOrdemTrabalhos")> _
		Public Property Pk_EquipaPedagogicaActasOrdemTrabalhos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaActasOrdemTrabalhos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagogicaActasOrdemTrabalhos, value)
			End Set
		End Property

		<XmlAttribute("Fk_EquipaPedagogicaActas")> _
		Public Property Fk_EquipaPedagogicaActas() As Integer
			Get
				' A database null is reported as 0, so the value 0 cannot tell a missing acta link
				' from a stored 0; use Fk_EquipaPedagogicaActasHasValue for that.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any integer, 0 included, makes the column non-null, so HasValue reads
				' True afterwards.
				SetColumnValue(Columns.Fk_EquipaPedagogicaActas, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML because it only mirrors whether the nullable column holds a value;
		''' setting False stores null, setting True on a null column stores 0, and setting True when
		''' a value such as 7 is present leaves 7 unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EquipaPedagogicaActasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EquipaPedagogicaActas)
				If Not value Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EquipaPedagogicaActas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("OrdemTrabalhos")> _
		Public Property OrdemTrabalhos() As String
			Get
				Return GetColumnValue(Of String)(Columns.OrdemTrabalhos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.OrdemTrabalhos, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EquipaPedagogicaActasOrdemTrabalhosColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the first column added in GetTableSchema, and indexes 1 and 2 below
				' follow the same Add order.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EquipaPedagogicaActasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemTrabalhosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used as keys by GetColumnValue and SetColumnValue; each
		''' must equal a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and the shared
			''' name fields do not count, so this field provides it.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EquipaPedagogicaActasOrdemTrabalhos As String = "PK_EquipaPedagogicaActasOrdemTrabalhos"
			Public Shared Fk_EquipaPedagogicaActas As String = "FK_EquipaPedagogicaActas"
			Public Shared OrdemTrabalhos As String = "OrdemTrabalhos"
		End Structure
#End Region
	End Class
End Namespace
