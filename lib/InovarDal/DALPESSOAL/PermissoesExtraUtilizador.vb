Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the PermissoesExtraUtilizador table.
	''' </summary>
	<Serializable()> _
	Public Partial Class PermissoesExtraUtilizador
		Inherits ActiveRecord(Of PermissoesExtraUtilizador)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructor for a fresh row. The schema is ensured first, then column defaults are
		''' applied through InitSetDefaults. MarkNew comes last, so the object is treated as a row
		''' not yet in the table.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls InitSetDefaults. ForceDefaults runs only when useDatabaseDefaults is True,
		''' so passing False leaves the columns without any default step. The record is flagged new
		''' in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column-value constructors. Keeping it separate
		''' means those three apply defaults the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_PermissoesExtraUtilizador equals keyID. Unlike the fresh-row
		''' constructors, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column, for example Columns.Fk_Utilizador with a user id. columnName must
		''' match a schema column string; which row is kept when several match is decided inside
		''' LoadByParam.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Single entry point used by every constructor and by Schema. Once IsSchemaInitialized is
		''' true, the call does nothing further.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand while BaseSchema is Nothing. Shared members such as
		''' CreateQuery and the typed column accessors therefore work before any instance exists.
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
		''' Skipped once IsSchemaInitialized is true; otherwise it builds the sixteen-column
		''' description of PermissoesExtraUtilizador in schema dbo and registers it with the
		''' SubSonicProviderPessoal provider. The Add order sets each column's index for the Typed
		''' Columns region, which puts the key, added last, at index 15.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("PermissoesExtraUtilizador", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0. Like every Boolean flag below, this column is nullable, and its
				' property reads null as False.
				Dim colvarPodeApagarFaltaComVencimento As New TableSchema.TableColumn(schema)
				colvarPodeApagarFaltaComVencimento.ColumnName = "PodeApagarFaltaComVencimento"
				colvarPodeApagarFaltaComVencimento.DataType = DbType.Boolean
				colvarPodeApagarFaltaComVencimento.MaxLength = 0
				colvarPodeApagarFaltaComVencimento.AutoIncrement = False
				colvarPodeApagarFaltaComVencimento.IsNullable = True
				colvarPodeApagarFaltaComVencimento.IsPrimaryKey = False
				colvarPodeApagarFaltaComVencimento.IsForeignKey = False
				colvarPodeApagarFaltaComVencimento.IsReadOnly = False
				schema.Columns.Add(colvarPodeApagarFaltaComVencimento)

				' Index 1. DeletedOn is nullable, and its property reads null as 1 January 1900;
				' DeletedBy, its string partner, sits at index 7.
				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' Indexes 2 and 3 are integer ids. Both are nullable and have IsForeignKey False,
				' so the schema records no relation to another table for them.
				Dim colvarFk_Pessoal As New TableSchema.TableColumn(schema)
				colvarFk_Pessoal.ColumnName = "FK_Pessoal"
				colvarFk_Pessoal.DataType = DbType.Int32
				colvarFk_Pessoal.MaxLength = 0
				colvarFk_Pessoal.AutoIncrement = False
				colvarFk_Pessoal.IsNullable = True
				colvarFk_Pessoal.IsPrimaryKey = False
				colvarFk_Pessoal.IsForeignKey = False
				colvarFk_Pessoal.IsReadOnly = False
				schema.Columns.Add(colvarFk_Pessoal)

				Dim colvarFk_Utilizador As New TableSchema.TableColumn(schema)
				colvarFk_Utilizador.ColumnName = "FK_Utilizador"
				colvarFk_Utilizador.DataType = DbType.Int32
				colvarFk_Utilizador.MaxLength = 0
				colvarFk_Utilizador.AutoIncrement = False
				colvarFk_Utilizador.IsNullable = True
				colvarFk_Utilizador.IsPrimaryKey = False
				colvarFk_Utilizador.IsForeignKey = False
				colvarFk_Utilizador.IsReadOnly = False
				schema.Columns.Add(colvarFk_Utilizador)

				' Indexes 4 to 6 are Boolean flags with identical settings. Only their names and
				' positions differ.
				Dim colvarVeListaCompletaFuncionarios As New TableSchema.TableColumn(schema)
				colvarVeListaCompletaFuncionarios.ColumnName = "VeListaCompletaFuncionarios"
				colvarVeListaCompletaFuncionarios.DataType = DbType.Boolean
				colvarVeListaCompletaFuncionarios.MaxLength = 0
				colvarVeListaCompletaFuncionarios.AutoIncrement = False
				colvarVeListaCompletaFuncionarios.IsNullable = True
				colvarVeListaCompletaFuncionarios.IsPrimaryKey = False
				colvarVeListaCompletaFuncionarios.IsForeignKey = False
				colvarVeListaCompletaFuncionarios.IsReadOnly = False
				schema.Columns.Add(colvarVeListaCompletaFuncionarios)

				Dim colvarPodeVerAvaliacaoDesempenho As New TableSchema.TableColumn(schema)
				colvarPodeVerAvaliacaoDesempenho.ColumnName = "PodeVerAvaliacaoDesempenho"
				colvarPodeVerAvaliacaoDesempenho.DataType = DbType.Boolean
				colvarPodeVerAvaliacaoDesempenho.MaxLength = 0
				colvarPodeVerAvaliacaoDesempenho.AutoIncrement = False
				colvarPodeVerAvaliacaoDesempenho.IsNullable = True
				colvarPodeVerAvaliacaoDesempenho.IsPrimaryKey = False
				colvarPodeVerAvaliacaoDesempenho.IsForeignKey = False
				colvarPodeVerAvaliacaoDesempenho.IsReadOnly = False
				schema.Columns.Add(colvarPodeVerAvaliacaoDesempenho)

				Dim colvarPodeVerFaltasProgramaExterno As New TableSchema.TableColumn(schema)
				colvarPodeVerFaltasProgramaExterno.ColumnName = "PodeVerFaltasProgramaExterno"
				colvarPodeVerFaltasProgramaExterno.DataType = DbType.Boolean
				colvarPodeVerFaltasProgramaExterno.MaxLength = 0
				colvarPodeVerFaltasProgramaExterno.AutoIncrement = False
				colvarPodeVerFaltasProgramaExterno.IsNullable = True
				colvarPodeVerFaltasProgramaExterno.IsPrimaryKey = False
				colvarPodeVerFaltasProgramaExterno.IsForeignKey = False
				colvarPodeVerFaltasProgramaExterno.IsReadOnly = False
				schema.Columns.Add(colvarPodeVerFaltasProgramaExterno)

				' Index 7, a string column between the two groups of flags. Its position here is
				' what DeletedByColumn relies on.
				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' Indexes 8 to 14 are seven more nullable Boolean flags, each built with the same
				' settings as index 0.
				Dim colvarPodeValidarPedidoFaltas As New TableSchema.TableColumn(schema)
				colvarPodeValidarPedidoFaltas.ColumnName = "PodeValidarPedidoFaltas"
				colvarPodeValidarPedidoFaltas.DataType = DbType.Boolean
				colvarPodeValidarPedidoFaltas.MaxLength = 0
				colvarPodeValidarPedidoFaltas.AutoIncrement = False
				colvarPodeValidarPedidoFaltas.IsNullable = True
				colvarPodeValidarPedidoFaltas.IsPrimaryKey = False
				colvarPodeValidarPedidoFaltas.IsForeignKey = False
				colvarPodeValidarPedidoFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPodeValidarPedidoFaltas)

				Dim colvarPodeValidarPedidoFerias As New TableSchema.TableColumn(schema)
				colvarPodeValidarPedidoFerias.ColumnName = "PodeValidarPedidoFerias"
				colvarPodeValidarPedidoFerias.DataType = DbType.Boolean
				colvarPodeValidarPedidoFerias.MaxLength = 0
				colvarPodeValidarPedidoFerias.AutoIncrement = False
				colvarPodeValidarPedidoFerias.IsNullable = True
				colvarPodeValidarPedidoFerias.IsPrimaryKey = False
				colvarPodeValidarPedidoFerias.IsForeignKey = False
				colvarPodeValidarPedidoFerias.IsReadOnly = False
				schema.Columns.Add(colvarPodeValidarPedidoFerias)

				Dim colvarPodeValidarJustifFaltas As New TableSchema.TableColumn(schema)
				colvarPodeValidarJustifFaltas.ColumnName = "PodeValidarJustifFaltas"
				colvarPodeValidarJustifFaltas.DataType = DbType.Boolean
				colvarPodeValidarJustifFaltas.MaxLength = 0
				colvarPodeValidarJustifFaltas.AutoIncrement = False
				colvarPodeValidarJustifFaltas.IsNullable = True
				colvarPodeValidarJustifFaltas.IsPrimaryKey = False
				colvarPodeValidarJustifFaltas.IsForeignKey = False
				colvarPodeValidarJustifFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPodeValidarJustifFaltas)

				Dim colvarPodeValidarPedidoAtualizDados As New TableSchema.TableColumn(schema)
				colvarPodeValidarPedidoAtualizDados.ColumnName = "PodeValidarPedidoAtualizDados"
				colvarPodeValidarPedidoAtualizDados.DataType = DbType.Boolean
				colvarPodeValidarPedidoAtualizDados.MaxLength = 0
				colvarPodeValidarPedidoAtualizDados.AutoIncrement = False
				colvarPodeValidarPedidoAtualizDados.IsNullable = True
				colvarPodeValidarPedidoAtualizDados.IsPrimaryKey = False
				colvarPodeValidarPedidoAtualizDados.IsForeignKey = False
				colvarPodeValidarPedidoAtualizDados.IsReadOnly = False
				schema.Columns.Add(colvarPodeValidarPedidoAtualizDados)

				Dim colvarPodeValidarPedidoTransfProc As New TableSchema.TableColumn(schema)
				colvarPodeValidarPedidoTransfProc.ColumnName = "PodeValidarPedidoTransfProc"
				colvarPodeValidarPedidoTransfProc.DataType = DbType.Boolean
				colvarPodeValidarPedidoTransfProc.MaxLength = 0
				colvarPodeValidarPedidoTransfProc.AutoIncrement = False
				colvarPodeValidarPedidoTransfProc.IsNullable = True
				colvarPodeValidarPedidoTransfProc.IsPrimaryKey = False
				colvarPodeValidarPedidoTransfProc.IsForeignKey = False
				colvarPodeValidarPedidoTransfProc.IsReadOnly = False
				schema.Columns.Add(colvarPodeValidarPedidoTransfProc)

				Dim colvarPodeAutorizarFaltas As New TableSchema.TableColumn(schema)
				colvarPodeAutorizarFaltas.ColumnName = "PodeAutorizarFaltas"
				colvarPodeAutorizarFaltas.DataType = DbType.Boolean
				colvarPodeAutorizarFaltas.MaxLength = 0
				colvarPodeAutorizarFaltas.AutoIncrement = False
				colvarPodeAutorizarFaltas.IsNullable = True
				colvarPodeAutorizarFaltas.IsPrimaryKey = False
				colvarPodeAutorizarFaltas.IsForeignKey = False
				colvarPodeAutorizarFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPodeAutorizarFaltas)

				Dim colvarPodeDespacharFaltas As New TableSchema.TableColumn(schema)
				colvarPodeDespacharFaltas.ColumnName = "PodeDespacharFaltas"
				colvarPodeDespacharFaltas.DataType = DbType.Boolean
				colvarPodeDespacharFaltas.MaxLength = 0
				colvarPodeDespacharFaltas.AutoIncrement = False
				colvarPodeDespacharFaltas.IsNullable = True
				colvarPodeDespacharFaltas.IsPrimaryKey = False
				colvarPodeDespacharFaltas.IsForeignKey = False
				colvarPodeDespacharFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPodeDespacharFaltas)

				' Index 15 and the only key column. It is auto-increment and not nullable. The
				' database name keeps the upper-case PK_ prefix, which
				' Columns.Pk_PermissoesExtraUtilizador repeats.
				Dim colvarPk_PermissoesExtraUtilizador As New TableSchema.TableColumn(schema)
				colvarPk_PermissoesExtraUtilizador.ColumnName = "PK_PermissoesExtraUtilizador"
				colvarPk_PermissoesExtraUtilizador.DataType = DbType.Int32
				colvarPk_PermissoesExtraUtilizador.MaxLength = 0
				colvarPk_PermissoesExtraUtilizador.AutoIncrement = True
				colvarPk_PermissoesExtraUtilizador.IsNullable = False
				colvarPk_PermissoesExtraUtilizador.IsPrimaryKey = True
				colvarPk_PermissoesExtraUtilizador.IsForeignKey = False
				colvarPk_PermissoesExtraUtilizador.IsReadOnly = False
				schema.Columns.Add(colvarPk_PermissoesExtraUtilizador)

				' BaseSchema is assigned before the provider registration; the Schema property
				' tests this field for Nothing.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("PermissoesExtraUtilizador", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the schema if needed, so a query can be started without first
		''' creating an instance.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Null reads as False, the same as a stored False; PodeApagarFaltaComVencimentoHasValue
		''' tells them apart. Assigning either True or False makes the column non-null.
		''' </summary>
		<XmlAttribute("PodeApagarFaltaComVencimento")> _
		Public Property PodeApagarFaltaComVencimento() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagarFaltaComVencimento)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeApagarFaltaComVencimento, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Setting False clears the column to null. Setting True on a null
		''' column stores False, not True, and on a non-null column changes nothing: a stored True
		''' stays True.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeApagarFaltaComVencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagarFaltaComVencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeApagarFaltaComVencimento)
				If Not value Then
					SetColumnValue(Columns.PodeApagarFaltaComVencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeApagarFaltaComVencimento, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null maps to 1 January 1900 on read, so a genuinely stored 1900-01-01 looks the same.
		''' Test DeletedOnHasValue before relying on the date.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True fills in 1 January 1900 only when the column is null, and keeps an existing
		''' date otherwise. Setting False writes null.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null id reads as 0, the same as a stored 0. Fk_PessoalHasValue separates the two
		''' cases.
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
		''' Example: with Fk_Pessoal null, setting True stores 0. With Fk_Pessoal already 12,
		''' setting True keeps 12, and setting False nulls it.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_PessoalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Pessoal)
				If Not value Then
					SetColumnValue(Columns.Fk_Pessoal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Pessoal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping as Fk_Pessoal. A caller reading 0 cannot tell whether a user id
		''' of 0 was stored or the column is empty.
		''' </summary>
		<XmlAttribute("Fk_Utilizador")> _
		Public Property Fk_Utilizador() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Utilizador, value)
			End Set
		End Property

		''' <summary>
		''' Same rules as Fk_PessoalHasValue. False nulls the column, and True fills in 0 only when
		''' the column is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_UtilizadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Fk_Utilizador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Utilizador, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. The XML attribute carries this getter result, so null and False
		''' look identical in the XML.
		''' </summary>
		<XmlAttribute("VeListaCompletaFuncionarios")> _
		Public Property VeListaCompletaFuncionarios() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.VeListaCompletaFuncionarios)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.VeListaCompletaFuncionarios, value)
			End Set
		End Property

		''' <summary>
		''' Turning this on for a null flag stores False. It changes only whether the column is null
		''' and never sets True.
		''' </summary>
		<XmlIgnore()> _
		Public Property VeListaCompletaFuncionariosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.VeListaCompletaFuncionarios) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.VeListaCompletaFuncionarios)
				If Not value Then
					SetColumnValue(Columns.VeListaCompletaFuncionarios, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.VeListaCompletaFuncionarios, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. Assigning any value removes the null.
		''' </summary>
		<XmlAttribute("PodeVerAvaliacaoDesempenho")> _
		Public Property PodeVerAvaliacaoDesempenho() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeVerAvaliacaoDesempenho)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeVerAvaliacaoDesempenho, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True fills in False only when the column is currently null.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeVerAvaliacaoDesempenhoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeVerAvaliacaoDesempenho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeVerAvaliacaoDesempenho)
				If Not value Then
					SetColumnValue(Columns.PodeVerAvaliacaoDesempenho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeVerAvaliacaoDesempenho, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null and a stored False both read as False. Use PodeVerFaltasProgramaExternoHasValue
		''' when the difference matters.
		''' </summary>
		<XmlAttribute("PodeVerFaltasProgramaExterno")> _
		Public Property PodeVerFaltasProgramaExterno() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeVerFaltasProgramaExterno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeVerFaltasProgramaExterno, value)
			End Set
		End Property

		''' <summary>
		''' Same three-way outcome as the other flag companions: null after False, False after True
		''' on a null column, and unchanged after True on a set column.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeVerFaltasProgramaExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeVerFaltasProgramaExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeVerFaltasProgramaExterno)
				If Not value Then
					SetColumnValue(Columns.PodeVerFaltasProgramaExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeVerFaltasProgramaExterno, False)
				End If
			End Set
		End Property

		''' <summary>
		''' No null substitution and no HasValue companion. The value is returned exactly as
		''' GetColumnValue gives it.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as False. This is the first of seven flags, indexes 8 to 14, that share this
		''' shape.
		''' </summary>
		<XmlAttribute("PodeValidarPedidoFaltas")> _
		Public Property PodeValidarPedidoFaltas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoFaltas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeValidarPedidoFaltas, value)
			End Set
		End Property

		''' <summary>
		''' Example: with the column null, setting True yields PodeValidarPedidoFaltas = False and
		''' HasValue = True. Setting False afterwards returns the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeValidarPedidoFaltasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoFaltas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoFaltas)
				If Not value Then
					SetColumnValue(Columns.PodeValidarPedidoFaltas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeValidarPedidoFaltas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. Any assignment, including False, leaves the column non-null.
		''' </summary>
		<XmlAttribute("PodeValidarPedidoFerias")> _
		Public Property PodeValidarPedidoFerias() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoFerias)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeValidarPedidoFerias, value)
			End Set
		End Property

		''' <summary>
		''' True fills in False only for a null column. False always writes null, whatever the
		''' column held before.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeValidarPedidoFeriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoFerias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoFerias)
				If Not value Then
					SetColumnValue(Columns.PodeValidarPedidoFerias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeValidarPedidoFerias, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null column and a stored False give the same result here. Only the HasValue companion
		''' separates them.
		''' </summary>
		<XmlAttribute("PodeValidarJustifFaltas")> _
		Public Property PodeValidarJustifFaltas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarJustifFaltas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeValidarJustifFaltas, value)
			End Set
		End Property

		''' <summary>
		''' Switching on stores False when the column is null and leaves a stored True or False
		''' alone. Switching off nulls the column.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeValidarJustifFaltasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarJustifFaltas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarJustifFaltas)
				If Not value Then
					SetColumnValue(Columns.PodeValidarJustifFaltas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeValidarJustifFaltas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. Writing through this setter always replaces the null with the given
		''' Boolean.
		''' </summary>
		<XmlAttribute("PodeValidarPedidoAtualizDados")> _
		Public Property PodeValidarPedidoAtualizDados() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoAtualizDados)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeValidarPedidoAtualizDados, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rules as the other flag companions, with False as the fill-in value.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeValidarPedidoAtualizDadosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoAtualizDados) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoAtualizDados)
				If Not value Then
					SetColumnValue(Columns.PodeValidarPedidoAtualizDados, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeValidarPedidoAtualizDados, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. PodeValidarPedidoTransfProcHasValue reports whether anything was
		''' stored.
		''' </summary>
		<XmlAttribute("PodeValidarPedidoTransfProc")> _
		Public Property PodeValidarPedidoTransfProc() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoTransfProc)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeValidarPedidoTransfProc, value)
			End Set
		End Property

		''' <summary>
		''' A False assignment nulls the column. A True assignment makes a null column False and
		''' keeps a set column as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeValidarPedidoTransfProcHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoTransfProc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeValidarPedidoTransfProc)
				If Not value Then
					SetColumnValue(Columns.PodeValidarPedidoTransfProc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeValidarPedidoTransfProc, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False, the same as an explicit False.
		''' </summary>
		<XmlAttribute("PodeAutorizarFaltas")> _
		Public Property PodeAutorizarFaltas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeAutorizarFaltas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeAutorizarFaltas, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False and does not set the flag itself to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeAutorizarFaltasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeAutorizarFaltas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeAutorizarFaltas)
				If Not value Then
					SetColumnValue(Columns.PodeAutorizarFaltas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeAutorizarFaltas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False. This is the last Boolean flag, at index 14.
		''' </summary>
		<XmlAttribute("PodeDespacharFaltas")> _
		Public Property PodeDespacharFaltas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeDespacharFaltas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.PodeDespacharFaltas, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True fills in False only when the column is null, so an existing True
		''' survives.
		''' </summary>
		<XmlIgnore()> _
		Public Property PodeDespacharFaltasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeDespacharFaltas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.PodeDespacharFaltas)
				If Not value Then
					SetColumnValue(Columns.PodeDespacharFaltas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.PodeDespacharFaltas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Read directly as Integer with no null handling, since the schema marks this key column
		''' non-nullable.
		''' </summary>
		<XmlAttribute("Pk_PermissoesExtraUtilizador")> _
		Public Property Pk_PermissoesExtraUtilizador() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_PermissoesExtraUtilizador)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_PermissoesExtraUtilizador, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0. Every accessor in this region returns a column by position, so each one depends
		''' on the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property PodeApagarFaltaComVencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_UtilizadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property VeListaCompletaFuncionariosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PodeVerAvaliacaoDesempenhoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property PodeVerFaltasProgramaExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is DeletedBy, which sits between the two groups of flags because of where it is
		''' added.
		''' </summary>
		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Indexes 8 to 14 cover the seven flags added after DeletedBy, in the same order.
		''' </summary>
		Public Shared ReadOnly Property PodeValidarPedidoFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property PodeValidarPedidoFeriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property PodeValidarJustifFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property PodeValidarPedidoAtualizDadosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property PodeValidarPedidoTransfProcColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property PodeAutorizarFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property PodeDespacharFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_PermissoesExtraUtilizadorColumn() As TableSchema.TableColumn
			Get
				' Index 15 is the final column and the only key.
				Return Schema.Columns(15)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each string must equal a ColumnName set in GetTableSchema. That is why the Fk_ and Pk_
		''' fields hold the upper-case FK_ and PK_ spellings used by the database.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure needs at least one instance member, and x satisfies that.
			''' Only the shared name fields are used.
			''' </summary>
			Dim x As Integer
			Public Shared PodeApagarFaltaComVencimento As String = "PodeApagarFaltaComVencimento"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Fk_Utilizador As String = "FK_Utilizador"
			Public Shared VeListaCompletaFuncionarios As String = "VeListaCompletaFuncionarios"
			Public Shared PodeVerAvaliacaoDesempenho As String = "PodeVerAvaliacaoDesempenho"
			Public Shared PodeVerFaltasProgramaExterno As String = "PodeVerFaltasProgramaExterno"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared PodeValidarPedidoFaltas As String = "PodeValidarPedidoFaltas"
			Public Shared PodeValidarPedidoFerias As String = "PodeValidarPedidoFerias"
			Public Shared PodeValidarJustifFaltas As String = "PodeValidarJustifFaltas"
			Public Shared PodeValidarPedidoAtualizDados As String = "PodeValidarPedidoAtualizDados"
			Public Shared PodeValidarPedidoTransfProc As String = "PodeValidarPedidoTransfProc"
			Public Shared PodeAutorizarFaltas As String = "PodeAutorizarFaltas"
			Public Shared PodeDespacharFaltas As String = "PodeDespacharFaltas"
			Public Shared Pk_PermissoesExtraUtilizador As String = "PK_PermissoesExtraUtilizador"
		End Structure
#End Region
	End Class
End Namespace
