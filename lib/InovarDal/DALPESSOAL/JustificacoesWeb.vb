Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the JustificacoesWeb table.
	''' </summary>
	<Serializable()> _
	Public Partial Class JustificacoesWeb
		Inherits ActiveRecord(Of JustificacoesWeb)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The shared schema is built first, so the default and state calls
		''' that follow have the table's columns to work on. Column defaults are then applied, and
		''' the record is marked new so that saving it inserts a row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Creates a blank record without the usual defaults. When useDatabaseDefaults is True, the
		''' database defaults are forced onto the columns. When it is False, no defaults are applied
		''' at all, because this path never calls SetDefaults, unlike the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper so that every constructor except the Boolean one applies its defaults
		''' through the same single call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value (PK_JustificacoesWeb). Defaults are
		''' applied first and then overwritten by what the load reads. MarkNew is not called here,
		''' so whether the record counts as new is left to the load step.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the record whose column named columnName equals columnValue. The names in the
		''' Columns structure give the exact spelling the schema uses. As in every constructor, the
		''' schema is built before the lookup.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point that every constructor and the Schema property go through. It only
		''' delegates to GetTableSchema, which does the one-time build.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the shared table schema and builds it on first access while BaseSchema is still
		''' Nothing. This lets static helpers such as CreateQuery and the typed column properties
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
		''' Builds the column metadata for the dbo JustificacoesWeb table once per type, guarded by
		''' IsSchemaInitialized, stores it in BaseSchema and registers it with the
		''' SubSonicProviderPessoal provider. The order of the Add calls below fixes each column's
		''' index. The typed column properties read Schema.Columns(0) to Schema.Columns(13) by
		''' position, so inserting, removing or reordering a column here shifts every later index
		''' and must be mirrored there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("JustificacoesWeb", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0. This column, like every column here except the last, is nullable, not
				' auto-incremented and not a key.
				Dim colvarId_FaltaFuncionario As New TableSchema.TableColumn(schema)
				colvarId_FaltaFuncionario.ColumnName = "ID_FaltaFuncionario"
				colvarId_FaltaFuncionario.DataType = DbType.Int32
				colvarId_FaltaFuncionario.MaxLength = 0
				colvarId_FaltaFuncionario.AutoIncrement = False
				colvarId_FaltaFuncionario.IsNullable = True
				colvarId_FaltaFuncionario.IsPrimaryKey = False
				colvarId_FaltaFuncionario.IsForeignKey = False
				colvarId_FaltaFuncionario.IsReadOnly = False
				schema.Columns.Add(colvarId_FaltaFuncionario)

				' Index 1, a string column. Every column in this table is declared with MaxLength
				' 0.
				Dim colvarNumConvencao As New TableSchema.TableColumn(schema)
				colvarNumConvencao.ColumnName = "NumConvencao"
				colvarNumConvencao.DataType = DbType.String
				colvarNumConvencao.MaxLength = 0
				colvarNumConvencao.AutoIncrement = False
				colvarNumConvencao.IsNullable = True
				colvarNumConvencao.IsPrimaryKey = False
				colvarNumConvencao.IsForeignKey = False
				colvarNumConvencao.IsReadOnly = False
				schema.Columns.Add(colvarNumConvencao)

				Dim colvarCedulaMedico As New TableSchema.TableColumn(schema)
				colvarCedulaMedico.ColumnName = "CedulaMedico"
				colvarCedulaMedico.DataType = DbType.String
				colvarCedulaMedico.MaxLength = 0
				colvarCedulaMedico.AutoIncrement = False
				colvarCedulaMedico.IsNullable = True
				colvarCedulaMedico.IsPrimaryKey = False
				colvarCedulaMedico.IsForeignKey = False
				colvarCedulaMedico.IsReadOnly = False
				schema.Columns.Add(colvarCedulaMedico)

				Dim colvarConvencao As New TableSchema.TableColumn(schema)
				colvarConvencao.ColumnName = "Convencao"
				colvarConvencao.DataType = DbType.Int32
				colvarConvencao.MaxLength = 0
				colvarConvencao.AutoIncrement = False
				colvarConvencao.IsNullable = True
				colvarConvencao.IsPrimaryKey = False
				colvarConvencao.IsForeignKey = False
				colvarConvencao.IsReadOnly = False
				schema.Columns.Add(colvarConvencao)

				Dim colvarCentroSaudeCodigo As New TableSchema.TableColumn(schema)
				colvarCentroSaudeCodigo.ColumnName = "CentroSaudeCodigo"
				colvarCentroSaudeCodigo.DataType = DbType.String
				colvarCentroSaudeCodigo.MaxLength = 0
				colvarCentroSaudeCodigo.AutoIncrement = False
				colvarCentroSaudeCodigo.IsNullable = True
				colvarCentroSaudeCodigo.IsPrimaryKey = False
				colvarCentroSaudeCodigo.IsForeignKey = False
				colvarCentroSaudeCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCentroSaudeCodigo)

				Dim colvarCentroSaudeDescricao As New TableSchema.TableColumn(schema)
				colvarCentroSaudeDescricao.ColumnName = "CentroSaudeDescricao"
				colvarCentroSaudeDescricao.DataType = DbType.String
				colvarCentroSaudeDescricao.MaxLength = 0
				colvarCentroSaudeDescricao.AutoIncrement = False
				colvarCentroSaudeDescricao.IsNullable = True
				colvarCentroSaudeDescricao.IsPrimaryKey = False
				colvarCentroSaudeDescricao.IsForeignKey = False
				colvarCentroSaudeDescricao.IsReadOnly = False
				schema.Columns.Add(colvarCentroSaudeDescricao)

				Dim colvarMotivo As New TableSchema.TableColumn(schema)
				colvarMotivo.ColumnName = "Motivo"
				colvarMotivo.DataType = DbType.String
				colvarMotivo.MaxLength = 0
				colvarMotivo.AutoIncrement = False
				colvarMotivo.IsNullable = True
				colvarMotivo.IsPrimaryKey = False
				colvarMotivo.IsForeignKey = False
				colvarMotivo.IsReadOnly = False
				schema.Columns.Add(colvarMotivo)

				Dim colvarId_Falta As New TableSchema.TableColumn(schema)
				colvarId_Falta.ColumnName = "ID_Falta"
				colvarId_Falta.DataType = DbType.Int32
				colvarId_Falta.MaxLength = 0
				colvarId_Falta.AutoIncrement = False
				colvarId_Falta.IsNullable = True
				colvarId_Falta.IsPrimaryKey = False
				colvarId_Falta.IsForeignKey = False
				colvarId_Falta.IsReadOnly = False
				schema.Columns.Add(colvarId_Falta)

				Dim colvarId_Funcionario As New TableSchema.TableColumn(schema)
				colvarId_Funcionario.ColumnName = "ID_Funcionario"
				colvarId_Funcionario.DataType = DbType.Int32
				colvarId_Funcionario.MaxLength = 0
				colvarId_Funcionario.AutoIncrement = False
				colvarId_Funcionario.IsNullable = True
				colvarId_Funcionario.IsPrimaryKey = False
				colvarId_Funcionario.IsForeignKey = False
				colvarId_Funcionario.IsReadOnly = False
				schema.Columns.Add(colvarId_Funcionario)

				' Index 9, a nullable DateTime column. The Data_Falta property reads null back as
				' 1 January 1900.
				Dim colvarData_Falta As New TableSchema.TableColumn(schema)
				colvarData_Falta.ColumnName = "Data_Falta"
				colvarData_Falta.DataType = DbType.DateTime
				colvarData_Falta.MaxLength = 0
				colvarData_Falta.AutoIncrement = False
				colvarData_Falta.IsNullable = True
				colvarData_Falta.IsPrimaryKey = False
				colvarData_Falta.IsForeignKey = False
				colvarData_Falta.IsReadOnly = False
				schema.Columns.Add(colvarData_Falta)

				Dim colvarData_Justificacao As New TableSchema.TableColumn(schema)
				colvarData_Justificacao.ColumnName = "Data_Justificacao"
				colvarData_Justificacao.DataType = DbType.DateTime
				colvarData_Justificacao.MaxLength = 0
				colvarData_Justificacao.AutoIncrement = False
				colvarData_Justificacao.IsNullable = True
				colvarData_Justificacao.IsPrimaryKey = False
				colvarData_Justificacao.IsForeignKey = False
				colvarData_Justificacao.IsReadOnly = False
				schema.Columns.Add(colvarData_Justificacao)

				Dim colvarArtigo As New TableSchema.TableColumn(schema)
				colvarArtigo.ColumnName = "Artigo"
				colvarArtigo.DataType = DbType.String
				colvarArtigo.MaxLength = 0
				colvarArtigo.AutoIncrement = False
				colvarArtigo.IsNullable = True
				colvarArtigo.IsPrimaryKey = False
				colvarArtigo.IsForeignKey = False
				colvarArtigo.IsReadOnly = False
				schema.Columns.Add(colvarArtigo)

				' Index 12, a nullable Boolean, so the stored value can be True, False or null.
				' The Diurno property reads null as False.
				Dim colvarDiurno As New TableSchema.TableColumn(schema)
				colvarDiurno.ColumnName = "Diurno"
				colvarDiurno.DataType = DbType.Boolean
				colvarDiurno.MaxLength = 0
				colvarDiurno.AutoIncrement = False
				colvarDiurno.IsNullable = True
				colvarDiurno.IsPrimaryKey = False
				colvarDiurno.IsForeignKey = False
				colvarDiurno.IsReadOnly = False
				schema.Columns.Add(colvarDiurno)

				' The primary key is the last column, at index 13. It is auto-incremented and not
				' nullable, so the database supplies its value on insert, and it is the key the
				' keyID constructor loads by.
				Dim colvarPk_JustificacoesWeb As New TableSchema.TableColumn(schema)
				colvarPk_JustificacoesWeb.ColumnName = "PK_JustificacoesWeb"
				colvarPk_JustificacoesWeb.DataType = DbType.Int32
				colvarPk_JustificacoesWeb.MaxLength = 0
				colvarPk_JustificacoesWeb.AutoIncrement = True
				colvarPk_JustificacoesWeb.IsNullable = False
				colvarPk_JustificacoesWeb.IsPrimaryKey = True
				colvarPk_JustificacoesWeb.IsForeignKey = False
				colvarPk_JustificacoesWeb.IsReadOnly = False
				schema.Columns.Add(colvarPk_JustificacoesWeb)

				' Assigning BaseSchema is what makes the Schema property stop rebuilding. The same
				' object is then registered with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("JustificacoesWeb", schema)
			End If
		End Sub

		''' <summary>
		''' Starts a new query against this table. Going through the Schema property means the
		''' schema gets built if it does not exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Exposes a nullable integer column as a plain Integer, so a null value reads as 0. A
		''' stored 0 and a missing value therefore look the same here; use
		''' Id_FaltaFuncionarioHasValue to tell them apart. The setter always stores a non-null
		''' value.
		''' </summary>
		<XmlAttribute("Id_FaltaFuncionario")> _
		Public Property Id_FaltaFuncionario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_FaltaFuncionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_FaltaFuncionario, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether the column holds a non-null value. Setting False writes null. Setting
		''' True writes 0 only when the column is currently null and otherwise keeps the existing
		''' value: a stored 42 stays 42, while null becomes 0. It is left out of XML serialization
		''' because it is derived from the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_FaltaFuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_FaltaFuncionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_FaltaFuncionario)
				If Not value Then
					SetColumnValue(Columns.Id_FaltaFuncionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_FaltaFuncionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns pass the value straight through with no fallback, so a null column reads
		''' as Nothing.
		''' </summary>
		<XmlAttribute("NumConvencao")> _
		Public Property NumConvencao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumConvencao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumConvencao, value)
			End Set
		End Property

		<XmlAttribute("CedulaMedico")> _
		Public Property CedulaMedico() As String
			Get
				Return GetColumnValue(Of String)(Columns.CedulaMedico)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CedulaMedico, value)
			End Set
		End Property

		''' <summary>
		''' Uses the same null-to-0 mapping as Id_FaltaFuncionario; pair it with ConvencaoHasValue
		''' to detect null.
		''' </summary>
		<XmlAttribute("Convencao")> _
		Public Property Convencao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Convencao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Convencao, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rules as the other HasValue properties: False clears the column to
		''' null, and True fills in 0 only when the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property ConvencaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Convencao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Convencao)
				If Not value Then
					SetColumnValue(Columns.Convencao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Convencao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CentroSaudeCodigo")> _
		Public Property CentroSaudeCodigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.CentroSaudeCodigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CentroSaudeCodigo, value)
			End Set
		End Property

		<XmlAttribute("CentroSaudeDescricao")> _
		Public Property CentroSaudeDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.CentroSaudeDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CentroSaudeDescricao, value)
			End Set
		End Property

		<XmlAttribute("Motivo")> _
		Public Property Motivo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Motivo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Motivo, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so check Id_FaltaHasValue before treating 0 as a real value.
		''' </summary>
		<XmlAttribute("Id_Falta")> _
		Public Property Id_Falta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Falta, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column to null; True writes 0 only into a null column and keeps any
		''' existing value.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Falta)
				If Not value Then
					SetColumnValue(Columns.Id_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Falta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; Id_FuncionarioHasValue distinguishes a stored 0 from a missing value.
		''' </summary>
		<XmlAttribute("Id_Funcionario")> _
		Public Property Id_Funcionario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Funcionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Funcionario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Id_FuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Funcionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Funcionario)
				If Not value Then
					SetColumnValue(Columns.Id_Funcionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Funcionario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null date reads as 1 January 1900, so callers comparing dates see that sentinel for
		''' missing values. Data_FaltaHasValue tells it apart from a stored 1900-01-01.
		''' </summary>
		<XmlAttribute("Data_Falta")> _
		Public Property Data_Falta() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Falta, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True writes 1 January 1900 only when the column is null and keeps any
		''' existing date.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Falta)
				If Not value Then
					SetColumnValue(Columns.Data_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Falta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same 1 January 1900 fallback for a null value as Data_Falta.
		''' </summary>
		<XmlAttribute("Data_Justificacao")> _
		Public Property Data_Justificacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Justificacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Data_Justificacao, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as Data_FaltaHasValue: True fills in 1 January 1900 only into a null column.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_JustificacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Justificacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Justificacao)
				If Not value Then
					SetColumnValue(Columns.Data_Justificacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Data_Justificacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Artigo")> _
		Public Property Artigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Artigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Artigo, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as False, which cannot be told apart from a stored False without
		''' DiurnoHasValue.
		''' </summary>
		<XmlAttribute("Diurno")> _
		Public Property Diurno() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Diurno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Diurno, value)
			End Set
		End Property

		''' <summary>
		''' True fills in False only into a null column; False clears the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Diurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Diurno)
				If Not value Then
					SetColumnValue(Columns.Diurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Diurno, False)
				End If
			End Set
		End Property

		''' <summary>
		''' The key is read as a plain Integer, not Nullable, because the column is declared not
		''' nullable.
		''' </summary>
		<XmlAttribute("Pk_JustificacoesWeb")> _
		Public Property Pk_JustificacoesWeb() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_JustificacoesWeb)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_JustificacoesWeb, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors return schema columns by position, so each index must match
		''' the order of the Add calls in GetTableSchema; this one is index 0, ID_FaltaFuncionario.
		''' </summary>
		Public Shared ReadOnly Property Id_FaltaFuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property NumConvencaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CedulaMedicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ConvencaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CentroSaudeCodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CentroSaudeDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property MotivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Id_FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Id_FuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9 corresponds to Data_Falta, the first DateTime column added.
		''' </summary>
		Public Shared ReadOnly Property Data_FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Data_JustificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ArtigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property DiurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_JustificacoesWebColumn() As TableSchema.TableColumn
			Get
				' Index 13 is the primary key, the last column added.
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings used by the properties and by LoadByParam. Each must match
		''' the ColumnName set in GetTableSchema exactly, including capitalisation: for example,
		''' Id_Falta maps to "ID_Falta". The names are Shared fields, so no instance is needed.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Id_FaltaFuncionario As String = "ID_FaltaFuncionario"
			Public Shared NumConvencao As String = "NumConvencao"
			Public Shared CedulaMedico As String = "CedulaMedico"
			Public Shared Convencao As String = "Convencao"
			Public Shared CentroSaudeCodigo As String = "CentroSaudeCodigo"
			Public Shared CentroSaudeDescricao As String = "CentroSaudeDescricao"
			Public Shared Motivo As String = "Motivo"
			Public Shared Id_Falta As String = "ID_Falta"
			Public Shared Id_Funcionario As String = "ID_Funcionario"
			Public Shared Data_Falta As String = "Data_Falta"
			Public Shared Data_Justificacao As String = "Data_Justificacao"
			Public Shared Artigo As String = "Artigo"
			Public Shared Diurno As String = "Diurno"
			Public Shared Pk_JustificacoesWeb As String = "PK_JustificacoesWeb"
		End Structure
#End Region
	End Class
End Namespace
