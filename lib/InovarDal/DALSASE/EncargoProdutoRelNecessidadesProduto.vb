Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_EncargoProdutoRelNecessidadesProduto table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EncargoProdutoRelNecessidadesProduto
		Inherits ActiveRecord(Of EncargoProdutoRelNecessidadesProduto)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an empty record for insertion. The schema is built first so SetDefaults and
		''' MarkNew work against the registered column list. MarkNew flags the instance as new, so a
		''' later save inserts rather than updates.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor never calls InitSetDefaults. With useDatabaseDefaults False no defaults
		''' are applied at all; with True only ForceDefaults runs. In both cases the record is then
		''' marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the two loading constructors so defaults are in place before the loaded values
		''' overwrite them.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_EncargoProdutoRelNecessidadesProduto equals keyID. Unlike the
		''' first two constructors it does not call MarkNew, so whether the record counts as new or
		''' existing is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a single column; columnName should be one of the database names in
		''' Columns, e.g. Columns.Fk_EncargoProduto with value 12.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by Schema; it delegates to GetTableSchema, which
		''' does nothing once the schema is initialised.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Built lazily: the first read while BaseSchema is still Nothing triggers the build. This
		''' lets shared members such as the typed column accessors and CreateQuery work before any
		''' instance has been constructed.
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
		''' Builds the table description once, guarded by IsSchemaInitialized, so repeated
		''' constructor calls don't rebuild or re-register it. The order of the Add calls fixes the
		''' indexes 0 to 4 used by the Typed Columns accessors, so inserting or reordering a column
		''' here shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_EncargoProdutoRelNecessidadesProduto", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is auto-incremented and not nullable, so the database supplies
				' its value on insert.
				Dim colvarPk_EncargoProdutoRelNecessidadesProduto As New TableSchema.TableColumn(schema)
				colvarPk_EncargoProdutoRelNecessidadesProduto.ColumnName = "PK_EncargoProdutoRelNecessidadesProduto"
				colvarPk_EncargoProdutoRelNecessidadesProduto.DataType = DbType.Int32
				colvarPk_EncargoProdutoRelNecessidadesProduto.MaxLength = 0
				colvarPk_EncargoProdutoRelNecessidadesProduto.AutoIncrement = True
				colvarPk_EncargoProdutoRelNecessidadesProduto.IsNullable = False
				colvarPk_EncargoProdutoRelNecessidadesProduto.IsPrimaryKey = True
				colvarPk_EncargoProdutoRelNecessidadesProduto.IsForeignKey = False
				colvarPk_EncargoProdutoRelNecessidadesProduto.IsReadOnly = False
				schema.Columns.Add(colvarPk_EncargoProdutoRelNecessidadesProduto)

				' Both foreign keys are declared nullable, and the Integer property getters below
				' report a null as 0.
				Dim colvarFk_EncargoProduto As New TableSchema.TableColumn(schema)
				colvarFk_EncargoProduto.ColumnName = "FK_EncargoProduto"
				colvarFk_EncargoProduto.DataType = DbType.Int32
				colvarFk_EncargoProduto.MaxLength = 0
				colvarFk_EncargoProduto.AutoIncrement = False
				colvarFk_EncargoProduto.IsNullable = True
				colvarFk_EncargoProduto.IsPrimaryKey = False
				colvarFk_EncargoProduto.IsForeignKey = True
				colvarFk_EncargoProduto.IsReadOnly = False
				colvarFk_EncargoProduto.ForeignKeyTableName = "S_EncargoProduto"
				schema.Columns.Add(colvarFk_EncargoProduto)

				Dim colvarFk_RelacaoNecessidadesValor As New TableSchema.TableColumn(schema)
				colvarFk_RelacaoNecessidadesValor.ColumnName = "FK_RelacaoNecessidadesValor"
				colvarFk_RelacaoNecessidadesValor.DataType = DbType.Int32
				colvarFk_RelacaoNecessidadesValor.MaxLength = 0
				colvarFk_RelacaoNecessidadesValor.AutoIncrement = False
				colvarFk_RelacaoNecessidadesValor.IsNullable = True
				colvarFk_RelacaoNecessidadesValor.IsPrimaryKey = False
				colvarFk_RelacaoNecessidadesValor.IsForeignKey = True
				colvarFk_RelacaoNecessidadesValor.IsReadOnly = False
				colvarFk_RelacaoNecessidadesValor.ForeignKeyTableName = "S_RelacaoNecessidadesValor"
				schema.Columns.Add(colvarFk_RelacaoNecessidadesValor)

				Dim colvarQuantidadeUsada As New TableSchema.TableColumn(schema)
				colvarQuantidadeUsada.ColumnName = "QuantidadeUsada"
				colvarQuantidadeUsada.DataType = DbType.Decimal
				colvarQuantidadeUsada.MaxLength = 0
				colvarQuantidadeUsada.AutoIncrement = False
				colvarQuantidadeUsada.IsNullable = True
				colvarQuantidadeUsada.IsPrimaryKey = False
				colvarQuantidadeUsada.IsForeignKey = False
				colvarQuantidadeUsada.IsReadOnly = False
				schema.Columns.Add(colvarQuantidadeUsada)

				Dim colvarValorAcertoIvaEncargo As New TableSchema.TableColumn(schema)
				colvarValorAcertoIvaEncargo.ColumnName = "ValorAcertoIvaEncargo"
				colvarValorAcertoIvaEncargo.DataType = DbType.Decimal
				colvarValorAcertoIvaEncargo.MaxLength = 0
				colvarValorAcertoIvaEncargo.AutoIncrement = False
				colvarValorAcertoIvaEncargo.IsNullable = True
				colvarValorAcertoIvaEncargo.IsPrimaryKey = False
				colvarValorAcertoIvaEncargo.IsForeignKey = False
				colvarValorAcertoIvaEncargo.IsReadOnly = False
				schema.Columns.Add(colvarValorAcertoIvaEncargo)

				' The schema is stored on the base class and also registered with the
				' SubSonicProviderSase provider under the table name, so lookups by that name
				' through the provider reach this same schema object.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_EncargoProdutoRelNecessidadesProduto", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table; reading Schema here makes sure the schema has been
		''' built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer with no null check, relying on the column being
		''' declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_EncargoProdutoRelNecessidadesProduto")> _
		Public Property Pk_EncargoProdutoRelNecessidadesProduto() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EncargoProdutoRelNecessidadesProduto)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EncargoProdutoRelNecessidadesProduto, value)
			End Set
		End Property

		''' <summary>
		''' A database null comes back as 0, so 0 is ambiguous here; read Fk_EncargoProdutoHasValue
		''' to tell a null from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_EncargoProduto")> _
		Public Property Fk_EncargoProduto() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoProduto)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EncargoProduto, value)
			End Set
		End Property

		''' <summary>
		''' Not serialised to XML. Setting False writes null. Setting True on a null column stores
		''' 0, while a column that already holds a value, such as 7, keeps the 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EncargoProdutoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoProduto) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncargoProduto)
				If Not value Then
					SetColumnValue(Columns.Fk_EncargoProduto, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EncargoProduto, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_RelacaoNecessidadesValor")> _
		Public Property Fk_RelacaoNecessidadesValor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesValor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_RelacaoNecessidadesValor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_RelacaoNecessidadesValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesValor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_RelacaoNecessidadesValor)
				If Not value Then
					SetColumnValue(Columns.Fk_RelacaoNecessidadesValor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_RelacaoNecessidadesValor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null-as-zero rule for a Decimal: an unset quantity and 0.0 read alike,
		''' and both serialise to XML as 0.
		''' </summary>
		<XmlAttribute("QuantidadeUsada")> _
		Public Property QuantidadeUsada() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeUsada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.QuantidadeUsada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property QuantidadeUsadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeUsada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.QuantidadeUsada)
				If Not value Then
					SetColumnValue(Columns.QuantidadeUsada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.QuantidadeUsada, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ValorAcertoIvaEncargo")> _
		Public Property ValorAcertoIvaEncargo() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorAcertoIvaEncargo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.ValorAcertoIvaEncargo, value)
			End Set
		End Property

		''' <summary>
		''' Companion of ValorAcertoIvaEncargo: False clears the column to null, and True fills in 0
		''' only when the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorAcertoIvaEncargoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorAcertoIvaEncargo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.ValorAcertoIvaEncargo)
				If Not value Then
					SetColumnValue(Columns.ValorAcertoIvaEncargo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAcertoIvaEncargo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index must match the Add order in GetTableSchema: 0 is the key, 1 and 2 are the
		''' foreign keys, 3 is QuantidadeUsada and 4 is ValorAcertoIvaEncargo.
		''' </summary>
		Public Shared ReadOnly Property Pk_EncargoProdutoRelNecessidadesProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EncargoProdutoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_RelacaoNecessidadesValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property QuantidadeUsadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAcertoIvaEncargoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Maps each property name to its database column name; note the upper-case PK_ and FK_
		''' prefixes on the database side. GetColumnValue and SetColumnValue look columns up by
		''' these strings, so they must stay equal to the ColumnName values in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare at least one instance member, and the
			''' shared fields below don't count.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_EncargoProdutoRelNecessidadesProduto As String = "PK_EncargoProdutoRelNecessidadesProduto"
			Public Shared Fk_EncargoProduto As String = "FK_EncargoProduto"
			Public Shared Fk_RelacaoNecessidadesValor As String = "FK_RelacaoNecessidadesValor"
			Public Shared QuantidadeUsada As String = "QuantidadeUsada"
			Public Shared ValorAcertoIvaEncargo As String = "ValorAcertoIvaEncargo"
		End Structure
#End Region
	End Class
End Namespace
