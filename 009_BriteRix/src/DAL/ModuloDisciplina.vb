Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_ModuloDisciplina table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ModuloDisciplina
		Inherits ActiveRecord(Of ModuloDisciplina)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved row. The schema is built first, then the defaults are set, then
		''' MarkNew ensures a save inserts the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True applies the schema defaults through ForceDefaults. False leaves the record without
		''' defaults. The record is marked new in both cases.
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
		''' Loads the row whose PK_ModuloDisciplina equals keyID, after the defaults have been set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by the value of one column, for example Columns.Fk_MatrizCurricular with a matrix
		''' id.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor. Repeated calls reuse the schema once it has been
		''' initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand when it is read before any instance exists, which is what
		''' happens when a typed column property is read first.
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
		''' Describes dbo.C_ModuloDisciplina once: an identity key plus two nullable foreign keys,
		''' one to C_MatrizCurricular and one to C_ModuloCurricular. Each row therefore ties a
		''' curricular module to a curricular matrix. The schema is stored in BaseSchema and
		''' registered with the "SubSonicProvider" provider under the table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_ModuloDisciplina", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ModuloDisciplina As New TableSchema.TableColumn(schema)
				colvarPk_ModuloDisciplina.ColumnName = "PK_ModuloDisciplina"
				colvarPk_ModuloDisciplina.DataType = DbType.Int32
				colvarPk_ModuloDisciplina.MaxLength = 0
				colvarPk_ModuloDisciplina.AutoIncrement = True
				colvarPk_ModuloDisciplina.IsNullable = False
				colvarPk_ModuloDisciplina.IsPrimaryKey = True
				colvarPk_ModuloDisciplina.IsForeignKey = False
				colvarPk_ModuloDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarPk_ModuloDisciplina)

				' ForeignKeyTableName records the referenced table in the schema. Because
				' IsNullable is True, a row can exist without a matrix.
				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = True
				colvarFk_MatrizCurricular.IsReadOnly = False
				colvarFk_MatrizCurricular.ForeignKeyTableName = "C_MatrizCurricular"
				schema.Columns.Add(colvarFk_MatrizCurricular)

				' Second link, to the module table. Like the matrix link, it is nullable.
				Dim colvarFk_ModuloCurricular As New TableSchema.TableColumn(schema)
				colvarFk_ModuloCurricular.ColumnName = "FK_ModuloCurricular"
				colvarFk_ModuloCurricular.DataType = DbType.Int32
				colvarFk_ModuloCurricular.MaxLength = 0
				colvarFk_ModuloCurricular.AutoIncrement = False
				colvarFk_ModuloCurricular.IsNullable = True
				colvarFk_ModuloCurricular.IsPrimaryKey = False
				colvarFk_ModuloCurricular.IsForeignKey = True
				colvarFk_ModuloCurricular.IsReadOnly = False
				colvarFk_ModuloCurricular.ForeignKeyTableName = "C_ModuloCurricular"
				schema.Columns.Add(colvarFk_ModuloCurricular)

				' Published only after all three columns have been added. The typed column
				' properties rely on this add order.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("C_ModuloDisciplina", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute keeps the property's "Pk_" spelling rather than the column's "PK_".
		''' </summary>
		<XmlAttribute("Pk_ModuloDisciplina")> _
		Public Property Pk_ModuloDisciplina() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ModuloDisciplina)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ModuloDisciplina, value)
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' A NULL foreign key is returned as 0. Fk_MatrizCurricularHasValue distinguishes a
				' missing link from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a number. Unlinking the matrix goes through
				' Fk_MatrizCurricularHasValue = False.
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, which removes the link. True on a NULL column writes 0. True
				' on a column that has a value leaves it unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ModuloCurricular")> _
		Public Property Fk_ModuloCurricular() As Integer
			Get
				' Follows the same NULL-to-0 rule as Fk_MatrizCurricular.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ModuloCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ModuloCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same three cases as Fk_MatrizCurricularHasValue, applied to the module link.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ModuloCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_ModuloCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ModuloCurricular, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes follow the add order in GetTableSchema: 0 is the key, 1 is the matrix link and 2
		''' is the module link.
		''' </summary>
		Public Shared ReadOnly Property Pk_ModuloDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ModuloCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names used with GetColumnValue and SetColumnValue. They must match the ColumnName
		''' strings in GetTableSchema exactly, including the upper-case "PK_" and "FK_" prefixes.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ModuloDisciplina As String = "PK_ModuloDisciplina"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared Fk_ModuloCurricular As String = "FK_ModuloCurricular"
		End Structure
#End Region
	End Class
End Namespace
