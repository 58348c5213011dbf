Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatriculaNotasIntercalares table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatriculaNotasIntercalare
		Inherits ActiveRecord(Of LinhaMatriculaNotasIntercalare)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a row that is not yet in the table. The shared schema is
		''' built first because the defaults and the new-row flag both work against its column list.
		''' MarkNew runs last, so a later Save takes the insert path rather than the update path.
		''' </summary>
		Public Sub New()
			' This must run before InitSetDefaults. On the first construction of any instance it
			' builds all 34 columns; later calls return at once through the IsSchemaInitialized
			' guard in GetTableSchema.
			SetSQLProps()
			InitSetDefaults()
			' Without this flag the record would not be treated as new, and saving it would not
			' insert a row.
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. Passing
		''' False leaves every column without a default. Passing True applies the database defaults
		''' through the base class ForceDefaults instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' Both branches end with the record marked as a new, unsaved row, whichever way its
			' defaults were chosen.
			MarkNew()
		End Sub

		''' <summary>
		''' A thin wrapper, so that every constructor wanting the base class defaults goes through
		''' one place. The parameterless, keyed and by-parameter constructors all call it; the
		''' Boolean constructor does not.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Builds a record from an existing row by primary key. Defaults are set first and then
		''' overwritten by whatever LoadByKey reads. MarkNew is not called here. keyID is compared
		''' against the integer PK_LinhaMatriculaNotasIntercalares column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is a database column name, such as the values held in the Columns structure.
		''' For example, Columns.Fk_LinhaMatricula holds "FK_LinhaMatricula". The base class
		''' LoadByParam fills this instance from a row whose column equals columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the schema it builds belongs to the type rather than to any one instance.
		''' Every constructor and the Schema property call it, and the guard inside GetTableSchema
		''' keeps repeat calls cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor used by the typed column properties and by CreateQuery. When BaseSchema
		''' has not been set, it builds the schema first, so these shared members work even before
		''' any instance exists.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema is shared state from the ActiveRecord base type. It stays Nothing
				' until GetTableSchema assigns it at the end of its build.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the table description one column at a time. The order of the Columns.Add calls
		''' sets each column's index, and the typed column properties further down read by those
		''' indexes. Inserting, removing or reordering a block here shifts every later index, and
		''' those properties must be changed to match.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' The whole build runs only while the schema is not yet initialised. Once BaseSchema
			' has been assigned and registered, later calls skip straight to the end.
			If Not IsSchemaInitialized Then
				' The provider name appears twice, here and at the registration after the last
				' column. Both must name the same configured provider; otherwise the table would
				' be bound to one provider and registered with another.
				Dim schema As New TableSchema.Table("M_LinhaMatriculaNotasIntercalares", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' Queries built from this schema address the table under the dbo schema name.
				schema.SchemaName = "dbo"

				' Column index 0 is the integer primary key. It is filled by the database
				' (AutoIncrement True, not nullable), so a new record does not need it set before
				' saving.
				Dim colvarPk_LinhaMatriculaNotasIntercalares As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatriculaNotasIntercalares.ColumnName = "PK_LinhaMatriculaNotasIntercalares"
				colvarPk_LinhaMatriculaNotasIntercalares.DataType = DbType.Int32
				colvarPk_LinhaMatriculaNotasIntercalares.MaxLength = 0
				colvarPk_LinhaMatriculaNotasIntercalares.AutoIncrement = True
				colvarPk_LinhaMatriculaNotasIntercalares.IsNullable = False
				colvarPk_LinhaMatriculaNotasIntercalares.IsPrimaryKey = True
				colvarPk_LinhaMatriculaNotasIntercalares.IsForeignKey = False
				colvarPk_LinhaMatriculaNotasIntercalares.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatriculaNotasIntercalares)

				' Index 1. Although its name starts with FK_, IsForeignKey is False for this
				' column and for every other FK_ column, so the schema declares no relationships
				' to other tables.
				Dim colvarFk_Alinea1Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea1Periodo.ColumnName = "FK_Alinea1Periodo"
				colvarFk_Alinea1Periodo.DataType = DbType.Int32
				' MaxLength is 0 for every column in this schema, string columns included, so no
				' length limit is recorded here.
				colvarFk_Alinea1Periodo.MaxLength = 0
				colvarFk_Alinea1Periodo.AutoIncrement = False
				colvarFk_Alinea1Periodo.IsNullable = True
				colvarFk_Alinea1Periodo.IsPrimaryKey = False
				colvarFk_Alinea1Periodo.IsForeignKey = False
				colvarFk_Alinea1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea1Periodo)

				' Index 2 has the same shape as index 1. It is a nullable integer, read through
				' Fk_Alinea2Periodo and Fk_Alinea2PeriodoHasValue.
				Dim colvarFk_Alinea2Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea2Periodo.ColumnName = "FK_Alinea2Periodo"
				colvarFk_Alinea2Periodo.DataType = DbType.Int32
				colvarFk_Alinea2Periodo.MaxLength = 0
				colvarFk_Alinea2Periodo.AutoIncrement = False
				colvarFk_Alinea2Periodo.IsNullable = True
				colvarFk_Alinea2Periodo.IsPrimaryKey = False
				colvarFk_Alinea2Periodo.IsForeignKey = False
				colvarFk_Alinea2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea2Periodo)

				' Index 3 is the third nullable integer of the Alinea group, with no declared
				' relationship.
				Dim colvarFk_Alinea3Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea3Periodo.ColumnName = "FK_Alinea3Periodo"
				colvarFk_Alinea3Periodo.DataType = DbType.Int32
				colvarFk_Alinea3Periodo.MaxLength = 0
				colvarFk_Alinea3Periodo.AutoIncrement = False
				colvarFk_Alinea3Periodo.IsNullable = True
				colvarFk_Alinea3Periodo.IsPrimaryKey = False
				colvarFk_Alinea3Periodo.IsForeignKey = False
				colvarFk_Alinea3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea3Periodo)

				' Index 4 is a nullable integer. It is the last of the four nullable integer
				' columns whose NULL reads as 0 through the property getters.
				Dim colvarFk_LinhaMatricula As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatricula.ColumnName = "FK_LinhaMatricula"
				colvarFk_LinhaMatricula.DataType = DbType.Int32
				colvarFk_LinhaMatricula.MaxLength = 0
				colvarFk_LinhaMatricula.AutoIncrement = False
				colvarFk_LinhaMatricula.IsNullable = True
				colvarFk_LinhaMatricula.IsPrimaryKey = False
				colvarFk_LinhaMatricula.IsForeignKey = False
				colvarFk_LinhaMatricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatricula)

				' Index 5 is a nullable string with no length recorded. The ModifiedBy property
				' passes it through without mapping.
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

				' Index 6 is the only DateTime column. The ModifiedOn property reports NULL as a
				' constant value rather than as Nothing.
				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' Indexes 7 to 18 form three groups of four columns, one group for each number 1,
				' 2 and 3 in the names. Each group holds a string, a Descricao string, a Fantasia
				' string and a Positiva boolean, always in that order. So the group for number k
				' starts at index 7 + 4 × (k − 1); for example, Nota3P is at 15.
				Dim colvarNota1P As New TableSchema.TableColumn(schema)
				colvarNota1P.ColumnName = "Nota1P"
				colvarNota1P.DataType = DbType.String
				colvarNota1P.MaxLength = 0
				colvarNota1P.AutoIncrement = False
				colvarNota1P.IsNullable = True
				colvarNota1P.IsPrimaryKey = False
				colvarNota1P.IsForeignKey = False
				colvarNota1P.IsReadOnly = False
				schema.Columns.Add(colvarNota1P)

				Dim colvarNota1PDescricao As New TableSchema.TableColumn(schema)
				colvarNota1PDescricao.ColumnName = "Nota1PDescricao"
				colvarNota1PDescricao.DataType = DbType.String
				colvarNota1PDescricao.MaxLength = 0
				colvarNota1PDescricao.AutoIncrement = False
				colvarNota1PDescricao.IsNullable = True
				colvarNota1PDescricao.IsPrimaryKey = False
				colvarNota1PDescricao.IsForeignKey = False
				colvarNota1PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota1PDescricao)

				Dim colvarNota1PFantasia As New TableSchema.TableColumn(schema)
				colvarNota1PFantasia.ColumnName = "Nota1PFantasia"
				colvarNota1PFantasia.DataType = DbType.String
				colvarNota1PFantasia.MaxLength = 0
				colvarNota1PFantasia.AutoIncrement = False
				colvarNota1PFantasia.IsNullable = True
				colvarNota1PFantasia.IsPrimaryKey = False
				colvarNota1PFantasia.IsForeignKey = False
				colvarNota1PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNota1PFantasia)

				' Index 10 is the only boolean in the first group. The same position, last in each
				' group, holds the boolean in every later group too.
				Dim colvarNota1PPositiva As New TableSchema.TableColumn(schema)
				colvarNota1PPositiva.ColumnName = "Nota1PPositiva"
				colvarNota1PPositiva.DataType = DbType.Boolean
				colvarNota1PPositiva.MaxLength = 0
				colvarNota1PPositiva.AutoIncrement = False
				colvarNota1PPositiva.IsNullable = True
				colvarNota1PPositiva.IsPrimaryKey = False
				colvarNota1PPositiva.IsForeignKey = False
				colvarNota1PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota1PPositiva)

				' Index 11 starts the second group (7 + 4 × 1).
				Dim colvarNota2P As New TableSchema.TableColumn(schema)
				colvarNota2P.ColumnName = "Nota2P"
				colvarNota2P.DataType = DbType.String
				colvarNota2P.MaxLength = 0
				colvarNota2P.AutoIncrement = False
				colvarNota2P.IsNullable = True
				colvarNota2P.IsPrimaryKey = False
				colvarNota2P.IsForeignKey = False
				colvarNota2P.IsReadOnly = False
				schema.Columns.Add(colvarNota2P)

				Dim colvarNota2PDescricao As New TableSchema.TableColumn(schema)
				colvarNota2PDescricao.ColumnName = "Nota2PDescricao"
				colvarNota2PDescricao.DataType = DbType.String
				colvarNota2PDescricao.MaxLength = 0
				colvarNota2PDescricao.AutoIncrement = False
				colvarNota2PDescricao.IsNullable = True
				colvarNota2PDescricao.IsPrimaryKey = False
				colvarNota2PDescricao.IsForeignKey = False
				colvarNota2PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota2PDescricao)

				Dim colvarNota2PFantasia As New TableSchema.TableColumn(schema)
				colvarNota2PFantasia.ColumnName = "Nota2PFantasia"
				colvarNota2PFantasia.DataType = DbType.String
				colvarNota2PFantasia.MaxLength = 0
				colvarNota2PFantasia.AutoIncrement = False
				colvarNota2PFantasia.IsNullable = True
				colvarNota2PFantasia.IsPrimaryKey = False
				colvarNota2PFantasia.IsForeignKey = False
				colvarNota2PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNota2PFantasia)

				Dim colvarNota2PPositiva As New TableSchema.TableColumn(schema)
				colvarNota2PPositiva.ColumnName = "Nota2PPositiva"
				colvarNota2PPositiva.DataType = DbType.Boolean
				colvarNota2PPositiva.MaxLength = 0
				colvarNota2PPositiva.AutoIncrement = False
				colvarNota2PPositiva.IsNullable = True
				colvarNota2PPositiva.IsPrimaryKey = False
				colvarNota2PPositiva.IsForeignKey = False
				colvarNota2PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota2PPositiva)

				' Index 15 starts the third group (7 + 4 × 2).
				Dim colvarNota3P As New TableSchema.TableColumn(schema)
				colvarNota3P.ColumnName = "Nota3P"
				colvarNota3P.DataType = DbType.String
				colvarNota3P.MaxLength = 0
				colvarNota3P.AutoIncrement = False
				colvarNota3P.IsNullable = True
				colvarNota3P.IsPrimaryKey = False
				colvarNota3P.IsForeignKey = False
				colvarNota3P.IsReadOnly = False
				schema.Columns.Add(colvarNota3P)

				Dim colvarNota3PDescricao As New TableSchema.TableColumn(schema)
				colvarNota3PDescricao.ColumnName = "Nota3PDescricao"
				colvarNota3PDescricao.DataType = DbType.String
				colvarNota3PDescricao.MaxLength = 0
				colvarNota3PDescricao.AutoIncrement = False
				colvarNota3PDescricao.IsNullable = True
				colvarNota3PDescricao.IsPrimaryKey = False
				colvarNota3PDescricao.IsForeignKey = False
				colvarNota3PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota3PDescricao)

				Dim colvarNota3PFantasia As New TableSchema.TableColumn(schema)
				colvarNota3PFantasia.ColumnName = "Nota3PFantasia"
				colvarNota3PFantasia.DataType = DbType.String
				colvarNota3PFantasia.MaxLength = 0
				colvarNota3PFantasia.AutoIncrement = False
				colvarNota3PFantasia.IsNullable = True
				colvarNota3PFantasia.IsPrimaryKey = False
				colvarNota3PFantasia.IsForeignKey = False
				colvarNota3PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNota3PFantasia)

				Dim colvarNota3PPositiva As New TableSchema.TableColumn(schema)
				colvarNota3PPositiva.ColumnName = "Nota3PPositiva"
				colvarNota3PPositiva.DataType = DbType.Boolean
				colvarNota3PPositiva.MaxLength = 0
				colvarNota3PPositiva.AutoIncrement = False
				colvarNota3PPositiva.IsNullable = True
				colvarNota3PPositiva.IsPrimaryKey = False
				colvarNota3PPositiva.IsForeignKey = False
				colvarNota3PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota3PPositiva)

				' Indexes 19 to 30 repeat the same four-column pattern for the NotaProposta
				' columns, so the group for number k starts at 19 + 4 × (k − 1). For example,
				' NotaProposta2PPositiva is at 19 + 4 + 3 = 26.
				Dim colvarNotaProposta1P As New TableSchema.TableColumn(schema)
				colvarNotaProposta1P.ColumnName = "NotaProposta1P"
				colvarNotaProposta1P.DataType = DbType.String
				colvarNotaProposta1P.MaxLength = 0
				colvarNotaProposta1P.AutoIncrement = False
				colvarNotaProposta1P.IsNullable = True
				colvarNotaProposta1P.IsPrimaryKey = False
				colvarNotaProposta1P.IsForeignKey = False
				colvarNotaProposta1P.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta1P)

				Dim colvarNotaProposta1PDescricao As New TableSchema.TableColumn(schema)
				colvarNotaProposta1PDescricao.ColumnName = "NotaProposta1PDescricao"
				colvarNotaProposta1PDescricao.DataType = DbType.String
				colvarNotaProposta1PDescricao.MaxLength = 0
				colvarNotaProposta1PDescricao.AutoIncrement = False
				colvarNotaProposta1PDescricao.IsNullable = True
				colvarNotaProposta1PDescricao.IsPrimaryKey = False
				colvarNotaProposta1PDescricao.IsForeignKey = False
				colvarNotaProposta1PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta1PDescricao)

				Dim colvarNotaProposta1PFantasia As New TableSchema.TableColumn(schema)
				colvarNotaProposta1PFantasia.ColumnName = "NotaProposta1PFantasia"
				colvarNotaProposta1PFantasia.DataType = DbType.String
				colvarNotaProposta1PFantasia.MaxLength = 0
				colvarNotaProposta1PFantasia.AutoIncrement = False
				colvarNotaProposta1PFantasia.IsNullable = True
				colvarNotaProposta1PFantasia.IsPrimaryKey = False
				colvarNotaProposta1PFantasia.IsForeignKey = False
				colvarNotaProposta1PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta1PFantasia)

				Dim colvarNotaProposta1PPositiva As New TableSchema.TableColumn(schema)
				colvarNotaProposta1PPositiva.ColumnName = "NotaProposta1PPositiva"
				colvarNotaProposta1PPositiva.DataType = DbType.Boolean
				colvarNotaProposta1PPositiva.MaxLength = 0
				colvarNotaProposta1PPositiva.AutoIncrement = False
				colvarNotaProposta1PPositiva.IsNullable = True
				colvarNotaProposta1PPositiva.IsPrimaryKey = False
				colvarNotaProposta1PPositiva.IsForeignKey = False
				colvarNotaProposta1PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta1PPositiva)

				' Index 23 starts the second NotaProposta group.
				Dim colvarNotaProposta2P As New TableSchema.TableColumn(schema)
				colvarNotaProposta2P.ColumnName = "NotaProposta2P"
				colvarNotaProposta2P.DataType = DbType.String
				colvarNotaProposta2P.MaxLength = 0
				colvarNotaProposta2P.AutoIncrement = False
				colvarNotaProposta2P.IsNullable = True
				colvarNotaProposta2P.IsPrimaryKey = False
				colvarNotaProposta2P.IsForeignKey = False
				colvarNotaProposta2P.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta2P)

				Dim colvarNotaProposta2PDescricao As New TableSchema.TableColumn(schema)
				colvarNotaProposta2PDescricao.ColumnName = "NotaProposta2PDescricao"
				colvarNotaProposta2PDescricao.DataType = DbType.String
				colvarNotaProposta2PDescricao.MaxLength = 0
				colvarNotaProposta2PDescricao.AutoIncrement = False
				colvarNotaProposta2PDescricao.IsNullable = True
				colvarNotaProposta2PDescricao.IsPrimaryKey = False
				colvarNotaProposta2PDescricao.IsForeignKey = False
				colvarNotaProposta2PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta2PDescricao)

				Dim colvarNotaProposta2PFantasia As New TableSchema.TableColumn(schema)
				colvarNotaProposta2PFantasia.ColumnName = "NotaProposta2PFantasia"
				colvarNotaProposta2PFantasia.DataType = DbType.String
				colvarNotaProposta2PFantasia.MaxLength = 0
				colvarNotaProposta2PFantasia.AutoIncrement = False
				colvarNotaProposta2PFantasia.IsNullable = True
				colvarNotaProposta2PFantasia.IsPrimaryKey = False
				colvarNotaProposta2PFantasia.IsForeignKey = False
				colvarNotaProposta2PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta2PFantasia)

				Dim colvarNotaProposta2PPositiva As New TableSchema.TableColumn(schema)
				colvarNotaProposta2PPositiva.ColumnName = "NotaProposta2PPositiva"
				colvarNotaProposta2PPositiva.DataType = DbType.Boolean
				colvarNotaProposta2PPositiva.MaxLength = 0
				colvarNotaProposta2PPositiva.AutoIncrement = False
				colvarNotaProposta2PPositiva.IsNullable = True
				colvarNotaProposta2PPositiva.IsPrimaryKey = False
				colvarNotaProposta2PPositiva.IsForeignKey = False
				colvarNotaProposta2PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta2PPositiva)

				' Index 27 starts the third NotaProposta group.
				Dim colvarNotaProposta3P As New TableSchema.TableColumn(schema)
				colvarNotaProposta3P.ColumnName = "NotaProposta3P"
				colvarNotaProposta3P.DataType = DbType.String
				colvarNotaProposta3P.MaxLength = 0
				colvarNotaProposta3P.AutoIncrement = False
				colvarNotaProposta3P.IsNullable = True
				colvarNotaProposta3P.IsPrimaryKey = False
				colvarNotaProposta3P.IsForeignKey = False
				colvarNotaProposta3P.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta3P)

				Dim colvarNotaProposta3PDescricao As New TableSchema.TableColumn(schema)
				colvarNotaProposta3PDescricao.ColumnName = "NotaProposta3PDescricao"
				colvarNotaProposta3PDescricao.DataType = DbType.String
				colvarNotaProposta3PDescricao.MaxLength = 0
				colvarNotaProposta3PDescricao.AutoIncrement = False
				colvarNotaProposta3PDescricao.IsNullable = True
				colvarNotaProposta3PDescricao.IsPrimaryKey = False
				colvarNotaProposta3PDescricao.IsForeignKey = False
				colvarNotaProposta3PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta3PDescricao)

				Dim colvarNotaProposta3PFantasia As New TableSchema.TableColumn(schema)
				colvarNotaProposta3PFantasia.ColumnName = "NotaProposta3PFantasia"
				colvarNotaProposta3PFantasia.DataType = DbType.String
				colvarNotaProposta3PFantasia.MaxLength = 0
				colvarNotaProposta3PFantasia.AutoIncrement = False
				colvarNotaProposta3PFantasia.IsNullable = True
				colvarNotaProposta3PFantasia.IsPrimaryKey = False
				colvarNotaProposta3PFantasia.IsForeignKey = False
				colvarNotaProposta3PFantasia.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta3PFantasia)

				Dim colvarNotaProposta3PPositiva As New TableSchema.TableColumn(schema)
				colvarNotaProposta3PPositiva.ColumnName = "NotaProposta3PPositiva"
				colvarNotaProposta3PPositiva.DataType = DbType.Boolean
				colvarNotaProposta3PPositiva.MaxLength = 0
				colvarNotaProposta3PPositiva.AutoIncrement = False
				colvarNotaProposta3PPositiva.IsNullable = True
				colvarNotaProposta3PPositiva.IsPrimaryKey = False
				colvarNotaProposta3PPositiva.IsForeignKey = False
				colvarNotaProposta3PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaProposta3PPositiva)

				' Indexes 31 to 33 are three nullable string columns, one per number, from
				' Sintese1Periodo at 31 to Sintese3Periodo at 33. That brings the total number of
				' columns added to 34.
				Dim colvarSintese1Periodo As New TableSchema.TableColumn(schema)
				colvarSintese1Periodo.ColumnName = "Sintese1Periodo"
				colvarSintese1Periodo.DataType = DbType.String
				colvarSintese1Periodo.MaxLength = 0
				colvarSintese1Periodo.AutoIncrement = False
				colvarSintese1Periodo.IsNullable = True
				colvarSintese1Periodo.IsPrimaryKey = False
				colvarSintese1Periodo.IsForeignKey = False
				colvarSintese1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarSintese1Periodo)

				Dim colvarSintese2Periodo As New TableSchema.TableColumn(schema)
				colvarSintese2Periodo.ColumnName = "Sintese2Periodo"
				colvarSintese2Periodo.DataType = DbType.String
				colvarSintese2Periodo.MaxLength = 0
				colvarSintese2Periodo.AutoIncrement = False
				colvarSintese2Periodo.IsNullable = True
				colvarSintese2Periodo.IsPrimaryKey = False
				colvarSintese2Periodo.IsForeignKey = False
				colvarSintese2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarSintese2Periodo)

				Dim colvarSintese3Periodo As New TableSchema.TableColumn(schema)
				colvarSintese3Periodo.ColumnName = "Sintese3Periodo"
				colvarSintese3Periodo.DataType = DbType.String
				colvarSintese3Periodo.MaxLength = 0
				colvarSintese3Periodo.AutoIncrement = False
				colvarSintese3Periodo.IsNullable = True
				colvarSintese3Periodo.IsPrimaryKey = False
				colvarSintese3Periodo.IsForeignKey = False
				colvarSintese3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarSintese3Periodo)

				' BaseSchema is assigned only after every column is in place, so the Schema
				' property never returns a half-built table from this path.
				BaseSchema = schema
				' Registers the finished schema with the named provider under the table name, so
				' the provider holds the same table object that BaseSchema points to.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_LinhaMatriculaNotasIntercalares", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new query over this table. Going through Schema rather than BaseSchema ensures
		''' the schema is built first when this is called before any instance exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The primary key property reads a plain Integer, unlike the nullable integer columns
		''' below, which read Nullable(Of Integer) first. The XmlAttribute names follow the property
		''' spelling "Pk_" rather than the database spelling "PK_".
		''' </summary>
		<XmlAttribute("Pk_LinhaMatriculaNotasIntercalares")> _
		Public Property Pk_LinhaMatriculaNotasIntercalares() As Integer
			Get
				' The column name comes from the Columns structure, which holds the database
				' spelling of each name.
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaNotasIntercalares)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatriculaNotasIntercalares, value)
			End Set
		End Property

		''' <summary>
		''' Reads the column as Nullable(Of Integer) and turns NULL into 0. Through this property
		''' alone, callers cannot tell NULL from a stored 0; Fk_Alinea1PeriodoHasValue makes that
		''' distinction.
		''' </summary>
		<XmlAttribute("Fk_Alinea1Periodo")> _
		Public Property Fk_Alinea1Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning through this setter always stores a non-NULL value. The only way
				' through these properties to store NULL is to set the HasValue companion to
				' False.
				SetColumnValue(Columns.Fk_Alinea1Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so XML serialisation carries only the value attribute. Because the
		''' value getter reports NULL as 0, a NULL column serialises as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea1PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setter rules, traced: False stores NULL whatever the current value. True with
				' the column NULL stores 0. True with a value present, say 7, leaves 7 untouched.
				' So setting False and then True turns 7 into 0, not back into 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea1Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea1Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern as Fk_Alinea1Periodo, for index 2: NULL reads as 0, and assignment never
		''' stores NULL.
		''' </summary>
		<XmlAttribute("Fk_Alinea2Periodo")> _
		Public Property Fk_Alinea2Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea2Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Same companion rules as the first Alinea column: False clears the column to NULL, and
		''' True only fills a NULL with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea2PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea2Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea2Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern for index 3: NULL reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Alinea3Periodo")> _
		Public Property Fk_Alinea3Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea3Periodo, value)
			End Set
		End Property

		''' <summary>
		''' The same False-clears and True-fills-only-NULL rules apply to index 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea3PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea3Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea3Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same pattern for index 4: a row with FK_LinhaMatricula NULL reads as 0 here.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatricula")> _
		Public Property Fk_LinhaMatricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatricula, value)
			End Set
		End Property

		''' <summary>
		''' Check this companion before treating a 0 from Fk_LinhaMatricula as a stored value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A plain String, passed straight through from the base class with no NULL mapping in this
		''' code.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as a constant DateTime built in the getter, not DateTime.MinValue. A row that
		''' really holds that same value looks identical here, so check ModifiedOnHasValue.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' DateTime is a structure, so this setter cannot store NULL. Set
				' ModifiedOnHasValue to False for that.
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		''' <summary>
		''' Companion to ModifiedOn, following the same rules as the integer companions: False
		''' stores NULL, and True fills only a NULL column.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL column stores the same constant value the getter already
				' reports for NULL, so reads do not change while the column stops being NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' The Nota strings are passed through as stored; nothing here checks or converts their
		''' content.
		''' </summary>
		<XmlAttribute("Nota1P")> _
		Public Property Nota1P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1P, value)
			End Set
		End Property

		<XmlAttribute("Nota1PDescricao")> _
		Public Property Nota1PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1PDescricao, value)
			End Set
		End Property

		<XmlAttribute("Nota1PFantasia")> _
		Public Property Nota1PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' The nullable boolean is collapsed to two states: NULL reads as False. A False result can
		''' therefore mean either a stored false or NULL, while the column itself has three states.
		''' </summary>
		<XmlAttribute("Nota1PPositiva")> _
		Public Property Nota1PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota1PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Use this to tell a NULL Nota1PPositiva apart from a stored False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota1PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL column stores False, matching what the getter already
				' reported, so the visible value stays the same.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota1PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota1PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Start of the second Nota group of properties, which mirrors the first exactly.
		''' </summary>
		<XmlAttribute("Nota2P")> _
		Public Property Nota2P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2P, value)
			End Set
		End Property

		<XmlAttribute("Nota2PDescricao")> _
		Public Property Nota2PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2PDescricao, value)
			End Set
		End Property

		<XmlAttribute("Nota2PFantasia")> _
		Public Property Nota2PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, as in the first group.
		''' </summary>
		<XmlAttribute("Nota2PPositiva")> _
		Public Property Nota2PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota2PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL; True only fills a NULL column with False.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota2PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota2PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota2PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Start of the third Nota group of properties.
		''' </summary>
		<XmlAttribute("Nota3P")> _
		Public Property Nota3P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3P, value)
			End Set
		End Property

		<XmlAttribute("Nota3PDescricao")> _
		Public Property Nota3PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3PDescricao, value)
			End Set
		End Property

		<XmlAttribute("Nota3PFantasia")> _
		Public Property Nota3PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so check Nota3PPositivaHasValue when the difference matters.
		''' </summary>
		<XmlAttribute("Nota3PPositiva")> _
		Public Property Nota3PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota3PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Same three cases as the other boolean companions: clear, fill a NULL with False, or
		''' leave as is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota3PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota3PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota3PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Start of the NotaProposta properties, which repeat the Nota pattern column for column.
		''' </summary>
		<XmlAttribute("NotaProposta1P")> _
		Public Property NotaProposta1P() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta1P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta1P, value)
			End Set
		End Property

		<XmlAttribute("NotaProposta1PDescricao")> _
		Public Property NotaProposta1PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta1PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta1PDescricao, value)
			End Set
		End Property

		<XmlAttribute("NotaProposta1PFantasia")> _
		Public Property NotaProposta1PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta1PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta1PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False here too; assignment never stores NULL.
		''' </summary>
		<XmlAttribute("NotaProposta1PPositiva")> _
		Public Property NotaProposta1PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta1PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaProposta1PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Companion for index 22, with the same rules as the other boolean companions.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaProposta1PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta1PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta1PPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaProposta1PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaProposta1PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Second NotaProposta group of properties.
		''' </summary>
		<XmlAttribute("NotaProposta2P")> _
		Public Property NotaProposta2P() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta2P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta2P, value)
			End Set
		End Property

		<XmlAttribute("NotaProposta2PDescricao")> _
		Public Property NotaProposta2PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta2PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta2PDescricao, value)
			End Set
		End Property

		<XmlAttribute("NotaProposta2PFantasia")> _
		Public Property NotaProposta2PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta2PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta2PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False.
		''' </summary>
		<XmlAttribute("NotaProposta2PPositiva")> _
		Public Property NotaProposta2PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta2PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaProposta2PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL; True on a NULL column stores False.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaProposta2PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta2PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta2PPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaProposta2PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaProposta2PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Third NotaProposta group of properties.
		''' </summary>
		<XmlAttribute("NotaProposta3P")> _
		Public Property NotaProposta3P() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta3P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta3P, value)
			End Set
		End Property

		<XmlAttribute("NotaProposta3PDescricao")> _
		Public Property NotaProposta3PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta3PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta3PDescricao, value)
			End Set
		End Property

		<XmlAttribute("NotaProposta3PFantasia")> _
		Public Property NotaProposta3PFantasia() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaProposta3PFantasia)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaProposta3PFantasia, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False.
		''' </summary>
		<XmlAttribute("NotaProposta3PPositiva")> _
		Public Property NotaProposta3PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta3PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaProposta3PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Companion for index 30, the last boolean column in the table.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaProposta3PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta3PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaProposta3PPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaProposta3PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaProposta3PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The Sintese strings, one per number, have no HasValue companions because String can
		''' already be Nothing.
		''' </summary>
		<XmlAttribute("Sintese1Periodo")> _
		Public Property Sintese1Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sintese1Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sintese1Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Passed through as stored, like the other string columns.
		''' </summary>
		<XmlAttribute("Sintese2Periodo")> _
		Public Property Sintese2Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sintese2Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sintese2Periodo, value)
			End Set
		End Property

		''' <summary>
		''' The last instance property; it reads index 33, the final column.
		''' </summary>
		<XmlAttribute("Sintese3Periodo")> _
		Public Property Sintese3Periodo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sintese3Periodo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sintese3Periodo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These typed column accessors return the column object by position, not by name, so each
		''' index must equal the position at which GetTableSchema added that column. Every getter
		''' goes through Schema, so it can trigger the build on first use.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaMatriculaNotasIntercalaresColumn() As TableSchema.TableColumn
			Get
				' Index 0 is the first column added, the primary key.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea1PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea3PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaColumn() As TableSchema.TableColumn
			Get
				' Index 4 matches the fifth Add call, FK_LinhaMatricula.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				' Index 6 is the DateTime column added just before the Nota groups.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PPositivaColumn() As TableSchema.TableColumn
			Get
				' Index 10 is 7 + 4 × 0 + 3, the boolean that closes the first Nota group.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PPositivaColumn() As TableSchema.TableColumn
			Get
				' Index 18 is 7 + 4 × 2 + 3, the last Nota column.
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta1PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta1PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta1PPositivaColumn() As TableSchema.TableColumn
			Get
				' Index 22 is 19 + 4 × 0 + 3, the boolean of the first NotaProposta group.
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta2PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta2PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta2PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta3PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta3PFantasiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property NotaProposta3PPositivaColumn() As TableSchema.TableColumn
			Get
				' Index 30 is 19 + 4 × 2 + 3, the last column of the NotaProposta groups.
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property Sintese1PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property Sintese2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property Sintese3PeriodoColumn() As TableSchema.TableColumn
			Get
				' Index 33 is the highest index; the collection holds 34 columns once the build
				' finishes.
				Return Schema.Columns(33)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by every instance property and accepted by the
		''' by-parameter constructor. The values keep the database casing, such as "PK_" and "FK_",
		''' while the field names use "Pk_" and "Fk_".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member variable;
			''' x is not read anywhere in this file.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Shared String fields rather than constants. Each value must equal the
			''' ColumnName given in GetTableSchema, because the properties look columns up by these
			''' strings.
			''' </summary>
			Public Shared Pk_LinhaMatriculaNotasIntercalares As String = "PK_LinhaMatriculaNotasIntercalares"
			Public Shared Fk_Alinea1Periodo As String = "FK_Alinea1Periodo"
			Public Shared Fk_Alinea2Periodo As String = "FK_Alinea2Periodo"
			Public Shared Fk_Alinea3Periodo As String = "FK_Alinea3Periodo"
			Public Shared Fk_LinhaMatricula As String = "FK_LinhaMatricula"
			Public Shared ModifiedBy As String = "ModifiedBy"
			''' <summary>
			''' Used by ModifiedOn and ModifiedOnHasValue, the only DateTime lookups in the class.
			''' </summary>
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Nota1P As String = "Nota1P"
			Public Shared Nota1PDescricao As String = "Nota1PDescricao"
			Public Shared Nota1PFantasia As String = "Nota1PFantasia"
			''' <summary>
			''' The boolean column names all end in Positiva; they are the six columns read through
			''' Nullable(Of Boolean).
			''' </summary>
			Public Shared Nota1PPositiva As String = "Nota1PPositiva"
			Public Shared Nota2P As String = "Nota2P"
			Public Shared Nota2PDescricao As String = "Nota2PDescricao"
			Public Shared Nota2PFantasia As String = "Nota2PFantasia"
			Public Shared Nota2PPositiva As String = "Nota2PPositiva"
			Public Shared Nota3P As String = "Nota3P"
			Public Shared Nota3PDescricao As String = "Nota3PDescricao"
			Public Shared Nota3PFantasia As String = "Nota3PFantasia"
			Public Shared Nota3PPositiva As String = "Nota3PPositiva"
			Public Shared NotaProposta1P As String = "NotaProposta1P"
			Public Shared NotaProposta1PDescricao As String = "NotaProposta1PDescricao"
			Public Shared NotaProposta1PFantasia As String = "NotaProposta1PFantasia"
			Public Shared NotaProposta1PPositiva As String = "NotaProposta1PPositiva"
			Public Shared NotaProposta2P As String = "NotaProposta2P"
			Public Shared NotaProposta2PDescricao As String = "NotaProposta2PDescricao"
			Public Shared NotaProposta2PFantasia As String = "NotaProposta2PFantasia"
			Public Shared NotaProposta2PPositiva As String = "NotaProposta2PPositiva"
			Public Shared NotaProposta3P As String = "NotaProposta3P"
			Public Shared NotaProposta3PDescricao As String = "NotaProposta3PDescricao"
			Public Shared NotaProposta3PFantasia As String = "NotaProposta3PFantasia"
			Public Shared NotaProposta3PPositiva As String = "NotaProposta3PPositiva"
			''' <summary>
			''' The last three names match indexes 31 to 33 in the schema build.
			''' </summary>
			Public Shared Sintese1Periodo As String = "Sintese1Periodo"
			Public Shared Sintese2Periodo As String = "Sintese2Periodo"
			Public Shared Sintese3Periodo As String = "Sintese3Periodo"
		End Structure
#End Region
	End Class
End Namespace
