Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_EquipaPedagogicaSintesesIntercalares table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EquipaPedagogicaSintesesIntercalare
		Inherits ActiveRecord(Of EquipaPedagogicaSintesesIntercalare)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Prepares a new record for insertion. The schema is ensured, SetDefaults runs, and
		''' MarkNew makes a subsequent save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is not called on either branch here. Only a True argument fills columns,
		''' from database defaults, before the record is flagged new.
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
		''' Loads an existing row by PK_EquipaPedagogicaSintesesIntercalares. The defaults set just
		''' before are overwritten by the loaded data.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Selects by one column. columnName must be a database column name from Columns, for
		''' example "Periodo", not a property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor runs this first, so the shared schema exists before any column value is
		''' read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds BaseSchema the first time it is missing, letting static callers such as
		''' CreateQuery and the typed columns work with no instance.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Skips the whole build once BaseSchema is populated, so the table is constructed and
			' registered with the provider only on the first call.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_EquipaPedagogicaSintesesIntercalares", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The five Columns.Add calls fix positions 0 to 4 for the typed column accessors,
				' so any added or moved column must keep those indexes aligned.
				Dim colvarPk_EquipaPedagogicaSintesesIntercalares As New TableSchema.TableColumn(schema)
				colvarPk_EquipaPedagogicaSintesesIntercalares.ColumnName = "PK_EquipaPedagogicaSintesesIntercalares"
				colvarPk_EquipaPedagogicaSintesesIntercalares.DataType = DbType.Int32
				colvarPk_EquipaPedagogicaSintesesIntercalares.MaxLength = 0
				' The key is an identity value generated by the database, so new rows do not need
				' Pk_EquipaPedagogicaSintesesIntercalares set.
				colvarPk_EquipaPedagogicaSintesesIntercalares.AutoIncrement = True
				colvarPk_EquipaPedagogicaSintesesIntercalares.IsNullable = False
				colvarPk_EquipaPedagogicaSintesesIntercalares.IsPrimaryKey = True
				colvarPk_EquipaPedagogicaSintesesIntercalares.IsForeignKey = False
				colvarPk_EquipaPedagogicaSintesesIntercalares.IsReadOnly = False
				schema.Columns.Add(colvarPk_EquipaPedagogicaSintesesIntercalares)

				Dim colvarApreciacaoGlobal As New TableSchema.TableColumn(schema)
				colvarApreciacaoGlobal.ColumnName = "ApreciacaoGlobal"
				' The two text columns accept NULL, and their properties pass stored values
				' through without a HasValue companion.
				colvarApreciacaoGlobal.DataType = DbType.String
				colvarApreciacaoGlobal.MaxLength = 0
				colvarApreciacaoGlobal.AutoIncrement = False
				colvarApreciacaoGlobal.IsNullable = True
				colvarApreciacaoGlobal.IsPrimaryKey = False
				colvarApreciacaoGlobal.IsForeignKey = False
				colvarApreciacaoGlobal.IsReadOnly = False
				schema.Columns.Add(colvarApreciacaoGlobal)

				Dim colvarMedidasApoio As New TableSchema.TableColumn(schema)
				colvarMedidasApoio.ColumnName = "MedidasApoio"
				colvarMedidasApoio.DataType = DbType.String
				colvarMedidasApoio.MaxLength = 0
				colvarMedidasApoio.AutoIncrement = False
				colvarMedidasApoio.IsNullable = True
				colvarMedidasApoio.IsPrimaryKey = False
				colvarMedidasApoio.IsForeignKey = False
				colvarMedidasApoio.IsReadOnly = False
				schema.Columns.Add(colvarMedidasApoio)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				' The nullable Int32 columns, FK_Matricula and Periodo, are why their properties
				' map NULL to 0 and expose HasValue flags.
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarPeriodo As New TableSchema.TableColumn(schema)
				colvarPeriodo.ColumnName = "Periodo"
				colvarPeriodo.DataType = DbType.Int32
				colvarPeriodo.MaxLength = 0
				colvarPeriodo.AutoIncrement = False
				colvarPeriodo.IsNullable = True
				colvarPeriodo.IsPrimaryKey = False
				colvarPeriodo.IsForeignKey = False
				colvarPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarPeriodo)

				BaseSchema = schema
				' Registers the table by name on the SubSonicProviderEnsinoBasico provider,
				' matching the provider passed when the Table was constructed.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_EquipaPedagogicaSintesesIntercalares", schema)
			End If
		End Sub

		''' <summary>
		''' Going through the Schema property means this works even if no record of this type has
		''' been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EquipaPedagogicaSintesesIntercalares")> _
		Public Property Pk_EquipaPedagogicaSintesesIntercalares() As Integer
			Get
				' Read directly as Integer, because the key column is declared non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_EquipaPedagogicaSintesesIntercalares)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EquipaPedagogicaSintesesIntercalares, value)
			End Set
		End Property

		<XmlAttribute("ApreciacaoGlobal")> _
		Public Property ApreciacaoGlobal() As String
			Get
				' The stored text is returned as is; only the integer columns below substitute 0
				' for NULL.
				Return GetColumnValue(Of String)(Columns.ApreciacaoGlobal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ApreciacaoGlobal, value)
			End Set
		End Property

		<XmlAttribute("MedidasApoio")> _
		Public Property MedidasApoio() As String
			Get
				Return GetColumnValue(Of String)(Columns.MedidasApoio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MedidasApoio, value)
			End Set
		End Property

		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				' A NULL FK_Matricula is reported as 0, so 0 cannot be told from missing here; use
				' Fk_MatriculaHasValue.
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
				' False writes NULL. True writes 0 only over a NULL, so a current value such as 15
				' survives a True assignment.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Periodo")> _
		Public Property Periodo() As Integer
			Get
				' Periodo follows the same rule: NULL reads as 0, and PeriodoHasValue reveals
				' whether the column is actually set.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Assigning False clears Periodo to NULL. Assigning True turns NULL into 0 and
				' leaves a stored value, for example 3, in place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If Not value Then
					SetColumnValue(Columns.Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Periodo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EquipaPedagogicaSintesesIntercalaresColumn() As TableSchema.TableColumn
			Get
				' Each typed accessor indexes Schema.Columns by the position set in
				' GetTableSchema, starting with the key at 0.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ApreciacaoGlobalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property MedidasApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names consumed by GetColumnValue, SetColumnValue and
		''' LoadByParam callers. These must stay identical to the names given in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member; this field meets that
			''' rule, and only the shared strings are used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EquipaPedagogicaSintesesIntercalares As String = "PK_EquipaPedagogicaSintesesIntercalares"
			Public Shared ApreciacaoGlobal As String = "ApreciacaoGlobal"
			Public Shared MedidasApoio As String = "MedidasApoio"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Periodo As String = "Periodo"
		End Structure
#End Region
	End Class
End Namespace
