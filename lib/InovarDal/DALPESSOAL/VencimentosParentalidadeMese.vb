Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosParentalidadeMeses table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosParentalidadeMese
		Inherits ActiveRecord(Of VencimentosParentalidadeMese)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. The schema must be in place before SetDefaults touches
		''' columns, and MarkNew runs last.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Leaves out SetDefaults entirely. Only a True flag brings in database defaults through
		''' ForceDefaults before the record is marked new.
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
		''' Loads the row whose PK_VencimentosParentalidadeMese equals keyID, replacing the values
		''' set by SetDefaults.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column. For example, Columns.Valor with 100.0 loads a row whose Valor
		''' equals 100.0.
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
		''' If no instance exists yet, this builds the schema so that CreateQuery and the typed
		''' column accessors still work.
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
			' Builds and registers the schema only on the first call; later calls see it as
			' initialized and return at once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosParentalidadeMeses", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' A nullable Int32 link, index 0. Its property reports NULL as 0.
				Dim colvarFk_VencimentoParentalidade As New TableSchema.TableColumn(schema)
				colvarFk_VencimentoParentalidade.ColumnName = "FK_VencimentoParentalidade"
				colvarFk_VencimentoParentalidade.DataType = DbType.Int32
				colvarFk_VencimentoParentalidade.MaxLength = 0
				colvarFk_VencimentoParentalidade.AutoIncrement = False
				colvarFk_VencimentoParentalidade.IsNullable = True
				colvarFk_VencimentoParentalidade.IsPrimaryKey = False
				colvarFk_VencimentoParentalidade.IsForeignKey = False
				colvarFk_VencimentoParentalidade.IsReadOnly = False
				schema.Columns.Add(colvarFk_VencimentoParentalidade)

				' Valor is a nullable Double at index 1, so fractional amounts such as 12.75 are
				' kept, and NULL is distinct from 0 in the column.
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

				' The auto-increment, non-nullable key is added last, at index 2.
				Dim colvarPk_VencimentosParentalidadeMese As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosParentalidadeMese.ColumnName = "PK_VencimentosParentalidadeMese"
				colvarPk_VencimentosParentalidadeMese.DataType = DbType.Int32
				colvarPk_VencimentosParentalidadeMese.MaxLength = 0
				colvarPk_VencimentosParentalidadeMese.AutoIncrement = True
				colvarPk_VencimentosParentalidadeMese.IsNullable = False
				colvarPk_VencimentosParentalidadeMese.IsPrimaryKey = True
				colvarPk_VencimentosParentalidadeMese.IsForeignKey = False
				colvarPk_VencimentosParentalidadeMese.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosParentalidadeMese)

				' Caches the schema and registers it with the SubSonicProviderPessoal provider
				' under the table name VencimentosParentalidadeMeses.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosParentalidadeMeses", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Fk_VencimentoParentalidade")> _
		Public Property Fk_VencimentoParentalidade() As Integer
			Get
				' Returns 0 for NULL; use Fk_VencimentoParentalidadeHasValue when the difference
				' from a real 0 matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoParentalidade)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_VencimentoParentalidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_VencimentoParentalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoParentalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False sets the link to NULL. Setting True stores 0 only if it was NULL,
				' so a stored 4 remains 4.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_VencimentoParentalidade)
				If Not value Then
					SetColumnValue(Columns.Fk_VencimentoParentalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_VencimentoParentalidade, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Valor")> _
		Public Property Valor() As Double
			Get
				' Reads Valor as a nullable Double. NULL yields 0, and any stored number, such as
				' 12.75, is returned unchanged.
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

		<XmlIgnore()> _
		Public Property ValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Valor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears Valor to NULL. Setting True on a NULL Valor writes 0, while
				' a stored 12.75 is not altered.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Valor)
				If Not value Then
					SetColumnValue(Columns.Valor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Valor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_VencimentosParentalidadeMese")> _
		Public Property Pk_VencimentosParentalidadeMese() As Integer
			Get
				' A direct Integer read of the key, which the schema declares non-nullable and the
				' database assigns on insert.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosParentalidadeMese)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosParentalidadeMese, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_VencimentoParentalidadeColumn() As TableSchema.TableColumn
			Get
				' Index 0 holds only while FK_VencimentoParentalidade is the first column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				' Index 1 is Valor, the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosParentalidadeMeseColumn() As TableSchema.TableColumn
			Get
				' Index 2 is the key, the last column added. Reordering GetTableSchema requires
				' updating these three indexes.
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Satisfies the Visual Basic requirement for at least one instance member in a
			''' structure; the shared strings name the table's columns.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_VencimentoParentalidade As String = "FK_VencimentoParentalidade"
			Public Shared Valor As String = "Valor"
			Public Shared Pk_VencimentosParentalidadeMese As String = "PK_VencimentosParentalidadeMese"
		End Structure
#End Region
	End Class
End Namespace
