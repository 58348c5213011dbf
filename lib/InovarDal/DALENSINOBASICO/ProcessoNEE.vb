Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ProcessoNEE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProcessoNEE
		Inherits ActiveRecord(Of ProcessoNEE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Calls run in a fixed order. SetSQLProps comes first so the schema exists before
		''' SetDefaults reads columns. MarkNew comes last so that a later save inserts a row rather
		''' than updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Passing False skips both SetDefaults and ForceDefaults, so unlike New() no defaults step
		''' runs before MarkNew. Passing True runs ForceDefaults in place of SetDefaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' This private wrapper only forwards to the base SetDefaults, giving New() and the two
		''' loading constructors one shared defaults step.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_ProcessoEE value. MarkNew is not called, so the result
		''' is handled as a row that already exists.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue. columnName should be one of the
		''' strings in the Columns structure so that it matches a column registered in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property use this shared entry point. All the work
		''' happens in GetTableSchema, which does nothing once IsSchemaInitialized is True.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets the typed column properties and
		''' CreateQuery be used without constructing a record first.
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
		''' Describes 27 columns in a fixed order. The index returned by each typed column property
		''' further down depends on this order, so inserting a column anywhere but the end shifts
		''' every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table name and provider name given here must match the ones passed to
				' AddSchema at the end, so lookups through the provider find this same
				' description.
				Dim schema As New TableSchema.Table("M_ProcessoNEE", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is the only auto-increment and non-nullable column. Its value comes from
				' the database on insert, which is why its property has no null mapping.
				Dim colvarPk_ProcessoEE As New TableSchema.TableColumn(schema)
				colvarPk_ProcessoEE.ColumnName = "PK_ProcessoEE"
				colvarPk_ProcessoEE.DataType = DbType.Int32
				colvarPk_ProcessoEE.MaxLength = 0
				colvarPk_ProcessoEE.AutoIncrement = True
				colvarPk_ProcessoEE.IsNullable = False
				colvarPk_ProcessoEE.IsPrimaryKey = True
				colvarPk_ProcessoEE.IsForeignKey = False
				colvarPk_ProcessoEE.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProcessoEE)

				' Every column from here on is nullable. The Int32, DateTime and Boolean ones each
				' get a HasValue companion property; the String ones are returned as stored.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' The five DateTime columns (DataFim, DataHomologacao, DataInicio,
				' DataNecessidadeConfirmada and later DataConcordanciaEE and
				' DataRelatorioMedidasAdoptar) all read a null as 1 January 1900.
				Dim colvarDataFim As New TableSchema.TableColumn(schema)
				colvarDataFim.ColumnName = "DataFim"
				colvarDataFim.DataType = DbType.DateTime
				colvarDataFim.MaxLength = 0
				colvarDataFim.AutoIncrement = False
				colvarDataFim.IsNullable = True
				colvarDataFim.IsPrimaryKey = False
				colvarDataFim.IsForeignKey = False
				colvarDataFim.IsReadOnly = False
				schema.Columns.Add(colvarDataFim)

				Dim colvarDataHomologacao As New TableSchema.TableColumn(schema)
				colvarDataHomologacao.ColumnName = "DataHomologacao"
				colvarDataHomologacao.DataType = DbType.DateTime
				colvarDataHomologacao.MaxLength = 0
				colvarDataHomologacao.AutoIncrement = False
				colvarDataHomologacao.IsNullable = True
				colvarDataHomologacao.IsPrimaryKey = False
				colvarDataHomologacao.IsForeignKey = False
				colvarDataHomologacao.IsReadOnly = False
				schema.Columns.Add(colvarDataHomologacao)

				Dim colvarDataInicio As New TableSchema.TableColumn(schema)
				colvarDataInicio.ColumnName = "DataInicio"
				colvarDataInicio.DataType = DbType.DateTime
				colvarDataInicio.MaxLength = 0
				colvarDataInicio.AutoIncrement = False
				colvarDataInicio.IsNullable = True
				colvarDataInicio.IsPrimaryKey = False
				colvarDataInicio.IsForeignKey = False
				colvarDataInicio.IsReadOnly = False
				schema.Columns.Add(colvarDataInicio)

				Dim colvarDataNecessidadeConfirmada As New TableSchema.TableColumn(schema)
				colvarDataNecessidadeConfirmada.ColumnName = "DataNecessidadeConfirmada"
				colvarDataNecessidadeConfirmada.DataType = DbType.DateTime
				colvarDataNecessidadeConfirmada.MaxLength = 0
				colvarDataNecessidadeConfirmada.AutoIncrement = False
				colvarDataNecessidadeConfirmada.IsNullable = True
				colvarDataNecessidadeConfirmada.IsPrimaryKey = False
				colvarDataNecessidadeConfirmada.IsForeignKey = False
				colvarDataNecessidadeConfirmada.IsReadOnly = False
				schema.Columns.Add(colvarDataNecessidadeConfirmada)

				' FkAluno is declared with IsForeignKey False like every column here, so this
				' schema records no relation to another table for it.
				Dim colvarFkAluno As New TableSchema.TableColumn(schema)
				colvarFkAluno.ColumnName = "FkAluno"
				colvarFkAluno.DataType = DbType.Int32
				colvarFkAluno.MaxLength = 0
				colvarFkAluno.AutoIncrement = False
				colvarFkAluno.IsNullable = True
				colvarFkAluno.IsPrimaryKey = False
				colvarFkAluno.IsForeignKey = False
				colvarFkAluno.IsReadOnly = False
				schema.Columns.Add(colvarFkAluno)

				' The three Obseracoes string columns, like all others, are declared with
				' MaxLength 0, so no length limit is set in this description.
				Dim colvarObseracoesAP As New TableSchema.TableColumn(schema)
				colvarObseracoesAP.ColumnName = "ObseracoesAP"
				colvarObseracoesAP.DataType = DbType.String
				colvarObseracoesAP.MaxLength = 0
				colvarObseracoesAP.AutoIncrement = False
				colvarObseracoesAP.IsNullable = True
				colvarObseracoesAP.IsPrimaryKey = False
				colvarObseracoesAP.IsForeignKey = False
				colvarObseracoesAP.IsReadOnly = False
				schema.Columns.Add(colvarObseracoesAP)

				Dim colvarObseracoesFA As New TableSchema.TableColumn(schema)
				colvarObseracoesFA.ColumnName = "ObseracoesFA"
				colvarObseracoesFA.DataType = DbType.String
				colvarObseracoesFA.MaxLength = 0
				colvarObseracoesFA.AutoIncrement = False
				colvarObseracoesFA.IsNullable = True
				colvarObseracoesFA.IsPrimaryKey = False
				colvarObseracoesFA.IsForeignKey = False
				colvarObseracoesFA.IsReadOnly = False
				schema.Columns.Add(colvarObseracoesFA)

				Dim colvarObseracoesFC As New TableSchema.TableColumn(schema)
				colvarObseracoesFC.ColumnName = "ObseracoesFC"
				colvarObseracoesFC.DataType = DbType.String
				colvarObseracoesFC.MaxLength = 0
				colvarObseracoesFC.AutoIncrement = False
				colvarObseracoesFC.IsNullable = True
				colvarObseracoesFC.IsPrimaryKey = False
				colvarObseracoesFC.IsForeignKey = False
				colvarObseracoesFC.IsReadOnly = False
				schema.Columns.Add(colvarObseracoesFC)

				' Estado is a plain nullable Int32 with no list of allowed values declared, so its
				' property accepts any integer.
				Dim colvarEstado As New TableSchema.TableColumn(schema)
				colvarEstado.ColumnName = "Estado"
				colvarEstado.DataType = DbType.Int32
				colvarEstado.MaxLength = 0
				colvarEstado.AutoIncrement = False
				colvarEstado.IsNullable = True
				colvarEstado.IsPrimaryKey = False
				colvarEstado.IsForeignKey = False
				colvarEstado.IsReadOnly = False
				schema.Columns.Add(colvarEstado)

				' Seven Boolean flag columns start here, from TemNecessidadesVisao to
				' TemNecessidadesComunicacional. They take indexes 11 through 17 in the typed
				' column properties.
				Dim colvarTemNecessidadesVisao As New TableSchema.TableColumn(schema)
				colvarTemNecessidadesVisao.ColumnName = "TemNecessidadesVisao"
				colvarTemNecessidadesVisao.DataType = DbType.Boolean
				colvarTemNecessidadesVisao.MaxLength = 0
				colvarTemNecessidadesVisao.AutoIncrement = False
				colvarTemNecessidadesVisao.IsNullable = True
				colvarTemNecessidadesVisao.IsPrimaryKey = False
				colvarTemNecessidadesVisao.IsForeignKey = False
				colvarTemNecessidadesVisao.IsReadOnly = False
				schema.Columns.Add(colvarTemNecessidadesVisao)

				Dim colvarTemNecessidadesAudicao As New TableSchema.TableColumn(schema)
				colvarTemNecessidadesAudicao.ColumnName = "TemNecessidadesAudicao"
				colvarTemNecessidadesAudicao.DataType = DbType.Boolean
				colvarTemNecessidadesAudicao.MaxLength = 0
				colvarTemNecessidadesAudicao.AutoIncrement = False
				colvarTemNecessidadesAudicao.IsNullable = True
				colvarTemNecessidadesAudicao.IsPrimaryKey = False
				colvarTemNecessidadesAudicao.IsForeignKey = False
				colvarTemNecessidadesAudicao.IsReadOnly = False
				schema.Columns.Add(colvarTemNecessidadesAudicao)

				Dim colvarTemNecessidadesMotora As New TableSchema.TableColumn(schema)
				colvarTemNecessidadesMotora.ColumnName = "TemNecessidadesMotora"
				colvarTemNecessidadesMotora.DataType = DbType.Boolean
				colvarTemNecessidadesMotora.MaxLength = 0
				colvarTemNecessidadesMotora.AutoIncrement = False
				colvarTemNecessidadesMotora.IsNullable = True
				colvarTemNecessidadesMotora.IsPrimaryKey = False
				colvarTemNecessidadesMotora.IsForeignKey = False
				colvarTemNecessidadesMotora.IsReadOnly = False
				schema.Columns.Add(colvarTemNecessidadesMotora)

				Dim colvarTemNecessidadesCognitiva As New TableSchema.TableColumn(schema)
				colvarTemNecessidadesCognitiva.ColumnName = "TemNecessidadesCognitiva"
				colvarTemNecessidadesCognitiva.DataType = DbType.Boolean
				colvarTemNecessidadesCognitiva.MaxLength = 0
				colvarTemNecessidadesCognitiva.AutoIncrement = False
				colvarTemNecessidadesCognitiva.IsNullable = True
				colvarTemNecessidadesCognitiva.IsPrimaryKey = False
				colvarTemNecessidadesCognitiva.IsForeignKey = False
				colvarTemNecessidadesCognitiva.IsReadOnly = False
				schema.Columns.Add(colvarTemNecessidadesCognitiva)

				Dim colvarTemNecessidadesEmocionalPersonalidade As New TableSchema.TableColumn(schema)
				colvarTemNecessidadesEmocionalPersonalidade.ColumnName = "TemNecessidadesEmocionalPersonalidade"
				colvarTemNecessidadesEmocionalPersonalidade.DataType = DbType.Boolean
				colvarTemNecessidadesEmocionalPersonalidade.MaxLength = 0
				colvarTemNecessidadesEmocionalPersonalidade.AutoIncrement = False
				colvarTemNecessidadesEmocionalPersonalidade.IsNullable = True
				colvarTemNecessidadesEmocionalPersonalidade.IsPrimaryKey = False
				colvarTemNecessidadesEmocionalPersonalidade.IsForeignKey = False
				colvarTemNecessidadesEmocionalPersonalidade.IsReadOnly = False
				schema.Columns.Add(colvarTemNecessidadesEmocionalPersonalidade)

				Dim colvarTemNecessidadesSaude As New TableSchema.TableColumn(schema)
				colvarTemNecessidadesSaude.ColumnName = "TemNecessidadesSaude"
				colvarTemNecessidadesSaude.DataType = DbType.Boolean
				colvarTemNecessidadesSaude.MaxLength = 0
				colvarTemNecessidadesSaude.AutoIncrement = False
				colvarTemNecessidadesSaude.IsNullable = True
				colvarTemNecessidadesSaude.IsPrimaryKey = False
				colvarTemNecessidadesSaude.IsForeignKey = False
				colvarTemNecessidadesSaude.IsReadOnly = False
				schema.Columns.Add(colvarTemNecessidadesSaude)

				Dim colvarTemNecessidadesComunicacional As New TableSchema.TableColumn(schema)
				colvarTemNecessidadesComunicacional.ColumnName = "TemNecessidadesComunicacional"
				colvarTemNecessidadesComunicacional.DataType = DbType.Boolean
				colvarTemNecessidadesComunicacional.MaxLength = 0
				colvarTemNecessidadesComunicacional.AutoIncrement = False
				colvarTemNecessidadesComunicacional.IsNullable = True
				colvarTemNecessidadesComunicacional.IsPrimaryKey = False
				colvarTemNecessidadesComunicacional.IsForeignKey = False
				colvarTemNecessidadesComunicacional.IsReadOnly = False
				schema.Columns.Add(colvarTemNecessidadesComunicacional)

				' NecessidadeConfirmada is Int32, not Boolean, unlike the Tem flags before it, so
				' a null in it reads as 0 rather than False.
				Dim colvarNecessidadeConfirmada As New TableSchema.TableColumn(schema)
				colvarNecessidadeConfirmada.ColumnName = "NecessidadeConfirmada"
				colvarNecessidadeConfirmada.DataType = DbType.Int32
				colvarNecessidadeConfirmada.MaxLength = 0
				colvarNecessidadeConfirmada.AutoIncrement = False
				colvarNecessidadeConfirmada.IsNullable = True
				colvarNecessidadeConfirmada.IsPrimaryKey = False
				colvarNecessidadeConfirmada.IsForeignKey = False
				colvarNecessidadeConfirmada.IsReadOnly = False
				schema.Columns.Add(colvarNecessidadeConfirmada)

				' TemConcordanciaEE is Boolean and DataConcordanciaEE is a separate DateTime
				' column. Nothing in this description ties one to the other.
				Dim colvarTemConcordanciaEE As New TableSchema.TableColumn(schema)
				colvarTemConcordanciaEE.ColumnName = "TemConcordanciaEE"
				colvarTemConcordanciaEE.DataType = DbType.Boolean
				colvarTemConcordanciaEE.MaxLength = 0
				colvarTemConcordanciaEE.AutoIncrement = False
				colvarTemConcordanciaEE.IsNullable = True
				colvarTemConcordanciaEE.IsPrimaryKey = False
				colvarTemConcordanciaEE.IsForeignKey = False
				colvarTemConcordanciaEE.IsReadOnly = False
				schema.Columns.Add(colvarTemConcordanciaEE)

				Dim colvarMedidasAdoptar As New TableSchema.TableColumn(schema)
				colvarMedidasAdoptar.ColumnName = "MedidasAdoptar"
				colvarMedidasAdoptar.DataType = DbType.String
				colvarMedidasAdoptar.MaxLength = 0
				colvarMedidasAdoptar.AutoIncrement = False
				colvarMedidasAdoptar.IsNullable = True
				colvarMedidasAdoptar.IsPrimaryKey = False
				colvarMedidasAdoptar.IsForeignKey = False
				colvarMedidasAdoptar.IsReadOnly = False
				schema.Columns.Add(colvarMedidasAdoptar)

				Dim colvarCondenadorId As New TableSchema.TableColumn(schema)
				colvarCondenadorId.ColumnName = "CondenadorId"
				colvarCondenadorId.DataType = DbType.Int32
				colvarCondenadorId.MaxLength = 0
				colvarCondenadorId.AutoIncrement = False
				colvarCondenadorId.IsNullable = True
				colvarCondenadorId.IsPrimaryKey = False
				colvarCondenadorId.IsForeignKey = False
				colvarCondenadorId.IsReadOnly = False
				schema.Columns.Add(colvarCondenadorId)

				Dim colvarRazoesNecessidade As New TableSchema.TableColumn(schema)
				colvarRazoesNecessidade.ColumnName = "RazoesNecessidade"
				colvarRazoesNecessidade.DataType = DbType.String
				colvarRazoesNecessidade.MaxLength = 0
				colvarRazoesNecessidade.AutoIncrement = False
				colvarRazoesNecessidade.IsNullable = True
				colvarRazoesNecessidade.IsPrimaryKey = False
				colvarRazoesNecessidade.IsForeignKey = False
				colvarRazoesNecessidade.IsReadOnly = False
				schema.Columns.Add(colvarRazoesNecessidade)

				Dim colvarDataConcordanciaEE As New TableSchema.TableColumn(schema)
				colvarDataConcordanciaEE.ColumnName = "DataConcordanciaEE"
				colvarDataConcordanciaEE.DataType = DbType.DateTime
				colvarDataConcordanciaEE.MaxLength = 0
				colvarDataConcordanciaEE.AutoIncrement = False
				colvarDataConcordanciaEE.IsNullable = True
				colvarDataConcordanciaEE.IsPrimaryKey = False
				colvarDataConcordanciaEE.IsForeignKey = False
				colvarDataConcordanciaEE.IsReadOnly = False
				schema.Columns.Add(colvarDataConcordanciaEE)

				' The stored column name uses upper-case FK while the property is named
				' Fk_ProfessorProposta. Columns.Fk_ProfessorProposta holds the stored spelling, so
				' accessors still match.
				Dim colvarFk_ProfessorProposta As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorProposta.ColumnName = "FK_ProfessorProposta"
				colvarFk_ProfessorProposta.DataType = DbType.Int32
				colvarFk_ProfessorProposta.MaxLength = 0
				colvarFk_ProfessorProposta.AutoIncrement = False
				colvarFk_ProfessorProposta.IsNullable = True
				colvarFk_ProfessorProposta.IsPrimaryKey = False
				colvarFk_ProfessorProposta.IsForeignKey = False
				colvarFk_ProfessorProposta.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorProposta)

				Dim colvarDataRelatorioMedidasAdoptar As New TableSchema.TableColumn(schema)
				colvarDataRelatorioMedidasAdoptar.ColumnName = "DataRelatorioMedidasAdoptar"
				colvarDataRelatorioMedidasAdoptar.DataType = DbType.DateTime
				colvarDataRelatorioMedidasAdoptar.MaxLength = 0
				colvarDataRelatorioMedidasAdoptar.AutoIncrement = False
				colvarDataRelatorioMedidasAdoptar.IsNullable = True
				colvarDataRelatorioMedidasAdoptar.IsPrimaryKey = False
				colvarDataRelatorioMedidasAdoptar.IsForeignKey = False
				colvarDataRelatorioMedidasAdoptar.IsReadOnly = False
				schema.Columns.Add(colvarDataRelatorioMedidasAdoptar)

				' This is the last column added, so it takes index 26 in
				' MedidasAdoptarElaboradoPorColumn.
				Dim colvarMedidasAdoptarElaboradoPor As New TableSchema.TableColumn(schema)
				colvarMedidasAdoptarElaboradoPor.ColumnName = "MedidasAdoptarElaboradoPor"
				colvarMedidasAdoptarElaboradoPor.DataType = DbType.String
				colvarMedidasAdoptarElaboradoPor.MaxLength = 0
				colvarMedidasAdoptarElaboradoPor.AutoIncrement = False
				colvarMedidasAdoptarElaboradoPor.IsNullable = True
				colvarMedidasAdoptarElaboradoPor.IsPrimaryKey = False
				colvarMedidasAdoptarElaboradoPor.IsForeignKey = False
				colvarMedidasAdoptarElaboradoPor.IsReadOnly = False
				schema.Columns.Add(colvarMedidasAdoptarElaboradoPor)

				' Assigning BaseSchema is what stops Schema from rebuilding. AddSchema then makes
				' the table known to the named provider under "M_ProcessoNEE".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ProcessoNEE", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, so calling this before any record exists still builds and registers
		''' the schema first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key column is non-nullable, so it is read directly as Integer with no null mapping
		''' and no HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_ProcessoEE")> _
		Public Property Pk_ProcessoEE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ProcessoEE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProcessoEE, value)
			End Set
		End Property

		''' <summary>
		''' A null AnoLectivo reads as 0, which makes a stored 0 and a missing year look the same.
		''' AnoLectivoHasValue tells them apart.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter takes a plain Integer and so can never store null. A value can be
				' cleared only by setting AnoLectivoHasValue to False.
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of serialized XML, so the XML carries only the AnoLectivo
		''' attribute, where a null appears as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True on a null column stores 0. Setting True
				' when a value is already present leaves it unchanged, so 2015 stays 2015.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null DataFim reads as 1 January 1900. Only DataFimHasValue can distinguish that
		''' placeholder from a genuinely stored 1900-01-01.
		''' </summary>
		<XmlAttribute("DataFim")> _
		Public Property DataFim() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime passed in is stored as given; no range or ordering check against
				' DataInicio is made here.
				SetColumnValue(Columns.DataFim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataFimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null DataFim stores 1 January 1900 as a real value. After
				' that, DataFimHasValue reports True and the placeholder is saved like any other
				' date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataFim)
				If Not value Then
					SetColumnValue(Columns.DataFim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataFim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null mapping as DataFim: a missing homologation date reads as 1 January
		''' 1900.
		''' </summary>
		<XmlAttribute("DataHomologacao")> _
		Public Property DataHomologacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHomologacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataHomologacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataHomologacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHomologacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the date. Setting True writes 1 January 1900 only when the
				' column is null, so an existing date survives.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataHomologacao)
				If Not value Then
					SetColumnValue(Columns.DataHomologacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataHomologacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Nothing here requires DataInicio to precede DataFim; either may be later, equal or
		''' absent.
		''' </summary>
		<XmlAttribute("DataInicio")> _
		Public Property DataInicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataInicio, value)
			End Set
		End Property

		''' <summary>
		''' Useful before comparing dates: a null DataInicio would otherwise compare as 1 January
		''' 1900 and sort before every real date.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataInicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataInicio)
				If Not value Then
					SetColumnValue(Columns.DataInicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataInicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null confirmation date reads as 1 January 1900. The related NecessidadeConfirmada
		''' integer is read separately, and no rule links the two.
		''' </summary>
		<XmlAttribute("DataNecessidadeConfirmada")> _
		Public Property DataNecessidadeConfirmada() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNecessidadeConfirmada)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNecessidadeConfirmada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataNecessidadeConfirmadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNecessidadeConfirmada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null DataNecessidadeConfirmada writes the 1 January 1900
				' placeholder. Setting False writes null whatever was there.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNecessidadeConfirmada)
				If Not value Then
					SetColumnValue(Columns.DataNecessidadeConfirmada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNecessidadeConfirmada, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null FkAluno reads as 0, so code that looks up a related row by this value receives 0
		''' when none is stored.
		''' </summary>
		<XmlAttribute("FkAluno")> _
		Public Property FkAluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FkAluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FkAluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FkAlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FkAluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True on a null FkAluno stores 0, and setting
				' True on an existing value keeps it.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FkAluno)
				If Not value Then
					SetColumnValue(Columns.FkAluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FkAluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns have no null mapping: the getter returns whatever GetColumnValue(Of
		''' String) yields, and no HasValue companion exists.
		''' </summary>
		<XmlAttribute("ObseracoesAP")> _
		Public Property ObseracoesAP() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObseracoesAP)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObseracoesAP, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern as ObseracoesAP: read and written as stored, with no null substitution.
		''' </summary>
		<XmlAttribute("ObseracoesFA")> _
		Public Property ObseracoesFA() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObseracoesFA)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObseracoesFA, value)
			End Set
		End Property

		''' <summary>
		''' Same pattern as the other Obseracoes columns. Its text is stored unchanged by the
		''' setter.
		''' </summary>
		<XmlAttribute("ObseracoesFC")> _
		Public Property ObseracoesFC() As String
			Get
				Return GetColumnValue(Of String)(Columns.ObseracoesFC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ObseracoesFC, value)
			End Set
		End Property

		''' <summary>
		''' A null Estado reads as 0, so code treating 0 as one of its states would see a missing
		''' Estado as that state unless it checks EstadoHasValue.
		''' </summary>
		<XmlAttribute("Estado")> _
		Public Property Estado() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Estado)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Estado, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EstadoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Estado) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null Estado stores 0. Setting False stores null, and an
				' existing Estado of 3 stays 3 when True is set.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Estado)
				If Not value Then
					SetColumnValue(Columns.Estado, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Estado, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null flag reads as False, so an unanswered question and an explicit False look the
		''' same here. TemNecessidadesVisaoHasValue separates them.
		''' </summary>
		<XmlAttribute("TemNecessidadesVisao")> _
		Public Property TemNecessidadesVisao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesVisao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemNecessidadesVisao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemNecessidadesVisaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesVisao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null flag stores False, not True. After
				' TemNecessidadesVisaoHasValue = True, TemNecessidadesVisao therefore still reads
				' False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesVisao)
				If Not value Then
					SetColumnValue(Columns.TemNecessidadesVisao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemNecessidadesVisao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a null as False, like the other Tem flags.
		''' </summary>
		<XmlAttribute("TemNecessidadesAudicao")> _
		Public Property TemNecessidadesAudicao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesAudicao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemNecessidadesAudicao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemNecessidadesAudicaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesAudicao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False clears the flag to null. Setting True fills a null with False and
				' leaves an existing value alone.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesAudicao)
				If Not value Then
					SetColumnValue(Columns.TemNecessidadesAudicao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemNecessidadesAudicao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a null as False.
		''' </summary>
		<XmlAttribute("TemNecessidadesMotora")> _
		Public Property TemNecessidadesMotora() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesMotora)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemNecessidadesMotora, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemNecessidadesMotoraHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesMotora) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as the other flag companions: False writes null, and True writes
				' False only over a null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesMotora)
				If Not value Then
					SetColumnValue(Columns.TemNecessidadesMotora, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemNecessidadesMotora, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a null as False.
		''' </summary>
		<XmlAttribute("TemNecessidadesCognitiva")> _
		Public Property TemNecessidadesCognitiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesCognitiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemNecessidadesCognitiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemNecessidadesCognitivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesCognitiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes False only when the column is currently null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesCognitiva)
				If Not value Then
					SetColumnValue(Columns.TemNecessidadesCognitiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemNecessidadesCognitiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a null as False.
		''' </summary>
		<XmlAttribute("TemNecessidadesEmocionalPersonalidade")> _
		Public Property TemNecessidadesEmocionalPersonalidade() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesEmocionalPersonalidade)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemNecessidadesEmocionalPersonalidade, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemNecessidadesEmocionalPersonalidadeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesEmocionalPersonalidade) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes False only over a null value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesEmocionalPersonalidade)
				If Not value Then
					SetColumnValue(Columns.TemNecessidadesEmocionalPersonalidade, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemNecessidadesEmocionalPersonalidade, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a null as False.
		''' </summary>
		<XmlAttribute("TemNecessidadesSaude")> _
		Public Property TemNecessidadesSaude() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesSaude)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemNecessidadesSaude, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemNecessidadesSaudeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesSaude) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes False only over a null value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesSaude)
				If Not value Then
					SetColumnValue(Columns.TemNecessidadesSaude, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemNecessidadesSaude, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Reads a null as False.
		''' </summary>
		<XmlAttribute("TemNecessidadesComunicacional")> _
		Public Property TemNecessidadesComunicacional() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesComunicacional)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemNecessidadesComunicacional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemNecessidadesComunicacionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesComunicacional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes False only over a null value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemNecessidadesComunicacional)
				If Not value Then
					SetColumnValue(Columns.TemNecessidadesComunicacional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemNecessidadesComunicacional, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NecessidadeConfirmada is an integer, so a null reads as 0 here, unlike the Boolean flags
		''' that read False.
		''' </summary>
		<XmlAttribute("NecessidadeConfirmada")> _
		Public Property NecessidadeConfirmada() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NecessidadeConfirmada)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NecessidadeConfirmada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NecessidadeConfirmadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NecessidadeConfirmada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores 0. Setting False stores null, and an
				' existing value such as 1 is left untouched by True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NecessidadeConfirmada)
				If Not value Then
					SetColumnValue(Columns.NecessidadeConfirmada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NecessidadeConfirmada, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as False, so a missing agreement and a refused one look the same without
		''' TemConcordanciaEEHasValue.
		''' </summary>
		<XmlAttribute("TemConcordanciaEE")> _
		Public Property TemConcordanciaEE() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemConcordanciaEE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemConcordanciaEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemConcordanciaEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemConcordanciaEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes False only when the column is null, so an
				' existing True survives.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemConcordanciaEE)
				If Not value Then
					SetColumnValue(Columns.TemConcordanciaEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemConcordanciaEE, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Returned exactly as stored, with no null substitution.
		''' </summary>
		<XmlAttribute("MedidasAdoptar")> _
		Public Property MedidasAdoptar() As String
			Get
				Return GetColumnValue(Of String)(Columns.MedidasAdoptar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MedidasAdoptar, value)
			End Set
		End Property

		''' <summary>
		''' A null CondenadorId reads as 0.
		''' </summary>
		<XmlAttribute("CondenadorId")> _
		Public Property CondenadorId() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CondenadorId)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CondenadorId, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CondenadorIdHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CondenadorId) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only over a null, so an existing id is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CondenadorId)
				If Not value Then
					SetColumnValue(Columns.CondenadorId, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CondenadorId, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returned exactly as stored, with no null substitution.
		''' </summary>
		<XmlAttribute("RazoesNecessidade")> _
		Public Property RazoesNecessidade() As String
			Get
				Return GetColumnValue(Of String)(Columns.RazoesNecessidade)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.RazoesNecessidade, value)
			End Set
		End Property

		''' <summary>
		''' A null date reads as 1 January 1900. No check here links this date to TemConcordanciaEE.
		''' </summary>
		<XmlAttribute("DataConcordanciaEE")> _
		Public Property DataConcordanciaEE() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcordanciaEE)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataConcordanciaEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataConcordanciaEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcordanciaEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 1 January 1900 only when the column is null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConcordanciaEE)
				If Not value Then
					SetColumnValue(Columns.DataConcordanciaEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConcordanciaEE, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null reads as 0. The property name differs in case from the stored column
		''' "FK_ProfessorProposta", which the Columns entry records.
		''' </summary>
		<XmlAttribute("Fk_ProfessorProposta")> _
		Public Property Fk_ProfessorProposta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProposta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorProposta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorPropostaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProposta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only over a null, so an existing value is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorProposta)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorProposta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorProposta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null report date reads as 1 January 1900, the same placeholder as the other dates.
		''' </summary>
		<XmlAttribute("DataRelatorioMedidasAdoptar")> _
		Public Property DataRelatorioMedidasAdoptar() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorioMedidasAdoptar)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataRelatorioMedidasAdoptar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataRelatorioMedidasAdoptarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorioMedidasAdoptar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 1 January 1900 only when the column is null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataRelatorioMedidasAdoptar)
				If Not value Then
					SetColumnValue(Columns.DataRelatorioMedidasAdoptar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataRelatorioMedidasAdoptar, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Returned exactly as stored, with no null substitution.
		''' </summary>
		<XmlAttribute("MedidasAdoptarElaboradoPor")> _
		Public Property MedidasAdoptarElaboradoPor() As String
			Get
				Return GetColumnValue(Of String)(Columns.MedidasAdoptarElaboradoPor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MedidasAdoptarElaboradoPor, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index here must follow the Add order in GetTableSchema. PK_ProcessoEE was added
		''' first, so it is Columns(0).
		''' </summary>
		Public Shared ReadOnly Property Pk_ProcessoEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				' AnoLectivo was the second column added, so it is index 1.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataFimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataHomologacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DataNecessidadeConfirmadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FkAlunoColumn() As TableSchema.TableColumn
			Get
				' FkAluno was the seventh column added (key, AnoLectivo, four dates, then
				' FkAluno), so it is index 6.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property ObseracoesAPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ObseracoesFAColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ObseracoesFCColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property EstadoColumn() As TableSchema.TableColumn
			Get
				' Estado follows the three Obseracoes columns at 7 to 9, so it is index 10.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property TemNecessidadesVisaoColumn() As TableSchema.TableColumn
			Get
				' The seven Boolean flags take indexes 11 to 17, in the order they were added.
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property TemNecessidadesAudicaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property TemNecessidadesMotoraColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property TemNecessidadesCognitivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property TemNecessidadesEmocionalPersonalidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property TemNecessidadesSaudeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property TemNecessidadesComunicacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property NecessidadeConfirmadaColumn() As TableSchema.TableColumn
			Get
				' NecessidadeConfirmada is the 19th column added, so it is index 18.
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property TemConcordanciaEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property MedidasAdoptarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property CondenadorIdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property RazoesNecessidadeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property DataConcordanciaEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorPropostaColumn() As TableSchema.TableColumn
			Get
				' FK_ProfessorProposta is the 25th column added, so it is index 24.
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property DataRelatorioMedidasAdoptarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property MedidasAdoptarElaboradoPorColumn() As TableSchema.TableColumn
			Get
				' The highest index, 26, corresponds to the 27th and last column added.
				Return Schema.Columns(26)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the keys passed to GetColumnValue and SetColumnValue. Each must equal
		''' the ColumnName set in GetTableSchema, for example Pk_ProcessoEE holds "PK_ProcessoEE".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure needs at least one instance member, and this field supplies it; the
			''' shared strings are what the rest of the class uses.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProcessoEE As String = "PK_ProcessoEE"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared DataFim As String = "DataFim"
			Public Shared DataHomologacao As String = "DataHomologacao"
			Public Shared DataInicio As String = "DataInicio"
			Public Shared DataNecessidadeConfirmada As String = "DataNecessidadeConfirmada"
			Public Shared FkAluno As String = "FkAluno"
			Public Shared ObseracoesAP As String = "ObseracoesAP"
			Public Shared ObseracoesFA As String = "ObseracoesFA"
			Public Shared ObseracoesFC As String = "ObseracoesFC"
			Public Shared Estado As String = "Estado"
			Public Shared TemNecessidadesVisao As String = "TemNecessidadesVisao"
			Public Shared TemNecessidadesAudicao As String = "TemNecessidadesAudicao"
			Public Shared TemNecessidadesMotora As String = "TemNecessidadesMotora"
			Public Shared TemNecessidadesCognitiva As String = "TemNecessidadesCognitiva"
			Public Shared TemNecessidadesEmocionalPersonalidade As String = "TemNecessidadesEmocionalPersonalidade"
			Public Shared TemNecessidadesSaude As String = "TemNecessidadesSaude"
			Public Shared TemNecessidadesComunicacional As String = "TemNecessidadesComunicacional"
			Public Shared NecessidadeConfirmada As String = "NecessidadeConfirmada"
			Public Shared TemConcordanciaEE As String = "TemConcordanciaEE"
			Public Shared MedidasAdoptar As String = "MedidasAdoptar"
			Public Shared CondenadorId As String = "CondenadorId"
			Public Shared RazoesNecessidade As String = "RazoesNecessidade"
			Public Shared DataConcordanciaEE As String = "DataConcordanciaEE"
			''' <summary>
			''' The field name is Fk_ProfessorProposta but its value keeps the stored spelling with
			''' upper-case FK, matching the schema column.
			''' </summary>
			Public Shared Fk_ProfessorProposta As String = "FK_ProfessorProposta"
			Public Shared DataRelatorioMedidasAdoptar As String = "DataRelatorioMedidasAdoptar"
			Public Shared MedidasAdoptarElaboradoPor As String = "MedidasAdoptarElaboradoPor"
		End Structure
#End Region
	End Class
End Namespace
