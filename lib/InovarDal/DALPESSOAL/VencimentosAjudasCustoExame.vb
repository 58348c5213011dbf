Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosAjudasCustoExames table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosAjudasCustoExame
		Inherits ActiveRecord(Of VencimentosAjudasCustoExame)

#Region ".ctors and Default Settings"
		''' <summary>
		''' The schema is prepared before SetDefaults and MarkNew, which use its columns; the object
		''' ends up as a new row waiting to be saved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips every default, including SetDefaults; passing True applies
		''' ForceDefaults. Either way MarkNew runs last.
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
		''' After schema and defaults, LoadByKey reads the row whose PK_VencimentosAjudasCustoExame
		''' equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column and value; valid column names are the ones in the Columns
		''' structure.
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
		''' Builds the schema on first access when BaseSchema is Nothing, so the shared accessors
		''' and CreateQuery work without an instance.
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
			' IsSchemaInitialized keeps this from running more than once; afterwards the stored
			' BaseSchema and the provider registration are reused.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosAjudasCustoExames", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0 is FK_Vencimento and index 1 the key; the typed column accessors read
				' these exact positions, so the order must not change without updating them.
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

				' The database generates this non-nullable key when the row is inserted.
				Dim colvarPk_VencimentosAjudasCustoExame As New TableSchema.TableColumn(schema)
				colvarPk_VencimentosAjudasCustoExame.ColumnName = "PK_VencimentosAjudasCustoExame"
				colvarPk_VencimentosAjudasCustoExame.DataType = DbType.Int32
				colvarPk_VencimentosAjudasCustoExame.MaxLength = 0
				colvarPk_VencimentosAjudasCustoExame.AutoIncrement = True
				colvarPk_VencimentosAjudasCustoExame.IsNullable = False
				colvarPk_VencimentosAjudasCustoExame.IsPrimaryKey = True
				colvarPk_VencimentosAjudasCustoExame.IsForeignKey = False
				colvarPk_VencimentosAjudasCustoExame.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentosAjudasCustoExame)

				BaseSchema = schema
				' The schema is registered with the SubSonicProviderPessoal provider under the
				' table name, after BaseSchema is set.
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosAjudasCustoExames", schema)
			End If
		End Sub

		''' <summary>
		''' Routed through the Schema property, which builds the schema first if nothing has yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Returns 0 for a NULL column, which hides the difference between no value and 0;
		''' Fk_VencimentoHasValue exposes it.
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
		''' Not written to XML. False sets NULL; True sets 0 only if the column is NULL, so an
		''' existing 9 is kept.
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

		<XmlAttribute("Pk_VencimentosAjudasCustoExame")> _
		Public Property Pk_VencimentosAjudasCustoExame() As Integer
			Get
				' The key is read as a plain Integer since the schema forbids NULL for it.
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentosAjudasCustoExame)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentosAjudasCustoExame, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				' First column added, so index 0.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentosAjudasCustoExameColumn() As TableSchema.TableColumn
			Get
				' Second column added, so index 1.
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Shared column names used by the properties, required to match the ColumnName strings in
		''' GetTableSchema character for character.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Pk_VencimentosAjudasCustoExame As String = "PK_VencimentosAjudasCustoExame"
		End Structure
#End Region
	End Class
End Namespace
