Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosAbonos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosAbono
		Inherits ActiveRecord(Of VencimentosAbono)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, then applies in-code defaults, then marks the record new so Save
		''' inserts it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' False leaves every column without defaults; True applies database defaults through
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
		''' Loads by the primary key, PK_VencimentosAbono, not by IDVencimento; the record is not
		''' marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' The primary key is the last column added here, at index 2. Valor is index 0 and
		''' IDVencimento index 1, and the typed column properties read those fixed positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosAbonos", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.Double
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

				' IDVencimento is a nullable Int32 with IsForeignKey False, so the schema itself
				' does not tie it to the Vencimentos table.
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

				' The only primary key, auto-incremented and non-nullable. LoadByKey and the keyID
				' constructor match against it.
				Dim colvarPk_VencimentosAbono As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosAbono.ColumnName = "PK_VencimentosAbono"
				colvarPk_VencimentosAbono.DataType = DbType.Int32
				colvarPk_VencimentosAbono.MaxLength = 0
				colvarPk_VencimentosAbono.AutoIncrement = True
				colvarPk_VencimentosAbono.IsNullable = False
				colvarPk_VencimentosAbono.IsPrimaryKey = True
				colvarPk_VencimentosAbono.IsForeignKey = False
				colvarPk_VencimentosAbono.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosAbono)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("VencimentosAbonos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null Valor reads as 0; ValorHasValue separates a stored 0 from an empty column.
		''' </summary>
		<XmlAttribute("Valor")> _
		Public Property Valor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		''' <summary>
		''' Example: with 7.5 stored, True keeps 7.5 and False nulls it; True after that stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null IDVencimento reads as 0, so a row with no IDVencimento and a row with
		''' IDVencimento 0 look the same through this getter.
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
		''' Setting False stores null. Setting True fills a null with 0 and leaves any existing
		''' value unchanged.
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
		''' The XML attribute takes the property's spelling, Pk_VencimentosAbono, while the accessor
		''' reads the column through Columns.Pk_VencimentosAbono, whose value is
		''' PK_VencimentosAbono.
		''' </summary>
		<XmlAttribute("Pk_VencimentosAbono")> _
		Public Property Pk_VencimentosAbono() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosAbono)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosAbono, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is Valor, index 1 IDVencimento and index 2 PK_VencimentosAbono, matching the Add
		''' order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property IDVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosAbonoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The values must equal the registered ColumnName strings exactly as written.
		''' Pk_VencimentosAbono therefore holds PK_VencimentosAbono, and the member name only
		''' differs from it in case.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Valor As String = "Valor"
			Public Shared IDVencimento As String = "IDVencimento"
			Public Shared Pk_VencimentosAbono As String = "PK_VencimentosAbono"
		End Structure
#End Region
	End Class
End Namespace
