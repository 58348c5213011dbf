Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_AnoLectivo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AnoLectivo
		Inherits ActiveRecord(Of AnoLectivo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record. The schema is built first, then defaults are set. MarkNew flags
		''' the record as new, so a later Save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no defaults are set at all, unlike the parameterless
		''' constructor. With True, ForceDefaults runs before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Lets the three constructors that set defaults share one step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_AnoLectivo, the one column marked IsPrimaryKey, equals keyID.
		''' Defaults are set first and the loaded values then replace them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column named as in the Columns structure. For example, New
		''' AnoLectivo(Columns.Ano, 2023) looks up the row by its Ano of 2023.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so the schema can be built without an instance, as Schema does. Repeated calls
		''' only rebuild when GetTableSchema finds it not yet initialised.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use. CreateQuery and every typed column property come through
		''' here, so they work before any record has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lazy build: the first caller triggers GetTableSchema, which fills BaseSchema for
				' every later call.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Describes D_AnoLectivo to SubSonic as eleven columns in a fixed order, then keeps the
		''' table in BaseSchema and registers it with the provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider literal equals Providers.Recorrente, so this table is read from the
				' database behind that connection string. Changing one name without the other
				' separates this record from that config entry.
				Dim schema As New TableSchema.Table("D_AnoLectivo", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order columns are added here fixes the indices used by the typed column
				' properties, from 0 for this key up to 10 for PeriodoActivo. Inserting a column
				' anywhere but the end shifts them.
				Dim colvarPk_AnoLectivo As New TableSchema.TableColumn(schema)
				colvarPk_AnoLectivo.ColumnName = "PK_AnoLectivo"
				colvarPk_AnoLectivo.DataType = DbType.Int32
				colvarPk_AnoLectivo.MaxLength = 0
				colvarPk_AnoLectivo.AutoIncrement = True
				colvarPk_AnoLectivo.IsNullable = False
				' The only column that is neither nullable nor wrapped in a HasValue pair below.
				' The database assigns its value (AutoIncrement).
				colvarPk_AnoLectivo.IsPrimaryKey = True
				colvarPk_AnoLectivo.IsForeignKey = False
				colvarPk_AnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarPk_AnoLectivo)

				Dim colvarActivo As New TableSchema.TableColumn(schema)
				colvarActivo.ColumnName = "Activo"
				colvarActivo.DataType = DbType.Boolean
				colvarActivo.MaxLength = 0
				colvarActivo.AutoIncrement = False
				colvarActivo.IsNullable = True
				colvarActivo.IsPrimaryKey = False
				colvarActivo.IsForeignKey = False
				colvarActivo.IsReadOnly = False
				schema.Columns.Add(colvarActivo)

				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				' FK_Escola is the only column linked to another table, D_Escola. Its property
				' below still exposes it as a plain Integer.
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' The six term dates come in pairs per term (P1 to P3), with each end declared
				' before its start. The typed columns follow this order, so index 4 is P1DataFim,
				' not P1DataInicio.
				Dim colvarP1DataFim As New TableSchema.TableColumn(schema)
				colvarP1DataFim.ColumnName = "P1DataFim"
				colvarP1DataFim.DataType = DbType.DateTime
				colvarP1DataFim.MaxLength = 0
				colvarP1DataFim.AutoIncrement = False
				colvarP1DataFim.IsNullable = True
				colvarP1DataFim.IsPrimaryKey = False
				colvarP1DataFim.IsForeignKey = False
				colvarP1DataFim.IsReadOnly = False
				schema.Columns.Add(colvarP1DataFim)

				Dim colvarP1DataInicio As New TableSchema.TableColumn(schema)
				colvarP1DataInicio.ColumnName = "P1DataInicio"
				colvarP1DataInicio.DataType = DbType.DateTime
				colvarP1DataInicio.MaxLength = 0
				colvarP1DataInicio.AutoIncrement = False
				colvarP1DataInicio.IsNullable = True
				colvarP1DataInicio.IsPrimaryKey = False
				colvarP1DataInicio.IsForeignKey = False
				colvarP1DataInicio.IsReadOnly = False
				schema.Columns.Add(colvarP1DataInicio)

				Dim colvarP2DataFim As New TableSchema.TableColumn(schema)
				colvarP2DataFim.ColumnName = "P2DataFim"
				colvarP2DataFim.DataType = DbType.DateTime
				colvarP2DataFim.MaxLength = 0
				colvarP2DataFim.AutoIncrement = False
				colvarP2DataFim.IsNullable = True
				colvarP2DataFim.IsPrimaryKey = False
				colvarP2DataFim.IsForeignKey = False
				colvarP2DataFim.IsReadOnly = False
				schema.Columns.Add(colvarP2DataFim)

				Dim colvarP2DataInicio As New TableSchema.TableColumn(schema)
				colvarP2DataInicio.ColumnName = "P2DataInicio"
				colvarP2DataInicio.DataType = DbType.DateTime
				colvarP2DataInicio.MaxLength = 0
				colvarP2DataInicio.AutoIncrement = False
				colvarP2DataInicio.IsNullable = True
				colvarP2DataInicio.IsPrimaryKey = False
				colvarP2DataInicio.IsForeignKey = False
				colvarP2DataInicio.IsReadOnly = False
				schema.Columns.Add(colvarP2DataInicio)

				Dim colvarP3DataFim As New TableSchema.TableColumn(schema)
				colvarP3DataFim.ColumnName = "P3DataFim"
				colvarP3DataFim.DataType = DbType.DateTime
				colvarP3DataFim.MaxLength = 0
				colvarP3DataFim.AutoIncrement = False
				colvarP3DataFim.IsNullable = True
				colvarP3DataFim.IsPrimaryKey = False
				colvarP3DataFim.IsForeignKey = False
				colvarP3DataFim.IsReadOnly = False
				schema.Columns.Add(colvarP3DataFim)

				Dim colvarP3DataInicio As New TableSchema.TableColumn(schema)
				colvarP3DataInicio.ColumnName = "P3DataInicio"
				colvarP3DataInicio.DataType = DbType.DateTime
				colvarP3DataInicio.MaxLength = 0
				colvarP3DataInicio.AutoIncrement = False
				colvarP3DataInicio.IsNullable = True
				colvarP3DataInicio.IsPrimaryKey = False
				colvarP3DataInicio.IsForeignKey = False
				colvarP3DataInicio.IsReadOnly = False
				schema.Columns.Add(colvarP3DataInicio)

				' Added last, so it takes index 10 in the typed column properties.
				Dim colvarPeriodoActivo As New TableSchema.TableColumn(schema)
				colvarPeriodoActivo.ColumnName = "PeriodoActivo"
				colvarPeriodoActivo.DataType = DbType.Int32
				colvarPeriodoActivo.MaxLength = 0
				colvarPeriodoActivo.AutoIncrement = False
				colvarPeriodoActivo.IsNullable = True
				colvarPeriodoActivo.IsPrimaryKey = False
				colvarPeriodoActivo.IsForeignKey = False
				colvarPeriodoActivo.IsReadOnly = False
				schema.Columns.Add(colvarPeriodoActivo)

				' BaseSchema is set before registration, so Schema returns this same table object
				' from now on.
				BaseSchema = schema
				' Registers the schema under the table name with the InovarRecorrente provider,
				' the same provider named when the table object was created.
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("D_AnoLectivo", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query object on each call, all built over the one cached schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read with GetColumnValue(Of Integer) directly, unlike the nullable columns, because the
		''' schema declares PK_AnoLectivo not nullable.
		''' </summary>
		<XmlAttribute("Pk_AnoLectivo")> _
		Public Property Pk_AnoLectivo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_AnoLectivo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as False, the same as a stored False. ActivoHasValue is what tells
		''' the two apart.
		''' </summary>
		<XmlAttribute("Activo")> _
		Public Property Activo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				' The nullable value is unwrapped here, so callers never see Nothing.
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL into Activo. Setting True stores False only when the column
		''' was NULL and leaves an existing True or False alone. Example: with Activo NULL,
		''' ActivoHasValue = True makes the column False, and Activo then reads False.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activo)
				If Not value Then
					' Passing Nothing returns the column to NULL instead of storing False.
					SetColumnValue(Columns.Activo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as 0, so Ano = 0 does not show whether a year is stored. Check
		''' AnoHasValue for that.
		''' </summary>
		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as ActivoHasValue, with 0 as the value filled in. When Ano is
		''' NULL, AnoHasValue = True sets it to 0. AnoHasValue = False clears it to NULL whatever it
		''' held.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A row with no school reads Fk_Escola as 0, so a test for "= 0" treats NULL and a stored
		''' 0 alike.
		''' </summary>
		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL FK_Escola stores 0, and setting False stores NULL. Either change
		''' is written on the next save.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as 1 January 1900. Example: a year whose first term has no end date
		''' returns 1900-01-01, and assigning that value back through this setter stores 1900-01-01
		''' instead of NULL. Use P1DataFimHasValue = False to clear the column.
		''' </summary>
		<XmlAttribute("P1DataFim")> _
		Public Property P1DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime is accepted, including 1900-01-01, with no check against the term's
				' start date.
				SetColumnValue(Columns.P1DataFim, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL date stores 1900-01-01, the same value the getter shows for NULL.
		''' P1DataFim therefore reads the same before and after, while the column changes from NULL
		''' to a real date.
		''' </summary>
		<XmlIgnore()> _
		Public Property P1DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataFim)
				If Not value Then
					SetColumnValue(Columns.P1DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					' The date filled in here matches the getter's default, so reads stay
					' consistent.
					SetColumnValue(Columns.P1DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Start of the first term. As with the end dates, NULL reads as 1900-01-01, so an empty
		''' row shows P1DataInicio equal to P1DataFim.
		''' </summary>
		<XmlAttribute("P1DataInicio")> _
		Public Property P1DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.P1DataInicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property P1DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P1DataInicio)
				If Not value Then
					SetColumnValue(Columns.P1DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.P1DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' End of the second term. It reads and writes NULL by the same 1900-01-01 rule as
		''' P1DataFim.
		''' </summary>
		<XmlAttribute("P2DataFim")> _
		Public Property P2DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.P2DataFim, value)
			End Set
		End Property

		''' <summary>
		''' Same pairing as P1DataFimHasValue: False clears the column, True fills a NULL with
		''' 1900-01-01.
		''' </summary>
		<XmlIgnore()> _
		Public Property P2DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataFim)
				If Not value Then
					SetColumnValue(Columns.P2DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.P2DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Start of the second term, with the same 1900-01-01 default for NULL.
		''' </summary>
		<XmlAttribute("P2DataInicio")> _
		Public Property P2DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.P2DataInicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property P2DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P2DataInicio)
				If Not value Then
					SetColumnValue(Columns.P2DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.P2DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' End of the third term, with the same 1900-01-01 default for NULL.
		''' </summary>
		<XmlAttribute("P3DataFim")> _
		Public Property P3DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.P3DataFim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property P3DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataFim)
				If Not value Then
					SetColumnValue(Columns.P3DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.P3DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Start of the third term, with the same 1900-01-01 default for NULL.
		''' </summary>
		<XmlAttribute("P3DataInicio")> _
		Public Property P3DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.P3DataInicio, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 1900-01-01. Setting False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property P3DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.P3DataInicio)
				If Not value Then
					SetColumnValue(Columns.P3DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.P3DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as 0. No range is enforced here, so any Integer is stored as given.
		''' </summary>
		<XmlAttribute("PeriodoActivo")> _
		Public Property PeriodoActivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.PeriodoActivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores 0. Setting False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property PeriodoActivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PeriodoActivo)
				If Not value Then
					SetColumnValue(Columns.PeriodoActivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PeriodoActivo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexed by position in the schema built above, not by name. Columns(0) is PK_AnoLectivo
		''' because it was added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is P1DataFim because each term's end was added before its start.
		''' </summary>
		Public Shared ReadOnly Property P1DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property P1DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property P2DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property P2DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property P3DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property P3DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' The last index, 10, matches the eleven columns added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property PeriodoActivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names as the database spells them, used with GetColumnValue, SetColumnValue and
		''' LoadByParam. PK_ and FK_ keep the database's capitals even though the fields are spelled
		''' Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. x is that
			''' member, since every name below is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_AnoLectivo As String = "PK_AnoLectivo"
			Public Shared Activo As String = "Activo"
			Public Shared Ano As String = "Ano"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared P1DataFim As String = "P1DataFim"
			Public Shared P1DataInicio As String = "P1DataInicio"
			Public Shared P2DataFim As String = "P2DataFim"
			Public Shared P2DataInicio As String = "P2DataInicio"
			Public Shared P3DataFim As String = "P3DataFim"
			Public Shared P3DataInicio As String = "P3DataInicio"
			Public Shared PeriodoActivo As String = "PeriodoActivo"
		End Structure
#End Region
	End Class
End Namespace
