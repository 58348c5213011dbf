Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_OfertaTurno table.
	''' </summary>
	<Serializable()> _
	Public Partial Class OfertaTurno
		Inherits ActiveRecord(Of OfertaTurno)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table definition, applies the ordinary defaults through
		''' InitSetDefaults, then marks the record as new so that a later save inserts a row rather
		''' than updating one. The schema step runs first so that the column-based calls after it
		''' have a table definition to work against.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Lets the caller choose the defaults. True calls ForceDefaults instead of SetDefaults.
		''' False applies no defaults, so every column starts unset. Either way the record is marked
		''' new, as in the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Single private route to SetDefaults, shared by the parameterless, key and column-value
		''' constructors; the useDatabaseDefaults constructor bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose primary key (PK_OfertaTurno) equals keyID. Unlike the other
		''' two constructors, it does not call MarkNew here, so the record's new or loaded state is
		''' left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column instead of the key. columnName is expected to be one of the
		''' strings in the Columns structure, for example Columns.Numero, since those are the names
		''' registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point called by every constructor and by the Schema property; it only
		''' delegates to GetTableSchema, whose guard keeps the build to a single run once a schema
		''' has been initialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema the first time it is read, so shared members such as
		''' CreateQuery and the typed column accessors work even if no instance has been constructed
		''' yet.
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
		''' Assembles the M_OfertaTurno table definition column by column, then publishes it as
		''' BaseSchema and registers it with the provider. The order of the Columns.Add calls fixes
		''' each column's index, and the typed column accessors below read Schema.Columns(0) through
		''' Schema.Columns(15) by position. Inserting, removing or reordering a column here
		''' therefore shifts those indexes unless they are updated too.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table lives in the dbo schema and is bound to the provider named
				' SubSonicProviderEnsinoBasico; the same provider name is used again when the
				' schema is registered at the end, and the two must match.
				Dim schema As New TableSchema.Table("M_OfertaTurno", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only primary key column: auto-increment and non-nullable, so the database
				' supplies its value on insert rather than the caller.
				Dim colvarPk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarPk_OfertaTurno.ColumnName = "PK_OfertaTurno"
				colvarPk_OfertaTurno.DataType = DbType.Int32
				colvarPk_OfertaTurno.MaxLength = 0
				colvarPk_OfertaTurno.AutoIncrement = True
				colvarPk_OfertaTurno.IsNullable = False
				colvarPk_OfertaTurno.IsPrimaryKey = True
				colvarPk_OfertaTurno.IsForeignKey = False
				colvarPk_OfertaTurno.IsReadOnly = False
				schema.Columns.Add(colvarPk_OfertaTurno)

				' Nullable integer column. IsForeignKey is left False, so no foreign key
				' relationship is declared to the framework for it even though it holds a
				' reference-like value.
				Dim colvarFk_OfertaCurricular As New TableSchema.TableColumn(schema)
				colvarFk_OfertaCurricular.ColumnName = "FK_OfertaCurricular"
				colvarFk_OfertaCurricular.DataType = DbType.Int32
				colvarFk_OfertaCurricular.MaxLength = 0
				colvarFk_OfertaCurricular.AutoIncrement = False
				colvarFk_OfertaCurricular.IsNullable = True
				colvarFk_OfertaCurricular.IsPrimaryKey = False
				colvarFk_OfertaCurricular.IsForeignKey = False
				colvarFk_OfertaCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaCurricular)

				' Nullable integer. MaxLength is 0 here and on every column because all of them
				' are fixed-size Int32 or Boolean types.
				Dim colvarNumero As New TableSchema.TableColumn(schema)
				colvarNumero.ColumnName = "Numero"
				colvarNumero.DataType = DbType.Int32
				colvarNumero.MaxLength = 0
				colvarNumero.AutoIncrement = False
				colvarNumero.IsNullable = True
				colvarNumero.IsPrimaryKey = False
				colvarNumero.IsForeignKey = False
				colvarNumero.IsReadOnly = False
				schema.Columns.Add(colvarNumero)

				' Nullable integer, mapped by the NumeroInicialSumario property, which reads NULL
				' as 0.
				Dim colvarNumeroInicialSumario As New TableSchema.TableColumn(schema)
				colvarNumeroInicialSumario.ColumnName = "NumeroInicialSumario"
				colvarNumeroInicialSumario.DataType = DbType.Int32
				colvarNumeroInicialSumario.MaxLength = 0
				colvarNumeroInicialSumario.AutoIncrement = False
				colvarNumeroInicialSumario.IsNullable = True
				colvarNumeroInicialSumario.IsPrimaryKey = False
				colvarNumeroInicialSumario.IsForeignKey = False
				colvarNumeroInicialSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroInicialSumario)

				' From here the columns come in pairs per suffix 1P, 2P and 3P: a nullable Boolean
				' ending in Bloqueadas followed by a nullable Int32 with the same prefix. The
				' Intercalares group fills indexes 4 to 9 in that alternating order.
				Dim colvarIntercalares1PBloqueadas As New TableSchema.TableColumn(schema)
				colvarIntercalares1PBloqueadas.ColumnName = "Intercalares1PBloqueadas"
				colvarIntercalares1PBloqueadas.DataType = DbType.Boolean
				colvarIntercalares1PBloqueadas.MaxLength = 0
				colvarIntercalares1PBloqueadas.AutoIncrement = False
				colvarIntercalares1PBloqueadas.IsNullable = True
				colvarIntercalares1PBloqueadas.IsPrimaryKey = False
				colvarIntercalares1PBloqueadas.IsForeignKey = False
				colvarIntercalares1PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares1PBloqueadas)

				Dim colvarIntercalares1P As New TableSchema.TableColumn(schema)
				colvarIntercalares1P.ColumnName = "Intercalares1P"
				colvarIntercalares1P.DataType = DbType.Int32
				colvarIntercalares1P.MaxLength = 0
				colvarIntercalares1P.AutoIncrement = False
				colvarIntercalares1P.IsNullable = True
				colvarIntercalares1P.IsPrimaryKey = False
				colvarIntercalares1P.IsForeignKey = False
				colvarIntercalares1P.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares1P)

				Dim colvarIntercalares2PBloqueadas As New TableSchema.TableColumn(schema)
				colvarIntercalares2PBloqueadas.ColumnName = "Intercalares2PBloqueadas"
				colvarIntercalares2PBloqueadas.DataType = DbType.Boolean
				colvarIntercalares2PBloqueadas.MaxLength = 0
				colvarIntercalares2PBloqueadas.AutoIncrement = False
				colvarIntercalares2PBloqueadas.IsNullable = True
				colvarIntercalares2PBloqueadas.IsPrimaryKey = False
				colvarIntercalares2PBloqueadas.IsForeignKey = False
				colvarIntercalares2PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares2PBloqueadas)

				Dim colvarIntercalares2P As New TableSchema.TableColumn(schema)
				colvarIntercalares2P.ColumnName = "Intercalares2P"
				colvarIntercalares2P.DataType = DbType.Int32
				colvarIntercalares2P.MaxLength = 0
				colvarIntercalares2P.AutoIncrement = False
				colvarIntercalares2P.IsNullable = True
				colvarIntercalares2P.IsPrimaryKey = False
				colvarIntercalares2P.IsForeignKey = False
				colvarIntercalares2P.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares2P)

				Dim colvarIntercalares3PBloqueadas As New TableSchema.TableColumn(schema)
				colvarIntercalares3PBloqueadas.ColumnName = "Intercalares3PBloqueadas"
				colvarIntercalares3PBloqueadas.DataType = DbType.Boolean
				colvarIntercalares3PBloqueadas.MaxLength = 0
				colvarIntercalares3PBloqueadas.AutoIncrement = False
				colvarIntercalares3PBloqueadas.IsNullable = True
				colvarIntercalares3PBloqueadas.IsPrimaryKey = False
				colvarIntercalares3PBloqueadas.IsForeignKey = False
				colvarIntercalares3PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares3PBloqueadas)

				Dim colvarIntercalares3P As New TableSchema.TableColumn(schema)
				colvarIntercalares3P.ColumnName = "Intercalares3P"
				colvarIntercalares3P.DataType = DbType.Int32
				colvarIntercalares3P.MaxLength = 0
				colvarIntercalares3P.AutoIncrement = False
				colvarIntercalares3P.IsNullable = True
				colvarIntercalares3P.IsPrimaryKey = False
				colvarIntercalares3P.IsForeignKey = False
				colvarIntercalares3P.IsReadOnly = False
				schema.Columns.Add(colvarIntercalares3P)

				' The Previstas group repeats the same Boolean-then-Int32 layout for 1P, 2P and 3P
				' and occupies indexes 10 to 15, the last columns of the table.
				Dim colvarPrevistas1PBloqueadas As New TableSchema.TableColumn(schema)
				colvarPrevistas1PBloqueadas.ColumnName = "Previstas1PBloqueadas"
				colvarPrevistas1PBloqueadas.DataType = DbType.Boolean
				colvarPrevistas1PBloqueadas.MaxLength = 0
				colvarPrevistas1PBloqueadas.AutoIncrement = False
				colvarPrevistas1PBloqueadas.IsNullable = True
				colvarPrevistas1PBloqueadas.IsPrimaryKey = False
				colvarPrevistas1PBloqueadas.IsForeignKey = False
				colvarPrevistas1PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas1PBloqueadas)

				Dim colvarPrevistas1P As New TableSchema.TableColumn(schema)
				colvarPrevistas1P.ColumnName = "Previstas1P"
				colvarPrevistas1P.DataType = DbType.Int32
				colvarPrevistas1P.MaxLength = 0
				colvarPrevistas1P.AutoIncrement = False
				colvarPrevistas1P.IsNullable = True
				colvarPrevistas1P.IsPrimaryKey = False
				colvarPrevistas1P.IsForeignKey = False
				colvarPrevistas1P.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas1P)

				Dim colvarPrevistas2PBloqueadas As New TableSchema.TableColumn(schema)
				colvarPrevistas2PBloqueadas.ColumnName = "Previstas2PBloqueadas"
				colvarPrevistas2PBloqueadas.DataType = DbType.Boolean
				colvarPrevistas2PBloqueadas.MaxLength = 0
				colvarPrevistas2PBloqueadas.AutoIncrement = False
				colvarPrevistas2PBloqueadas.IsNullable = True
				colvarPrevistas2PBloqueadas.IsPrimaryKey = False
				colvarPrevistas2PBloqueadas.IsForeignKey = False
				colvarPrevistas2PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas2PBloqueadas)

				Dim colvarPrevistas2P As New TableSchema.TableColumn(schema)
				colvarPrevistas2P.ColumnName = "Previstas2P"
				colvarPrevistas2P.DataType = DbType.Int32
				colvarPrevistas2P.MaxLength = 0
				colvarPrevistas2P.AutoIncrement = False
				colvarPrevistas2P.IsNullable = True
				colvarPrevistas2P.IsPrimaryKey = False
				colvarPrevistas2P.IsForeignKey = False
				colvarPrevistas2P.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas2P)

				Dim colvarPrevistas3PBloqueadas As New TableSchema.TableColumn(schema)
				colvarPrevistas3PBloqueadas.ColumnName = "Previstas3PBloqueadas"
				colvarPrevistas3PBloqueadas.DataType = DbType.Boolean
				colvarPrevistas3PBloqueadas.MaxLength = 0
				colvarPrevistas3PBloqueadas.AutoIncrement = False
				colvarPrevistas3PBloqueadas.IsNullable = True
				colvarPrevistas3PBloqueadas.IsPrimaryKey = False
				colvarPrevistas3PBloqueadas.IsForeignKey = False
				colvarPrevistas3PBloqueadas.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas3PBloqueadas)

				Dim colvarPrevistas3P As New TableSchema.TableColumn(schema)
				colvarPrevistas3P.ColumnName = "Previstas3P"
				colvarPrevistas3P.DataType = DbType.Int32
				colvarPrevistas3P.MaxLength = 0
				colvarPrevistas3P.AutoIncrement = False
				colvarPrevistas3P.IsNullable = True
				colvarPrevistas3P.IsPrimaryKey = False
				colvarPrevistas3P.IsForeignKey = False
				colvarPrevistas3P.IsReadOnly = False
				schema.Columns.Add(colvarPrevistas3P)

				' Publishing the finished table to BaseSchema is what the Schema property returns;
				' it happens only after all sixteen columns are added, so readers never see a
				' partly built column list through it.
				BaseSchema = schema
				' Registers the same table object with the provider under the table name, so the
				' provider can resolve M_OfertaTurno by name for queries it builds.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_OfertaTurno", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a fresh query over this table each call; going through Schema guarantees the
		''' table definition exists first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer rather than a Nullable, since the column is declared
		''' non-nullable; it is serialized as an XML attribute.
		''' </summary>
		<XmlAttribute("Pk_OfertaTurno")> _
		Public Property Pk_OfertaTurno() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_OfertaTurno)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_OfertaTurno, value)
			End Set
		End Property

		''' <summary>
		''' Maps a nullable column to a plain Integer: a NULL value reads as 0, so a stored 0 and a
		''' NULL look the same through this getter. The setter always writes a non-null value. XML
		''' serialization uses this getter, so a NULL column is emitted as 0.
		''' </summary>
		<XmlAttribute("Fk_OfertaCurricular")> _
		Public Property Fk_OfertaCurricular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaCurricular, value)
			End Set
		End Property

		''' <summary>
		''' Exposes the NULL state that the Fk_OfertaCurricular getter hides, and is excluded from
		''' XML. Setting False stores NULL. Setting True writes 0 only if the column is currently
		''' NULL and leaves an existing value alone: with 7 stored, setting True keeps 7; with NULL
		''' stored, it becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_OfertaCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaCurricular, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same nullable-to-Integer mapping as Fk_OfertaCurricular: NULL reads as 0, and assigning
		''' any value, including 0, makes the column non-null.
		''' </summary>
		<XmlAttribute("Numero")> _
		Public Property Numero() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Numero, value)
			End Set
		End Property

		''' <summary>
		''' Check this instead of comparing Numero to 0 when NULL must be told apart from zero.
		''' Setting it False nulls the column, and setting it True on a NULL column stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Numero) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Numero)
				If Not value Then
					SetColumnValue(Columns.Numero, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Numero, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. To store NULL again after a value has been set, set
		''' NumeroInicialSumarioHasValue to False, because this setter only accepts an Integer.
		''' </summary>
		<XmlAttribute("NumeroInicialSumario")> _
		Public Property NumeroInicialSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroInicialSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroInicialSumario, value)
			End Set
		End Property

		''' <summary>
		''' The getter reads the raw Nullable so that it sees NULL directly. The setter reads the
		''' current value first, so that True never overwrites a number already present.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroInicialSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroInicialSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroInicialSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroInicialSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroInicialSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean version of the nullable mapping: a NULL column reads as False, so an unset flag
		''' and an explicit False look identical here.
		''' </summary>
		<XmlAttribute("Intercalares1PBloqueadas")> _
		Public Property Intercalares1PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares1PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Intercalares1PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes an unset flag from an explicit False. Setting True on a NULL column stores
		''' False, so the column becomes non-null while the flag reads the same as before.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares1PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares1PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares1PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Intercalares1PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares1PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Assigning a value never clears the column; clearing goes through
		''' Intercalares1PHasValue.
		''' </summary>
		<XmlAttribute("Intercalares1P")> _
		Public Property Intercalares1P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Intercalares1P, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as the other HasValue properties: False stores NULL, and True stores 0 only
		''' when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares1P)
				If Not value Then
					SetColumnValue(Columns.Intercalares1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False; the setter always stores a non-null Boolean.
		''' </summary>
		<XmlAttribute("Intercalares2PBloqueadas")> _
		Public Property Intercalares2PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares2PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Intercalares2PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False. Setting True again after that changes
		''' nothing, because the column is no longer NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares2PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares2PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares2PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Intercalares2PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares2PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, and the value is written as the Intercalares2P XML attribute.
		''' </summary>
		<XmlAttribute("Intercalares2P")> _
		Public Property Intercalares2P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Intercalares2P, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so the NULL state of Intercalares2P is not serialized; a deserialized
		''' record only ever sees the 0 that the getter reported.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares2P)
				If Not value Then
					SetColumnValue(Columns.Intercalares2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False; the value backs the Intercalares3PBloqueadas column at index 8.
		''' </summary>
		<XmlAttribute("Intercalares3PBloqueadas")> _
		Public Property Intercalares3PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares3PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Intercalares3PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' False nulls the column. True makes it non-null by storing False only when it was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares3PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares3PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Intercalares3PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Intercalares3PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares3PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0; to clear it back to NULL, use Intercalares3PHasValue.
		''' </summary>
		<XmlAttribute("Intercalares3P")> _
		Public Property Intercalares3P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Intercalares3P, value)
			End Set
		End Property

		''' <summary>
		''' Reading the raw Nullable here avoids the 0 substitution the Intercalares3P getter
		''' performs.
		''' </summary>
		<XmlIgnore()> _
		Public Property Intercalares3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Intercalares3P)
				If Not value Then
					SetColumnValue(Columns.Intercalares3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Intercalares3P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. The Previstas group follows exactly the same mapping as the
		''' Intercalares group above.
		''' </summary>
		<XmlAttribute("Previstas1PBloqueadas")> _
		Public Property Previstas1PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas1PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Previstas1PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL Previstas1PBloqueadas stores False, and setting False stores
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas1PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas1PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas1PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Previstas1PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas1PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, and the setter always stores a non-null value.
		''' </summary>
		<XmlAttribute("Previstas1P")> _
		Public Property Previstas1P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Previstas1P, value)
			End Set
		End Property

		''' <summary>
		''' Setting True writes 0 only when the column is NULL, so an existing count survives; False
		''' always nulls it.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas1P)
				If Not value Then
					SetColumnValue(Columns.Previstas1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False; the value backs the column at index 12.
		''' </summary>
		<XmlAttribute("Previstas2PBloqueadas")> _
		Public Property Previstas2PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas2PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Previstas2PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. It is the only way through this class to see or restore NULL for
		''' Previstas2PBloqueadas.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas2PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas2PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas2PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Previstas2PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas2PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0; the value is written as the Previstas2P XML attribute.
		''' </summary>
		<XmlAttribute("Previstas2P")> _
		Public Property Previstas2P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Previstas2P, value)
			End Set
		End Property

		''' <summary>
		''' Example: NULL stored, set True, the getter reports 0 and this property reports True;
		''' then set False, the column is NULL again.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas2P)
				If Not value Then
					SetColumnValue(Columns.Previstas2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False; this is the column at index 14.
		''' </summary>
		<XmlAttribute("Previstas3PBloqueadas")> _
		Public Property Previstas3PBloqueadas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas3PBloqueadas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Previstas3PBloqueadas, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern: False stores NULL, and True stores False only when the column is currently
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas3PBloqueadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas3PBloqueadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Previstas3PBloqueadas)
				If Not value Then
					SetColumnValue(Columns.Previstas3PBloqueadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas3PBloqueadas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. This maps the last column of the table, at index 15.
		''' </summary>
		<XmlAttribute("Previstas3P")> _
		Public Property Previstas3P() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Previstas3P, value)
			End Set
		End Property

		''' <summary>
		''' Completes the HasValue pairs: each nullable column in the table has one, while the
		''' non-nullable primary key has none.
		''' </summary>
		<XmlIgnore()> _
		Public Property Previstas3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Previstas3P)
				If Not value Then
					SetColumnValue(Columns.Previstas3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Previstas3P, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns a column by position, and that position must match its Add
		''' order in GetTableSchema. Index 0 is PK_OfertaTurno because it is added first. Each call
		''' goes through Schema, so it also triggers the lazy build.
		''' </summary>
		Public Shared ReadOnly Property Pk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1, the second column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_OfertaCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroInicialSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares1PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5: within each suffix the Bloqueadas flag comes first, so Intercalares1P sits one
		''' slot after Intercalares1PBloqueadas at 4.
		''' </summary>
		Public Shared ReadOnly Property Intercalares1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares2PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares3PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Intercalares3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is where the Previstas group starts, right after Intercalares3P at 9.
		''' </summary>
		Public Shared ReadOnly Property Previstas1PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas2PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas3PBloqueadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Previstas3PColumn() As TableSchema.TableColumn
			Get
				' Index 15 is the last of the sixteen columns; a column appended to the schema
				' would take index 16.
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as strings for the property accessors and for
		''' LoadByParam. Each value must equal the ColumnName set in GetTableSchema exactly,
		''' including case such as PK_ and FK_, even where the property name is spelled Pk_ or Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member, and all
			''' the other members here are Shared; this field fills that requirement.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_OfertaTurno As String = "PK_OfertaTurno"
			Public Shared Fk_OfertaCurricular As String = "FK_OfertaCurricular"
			Public Shared Numero As String = "Numero"
			Public Shared NumeroInicialSumario As String = "NumeroInicialSumario"
			Public Shared Intercalares1PBloqueadas As String = "Intercalares1PBloqueadas"
			Public Shared Intercalares1P As String = "Intercalares1P"
			Public Shared Intercalares2PBloqueadas As String = "Intercalares2PBloqueadas"
			Public Shared Intercalares2P As String = "Intercalares2P"
			Public Shared Intercalares3PBloqueadas As String = "Intercalares3PBloqueadas"
			Public Shared Intercalares3P As String = "Intercalares3P"
			Public Shared Previstas1PBloqueadas As String = "Previstas1PBloqueadas"
			Public Shared Previstas1P As String = "Previstas1P"
			Public Shared Previstas2PBloqueadas As String = "Previstas2PBloqueadas"
			Public Shared Previstas2P As String = "Previstas2P"
			Public Shared Previstas3PBloqueadas As String = "Previstas3PBloqueadas"
			Public Shared Previstas3P As String = "Previstas3P"
		End Structure
#End Region
	End Class
End Namespace
