Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_CursosCEF_EFA_Profissional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_CursosCEF_Efa_Profissional
		Inherits ActiveRecord(Of Me_CursosCEF_Efa_Profissional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Loads the schema first, because defaults and column tracking need it. MarkNew then makes
		''' a later save an insert instead of an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				' ForceDefaults applies only on request. With False, the record skips SetDefaults
				' as well.
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' Loads the row with this primary key Id. The record is not flagged as new.
			LoadByKey(keyID)
		End Sub

		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			' Matches columnName against columnValue. Use a Columns string such as
			' Columns.CodCurso, so the name matches a schema column.
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Builds the three-column schema once and registers it with the provider. Every
			' constructor and Schema reach this method, and later calls skip it.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ME_CursosCEF_EFA_Profissional", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added as CodCurso at 0, Curso at 1 and Id at 2. The typed column
				' accessors return them by those indexes, so inserting a column earlier shifts
				' every later one.
				Dim colvarCodCurso As New TableSchema.TableColumn(schema)
				colvarCodCurso.ColumnName = "CodCurso"
				colvarCodCurso.DataType = DbType.Int32
				colvarCodCurso.MaxLength = 0
				colvarCodCurso.AutoIncrement = False
				' CodCurso is a nullable integer, which is why the CodCurso property below needs a
				' separate HasValue companion.
				colvarCodCurso.IsNullable = True
				colvarCodCurso.IsPrimaryKey = False
				colvarCodCurso.IsForeignKey = False
				colvarCodCurso.IsReadOnly = False
				schema.Columns.Add(colvarCodCurso)

				Dim colvarCurso As New TableSchema.TableColumn(schema)
				colvarCurso.ColumnName = "Curso"
				colvarCurso.DataType = DbType.String
				colvarCurso.MaxLength = 0
				colvarCurso.AutoIncrement = False
				colvarCurso.IsNullable = True
				colvarCurso.IsPrimaryKey = False
				colvarCurso.IsForeignKey = False
				colvarCurso.IsReadOnly = False
				schema.Columns.Add(colvarCurso)

				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("ME_CursosCEF_EFA_Profissional", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("CodCurso")> _
		Public Property CodCurso() As Integer
			Get
				' A NULL CodCurso reads as 0, so a stored 0 and a missing value look the same
				' here; CodCursoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodCurso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodCurso)
				' Setting False writes NULL. Setting True writes 0 only when the column is NULL,
				' so an existing value such as 12 stays unchanged.
				If Not value Then
					SetColumnValue(Columns.CodCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodCurso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Curso")> _
		Public Property Curso() As String
			Get
				' Curso is a nullable string and is returned as read, with no substitute for a
				' missing value.
				Return GetColumnValue(Of String)(Columns.Curso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Curso, value)
			End Set
		End Property

		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				' Index 2 is Id because it is the third column added in GetTableSchema.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This field exists because a VB structure must have at least one instance field; only
			''' the shared column names are used.
			''' </summary>
			Dim x As Integer
			Public Shared CodCurso As String = "CodCurso"
			Public Shared Curso As String = "Curso"
			Public Shared Id As String = "Id"
		End Structure
#End Region
	End Class
End Namespace
