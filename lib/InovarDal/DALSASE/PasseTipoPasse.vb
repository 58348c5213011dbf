Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_PasseTipoPasse table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PasseTipoPasse
		Inherits ActiveRecord(Of PasseTipoPasse)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new link record. The shared schema is built first, then defaults are applied,
		''' then the record is marked new so it is handled as an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True swaps SetDefaults for ForceDefaults. False applies neither before MarkNew.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' A private wrapper that gives the constructors a single call to SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row with this primary key. It needs the schema from SetSQLProps to know the
		''' key column.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column equality. A name from Columns, for example Columns.Fk_Passe, matches
		''' the schema's ColumnName.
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
		''' Builds the description lazily the first time it is read with no instance yet.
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
		''' The IsSchemaInitialized guard means the body runs until the description is set up. It
		''' adds four columns in positional order (0 key, 1 Fk_Passe, 2 Fk_TipoPasse, 3
		''' NumeroPasse), stores them in BaseSchema and registers them with the SubSonicProviderSase
		''' provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_PasseTipoPasse", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_PasseTipoPasse As New TableSchema.TableColumn(schema)
				colvarPk_PasseTipoPasse.ColumnName = "PK_PasseTipoPasse"
				colvarPk_PasseTipoPasse.DataType = DbType.Int32
				colvarPk_PasseTipoPasse.MaxLength = 0
				colvarPk_PasseTipoPasse.AutoIncrement = True
				colvarPk_PasseTipoPasse.IsNullable = False
				colvarPk_PasseTipoPasse.IsPrimaryKey = True
				colvarPk_PasseTipoPasse.IsForeignKey = False
				colvarPk_PasseTipoPasse.IsReadOnly = False
				schema.Columns.Add(colvarPk_PasseTipoPasse)

				' Points at S_Passe, the table wrapped by Passe, so a non-null value here is meant
				' to hold a Passe.Pk_Passe.
				Dim colvarFk_Passe As New TableSchema.TableColumn(schema)
				colvarFk_Passe.ColumnName = "FK_Passe"
				colvarFk_Passe.DataType = DbType.Int32
				colvarFk_Passe.MaxLength = 0
				colvarFk_Passe.AutoIncrement = False
				colvarFk_Passe.IsNullable = True
				colvarFk_Passe.IsPrimaryKey = False
				colvarFk_Passe.IsForeignKey = True
				colvarFk_Passe.IsReadOnly = False
				colvarFk_Passe.ForeignKeyTableName = "S_Passe"
				schema.Columns.Add(colvarFk_Passe)

				' The second side of the link, naming S_TipoPasse. Both foreign keys are nullable,
				' so a row may carry either one alone.
				Dim colvarFk_TipoPasse As New TableSchema.TableColumn(schema)
				colvarFk_TipoPasse.ColumnName = "FK_TipoPasse"
				colvarFk_TipoPasse.DataType = DbType.Int32
				colvarFk_TipoPasse.MaxLength = 0
				colvarFk_TipoPasse.AutoIncrement = False
				colvarFk_TipoPasse.IsNullable = True
				colvarFk_TipoPasse.IsPrimaryKey = False
				colvarFk_TipoPasse.IsForeignKey = True
				colvarFk_TipoPasse.IsReadOnly = False
				colvarFk_TipoPasse.ForeignKeyTableName = "S_TipoPasse"
				schema.Columns.Add(colvarFk_TipoPasse)

				Dim colvarNumeroPasse As New TableSchema.TableColumn(schema)
				colvarNumeroPasse.ColumnName = "NumeroPasse"
				colvarNumeroPasse.DataType = DbType.Int32
				colvarNumeroPasse.MaxLength = 0
				colvarNumeroPasse.AutoIncrement = False
				colvarNumeroPasse.IsNullable = True
				colvarNumeroPasse.IsPrimaryKey = False
				colvarNumeroPasse.IsForeignKey = False
				colvarNumeroPasse.IsReadOnly = False
				schema.Columns.Add(colvarNumeroPasse)

				' After this assignment, Schema returns the stored description without calling
				' SetSQLProps again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_PasseTipoPasse", schema)
			End If
		End Sub

		''' <summary>
		''' Builds the Query from Schema so the description is guaranteed to exist first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer because the column is not nullable and is filled by
		''' the database through auto-increment.
		''' </summary>
		<XmlAttribute("Pk_PasseTipoPasse")> _
		Public Property Pk_PasseTipoPasse() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PasseTipoPasse)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PasseTipoPasse, value)
			End Set
		End Property

		''' <summary>
		''' A null value reads as 0, so use Fk_PasseHasValue before treating 0 as "no pass". Setting
		''' an Integer stores it and clears the null.
		''' </summary>
		<XmlAttribute("Fk_Passe")> _
		Public Property Fk_Passe() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Passe)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Passe, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. False stores null. True stores 0 only if the column was null, so
		''' a link already holding 3 keeps 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PasseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Passe) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Passe)
				If Not value Then
					SetColumnValue(Columns.Fk_Passe, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Passe, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null-to-0 read rule as Fk_Passe.
		''' </summary>
		<XmlAttribute("Fk_TipoPasse")> _
		Public Property Fk_TipoPasse() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPasse)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoPasse, value)
			End Set
		End Property

		''' <summary>
		''' False clears the link to null. True on a null column writes 0, and an existing id is
		''' left as is.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoPasseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPasse) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoPasse)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoPasse, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoPasse, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A nullable number with no range check here. A null column and a stored 0 both read as 0.
		''' </summary>
		<XmlAttribute("NumeroPasse")> _
		Public Property NumeroPasse() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPasse)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroPasse, value)
			End Set
		End Property

		''' <summary>
		''' For example, clearing with False and then setting True leaves NumeroPasse at 0 with
		''' NumeroPasseHasValue True.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroPasseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPasse) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroPasse)
				If Not value Then
					SetColumnValue(Columns.NumeroPasse, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroPasse, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors index Schema.Columns by position. Adding or reordering columns in
		''' GetTableSchema means updating these indexes too.
		''' </summary>
		Public Shared ReadOnly Property Pk_PasseTipoPasseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PasseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoPasseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroPasseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the lookup keys the properties pass to GetColumnValue and SetColumnValue. A
		''' mismatch with the ColumnName values in GetTableSchema breaks that column's property.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a Visual Basic structure needs an instance member; the names
			''' are shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_PasseTipoPasse As String = "PK_PasseTipoPasse"
			Public Shared Fk_Passe As String = "FK_Passe"
			Public Shared Fk_TipoPasse As String = "FK_TipoPasse"
			Public Shared NumeroPasse As String = "NumeroPasse"
		End Structure
#End Region
	End Class
End Namespace
