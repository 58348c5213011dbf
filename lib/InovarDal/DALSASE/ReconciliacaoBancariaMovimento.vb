Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_ReconciliacaoBancariaMovimento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ReconciliacaoBancariaMovimento
		Inherits ActiveRecord(Of ReconciliacaoBancariaMovimento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared table schema first, then applies the default column values, then marks
		''' the record as new, so a later save inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False no defaults are applied at all, because InitSetDefaults
		''' is skipped here. Only True calls ForceDefaults. Either way the record ends up marked as
		''' new.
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
		''' SetSQLProps has to run before LoadByKey so that the table and its primary key column are
		''' known when the row is looked up by keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; columnName is expected to be one of the strings in the
		''' Columns structure, such as "FK_FolhaCofreMovimento".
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
		''' The schema is built lazily, so CreateQuery and the typed column accessors work even
		''' before any instance has been constructed.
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
		''' Builds the column list only once per type, guarded by IsSchemaInitialized. It stores the
		''' result in BaseSchema and registers it with the provider named SubSonicProviderSase, the
		''' same name passed to GetInstance.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_ReconciliacaoBancariaMovimento", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The order of the Add calls fixes the indices used under Typed Columns: the key
				' is index 0 and FK_FolhaCofreMovimento is index 1, and inserting a column above
				' either one shifts both.
				Dim colvarPk_ReconciliacaoBancariaMovimento As New TableSchema.TableColumn(schema)
				colvarPk_ReconciliacaoBancariaMovimento.ColumnName = "PK_ReconciliacaoBancariaMovimento"
				colvarPk_ReconciliacaoBancariaMovimento.DataType = DbType.Int32
				colvarPk_ReconciliacaoBancariaMovimento.MaxLength = 0
				colvarPk_ReconciliacaoBancariaMovimento.AutoIncrement = True
				colvarPk_ReconciliacaoBancariaMovimento.IsNullable = False
				colvarPk_ReconciliacaoBancariaMovimento.IsPrimaryKey = True
				colvarPk_ReconciliacaoBancariaMovimento.IsForeignKey = False
				colvarPk_ReconciliacaoBancariaMovimento.IsReadOnly = False
				schema.Columns.Add(colvarPk_ReconciliacaoBancariaMovimento)

				Dim colvarFk_FolhaCofreMovimento As New TableSchema.TableColumn(schema)
				colvarFk_FolhaCofreMovimento.ColumnName = "FK_FolhaCofreMovimento"
				colvarFk_FolhaCofreMovimento.DataType = DbType.Int32
				colvarFk_FolhaCofreMovimento.MaxLength = 0
				colvarFk_FolhaCofreMovimento.AutoIncrement = False
				colvarFk_FolhaCofreMovimento.IsNullable = True
				colvarFk_FolhaCofreMovimento.IsPrimaryKey = False
				colvarFk_FolhaCofreMovimento.IsForeignKey = True
				colvarFk_FolhaCofreMovimento.IsReadOnly = False
				colvarFk_FolhaCofreMovimento.ForeignKeyTableName = "F_FolhaCofreMovimento"
				schema.Columns.Add(colvarFk_FolhaCofreMovimento)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_ReconciliacaoBancariaMovimento", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ReconciliacaoBancariaMovimento")> _
		Public Property Pk_ReconciliacaoBancariaMovimento() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ReconciliacaoBancariaMovimento)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ReconciliacaoBancariaMovimento, value)
			End Set
		End Property

		''' <summary>
		''' A null foreign key reads as 0, so a stored 0 and no value look the same here.
		''' Fk_FolhaCofreMovimentoHasValue tells them apart.
		''' </summary>
		<XmlAttribute("Fk_FolhaCofreMovimento")> _
		Public Property Fk_FolhaCofreMovimento() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning 0 stores 0, not null; to clear the column, set
				' Fk_FolhaCofreMovimentoHasValue to False instead.
				SetColumnValue(Columns.Fk_FolhaCofreMovimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_FolhaCofreMovimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True only fills a null column with 0 and keeps any existing value, so 42 stays
				' 42. False always writes null, whatever the column held before.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FolhaCofreMovimento)
				If Not value Then
					SetColumnValue(Columns.Fk_FolhaCofreMovimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FolhaCofreMovimento, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ReconciliacaoBancariaMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FolhaCofreMovimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names passed to GetColumnValue and SetColumnValue. The
		''' instance field x exists because a Visual Basic Structure must declare at least one
		''' non-shared member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ReconciliacaoBancariaMovimento As String = "PK_ReconciliacaoBancariaMovimento"
			Public Shared Fk_FolhaCofreMovimento As String = "FK_FolhaCofreMovimento"
		End Structure
#End Region
	End Class
End Namespace
