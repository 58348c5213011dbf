Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosDescontos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosDesconto
		Inherits ActiveRecord(Of VencimentosDesconto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema before SetDefaults so the defaults apply to registered columns;
		''' MarkNew makes the next Save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With False, the record starts with no defaults; with True, ForceDefaults supplies the
		''' database-side defaults.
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
		''' Loads the row whose PK_VencimentosDesconto equals keyID. IDVencimento and IDDesconto are
		''' not keys, so the column/value constructor is needed to load by them.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from Columns, for example Columns.IDDesconto, so it matches a
		''' registered ColumnName.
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
		''' Builds the schema on first access if no instance has done so yet.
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
		''' Four columns are added in order: IDVencimento (0), ValorDesconto (1), IDDesconto (2) and
		''' PK_VencimentosDesconto (3). The typed column properties read those positions, so the
		''' order must not change.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosDescontos", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarIDVencimento As New TableSchema.TableColumn(schema)
				colvarIDVencimento.ColumnName = "IDVencimento"
				colvarIDVencimento.DataType = DbType.Int32
				colvarIDVencimento.MaxLength = 0
				colvarIDVencimento.AutoIncrement = False
				colvarIDVencimento.IsNullable = True
				colvarIDVencimento.IsPrimaryKey = False
				colvarIDVencimento.IsForeignKey = False
				colvarIDVencimento.IsReadOnly = False
				schema.Columns.Add(colvarIDVencimento)

				Dim colvarValorDesconto As New TableSchema.TableColumn(schema)
				colvarValorDesconto.ColumnName = "ValorDesconto"
				colvarValorDesconto.DataType = DbType.Double
				colvarValorDesconto.MaxLength = 0
				colvarValorDesconto.AutoIncrement = False
				colvarValorDesconto.IsNullable = True
				colvarValorDesconto.IsPrimaryKey = False
				colvarValorDesconto.IsForeignKey = False
				colvarValorDesconto.IsReadOnly = False
				schema.Columns.Add(colvarValorDesconto)

				' IDDesconto is nullable and IsForeignKey is False, so the schema records no
				' relation for it.
				Dim colvarIDDesconto As New TableSchema.TableColumn(schema)
				colvarIDDesconto.ColumnName = "IDDesconto"
				colvarIDDesconto.DataType = DbType.Int32
				colvarIDDesconto.MaxLength = 0
				colvarIDDesconto.AutoIncrement = False
				colvarIDDesconto.IsNullable = True
				colvarIDDesconto.IsPrimaryKey = False
				colvarIDDesconto.IsForeignKey = False
				colvarIDDesconto.IsReadOnly = False
				schema.Columns.Add(colvarIDDesconto)

				' The only primary key, auto-incremented and non-nullable, added last.
				Dim colvarPk_VencimentosDesconto As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosDesconto.ColumnName = "PK_VencimentosDesconto"
				colvarPk_VencimentosDesconto.DataType = DbType.Int32
				colvarPk_VencimentosDesconto.MaxLength = 0
				colvarPk_VencimentosDesconto.AutoIncrement = True
				colvarPk_VencimentosDesconto.IsNullable = False
				colvarPk_VencimentosDesconto.IsPrimaryKey = True
				colvarPk_VencimentosDesconto.IsForeignKey = False
				colvarPk_VencimentosDesconto.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosDesconto)

				' Assigning BaseSchema stops Schema from rebuilding; the provider registration
				' uses the same table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("VencimentosDescontos", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so the query always has a built table description.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null IDVencimento reads as 0; IDVencimentoHasValue tells the cases apart.
		''' </summary>
		<XmlAttribute("IDVencimento")> _
		Public Property IDVencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDVencimento, value)
			End Set
		End Property

		''' <summary>
		''' Example: stored 4. Setting True keeps 4 and setting False nulls it; a later True stores
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDVencimento)
				If Not value Then
					SetColumnValue(Columns.IDVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDVencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null ValorDesconto reads as 0, so serialized XML, which omits the XmlIgnore flag,
		''' cannot distinguish a null discount from a 0 discount.
		''' </summary>
		<XmlAttribute("ValorDesconto")> _
		Public Property ValorDesconto() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorDesconto, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column; setting True writes 0 only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorDesconto)
				If Not value Then
					SetColumnValue(Columns.ValorDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorDesconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null IDDesconto reads as 0.
		''' </summary>
		<XmlAttribute("IDDesconto")> _
		Public Property IDDesconto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDDesconto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDDesconto, value)
			End Set
		End Property

		''' <summary>
		''' Setting True never overwrites an existing IDDesconto; it only replaces a null with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDDescontoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDDesconto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDDesconto)
				If Not value Then
					SetColumnValue(Columns.IDDesconto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDDesconto, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer because the column is a non-nullable primary key. The XML
		''' attribute name uses the property spelling, not the column name.
		''' </summary>
		<XmlAttribute("Pk_VencimentosDesconto")> _
		Public Property Pk_VencimentosDesconto() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosDesconto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosDesconto, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns by position; index 0 is IDVencimento, as added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property IDVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ValorDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property IDDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the primary key, the last column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentosDescontoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string must equal a ColumnName registered above; Pk_VencimentosDesconto holds
		''' PK_VencimentosDesconto. The field x meets the Visual Basic requirement for a non-shared
		''' member in a Structure.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared IDVencimento As String = "IDVencimento"
			Public Shared ValorDesconto As String = "ValorDesconto"
			Public Shared IDDesconto As String = "IDDesconto"
			Public Shared Pk_VencimentosDesconto As String = "PK_VencimentosDesconto"
		End Structure
#End Region
	End Class
End Namespace
