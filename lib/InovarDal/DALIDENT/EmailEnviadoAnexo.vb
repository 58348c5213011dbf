Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the E_EmailEnviadoAnexo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class EmailEnviadoAnexo
		Inherits ActiveRecord(Of EmailEnviadoAnexo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Same construction order as the other records: register the schema, apply SetDefaults,
		''' then call MarkNew so a later Save inserts.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is False, neither SetDefaults nor ForceDefaults runs.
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
		''' Loads by PK_EmailEnviadoAnexo after defaults are applied. MarkNew is not called.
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
		''' Describes E_EmailEnviadoAnexo with three columns in this order: PK_EmailEnviadoAnexo at
		''' index 0, FicheiroAnexo at 1 and Id at 2. The typed-column properties depend on these
		''' positions. BaseSchema is set only after all three columns are added.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("E_EmailEnviadoAnexo", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_EmailEnviadoAnexo As New TableSchema.TableColumn(schema)
				colvarPk_EmailEnviadoAnexo.ColumnName = "PK_EmailEnviadoAnexo"
				colvarPk_EmailEnviadoAnexo.DataType = DbType.Int32
				colvarPk_EmailEnviadoAnexo.MaxLength = 0
				colvarPk_EmailEnviadoAnexo.AutoIncrement = True
				colvarPk_EmailEnviadoAnexo.IsNullable = False
				colvarPk_EmailEnviadoAnexo.IsPrimaryKey = True
				colvarPk_EmailEnviadoAnexo.IsForeignKey = False
				colvarPk_EmailEnviadoAnexo.IsReadOnly = False
				schema.Columns.Add(colvarPk_EmailEnviadoAnexo)

				' A nullable DbType.Binary column, exposed as Byte() by the FicheiroAnexo
				' property.
				Dim colvarFicheiroAnexo As New TableSchema.TableColumn(schema)
				colvarFicheiroAnexo.ColumnName = "FicheiroAnexo"
				colvarFicheiroAnexo.DataType = DbType.Binary
				colvarFicheiroAnexo.MaxLength = 0
				colvarFicheiroAnexo.AutoIncrement = False
				colvarFicheiroAnexo.IsNullable = True
				colvarFicheiroAnexo.IsPrimaryKey = False
				colvarFicheiroAnexo.IsForeignKey = False
				colvarFicheiroAnexo.IsReadOnly = False
				schema.Columns.Add(colvarFicheiroAnexo)

				' A nullable Int32 column that is neither a primary key nor flagged as a foreign
				' key.
				Dim colvarId As New TableSchema.TableColumn(schema)
				colvarId.ColumnName = "Id"
				colvarId.DataType = DbType.Int32
				colvarId.MaxLength = 0
				colvarId.AutoIncrement = False
				colvarId.IsNullable = True
				colvarId.IsPrimaryKey = False
				colvarId.IsForeignKey = False
				colvarId.IsReadOnly = False
				schema.Columns.Add(colvarId)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("E_EmailEnviadoAnexo", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_EmailEnviadoAnexo")> _
		Public Property Pk_EmailEnviadoAnexo() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_EmailEnviadoAnexo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EmailEnviadoAnexo, value)
			End Set
		End Property

		''' <summary>
		''' The byte array passes through unchanged, with no null substitution. As an XmlAttribute,
		''' XmlSerializer writes a Byte() value as base64 text.
		''' </summary>
		<XmlAttribute("FicheiroAnexo")> _
		Public Property FicheiroAnexo() As Byte()
			Get
				Return GetColumnValue(Of Byte())(Columns.FicheiroAnexo)
			End Get
			Set(ByVal value As Byte())
				SetColumnValue(Columns.FicheiroAnexo, value)
			End Set
		End Property

		''' <summary>
		''' A null Id reads 0. Assigning 0 stores a real 0, so IdHasValue becomes True.
		''' </summary>
		<XmlAttribute("Id")> _
		Public Property Id() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes null to Id. Setting True writes 0 only when Id is null and keeps
		''' any stored number.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id)
				If Not value Then
					SetColumnValue(Columns.Id, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_EmailEnviadoAnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property FicheiroAnexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2, the third and last column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property IdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_EmailEnviadoAnexo As String = "PK_EmailEnviadoAnexo"
			Public Shared FicheiroAnexo As String = "FicheiroAnexo"
			Public Shared Id As String = "Id"
		End Structure
#End Region
	End Class
End Namespace
