Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroBancoValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroBancoValore
		Inherits ActiveRecord(Of FicheiroBancoValore)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Alternative blank-record constructor that skips SetDefaults entirely; ForceDefaults runs
		''' only when useDatabaseDefaults is True, and MarkNew still follows, so a later save
		''' inserts either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Kept as a separate step so the default constructor and both loading constructors apply
		''' defaults the same way, and always before a load rather than after it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_FicheiroBancoValore; MarkNew is not called
		''' here, so the instance's state comes from LoadByKey instead of being flagged as a fresh
		''' insert.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column; pass a Columns constant so the name matches the schema
		''' spelling, e.g. Columns.Fk_FicheiroBanco, which holds "FK_FicheiroBanco" and not the
		''' property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point that every constructor and the Schema property call before touching
		''' columns; it only delegates, so after the first build later calls do no work.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access, so shared members such as CreateQuery and the
		''' typed column properties work even before any instance has been constructed.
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
		''' Describes the table only while IsSchemaInitialized is False. It binds the table to the
		''' "SubSonicProviderPessoal" data service under schema dbo, adds eight columns, stores the
		''' result in BaseSchema and registers it with that same provider as "FicheiroBancoValores".
		''' The order of the Add calls fixes each column's index, and the typed column properties
		''' below read columns by that position.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FicheiroBancoValores", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				' MaxLength is 0 for every column here, strings included, so the schema records no
				' length for any of them.
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarNumeroProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroProcesso.ColumnName = "NumeroProcesso"
				colvarNumeroProcesso.DataType = DbType.String
				colvarNumeroProcesso.MaxLength = 0
				colvarNumeroProcesso.AutoIncrement = False
				colvarNumeroProcesso.IsNullable = True
				colvarNumeroProcesso.IsPrimaryKey = False
				colvarNumeroProcesso.IsForeignKey = False
				colvarNumeroProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroProcesso)

				Dim colvarNomeFuncionario As New TableSchema.TableColumn(schema)
				colvarNomeFuncionario.ColumnName = "NomeFuncionario"
				colvarNomeFuncionario.DataType = DbType.String
				colvarNomeFuncionario.MaxLength = 0
				colvarNomeFuncionario.AutoIncrement = False
				colvarNomeFuncionario.IsNullable = True
				colvarNomeFuncionario.IsPrimaryKey = False
				colvarNomeFuncionario.IsForeignKey = False
				colvarNomeFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarNomeFuncionario)

				Dim colvarAbonosValor As New TableSchema.TableColumn(schema)
				colvarAbonosValor.ColumnName = "AbonosValor"
				colvarAbonosValor.DataType = DbType.Double
				colvarAbonosValor.MaxLength = 0
				colvarAbonosValor.AutoIncrement = False
				colvarAbonosValor.IsNullable = True
				colvarAbonosValor.IsPrimaryKey = False
				colvarAbonosValor.IsForeignKey = False
				colvarAbonosValor.IsReadOnly = False
				schema.Columns.Add(colvarAbonosValor)

				Dim colvarDescontosValor As New TableSchema.TableColumn(schema)
				colvarDescontosValor.ColumnName = "DescontosValor"
				colvarDescontosValor.DataType = DbType.Double
				colvarDescontosValor.MaxLength = 0
				colvarDescontosValor.AutoIncrement = False
				colvarDescontosValor.IsNullable = True
				colvarDescontosValor.IsPrimaryKey = False
				colvarDescontosValor.IsForeignKey = False
				colvarDescontosValor.IsReadOnly = False
				schema.Columns.Add(colvarDescontosValor)

				Dim colvarReceberValor As New TableSchema.TableColumn(schema)
				colvarReceberValor.ColumnName = "ReceberValor"
				colvarReceberValor.DataType = DbType.Double
				colvarReceberValor.MaxLength = 0
				colvarReceberValor.AutoIncrement = False
				colvarReceberValor.IsNullable = True
				colvarReceberValor.IsPrimaryKey = False
				colvarReceberValor.IsForeignKey = False
				colvarReceberValor.IsReadOnly = False
				schema.Columns.Add(colvarReceberValor)

				Dim colvarFk_FicheiroBanco As New TableSchema.TableColumn(schema)
				colvarFk_FicheiroBanco.ColumnName = "FK_FicheiroBanco"
				colvarFk_FicheiroBanco.DataType = DbType.Int32
				colvarFk_FicheiroBanco.MaxLength = 0
				colvarFk_FicheiroBanco.AutoIncrement = False
				colvarFk_FicheiroBanco.IsNullable = True
				colvarFk_FicheiroBanco.IsPrimaryKey = False
				colvarFk_FicheiroBanco.IsForeignKey = False
				colvarFk_FicheiroBanco.IsReadOnly = False
				schema.Columns.Add(colvarFk_FicheiroBanco)

				' Primary key, added last so its index is 7; it is the only column with
				' AutoIncrement True and IsNullable False, so the database supplies its value on
				' insert.
				Dim colvarPk_FicheiroBancoValore As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroBancoValore.ColumnName = "PK_FicheiroBancoValore"
				colvarPk_FicheiroBancoValore.DataType = DbType.Int32
				colvarPk_FicheiroBancoValore.MaxLength = 0
				colvarPk_FicheiroBancoValore.AutoIncrement = True
				colvarPk_FicheiroBancoValore.IsNullable = False
				colvarPk_FicheiroBancoValore.IsPrimaryKey = True
				colvarPk_FicheiroBancoValore.IsForeignKey = False
				colvarPk_FicheiroBancoValore.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroBancoValore)

				' Assigning BaseSchema is what lets the Schema property return this table instead
				' of calling SetSQLProps again.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FicheiroBancoValores", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query over this table; going through Schema guarantees the columns exist
		''' before the query is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the nullable FK_Pessoal column as a plain Integer, with NULL coming back as 0, so
		''' a stored 0 and NULL look the same here. Assigning any Integer, 0 included, stores a
		''' value; only Fk_PessoalHasValue = False writes NULL.
		''' </summary>
		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Pessoal, value)
			End Set
		End Property

		''' <summary>
		''' Null flag for FK_Pessoal, left out of XML. Setting False writes NULL. Setting True
		''' writes 0 only when the column is NULL and leaves an existing value alone: after
		''' Fk_Pessoal = 12, HasValue = True keeps 12, while a NULL column becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				' False always clears the column; True only fills a NULL, so toggling the flag to
				' True never overwrites data.
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no HasValue partner: the getter passes through whatever
		''' GetColumnValue returns, with no default substituted.
		''' </summary>
		<XmlAttribute("NumeroProcesso")> _
		Public Property NumeroProcesso() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumeroProcesso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroProcesso, value)
			End Set
		End Property

		<XmlAttribute("NomeFuncionario")> _
		Public Property NomeFuncionario() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeFuncionario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' Double amount column; NULL reads as 0, so check AbonosValorHasValue before treating 0 as
		''' a stored amount. XML carries only this value, so a NULL is written out as 0.
		''' </summary>
		<XmlAttribute("AbonosValor")> _
		Public Property AbonosValor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AbonosValor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AbonosValor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AbonosValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AbonosValor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AbonosValor)
				If Not value Then
					SetColumnValue(Columns.AbonosValor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AbonosValor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-as-0 reading as AbonosValor; assigning 0 stores 0 rather than NULL.
		''' </summary>
		<XmlAttribute("DescontosValor")> _
		Public Property DescontosValor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontosValor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.DescontosValor, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears DescontosValor to NULL; setting True on a NULL column stores 0.0,
		''' and on a column holding 7.5 it leaves 7.5.
		''' </summary>
		<XmlIgnore()> _
		Public Property DescontosValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.DescontosValor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.DescontosValor)
				If Not value Then
					SetColumnValue(Columns.DescontosValor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DescontosValor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Stored exactly as assigned; this class derives nothing from the other amount columns.
		''' </summary>
		<XmlAttribute("ReceberValor")> _
		Public Property ReceberValor() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ReceberValor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ReceberValor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ReceberValorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ReceberValor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ReceberValor)
				If Not value Then
					SetColumnValue(Columns.ReceberValor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ReceberValor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Marked in the schema as neither key nor foreign key, so at this layer it is an ordinary
		''' nullable Integer with NULL read as 0.
		''' </summary>
		<XmlAttribute("Fk_FicheiroBanco")> _
		Public Property Fk_FicheiroBanco() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroBanco)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_FicheiroBanco, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a NULL FK_FicheiroBanco from a stored 0; the Fk_FicheiroBanco getter alone
		''' returns 0 for both.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FicheiroBancoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroBanco) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_FicheiroBanco)
				If Not value Then
					SetColumnValue(Columns.Fk_FicheiroBanco, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_FicheiroBanco, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a non-nullable Integer, unlike the other numeric columns; the database assigns
		''' its real value on insert because the column is auto-increment.
		''' </summary>
		<XmlAttribute("Pk_FicheiroBancoValore")> _
		Public Property Pk_FicheiroBancoValore() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroBancoValore)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroBancoValore, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors return schema columns by position, so index 0 here must match the first
		''' Add in GetTableSchema; reordering those Add calls without updating these indices would
		''' return the wrong column.
		''' </summary>
		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NomeFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property AbonosValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescontosValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ReceberValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FicheiroBancoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FicheiroBancoValoreColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the last column added, the primary key.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column name constants used by every property getter and setter and by LoadByParam
		''' callers; each value matches ColumnName in the schema exactly, including the upper-case
		''' FK_ and PK_ prefixes that differ from the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member; this field meets that
			''' requirement, while the shared strings carry the names.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared NumeroProcesso As String = "NumeroProcesso"
			Public Shared NomeFuncionario As String = "NomeFuncionario"
			Public Shared AbonosValor As String = "AbonosValor"
			Public Shared DescontosValor As String = "DescontosValor"
			Public Shared ReceberValor As String = "ReceberValor"
			Public Shared Fk_FicheiroBanco As String = "FK_FicheiroBanco"
			Public Shared Pk_FicheiroBancoValore As String = "PK_FicheiroBancoValore"
		End Structure
#End Region
	End Class
End Namespace
