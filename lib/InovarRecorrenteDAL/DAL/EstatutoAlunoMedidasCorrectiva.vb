Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EstatutoAlunoMedidasCorrectivas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EstatutoAlunoMedidasCorrectiva
		Inherits ActiveRecord(Of EstatutoAlunoMedidasCorrectiva)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps comes first so the five column definitions exist before SetDefaults runs;
		''' MarkNew then marks the object as a record not yet in the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The defaults step is replaced by an optional ForceDefaults call. With
		''' useDatabaseDefaults False, the new record has no defaults applied at all, so every
		''' nullable column starts unset.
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
		''' Loads one row by primary key. MarkNew is deliberately absent, so whether the instance
		''' counts as new depends on what LoadByKey finds.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. A typical call is New
		''' EstatutoAlunoMedidasCorrectiva(Columns.Fk_Matricula, 15); the Columns names are the
		''' expected values for columnName.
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
				' Builds the schema the first time it is read with BaseSchema Nothing. CreateQuery
				' and every typed column property go through here, so they work without an
				' instance.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' When the schema is already initialized nothing is rebuilt. Repeated constructor
			' calls therefore reuse the same column list instead of adding duplicate columns.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EstatutoAlunoMedidasCorrectivas", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are appended in this order: key, the two Faltas counters, then the two
				' foreign keys. The typed column properties read them back by positions 0 to 4, so
				' moving a block here changes which column each property returns.
				Dim colvarPk_EstatutoAlunoMedidasCorrectivas As New TableSchema.TableColumn(schema)
				colvarPk_EstatutoAlunoMedidasCorrectivas.ColumnName = "PK_EstatutoAlunoMedidasCorrectivas"
				colvarPk_EstatutoAlunoMedidasCorrectivas.DataType = DbType.Int32
				colvarPk_EstatutoAlunoMedidasCorrectivas.MaxLength = 0
				colvarPk_EstatutoAlunoMedidasCorrectivas.AutoIncrement = True
				colvarPk_EstatutoAlunoMedidasCorrectivas.IsNullable = False
				colvarPk_EstatutoAlunoMedidasCorrectivas.IsPrimaryKey = True
				colvarPk_EstatutoAlunoMedidasCorrectivas.IsForeignKey = False
				colvarPk_EstatutoAlunoMedidasCorrectivas.IsReadOnly = False
				schema.Columns.Add(colvarPk_EstatutoAlunoMedidasCorrectivas)

				' Both Faltas columns are nullable integers. This is why their properties come in
				' pairs: a value getter that maps NULL to 0, plus a HasValue flag.
				Dim colvarFaltasInJustificadasRecupera As New TableSchema.TableColumn(schema)
				colvarFaltasInJustificadasRecupera.ColumnName = "FaltasInJustificadasRecupera"
				colvarFaltasInJustificadasRecupera.DataType = DbType.Int32
				colvarFaltasInJustificadasRecupera.MaxLength = 0
				colvarFaltasInJustificadasRecupera.AutoIncrement = False
				colvarFaltasInJustificadasRecupera.IsNullable = True
				colvarFaltasInJustificadasRecupera.IsPrimaryKey = False
				colvarFaltasInJustificadasRecupera.IsForeignKey = False
				colvarFaltasInJustificadasRecupera.IsReadOnly = False
				schema.Columns.Add(colvarFaltasInJustificadasRecupera)

				Dim colvarFaltasJustificadasRecupera As New TableSchema.TableColumn(schema)
				colvarFaltasJustificadasRecupera.ColumnName = "FaltasJustificadasRecupera"
				colvarFaltasJustificadasRecupera.DataType = DbType.Int32
				colvarFaltasJustificadasRecupera.MaxLength = 0
				colvarFaltasJustificadasRecupera.AutoIncrement = False
				colvarFaltasJustificadasRecupera.IsNullable = True
				colvarFaltasJustificadasRecupera.IsPrimaryKey = False
				colvarFaltasJustificadasRecupera.IsForeignKey = False
				colvarFaltasJustificadasRecupera.IsReadOnly = False
				schema.Columns.Add(colvarFaltasJustificadasRecupera)

				' A nullable foreign key, so a row can exist without a link to M_Matricula;
				' Fk_MatriculaHasValue reports whether one is set.
				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				' Records which table this column points to. The property below still exposes only
				' the raw integer; no related record is loaded here.
				colvarFk_Matricula.ForeignKeyTableName = "M_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = True
				colvarFk_MatrizCurricular.IsReadOnly = False
				' Second link, to C_MatrizCurricular, also nullable, so a row may carry either
				' link, both or neither.
				colvarFk_MatrizCurricular.ForeignKeyTableName = "C_MatrizCurricular"
				schema.Columns.Add(colvarFk_MatrizCurricular)

				' BaseSchema is assigned so the Schema property returns this table, then the same
				' object is registered under the table name with the provider used in the
				' constructor call above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_EstatutoAlunoMedidasCorrectivas", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table's schema; reading Schema here triggers the schema build
		''' if no instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is non-nullable and auto-incremented, so it is read as a plain Integer with no
		''' NULL handling and no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_EstatutoAlunoMedidasCorrectivas")> _
		Public Property Pk_EstatutoAlunoMedidasCorrectivas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EstatutoAlunoMedidasCorrectivas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EstatutoAlunoMedidasCorrectivas, value)
			End Set
		End Property

		<XmlAttribute("FaltasInJustificadasRecupera")> _
		Public Property FaltasInJustificadasRecupera() As Integer
			Get
				' NULL is reported as 0. A stored count of 0 and a missing count look the same
				' here; FaltasInJustificadasRecuperaHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FaltasInJustificadasRecupera)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FaltasInJustificadasRecupera, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this derived flag out of the XML. Only the value attribute is written,
		''' so after XML round-tripping NULL and 0 may no longer be distinguishable.
		''' </summary>
		<XmlIgnore()> _
		Public Property FaltasInJustificadasRecuperaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FaltasInJustificadasRecupera) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True only fills a NULL with 0, so an existing
				' count of 3 remains 3.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FaltasInJustificadasRecupera)
				If Not value Then
					SetColumnValue(Columns.FaltasInJustificadasRecupera, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FaltasInJustificadasRecupera, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FaltasJustificadasRecupera")> _
		Public Property FaltasJustificadasRecupera() As Integer
			Get
				' Same NULL-to-0 mapping as the other counter; e.g. a NULL column yields 0 while
				' FaltasJustificadasRecuperaHasValue returns False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FaltasJustificadasRecupera)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FaltasJustificadasRecupera, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FaltasJustificadasRecuperaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FaltasJustificadasRecupera) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL column stores 0; True on a column holding 5 changes nothing;
				' False always stores NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FaltasJustificadasRecupera)
				If Not value Then
					SetColumnValue(Columns.FaltasJustificadasRecupera, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FaltasJustificadasRecupera, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' With no M_Matricula link this returns 0, which is indistinguishable from a key
				' of 0, so check Fk_MatriculaHasValue before using it as a reference.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Unlinking works by setting this flag to False. For example, if Fk_Matricula
				' holds 15 and the flag is set to False, the column becomes NULL, Fk_Matricula
				' reads 0 and the flag reads False.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' The missing-link case returns 0 here too; Fk_MatrizCurricularHasValue is the
				' reliable test for whether the row points to C_MatrizCurricular.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on an unlinked row writes 0 as the key value, not a real
				' C_MatrizCurricular reference; an existing key is left untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional access into the schema built in GetTableSchema; index 0 is the key because it
		''' is added first there.
		''' </summary>
		Public Shared ReadOnly Property Pk_EstatutoAlunoMedidasCorrectivasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FaltasInJustificadasRecuperaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FaltasJustificadasRecuperaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 holds FK_Matricula only because it is the fourth Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name keys used by every property getter and setter. They must match the
		''' ColumnName strings in GetTableSchema, including the upper-case PK_ and FK_ prefixes that
		''' the property names do not share.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EstatutoAlunoMedidasCorrectivas As String = "PK_EstatutoAlunoMedidasCorrectivas"
			Public Shared FaltasInJustificadasRecupera As String = "FaltasInJustificadasRecupera"
			Public Shared FaltasJustificadasRecupera As String = "FaltasJustificadasRecupera"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
		End Structure
#End Region
	End Class
End Namespace
