Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Bloco table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Bloco
		Inherits ActiveRecord(Of Bloco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds an unsaved Bloco: the schema comes first, then SetDefaults, then MarkNew.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The Boolean form skips SetDefaults and applies ForceDefaults only when passed True.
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
		''' Loads by PK_Blocos after defaults are set, and does not call MarkNew.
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
		''' Runs its body only while IsSchemaInitialized is False. It registers three columns whose
		''' Add order gives the typed column indexes 0 (PK_Blocos), 1 (BlocoX) and 2 (Opcao).
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_Bloco", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Blocos As New TableSchema.TableColumn(schema)
				colvarPk_Blocos.ColumnName = "PK_Blocos"
				colvarPk_Blocos.DataType = DbType.Int32
				colvarPk_Blocos.MaxLength = 0
				colvarPk_Blocos.AutoIncrement = True
				colvarPk_Blocos.IsNullable = False
				colvarPk_Blocos.IsPrimaryKey = True
				colvarPk_Blocos.IsForeignKey = False
				colvarPk_Blocos.IsReadOnly = False
				schema.Columns.Add(colvarPk_Blocos)

				' Nullable Integer: BlocoX maps a null to 0, and BlocoXHasValue exposes the null
				' state.
				Dim colvarBlocoX As New TableSchema.TableColumn(schema)
				colvarBlocoX.ColumnName = "BlocoX"
				colvarBlocoX.DataType = DbType.Int32
				colvarBlocoX.MaxLength = 0
				colvarBlocoX.AutoIncrement = False
				colvarBlocoX.IsNullable = True
				colvarBlocoX.IsPrimaryKey = False
				colvarBlocoX.IsForeignKey = False
				colvarBlocoX.IsReadOnly = False
				schema.Columns.Add(colvarBlocoX)

				' Declared nullable in the schema, although the Opcao property reads it as plain
				' Integer.
				Dim colvarOpcao As New TableSchema.TableColumn(schema)
				colvarOpcao.ColumnName = "Opcao"
				colvarOpcao.DataType = DbType.Int32
				colvarOpcao.MaxLength = 0
				colvarOpcao.AutoIncrement = False
				colvarOpcao.IsNullable = True
				colvarOpcao.IsPrimaryKey = False
				colvarOpcao.IsForeignKey = False
				colvarOpcao.IsReadOnly = False
				schema.Columns.Add(colvarOpcao)

				' Stores the schema for the Schema getter, then registers it with the provider
				' under the same table name used above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Bloco", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Blocos")> _
		Public Property Pk_Blocos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Blocos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Blocos, value)
			End Set
		End Property

		<XmlAttribute("BlocoX")> _
		Public Property BlocoX() As Integer
			Get
				' Example: a row with BlocoX null reads 0, the same as a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.BlocoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.BlocoX, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property BlocoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.BlocoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null; True writes 0 only when the column is currently null,
				' otherwise the stored value stays.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.BlocoX)
				If Not value Then
					SetColumnValue(Columns.BlocoX, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.BlocoX, 0)
				End If
			End Set
		End Property

		' The calendar option number: an Integer, as EscalonarReunioesService writes, compares and reads it.
		<XmlAttribute("Opcao")> _
		Public Property Opcao() As Integer
			Get
				' Read straight as Integer, with no null-to-0 branch and no HasValue companion,
				' unlike BlocoX.
				Return GetColumnValue(Of Integer)(Columns.Opcao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Opcao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_BlocosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property BlocoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is valid only while Opcao is the third column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property OpcaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The shared strings must equal the schema's ColumnName values; Pk_Blocos maps to the
		''' upper-case "PK_Blocos".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Blocos As String = "PK_Blocos"
			Public Shared BlocoX As String = "BlocoX"
			Public Shared Opcao As String = "Opcao"
		End Structure
#End Region
	End Class
End Namespace
