Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the AbonosVinculoDescontos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class AbonosVinculoDesconto
		Inherits ActiveRecord(Of AbonosVinculoDesconto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record for insertion. The schema is ensured first, then the standard
		''' defaults are applied, and the record is flagged new so that saving it inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults runs only when useDatabaseDefaults is True. When it is False, no default
		''' step runs at all, unlike the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The single path to the base SetDefaults, shared by the parameterless, key and column
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its Id. The record is not marked new, so it stands for the
		''' loaded row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching columnName against columnValue. Use a string from Columns so that the
		''' name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor so that the schema exists before defaults or loading
		''' touch the columns.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the shared schema lazily on first access, so CreateQuery and the typed column
		''' accessors work without an instance.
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
		''' Runs its body only once per type, guarded by IsSchemaInitialized. It adds eight columns
		''' whose order fixes the indexes used by the typed column accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The class name is singular, but the table it is bound to is
				' AbonosVinculoDescontos, on the SubSonicProviderVencimentos provider.
				Dim schema As New TableSchema.Table("AbonosVinculoDescontos", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Id is a non-nullable, auto-increment Int32 primary key at index 0.
				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = True
				colvarId.IsNullable = False
				colvarId.IsPrimaryKey = True
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				' Five Boolean flags follow at indexes 1 to 5, all nullable.
				Dim colvarAdse As New TableSchema.TableColumn(schema)
				colvarAdse.ColumnName = "Adse"
				colvarAdse.DataType = DbType.Boolean
				colvarAdse.MaxLength = 0
				colvarAdse.AutoIncrement = False
				colvarAdse.IsNullable = True
				colvarAdse.IsPrimaryKey = False
				colvarAdse.IsForeignKey = False
				colvarAdse.IsReadOnly = False
				schema.Columns.Add(colvarAdse)

				Dim colvarCga As New TableSchema.TableColumn(schema)
				colvarCga.ColumnName = "Cga"
				colvarCga.DataType = DbType.Boolean
				colvarCga.MaxLength = 0
				colvarCga.AutoIncrement = False
				colvarCga.IsNullable = True
				colvarCga.IsPrimaryKey = False
				colvarCga.IsForeignKey = False
				colvarCga.IsReadOnly = False
				schema.Columns.Add(colvarCga)

				Dim colvarIrs As New TableSchema.TableColumn(schema)
				colvarIrs.ColumnName = "Irs"
				colvarIrs.DataType = DbType.Boolean
				colvarIrs.MaxLength = 0
				colvarIrs.AutoIncrement = False
				colvarIrs.IsNullable = True
				colvarIrs.IsPrimaryKey = False
				colvarIrs.IsForeignKey = False
				colvarIrs.IsReadOnly = False
				schema.Columns.Add(colvarIrs)

				Dim colvarSs As New TableSchema.TableColumn(schema)
				colvarSs.ColumnName = "Ss"
				colvarSs.DataType = DbType.Boolean
				colvarSs.MaxLength = 0
				colvarSs.AutoIncrement = False
				colvarSs.IsNullable = True
				colvarSs.IsPrimaryKey = False
				colvarSs.IsForeignKey = False
				colvarSs.IsReadOnly = False
				schema.Columns.Add(colvarSs)

				Dim colvarSS10Perc As New TableSchema.TableColumn(schema)
				colvarSS10Perc.ColumnName = "SS10Perc"
				colvarSS10Perc.DataType = DbType.Boolean
				colvarSS10Perc.MaxLength = 0
				colvarSS10Perc.AutoIncrement = False
				colvarSS10Perc.IsNullable = True
				colvarSS10Perc.IsPrimaryKey = False
				colvarSS10Perc.IsForeignKey = False
				colvarSS10Perc.IsReadOnly = False
				schema.Columns.Add(colvarSS10Perc)

				' IDAbono and IDVinculo are nullable Int32 columns at indexes 6 and 7. Unlike the
				' foreign keys in other tables, they are not flagged as foreign keys here.
				Dim colvarIDAbono As New TableSchema.TableColumn(schema)
				colvarIDAbono.ColumnName = "IDAbono"
				colvarIDAbono.DataType = DbType.Int32
				colvarIDAbono.MaxLength = 0
				colvarIDAbono.AutoIncrement = False
				colvarIDAbono.IsNullable = True
				colvarIDAbono.IsPrimaryKey = False
				colvarIDAbono.IsForeignKey = False
				colvarIDAbono.IsReadOnly = False
				schema.Columns.Add(colvarIDAbono)

				Dim colvarIDVinculo As New TableSchema.TableColumn(schema)
				colvarIDVinculo.ColumnName = "IDVinculo"
				colvarIDVinculo.DataType = DbType.Int32
				colvarIDVinculo.MaxLength = 0
				colvarIDVinculo.AutoIncrement = False
				colvarIDVinculo.IsNullable = True
				colvarIDVinculo.IsPrimaryKey = False
				colvarIDVinculo.IsForeignKey = False
				colvarIDVinculo.IsReadOnly = False
				schema.Columns.Add(colvarIDVinculo)

				' Set before registration, so Schema returns the finished table from here on.
				BaseSchema = schema
				' Registers the schema with the same provider name used to build the table.
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("AbonosVinculoDescontos", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so that the schema is built before the query.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, with no nullable handling.
		''' </summary>
		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Id)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		<XmlAttribute("Adse")> _
		Public Property Adse() As Boolean
			Get
				' A null flag reads as False, so False and null look the same here. AdseHasValue
				' distinguishes them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Adse)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Adse, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears Adse to null. Setting True writes False only when the column is
		''' null and keeps an existing True. Example: a null Adse becomes False and AdseHasValue
		''' reads True, while Adse still reads False as before.
		''' </summary>
		<XmlIgnore()> _
		Public Property AdseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Adse) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Adse)
				If Not value Then
					SetColumnValue(Columns.Adse, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Adse, False)
				End If
			End Set
		End Property

		<XmlAttribute("Cga")> _
		Public Property Cga() As Boolean
			Get
				' Null reads as False, as with every flag in this class.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Cga)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Cga, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so serialised output shows False for both a null and a stored False.
		''' </summary>
		<XmlIgnore()> _
		Public Property CgaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Cga) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Cga)
				If Not value Then
					SetColumnValue(Columns.Cga, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cga, False)
				End If
			End Set
		End Property

		<XmlAttribute("Irs")> _
		Public Property Irs() As Boolean
			Get
				' Null reads as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Irs)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Irs, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as the other flag HasValue setters.
		''' </summary>
		<XmlIgnore()> _
		Public Property IrsHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Irs) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Irs)
				If Not value Then
					SetColumnValue(Columns.Irs, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Irs, False)
				End If
			End Set
		End Property

		<XmlAttribute("Ss")> _
		Public Property Ss() As Boolean
			Get
				' Null reads as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ss)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ss, value)
			End Set
		End Property

		''' <summary>
		''' False clears Ss; True fills in False only if it is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property SsHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ss) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ss)
				If Not value Then
					SetColumnValue(Columns.Ss, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ss, False)
				End If
			End Set
		End Property

		<XmlAttribute("SS10Perc")> _
		Public Property SS10Perc() As Boolean
			Get
				' Null reads as False. SS10Perc is stored separately from Ss, and this class sets
				' no rule between the two.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SS10Perc)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SS10Perc, value)
			End Set
		End Property

		''' <summary>
		''' Same nullness rule as the other flags.
		''' </summary>
		<XmlIgnore()> _
		Public Property SS10PercHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SS10Perc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SS10Perc)
				If Not value Then
					SetColumnValue(Columns.SS10Perc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SS10Perc, False)
				End If
			End Set
		End Property

		<XmlAttribute("IDAbono")> _
		Public Property IDAbono() As Integer
			Get
				' A null IDAbono reads as 0. Use IDAbonoHasValue to tell whether a value is
				' present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDAbono)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDAbono, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores 0 as the id. Setting False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDAbonoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDAbono) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDAbono)
				If Not value Then
					SetColumnValue(Columns.IDAbono, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDAbono, 0)
				End If
			End Set
		End Property

		<XmlAttribute("IDVinculo")> _
		Public Property IDVinculo() As Integer
			Get
				' A null IDVinculo reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDVinculo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDVinculo, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as IDAbonoHasValue.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDVinculoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDVinculo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDVinculo)
				If Not value Then
					SetColumnValue(Columns.IDVinculo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDVinculo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema. All eight accessors depend on
		''' that order.
		''' </summary>
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AdseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CgaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property IrsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property SsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property SS10PercColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property IDAbonoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is the last column, IDVinculo.
		''' </summary>
		Public Shared ReadOnly Property IDVinculoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings used by every property. Each must match the ColumnName set
		''' in GetTableSchema exactly.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB structure needs at least one instance member, so this field exists only to let
			''' Columns compile.
			''' </summary>
			Dim x As Integer
			Public Shared Id As String = "Id"
			Public Shared Adse As String = "Adse"
			Public Shared Cga As String = "Cga"
			Public Shared Irs As String = "Irs"
			Public Shared Ss As String = "Ss"
			Public Shared SS10Perc As String = "SS10Perc"
			Public Shared IDAbono As String = "IDAbono"
			Public Shared IDVinculo As String = "IDVinculo"
		End Structure
#End Region
	End Class
End Namespace
