Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Fct table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Fct
		Inherits ActiveRecord(Of Fct)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is built first because the defaults and accessors read it. Defaults follow,
		''' then MarkNew marks the record for insert on save.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is not called here. False leaves no defaults applied; True applies
		''' ForceDefaults.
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
		''' Loads the row whose PK_Fct equals keyID, after defaults are set; loaded values replace
		''' those defaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings so that it matches the schema name
		''' exactly.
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
		''' <summary>
		''' Lazy accessor for shared callers such as CreateQuery and the typed accessors; it builds
		''' the schema on first use.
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
		''' Builds the D_Fct table once, guarded by IsSchemaInitialized, with eighteen columns in a
		''' fixed order (indexes 0 to 17) that the typed accessors read by position. It then stores
		''' the table in BaseSchema and registers it with the provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Fct", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0, the only non-nullable, auto-increment column, and the primary key.
				Dim colvarPk_Fct As New TableSchema.TableColumn(schema)
				colvarPk_Fct.ColumnName = "PK_Fct"
				colvarPk_Fct.DataType = DbType.Int32
				colvarPk_Fct.MaxLength = 0
				colvarPk_Fct.AutoIncrement = True
				colvarPk_Fct.IsNullable = False
				colvarPk_Fct.IsPrimaryKey = True
				colvarPk_Fct.IsForeignKey = False
				colvarPk_Fct.IsReadOnly = False
				schema.Columns.Add(colvarPk_Fct)

				' Indexes 1 to 12 are four groups of three string columns with suffixes 10, 11 and
				' 12, added group by group in the order CE, CI, Entidade, FCT. For example, CE12
				' is index 3 and CI10 is index 4.
				Dim colvarCE10 As New TableSchema.TableColumn(schema)
				colvarCE10.ColumnName = "CE10"
				colvarCE10.DataType = DbType.String
				colvarCE10.MaxLength = 0
				colvarCE10.AutoIncrement = False
				colvarCE10.IsNullable = True
				colvarCE10.IsPrimaryKey = False
				colvarCE10.IsForeignKey = False
				colvarCE10.IsReadOnly = False
				schema.Columns.Add(colvarCE10)

				Dim colvarCE11 As New TableSchema.TableColumn(schema)
				colvarCE11.ColumnName = "CE11"
				colvarCE11.DataType = DbType.String
				colvarCE11.MaxLength = 0
				colvarCE11.AutoIncrement = False
				colvarCE11.IsNullable = True
				colvarCE11.IsPrimaryKey = False
				colvarCE11.IsForeignKey = False
				colvarCE11.IsReadOnly = False
				schema.Columns.Add(colvarCE11)

				Dim colvarCE12 As New TableSchema.TableColumn(schema)
				colvarCE12.ColumnName = "CE12"
				colvarCE12.DataType = DbType.String
				colvarCE12.MaxLength = 0
				colvarCE12.AutoIncrement = False
				colvarCE12.IsNullable = True
				colvarCE12.IsPrimaryKey = False
				colvarCE12.IsForeignKey = False
				colvarCE12.IsReadOnly = False
				schema.Columns.Add(colvarCE12)

				Dim colvarCI10 As New TableSchema.TableColumn(schema)
				colvarCI10.ColumnName = "CI10"
				colvarCI10.DataType = DbType.String
				colvarCI10.MaxLength = 0
				colvarCI10.AutoIncrement = False
				colvarCI10.IsNullable = True
				colvarCI10.IsPrimaryKey = False
				colvarCI10.IsForeignKey = False
				colvarCI10.IsReadOnly = False
				schema.Columns.Add(colvarCI10)

				Dim colvarCI11 As New TableSchema.TableColumn(schema)
				colvarCI11.ColumnName = "CI11"
				colvarCI11.DataType = DbType.String
				colvarCI11.MaxLength = 0
				colvarCI11.AutoIncrement = False
				colvarCI11.IsNullable = True
				colvarCI11.IsPrimaryKey = False
				colvarCI11.IsForeignKey = False
				colvarCI11.IsReadOnly = False
				schema.Columns.Add(colvarCI11)

				Dim colvarCI12 As New TableSchema.TableColumn(schema)
				colvarCI12.ColumnName = "CI12"
				colvarCI12.DataType = DbType.String
				colvarCI12.MaxLength = 0
				colvarCI12.AutoIncrement = False
				colvarCI12.IsNullable = True
				colvarCI12.IsPrimaryKey = False
				colvarCI12.IsForeignKey = False
				colvarCI12.IsReadOnly = False
				schema.Columns.Add(colvarCI12)

				Dim colvarEntidade10 As New TableSchema.TableColumn(schema)
				colvarEntidade10.ColumnName = "Entidade10"
				colvarEntidade10.DataType = DbType.String
				colvarEntidade10.MaxLength = 0
				colvarEntidade10.AutoIncrement = False
				colvarEntidade10.IsNullable = True
				colvarEntidade10.IsPrimaryKey = False
				colvarEntidade10.IsForeignKey = False
				colvarEntidade10.IsReadOnly = False
				schema.Columns.Add(colvarEntidade10)

				Dim colvarEntidade11 As New TableSchema.TableColumn(schema)
				colvarEntidade11.ColumnName = "Entidade11"
				colvarEntidade11.DataType = DbType.String
				colvarEntidade11.MaxLength = 0
				colvarEntidade11.AutoIncrement = False
				colvarEntidade11.IsNullable = True
				colvarEntidade11.IsPrimaryKey = False
				colvarEntidade11.IsForeignKey = False
				colvarEntidade11.IsReadOnly = False
				schema.Columns.Add(colvarEntidade11)

				Dim colvarEntidade12 As New TableSchema.TableColumn(schema)
				colvarEntidade12.ColumnName = "Entidade12"
				colvarEntidade12.DataType = DbType.String
				colvarEntidade12.MaxLength = 0
				colvarEntidade12.AutoIncrement = False
				colvarEntidade12.IsNullable = True
				colvarEntidade12.IsPrimaryKey = False
				colvarEntidade12.IsForeignKey = False
				colvarEntidade12.IsReadOnly = False
				schema.Columns.Add(colvarEntidade12)

				Dim colvarFCT10 As New TableSchema.TableColumn(schema)
				colvarFCT10.ColumnName = "FCT10"
				colvarFCT10.DataType = DbType.String
				colvarFCT10.MaxLength = 0
				colvarFCT10.AutoIncrement = False
				colvarFCT10.IsNullable = True
				colvarFCT10.IsPrimaryKey = False
				colvarFCT10.IsForeignKey = False
				colvarFCT10.IsReadOnly = False
				schema.Columns.Add(colvarFCT10)

				Dim colvarFCT11 As New TableSchema.TableColumn(schema)
				colvarFCT11.ColumnName = "FCT11"
				colvarFCT11.DataType = DbType.String
				colvarFCT11.MaxLength = 0
				colvarFCT11.AutoIncrement = False
				colvarFCT11.IsNullable = True
				colvarFCT11.IsPrimaryKey = False
				colvarFCT11.IsForeignKey = False
				colvarFCT11.IsReadOnly = False
				schema.Columns.Add(colvarFCT11)

				Dim colvarFCT12 As New TableSchema.TableColumn(schema)
				colvarFCT12.ColumnName = "FCT12"
				colvarFCT12.DataType = DbType.String
				colvarFCT12.MaxLength = 0
				colvarFCT12.AutoIncrement = False
				colvarFCT12.IsNullable = True
				colvarFCT12.IsPrimaryKey = False
				colvarFCT12.IsForeignKey = False
				colvarFCT12.IsReadOnly = False
				schema.Columns.Add(colvarFCT12)

				' Index 13, a nullable string.
				Dim colvarFinalFCT As New TableSchema.TableColumn(schema)
				colvarFinalFCT.ColumnName = "FinalFCT"
				colvarFinalFCT.DataType = DbType.String
				colvarFinalFCT.MaxLength = 0
				colvarFinalFCT.AutoIncrement = False
				colvarFinalFCT.IsNullable = True
				colvarFinalFCT.IsPrimaryKey = False
				colvarFinalFCT.IsForeignKey = False
				colvarFinalFCT.IsReadOnly = False
				schema.Columns.Add(colvarFinalFCT)

				' Index 14, the only integer column apart from the key and the only declared
				' foreign key, pointing at D_HabilitacoesSecundario.
				Dim colvarFk_HabilitacoesSecundario As New TableSchema.TableColumn(schema)
				colvarFk_HabilitacoesSecundario.ColumnName = "FK_HabilitacoesSecundario"
				colvarFk_HabilitacoesSecundario.DataType = DbType.Int32
				colvarFk_HabilitacoesSecundario.MaxLength = 0
				colvarFk_HabilitacoesSecundario.AutoIncrement = False
				colvarFk_HabilitacoesSecundario.IsNullable = True
				colvarFk_HabilitacoesSecundario.IsPrimaryKey = False
				colvarFk_HabilitacoesSecundario.IsForeignKey = True
				colvarFk_HabilitacoesSecundario.IsReadOnly = False
				colvarFk_HabilitacoesSecundario.ForeignKeyTableName = "D_HabilitacoesSecundario"
				schema.Columns.Add(colvarFk_HabilitacoesSecundario)

				' Indexes 15 to 17 are the Horas columns. They are stored as strings, so their
				' properties return text with no numeric conversion.
				Dim colvarHoras10 As New TableSchema.TableColumn(schema)
				colvarHoras10.ColumnName = "Horas10"
				colvarHoras10.DataType = DbType.String
				colvarHoras10.MaxLength = 0
				colvarHoras10.AutoIncrement = False
				colvarHoras10.IsNullable = True
				colvarHoras10.IsPrimaryKey = False
				colvarHoras10.IsForeignKey = False
				colvarHoras10.IsReadOnly = False
				schema.Columns.Add(colvarHoras10)

				Dim colvarHoras11 As New TableSchema.TableColumn(schema)
				colvarHoras11.ColumnName = "Horas11"
				colvarHoras11.DataType = DbType.String
				colvarHoras11.MaxLength = 0
				colvarHoras11.AutoIncrement = False
				colvarHoras11.IsNullable = True
				colvarHoras11.IsPrimaryKey = False
				colvarHoras11.IsForeignKey = False
				colvarHoras11.IsReadOnly = False
				schema.Columns.Add(colvarHoras11)

				Dim colvarHoras12 As New TableSchema.TableColumn(schema)
				colvarHoras12.ColumnName = "Horas12"
				colvarHoras12.DataType = DbType.String
				colvarHoras12.MaxLength = 0
				colvarHoras12.AutoIncrement = False
				colvarHoras12.IsNullable = True
				colvarHoras12.IsPrimaryKey = False
				colvarHoras12.IsForeignKey = False
				colvarHoras12.IsReadOnly = False
				schema.Columns.Add(colvarHoras12)

				' Assigned only once every column has been added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_Fct", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over D_Fct. It goes through Schema, so no instance is needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read, because the key column is non-nullable.
		''' </summary>
		<XmlAttribute("Pk_Fct")> _
		Public Property Pk_Fct() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Fct)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Fct, value)
			End Set
		End Property

		''' <summary>
		''' String properties pass the stored value straight through, with no NULL-to-default
		''' mapping.
		''' </summary>
		<XmlAttribute("CE10")> _
		Public Property CE10() As String
			Get
				Return GetColumnValue(Of String)(Columns.CE10)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CE10, value)
			End Set
		End Property

		<XmlAttribute("CE11")> _
		Public Property CE11() As String
			Get
				Return GetColumnValue(Of String)(Columns.CE11)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CE11, value)
			End Set
		End Property

		<XmlAttribute("CE12")> _
		Public Property CE12() As String
			Get
				Return GetColumnValue(Of String)(Columns.CE12)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CE12, value)
			End Set
		End Property

		<XmlAttribute("CI10")> _
		Public Property CI10() As String
			Get
				Return GetColumnValue(Of String)(Columns.CI10)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CI10, value)
			End Set
		End Property

		<XmlAttribute("CI11")> _
		Public Property CI11() As String
			Get
				Return GetColumnValue(Of String)(Columns.CI11)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CI11, value)
			End Set
		End Property

		<XmlAttribute("CI12")> _
		Public Property CI12() As String
			Get
				Return GetColumnValue(Of String)(Columns.CI12)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CI12, value)
			End Set
		End Property

		<XmlAttribute("Entidade10")> _
		Public Property Entidade10() As String
			Get
				Return GetColumnValue(Of String)(Columns.Entidade10)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entidade10, value)
			End Set
		End Property

		<XmlAttribute("Entidade11")> _
		Public Property Entidade11() As String
			Get
				Return GetColumnValue(Of String)(Columns.Entidade11)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entidade11, value)
			End Set
		End Property

		<XmlAttribute("Entidade12")> _
		Public Property Entidade12() As String
			Get
				Return GetColumnValue(Of String)(Columns.Entidade12)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Entidade12, value)
			End Set
		End Property

		<XmlAttribute("FCT10")> _
		Public Property FCT10() As String
			Get
				Return GetColumnValue(Of String)(Columns.FCT10)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FCT10, value)
			End Set
		End Property

		<XmlAttribute("FCT11")> _
		Public Property FCT11() As String
			Get
				Return GetColumnValue(Of String)(Columns.FCT11)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FCT11, value)
			End Set
		End Property

		<XmlAttribute("FCT12")> _
		Public Property FCT12() As String
			Get
				Return GetColumnValue(Of String)(Columns.FCT12)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FCT12, value)
			End Set
		End Property

		<XmlAttribute("FinalFCT")> _
		Public Property FinalFCT() As String
			Get
				Return GetColumnValue(Of String)(Columns.FinalFCT)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.FinalFCT, value)
			End Set
		End Property

		''' <summary>
		''' The only nullable integer in this class. NULL reads as 0, so 0 and NULL cannot be told
		''' apart without the HasValue companion.
		''' </summary>
		<XmlAttribute("Fk_HabilitacoesSecundario")> _
		Public Property Fk_HabilitacoesSecundario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HabilitacoesSecundario, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML. False writes NULL; True writes 0 only if the
		''' column is NULL. Example: with FK_HabilitacoesSecundario at 5, setting True leaves 5;
		''' setting False and then True leaves 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_HabilitacoesSecundarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario)
				If Not value Then
					SetColumnValue(Columns.Fk_HabilitacoesSecundario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HabilitacoesSecundario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text, not a number, so any numeric use must parse it first.
		''' </summary>
		<XmlAttribute("Horas10")> _
		Public Property Horas10() As String
			Get
				Return GetColumnValue(Of String)(Columns.Horas10)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Horas10, value)
			End Set
		End Property

		<XmlAttribute("Horas11")> _
		Public Property Horas11() As String
			Get
				Return GetColumnValue(Of String)(Columns.Horas11)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Horas11, value)
			End Set
		End Property

		<XmlAttribute("Horas12")> _
		Public Property Horas12() As String
			Get
				Return GetColumnValue(Of String)(Columns.Horas12)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Horas12, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional accessor; the index must match the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_FctColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CE10Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CE11Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CE12Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CI10Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CI11Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CI12Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Entidade10Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Entidade11Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Entidade12Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property FCT10Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property FCT11Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property FCT12Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property FinalFCTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14, because FK_HabilitacoesSecundario is the fifteenth column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_HabilitacoesSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Horas10Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Horas11Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17 is the last column. A column appended to the schema would need an accessor at
		''' index 18.
		''' </summary>
		Public Shared ReadOnly Property Horas12Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Names used by the properties and by LoadByParam callers. Each must equal the schema's
		''' ColumnName string exactly; for example, property Fk_HabilitacoesSecundario uses
		''' "FK_HabilitacoesSecundario".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must have at least one instance member; all the other
			''' members here are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Fct As String = "PK_Fct"
			Public Shared CE10 As String = "CE10"
			Public Shared CE11 As String = "CE11"
			Public Shared CE12 As String = "CE12"
			Public Shared CI10 As String = "CI10"
			Public Shared CI11 As String = "CI11"
			Public Shared CI12 As String = "CI12"
			Public Shared Entidade10 As String = "Entidade10"
			Public Shared Entidade11 As String = "Entidade11"
			Public Shared Entidade12 As String = "Entidade12"
			Public Shared FCT10 As String = "FCT10"
			Public Shared FCT11 As String = "FCT11"
			Public Shared FCT12 As String = "FCT12"
			Public Shared FinalFCT As String = "FinalFCT"
			''' <summary>
			''' A Shared mutable field, not a Const. Reassigning it would redirect the property and
			''' any caller that uses it.
			''' </summary>
			Public Shared Fk_HabilitacoesSecundario As String = "FK_HabilitacoesSecundario"
			Public Shared Horas10 As String = "Horas10"
			Public Shared Horas11 As String = "Horas11"
			Public Shared Horas12 As String = "Horas12"
		End Structure
#End Region
	End Class
End Namespace
