Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalCargos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalCargo
		Inherits ActiveRecord(Of PessoalCargo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built or reused first so that later column
		''' access has the table metadata. SetDefaults then fills column defaults, and MarkNew flags
		''' the row so that saving it inserts it rather than updating an existing row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the other constructors, this one never calls SetDefaults. When
		''' useDatabaseDefaults is True, ForceDefaults is called instead. When it is False, no
		''' defaults are applied at all before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper around the base SetDefaults, shared by the three constructors that start from
		''' defaults: the parameterless one and the two loading ones.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose primary key column, PK_PessoalCargo, matches keyID. The
		''' schema is prepared and defaults are set before the load runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against columnValue rather than by key. columnName should
		''' be a database name from the Columns structure, such as "FK_Pessoal", not the property
		''' name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor and by Schema. It only delegates to
		''' GetTableSchema, which does nothing once the schema is initialized, so calling it
		''' repeatedly is cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Built lazily. If BaseSchema is still Nothing because no record has been created yet, the
		''' table definition is built on first access. This lets shared members such as CreateQuery
		''' and the typed column properties work without constructing a record.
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
		''' Builds the PessoalCargos table definition once, stores it in BaseSchema and registers it
		''' with the provider. The order of the Columns.Add calls fixes each column's index. The
		''' typed column properties below read columns by position (FK_Cargo is 0, CreatedOn is 10),
		''' so inserting or reordering a column here shifts every later index and breaks them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is bound to the "SubSonicProviderPessoal" provider, so queries built
				' from this schema go through that provider.
				Dim schema As New TableSchema.Table("PessoalCargos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Every column except the key is declared nullable. That is why most value
				' properties below are paired with a HasValue property that reports or sets NULL.
				Dim colvarFk_Cargo As New TableSchema.TableColumn(schema)
				colvarFk_Cargo.ColumnName = "FK_Cargo"
				colvarFk_Cargo.DataType = DbType.Int32
				colvarFk_Cargo.MaxLength = 0
				colvarFk_Cargo.AutoIncrement = False
				colvarFk_Cargo.IsNullable = True
				colvarFk_Cargo.IsPrimaryKey = False
				colvarFk_Cargo.IsForeignKey = False
				colvarFk_Cargo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Cargo)

				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarDataInicio As New TableSchema.TableColumn(schema)
				colvarDataInicio.ColumnName = "DataInicio"
				colvarDataInicio.DataType = DbType.DateTime
				colvarDataInicio.MaxLength = 0
				colvarDataInicio.AutoIncrement = False
				colvarDataInicio.IsNullable = True
				colvarDataInicio.IsPrimaryKey = False
				colvarDataInicio.IsForeignKey = False
				colvarDataInicio.IsReadOnly = False
				schema.Columns.Add(colvarDataInicio)

				Dim colvarDataTermo As New TableSchema.TableColumn(schema)
				colvarDataTermo.ColumnName = "DataTermo"
				colvarDataTermo.DataType = DbType.DateTime
				colvarDataTermo.MaxLength = 0
				colvarDataTermo.AutoIncrement = False
				colvarDataTermo.IsNullable = True
				colvarDataTermo.IsPrimaryKey = False
				colvarDataTermo.IsForeignKey = False
				colvarDataTermo.IsReadOnly = False
				schema.Columns.Add(colvarDataTermo)

				Dim colvarHorasCargo As New TableSchema.TableColumn(schema)
				colvarHorasCargo.ColumnName = "HorasCargo"
				colvarHorasCargo.DataType = DbType.Double
				colvarHorasCargo.MaxLength = 0
				colvarHorasCargo.AutoIncrement = False
				colvarHorasCargo.IsNullable = True
				colvarHorasCargo.IsPrimaryKey = False
				colvarHorasCargo.IsForeignKey = False
				colvarHorasCargo.IsReadOnly = False
				schema.Columns.Add(colvarHorasCargo)

				Dim colvarReducaoCL As New TableSchema.TableColumn(schema)
				colvarReducaoCL.ColumnName = "ReducaoCL"
				colvarReducaoCL.DataType = DbType.Double
				colvarReducaoCL.MaxLength = 0
				colvarReducaoCL.AutoIncrement = False
				colvarReducaoCL.IsNullable = True
				colvarReducaoCL.IsPrimaryKey = False
				colvarReducaoCL.IsForeignKey = False
				colvarReducaoCL.IsReadOnly = False
				schema.Columns.Add(colvarReducaoCL)

				' This is the only non-nullable column, and it is AutoIncrement, so the database
				' assigns its value on insert. It sits eighth in the list, which is why
				' Pk_PessoalCargoColumn reads index 7.
				Dim colvarPk_PessoalCargo As New TableSchema.TableColumn(schema)
				colvarPk_PessoalCargo.ColumnName = "PK_PessoalCargo"
				colvarPk_PessoalCargo.DataType = DbType.Int32
				colvarPk_PessoalCargo.MaxLength = 0
				colvarPk_PessoalCargo.AutoIncrement = True
				colvarPk_PessoalCargo.IsNullable = False
				colvarPk_PessoalCargo.IsPrimaryKey = True
				colvarPk_PessoalCargo.IsForeignKey = False
				colvarPk_PessoalCargo.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalCargo)

				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				' The definition is kept on the class and also added to the provider under the
				' table name "PessoalCargos". A lookup by name through the provider therefore sees
				' these same columns.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalCargos", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a query on PessoalCargos. Going through Schema ensures the table definition
		''' exists even if no record has been created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_Cargo")> _
		Public Property Fk_Cargo() As Integer
			Get
				' A database NULL reads back as 0, so a missing FK_Cargo and a stored 0 look the
				' same here. Use Fk_CargoHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Cargo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writing any Integer, including 0, makes the column non-null. The only way to
				' store NULL is to set Fk_CargoHasValue to False.
				SetColumnValue(Columns.Fk_Cargo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML so that only the value attribute is serialized. Setting False writes
		''' NULL. Setting True fills a NULL column with the placeholder 0 but leaves an existing
		''' value alone: a stored 12 stays 12, while a NULL becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Cargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Cargo)
				If Not value Then
					SetColumnValue(Columns.Fk_Cargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Cargo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same NULL-as-0 rule as Fk_Cargo, so a year of 0 and a missing year read
		''' identically.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to NULL. Setting True stores 0 only when the column is
		''' currently NULL; an existing value such as 7 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-as-0 reading as the other Integer columns; check Fk_PessoalHasValue
		''' to tell NULL from 0.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL date comes back as the placeholder New DateTime(1900, 1, 1) rather than failing.
		''' A stored date equal to that placeholder cannot be told apart from NULL without
		''' DataInicioHasValue.
		''' </summary>
		<XmlAttribute("DataInicio")> _
		Public Property DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicio, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores the 1900 placeholder as a real value. After that,
		''' the getter and HasValue both treat it as set.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If Not value Then
					SetColumnValue(Columns.DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same 1900 placeholder for NULL as DataInicio, so both date ranges read as that
		''' day when unset.
		''' </summary>
		<XmlAttribute("DataTermo")> _
		Public Property DataTermo() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTermo)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataTermo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataTermoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTermo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataTermo)
				If Not value Then
					SetColumnValue(Columns.DataTermo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataTermo, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A Double column. NULL reads as 0, so a NULL and a stored 0 look alike, just as with the
		''' Integer properties.
		''' </summary>
		<XmlAttribute("HorasCargo")> _
		Public Property HorasCargo() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasCargo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasCargo, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL stores 0.0. Setting True on a stored value such as 22.5 leaves it
		''' unchanged. Setting False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasCargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasCargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasCargo)
				If Not value Then
					SetColumnValue(Columns.HorasCargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasCargo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-as-0 reading as HorasCargo; check ReducaoCLHasValue when a missing value must
		''' differ from 0.
		''' </summary>
		<XmlAttribute("ReducaoCL")> _
		Public Property ReducaoCL() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ReducaoCL)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ReducaoCL, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ReducaoCLHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ReducaoCL) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ReducaoCL)
				If Not value Then
					SetColumnValue(Columns.ReducaoCL, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ReducaoCL, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer with no NULL handling and no HasValue property, because the
		''' schema marks this key column as non-nullable.
		''' </summary>
		<XmlAttribute("Pk_PessoalCargo")> _
		Public Property Pk_PessoalCargo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalCargo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalCargo, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-as-0 rule as AnoLectivo; AnoCivilHasValue separates the two cases.
		''' </summary>
		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike the numeric and date properties, no placeholder is substituted for NULL, and
		''' there is no HasValue property. Callers must handle whatever the base returns for a NULL
		''' string.
		''' </summary>
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as the 1900 placeholder, like the other date columns.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup. Index 0 is correct only while FK_Cargo is the first column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_CargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property HorasCargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ReducaoCLColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 holds only while PK_PessoalCargo is the eighth column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalCargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10 is the last of the 11 columns defined in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by every property getter and setter, and accepted
		''' by the column-name constructor. Each string must match a ColumnName set in
		''' GetTableSchema. Note the casing difference: property Fk_Cargo maps to "FK_Cargo", and
		''' Pk_PessoalCargo maps to "PK_PessoalCargo".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Cargo As String = "FK_Cargo"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared DataInicio As String = "DataInicio"
			Public Shared DataTermo As String = "DataTermo"
			Public Shared HorasCargo As String = "HorasCargo"
			Public Shared ReducaoCL As String = "ReducaoCL"
			Public Shared Pk_PessoalCargo As String = "PK_PessoalCargo"
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
		End Structure
#End Region
	End Class
End Namespace
