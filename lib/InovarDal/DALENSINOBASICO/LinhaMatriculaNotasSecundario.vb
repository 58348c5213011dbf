Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_LinhaMatriculaNotasSecundarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhaMatriculaNotasSecundario
		Inherits ActiveRecord(Of LinhaMatriculaNotasSecundario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank row for insertion: the table schema is ensured first so column metadata
		''' exists, SetDefaults fills the column defaults, and MarkNew flags the record so a later
		''' save inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, SetDefaults is not called here; column defaults
		''' are applied through ForceDefaults only when useDatabaseDefaults is True, so passing
		''' False leaves the columns unset before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper kept so every constructor that wants defaults goes through one call after
		''' SetSQLProps.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key; the schema must be registered before LoadByKey
		''' runs, which is why SetSQLProps comes first. MarkNew is not called, so whether the record
		''' counts as new depends on what LoadByKey finds.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row matching a single column/value pair; columnName should be one of the
		''' database names held in the Columns structure, such as "FK_LinhaMatriculaNotas".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema accessor route through here; the real work, guarded
		''' against repeats, is in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema on first access, so shared members such as the typed column
		''' properties and CreateQuery work even before any instance has been constructed.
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
		''' Builds the column metadata for M_LinhaMatriculaNotasSecundarios once and registers it
		''' with the provider. The order of the Columns.Add calls fixes each column's position, and
		''' the typed column properties below read columns by those positions, so adding, removing
		''' or reordering a column here means renumbering those indexes too.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' Guard so repeated constructor calls reuse the schema already built rather than
			' rebuilding and re-registering it.
			If Not IsSchemaInitialized Then
				' The provider name must match the one used for AddSchema at the end of this
				' method, or the table would be described through one provider and registered with
				' another.
				Dim schema As New TableSchema.Table("M_LinhaMatriculaNotasSecundarios", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Position 0: the identity primary key, declared AutoIncrement, so the value comes
				' from the database on insert and is not supplied by the caller.
				Dim colvarPk_LinhaMatriculaNotasSecundario As New TableSchema.TableColumn(schema)
				colvarPk_LinhaMatriculaNotasSecundario.ColumnName = "PK_LinhaMatriculaNotasSecundario"
				colvarPk_LinhaMatriculaNotasSecundario.DataType = DbType.Int32
				colvarPk_LinhaMatriculaNotasSecundario.MaxLength = 0
				colvarPk_LinhaMatriculaNotasSecundario.AutoIncrement = True
				colvarPk_LinhaMatriculaNotasSecundario.IsNullable = False
				colvarPk_LinhaMatriculaNotasSecundario.IsPrimaryKey = True
				colvarPk_LinhaMatriculaNotasSecundario.IsForeignKey = False
				colvarPk_LinhaMatriculaNotasSecundario.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhaMatriculaNotasSecundario)

				' Position 1: a nullable integer that is not marked as a foreign key in this
				' schema; a null here is what Fk_AvaliacaoHasValue reports as False.
				Dim colvarFk_Avaliacao As New TableSchema.TableColumn(schema)
				colvarFk_Avaliacao.ColumnName = "FK_Avaliacao"
				colvarFk_Avaliacao.DataType = DbType.Int32
				colvarFk_Avaliacao.MaxLength = 0
				colvarFk_Avaliacao.AutoIncrement = False
				colvarFk_Avaliacao.IsNullable = True
				colvarFk_Avaliacao.IsPrimaryKey = False
				colvarFk_Avaliacao.IsForeignKey = False
				colvarFk_Avaliacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_Avaliacao)

				' Position 2: nullable integer, declared the same way as FK_Avaliacao.
				Dim colvarFk_LinhaMatriculaNotas As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaNotas.ColumnName = "FK_LinhaMatriculaNotas"
				colvarFk_LinhaMatriculaNotas.DataType = DbType.Int32
				colvarFk_LinhaMatriculaNotas.MaxLength = 0
				colvarFk_LinhaMatriculaNotas.AutoIncrement = False
				colvarFk_LinhaMatriculaNotas.IsNullable = True
				colvarFk_LinhaMatriculaNotas.IsPrimaryKey = False
				colvarFk_LinhaMatriculaNotas.IsForeignKey = False
				colvarFk_LinhaMatriculaNotas.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaNotas)

				' Position 3: the first of the text columns. MaxLength is 0 here, as on every
				' column in this schema, so no length limit is recorded in the metadata.
				Dim colvarNotaCF As New TableSchema.TableColumn(schema)
				colvarNotaCF.ColumnName = "NotaCF"
				colvarNotaCF.DataType = DbType.String
				colvarNotaCF.MaxLength = 0
				colvarNotaCF.AutoIncrement = False
				colvarNotaCF.IsNullable = True
				colvarNotaCF.IsPrimaryKey = False
				colvarNotaCF.IsForeignKey = False
				colvarNotaCF.IsReadOnly = False
				schema.Columns.Add(colvarNotaCF)

				' Positions 4 to 9 are six nullable string columns, in two groups of three (CE1
				' then CE2), each group holding Externo, Pontos and PontosExterno in that order.
				Dim colvarNota_CE1_Externo As New TableSchema.TableColumn(schema)
				colvarNota_CE1_Externo.ColumnName = "Nota_CE1_Externo"
				colvarNota_CE1_Externo.DataType = DbType.String
				colvarNota_CE1_Externo.MaxLength = 0
				colvarNota_CE1_Externo.AutoIncrement = False
				colvarNota_CE1_Externo.IsNullable = True
				colvarNota_CE1_Externo.IsPrimaryKey = False
				colvarNota_CE1_Externo.IsForeignKey = False
				colvarNota_CE1_Externo.IsReadOnly = False
				schema.Columns.Add(colvarNota_CE1_Externo)

				Dim colvarNota_CE1_Pontos As New TableSchema.TableColumn(schema)
				colvarNota_CE1_Pontos.ColumnName = "Nota_CE1_Pontos"
				colvarNota_CE1_Pontos.DataType = DbType.String
				colvarNota_CE1_Pontos.MaxLength = 0
				colvarNota_CE1_Pontos.AutoIncrement = False
				colvarNota_CE1_Pontos.IsNullable = True
				colvarNota_CE1_Pontos.IsPrimaryKey = False
				colvarNota_CE1_Pontos.IsForeignKey = False
				colvarNota_CE1_Pontos.IsReadOnly = False
				schema.Columns.Add(colvarNota_CE1_Pontos)

				Dim colvarNota_CE1_PontosExterno As New TableSchema.TableColumn(schema)
				colvarNota_CE1_PontosExterno.ColumnName = "Nota_CE1_PontosExterno"
				colvarNota_CE1_PontosExterno.DataType = DbType.String
				colvarNota_CE1_PontosExterno.MaxLength = 0
				colvarNota_CE1_PontosExterno.AutoIncrement = False
				colvarNota_CE1_PontosExterno.IsNullable = True
				colvarNota_CE1_PontosExterno.IsPrimaryKey = False
				colvarNota_CE1_PontosExterno.IsForeignKey = False
				colvarNota_CE1_PontosExterno.IsReadOnly = False
				schema.Columns.Add(colvarNota_CE1_PontosExterno)

				Dim colvarNota_CE2_Externo As New TableSchema.TableColumn(schema)
				colvarNota_CE2_Externo.ColumnName = "Nota_CE2_Externo"
				colvarNota_CE2_Externo.DataType = DbType.String
				colvarNota_CE2_Externo.MaxLength = 0
				colvarNota_CE2_Externo.AutoIncrement = False
				colvarNota_CE2_Externo.IsNullable = True
				colvarNota_CE2_Externo.IsPrimaryKey = False
				colvarNota_CE2_Externo.IsForeignKey = False
				colvarNota_CE2_Externo.IsReadOnly = False
				schema.Columns.Add(colvarNota_CE2_Externo)

				Dim colvarNota_CE2_Pontos As New TableSchema.TableColumn(schema)
				colvarNota_CE2_Pontos.ColumnName = "Nota_CE2_Pontos"
				colvarNota_CE2_Pontos.DataType = DbType.String
				colvarNota_CE2_Pontos.MaxLength = 0
				colvarNota_CE2_Pontos.AutoIncrement = False
				colvarNota_CE2_Pontos.IsNullable = True
				colvarNota_CE2_Pontos.IsPrimaryKey = False
				colvarNota_CE2_Pontos.IsForeignKey = False
				colvarNota_CE2_Pontos.IsReadOnly = False
				schema.Columns.Add(colvarNota_CE2_Pontos)

				Dim colvarNota_CE2_PontosExterno As New TableSchema.TableColumn(schema)
				colvarNota_CE2_PontosExterno.ColumnName = "Nota_CE2_PontosExterno"
				colvarNota_CE2_PontosExterno.DataType = DbType.String
				colvarNota_CE2_PontosExterno.MaxLength = 0
				colvarNota_CE2_PontosExterno.AutoIncrement = False
				colvarNota_CE2_PontosExterno.IsNullable = True
				colvarNota_CE2_PontosExterno.IsPrimaryKey = False
				colvarNota_CE2_PontosExterno.IsForeignKey = False
				colvarNota_CE2_PontosExterno.IsReadOnly = False
				schema.Columns.Add(colvarNota_CE2_PontosExterno)

				' Position 10 is declared Int32, unlike its neighbours at positions 11 and 12,
				' which are strings; the Nota_Ce_1_1 property therefore exposes an Integer
				' together with a HasValue companion.
				Dim colvarNota_Ce_1_1 As New TableSchema.TableColumn(schema)
				colvarNota_Ce_1_1.ColumnName = "Nota_Ce_1_1"
				colvarNota_Ce_1_1.DataType = DbType.Int32
				colvarNota_Ce_1_1.MaxLength = 0
				colvarNota_Ce_1_1.AutoIncrement = False
				colvarNota_Ce_1_1.IsNullable = True
				colvarNota_Ce_1_1.IsPrimaryKey = False
				colvarNota_Ce_1_1.IsForeignKey = False
				colvarNota_Ce_1_1.IsReadOnly = False
				schema.Columns.Add(colvarNota_Ce_1_1)

				Dim colvarNota_Ce_1_2 As New TableSchema.TableColumn(schema)
				colvarNota_Ce_1_2.ColumnName = "Nota_Ce_1_2"
				colvarNota_Ce_1_2.DataType = DbType.String
				colvarNota_Ce_1_2.MaxLength = 0
				colvarNota_Ce_1_2.AutoIncrement = False
				colvarNota_Ce_1_2.IsNullable = True
				colvarNota_Ce_1_2.IsPrimaryKey = False
				colvarNota_Ce_1_2.IsForeignKey = False
				colvarNota_Ce_1_2.IsReadOnly = False
				schema.Columns.Add(colvarNota_Ce_1_2)

				Dim colvarNota_Ce_2 As New TableSchema.TableColumn(schema)
				colvarNota_Ce_2.ColumnName = "Nota_Ce_2"
				colvarNota_Ce_2.DataType = DbType.String
				colvarNota_Ce_2.MaxLength = 0
				colvarNota_Ce_2.AutoIncrement = False
				colvarNota_Ce_2.IsNullable = True
				colvarNota_Ce_2.IsPrimaryKey = False
				colvarNota_Ce_2.IsForeignKey = False
				colvarNota_Ce_2.IsReadOnly = False
				schema.Columns.Add(colvarNota_Ce_2)

				' Position 13: string column.
				Dim colvarNota_Cfd As New TableSchema.TableColumn(schema)
				colvarNota_Cfd.ColumnName = "Nota_Cfd"
				colvarNota_Cfd.DataType = DbType.String
				colvarNota_Cfd.MaxLength = 0
				colvarNota_Cfd.AutoIncrement = False
				colvarNota_Cfd.IsNullable = True
				colvarNota_Cfd.IsPrimaryKey = False
				colvarNota_Cfd.IsForeignKey = False
				colvarNota_Cfd.IsReadOnly = False
				schema.Columns.Add(colvarNota_Cfd)

				' Position 14: another Int32 column among the grade columns, exposed as Integer
				' with a HasValue companion.
				Dim colvarNota_Cif As New TableSchema.TableColumn(schema)
				colvarNota_Cif.ColumnName = "Nota_Cif"
				colvarNota_Cif.DataType = DbType.Int32
				colvarNota_Cif.MaxLength = 0
				colvarNota_Cif.AutoIncrement = False
				colvarNota_Cif.IsNullable = True
				colvarNota_Cif.IsPrimaryKey = False
				colvarNota_Cif.IsForeignKey = False
				colvarNota_Cif.IsReadOnly = False
				schema.Columns.Add(colvarNota_Cif)

				' Positions 15 to 17 are nullable booleans; their properties read a database null
				' as False.
				Dim colvarTemRegistoExame As New TableSchema.TableColumn(schema)
				colvarTemRegistoExame.ColumnName = "TemRegistoExame"
				colvarTemRegistoExame.DataType = DbType.Boolean
				colvarTemRegistoExame.MaxLength = 0
				colvarTemRegistoExame.AutoIncrement = False
				colvarTemRegistoExame.IsNullable = True
				colvarTemRegistoExame.IsPrimaryKey = False
				colvarTemRegistoExame.IsForeignKey = False
				colvarTemRegistoExame.IsReadOnly = False
				schema.Columns.Add(colvarTemRegistoExame)

				Dim colvarFaltou1Fase As New TableSchema.TableColumn(schema)
				colvarFaltou1Fase.ColumnName = "Faltou1Fase"
				colvarFaltou1Fase.DataType = DbType.Boolean
				colvarFaltou1Fase.MaxLength = 0
				colvarFaltou1Fase.AutoIncrement = False
				colvarFaltou1Fase.IsNullable = True
				colvarFaltou1Fase.IsPrimaryKey = False
				colvarFaltou1Fase.IsForeignKey = False
				colvarFaltou1Fase.IsReadOnly = False
				schema.Columns.Add(colvarFaltou1Fase)

				Dim colvarFaltou2Fase As New TableSchema.TableColumn(schema)
				colvarFaltou2Fase.ColumnName = "Faltou2Fase"
				colvarFaltou2Fase.DataType = DbType.Boolean
				colvarFaltou2Fase.MaxLength = 0
				colvarFaltou2Fase.AutoIncrement = False
				colvarFaltou2Fase.IsNullable = True
				colvarFaltou2Fase.IsPrimaryKey = False
				colvarFaltou2Fase.IsForeignKey = False
				colvarFaltou2Fase.IsReadOnly = False
				schema.Columns.Add(colvarFaltou2Fase)

				' BaseSchema is assigned before the provider registration, so the Schema accessor
				' returns this object from now on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_LinhaMatriculaNotasSecundarios", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema; going through Schema makes sure the schema
		''' is built before the query is created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Non-nullable primary key column, so it is read directly as an Integer with no null
		''' handling and no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_LinhaMatriculaNotasSecundario")> _
		Public Property Pk_LinhaMatriculaNotasSecundario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhaMatriculaNotasSecundario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhaMatriculaNotasSecundario, value)
			End Set
		End Property

		''' <summary>
		''' Reads the nullable column and returns 0 for a database null, so a stored 0 and a null
		''' read the same way; use Fk_AvaliacaoHasValue to tell them apart. Writing any Integer
		''' makes the column non-null.
		''' </summary>
		<XmlAttribute("Fk_Avaliacao")> _
		Public Property Fk_Avaliacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Avaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so after an XmlSerializer round trip only the Fk_Avaliacao attribute
		''' survives: a null comes back as 0 and is then non-null. Setting False stores a database
		''' null. Setting True on a null column stores 0. Setting True on a column that already
		''' holds a value leaves it unchanged, so 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Avaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_Avaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Avaliacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 reading as Fk_Avaliacao; check Fk_LinhaMatriculaNotasHasValue before
		''' treating 0 as a real reference.
		''' </summary>
		<XmlAttribute("Fk_LinhaMatriculaNotas")> _
		Public Property Fk_LinhaMatriculaNotas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaNotas, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as Fk_AvaliacaoHasValue: False clears to null, True on a null column stores
		''' 0, True on a set column changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaNotasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNotas)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaNotas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaNotas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' The string columns have no HasValue companion; the getter hands back whatever
		''' GetColumnValue yields for the column, and the setter passes the value through without
		''' conversion or validation.
		''' </summary>
		<XmlAttribute("NotaCF")> _
		Public Property NotaCF() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaCF)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaCF, value)
			End Set
		End Property

		''' <summary>
		''' Pass-through string accessor for the column at position 4.
		''' </summary>
		<XmlAttribute("Nota_CE1_Externo")> _
		Public Property Nota_CE1_Externo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_CE1_Externo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_CE1_Externo, value)
			End Set
		End Property

		''' <summary>
		''' Pass-through string accessor for position 5.
		''' </summary>
		<XmlAttribute("Nota_CE1_Pontos")> _
		Public Property Nota_CE1_Pontos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_CE1_Pontos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_CE1_Pontos, value)
			End Set
		End Property

		''' <summary>
		''' Pass-through string accessor for position 6.
		''' </summary>
		<XmlAttribute("Nota_CE1_PontosExterno")> _
		Public Property Nota_CE1_PontosExterno() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_CE1_PontosExterno)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_CE1_PontosExterno, value)
			End Set
		End Property

		''' <summary>
		''' Pass-through string accessor for position 7, the CE2 counterpart of Nota_CE1_Externo.
		''' </summary>
		<XmlAttribute("Nota_CE2_Externo")> _
		Public Property Nota_CE2_Externo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_CE2_Externo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_CE2_Externo, value)
			End Set
		End Property

		''' <summary>
		''' Pass-through string accessor for position 8.
		''' </summary>
		<XmlAttribute("Nota_CE2_Pontos")> _
		Public Property Nota_CE2_Pontos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_CE2_Pontos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_CE2_Pontos, value)
			End Set
		End Property

		''' <summary>
		''' Pass-through string accessor for position 9.
		''' </summary>
		<XmlAttribute("Nota_CE2_PontosExterno")> _
		Public Property Nota_CE2_PontosExterno() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_CE2_PontosExterno)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_CE2_PontosExterno, value)
			End Set
		End Property

		''' <summary>
		''' Integer column at position 10; a null is read as 0, with Nota_Ce_1_1HasValue telling a
		''' stored 0 apart from null.
		''' </summary>
		<XmlAttribute("Nota_Ce_1_1")> _
		Public Property Nota_Ce_1_1() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nota_Ce_1_1)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Nota_Ce_1_1, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null. True stores 0 only if the column was null, so an
		''' existing value such as 15 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota_Ce_1_1HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Nota_Ce_1_1) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nota_Ce_1_1)
				If Not value Then
					SetColumnValue(Columns.Nota_Ce_1_1, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota_Ce_1_1, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Although named like Nota_Ce_1_1, this column is a string, so no numeric conversion or
		''' null-to-0 mapping takes place here.
		''' </summary>
		<XmlAttribute("Nota_Ce_1_2")> _
		Public Property Nota_Ce_1_2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_Ce_1_2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_Ce_1_2, value)
			End Set
		End Property

		''' <summary>
		''' Pass-through string accessor for position 12.
		''' </summary>
		<XmlAttribute("Nota_Ce_2")> _
		Public Property Nota_Ce_2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_Ce_2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_Ce_2, value)
			End Set
		End Property

		''' <summary>
		''' Pass-through string accessor for position 13.
		''' </summary>
		<XmlAttribute("Nota_Cfd")> _
		Public Property Nota_Cfd() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota_Cfd)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota_Cfd, value)
			End Set
		End Property

		''' <summary>
		''' Integer column at position 14; a null reads as 0, so callers that need to know whether a
		''' value was recorded must check Nota_CifHasValue.
		''' </summary>
		<XmlAttribute("Nota_Cif")> _
		Public Property Nota_Cif() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nota_Cif)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Nota_Cif, value)
			End Set
		End Property

		''' <summary>
		''' Same clear/initialise rules as the other HasValue setters: False stores null, True fills
		''' a null with 0 and otherwise keeps the value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota_CifHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Nota_Cif) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Nota_Cif)
				If Not value Then
					SetColumnValue(Columns.Nota_Cif, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota_Cif, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null is read as False, so an unrecorded value and an explicit False look identical
		''' here; TemRegistoExameHasValue separates them.
		''' </summary>
		<XmlAttribute("TemRegistoExame")> _
		Public Property TemRegistoExame() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemRegistoExame)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemRegistoExame, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null. True turns a null into False and leaves an existing True or False
		''' as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemRegistoExameHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemRegistoExame) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemRegistoExame)
				If Not value Then
					SetColumnValue(Columns.TemRegistoExame, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemRegistoExame, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean at position 16; a null is read as False.
		''' </summary>
		<XmlAttribute("Faltou1Fase")> _
		Public Property Faltou1Fase() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou1Fase)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Faltou1Fase, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as TemRegistoExameHasValue, applied to Faltou1Fase.
		''' </summary>
		<XmlIgnore()> _
		Public Property Faltou1FaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou1Fase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou1Fase)
				If Not value Then
					SetColumnValue(Columns.Faltou1Fase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Faltou1Fase, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean at position 17, the last column; a null is read as False.
		''' </summary>
		<XmlAttribute("Faltou2Fase")> _
		Public Property Faltou2Fase() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou2Fase)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Faltou2Fase, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as the other boolean HasValue setters, applied to Faltou2Fase.
		''' </summary>
		<XmlIgnore()> _
		Public Property Faltou2FaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou2Fase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Faltou2Fase)
				If Not value Then
					SetColumnValue(Columns.Faltou2Fase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Faltou2Fase, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property indexes Schema.Columns by position, not by name, so the
		''' numbers 0 to 17 below must follow the order of the Add calls in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhaMatriculaNotasSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 matches the second Add, FK_Avaliacao.
		''' </summary>
		Public Shared ReadOnly Property Fk_AvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaNotasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the first string column, NotaCF.
		''' </summary>
		Public Shared ReadOnly Property NotaCFColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_CE1_ExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_CE1_PontosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_CE1_PontosExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_CE2_ExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_CE2_PontosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_CE2_PontosExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is the Int32 column Nota_Ce_1_1; indexes 11 and 12 that follow are strings.
		''' </summary>
		Public Shared ReadOnly Property Nota_Ce_1_1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_Ce_1_2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_Ce_2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Nota_CfdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14 is the Int32 column Nota_Cif.
		''' </summary>
		Public Shared ReadOnly Property Nota_CifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property TemRegistoExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Faltou1FaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17 is the last column added; a column added to the schema after Faltou2Fase would
		''' take index 18.
		''' </summary>
		Public Shared ReadOnly Property Faltou2FaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property accessor passes to GetColumnValue
		''' and SetColumnValue; each string must match the ColumnName given in GetTableSchema
		''' exactly, because the two are only linked by the text.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one non-shared member, so this
			''' field exists only to make the declaration valid; the shared name fields are what the
			''' rest of the class uses.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The fields are shared and not ReadOnly, so assigning to one at run time would change
			''' the column name used by every record of this type.
			''' </summary>
			Public Shared Pk_LinhaMatriculaNotasSecundario As String = "PK_LinhaMatriculaNotasSecundario"
			Public Shared Fk_Avaliacao As String = "FK_Avaliacao"
			Public Shared Fk_LinhaMatriculaNotas As String = "FK_LinhaMatriculaNotas"
			Public Shared NotaCF As String = "NotaCF"
			Public Shared Nota_CE1_Externo As String = "Nota_CE1_Externo"
			Public Shared Nota_CE1_Pontos As String = "Nota_CE1_Pontos"
			Public Shared Nota_CE1_PontosExterno As String = "Nota_CE1_PontosExterno"
			Public Shared Nota_CE2_Externo As String = "Nota_CE2_Externo"
			Public Shared Nota_CE2_Pontos As String = "Nota_CE2_Pontos"
			Public Shared Nota_CE2_PontosExterno As String = "Nota_CE2_PontosExterno"
			Public Shared Nota_Ce_1_1 As String = "Nota_Ce_1_1"
			Public Shared Nota_Ce_1_2 As String = "Nota_Ce_1_2"
			Public Shared Nota_Ce_2 As String = "Nota_Ce_2"
			Public Shared Nota_Cfd As String = "Nota_Cfd"
			Public Shared Nota_Cif As String = "Nota_Cif"
			Public Shared TemRegistoExame As String = "TemRegistoExame"
			Public Shared Faltou1Fase As String = "Faltou1Fase"
			Public Shared Faltou2Fase As String = "Faltou2Fase"
		End Structure
#End Region
	End Class
End Namespace
