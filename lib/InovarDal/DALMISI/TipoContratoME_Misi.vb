Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the TipoContratoME_MISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoContratoME_Misi
		Inherits ActiveRecord(Of TipoContratoME_Misi)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first, then defaults, then MarkNew. Each constructor builds the shared schema
		''' before touching column values.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. Database defaults are forced only when useDatabaseDefaults
		''' is True.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by three of the four constructors; the Boolean one bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by the primary key PK_TipoContratoME_Misi. The record is not marked new here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Pass a name from the Columns structure, such as Columns.CodME, so it matches a
		''' registered column.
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
		''' Lazy: a static call such as CreateQuery or CodMEColumn builds the schema if no
		''' constructor has done so yet.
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
			' Guarded so the column list is built and registered with the provider only once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TipoContratoME_MISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Column order sets the indices used by the typed column properties:
				' PK_TipoContratoME_Misi 0, CodME 1, Descricao 2, ID_TipoContratoME 3, IDContrato
				' 4, PK_TipoContratoME 5. Reordering shifts them.
				Dim colvarPk_TipoContratoME_Misi As New TableSchema.TableColumn(schema)
				colvarPk_TipoContratoME_Misi.ColumnName = "PK_TipoContratoME_Misi"
				colvarPk_TipoContratoME_Misi.DataType = DbType.Int32
				colvarPk_TipoContratoME_Misi.MaxLength = 0
				' Only this column is a primary key and auto-increment. The other five are
				' nullable, and each nullable integer among them has a HasValue property.
				colvarPk_TipoContratoME_Misi.AutoIncrement = True
				colvarPk_TipoContratoME_Misi.IsNullable = False
				colvarPk_TipoContratoME_Misi.IsPrimaryKey = True
				colvarPk_TipoContratoME_Misi.IsForeignKey = False
				colvarPk_TipoContratoME_Misi.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoContratoME_Misi)

				Dim colvarCodME As New TableSchema.TableColumn(schema)
				colvarCodME.ColumnName = "CodME"
				colvarCodME.DataType = DbType.Int32
				colvarCodME.MaxLength = 0
				colvarCodME.AutoIncrement = False
				colvarCodME.IsNullable = True
				colvarCodME.IsPrimaryKey = False
				colvarCodME.IsForeignKey = False
				colvarCodME.IsReadOnly = False
				schema.Columns.Add(colvarCodME)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarID_TipoContratoME As New TableSchema.TableColumn(schema)
				colvarID_TipoContratoME.ColumnName = "ID_TipoContratoME"
				colvarID_TipoContratoME.DataType = DbType.Int32
				colvarID_TipoContratoME.MaxLength = 0
				colvarID_TipoContratoME.AutoIncrement = False
				colvarID_TipoContratoME.IsNullable = True
				colvarID_TipoContratoME.IsPrimaryKey = False
				colvarID_TipoContratoME.IsForeignKey = False
				colvarID_TipoContratoME.IsReadOnly = False
				schema.Columns.Add(colvarID_TipoContratoME)

				Dim colvarIDContrato As New TableSchema.TableColumn(schema)
				colvarIDContrato.ColumnName = "IDContrato"
				colvarIDContrato.DataType = DbType.Int32
				colvarIDContrato.MaxLength = 0
				colvarIDContrato.AutoIncrement = False
				colvarIDContrato.IsNullable = True
				colvarIDContrato.IsPrimaryKey = False
				colvarIDContrato.IsForeignKey = False
				colvarIDContrato.IsReadOnly = False
				schema.Columns.Add(colvarIDContrato)

				' This is a nullable integer, not a key. Its name differs from the real key,
				' PK_TipoContratoME_Misi, only by the missing _Misi suffix.
				Dim colvarPk_TipoContratoME As New TableSchema.TableColumn(schema)
				colvarPk_TipoContratoME.ColumnName = "PK_TipoContratoME"
				colvarPk_TipoContratoME.DataType = DbType.Int32
				colvarPk_TipoContratoME.MaxLength = 0
				colvarPk_TipoContratoME.AutoIncrement = False
				colvarPk_TipoContratoME.IsNullable = True
				colvarPk_TipoContratoME.IsPrimaryKey = False
				colvarPk_TipoContratoME.IsForeignKey = False
				colvarPk_TipoContratoME.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoContratoME)

				' Registers under "TipoContratoME_MISI", matching
				' DALMISISharedTables.Tables.TipoContratoME_Misi. The provider name must stay the
				' same as the one passed to DataService.GetInstance above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("TipoContratoME_MISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query per call, built over the shared schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, since the key column is non-nullable.
		''' </summary>
		<XmlAttribute("Pk_TipoContratoME_Misi")> _
		Public Property Pk_TipoContratoME_Misi() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoContratoME_Misi)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoContratoME_Misi, value)
			End Set
		End Property

		''' <summary>
		''' A NULL CodME reads as 0, which looks the same as a stored 0 unless CodMEHasValue is
		''' checked.
		''' </summary>
		<XmlAttribute("CodME")> _
		Public Property CodME() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodME, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML because it is derived. Setting False stores NULL; setting True
		''' stores 0 only if the column is NULL. Example: CodME NULL, set True, reads 0. CodME 12,
		''' set True, stays 12. Then set False, CodME reads 0 and HasValue reads False.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The current value is read first so that a True assignment can leave a non-NULL
				' value untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodME)
				If Not value Then
					SetColumnValue(Columns.CodME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodME, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping; check ID_TipoContratoMEHasValue to detect NULL.
		''' </summary>
		<XmlAttribute("ID_TipoContratoME")> _
		Public Property ID_TipoContratoME() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ID_TipoContratoME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.ID_TipoContratoME, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ID_TipoContratoMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.ID_TipoContratoME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.ID_TipoContratoME)
				If Not value Then
					SetColumnValue(Columns.ID_TipoContratoME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ID_TipoContratoME, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping as CodME; IDContratoHasValue tells NULL from a stored 0.
		''' </summary>
		<XmlAttribute("IDContrato")> _
		Public Property IDContrato() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDContrato)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDContrato, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rules as CodMEHasValue, applied to IDContrato.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDContratoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDContrato) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDContrato)
				If Not value Then
					SetColumnValue(Columns.IDContrato, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDContrato, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' This column is nullable despite the PK prefix, and a NULL value reads as 0.
		''' </summary>
		<XmlAttribute("Pk_TipoContratoME")> _
		Public Property Pk_TipoContratoME() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_TipoContratoME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoContratoME, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_TipoContratoMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_TipoContratoME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_TipoContratoME)
				If Not value Then
					SetColumnValue(Columns.Pk_TipoContratoME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_TipoContratoME, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookup, correct only while GetTableSchema adds columns in its current order.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoContratoME_MisiColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ID_TipoContratoMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property IDContratoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5 is the last column added. A column appended to the schema would take index 6.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoContratoMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The names must equal the ColumnName strings in GetTableSchema as written. For example,
		''' property Pk_TipoContratoME_Misi uses "PK_TipoContratoME_Misi".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Exists because a Visual Basic structure must have at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_TipoContratoME_Misi As String = "PK_TipoContratoME_Misi"
			Public Shared CodME As String = "CodME"
			Public Shared Descricao As String = "Descricao"
			Public Shared ID_TipoContratoME As String = "ID_TipoContratoME"
			Public Shared IDContrato As String = "IDContrato"
			Public Shared Pk_TipoContratoME As String = "PK_TipoContratoME"
		End Structure
#End Region
	End Class
End Namespace
