Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RegistoDeEnsinoDomestico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegistoDeEnsinoDomestico
		Inherits ActiveRecord(Of RegistoDeEnsinoDomestico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Runs schema setup, then SetDefaults, then MarkNew, so the new instance carries defaults
		''' and counts as unsaved.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True applies ForceDefaults and False applies none. The record is marked new either way,
		''' and SetDefaults is skipped.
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
		''' Loads the row with this primary key. The record is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a named column and value rather than by the key.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor needs the schema in place before columns are read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Lazy construction for shared callers that arrive before any instance exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Ensures the four columns are added and the schema registered once per class.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_RegistoDeEnsinoDomestico", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_RegistoDeEnsinoDomestico As New TableSchema.TableColumn(schema)
				colvarPk_RegistoDeEnsinoDomestico.ColumnName = "PK_RegistoDeEnsinoDomestico"
				colvarPk_RegistoDeEnsinoDomestico.DataType = DbType.Int32
				colvarPk_RegistoDeEnsinoDomestico.MaxLength = 0
				' Identity, non-nullable primary key assigned by the database on insert.
				colvarPk_RegistoDeEnsinoDomestico.AutoIncrement = True
				colvarPk_RegistoDeEnsinoDomestico.IsNullable = False
				colvarPk_RegistoDeEnsinoDomestico.IsPrimaryKey = True
				colvarPk_RegistoDeEnsinoDomestico.IsForeignKey = False
				colvarPk_RegistoDeEnsinoDomestico.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegistoDeEnsinoDomestico)

				' AnoLetivo, FK_EncarregadoDeEducacao and NumeroDeProcesso are all nullable Int32
				' columns. Each gets a 0-on-NULL getter and a matching HasValue property below.
				Dim colvarAnoLetivo As New TableSchema.TableColumn(schema)
				colvarAnoLetivo.ColumnName = "AnoLetivo"
				colvarAnoLetivo.DataType = DbType.Int32
				colvarAnoLetivo.MaxLength = 0
				colvarAnoLetivo.AutoIncrement = False
				colvarAnoLetivo.IsNullable = True
				colvarAnoLetivo.IsPrimaryKey = False
				colvarAnoLetivo.IsForeignKey = False
				colvarAnoLetivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLetivo)

				Dim colvarFk_EncarregadoDeEducacao As New TableSchema.TableColumn(schema)
				colvarFk_EncarregadoDeEducacao.ColumnName = "FK_EncarregadoDeEducacao"
				colvarFk_EncarregadoDeEducacao.DataType = DbType.Int32
				colvarFk_EncarregadoDeEducacao.MaxLength = 0
				colvarFk_EncarregadoDeEducacao.AutoIncrement = False
				colvarFk_EncarregadoDeEducacao.IsNullable = True
				colvarFk_EncarregadoDeEducacao.IsPrimaryKey = False
				' IsForeignKey False means the schema declares no relation for this column.
				colvarFk_EncarregadoDeEducacao.IsForeignKey = False
				colvarFk_EncarregadoDeEducacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_EncarregadoDeEducacao)

				Dim colvarNumeroDeProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroDeProcesso.ColumnName = "NumeroDeProcesso"
				colvarNumeroDeProcesso.DataType = DbType.Int32
				colvarNumeroDeProcesso.MaxLength = 0
				colvarNumeroDeProcesso.AutoIncrement = False
				colvarNumeroDeProcesso.IsNullable = True
				colvarNumeroDeProcesso.IsPrimaryKey = False
				colvarNumeroDeProcesso.IsForeignKey = False
				colvarNumeroDeProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroDeProcesso)

				BaseSchema = schema
				' Registering under the table name lets the provider find this schema later by
				' name.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RegistoDeEnsinoDomestico", schema)
			End If
		End Sub

		''' <summary>
		''' Creating the query through Schema works even when no record has been built yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_RegistoDeEnsinoDomestico")> _
		Public Property Pk_RegistoDeEnsinoDomestico() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_RegistoDeEnsinoDomestico)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegistoDeEnsinoDomestico, value)
			End Set
		End Property

		<XmlAttribute("AnoLetivo")> _
		Public Property AnoLetivo() As Integer
			Get
				' A NULL year reads as 0. AnoLetivoHasValue separates a missing year from a stored
				' 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLetivo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoLetivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only if the column is NULL, so a stored 2019
				' remains 2019.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLetivo)
				If Not value Then
					SetColumnValue(Columns.AnoLetivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLetivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_EncarregadoDeEducacao")> _
		Public Property Fk_EncarregadoDeEducacao() As Integer
			Get
				' NULL reads as 0, so this getter alone cannot show that no guardian is linked.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoDeEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EncarregadoDeEducacao, value)
			End Set
		End Property

		''' <summary>
		''' Kept out of XML, where Fk_EncarregadoDeEducacao already appears, as 0 when NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EncarregadoDeEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoDeEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Reading the value first lets True keep an existing id, for example 42 stays 42,
				' while a NULL becomes 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoDeEducacao)
				If Not value Then
					SetColumnValue(Columns.Fk_EncarregadoDeEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EncarregadoDeEducacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroDeProcesso")> _
		Public Property NumeroDeProcesso() As Integer
			Get
				' A NULL process number reads as 0, so a real 0 and a missing value look the same
				' here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeProcesso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroDeProcesso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroDeProcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeProcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False is the only way to store NULL, because the integer setter always
				' writes a number. Setting True fills a NULL with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroDeProcesso)
				If Not value Then
					SetColumnValue(Columns.NumeroDeProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroDeProcesso, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Indexes 0 to 3 follow the Add order in GetTableSchema. Adding a column before the last
		''' one shifts these.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegistoDeEnsinoDomesticoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLetivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EncarregadoDeEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroDeProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A VB structure must have an instance member, which is what this field provides. The
			''' shared strings are the four column names the accessors use.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_RegistoDeEnsinoDomestico As String = "PK_RegistoDeEnsinoDomestico"
			Public Shared AnoLetivo As String = "AnoLetivo"
			Public Shared Fk_EncarregadoDeEducacao As String = "FK_EncarregadoDeEducacao"
			Public Shared NumeroDeProcesso As String = "NumeroDeProcesso"
		End Structure
#End Region
	End Class
End Namespace
