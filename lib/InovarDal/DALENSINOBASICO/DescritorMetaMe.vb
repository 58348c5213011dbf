Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_DescritorMetaMes table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DescritorMetaMe
		Inherits ActiveRecord(Of DescritorMetaMe)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The table schema is built first because the default and tracking
		''' calls that follow depend on it. Defaults are applied next, and the record is flagged as
		''' new last.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults. When useDatabaseDefaults is False no defaults are applied at all,
		''' and when True ForceDefaults runs instead. In both cases the record is still flagged as
		''' new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper that lets the parameterless, key and column constructors apply defaults the same
		''' way before any load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. Unlike the first two constructors, it never calls
		''' MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching a column name to a value, for example New DescritorMetaMe(Columns.Mes,
		''' 3). The name should be one of the Columns strings so it matches a schema column.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor and by Schema. It only delegates to GetTableSchema, which
		''' builds the schema only while IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. This lets CreateQuery and the typed column properties
		''' work before any instance has been constructed.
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
		''' Builds the table description once, stores it in BaseSchema and registers it with the
		''' provider. The provider string passed to GetInstance and the one passed to Providers must
		''' stay identical.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_DescritorMetaMes", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order is a contract. The typed column properties read Schema.Columns by
				' index 0 to 4 in exactly this order, so adding or moving a column shifts every
				' later index.
				Dim colvarPk_DescritorMetaMes As New TableSchema.TableColumn(schema)
				colvarPk_DescritorMetaMes.ColumnName = "PK_DescritorMetaMes"
				colvarPk_DescritorMetaMes.DataType = DbType.Int32
				colvarPk_DescritorMetaMes.MaxLength = 0
				' Auto-increment and non-nullable, so the key value comes from the database on
				' insert rather than from the caller.
				colvarPk_DescritorMetaMes.AutoIncrement = True
				colvarPk_DescritorMetaMes.IsNullable = False
				colvarPk_DescritorMetaMes.IsPrimaryKey = True
				colvarPk_DescritorMetaMes.IsForeignKey = False
				colvarPk_DescritorMetaMes.IsReadOnly = False
				schema.Columns.Add(colvarPk_DescritorMetaMes)

				' Nullable, which is why Ativo is paired with AtivoHasValue to tell a stored NULL
				' from a stored False.
				Dim colvarAtivo As New TableSchema.TableColumn(schema)
				colvarAtivo.ColumnName = "Ativo"
				colvarAtivo.DataType = DbType.Boolean
				colvarAtivo.MaxLength = 0
				colvarAtivo.AutoIncrement = False
				colvarAtivo.IsNullable = True
				colvarAtivo.IsPrimaryKey = False
				colvarAtivo.IsForeignKey = False
				colvarAtivo.IsReadOnly = False
				schema.Columns.Add(colvarAtivo)

				Dim colvarFk_DescritorMeta As New TableSchema.TableColumn(schema)
				colvarFk_DescritorMeta.ColumnName = "FK_DescritorMeta"
				colvarFk_DescritorMeta.DataType = DbType.Int32
				colvarFk_DescritorMeta.MaxLength = 0
				colvarFk_DescritorMeta.AutoIncrement = False
				colvarFk_DescritorMeta.IsNullable = True
				colvarFk_DescritorMeta.IsPrimaryKey = False
				colvarFk_DescritorMeta.IsForeignKey = False
				colvarFk_DescritorMeta.IsReadOnly = False
				schema.Columns.Add(colvarFk_DescritorMeta)

				Dim colvarFk_DescritorMetaPeriodo As New TableSchema.TableColumn(schema)
				colvarFk_DescritorMetaPeriodo.ColumnName = "FK_DescritorMetaPeriodo"
				colvarFk_DescritorMetaPeriodo.DataType = DbType.Int32
				colvarFk_DescritorMetaPeriodo.MaxLength = 0
				colvarFk_DescritorMetaPeriodo.AutoIncrement = False
				colvarFk_DescritorMetaPeriodo.IsNullable = True
				colvarFk_DescritorMetaPeriodo.IsPrimaryKey = False
				colvarFk_DescritorMetaPeriodo.IsForeignKey = False
				colvarFk_DescritorMetaPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_DescritorMetaPeriodo)

				Dim colvarMes As New TableSchema.TableColumn(schema)
				colvarMes.ColumnName = "Mes"
				colvarMes.DataType = DbType.Int32
				colvarMes.MaxLength = 0
				colvarMes.AutoIncrement = False
				colvarMes.IsNullable = True
				colvarMes.IsPrimaryKey = False
				colvarMes.IsForeignKey = False
				colvarMes.IsReadOnly = False
				schema.Columns.Add(colvarMes)

				' Schema tests BaseSchema, so once this assignment runs, later Schema reads return
				' this table without calling SetSQLProps again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_DescritorMetaMes", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null handling, because the column is declared
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_DescritorMetaMes")> _
		Public Property Pk_DescritorMetaMes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DescritorMetaMes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DescritorMetaMes, value)
			End Set
		End Property

		''' <summary>
		''' A NULL Ativo reads as False, exactly like a stored False.
		''' </summary>
		<XmlAttribute("Ativo")> _
		Public Property Ativo() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Ativo, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML so only real column values serialize. Setting False writes NULL.
		''' Setting True writes False only into a NULL column and leaves an existing value alone, so
		''' a stored True stays True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AtivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Ativo)
				If Not value Then
					SetColumnValue(Columns.Ativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ativo, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so a missing reference and a stored 0 look alike here.
		''' Fk_DescritorMetaHasValue separates the two cases.
		''' </summary>
		<XmlAttribute("Fk_DescritorMeta")> _
		Public Property Fk_DescritorMeta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMeta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DescritorMeta, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears the column to NULL. Setting True acts only when the column is NULL,
		''' writing 0 as a placeholder.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DescritorMetaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMeta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMeta)
				If Not value Then
					SetColumnValue(Columns.Fk_DescritorMeta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DescritorMeta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping as Fk_DescritorMeta. Check Fk_DescritorMetaPeriodoHasValue before
		''' trusting a 0.
		''' </summary>
		<XmlAttribute("Fk_DescritorMetaPeriodo")> _
		Public Property Fk_DescritorMetaPeriodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaPeriodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DescritorMetaPeriodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_DescritorMetaPeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaPeriodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DescritorMetaPeriodo)
				If Not value Then
					SetColumnValue(Columns.Fk_DescritorMetaPeriodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DescritorMetaPeriodo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Mes reads 0 with MesHasValue False, while a stored 0 reads 0 with MesHasValue
		''' True.
		''' </summary>
		<XmlAttribute("Mes")> _
		Public Property Mes() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Mes, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a row whose Mes is 7 changes nothing. Setting True on a NULL Mes stores
		''' 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Mes) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Mes)
				If Not value Then
					SetColumnValue(Columns.Mes, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Mes, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Each typed column property below
		''' relies on that same insertion order.
		''' </summary>
		Public Shared ReadOnly Property Pk_DescritorMetaMesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AtivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritorMetaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DescritorMetaPeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column-name strings passed to GetColumnValue and SetColumnValue, and each must
		''' equal a ColumnName set in GetTableSchema. The instance field x is needed because a
		''' Visual Basic structure must declare at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DescritorMetaMes As String = "PK_DescritorMetaMes"
			Public Shared Ativo As String = "Ativo"
			Public Shared Fk_DescritorMeta As String = "FK_DescritorMeta"
			Public Shared Fk_DescritorMetaPeriodo As String = "FK_DescritorMetaPeriodo"
			Public Shared Mes As String = "Mes"
		End Structure
#End Region
	End Class
End Namespace
