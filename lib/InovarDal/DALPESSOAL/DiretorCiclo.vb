Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the DiretorCiclos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DiretorCiclo
		Inherits ActiveRecord(Of DiretorCiclo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema before applying defaults, then marks the instance new so that
		''' saving it inserts a DiretorCiclos row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no defaults are applied. With True, ForceDefaults is used
		''' instead of SetDefaults.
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
		''' Loads the row whose PK_DiretorCiclo equals keyID. This constructor does not mark the
		''' instance new.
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

		''' <summary>
		''' Called from every constructor and from Schema. The IsSchemaInitialized check in
		''' GetTableSchema keeps the schema from being rebuilt.
		''' </summary>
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
		''' Defines the two-column DiretorCiclos table once, stores it in BaseSchema and registers
		''' it with the SubSonicProviderPessoal provider. Column indexes follow the Add order, and
		''' the typed column accessors rely on that order.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("DiretorCiclos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DiretorCiclo As New TableSchema.TableColumn(schema)
				colvarPk_DiretorCiclo.ColumnName = "PK_DiretorCiclo"
				colvarPk_DiretorCiclo.DataType = DbType.Int32
				colvarPk_DiretorCiclo.MaxLength = 0
				colvarPk_DiretorCiclo.AutoIncrement = True
				colvarPk_DiretorCiclo.IsNullable = False
				colvarPk_DiretorCiclo.IsPrimaryKey = True
				colvarPk_DiretorCiclo.IsForeignKey = False
				colvarPk_DiretorCiclo.IsReadOnly = False
				schema.Columns.Add(colvarPk_DiretorCiclo)

				' A nullable integer column that the schema does not flag as a foreign key.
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

				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("DiretorCiclos", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DiretorCiclo")> _
		Public Property Pk_DiretorCiclo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DiretorCiclo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DiretorCiclo, value)
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' NULL reads as 0, so a record without FK_Pessoal looks the same as one holding 0.
				' Check Fk_PessoalHasValue to tell them apart.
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
				' False writes NULL. True writes 0 only if the column is NULL, so an existing
				' value such as 12 is left untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Lookup by position: index 0 is PK_DiretorCiclo and index 1 is FK_Pessoal, matching the
		''' Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_DiretorCicloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants for GetColumnValue, SetColumnValue and the column-name
		''' constructor. They must match the ColumnName strings in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic Structure needs an instance member; it is not read
			''' here.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DiretorCiclo As String = "PK_DiretorCiclo"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
		End Structure
#End Region
	End Class
End Namespace
