Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosAbonos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosAbono
		Inherits ActiveRecord(Of VencimentosAbono)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first so the base class's SetDefaults has
		''' column definitions to work from. MarkNew runs last so a later save is treated as a new
		''' row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Works like the parameterless constructor, but defaults come only from ForceDefaults and
		''' only when useDatabaseDefaults is True. With False, no defaults are applied before
		''' MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors that load a row, and the parameterless one, a single place where
		''' base-class defaults are applied before anything else touches the record.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value after defaults are set. Unlike the two
		''' constructors above, it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row whose column columnName equals columnValue. columnName should be one of
		''' the strings in Columns so that it matches a ColumnName defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor runs this first, and so does Schema. It only delegates to
		''' GetTableSchema, whose IsSchemaInitialized guard makes repeated calls do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members such as CreateQuery and the typed
		''' column properties work even before any instance exists.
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
		''' Runs at most until IsSchemaInitialized is true. It describes the VencimentosAbonos table
		''' column by column, stores the result in BaseSchema and registers it with the
		''' SubSonicProviderPessoal provider under the same table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name, provider name and the "dbo" schema name must match the database;
				' the same provider name is used again for registration at the end.
				Dim schema As New TableSchema.Table("VencimentosAbonos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes each column's index: Valor 0, FK_Vencimento 1,
				' FK_Abono 2, PK_VencimentoAbono 3, ValorAntesReducaoSalarial 4,
				' ValorAbon_MultiMoeda 5. The Typed Columns properties read by these indexes, so
				' inserting a column in the middle shifts every later one.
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

				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

				Dim colvarFk_Abono As New TableSchema.TableColumn(schema)
				colvarFk_Abono.ColumnName = "FK_Abono"
				colvarFk_Abono.DataType = DbType.Int32
				colvarFk_Abono.MaxLength = 0
				colvarFk_Abono.AutoIncrement = False
				colvarFk_Abono.IsNullable = True
				colvarFk_Abono.IsPrimaryKey = False
				colvarFk_Abono.IsForeignKey = False
				colvarFk_Abono.IsReadOnly = False
				schema.Columns.Add(colvarFk_Abono)

				' This is the only key column: auto-incremented and not nullable, while every
				' other column in this table is declared nullable.
				Dim colvarPk_VencimentoAbono As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoAbono.ColumnName = "PK_VencimentoAbono"
				colvarPk_VencimentoAbono.DataType = DbType.Int32
				colvarPk_VencimentoAbono.MaxLength = 0
				colvarPk_VencimentoAbono.AutoIncrement = True
				colvarPk_VencimentoAbono.IsNullable = False
				colvarPk_VencimentoAbono.IsPrimaryKey = True
				colvarPk_VencimentoAbono.IsForeignKey = False
				colvarPk_VencimentoAbono.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoAbono)

				Dim colvarValorAntesReducaoSalarial As New TableSchema.TableColumn(schema)
				colvarValorAntesReducaoSalarial.ColumnName = "ValorAntesReducaoSalarial"
				colvarValorAntesReducaoSalarial.DataType = DbType.Double
				colvarValorAntesReducaoSalarial.MaxLength = 0
				colvarValorAntesReducaoSalarial.AutoIncrement = False
				colvarValorAntesReducaoSalarial.IsNullable = True
				colvarValorAntesReducaoSalarial.IsPrimaryKey = False
				colvarValorAntesReducaoSalarial.IsForeignKey = False
				colvarValorAntesReducaoSalarial.IsReadOnly = False
				schema.Columns.Add(colvarValorAntesReducaoSalarial)

				Dim colvarValorAbon_MultiMoeda As New TableSchema.TableColumn(schema)
				colvarValorAbon_MultiMoeda.ColumnName = "ValorAbon_MultiMoeda"
				colvarValorAbon_MultiMoeda.DataType = DbType.Double
				colvarValorAbon_MultiMoeda.MaxLength = 0
				colvarValorAbon_MultiMoeda.AutoIncrement = False
				colvarValorAbon_MultiMoeda.IsNullable = True
				colvarValorAbon_MultiMoeda.IsPrimaryKey = False
				colvarValorAbon_MultiMoeda.IsForeignKey = False
				colvarValorAbon_MultiMoeda.IsReadOnly = False
				schema.Columns.Add(colvarValorAbon_MultiMoeda)

				' Schema returns this stored value, so it must be assigned before any shared
				' accessor reads columns by index.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosAbonos", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema rather than BaseSchema, so the table definition is guaranteed to
		''' exist before the query is built on it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads a nullable Double and maps NULL to 0. A returned 0 can therefore mean a stored
		''' zero or no value; ValorHasValue tells them apart.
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
		''' Excluded from XML. The getter is True when Valor is not NULL. Setting False stores NULL.
		''' Setting True stores 0 only if the column is NULL and leaves an existing value alone, so
		''' a stored 12.5 stays 12.5.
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
		''' Uses the same NULL-to-0 mapping as Valor. The schema declares FK_Vencimento nullable and
		''' not a foreign key, so no link is enforced by this class.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same pattern as ValorHasValue: False clears to NULL, and True fills 0 only
		''' when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0 like Fk_Vencimento; check Fk_AbonoHasValue before treating 0 as a real
		''' reference.
		''' </summary>
		<XmlAttribute("Fk_Abono")> _
		Public Property Fk_Abono() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Abono)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Abono, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AbonoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Abono) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Abono)
				If Not value Then
					SetColumnValue(Columns.Fk_Abono, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Abono, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a plain Integer with no NULL mapping, matching the key column being declared
		''' non-nullable. The database assigns the value on insert because the column is
		''' auto-increment.
		''' </summary>
		<XmlAttribute("Pk_VencimentoAbono")> _
		Public Property Pk_VencimentoAbono() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoAbono)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoAbono, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, which is indistinguishable from a stored zero without
		''' ValorAntesReducaoSalarialHasValue.
		''' </summary>
		<XmlAttribute("ValorAntesReducaoSalarial")> _
		Public Property ValorAntesReducaoSalarial() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAntesReducaoSalarial)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAntesReducaoSalarial, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorAntesReducaoSalarialHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAntesReducaoSalarial) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAntesReducaoSalarial)
				If Not value Then
					SetColumnValue(Columns.ValorAntesReducaoSalarial, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAntesReducaoSalarial, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 getter as the other Double columns; pair it with
		''' ValorAbon_MultiMoedaHasValue when NULL must be kept distinct.
		''' </summary>
		<XmlAttribute("ValorAbon_MultiMoeda")> _
		Public Property ValorAbon_MultiMoeda() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbon_MultiMoeda)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorAbon_MultiMoeda, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorAbon_MultiMoedaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbon_MultiMoeda) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorAbon_MultiMoeda)
				If Not value Then
					SetColumnValue(Columns.ValorAbon_MultiMoeda, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorAbon_MultiMoeda, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks the column up by position, not by name, so it returns Valor only while Valor is
		''' the first column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AbonoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Uses index 3 because PK_VencimentoAbono is the fourth column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_VencimentoAbonoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAntesReducaoSalarialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ValorAbon_MultiMoedaColumn() As TableSchema.TableColumn
			Get
				' Uses index 5, the last column added; a column appended later would get index 6
				' and need its own accessor.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column names that every property accessor passes to GetColumnValue and
		''' SetColumnValue. They must equal the ColumnName values in GetTableSchema, for example
		''' "FK_Vencimento" with a capital K, while the XmlAttribute names use the property
		''' spelling.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member variable,
			''' and the shared fields below do not count toward that.
			''' </summary>
			Dim x As Integer
			Public Shared Valor As String = "Valor"
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Fk_Abono As String = "FK_Abono"
			Public Shared Pk_VencimentoAbono As String = "PK_VencimentoAbono"
			Public Shared ValorAntesReducaoSalarial As String = "ValorAntesReducaoSalarial"
			Public Shared ValorAbon_MultiMoeda As String = "ValorAbon_MultiMoeda"
		End Structure
#End Region
	End Class
End Namespace
