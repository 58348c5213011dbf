Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoAssiduidadeCEFECT table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoAssiduidadeCEFECT
		Inherits ActiveRecord(Of MatriculaAlunoAssiduidadeCEFECT)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Like the parameterless constructor, but defaults come from ForceDefaults only when
		''' useDatabaseDefaults is True; with False no defaults are applied at all, so nullable
		''' columns start out null.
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
		''' Loads an existing row by primary key; the schema must be set up first because LoadByKey
		''' reads the table description, and the defaults applied beforehand are then overwritten by
		''' the loaded values.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue through LoadByParam; columnName should
		''' be one of the names held in Columns, for example Columns.Horas.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through here; the actual build happens only
		''' on the first call because GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Initialises lazily, so a shared read made before any instance exists still returns a
		''' populated table description.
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
		''' Columns are added in the order PK, Data, FK, Horas, and the typed column accessors below
		''' pick columns by that position, so reordering or inserting a column here changes which
		''' column each accessor returns.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The same provider name is used again when the schema is registered below, so
				' both must name the same configured provider.
				Dim schema As New TableSchema.Table("M_MatriculaAlunoAssiduidadeCEFECT", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MatriculaAlunoAssiduidadeCEFECT As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoAssiduidadeCEFECT.ColumnName = "PK_MatriculaAlunoAssiduidadeCEFECT"
				colvarPk_MatriculaAlunoAssiduidadeCEFECT.DataType = DbType.Int32
				colvarPk_MatriculaAlunoAssiduidadeCEFECT.MaxLength = 0
				' The database assigns this key on insert, so a new record's key is only
				' meaningful after saving.
				colvarPk_MatriculaAlunoAssiduidadeCEFECT.AutoIncrement = True
				colvarPk_MatriculaAlunoAssiduidadeCEFECT.IsNullable = False
				colvarPk_MatriculaAlunoAssiduidadeCEFECT.IsPrimaryKey = True
				colvarPk_MatriculaAlunoAssiduidadeCEFECT.IsForeignKey = False
				colvarPk_MatriculaAlunoAssiduidadeCEFECT.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoAssiduidadeCEFECT)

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

				Dim colvarFk_MatriculaAlunoCEFECT As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaAlunoCEFECT.ColumnName = "FK_MatriculaAlunoCEFECT"
				colvarFk_MatriculaAlunoCEFECT.DataType = DbType.Int32
				colvarFk_MatriculaAlunoCEFECT.MaxLength = 0
				colvarFk_MatriculaAlunoCEFECT.AutoIncrement = False
				colvarFk_MatriculaAlunoCEFECT.IsNullable = True
				colvarFk_MatriculaAlunoCEFECT.IsPrimaryKey = False
				colvarFk_MatriculaAlunoCEFECT.IsForeignKey = False
				colvarFk_MatriculaAlunoCEFECT.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatriculaAlunoCEFECT)

				Dim colvarHoras As New TableSchema.TableColumn(schema)
				colvarHoras.ColumnName = "Horas"
				colvarHoras.DataType = DbType.Decimal
				colvarHoras.MaxLength = 0
				colvarHoras.AutoIncrement = False
				colvarHoras.IsNullable = True
				colvarHoras.IsPrimaryKey = False
				colvarHoras.IsForeignKey = False
				colvarHoras.IsReadOnly = False
				schema.Columns.Add(colvarHoras)

				' BaseSchema is set before registering with the provider, so the Schema property
				' and the typed accessors work as soon as this method returns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaAlunoAssiduidadeCEFECT", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a fresh Query over this table, and reading Schema builds the
		''' description first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoAssiduidadeCEFECT")> _
		Public Property Pk_MatriculaAlunoAssiduidadeCEFECT() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoAssiduidadeCEFECT)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoAssiduidadeCEFECT, value)
			End Set
		End Property

		<XmlAttribute("Data")> _
		Public Property Data() As DateTime
			Get
				' A null Data is reported as 1 January 1900 rather than Nothing; callers use
				' DataHasValue to tell a stored date from this substitute.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHasValue() As Boolean
			Get
				' True only when the stored column is not null; the substitute date returned by
				' Data does not count as a value.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data)
				' False clears the column to null; True writes 1 January 1900 only when the column
				' is null and leaves an existing date as it is.
				If Not value Then
					SetColumnValue(Columns.Data, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatriculaAlunoCEFECT")> _
		Public Property Fk_MatriculaAlunoCEFECT() As Integer
			Get
				' A null key reads as 0, so a stored 0 and a missing value look the same here;
				' Fk_MatriculaAlunoCEFECTHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoCEFECT)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaAlunoCEFECT, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaAlunoCEFECTHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoCEFECT) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoCEFECT)
				' Same pattern as DataHasValue, with 0 as the value written when switching a null
				' column to having a value.
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaAlunoCEFECT, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaAlunoCEFECT, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Horas")> _
		Public Property Horas() As Decimal
			Get
				' Null hours read as 0, so Horas returning 0 may mean either a stored zero or no
				' value; HorasHasValue distinguishes the two.
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Horas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Horas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Horas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Horas)
				' True on a null column writes 0; True on a column already holding, say, 2.5
				' leaves 2.5 unchanged.
				If Not value Then
					SetColumnValue(Columns.Horas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatriculaAlunoAssiduidadeCEFECTColumn() As TableSchema.TableColumn
			Get
				' Positional lookup: index 0 is whichever column GetTableSchema added first,
				' currently the primary key.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaAlunoCEFECTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property HorasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared strings here are the names passed to GetColumnValue and SetColumnValue, so
		''' each must match the ColumnName given in GetTableSchema exactly, including case of the PK
		''' and FK prefixes.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoAssiduidadeCEFECT As String = "PK_MatriculaAlunoAssiduidadeCEFECT"
			Public Shared Data As String = "Data"
			Public Shared Fk_MatriculaAlunoCEFECT As String = "FK_MatriculaAlunoCEFECT"
			Public Shared Horas As String = "Horas"
		End Structure
#End Region
	End Class
End Namespace
