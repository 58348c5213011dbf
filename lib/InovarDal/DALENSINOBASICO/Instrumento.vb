Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Instrumento table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Instrumento
		Inherits ActiveRecord(Of Instrumento)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new record. The schema is built or reused, SetDefaults fills defaults, and
		''' MarkNew makes a save insert a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True calls ForceDefaults, and False applies no defaults. The record is marked new in
		''' both cases.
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
		''' Loads the row whose PK_Instrumentos equals keyID, without marking the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. Use a name from the Columns structure so it matches the
		''' schema.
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
		''' Builds the schema lazily when BaseSchema is Nothing, so the shared accessors work with
		''' no instance.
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
		''' Four columns are added in order, and the typed column accessors read them by index 0 to
		''' 3, so any change to this order must be repeated there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_Instrumento", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_Instrumentos As New TableSchema.TableColumn(schema)
				colvarPk_Instrumentos.ColumnName = "PK_Instrumentos"
				colvarPk_Instrumentos.DataType = DbType.Int32
				colvarPk_Instrumentos.MaxLength = 0
				' The key column is PK_Instrumentos, plural, while the table is M_Instrumento;
				' property and Columns entries use that same spelling.
				colvarPk_Instrumentos.AutoIncrement = True
				colvarPk_Instrumentos.IsNullable = False
				colvarPk_Instrumentos.IsPrimaryKey = True
				colvarPk_Instrumentos.IsForeignKey = False
				colvarPk_Instrumentos.IsReadOnly = False
				schema.Columns.Add(colvarPk_Instrumentos)

				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				' Descricao and Nome are nullable strings with MaxLength 0. Their properties pass
				' values through with no null mapping or HasValue pair.
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				Dim colvarCodigoInstrumento As New TableSchema.TableColumn(schema)
				colvarCodigoInstrumento.ColumnName = "CodigoInstrumento"
				colvarCodigoInstrumento.DataType = DbType.Int32
				colvarCodigoInstrumento.MaxLength = 0
				colvarCodigoInstrumento.AutoIncrement = False
				colvarCodigoInstrumento.IsNullable = True
				colvarCodigoInstrumento.IsPrimaryKey = False
				colvarCodigoInstrumento.IsForeignKey = False
				colvarCodigoInstrumento.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInstrumento)

				' Setting BaseSchema prevents rebuilding on later Schema reads, and AddSchema
				' registers the table with the same provider used above.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_Instrumento", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Instrumentos")> _
		Public Property Pk_Instrumentos() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Instrumentos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Instrumentos, value)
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

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("CodigoInstrumento")> _
		Public Property CodigoInstrumento() As Integer
			Get
				' A null code is returned as 0; use CodigoInstrumentoHasValue to tell it apart
				' from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInstrumento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoInstrumento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodigoInstrumentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInstrumento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing. True writes 0 only when the column is null and keeps any
				' existing code.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInstrumento)
				If Not value Then
					SetColumnValue(Columns.CodigoInstrumento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoInstrumento, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The accessors read Schema.Columns by position, and index 0 is the key added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_InstrumentosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInstrumentoColumn() As TableSchema.TableColumn
			Get
				' Index 3 is CodigoInstrumento, the last column added.
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings must equal the ColumnName values in GetTableSchema, because the properties
		''' look columns up by them. x is the instance member a Structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Instrumentos As String = "PK_Instrumentos"
			Public Shared Descricao As String = "Descricao"
			Public Shared Nome As String = "Nome"
			Public Shared CodigoInstrumento As String = "CodigoInstrumento"
		End Structure
#End Region
	End Class
End Namespace
