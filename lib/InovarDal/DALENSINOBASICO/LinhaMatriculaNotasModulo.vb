Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatriculaNotasModulos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatriculaNotasModulo
		Inherits ActiveRecord(Of LinhaMatriculaNotasModulo)

#Region ".ctors and Default Settings"
		Public Sub New()
			' The table schema is built before defaults are applied, because SetDefaults works
			' from the column list that GetTableSchema registers; after the defaults are set,
			' MarkNew flags the record as not yet stored.
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, no defaults are applied at all: the columns keep
		''' whatever ActiveRecord starts them with. This differs from the parameterless constructor,
		''' which always runs SetDefaults. When it is True, ForceDefaults is used instead of
		''' SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column/value constructors, so the default-setting
		''' step is chosen in one place.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set first and then overwritten by whatever LoadByKey reads for the given
		''' primary key value. Unlike the first two constructors, this one does not call MarkNew, so
		''' the record's new or loaded state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be the database column name, so the strings in the Columns structure are
		''' the safe values to pass. For example, Columns.Fk_LinhaMatriculaModulo gives
		''' "FK_LinhaMatriculaModulo".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this, but the actual build in GetTableSchema runs only while
		''' IsSchemaInitialized is False, so repeated construction does not rebuild or re-register
		''' the schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Any static member that reads Schema builds it on demand when BaseSchema is still
		''' Nothing, so CreateQuery and the typed column properties work before any instance has
		''' been constructed.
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
		''' The order of the Columns.Add calls fixes each column's index. The typed column
		''' properties further down read Schema.Columns(0) through Schema.Columns(16) by that index,
		''' so inserting or reordering a column here means renumbering those properties as well.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used to register the schema at the end
				' of this method. Otherwise queries would target one provider while the schema is
				' stored under another.
				Dim schema As New TableSchema.Table("M_LinhaMatriculaNotasModulos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0: the primary key. It is auto-increment and not nullable, so the database
				' supplies its value when a new record is inserted.
				Dim colvarPk_LinhaMatriculaNotaModulo As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatriculaNotaModulo.ColumnName = "PK_LinhaMatriculaNotaModulo"
				colvarPk_LinhaMatriculaNotaModulo.DataType = DbType.Int32
				colvarPk_LinhaMatriculaNotaModulo.MaxLength = 0
				colvarPk_LinhaMatriculaNotaModulo.AutoIncrement = True
				colvarPk_LinhaMatriculaNotaModulo.IsNullable = False
				colvarPk_LinhaMatriculaNotaModulo.IsPrimaryKey = True
				colvarPk_LinhaMatriculaNotaModulo.IsForeignKey = False
				colvarPk_LinhaMatriculaNotaModulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatriculaNotaModulo)

				' Index 1. This column and the six integer columns that follow it (indexes 2 to 7)
				' are nullable Int32. Their NULL state is what the paired HasValue properties read
				' and write.
				Dim colvarFk_Alinea1Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea1Periodo.ColumnName = "FK_Alinea1Periodo"
				colvarFk_Alinea1Periodo.DataType = DbType.Int32
				colvarFk_Alinea1Periodo.MaxLength = 0
				colvarFk_Alinea1Periodo.AutoIncrement = False
				colvarFk_Alinea1Periodo.IsNullable = True
				colvarFk_Alinea1Periodo.IsPrimaryKey = False
				colvarFk_Alinea1Periodo.IsForeignKey = False
				colvarFk_Alinea1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea1Periodo)

				' Index 2. Same shape as index 1.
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

				' Index 3. Same shape as index 1.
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

				' Index 4. Nullable Int32, read through a property that turns NULL into 0.
				Dim colvarFk_AvaliacaoQuantitativaQualitativa1Periodo As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoQuantitativaQualitativa1Periodo.ColumnName = "FK_AvaliacaoQuantitativaQualitativa1Periodo"
				colvarFk_AvaliacaoQuantitativaQualitativa1Periodo.DataType = DbType.Int32
				colvarFk_AvaliacaoQuantitativaQualitativa1Periodo.MaxLength = 0
				colvarFk_AvaliacaoQuantitativaQualitativa1Periodo.AutoIncrement = False
				colvarFk_AvaliacaoQuantitativaQualitativa1Periodo.IsNullable = True
				colvarFk_AvaliacaoQuantitativaQualitativa1Periodo.IsPrimaryKey = False
				colvarFk_AvaliacaoQuantitativaQualitativa1Periodo.IsForeignKey = False
				colvarFk_AvaliacaoQuantitativaQualitativa1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_AvaliacaoQuantitativaQualitativa1Periodo)

				' Index 5. Same shape as index 4.
				Dim colvarFk_AvaliacaoQuantitativaQualitativa2Periodo As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoQuantitativaQualitativa2Periodo.ColumnName = "FK_AvaliacaoQuantitativaQualitativa2Periodo"
				colvarFk_AvaliacaoQuantitativaQualitativa2Periodo.DataType = DbType.Int32
				colvarFk_AvaliacaoQuantitativaQualitativa2Periodo.MaxLength = 0
				colvarFk_AvaliacaoQuantitativaQualitativa2Periodo.AutoIncrement = False
				colvarFk_AvaliacaoQuantitativaQualitativa2Periodo.IsNullable = True
				colvarFk_AvaliacaoQuantitativaQualitativa2Periodo.IsPrimaryKey = False
				colvarFk_AvaliacaoQuantitativaQualitativa2Periodo.IsForeignKey = False
				colvarFk_AvaliacaoQuantitativaQualitativa2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_AvaliacaoQuantitativaQualitativa2Periodo)

				' Index 6. Same shape as index 4.
				Dim colvarFk_AvaliacaoQuantitativaQualitativa3Periodo As New TableSchema.TableColumn(schema)
				colvarFk_AvaliacaoQuantitativaQualitativa3Periodo.ColumnName = "FK_AvaliacaoQuantitativaQualitativa3Periodo"
				colvarFk_AvaliacaoQuantitativaQualitativa3Periodo.DataType = DbType.Int32
				colvarFk_AvaliacaoQuantitativaQualitativa3Periodo.MaxLength = 0
				colvarFk_AvaliacaoQuantitativaQualitativa3Periodo.AutoIncrement = False
				colvarFk_AvaliacaoQuantitativaQualitativa3Periodo.IsNullable = True
				colvarFk_AvaliacaoQuantitativaQualitativa3Periodo.IsPrimaryKey = False
				colvarFk_AvaliacaoQuantitativaQualitativa3Periodo.IsForeignKey = False
				colvarFk_AvaliacaoQuantitativaQualitativa3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_AvaliacaoQuantitativaQualitativa3Periodo)

				' Index 7, the last integer column before the three-column groups.
				Dim colvarFk_LinhaMatriculaModulo As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaModulo.ColumnName = "FK_LinhaMatriculaModulo"
				colvarFk_LinhaMatriculaModulo.DataType = DbType.Int32
				colvarFk_LinhaMatriculaModulo.MaxLength = 0
				colvarFk_LinhaMatriculaModulo.AutoIncrement = False
				colvarFk_LinhaMatriculaModulo.IsNullable = True
				colvarFk_LinhaMatriculaModulo.IsPrimaryKey = False
				colvarFk_LinhaMatriculaModulo.IsForeignKey = False
				colvarFk_LinhaMatriculaModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaModulo)

				' Index 8 starts three groups of three columns: a string, a second string, and a
				' nullable Boolean. The groups for 2P and 3P follow at indexes 11 and 14.
				' MaxLength 0 means no length is recorded in the schema for these strings.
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

				' Index 10. The nullable Boolean of the first group. Its property reports NULL as
				' False.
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

				' Index 11. Second group, same layout as indexes 8 to 10.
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

				' Index 13. Nullable Boolean of the second group.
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

				' Index 14. Third group, same layout.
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

				' Index 16, the last column. Nota3PPositivaColumn reads it by this index.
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

				' BaseSchema is assigned before the schema is registered with the provider, so any
				' later Schema access returns this same instance instead of building it again.
				BaseSchema = schema
				' Registers the schema under the table name with the same provider that was passed
				' to the table constructor above.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_LinhaMatriculaNotasModulos", schema)
			End If
		End Sub

		''' <summary>
		''' Going through the Schema property means the table definition is built on demand if
		''' nothing has touched the class yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer with no NULL handling. That matches the column being
		''' declared not nullable in the schema.
		''' </summary>
		<XmlAttribute("Pk_LinhaMatriculaNotaModulo")> _
		Public Property Pk_LinhaMatriculaNotaModulo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaNotaModulo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatriculaNotaModulo, value)
			End Set
		End Property

		''' <summary>
		''' The getter maps a NULL column to 0, so from this property alone a stored 0 and a NULL
		''' look the same; use Fk_Alinea1PeriodoHasValue to tell them apart. The setter always
		''' stores a non-null value.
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
				SetColumnValue(Columns.Fk_Alinea1Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True only writes 0 when the column is currently NULL,
		''' so an existing value is kept. For example, 5 stays 5, and NULL becomes 0. XmlIgnore
		''' keeps this flag out of XML, so serialized output carries only the 0-for-NULL value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_Alinea1PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_Alinea1Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Alinea1Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as Fk_Alinea1Periodo. Check Fk_Alinea2PeriodoHasValue before
		''' treating 0 as a stored value.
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
		''' Same rules as Fk_Alinea1PeriodoHasValue: False clears the column to NULL, and True fills
		''' in 0 only when the column is NULL.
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
		''' NULL reads as 0. The setter cannot store NULL, so Fk_Alinea3PeriodoHasValue = False is
		''' the only way to clear the column.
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
		''' True leaves a non-null value unchanged. False always writes NULL, whatever the column
		''' held.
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
		''' NULL reads as 0, as for the other nullable integer columns.
		''' </summary>
		<XmlAttribute("Fk_AvaliacaoQuantitativaQualitativa1Periodo")> _
		Public Property Fk_AvaliacaoQuantitativaQualitativa1Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag: its getter is the only way to see a NULL behind the 0 that the value
		''' property returns.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoQuantitativaQualitativa1PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa1Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Assigning any Integer, including 0, makes the column non-null.
		''' </summary>
		<XmlAttribute("Fk_AvaliacaoQuantitativaQualitativa2Periodo")> _
		Public Property Fk_AvaliacaoQuantitativaQualitativa2Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Clearing sets NULL. Setting True on a NULL column stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoQuantitativaQualitativa2PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa2Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, the same as for columns at indexes 1 to 5.
		''' </summary>
		<XmlAttribute("Fk_AvaliacaoQuantitativaQualitativa3Periodo")> _
		Public Property Fk_AvaliacaoQuantitativaQualitativa3Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-fill rules as the other HasValue properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoQuantitativaQualitativa3PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo)
				If Not value Then
					SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AvaliacaoQuantitativaQualitativa3Periodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Code that filters or joins on this value should check
		''' Fk_LinhaMatriculaModuloHasValue first, so that a missing value is not treated as 0.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatriculaModulo")> _
		Public Property Fk_LinhaMatriculaModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaModulo, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to NULL. True on a NULL column writes 0 and otherwise keeps the
		''' current value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaModulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns need no HasValue companion: a NULL column is returned as Nothing and
		''' Nothing can be assigned back, so NULL survives a round trip through this property.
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

		''' <summary>
		''' Passes the column value through unchanged, with no conversion for NULL.
		''' </summary>
		<XmlAttribute("Nota1PDescricao")> _
		Public Property Nota1PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' The getter reports a NULL column as False, so False does not prove a stored value;
		''' Nota1PPositivaHasValue separates the two cases. The setter always stores True or False,
		''' never NULL.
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
		''' Setting False writes NULL. Setting True writes False only when the column is NULL and
		''' leaves an existing True or False as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota1PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota1PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota1PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Passes NULL through as Nothing, like Nota1P.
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

		''' <summary>
		''' Passes NULL through as Nothing, like Nota1PDescricao.
		''' </summary>
		<XmlAttribute("Nota2PDescricao")> _
		Public Property Nota2PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so check Nota2PPositivaHasValue when NULL and False must be told
		''' apart.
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
		''' Same rules as Nota1PPositivaHasValue: False clears the column, and True fills in False
		''' only for a NULL column.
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
		''' Passes NULL through as Nothing.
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

		''' <summary>
		''' Passes NULL through as Nothing.
		''' </summary>
		<XmlAttribute("Nota3PDescricao")> _
		Public Property Nota3PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. Assigning either Boolean value makes the column non-null.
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
		''' False writes NULL. True on a NULL column writes False. The flag is not written to XML
		''' because of XmlIgnore.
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
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property returns a column by its position in the schema. The positions
		''' are those given by the Add order in GetTableSchema, and each read goes through Schema,
		''' so the table is built on demand if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaMatriculaNotaModuloColumn() As TableSchema.TableColumn
			Get
				' Position 0 is the primary key column, the first one added.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea1PeriodoColumn() As TableSchema.TableColumn
			Get
				' Position 1, the second column added.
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

		Public Shared ReadOnly Property Fk_AvaliacaoQuantitativaQualitativa1PeriodoColumn() As TableSchema.TableColumn
			Get
				' Position 4, the first of the three AvaliacaoQuantitativaQualitativa columns.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoQuantitativaQualitativa2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AvaliacaoQuantitativaQualitativa3PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaModuloColumn() As TableSchema.TableColumn
			Get
				' Position 7, the last integer column added.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PColumn() As TableSchema.TableColumn
			Get
				' Position 8 starts the Nota1P group, which runs from 8 to 10.
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PColumn() As TableSchema.TableColumn
			Get
				' Position 11 starts the Nota2P group, which runs from 11 to 13.
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PColumn() As TableSchema.TableColumn
			Get
				' Position 14 starts the Nota3P group, which runs from 14 to 16.
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PPositivaColumn() As TableSchema.TableColumn
			Get
				' Position 16 is the last column added. An index past 16 would fall outside the
				' column collection.
				Return Schema.Columns(16)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings. Every property getter and setter
		''' above passes these names to GetColumnValue and SetColumnValue, so each string must stay
		''' equal to the ColumnName given for that column in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member variable. This
			''' field satisfies that rule and is not used anywhere in the class.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Public Shared fields, not constants, so they can be reassigned at run
			''' time. Changing one would redirect every property that reads or writes that column.
			''' </summary>
			Public Shared Pk_LinhaMatriculaNotaModulo As String = "PK_LinhaMatriculaNotaModulo"
			Public Shared Fk_Alinea1Periodo As String = "FK_Alinea1Periodo"
			Public Shared Fk_Alinea2Periodo As String = "FK_Alinea2Periodo"
			Public Shared Fk_Alinea3Periodo As String = "FK_Alinea3Periodo"
			Public Shared Fk_AvaliacaoQuantitativaQualitativa1Periodo As String = "FK_AvaliacaoQuantitativaQualitativa1Periodo"
			Public Shared Fk_AvaliacaoQuantitativaQualitativa2Periodo As String = "FK_AvaliacaoQuantitativaQualitativa2Periodo"
			Public Shared Fk_AvaliacaoQuantitativaQualitativa3Periodo As String = "FK_AvaliacaoQuantitativaQualitativa3Periodo"
			Public Shared Fk_LinhaMatriculaModulo As String = "FK_LinhaMatriculaModulo"
			Public Shared Nota1P As String = "Nota1P"
			Public Shared Nota1PDescricao As String = "Nota1PDescricao"
			''' <summary>
			''' Note the naming: the Boolean column of each three-column group ends in "Positiva",
			''' and these names have no "FK_" or "PK_" prefix.
			''' </summary>
			Public Shared Nota1PPositiva As String = "Nota1PPositiva"
			Public Shared Nota2P As String = "Nota2P"
			Public Shared Nota2PDescricao As String = "Nota2PDescricao"
			Public Shared Nota2PPositiva As String = "Nota2PPositiva"
			Public Shared Nota3P As String = "Nota3P"
			Public Shared Nota3PDescricao As String = "Nota3PDescricao"
			''' <summary>
			''' The last name, matching the column at schema position 16.
			''' </summary>
			Public Shared Nota3PPositiva As String = "Nota3PPositiva"
		End Structure
#End Region
	End Class
End Namespace
