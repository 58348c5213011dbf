Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the CursosCEF_CodigoMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CursosCEF_CodigoMISI
		Inherits ActiveRecord(Of CursosCEF_CodigoMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. SetSQLProps makes sure the schema exists before SetDefaults
		''' fills the defaults, and MarkNew marks the row for insertion on Save.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The flag chooses whether ForceDefaults runs. InitSetDefaults is skipped on this path, so
		''' False leaves the record with no default step.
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
		''' Loads a row by its PK_CursosCEF_CodigoMISI value, after the schema is built and the
		''' defaults are set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue. Passing a Columns constant keeps the
		''' name in its database spelling, for example "FK_Curso".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the static Schema property can reach the same build path as the constructors.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when BaseSchema is Nothing, so static members work before
		''' any instance exists.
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
		''' Built once per type, guarded by IsSchemaInitialized. It adds three columns whose
		''' insertion order (key, CodigoCursoMISI, FK_Curso) must match the indices 0, 1 and 2 used
		''' by the typed column properties. The finished table is then registered with the
		''' "SubSonicProviderMISI" provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("CursosCEF_CodigoMISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' An auto-increment, non-nullable key that the database assigns on insert.
				Dim colvarPk_CursosCEF_CodigoMISI As New TableSchema.TableColumn(schema)
				colvarPk_CursosCEF_CodigoMISI.ColumnName = "PK_CursosCEF_CodigoMISI"
				colvarPk_CursosCEF_CodigoMISI.DataType = DbType.Int32
				colvarPk_CursosCEF_CodigoMISI.MaxLength = 0
				colvarPk_CursosCEF_CodigoMISI.AutoIncrement = True
				colvarPk_CursosCEF_CodigoMISI.IsNullable = False
				colvarPk_CursosCEF_CodigoMISI.IsPrimaryKey = True
				colvarPk_CursosCEF_CodigoMISI.IsForeignKey = False
				colvarPk_CursosCEF_CodigoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_CursosCEF_CodigoMISI)

				Dim colvarCodigoCursoMISI As New TableSchema.TableColumn(schema)
				colvarCodigoCursoMISI.ColumnName = "CodigoCursoMISI"
				colvarCodigoCursoMISI.DataType = DbType.String
				colvarCodigoCursoMISI.MaxLength = 0
				colvarCodigoCursoMISI.AutoIncrement = False
				colvarCodigoCursoMISI.IsNullable = True
				colvarCodigoCursoMISI.IsPrimaryKey = False
				colvarCodigoCursoMISI.IsForeignKey = False
				colvarCodigoCursoMISI.IsReadOnly = False
				schema.Columns.Add(colvarCodigoCursoMISI)

				' FK_Curso is a nullable Int32 recorded as a foreign key, with "T_Curso" stored as
				' the referenced table name in the schema metadata.
				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = True
				colvarFk_Curso.IsReadOnly = False
				colvarFk_Curso.ForeignKeyTableName = "T_Curso"
				schema.Columns.Add(colvarFk_Curso)

				' Once BaseSchema is set, the Schema property stops calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("CursosCEF_CodigoMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema, building the schema first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute name Pk_CursosCEF_CodigoMISI differs in case from the column
		''' PK_CursosCEF_CodigoMISI. Access goes through the Columns constant, which carries the
		''' database spelling.
		''' </summary>
		<XmlAttribute("Pk_CursosCEF_CodigoMISI")> _
		Public Property Pk_CursosCEF_CodigoMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CursosCEF_CodigoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CursosCEF_CodigoMISI, value)
			End Set
		End Property

		<XmlAttribute("CodigoCursoMISI")> _
		Public Property CodigoCursoMISI() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodigoCursoMISI)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoCursoMISI, value)
			End Set
		End Property

		''' <summary>
		''' A null FK_Curso reads as 0, so this property alone cannot distinguish null from a stored
		''' 0. Fk_CursoHasValue makes that distinction.
		''' </summary>
		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curso, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML, so a round trip through XmlSerializer carries only the 0 from
		''' Fk_Curso, not the null state.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				' False clears the column to null. True stores 0 only when the column is null. For
				' example, a column holding 7 keeps 7 when this is set to True.
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 relies on the key being the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_CursosCEF_CodigoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoCursoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' FK_Curso is the third column added, so its index is 2.
		''' </summary>
		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used for reads, writes and LoadByParam. x exists only because a
		''' Visual Basic structure must have an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CursosCEF_CodigoMISI As String = "PK_CursosCEF_CodigoMISI"
			Public Shared CodigoCursoMISI As String = "CodigoCursoMISI"
			Public Shared Fk_Curso As String = "FK_Curso"
		End Structure
#End Region
	End Class
End Namespace
