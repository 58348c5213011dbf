Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the ComunicacaoFaltas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ComunicacaoFalta
		Inherits ActiveRecord(Of ComunicacaoFalta)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema before SetDefaults and MarkNew, since both work on the thirty columns
		''' that GetTableSchema defines. The result is an unsaved record whose auto-increment key is
		''' not yet assigned.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' The only constructor that can skip defaults entirely. With useDatabaseDefaults False,
		''' neither SetDefaults nor ForceDefaults runs before MarkNew; with True, ForceDefaults runs
		''' instead of SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Keeps the call to the base SetDefaults in one place for the three constructors that use
		''' it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches an existing row by its PK_ComunicacaoFaltas value. Defaults are applied before
		''' LoadByKey runs, and MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. Pass a Columns field such as Columns.Fk_Funcionario, whose
		''' value is FK_Funcionario, because the database names differ in case from several property
		''' names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point used by every constructor. Repeated calls cost only the
		''' IsSchemaInitialized check inside GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Static callers reach the schema through this getter. If BaseSchema is still Nothing, it
		''' is built first, so the typed column properties and CreateQuery work with no instance
		''' created.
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
		''' Defines thirty columns in a fixed order. Every column except the auto-increment primary
		''' key is nullable. The table is then stored in BaseSchema and registered with the
		''' SubSonicProviderPessoal provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ComunicacaoFaltas", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' DiaFalta is added first and so becomes index 0. The primary key follows at index
				' 1, and each later Add fixes the index read by the matching typed column
				' property.
				Dim colvarDiaFalta As New TableSchema.TableColumn(schema)
				colvarDiaFalta.ColumnName = "DiaFalta"
				colvarDiaFalta.DataType = DbType.DateTime
				colvarDiaFalta.MaxLength = 0
				colvarDiaFalta.AutoIncrement = False
				colvarDiaFalta.IsNullable = True
				colvarDiaFalta.IsPrimaryKey = False
				colvarDiaFalta.IsForeignKey = False
				colvarDiaFalta.IsReadOnly = False
				schema.Columns.Add(colvarDiaFalta)

				' The single primary key is Int32, auto-incremented and non-nullable, which is why
				' its property reads a plain Integer instead of a nullable.
				Dim colvarPk_ComunicacaoFaltas As New TableSchema.TableColumn(schema)
				colvarPk_ComunicacaoFaltas.ColumnName = "PK_ComunicacaoFaltas"
				colvarPk_ComunicacaoFaltas.DataType = DbType.Int32
				colvarPk_ComunicacaoFaltas.MaxLength = 0
				colvarPk_ComunicacaoFaltas.AutoIncrement = True
				colvarPk_ComunicacaoFaltas.IsNullable = False
				colvarPk_ComunicacaoFaltas.IsPrimaryKey = True
				colvarPk_ComunicacaoFaltas.IsForeignKey = False
				colvarPk_ComunicacaoFaltas.IsReadOnly = False
				schema.Columns.Add(colvarPk_ComunicacaoFaltas)

				Dim colvarAutorizacao As New TableSchema.TableColumn(schema)
				colvarAutorizacao.ColumnName = "Autorizacao"
				colvarAutorizacao.DataType = DbType.String
				colvarAutorizacao.MaxLength = 0
				colvarAutorizacao.AutoIncrement = False
				colvarAutorizacao.IsNullable = True
				colvarAutorizacao.IsPrimaryKey = False
				colvarAutorizacao.IsForeignKey = False
				colvarAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarAutorizacao)

				' Horas is the only Double column; its property maps NULL to 0.
				Dim colvarHoras As New TableSchema.TableColumn(schema)
				colvarHoras.ColumnName = "Horas"
				colvarHoras.DataType = DbType.Double
				colvarHoras.MaxLength = 0
				colvarHoras.AutoIncrement = False
				colvarHoras.IsNullable = True
				colvarHoras.IsPrimaryKey = False
				colvarHoras.IsForeignKey = False
				colvarHoras.IsReadOnly = False
				schema.Columns.Add(colvarHoras)

				' MeioDia is one of three nullable Boolean columns, along with EntregouPlano and
				' SegFaltaDia. All three properties read NULL as False.
				Dim colvarMeioDia As New TableSchema.TableColumn(schema)
				colvarMeioDia.ColumnName = "MeioDia"
				colvarMeioDia.DataType = DbType.Boolean
				colvarMeioDia.MaxLength = 0
				colvarMeioDia.AutoIncrement = False
				colvarMeioDia.IsNullable = True
				colvarMeioDia.IsPrimaryKey = False
				colvarMeioDia.IsForeignKey = False
				colvarMeioDia.IsReadOnly = False
				schema.Columns.Add(colvarMeioDia)

				' Declared with IsForeignKey False, so the schema holds FK_Funcionario as a plain
				' nullable Int32 despite its name. The same holds for FK_ClassificacaoFalta and
				' FK_DocenteRecebeuPlano.
				Dim colvarFk_Funcionario As New TableSchema.TableColumn(schema)
				colvarFk_Funcionario.ColumnName = "FK_Funcionario"
				colvarFk_Funcionario.DataType = DbType.Int32
				colvarFk_Funcionario.MaxLength = 0
				colvarFk_Funcionario.AutoIncrement = False
				colvarFk_Funcionario.IsNullable = True
				colvarFk_Funcionario.IsPrimaryKey = False
				colvarFk_Funcionario.IsForeignKey = False
				colvarFk_Funcionario.IsReadOnly = False
				schema.Columns.Add(colvarFk_Funcionario)

				' Tempos lands at index 6, which TemposColumn relies on.
				Dim colvarTempos As New TableSchema.TableColumn(schema)
				colvarTempos.ColumnName = "Tempos"
				colvarTempos.DataType = DbType.Int32
				colvarTempos.MaxLength = 0
				colvarTempos.AutoIncrement = False
				colvarTempos.IsNullable = True
				colvarTempos.IsPrimaryKey = False
				colvarTempos.IsForeignKey = False
				colvarTempos.IsReadOnly = False
				schema.Columns.Add(colvarTempos)

				Dim colvarTipoFalta As New TableSchema.TableColumn(schema)
				colvarTipoFalta.ColumnName = "TipoFalta"
				colvarTipoFalta.DataType = DbType.String
				colvarTipoFalta.MaxLength = 0
				colvarTipoFalta.AutoIncrement = False
				colvarTipoFalta.IsNullable = True
				colvarTipoFalta.IsPrimaryKey = False
				colvarTipoFalta.IsForeignKey = False
				colvarTipoFalta.IsReadOnly = False
				schema.Columns.Add(colvarTipoFalta)

				' GrupoComunicacao is a nullable Int32 at index 8, read through
				' GrupoComunicacaoColumn.
				Dim colvarGrupoComunicacao As New TableSchema.TableColumn(schema)
				colvarGrupoComunicacao.ColumnName = "GrupoComunicacao"
				colvarGrupoComunicacao.DataType = DbType.Int32
				colvarGrupoComunicacao.MaxLength = 0
				colvarGrupoComunicacao.AutoIncrement = False
				colvarGrupoComunicacao.IsNullable = True
				colvarGrupoComunicacao.IsPrimaryKey = False
				colvarGrupoComunicacao.IsForeignKey = False
				colvarGrupoComunicacao.IsReadOnly = False
				schema.Columns.Add(colvarGrupoComunicacao)

				' One of four DateTime columns (DiaFalta, DataAutorizacao, CreatedOn,
				' DataDespacho). Each of their properties returns 1 January 1900 when the column
				' is NULL.
				Dim colvarDataAutorizacao As New TableSchema.TableColumn(schema)
				colvarDataAutorizacao.ColumnName = "DataAutorizacao"
				colvarDataAutorizacao.DataType = DbType.DateTime
				colvarDataAutorizacao.MaxLength = 0
				colvarDataAutorizacao.AutoIncrement = False
				colvarDataAutorizacao.IsNullable = True
				colvarDataAutorizacao.IsPrimaryKey = False
				colvarDataAutorizacao.IsForeignKey = False
				colvarDataAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarDataAutorizacao)

				Dim colvarDespacho As New TableSchema.TableColumn(schema)
				colvarDespacho.ColumnName = "Despacho"
				colvarDespacho.DataType = DbType.String
				colvarDespacho.MaxLength = 0
				colvarDespacho.AutoIncrement = False
				colvarDespacho.IsNullable = True
				colvarDespacho.IsPrimaryKey = False
				colvarDespacho.IsForeignKey = False
				colvarDespacho.IsReadOnly = False
				schema.Columns.Add(colvarDespacho)

				Dim colvarIDFalta As New TableSchema.TableColumn(schema)
				colvarIDFalta.ColumnName = "IDFalta"
				colvarIDFalta.DataType = DbType.Int32
				colvarIDFalta.MaxLength = 0
				colvarIDFalta.AutoIncrement = False
				colvarIDFalta.IsNullable = True
				colvarIDFalta.IsPrimaryKey = False
				colvarIDFalta.IsForeignKey = False
				colvarIDFalta.IsReadOnly = False
				schema.Columns.Add(colvarIDFalta)

				' CreatedOn is declared IsReadOnly False, so it is written through its setter like
				' any other column.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarObservacoesAutorizacao As New TableSchema.TableColumn(schema)
				colvarObservacoesAutorizacao.ColumnName = "ObservacoesAutorizacao"
				colvarObservacoesAutorizacao.DataType = DbType.String
				colvarObservacoesAutorizacao.MaxLength = 0
				colvarObservacoesAutorizacao.AutoIncrement = False
				colvarObservacoesAutorizacao.IsNullable = True
				colvarObservacoesAutorizacao.IsPrimaryKey = False
				colvarObservacoesAutorizacao.IsForeignKey = False
				colvarObservacoesAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesAutorizacao)

				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				' EntregouPlano is index 15, the second of the Boolean columns.
				Dim colvarEntregouPlano As New TableSchema.TableColumn(schema)
				colvarEntregouPlano.ColumnName = "EntregouPlano"
				colvarEntregouPlano.DataType = DbType.Boolean
				colvarEntregouPlano.MaxLength = 0
				colvarEntregouPlano.AutoIncrement = False
				colvarEntregouPlano.IsNullable = True
				colvarEntregouPlano.IsPrimaryKey = False
				colvarEntregouPlano.IsForeignKey = False
				colvarEntregouPlano.IsReadOnly = False
				schema.Columns.Add(colvarEntregouPlano)

				' FK_ClassificacaoFalta is index 16. Its Columns entry keeps the capital FK even
				' though the property is Fk_ClassificacaoFalta.
				Dim colvarFk_ClassificacaoFalta As New TableSchema.TableColumn(schema)
				colvarFk_ClassificacaoFalta.ColumnName = "FK_ClassificacaoFalta"
				colvarFk_ClassificacaoFalta.DataType = DbType.Int32
				colvarFk_ClassificacaoFalta.MaxLength = 0
				colvarFk_ClassificacaoFalta.AutoIncrement = False
				colvarFk_ClassificacaoFalta.IsNullable = True
				colvarFk_ClassificacaoFalta.IsPrimaryKey = False
				colvarFk_ClassificacaoFalta.IsForeignKey = False
				colvarFk_ClassificacaoFalta.IsReadOnly = False
				schema.Columns.Add(colvarFk_ClassificacaoFalta)

				Dim colvarSegFaltaDia As New TableSchema.TableColumn(schema)
				colvarSegFaltaDia.ColumnName = "SegFaltaDia"
				colvarSegFaltaDia.DataType = DbType.Boolean
				colvarSegFaltaDia.MaxLength = 0
				colvarSegFaltaDia.AutoIncrement = False
				colvarSegFaltaDia.IsNullable = True
				colvarSegFaltaDia.IsPrimaryKey = False
				colvarSegFaltaDia.IsForeignKey = False
				colvarSegFaltaDia.IsReadOnly = False
				schema.Columns.Add(colvarSegFaltaDia)

				Dim colvarMotivoFalta As New TableSchema.TableColumn(schema)
				colvarMotivoFalta.ColumnName = "MotivoFalta"
				colvarMotivoFalta.DataType = DbType.String
				colvarMotivoFalta.MaxLength = 0
				colvarMotivoFalta.AutoIncrement = False
				colvarMotivoFalta.IsNullable = True
				colvarMotivoFalta.IsPrimaryKey = False
				colvarMotivoFalta.IsForeignKey = False
				colvarMotivoFalta.IsReadOnly = False
				schema.Columns.Add(colvarMotivoFalta)

				' NumDias is a nullable Int32 at index 19; NULL reads back as 0 through its
				' property.
				Dim colvarNumDias As New TableSchema.TableColumn(schema)
				colvarNumDias.ColumnName = "NumDias"
				colvarNumDias.DataType = DbType.Int32
				colvarNumDias.MaxLength = 0
				colvarNumDias.AutoIncrement = False
				colvarNumDias.IsNullable = True
				colvarNumDias.IsPrimaryKey = False
				colvarNumDias.IsForeignKey = False
				colvarNumDias.IsReadOnly = False
				schema.Columns.Add(colvarNumDias)

				Dim colvarDataDespacho As New TableSchema.TableColumn(schema)
				colvarDataDespacho.ColumnName = "DataDespacho"
				colvarDataDespacho.DataType = DbType.DateTime
				colvarDataDespacho.MaxLength = 0
				colvarDataDespacho.AutoIncrement = False
				colvarDataDespacho.IsNullable = True
				colvarDataDespacho.IsPrimaryKey = False
				colvarDataDespacho.IsForeignKey = False
				colvarDataDespacho.IsReadOnly = False
				schema.Columns.Add(colvarDataDespacho)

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

				' Convencao is an Int32, while the NumConvencao column added next is a String.
				' They are separate columns at indexes 22 and 23.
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

				Dim colvarUtilizadorSA As New TableSchema.TableColumn(schema)
				colvarUtilizadorSA.ColumnName = "UtilizadorSA"
				colvarUtilizadorSA.DataType = DbType.String
				colvarUtilizadorSA.MaxLength = 0
				colvarUtilizadorSA.AutoIncrement = False
				colvarUtilizadorSA.IsNullable = True
				colvarUtilizadorSA.IsPrimaryKey = False
				colvarUtilizadorSA.IsForeignKey = False
				colvarUtilizadorSA.IsReadOnly = False
				schema.Columns.Add(colvarUtilizadorSA)

				Dim colvarUtilizadorAutorizacao As New TableSchema.TableColumn(schema)
				colvarUtilizadorAutorizacao.ColumnName = "UtilizadorAutorizacao"
				colvarUtilizadorAutorizacao.DataType = DbType.String
				colvarUtilizadorAutorizacao.MaxLength = 0
				colvarUtilizadorAutorizacao.AutoIncrement = False
				colvarUtilizadorAutorizacao.IsNullable = True
				colvarUtilizadorAutorizacao.IsPrimaryKey = False
				colvarUtilizadorAutorizacao.IsForeignKey = False
				colvarUtilizadorAutorizacao.IsReadOnly = False
				schema.Columns.Add(colvarUtilizadorAutorizacao)

				Dim colvarObservacoesDespacho As New TableSchema.TableColumn(schema)
				colvarObservacoesDespacho.ColumnName = "ObservacoesDespacho"
				colvarObservacoesDespacho.DataType = DbType.String
				colvarObservacoesDespacho.MaxLength = 0
				colvarObservacoesDespacho.AutoIncrement = False
				colvarObservacoesDespacho.IsNullable = True
				colvarObservacoesDespacho.IsPrimaryKey = False
				colvarObservacoesDespacho.IsForeignKey = False
				colvarObservacoesDespacho.IsReadOnly = False
				schema.Columns.Add(colvarObservacoesDespacho)

				Dim colvarUtilizadorDespacho As New TableSchema.TableColumn(schema)
				colvarUtilizadorDespacho.ColumnName = "UtilizadorDespacho"
				colvarUtilizadorDespacho.DataType = DbType.String
				colvarUtilizadorDespacho.MaxLength = 0
				colvarUtilizadorDespacho.AutoIncrement = False
				colvarUtilizadorDespacho.IsNullable = True
				colvarUtilizadorDespacho.IsPrimaryKey = False
				colvarUtilizadorDespacho.IsForeignKey = False
				colvarUtilizadorDespacho.IsReadOnly = False
				schema.Columns.Add(colvarUtilizadorDespacho)

				Dim colvarHoraDisciplina As New TableSchema.TableColumn(schema)
				colvarHoraDisciplina.ColumnName = "HoraDisciplina"
				colvarHoraDisciplina.DataType = DbType.String
				colvarHoraDisciplina.MaxLength = 0
				colvarHoraDisciplina.AutoIncrement = False
				colvarHoraDisciplina.IsNullable = True
				colvarHoraDisciplina.IsPrimaryKey = False
				colvarHoraDisciplina.IsForeignKey = False
				colvarHoraDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarHoraDisciplina)

				' The last column added, giving index 29. Appending a column after it would take
				' index 30 and leave all existing indexes unchanged; inserting anywhere earlier
				' would shift them.
				Dim colvarFk_DocenteRecebeuPlano As New TableSchema.TableColumn(schema)
				colvarFk_DocenteRecebeuPlano.ColumnName = "FK_DocenteRecebeuPlano"
				colvarFk_DocenteRecebeuPlano.DataType = DbType.Int32
				colvarFk_DocenteRecebeuPlano.MaxLength = 0
				colvarFk_DocenteRecebeuPlano.AutoIncrement = False
				colvarFk_DocenteRecebeuPlano.IsNullable = True
				colvarFk_DocenteRecebeuPlano.IsPrimaryKey = False
				colvarFk_DocenteRecebeuPlano.IsForeignKey = False
				colvarFk_DocenteRecebeuPlano.IsReadOnly = False
				schema.Columns.Add(colvarFk_DocenteRecebeuPlano)

				' Once BaseSchema is set, the Schema getter returns this object without
				' rebuilding. The same object is handed to the provider under ComunicacaoFaltas.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("ComunicacaoFaltas", schema)
			End If
		End Sub

		''' <summary>
		''' Wraps Schema in a Query, so a query created before any instance still gets the fully
		''' built thirty-column schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("DiaFalta")> _
		Public Property DiaFalta() As DateTime
			Get
				' A NULL DiaFalta reads as 1 January 1900. Writing that value back through the
				' setter stores a real date, not NULL, so clearing the column needs
				' DiaFaltaHasValue set to False.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaFalta)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DiaFalta, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML because it only reports or changes whether DiaFalta is NULL; the
		''' XmlAttribute on DiaFalta carries the value itself.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiaFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True fills in 1 January 1900 only when the
				' column is NULL; an existing date is kept unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DiaFalta)
				If Not value Then
					SetColumnValue(Columns.DiaFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DiaFalta, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Pk_ComunicacaoFaltas")> _
		Public Property Pk_ComunicacaoFaltas() As Integer
			Get
				' Read without a Nullable wrapper because the key column is non-nullable; a new
				' record reads whatever value GetColumnValue holds until it is saved.
				Return GetColumnValue(Of Integer)(Columns.Pk_ComunicacaoFaltas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ComunicacaoFaltas, value)
			End Set
		End Property

		''' <summary>
		''' String columns such as this one have no HasValue companion; the getter returns whatever
		''' GetColumnValue yields for the column.
		''' </summary>
		<XmlAttribute("Autorizacao")> _
		Public Property Autorizacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Autorizacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Autorizacao, value)
			End Set
		End Property

		<XmlAttribute("Horas")> _
		Public Property Horas() As Double
			Get
				' NULL and a stored 0 both come back as 0 here; HorasHasValue separates them.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Horas, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL Horas stores 0; if Horas already holds 7.5, setting True leaves
		''' it at 7.5.
		''' </summary>
		<XmlIgnore()> _
		Public Property HorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas)
				If Not value Then
					SetColumnValue(Columns.Horas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MeioDia")> _
		Public Property MeioDia() As Boolean
			Get
				' A NULL MeioDia reads as False, so a False result does not show that the column
				' holds False; check MeioDiaHasValue.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MeioDia)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MeioDia, value)
			End Set
		End Property

		''' <summary>
		''' True turns a NULL into False but leaves a stored True as True; False always writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property MeioDiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MeioDia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MeioDia)
				If Not value Then
					SetColumnValue(Columns.MeioDia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MeioDia, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Funcionario")> _
		Public Property Fk_Funcionario() As Integer
			Get
				' Returns 0 for NULL, the same as a stored 0, so a 0 here cannot be taken as a
				' real Fk_Funcionario value without Fk_FuncionarioHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Funcionario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Funcionario, value)
			End Set
		End Property

		''' <summary>
		''' Lets callers clear or fill Fk_Funcionario without writing a number. True on NULL stores
		''' 0; True on a stored 12 keeps 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FuncionarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Funcionario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Funcionario)
				If Not value Then
					SetColumnValue(Columns.Fk_Funcionario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Funcionario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Tempos")> _
		Public Property Tempos() As Integer
			Get
				' NULL Tempos reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Tempos, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL into Tempos. True only fills in 0 when Tempos is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemposHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempos)
				If Not value Then
					SetColumnValue(Columns.Tempos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Tempos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoFalta")> _
		Public Property TipoFalta() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoFalta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoFalta, value)
			End Set
		End Property

		<XmlAttribute("GrupoComunicacao")> _
		Public Property GrupoComunicacao() As Integer
			Get
				' GrupoComunicacao maps NULL to 0 like the other nullable integer properties.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoComunicacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.GrupoComunicacao, value)
			End Set
		End Property

		''' <summary>
		''' Reports and sets NULL-ness of GrupoComunicacao. A True assignment keeps any existing
		''' number and fills in 0 only on NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property GrupoComunicacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoComunicacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.GrupoComunicacao)
				If Not value Then
					SetColumnValue(Columns.GrupoComunicacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.GrupoComunicacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataAutorizacao")> _
		Public Property DataAutorizacao() As DateTime
			Get
				' DataAutorizacao falls back to 1 January 1900 when NULL, so that date cannot be
				' told from an unset column without DataAutorizacaoHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataAutorizacao, value)
			End Set
		End Property

		''' <summary>
		''' False clears DataAutorizacao; True writes 1 January 1900 only if the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataAutorizacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataAutorizacao)
				If Not value Then
					SetColumnValue(Columns.DataAutorizacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataAutorizacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Despacho")> _
		Public Property Despacho() As String
			Get
				Return GetColumnValue(Of String)(Columns.Despacho)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Despacho, value)
			End Set
		End Property

		<XmlAttribute("IDFalta")> _
		Public Property IDFalta() As Integer
			Get
				' NULL IDFalta reads as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDFalta, value)
			End Set
		End Property

		''' <summary>
		''' Setting True twice in a row is harmless: the second call sees a non-NULL value and
		''' writes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDFalta)
				If Not value Then
					SetColumnValue(Columns.IDFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' CreatedOn returns 1 January 1900 for NULL, the same sentinel used by the other
				' DateTime properties.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL into CreatedOn; True writes the 1 January 1900 sentinel only when the
		''' column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("ObservacoesAutorizacao")> _
		Public Property ObservacoesAutorizacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesAutorizacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesAutorizacao, value)
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("EntregouPlano")> _
		Public Property EntregouPlano() As Boolean
			Get
				' EntregouPlano reads NULL as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EntregouPlano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.EntregouPlano, value)
			End Set
		End Property

		''' <summary>
		''' True changes NULL to False and leaves a stored value alone; False writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property EntregouPlanoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.EntregouPlano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.EntregouPlano)
				If Not value Then
					SetColumnValue(Columns.EntregouPlano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EntregouPlano, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ClassificacaoFalta")> _
		Public Property Fk_ClassificacaoFalta() As Integer
			Get
				' Fk_ClassificacaoFalta maps NULL to 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClassificacaoFalta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ClassificacaoFalta, value)
			End Set
		End Property

		''' <summary>
		''' Clears Fk_ClassificacaoFalta to NULL on False, or fills in 0 on True when it was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ClassificacaoFaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClassificacaoFalta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ClassificacaoFalta)
				If Not value Then
					SetColumnValue(Columns.Fk_ClassificacaoFalta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ClassificacaoFalta, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SegFaltaDia")> _
		Public Property SegFaltaDia() As Boolean
			Get
				' SegFaltaDia reads NULL as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SegFaltaDia)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SegFaltaDia, value)
			End Set
		End Property

		''' <summary>
		''' As with the other Boolean flags, True fills in False only on NULL, and False clears the
		''' column.
		''' </summary>
		<XmlIgnore()> _
		Public Property SegFaltaDiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SegFaltaDia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SegFaltaDia)
				If Not value Then
					SetColumnValue(Columns.SegFaltaDia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SegFaltaDia, False)
				End If
			End Set
		End Property

		<XmlAttribute("MotivoFalta")> _
		Public Property MotivoFalta() As String
			Get
				Return GetColumnValue(Of String)(Columns.MotivoFalta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MotivoFalta, value)
			End Set
		End Property

		<XmlAttribute("NumDias")> _
		Public Property NumDias() As Integer
			Get
				' NumDias is 0 for NULL, so a record with no day count and one with zero days read
				' the same here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumDias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumDias, value)
			End Set
		End Property

		''' <summary>
		''' NumDiasHasValue returns False only for NULL. Setting True on NULL stores 0; setting True
		''' on 3 keeps 3.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumDiasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumDias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumDias)
				If Not value Then
					SetColumnValue(Columns.NumDias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumDias, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataDespacho")> _
		Public Property DataDespacho() As DateTime
			Get
				' DataDespacho returns 1 January 1900 for NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDespacho)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataDespacho, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL into DataDespacho; True writes 1 January 1900 only when the column is
		''' NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataDespachoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDespacho) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataDespacho)
				If Not value Then
					SetColumnValue(Columns.DataDespacho, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataDespacho, New DateTime(1900, 1, 1))
				End If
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

		<XmlAttribute("Convencao")> _
		Public Property Convencao() As Integer
			Get
				' Convencao maps NULL to 0.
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
		''' Setting True on a NULL Convencao stores 0; an existing number is kept.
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

		<XmlAttribute("NumConvencao")> _
		Public Property NumConvencao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NumConvencao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumConvencao, value)
			End Set
		End Property

		<XmlAttribute("UtilizadorSA")> _
		Public Property UtilizadorSA() As String
			Get
				Return GetColumnValue(Of String)(Columns.UtilizadorSA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.UtilizadorSA, value)
			End Set
		End Property

		<XmlAttribute("UtilizadorAutorizacao")> _
		Public Property UtilizadorAutorizacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.UtilizadorAutorizacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.UtilizadorAutorizacao, value)
			End Set
		End Property

		<XmlAttribute("ObservacoesDespacho")> _
		Public Property ObservacoesDespacho() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObservacoesDespacho)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObservacoesDespacho, value)
			End Set
		End Property

		<XmlAttribute("UtilizadorDespacho")> _
		Public Property UtilizadorDespacho() As String
			Get
				Return GetColumnValue(Of String)(Columns.UtilizadorDespacho)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.UtilizadorDespacho, value)
			End Set
		End Property

		<XmlAttribute("HoraDisciplina")> _
		Public Property HoraDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraDisciplina, value)
			End Set
		End Property

		<XmlAttribute("Fk_DocenteRecebeuPlano")> _
		Public Property Fk_DocenteRecebeuPlano() As Integer
			Get
				' Fk_DocenteRecebeuPlano maps NULL to 0, the same as a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DocenteRecebeuPlano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DocenteRecebeuPlano, value)
			End Set
		End Property

		''' <summary>
		''' The last HasValue pair in the class. False clears Fk_DocenteRecebeuPlano; True fills in
		''' 0 only when it is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DocenteRecebeuPlanoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DocenteRecebeuPlano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DocenteRecebeuPlano)
				If Not value Then
					SetColumnValue(Columns.Fk_DocenteRecebeuPlano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DocenteRecebeuPlano, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property picks its column by position. DiaFaltaColumn is index 0
		''' because DiaFalta is the first Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DiaFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 holds the primary key, since DiaFalta was added ahead of it.
		''' </summary>
		Public Shared ReadOnly Property Pk_ComunicacaoFaltasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AutorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is Horas, the Double column.
		''' </summary>
		Public Shared ReadOnly Property HorasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property MeioDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FuncionarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TemposColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TipoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is GrupoComunicacao, the ninth Add.
		''' </summary>
		Public Shared ReadOnly Property GrupoComunicacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property DataAutorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property DespachoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property IDFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is CreatedOn.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesAutorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property EntregouPlanoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ClassificacaoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property SegFaltaDiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property MotivoFaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19 is NumDias.
		''' </summary>
		Public Shared ReadOnly Property NumDiasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property DataDespachoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property CedulaMedicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property ConvencaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property NumConvencaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' Index 24 is UtilizadorSA.
		''' </summary>
		Public Shared ReadOnly Property UtilizadorSAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property UtilizadorAutorizacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesDespachoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property UtilizadorDespachoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property HoraDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' Index 29 is the last of the thirty columns. A higher index would fall outside the
		''' collection built in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Fk_DocenteRecebeuPlanoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the database column names every property passes to GetColumnValue and
		''' SetColumnValue. Each must match a ColumnName from GetTableSchema exactly, or the lookup
		''' does not find the column.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance field; the shared names
			''' below do not count toward that rule.
			''' </summary>
			Dim x As Integer
			Public Shared DiaFalta As String = "DiaFalta"
			''' <summary>
			''' The string keeps the capital PK of the column name, while the field and property use
			''' Pk_.
			''' </summary>
			Public Shared Pk_ComunicacaoFaltas As String = "PK_ComunicacaoFaltas"
			Public Shared Autorizacao As String = "Autorizacao"
			Public Shared Horas As String = "Horas"
			Public Shared MeioDia As String = "MeioDia"
			''' <summary>
			''' The string FK_Funcionario differs in case from the field name Fk_Funcionario. The
			''' same holds for the FK_ClassificacaoFalta and FK_DocenteRecebeuPlano entries.
			''' </summary>
			Public Shared Fk_Funcionario As String = "FK_Funcionario"
			Public Shared Tempos As String = "Tempos"
			Public Shared TipoFalta As String = "TipoFalta"
			Public Shared GrupoComunicacao As String = "GrupoComunicacao"
			Public Shared DataAutorizacao As String = "DataAutorizacao"
			Public Shared Despacho As String = "Despacho"
			Public Shared IDFalta As String = "IDFalta"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared ObservacoesAutorizacao As String = "ObservacoesAutorizacao"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared EntregouPlano As String = "EntregouPlano"
			Public Shared Fk_ClassificacaoFalta As String = "FK_ClassificacaoFalta"
			Public Shared SegFaltaDia As String = "SegFaltaDia"
			Public Shared MotivoFalta As String = "MotivoFalta"
			Public Shared NumDias As String = "NumDias"
			Public Shared DataDespacho As String = "DataDespacho"
			Public Shared CedulaMedico As String = "CedulaMedico"
			Public Shared Convencao As String = "Convencao"
			Public Shared NumConvencao As String = "NumConvencao"
			Public Shared UtilizadorSA As String = "UtilizadorSA"
			Public Shared UtilizadorAutorizacao As String = "UtilizadorAutorizacao"
			Public Shared ObservacoesDespacho As String = "ObservacoesDespacho"
			Public Shared UtilizadorDespacho As String = "UtilizadorDespacho"
			Public Shared HoraDisciplina As String = "HoraDisciplina"
			''' <summary>
			''' Last name in the list, matching column index 29 and the final property,
			''' Fk_DocenteRecebeuPlano.
			''' </summary>
			Public Shared Fk_DocenteRecebeuPlano As String = "FK_DocenteRecebeuPlano"
		End Structure
#End Region
	End Class
End Namespace
