Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_DescritorMeta table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DescritorMetum
		Inherits ActiveRecord(Of DescritorMetum)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema before defaults and MarkNew, because both depend on the table
		''' description.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False no defaults are applied. When True, ForceDefaults runs
		''' instead. The record is flagged as new either way.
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
		''' Loads an existing row by key after defaults are set. It does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by column name and value, for example New DescritorMetum(Columns.Designacao, "x").
		''' The name should come from Columns.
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
		''' Builds the schema on first read, so CreateQuery and the typed columns work without an
		''' instance.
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
		''' Builds the three-column table only while IsSchemaInitialized is False, stores it in
		''' BaseSchema and registers it with the provider under the table name.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_DescritorMeta", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Insertion order fixes the indices used by the typed column properties: key 0,
				' Designacao 1, FK_ObjectivoMeta 2.
				Dim colvarPk_DescritorMeta As New TableSchema.TableColumn(schema)
				colvarPk_DescritorMeta.ColumnName = "PK_DescritorMeta"
				colvarPk_DescritorMeta.DataType = DbType.Int32
				colvarPk_DescritorMeta.MaxLength = 0
				colvarPk_DescritorMeta.AutoIncrement = True
				colvarPk_DescritorMeta.IsNullable = False
				colvarPk_DescritorMeta.IsPrimaryKey = True
				colvarPk_DescritorMeta.IsForeignKey = False
				colvarPk_DescritorMeta.IsReadOnly = False
				schema.Columns.Add(colvarPk_DescritorMeta)

				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				Dim colvarFk_ObjectivoMeta As New TableSchema.TableColumn(schema)
				colvarFk_ObjectivoMeta.ColumnName = "FK_ObjectivoMeta"
				colvarFk_ObjectivoMeta.DataType = DbType.Int32
				colvarFk_ObjectivoMeta.MaxLength = 0
				colvarFk_ObjectivoMeta.AutoIncrement = False
				colvarFk_ObjectivoMeta.IsNullable = True
				colvarFk_ObjectivoMeta.IsPrimaryKey = False
				colvarFk_ObjectivoMeta.IsForeignKey = False
				colvarFk_ObjectivoMeta.IsReadOnly = False
				schema.Columns.Add(colvarFk_ObjectivoMeta)

				' After BaseSchema is set, Schema returns it directly without calling SetSQLProps.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_DescritorMeta", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_DescritorMeta")> _
		Public Property Pk_DescritorMeta() As Integer
			Get
				' A plain Integer read, since the key column is non-nullable and auto-increment.
				Return GetColumnValue(Of Integer)(Columns.Pk_DescritorMeta)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DescritorMeta, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				' Returns the stored text directly. There is no HasValue companion and no null
				' mapping for this column.
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_ObjectivoMeta")> _
		Public Property Fk_ObjectivoMeta() As Integer
			Get
				' NULL reads as 0, the same as a stored 0. Check Fk_ObjectivoMetaHasValue to tell
				' them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ObjectivoMeta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ObjectivoMeta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ObjectivoMetaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ObjectivoMeta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the column to NULL. Setting True writes 0 only when it is
				' NULL, so an existing value such as 4 stays 4.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ObjectivoMeta)
				If Not value Then
					SetColumnValue(Columns.Fk_ObjectivoMeta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ObjectivoMeta, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first column added in GetTableSchema, and the two properties below
		''' follow the same order.
		''' </summary>
		Public Shared ReadOnly Property Pk_DescritorMetaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ObjectivoMetaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings used by every accessor, each matching a ColumnName in
		''' GetTableSchema. The field x is required because a Visual Basic structure must declare an
		''' instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_DescritorMeta As String = "PK_DescritorMeta"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_ObjectivoMeta As String = "FK_ObjectivoMeta"
		End Structure
#End Region
	End Class
End Namespace
