Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PessoalFormacaoHorasEscalao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PessoalFormacaoHorasEscalao
		Inherits ActiveRecord(Of PessoalFormacaoHorasEscalao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record to insert. The schema is built before SetDefaults runs, and
		''' MarkNew makes a later save insert the row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls SetDefaults. Only when useDatabaseDefaults is True does the base class
		''' ForceDefaults run. The record is marked new either way.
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
		''' Loads one row by primary key value. The record is not marked new here; its state comes
		''' from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one named column. Names from Columns, such as Columns.Escalao, match the schema
		''' text.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Runs once, guarded by IsSchemaInitialized. Four columns are added in order:
		''' FK_PessoalFormacao, Escalao, HorasUtilizadas, and the key. The typed column properties
		''' rely on those positions 0 to 3.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PessoalFormacaoHorasEscalao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_PessoalFormacao As New TableSchema.TableColumn(schema)
				colvarFk_PessoalFormacao.ColumnName = "FK_PessoalFormacao"
				colvarFk_PessoalFormacao.DataType = DbType.Int32
				colvarFk_PessoalFormacao.MaxLength = 0
				colvarFk_PessoalFormacao.AutoIncrement = False
				colvarFk_PessoalFormacao.IsNullable = True
				colvarFk_PessoalFormacao.IsPrimaryKey = False
				colvarFk_PessoalFormacao.IsForeignKey = False
				colvarFk_PessoalFormacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_PessoalFormacao)

				' Escalao is stored here as text, unlike the integer escalao id in
				' PessoalEscaloes.
				Dim colvarEscalao As New TableSchema.TableColumn(schema)
				colvarEscalao.ColumnName = "Escalao"
				colvarEscalao.DataType = DbType.String
				colvarEscalao.MaxLength = 0
				colvarEscalao.AutoIncrement = False
				colvarEscalao.IsNullable = True
				colvarEscalao.IsPrimaryKey = False
				colvarEscalao.IsForeignKey = False
				colvarEscalao.IsReadOnly = False
				schema.Columns.Add(colvarEscalao)

				' Double column; its property falls back to 0 when the value is null.
				Dim colvarHorasUtilizadas As New TableSchema.TableColumn(schema)
				colvarHorasUtilizadas.ColumnName = "HorasUtilizadas"
				colvarHorasUtilizadas.DataType = DbType.Double
				colvarHorasUtilizadas.MaxLength = 0
				colvarHorasUtilizadas.AutoIncrement = False
				colvarHorasUtilizadas.IsNullable = True
				colvarHorasUtilizadas.IsPrimaryKey = False
				colvarHorasUtilizadas.IsForeignKey = False
				colvarHorasUtilizadas.IsReadOnly = False
				schema.Columns.Add(colvarHorasUtilizadas)

				' Non-nullable auto-increment primary key, added last at position 3.
				Dim colvarPk_PessoalFormacaoHorasEscalao As New TableSchema.TableColumn(schema)
				colvarPk_PessoalFormacaoHorasEscalao.ColumnName = "PK_PessoalFormacaoHorasEscalao"
				colvarPk_PessoalFormacaoHorasEscalao.DataType = DbType.Int32
				colvarPk_PessoalFormacaoHorasEscalao.MaxLength = 0
				colvarPk_PessoalFormacaoHorasEscalao.AutoIncrement = True
				colvarPk_PessoalFormacaoHorasEscalao.IsNullable = False
				colvarPk_PessoalFormacaoHorasEscalao.IsPrimaryKey = True
				colvarPk_PessoalFormacaoHorasEscalao.IsForeignKey = False
				colvarPk_PessoalFormacaoHorasEscalao.IsReadOnly = False
				schema.Columns.Add(colvarPk_PessoalFormacaoHorasEscalao)

				' Stores the schema for the base class and registers it with the named provider
				' under PessoalFormacaoHorasEscalao.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PessoalFormacaoHorasEscalao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A null reads as 0, so Fk_PessoalFormacaoHasValue is needed to tell null from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_PessoalFormacao")> _
		Public Property Fk_PessoalFormacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalFormacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_PessoalFormacao, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized. False writes null. True on a null column writes 0. True on an existing
		''' value leaves it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_PessoalFormacao)
				If Not value Then
					SetColumnValue(Columns.Fk_PessoalFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_PessoalFormacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Text returned as stored, with no fallback substitute.
		''' </summary>
		<XmlAttribute("Escalao")> _
		Public Property Escalao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Escalao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Escalao, value)
			End Set
		End Property

		''' <summary>
		''' A null reads as 0, so zero hours used and no recorded hours look alike;
		''' HorasUtilizadasHasValue separates them. Example: a null column gives 0 here and False
		''' there.
		''' </summary>
		<XmlAttribute("HorasUtilizadas")> _
		Public Property HorasUtilizadas() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasUtilizadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasUtilizadas, value)
			End Set
		End Property

		''' <summary>
		''' False clears to null. True fills a null with 0 and leaves an existing value, such as
		''' 2.5, unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasUtilizadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasUtilizadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasUtilizadas)
				If Not value Then
					SetColumnValue(Columns.HorasUtilizadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasUtilizadas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain Integer read of the non-nullable key. Its XML attribute name differs in case from
		''' the column PK_PessoalFormacaoHorasEscalao.
		''' </summary>
		<XmlAttribute("Pk_PessoalFormacaoHorasEscalao")> _
		Public Property Pk_PessoalFormacaoHorasEscalao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PessoalFormacaoHorasEscalao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PessoalFormacaoHorasEscalao, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is FK_PessoalFormacao only while it remains the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Position 2 is HorasUtilizadas, the third column added.
		''' </summary>
		Public Shared ReadOnly Property HorasUtilizadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Position 3, the last column added, is the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_PessoalFormacaoHorasEscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name strings for the column accessors and LoadByParam. Each must match a
		''' ColumnName in GetTableSchema exactly, including the "PK_" and "FK_" case.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Fk_PessoalFormacao As String = "FK_PessoalFormacao"
			Public Shared Escalao As String = "Escalao"
			Public Shared HorasUtilizadas As String = "HorasUtilizadas"
			Public Shared Pk_PessoalFormacaoHorasEscalao As String = "PK_PessoalFormacaoHorasEscalao"
		End Structure
#End Region
	End Class
End Namespace
