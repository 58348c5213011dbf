Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoPAFJuriActa table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoPAFJuriActum
		Inherits ActiveRecord(Of MatriculaAlunoPAFJuriActum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New unsaved row: schema first, then SetDefaults, then MarkNew so that saving inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only for True, and MarkNew runs in both cases.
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
		''' Loads the stored row by PK_MatriculaAlunoPAFJuriActa and does not mark it new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column, for example Columns.Acta, compared with columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' The one route to GetTableSchema, so the definition is built once and shared.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access if BaseSchema is still Nothing.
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
		''' The table name M_MatriculaAlunoPAFJuriActa differs from the class name
		''' MatriculaAlunoPAFJuriActum. Only the table name is used for the schema and for the
		''' provider registration on SubSonicProviderEnsinoBasico.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaAlunoPAFJuriActa", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Add order fixes the indexes used below: the key is 0, FK_MatriculaAlunoPAF 1 and
				' Acta 2.
				Dim colvarPk_MatriculaAlunoPAFJuriActa As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoPAFJuriActa.ColumnName = "PK_MatriculaAlunoPAFJuriActa"
				colvarPk_MatriculaAlunoPAFJuriActa.DataType = DbType.Int32
				colvarPk_MatriculaAlunoPAFJuriActa.MaxLength = 0
				colvarPk_MatriculaAlunoPAFJuriActa.AutoIncrement = True
				colvarPk_MatriculaAlunoPAFJuriActa.IsNullable = False
				colvarPk_MatriculaAlunoPAFJuriActa.IsPrimaryKey = True
				colvarPk_MatriculaAlunoPAFJuriActa.IsForeignKey = False
				colvarPk_MatriculaAlunoPAFJuriActa.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoPAFJuriActa)

				Dim colvarFk_MatriculaAlunoPAF As New TableSchema.TableColumn(schema)
				colvarFk_MatriculaAlunoPAF.ColumnName = "FK_MatriculaAlunoPAF"
				colvarFk_MatriculaAlunoPAF.DataType = DbType.Int32
				colvarFk_MatriculaAlunoPAF.MaxLength = 0
				colvarFk_MatriculaAlunoPAF.AutoIncrement = False
				colvarFk_MatriculaAlunoPAF.IsNullable = True
				colvarFk_MatriculaAlunoPAF.IsPrimaryKey = False
				colvarFk_MatriculaAlunoPAF.IsForeignKey = False
				colvarFk_MatriculaAlunoPAF.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatriculaAlunoPAF)

				Dim colvarActa As New TableSchema.TableColumn(schema)
				colvarActa.ColumnName = "Acta"
				colvarActa.DataType = DbType.String
				colvarActa.MaxLength = 0
				colvarActa.AutoIncrement = False
				colvarActa.IsNullable = True
				colvarActa.IsPrimaryKey = False
				colvarActa.IsForeignKey = False
				colvarActa.IsReadOnly = False
				schema.Columns.Add(colvarActa)

				' Assigned once all three columns are added, so Schema never exposes a partial
				' table.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaAlunoPAFJuriActa", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema, which builds the definition if needed, to seed the query.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoPAFJuriActa")> _
		Public Property Pk_MatriculaAlunoPAFJuriActa() As Integer
			Get
				' The property name follows the column, PK_MatriculaAlunoPAFJuriActa, not the
				' class name. It is read directly since the column is non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoPAFJuriActa)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoPAFJuriActa, value)
			End Set
		End Property

		<XmlAttribute("Fk_MatriculaAlunoPAF")> _
		Public Property Fk_MatriculaAlunoPAF() As Integer
			Get
				' NULL is returned as 0. Fk_MatriculaAlunoPAFHasValue separates a NULL from a
				' stored 0, and XML output shows 0 for both.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAF)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatriculaAlunoPAF, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaAlunoPAFHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAF) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to NULL. True writes 0 only when the column is NULL; for example,
				' an existing 9 stays 9.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatriculaAlunoPAF)
				If Not value Then
					SetColumnValue(Columns.Fk_MatriculaAlunoPAF, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatriculaAlunoPAF, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Acta")> _
		Public Property Acta() As String
			Get
				' String passed through as stored, with no HasValue helper.
				Return GetColumnValue(Of String)(Columns.Acta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Acta, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key, added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaAlunoPAFJuriActaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaAlunoPAFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is Acta, the last of the three columns added.
		''' </summary>
		Public Shared ReadOnly Property ActaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name constants for the properties and the columnName constructor. The x field
		''' exists only because a Visual Basic Structure must have an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoPAFJuriActa As String = "PK_MatriculaAlunoPAFJuriActa"
			Public Shared Fk_MatriculaAlunoPAF As String = "FK_MatriculaAlunoPAF"
			Public Shared Acta As String = "Acta"
		End Structure
#End Region
	End Class
End Namespace
