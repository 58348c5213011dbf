Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoAssiduidadeFCT table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoAssiduidadeFCT
		Inherits ActiveRecord(Of MatriculaAlunoAssiduidadeFCT)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a new, unsaved row. The schema step comes first so the column list from
		''' GetTableSchema exists before SetDefaults runs. MarkNew is called last, after the
		''' defaults are in place.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls InitSetDefaults. Passing False leaves the row with no
		''' defaults applied. Passing True uses ForceDefaults instead. In both cases the row is
		''' still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The loading constructors apply defaults through this method before LoadByKey or
		''' LoadByParam runs.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its key. MarkNew is not called here, unlike in the two
		''' constructors that create rows.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column. Pass a name from Columns, e.g. Columns.Faltou, which
		''' is the database name "Faltou".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter go through here. GetTableSchema only builds
		''' while IsSchemaInitialized is false, so repeated calls cost no more than a flag check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor. If BaseSchema is still Nothing, the schema is built on the spot. This
		''' lets shared callers such as CreateQuery and the typed column properties work before any
		''' instance exists.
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
		''' Describes the table once for this type. The result goes into BaseSchema and into the
		''' provider under the same table name. The order of the Columns.Add calls fixes the indexes
		''' 0 to 4 used by the typed column properties, so inserting or moving a column shifts them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaAlunoAssiduidadeFCT", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: auto-incremented and not nullable.
				Dim colvarPk_MatriculaAlunoAssiduidadeFCT As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoAssiduidadeFCT.ColumnName = "PK_MatriculaAlunoAssiduidadeFCT"
				colvarPk_MatriculaAlunoAssiduidadeFCT.DataType = DbType.Int32
				colvarPk_MatriculaAlunoAssiduidadeFCT.MaxLength = 0
				colvarPk_MatriculaAlunoAssiduidadeFCT.AutoIncrement = True
				colvarPk_MatriculaAlunoAssiduidadeFCT.IsNullable = False
				colvarPk_MatriculaAlunoAssiduidadeFCT.IsPrimaryKey = True
				colvarPk_MatriculaAlunoAssiduidadeFCT.IsForeignKey = False
				colvarPk_MatriculaAlunoAssiduidadeFCT.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoAssiduidadeFCT)

				Dim colvarData As New TableSchema.TableColumn(schema)
				colvarData.ColumnName = "Data"
				colvarData.DataType = DbType.DateTime
				colvarData.MaxLength = 0
				colvarData.AutoIncrement = False
				colvarData.IsNullable = True
				colvarData.IsPrimaryKey = False
				colvarData.IsForeignKey = False
				colvarData.IsReadOnly = False
				schema.Columns.Add(colvarData)

				Dim colvarFaltou As New TableSchema.TableColumn(schema)
				colvarFaltou.ColumnName = "Faltou"
				colvarFaltou.DataType = DbType.Boolean
				colvarFaltou.MaxLength = 0
				colvarFaltou.AutoIncrement = False
				colvarFaltou.IsNullable = True
				colvarFaltou.IsPrimaryKey = False
				colvarFaltou.IsForeignKey = False
				colvarFaltou.IsReadOnly = False
				schema.Columns.Add(colvarFaltou)

				' The one column here that names a foreign-key table. It ties each attendance row
				' to a row of M_MatriculaAlunoFCT.
				Dim colvarFk_MatriculaAlunoFCT As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaAlunoFCT.ColumnName = "FK_MatriculaAlunoFCT"
				colvarFk_MatriculaAlunoFCT.DataType = DbType.Int32
				colvarFk_MatriculaAlunoFCT.MaxLength = 0
				colvarFk_MatriculaAlunoFCT.AutoIncrement = False
				colvarFk_MatriculaAlunoFCT.IsNullable = True
				colvarFk_MatriculaAlunoFCT.IsPrimaryKey = False
				colvarFk_MatriculaAlunoFCT.IsForeignKey = True
				colvarFk_MatriculaAlunoFCT.IsReadOnly = False
				colvarFk_MatriculaAlunoFCT.ForeignKeyTableName = "M_MatriculaAlunoFCT"
				schema.Columns.Add(colvarFk_MatriculaAlunoFCT)

				Dim colvarHoras As New TableSchema.TableColumn(schema)
				colvarHoras.ColumnName = "Horas"
				colvarHoras.DataType = DbType.Double
				colvarHoras.MaxLength = 0
				colvarHoras.AutoIncrement = False
				colvarHoras.IsNullable = True
				colvarHoras.IsPrimaryKey = False
				colvarHoras.IsForeignKey = False
				colvarHoras.IsReadOnly = False
				schema.Columns.Add(colvarHoras)

				' Once BaseSchema is set, later reads through Schema skip the build entirely.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_MatriculaAlunoAssiduidadeFCT", schema)
			End If
		End Sub

		''' <summary>
		''' Builds the query on Schema rather than BaseSchema, so the table description is created
		''' first if no instance has done it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoAssiduidadeFCT")> _
		Public Property Pk_MatriculaAlunoAssiduidadeFCT() As Integer
			Get
				' The key is read as a plain Integer with no null substitution, in line with its
				' not-nullable declaration.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoAssiduidadeFCT)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoAssiduidadeFCT, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null Data is returned as 1 January 1900. A stored 1900-01-01 looks the same,
				' so only DataHasValue tells the two apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' The setter always stores a concrete date. The only way to write null back is to
				' set DataHasValue to False.
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore leaves this flag out of XML. A null Data therefore serializes as 1900-01-01,
		''' and reading it back stores that date as a real value.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False always clears the column to null. Setting True writes 1900-01-01
				' only when the column is null, so an existing date such as 2010-03-05 is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Faltou")> _
		Public Property Faltou() As Boolean
			Get
				' Null reads as False, the same as a stored False. Use FaltouHasValue to tell them
				' apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Faltou, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FaltouHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou)
				If Not value Then
					SetColumnValue(Columns.Faltou, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Faltou, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatriculaAlunoFCT")> _
		Public Property Fk_MatriculaAlunoFCT() As Integer
			Get
				' A null link reads as 0. Check Fk_MatriculaAlunoFCTHasValue before using this as
				' a key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaAlunoFCT, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaAlunoFCTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoFCT)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaAlunoFCT, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaAlunoFCT, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Horas")> _
		Public Property Horas() As Double
			Get
				' Null reads as 0, which is indistinguishable from zero hours recorded.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as DataHasValue. False clears the column, and True writes
				' 0 only when the column is currently null.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas)
				If Not value Then
					SetColumnValue(Columns.Horas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors work by position: index 0 is the key only because it was added first in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaAlunoAssiduidadeFCTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FaltouColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaAlunoFCTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HorasColumn() As TableSchema.TableColumn
			Get
				' Index 4 is Horas, the fifth column added.
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the names every property passes to GetColumnValue and SetColumnValue. Each
		''' must equal the ColumnName set in GetTableSchema, including case, e.g.
		''' Pk_MatriculaAlunoAssiduidadeFCT holds "PK_MatriculaAlunoAssiduidadeFCT".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoAssiduidadeFCT As String = "PK_MatriculaAlunoAssiduidadeFCT"
			Public Shared Data As String = "Data"
			Public Shared Faltou As String = "Faltou"
			Public Shared Fk_MatriculaAlunoFCT As String = "FK_MatriculaAlunoFCT"
			Public Shared Horas As String = "Horas"
		End Structure
#End Region
	End Class
End Namespace
