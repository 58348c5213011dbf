Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_GrupoAulasConjuntas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class GrupoAulasConjunta
		Inherits ActiveRecord(Of GrupoAulasConjunta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Ensures the P_GrupoAulasConjuntas schema exists, applies defaults, then flags the
		''' instance as a new record not yet read from the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, so Grupo and
		''' Fk_OfertaTurnoProfessor keep whatever the base class leaves in them.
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
		''' Loads the row whose PK_GrupoAulasConjuntas equals keyID. Defaults are set before the
		''' load, so any column the load fills replaces them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column, for example Columns.Grupo with a value of 3.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The IsSchemaInitialized guard means the column list is built and registered with the
			' provider only once, however many instances are created.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_GrupoAulasConjuntas", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_GrupoAulasConjuntas As New TableSchema.TableColumn(schema)
				colvarPk_GrupoAulasConjuntas.ColumnName = "PK_GrupoAulasConjuntas"
				colvarPk_GrupoAulasConjuntas.DataType = DbType.Int32
				colvarPk_GrupoAulasConjuntas.MaxLength = 0
				colvarPk_GrupoAulasConjuntas.AutoIncrement = True
				colvarPk_GrupoAulasConjuntas.IsNullable = False
				colvarPk_GrupoAulasConjuntas.IsPrimaryKey = True
				colvarPk_GrupoAulasConjuntas.IsForeignKey = False
				colvarPk_GrupoAulasConjuntas.IsReadOnly = False
				schema.Columns.Add(colvarPk_GrupoAulasConjuntas)

				' FK_OfertaTurnoProfessor is declared with IsForeignKey False and no
				' ForeignKeyTableName, so this schema records no link to another table for it.
				Dim colvarFk_OfertaTurnoProfessor As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurnoProfessor.ColumnName = "FK_OfertaTurnoProfessor"
				colvarFk_OfertaTurnoProfessor.DataType = DbType.Int32
				colvarFk_OfertaTurnoProfessor.MaxLength = 0
				colvarFk_OfertaTurnoProfessor.AutoIncrement = False
				colvarFk_OfertaTurnoProfessor.IsNullable = True
				colvarFk_OfertaTurnoProfessor.IsPrimaryKey = False
				colvarFk_OfertaTurnoProfessor.IsForeignKey = False
				colvarFk_OfertaTurnoProfessor.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurnoProfessor)

				Dim colvarGrupo As New TableSchema.TableColumn(schema)
				colvarGrupo.ColumnName = "Grupo"
				colvarGrupo.DataType = DbType.Int32
				colvarGrupo.MaxLength = 0
				colvarGrupo.AutoIncrement = False
				colvarGrupo.IsNullable = True
				colvarGrupo.IsPrimaryKey = False
				colvarGrupo.IsForeignKey = False
				colvarGrupo.IsReadOnly = False
				schema.Columns.Add(colvarGrupo)

				' Publishes the schema through BaseSchema for the Schema accessor, and under the
				' table name to the SubSonicProvider provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("P_GrupoAulasConjuntas", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_GrupoAulasConjuntas")> _
		Public Property Pk_GrupoAulasConjuntas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_GrupoAulasConjuntas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_GrupoAulasConjuntas, value)
			End Set
		End Property

		''' <summary>
		''' The column is nullable, but the property is a plain Integer. A database null is read as
		''' 0, so 0 here can mean either a stored zero or no value; Fk_OfertaTurnoProfessorHasValue
		''' tells the two apart.
		''' </summary>
		<XmlAttribute("Fk_OfertaTurnoProfessor")> _
		Public Property Fk_OfertaTurnoProfessor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoProfessor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurnoProfessor, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Getting it reports whether the column holds a non-null value.
		''' Setting False writes Nothing to the column. Setting True writes 0 only when the column
		''' is currently null, and otherwise leaves an existing value such as 12 untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoProfessor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurnoProfessor)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurnoProfessor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurnoProfessor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as Fk_OfertaTurnoProfessor. A null Grupo reads as 0, and
		''' assigning 0 stores a real zero rather than a null.
		''' </summary>
		<XmlAttribute("Grupo")> _
		Public Property Grupo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Grupo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Grupo, value)
			End Set
		End Property

		''' <summary>
		''' Worked case: with Grupo null, GrupoHasValue is False and Grupo returns 0. After setting
		''' GrupoHasValue = True, the column holds 0 and the getter returns True. After setting it
		''' False again, the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property GrupoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Grupo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Grupo)
				If Not value Then
					SetColumnValue(Columns.Grupo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Grupo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Reads column 0 by position, which matches the add order in GetTableSchema (PK,
		''' FK_OfertaTurnoProfessor, Grupo).
		''' </summary>
		Public Shared ReadOnly Property Pk_GrupoAulasConjuntasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x exists only because a Structure needs an instance member. The shared strings must stay
		''' identical to the ColumnName values, including the upper-case PK_ and FK_ prefixes.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_GrupoAulasConjuntas As String = "PK_GrupoAulasConjuntas"
			Public Shared Fk_OfertaTurnoProfessor As String = "FK_OfertaTurnoProfessor"
			Public Shared Grupo As String = "Grupo"
		End Structure
#End Region
	End Class
End Namespace
