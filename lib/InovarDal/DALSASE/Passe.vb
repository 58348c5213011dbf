Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_Passe table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Passe
		Inherits ActiveRecord(Of Passe)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared schema before SetDefaults, since defaulting works over the
		''' column list. MarkNew then flags the record as not yet stored.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True runs ForceDefaults instead of SetDefaults. False skips both, so all nine columns
		''' start without defaults from this constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The one place the defaulting constructors call SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row whose primary key equals keyID. Schema setup and defaults come first, so
		''' the loaded values land on a fully described record.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column/value pair. Passing a name from Columns, such as
		''' Columns.Fk_FichaTransporte, keeps the name consistent with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, so it can run from both the constructors and the Schema property, with or
		''' without an instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the description the first time anything asks for it. The typed column accessors
		''' and CreateQuery depend on this check.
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
		''' Runs its body only while IsSchemaInitialized is false. It describes nine columns in a
		''' fixed order, assigns BaseSchema and registers the table with the SubSonicProviderSase
		''' provider. The order is relied on positionally: Pk_Passe is 0, then
		''' Fk_EmpresaTransportadora, Fk_FichaTransporte, Fk_LocalEntrada, LevantouPasseNoMes, Mes,
		''' RequisitaPasseMesSeguinte, ValorAPagar, and ValorTotalPasse at 8.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_Passe", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' An auto-increment, non-nullable key, so new rows get their number from the
				' database on insert.
				Dim colvarPk_Passe As New TableSchema.TableColumn(schema)
				colvarPk_Passe.ColumnName = "PK_Passe"
				colvarPk_Passe.DataType = DbType.Int32
				colvarPk_Passe.MaxLength = 0
				colvarPk_Passe.AutoIncrement = True
				colvarPk_Passe.IsNullable = False
				colvarPk_Passe.IsPrimaryKey = True
				colvarPk_Passe.IsForeignKey = False
				colvarPk_Passe.IsReadOnly = False
				schema.Columns.Add(colvarPk_Passe)

				' Each of the three foreign keys here is nullable and records only its target
				' table name. This class exposes them as plain Integer ids, not as loaded related
				' records.
				Dim colvarFk_EmpresaTransportadora As New TableSchema.TableColumn(schema)
				colvarFk_EmpresaTransportadora.ColumnName = "FK_EmpresaTransportadora"
				colvarFk_EmpresaTransportadora.DataType = DbType.Int32
				colvarFk_EmpresaTransportadora.MaxLength = 0
				colvarFk_EmpresaTransportadora.AutoIncrement = False
				colvarFk_EmpresaTransportadora.IsNullable = True
				colvarFk_EmpresaTransportadora.IsPrimaryKey = False
				colvarFk_EmpresaTransportadora.IsForeignKey = True
				colvarFk_EmpresaTransportadora.IsReadOnly = False
				colvarFk_EmpresaTransportadora.ForeignKeyTableName = "S_EmpresaTransportadora"
				schema.Columns.Add(colvarFk_EmpresaTransportadora)

				Dim colvarFk_FichaTransporte As New TableSchema.TableColumn(schema)
				colvarFk_FichaTransporte.ColumnName = "FK_FichaTransporte"
				colvarFk_FichaTransporte.DataType = DbType.Int32
				colvarFk_FichaTransporte.MaxLength = 0
				colvarFk_FichaTransporte.AutoIncrement = False
				colvarFk_FichaTransporte.IsNullable = True
				colvarFk_FichaTransporte.IsPrimaryKey = False
				colvarFk_FichaTransporte.IsForeignKey = True
				colvarFk_FichaTransporte.IsReadOnly = False
				colvarFk_FichaTransporte.ForeignKeyTableName = "S_FichaTransporte"
				schema.Columns.Add(colvarFk_FichaTransporte)

				Dim colvarFk_LocalEntrada As New TableSchema.TableColumn(schema)
				colvarFk_LocalEntrada.ColumnName = "FK_LocalEntrada"
				colvarFk_LocalEntrada.DataType = DbType.Int32
				colvarFk_LocalEntrada.MaxLength = 0
				colvarFk_LocalEntrada.AutoIncrement = False
				colvarFk_LocalEntrada.IsNullable = True
				colvarFk_LocalEntrada.IsPrimaryKey = False
				colvarFk_LocalEntrada.IsForeignKey = True
				colvarFk_LocalEntrada.IsReadOnly = False
				colvarFk_LocalEntrada.ForeignKeyTableName = "S_LocalEntrada"
				schema.Columns.Add(colvarFk_LocalEntrada)

				' The two flag columns are nullable bits. Their properties read null as False, so
				' the HasValue companions are the only way to see a missing flag.
				Dim colvarLevantouPasseNoMes As New TableSchema.TableColumn(schema)
				colvarLevantouPasseNoMes.ColumnName = "LevantouPasseNoMes"
				colvarLevantouPasseNoMes.DataType = DbType.Boolean
				colvarLevantouPasseNoMes.MaxLength = 0
				colvarLevantouPasseNoMes.AutoIncrement = False
				colvarLevantouPasseNoMes.IsNullable = True
				colvarLevantouPasseNoMes.IsPrimaryKey = False
				colvarLevantouPasseNoMes.IsForeignKey = False
				colvarLevantouPasseNoMes.IsReadOnly = False
				schema.Columns.Add(colvarLevantouPasseNoMes)

				' Stored as a nullable Int32 with no range rule in this code. Any Integer the
				' caller sets is written as given.
				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				Dim colvarRequisitaPasseMesSeguinte As New TableSchema.TableColumn(schema)
				colvarRequisitaPasseMesSeguinte.ColumnName = "RequisitaPasseMesSeguinte"
				colvarRequisitaPasseMesSeguinte.DataType = DbType.Boolean
				colvarRequisitaPasseMesSeguinte.MaxLength = 0
				colvarRequisitaPasseMesSeguinte.AutoIncrement = False
				colvarRequisitaPasseMesSeguinte.IsNullable = True
				colvarRequisitaPasseMesSeguinte.IsPrimaryKey = False
				colvarRequisitaPasseMesSeguinte.IsForeignKey = False
				colvarRequisitaPasseMesSeguinte.IsReadOnly = False
				schema.Columns.Add(colvarRequisitaPasseMesSeguinte)

				' Both amount columns use DbType.Decimal and allow null. Their getters turn null
				' into 0.
				Dim colvarValorAPagar As New TableSchema.TableColumn(schema)
				colvarValorAPagar.ColumnName = "ValorAPagar"
				colvarValorAPagar.DataType = DbType.Decimal
				colvarValorAPagar.MaxLength = 0
				colvarValorAPagar.AutoIncrement = False
				colvarValorAPagar.IsNullable = True
				colvarValorAPagar.IsPrimaryKey = False
				colvarValorAPagar.IsForeignKey = False
				colvarValorAPagar.IsReadOnly = False
				schema.Columns.Add(colvarValorAPagar)

				Dim colvarValorTotalPasse As New TableSchema.TableColumn(schema)
				colvarValorTotalPasse.ColumnName = "ValorTotalPasse"
				colvarValorTotalPasse.DataType = DbType.Decimal
				colvarValorTotalPasse.MaxLength = 0
				colvarValorTotalPasse.AutoIncrement = False
				colvarValorTotalPasse.IsNullable = True
				colvarValorTotalPasse.IsPrimaryKey = False
				colvarValorTotalPasse.IsForeignKey = False
				colvarValorTotalPasse.IsReadOnly = False
				schema.Columns.Add(colvarValorTotalPasse)

				' Registering under "S_Passe" pairs this description with the table name used in
				' the Table constructor above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_Passe", schema)
			End If
		End Sub

		''' <summary>
		''' Reads Schema rather than BaseSchema, so the query never starts from an uninitialized
		''' description.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read straight as Integer because the column cannot be null. Its value is 0
		''' until the database assigns one.
		''' </summary>
		<XmlAttribute("Pk_Passe")> _
		Public Property Pk_Passe() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Passe)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Passe, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0, so a record with no carrier and one pointing at id 0 read the
		''' same; Fk_EmpresaTransportadoraHasValue separates them. Assigning any value makes the
		''' column non-null.
		''' </summary>
		<XmlAttribute("Fk_EmpresaTransportadora")> _
		Public Property Fk_EmpresaTransportadora() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EmpresaTransportadora)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EmpresaTransportadora, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this helper out of serialized output. Setting False clears the column to
		''' null. Setting True writes 0 only when it is null, so an existing id such as 12 survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EmpresaTransportadoraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EmpresaTransportadora) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EmpresaTransportadora)
				If Not value Then
					SetColumnValue(Columns.Fk_EmpresaTransportadora, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EmpresaTransportadora, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as the other foreign keys. Test Fk_FichaTransporteHasValue before
		''' treating 0 as a real id.
		''' </summary>
		<XmlAttribute("Fk_FichaTransporte")> _
		Public Property Fk_FichaTransporte() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaTransporte)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FichaTransporte, value)
			End Set
		End Property

		''' <summary>
		''' False nulls the column. True on a null column stores 0. True on a set column changes
		''' nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FichaTransporteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaTransporte) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FichaTransporte)
				If Not value Then
					SetColumnValue(Columns.Fk_FichaTransporte, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FichaTransporte, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 for null; assigning an Integer replaces any null.
		''' </summary>
		<XmlAttribute("Fk_LocalEntrada")> _
		Public Property Fk_LocalEntrada() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LocalEntrada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LocalEntrada, value)
			End Set
		End Property

		''' <summary>
		''' Clearing with False writes null. Setting True fills only a null column with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_LocalEntradaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LocalEntrada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LocalEntrada)
				If Not value Then
					SetColumnValue(Columns.Fk_LocalEntrada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LocalEntrada, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, so an unset flag and an explicit False look identical here.
		''' </summary>
		<XmlAttribute("LevantouPasseNoMes")> _
		Public Property LevantouPasseNoMes() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LevantouPasseNoMes)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.LevantouPasseNoMes, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null flag stores False, not True. For example, a null column set True
		''' then reads HasValue True and LevantouPasseNoMes False.
		''' </summary>
		<XmlIgnore()> _
		Public Property LevantouPasseNoMesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.LevantouPasseNoMes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.LevantouPasseNoMes)
				If Not value Then
					SetColumnValue(Columns.LevantouPasseNoMes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LevantouPasseNoMes, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null month reads as 0. Code that treats 0 as "no month" also catches null rows, and
		''' MesHasValue tells them apart.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True on a null column stores 0 and leaves a set month untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null maps to False on read. Any assignment stores the given Boolean and ends the null
		''' state.
		''' </summary>
		<XmlAttribute("RequisitaPasseMesSeguinte")> _
		Public Property RequisitaPasseMesSeguinte() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RequisitaPasseMesSeguinte)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RequisitaPasseMesSeguinte, value)
			End Set
		End Property

		''' <summary>
		''' When the column is null, setting True stores False as a placeholder. Assign
		''' RequisitaPasseMesSeguinte afterwards to record True.
		''' </summary>
		<XmlIgnore()> _
		Public Property RequisitaPasseMesSeguinteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RequisitaPasseMesSeguinte) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RequisitaPasseMesSeguinte)
				If Not value Then
					SetColumnValue(Columns.RequisitaPasseMesSeguinte, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RequisitaPasseMesSeguinte, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null amount reads as 0. For example, summing this property over rows holding 5.50,
		''' null and 2.00 gives 7.50, with the null row counted as zero.
		''' </summary>
		<XmlAttribute("ValorAPagar")> _
		Public Property ValorAPagar() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorAPagar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorAPagar, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True on a null amount stores 0, and an existing amount is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorAPagarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorAPagar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorAPagar)
				If Not value Then
					SetColumnValue(Columns.ValorAPagar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAPagar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, just like ValorAPagar. Nothing here ties the two amounts together; each
		''' is stored independently.
		''' </summary>
		<XmlAttribute("ValorTotalPasse")> _
		Public Property ValorTotalPasse() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalPasse)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorTotalPasse, value)
			End Set
		End Property

		''' <summary>
		''' The same three-way rule: False clears, True fills null with 0, and True over a value
		''' keeps it.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorTotalPasseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalPasse) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorTotalPasse)
				If Not value Then
					SetColumnValue(Columns.ValorTotalPasse, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorTotalPasse, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns Schema.Columns by fixed position. Reordering the Adds in
		''' GetTableSchema would make these return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Pk_PasseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EmpresaTransportadoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FichaTransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LocalEntradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is valid only while LevantouPasseNoMes stays the fifth column added.
		''' </summary>
		Public Shared ReadOnly Property LevantouPasseNoMesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property RequisitaPasseMesSeguinteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAPagarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the last of the nine columns. A column appended after ValorTotalPasse would
		''' need index 9, and inserting one earlier would shift this index.
		''' </summary>
		Public Shared ReadOnly Property ValorTotalPasseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These name strings are what the properties hand to GetColumnValue and SetColumnValue.
		''' They must match the ColumnName values set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' This instance field exists because a Visual Basic structure must declare at least
			''' one instance member. The column names themselves are shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Passe As String = "PK_Passe"
			Public Shared Fk_EmpresaTransportadora As String = "FK_EmpresaTransportadora"
			Public Shared Fk_FichaTransporte As String = "FK_FichaTransporte"
			Public Shared Fk_LocalEntrada As String = "FK_LocalEntrada"
			Public Shared LevantouPasseNoMes As String = "LevantouPasseNoMes"
			Public Shared Mes As String = "Mes"
			Public Shared RequisitaPasseMesSeguinte As String = "RequisitaPasseMesSeguinte"
			Public Shared ValorAPagar As String = "ValorAPagar"
			Public Shared ValorTotalPasse As String = "ValorTotalPasse"
		End Structure
#End Region
	End Class
End Namespace
