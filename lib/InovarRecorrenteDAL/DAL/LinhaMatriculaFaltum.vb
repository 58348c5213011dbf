Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatriculaFalta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatriculaFaltum
		Inherits ActiveRecord(Of LinhaMatriculaFaltum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Same constructor sequence as in LinhaMatricula: schema first, then defaults, then either
		''' MarkNew for a new record or a load for an existing one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no default method runs at all; with True, ForceDefaults
		''' takes the place of SetDefaults.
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
		''' Loads the M_LinhaMatriculaFalta row whose PK_LinhaMatriculaFalta equals keyID, after the
		''' schema and defaults are set.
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
		''' <summary>
		''' Lazy entry point for shared callers. This BaseSchema is separate from the one in
		''' LinhaMatricula because the two classes close ActiveRecord over different types.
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
		''' Adds three columns once, in the order PK_LinhaMatriculaFalta 0, DataFalta 1 and
		''' FK_LinhaMatricula 2. The typed column accessors below read them back by those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider sees this table-name string, not the class name. The same string
				' appears again in AddSchema, and the two must agree so that queries and the
				' registration refer to the same table.
				Dim schema As New TableSchema.Table("M_LinhaMatriculaFalta", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LinhaMatriculaFalta As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatriculaFalta.ColumnName = "PK_LinhaMatriculaFalta"
				colvarPk_LinhaMatriculaFalta.DataType = DbType.Int32
				colvarPk_LinhaMatriculaFalta.MaxLength = 0
				colvarPk_LinhaMatriculaFalta.AutoIncrement = True
				colvarPk_LinhaMatriculaFalta.IsNullable = False
				colvarPk_LinhaMatriculaFalta.IsPrimaryKey = True
				colvarPk_LinhaMatriculaFalta.IsForeignKey = False
				colvarPk_LinhaMatriculaFalta.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatriculaFalta)

				Dim colvarDataFalta As New TableSchema.TableColumn(schema)
				colvarDataFalta.ColumnName = "DataFalta"
				colvarDataFalta.DataType = DbType.DateTime
				colvarDataFalta.MaxLength = 0
				colvarDataFalta.AutoIncrement = False
				colvarDataFalta.IsNullable = True
				colvarDataFalta.IsPrimaryKey = False
				colvarDataFalta.IsForeignKey = False
				colvarDataFalta.IsReadOnly = False
				schema.Columns.Add(colvarDataFalta)

				' Nullable reference to M_LinhaMatricula, the table of the LinhaMatricula class,
				' whose key PK_LinhaMatricula is an auto-increment Int32.
				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = True
				colvarFk_LinhaMatricula.IsReadOnly = False
				colvarFk_LinhaMatricula.ForeignKeyTableName = "M_LinhaMatricula"
				schema.Columns.Add(colvarFk_LinhaMatricula)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_LinhaMatriculaFalta", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_LinhaMatriculaFalta")> _
		Public Property Pk_LinhaMatriculaFalta() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaFalta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatriculaFalta, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 1900-01-01. For example, a row with no DataFalta reports 1900-01-01 here
		''' and False from DataFaltaHasValue.
		''' </summary>
		<XmlAttribute("DataFalta")> _
		Public Property DataFalta() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataFalta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores NULL. Setting True on a NULL column stores 1900-01-01; on a
				' column that already holds a date, no branch runs and the date stays.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFalta)
				If Not value Then
					SetColumnValue(Columns.DataFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFalta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, which cannot be told from a stored 0 without Fk_LinhaMatriculaHasValue.
		''' The setter passes a plain Integer, so it cannot clear the key.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 here, and 1 and 2 below, must stay in step with the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaMatriculaFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Keys for GetColumnValue and SetColumnValue. "PK_LinhaMatriculaFalta" and
		''' "FK_LinhaMatricula" use upper-case prefixes that differ from the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Needed because a structure must declare an instance member; the Shared strings do
			''' not qualify.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_LinhaMatriculaFalta As String = "PK_LinhaMatriculaFalta"
			Public Shared DataFalta As String = "DataFalta"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
		End Structure
#End Region
	End Class
End Namespace
