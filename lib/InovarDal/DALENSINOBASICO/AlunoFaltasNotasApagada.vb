Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_AlunoFaltasNotasApagadas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AlunoFaltasNotasApagada
		Inherits ActiveRecord(Of AlunoFaltasNotasApagada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank row. The schema is registered first, then SetDefaults runs, then the
		''' record is marked new so that a save inserts it instead of updating.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing True makes ForceDefaults fill the defaults instead of SetDefaults. Passing False
		''' applies no defaults at all, unlike the parameterless constructor.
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
		''' SetSQLProps runs before LoadByKey so the table schema and its primary key column are
		''' registered before the row is fetched.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose named column equals columnValue. The names in the Columns structure
		''' match the database column names expected here.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Both the constructors and the Schema property go through this shared method, so they
		''' share the single initialization check in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. Later calls return the cached BaseSchema.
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
			' This guard stops the schema from being built and registered again each time an
			' instance is constructed.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_AlunoFaltasNotasApagadas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is the only auto-increment, non-nullable column, so its value
				' comes from the database on insert.
				Dim colvarPk_AlunosFaltasNotasApagadas As New TableSchema.TableColumn(schema)
				colvarPk_AlunosFaltasNotasApagadas.ColumnName = "PK_AlunosFaltasNotasApagadas"
				colvarPk_AlunosFaltasNotasApagadas.DataType = DbType.Int32
				colvarPk_AlunosFaltasNotasApagadas.MaxLength = 0
				colvarPk_AlunosFaltasNotasApagadas.AutoIncrement = True
				colvarPk_AlunosFaltasNotasApagadas.IsNullable = False
				colvarPk_AlunosFaltasNotasApagadas.IsPrimaryKey = True
				colvarPk_AlunosFaltasNotasApagadas.IsForeignKey = False
				colvarPk_AlunosFaltasNotasApagadas.IsReadOnly = False
				schema.Columns.Add(colvarPk_AlunosFaltasNotasApagadas)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				' The order of the Add calls above fixes the indexes used by the typed column
				' properties: 0 is the key, 1 is AnoLectivo and 2 is FK_Aluno. Inserting a column
				' earlier in the list would shift those indexes.
				BaseSchema = schema
				' Registers the schema with the provider under the table name, so lookups by that
				' name resolve to this definition.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_AlunoFaltasNotasApagadas", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here also triggers schema setup if nothing else has run it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_AlunosFaltasNotasApagadas")> _
		Public Property Pk_AlunosFaltasNotasApagadas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AlunosFaltasNotasApagadas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AlunosFaltasNotasApagadas, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A database null is returned as 0, so a stored 0 and a missing value look the
				' same through this property. Use AnoLectivoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True writes 0 only when the column is
				' currently null, so an existing value survives: for example, AnoLectivo = 2
				' followed by AnoLectivoHasValue = True still leaves 2.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' Uses the same null-to-0 mapping as AnoLectivo. Fk_AlunoHasValue shows whether
				' the column is actually null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rule as AnoLectivoHasValue: False clears the column to null,
				' and True sets 0 only if it is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_AlunosFaltasNotasApagadasColumn() As TableSchema.TableColumn
			Get
				' The index must stay in step with the column order in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared strings hold the database column names that the property accessors pass to
		''' GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_AlunosFaltasNotasApagadas As String = "PK_AlunosFaltasNotasApagadas"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
		End Structure
#End Region
	End Class
End Namespace
