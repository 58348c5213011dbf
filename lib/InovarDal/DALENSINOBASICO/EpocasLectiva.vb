Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_EpocasLectivas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EpocasLectiva
		Inherits ActiveRecord(Of EpocasLectiva)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless construction builds or reuses the shared table schema first, then applies
		''' the defaults and marks the instance as new, so an unsaved record starts from those
		''' defaults rather than from a database row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False neither SetDefaults nor ForceDefaults runs, so the
		''' instance starts with no defaults at all; with True only ForceDefaults runs, never
		''' SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The parameterless, key and column/value constructors all go through this wrapper, so a
		''' change here changes their defaults; the Boolean overload bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Schema setup has to come first because loading needs the table definition; defaults are
		''' set before the row matching keyID is loaded.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; pass a name from the Columns structure, such as
		''' Columns.AnoLetivo, so it names a column registered in GetTableSchema.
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
		''' Builds the schema lazily when BaseSchema is still Nothing, so the typed column accessors
		''' and CreateQuery work even before any instance has been constructed.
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
			' The IsSchemaInitialized guard makes the build run once; later calls reuse the schema
			' already stored in BaseSchema and registered with the provider.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_EpocasLectivas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are appended in this order, and the typed column accessors read them by
				' position, PK_EpocaLectiva at 0 through ModifiedBy at 5, so inserting or
				' reordering a column here shifts every one of those indexes.
				Dim colvarPk_EpocaLectiva As New TableSchema.TableColumn(schema)
				colvarPk_EpocaLectiva.ColumnName = "PK_EpocaLectiva"
				colvarPk_EpocaLectiva.DataType = DbType.Int32
				colvarPk_EpocaLectiva.MaxLength = 0
				' The key is auto-increment and not nullable, so its value is produced by the
				' database rather than supplied by the caller.
				colvarPk_EpocaLectiva.AutoIncrement = True
				colvarPk_EpocaLectiva.IsNullable = False
				colvarPk_EpocaLectiva.IsPrimaryKey = True
				colvarPk_EpocaLectiva.IsForeignKey = False
				colvarPk_EpocaLectiva.IsReadOnly = False
				schema.Columns.Add(colvarPk_EpocaLectiva)

				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarDataEpoca As New TableSchema.TableColumn(schema)
				colvarDataEpoca.ColumnName = "DataEpoca"
				colvarDataEpoca.DataType = DbType.DateTime
				colvarDataEpoca.MaxLength = 0
				colvarDataEpoca.AutoIncrement = False
				colvarDataEpoca.IsNullable = True
				colvarDataEpoca.IsPrimaryKey = False
				colvarDataEpoca.IsForeignKey = False
				colvarDataEpoca.IsReadOnly = False
				schema.Columns.Add(colvarDataEpoca)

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

				Dim colvarEditavel As New TableSchema.TableColumn(schema)
				colvarEditavel.ColumnName = "Editavel"
				colvarEditavel.DataType = DbType.Boolean
				colvarEditavel.MaxLength = 0
				colvarEditavel.AutoIncrement = False
				colvarEditavel.IsNullable = True
				colvarEditavel.IsPrimaryKey = False
				colvarEditavel.IsForeignKey = False
				colvarEditavel.IsReadOnly = False
				schema.Columns.Add(colvarEditavel)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' The finished table is stored on the class and also registered with the provider
				' under the table name; both use the same provider name, so the class and the
				' provider share one definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_EpocasLectivas", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property rather than BaseSchema, so the schema is built first if
		''' nothing has built it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EpocaLectiva")> _
		Public Property Pk_EpocaLectiva() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EpocaLectiva)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EpocaLectiva, value)
			End Set
		End Property

		''' <summary>
		''' The column is nullable but this property is a plain Integer: a NULL reads as 0, so a
		''' missing year and a stored 0 look the same here and only AnoLetivoHasValue separates
		''' them.
		''' </summary>
		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing to the column; setting True fills in 0 only when the column
		''' is currently null, so an existing year such as 2012 is left unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL date reads as 1 January 1900, which is indistinguishable from a stored date of
		''' that day; DataEpocaHasValue is the only way to tell them apart.
		''' </summary>
		<XmlAttribute("DataEpoca")> _
		Public Property DataEpoca() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEpoca)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataEpoca, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null date stores 1 January 1900, the same value the getter already
		''' substitutes, so DataEpoca reads the same afterwards but the column is no longer null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataEpocaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEpoca) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataEpoca)
				If Not value Then
					SetColumnValue(Columns.DataEpoca, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataEpoca, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' No substitution here, unlike the value-type properties: whatever GetColumnValue returns
		''' for a NULL string is passed straight to the caller.
		''' </summary>
		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, exactly like a stored False; EditavelHasValue separates the two
		''' cases.
		''' </summary>
		<XmlAttribute("Editavel")> _
		Public Property Editavel() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Editavel)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Editavel, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, so Editavel still reads False but the column
		''' now holds a value.
		''' </summary>
		<XmlIgnore()> _
		Public Property EditavelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Editavel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Editavel)
				If Not value Then
					SetColumnValue(Columns.Editavel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Editavel, False)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 only matches PK_EpocaLectiva because of the add order in GetTableSchema;
		''' going through Schema also triggers the lazy build.
		''' </summary>
		Public Shared ReadOnly Property Pk_EpocaLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataEpocaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EditavelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				' ModifiedBy is the last column added, hence index 5.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column names every property passes to GetColumnValue and SetColumnValue; the
		''' string, not the member name, is what is looked up, so member Pk_EpocaLectiva carries
		''' "PK_EpocaLectiva" to match the schema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EpocaLectiva As String = "PK_EpocaLectiva"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared DataEpoca As String = "DataEpoca"
			Public Shared Designacao As String = "Designacao"
			Public Shared Editavel As String = "Editavel"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
