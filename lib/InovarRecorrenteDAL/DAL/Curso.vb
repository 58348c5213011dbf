Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_Curso table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Curso
		Inherits ActiveRecord(Of Curso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record built after the schema is ensured. Defaults are applied and the instance is
		''' marked new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults. Database defaults are applied only when useDatabaseDefaults is
		''' True, and the record is marked new either way.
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
		''' Loads the row with the given primary key and does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue; use a Columns string for columnName.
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
		''' Lazily builds the schema when BaseSchema is Nothing, so shared callers get a populated
		''' table description.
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
		''' Runs once per type. The typed column properties read Schema.Columns by index 0 to 3, so
		''' the order of the four Add calls must not change without updating them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_Curso", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Curso As New TableSchema.TableColumn(schema)
				colvarPk_Curso.ColumnName = "PK_Curso"
				colvarPk_Curso.DataType = DbType.Int32
				colvarPk_Curso.MaxLength = 0
				colvarPk_Curso.AutoIncrement = True
				colvarPk_Curso.IsNullable = False
				colvarPk_Curso.IsPrimaryKey = True
				colvarPk_Curso.IsForeignKey = False
				colvarPk_Curso.IsReadOnly = False
				schema.Columns.Add(colvarPk_Curso)

				' The database name is "Cod_ME", while the property and Columns field use Cod_Me.
				' Accessors always go through the Columns string, which keeps the exact spelling.
				Dim colvarCod_Me As New TableSchema.TableColumn(schema)
				colvarCod_Me.ColumnName = "Cod_ME"
				colvarCod_Me.DataType = DbType.Int32
				colvarCod_Me.MaxLength = 0
				colvarCod_Me.AutoIncrement = False
				colvarCod_Me.IsNullable = True
				colvarCod_Me.IsPrimaryKey = False
				colvarCod_Me.IsForeignKey = False
				colvarCod_Me.IsReadOnly = False
				schema.Columns.Add(colvarCod_Me)

				Dim colvarCodigoInterno As New TableSchema.TableColumn(schema)
				colvarCodigoInterno.ColumnName = "CodigoInterno"
				colvarCodigoInterno.DataType = DbType.Int32
				colvarCodigoInterno.MaxLength = 0
				colvarCodigoInterno.AutoIncrement = False
				colvarCodigoInterno.IsNullable = True
				colvarCodigoInterno.IsPrimaryKey = False
				colvarCodigoInterno.IsForeignKey = False
				colvarCodigoInterno.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInterno)

				' Nullable string with no HasValue companion; Nome returns the stored string
				' unchanged.
				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' Assigns BaseSchema and registers the same schema with the named provider under
				' "C_Curso".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("C_Curso", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Curso")> _
		Public Property Pk_Curso() As Integer
			Get
				' Plain Integer read, because the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Curso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Curso, value)
			End Set
		End Property

		<XmlAttribute("Cod_Me")> _
		Public Property Cod_Me() As Integer
			Get
				' Null maps to 0, so an absent code and a code of 0 read the same; Cod_MeHasValue
				' distinguishes them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Me)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Cod_Me, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True stores 0 only if the column is null and keeps an
		''' existing code.
		''' </summary>
		<XmlIgnore()> _
		Public Property Cod_MeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Me) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Me)
				If Not value Then
					SetColumnValue(Columns.Cod_Me, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cod_Me, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CodigoInterno")> _
		Public Property CodigoInterno() As Integer
			Get
				' Same null-to-0 mapping as Cod_Me.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoInterno, value)
			End Set
		End Property

		''' <summary>
		''' Example: with CodigoInterno null, setting True gives 0. With it at 210, setting True
		''' keeps 210.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodigoInternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInterno)
				If Not value Then
					SetColumnValue(Columns.CodigoInterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoInterno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_CursoColumn() As TableSchema.TableColumn
			Get
				' Index 0 because the key is the first column added.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Cod_MeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				' Index 3 depends on Nome being the fourth and last column added in
				' GetTableSchema.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Exact column names passed to GetColumnValue and SetColumnValue. Each must equal a
		''' ColumnName in GetTableSchema, such as "PK_Curso" and "Cod_ME".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member, so this field lets the
			''' structure compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Curso As String = "PK_Curso"
			Public Shared Cod_Me As String = "Cod_ME"
			Public Shared CodigoInterno As String = "CodigoInterno"
			Public Shared Nome As String = "Nome"
		End Structure
#End Region
	End Class
End Namespace
