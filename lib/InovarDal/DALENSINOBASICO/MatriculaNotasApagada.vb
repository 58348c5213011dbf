Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaNotasApagadas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaNotasApagada
		Inherits ActiveRecord(Of MatriculaNotasApagada)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaNotasApagadas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_MatriculaNotasApagadas As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaNotasApagadas.ColumnName = "PK_MatriculaNotasApagadas"
				colvarPk_MatriculaNotasApagadas.DataType = DbType.Int32
				colvarPk_MatriculaNotasApagadas.MaxLength = 0
				colvarPk_MatriculaNotasApagadas.AutoIncrement = True
				colvarPk_MatriculaNotasApagadas.IsNullable = False
				colvarPk_MatriculaNotasApagadas.IsPrimaryKey = True
				colvarPk_MatriculaNotasApagadas.IsForeignKey = False
				colvarPk_MatriculaNotasApagadas.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaNotasApagadas)

				Dim colvarFk_AlunoFaltasNotasApagadas As New TableSchema.TableColumn(schema)
				colvarFk_AlunoFaltasNotasApagadas.ColumnName = "FK_AlunoFaltasNotasApagadas"
				colvarFk_AlunoFaltasNotasApagadas.DataType = DbType.Int32
				colvarFk_AlunoFaltasNotasApagadas.MaxLength = 0
				colvarFk_AlunoFaltasNotasApagadas.AutoIncrement = False
				colvarFk_AlunoFaltasNotasApagadas.IsNullable = True
				colvarFk_AlunoFaltasNotasApagadas.IsPrimaryKey = False
				colvarFk_AlunoFaltasNotasApagadas.IsForeignKey = False
				colvarFk_AlunoFaltasNotasApagadas.IsReadOnly = False
				schema.Columns.Add(colvarFk_AlunoFaltasNotasApagadas)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaNotasApagadas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaNotasApagadas")> _
		Public Property Pk_MatriculaNotasApagadas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaNotasApagadas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaNotasApagadas, value)
			End Set
		End Property

		<XmlAttribute("Fk_AlunoFaltasNotasApagadas")> _
		Public Property Fk_AlunoFaltasNotasApagadas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoFaltasNotasApagadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas)
				If Not value Then
					SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatriculaNotasApagadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoFaltasNotasApagadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaNotasApagadas As String = "PK_MatriculaNotasApagadas"
			Public Shared Fk_AlunoFaltasNotasApagadas As String = "FK_AlunoFaltasNotasApagadas"
		End Structure
#End Region
	End Class
End Namespace
