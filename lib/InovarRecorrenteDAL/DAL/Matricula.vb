Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Matricula table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Matricula
		Inherits ActiveRecord(Of Matricula)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the 19-column schema, applies SetDefaults and then flags the record as new. Any
		''' nullable column still NULL afterwards reads through the sentinel in its getter below: 0,
		''' False or 1900-01-01.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no default method is called and the record is only
		''' flagged as new; with True, ForceDefaults runs before MarkNew.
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
		''' For example, New Matricula(5) asks LoadByKey for the M_Matricula row with PK_Matricula
		''' 5, after the schema is built and SetDefaults has run.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' For example, New Matricula(Matricula.Columns.Fk_Aluno, 12) looks up by FK_Aluno = 12.
		''' The name passed must be a ColumnName from GetTableSchema, which the Columns strings
		''' mirror.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry used by every constructor and by Schema; the run-once check lives in
		''' GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lets shared code such as CreateQuery or the typed column accessors reach the table
		''' description before any Matricula has been constructed.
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
		''' Adds 19 columns once, and their order sets the indexes used below: PK 0, Aec 1,
		''' AlunoComNEE 2, DataMatricula 3, Despacho50_2005 4, EncarregadoEducacao 5,
		''' EscalaoAbonoFamilia 6, EscalaoAse 7, EscalaoEIniciativas 8, ExportarAlunoMISI 9,
		''' FK_Aluno 10, FK_ContratoME 11, ModifiedOn 12, NumeroOrdemTurma 13, ReduzTurma 14,
		''' TemComputador 15, TemInternet 16, TrabalhadorEstudante 17, UsaTransporte 18.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must match the one passed to AddSchema at the end of this
				' method.
				Dim schema As New TableSchema.Table("M_Matricula", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The only non-nullable column. It is auto-increment, so its value is expected
				' from the database, and Pk_Matricula reads it without a Nullable wrapper.
				Dim colvarPk_Matricula As New TableSchema.TableColumn(schema)
				colvarPk_Matricula.ColumnName = "PK_Matricula"
				colvarPk_Matricula.DataType = DbType.Int32
				colvarPk_Matricula.MaxLength = 0
				colvarPk_Matricula.AutoIncrement = True
				colvarPk_Matricula.IsNullable = False
				colvarPk_Matricula.IsPrimaryKey = True
				colvarPk_Matricula.IsForeignKey = False
				colvarPk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarPk_Matricula)

				' Every Boolean column is nullable, so the database can hold three states: True,
				' False and NULL. The Boolean properties report two of them, and only the matching
				' HasValue property reveals NULL.
				Dim colvarAec As New TableSchema.TableColumn(schema)
				colvarAec.ColumnName = "Aec"
				colvarAec.DataType = DbType.Boolean
				colvarAec.MaxLength = 0
				colvarAec.AutoIncrement = False
				colvarAec.IsNullable = True
				colvarAec.IsPrimaryKey = False
				colvarAec.IsForeignKey = False
				colvarAec.IsReadOnly = False
				schema.Columns.Add(colvarAec)

				Dim colvarAlunoComNEE As New TableSchema.TableColumn(schema)
				colvarAlunoComNEE.ColumnName = "AlunoComNEE"
				colvarAlunoComNEE.DataType = DbType.Boolean
				colvarAlunoComNEE.MaxLength = 0
				colvarAlunoComNEE.AutoIncrement = False
				colvarAlunoComNEE.IsNullable = True
				colvarAlunoComNEE.IsPrimaryKey = False
				colvarAlunoComNEE.IsForeignKey = False
				colvarAlunoComNEE.IsReadOnly = False
				schema.Columns.Add(colvarAlunoComNEE)

				Dim colvarDataMatricula As New TableSchema.TableColumn(schema)
				colvarDataMatricula.ColumnName = "DataMatricula"
				colvarDataMatricula.DataType = DbType.DateTime
				colvarDataMatricula.MaxLength = 0
				colvarDataMatricula.AutoIncrement = False
				colvarDataMatricula.IsNullable = True
				colvarDataMatricula.IsPrimaryKey = False
				colvarDataMatricula.IsForeignKey = False
				colvarDataMatricula.IsReadOnly = False
				schema.Columns.Add(colvarDataMatricula)

				' Despacho50_2005, EncarregadoEducacao, EscalaoAbonoFamilia and NumeroOrdemTurma
				' are nullable Int32 columns with no ForeignKeyTableName. Their getters read NULL
				' as 0.
				Dim colvarDespacho50_2005 As New TableSchema.TableColumn(schema)
				colvarDespacho50_2005.ColumnName = "Despacho50_2005"
				colvarDespacho50_2005.DataType = DbType.Int32
				colvarDespacho50_2005.MaxLength = 0
				colvarDespacho50_2005.AutoIncrement = False
				colvarDespacho50_2005.IsNullable = True
				colvarDespacho50_2005.IsPrimaryKey = False
				colvarDespacho50_2005.IsForeignKey = False
				colvarDespacho50_2005.IsReadOnly = False
				schema.Columns.Add(colvarDespacho50_2005)

				Dim colvarEncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarEncarregadoEducacao.ColumnName = "EncarregadoEducacao"
				colvarEncarregadoEducacao.DataType = DbType.Int32
				colvarEncarregadoEducacao.MaxLength = 0
				colvarEncarregadoEducacao.AutoIncrement = False
				colvarEncarregadoEducacao.IsNullable = True
				colvarEncarregadoEducacao.IsPrimaryKey = False
				colvarEncarregadoEducacao.IsForeignKey = False
				colvarEncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarEncarregadoEducacao)

				Dim colvarEscalaoAbonoFamilia As New TableSchema.TableColumn(schema)
				colvarEscalaoAbonoFamilia.ColumnName = "EscalaoAbonoFamilia"
				colvarEscalaoAbonoFamilia.DataType = DbType.Int32
				colvarEscalaoAbonoFamilia.MaxLength = 0
				colvarEscalaoAbonoFamilia.AutoIncrement = False
				colvarEscalaoAbonoFamilia.IsNullable = True
				colvarEscalaoAbonoFamilia.IsPrimaryKey = False
				colvarEscalaoAbonoFamilia.IsForeignKey = False
				colvarEscalaoAbonoFamilia.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoAbonoFamilia)

				' EscalaoAse, EscalaoEIniciativas and ReduzTurma are String columns with MaxLength
				' 0. Unlike the numeric and Boolean columns, they get no HasValue companion
				' property.
				Dim colvarEscalaoAse As New TableSchema.TableColumn(schema)
				colvarEscalaoAse.ColumnName = "EscalaoAse"
				colvarEscalaoAse.DataType = DbType.String
				colvarEscalaoAse.MaxLength = 0
				colvarEscalaoAse.AutoIncrement = False
				colvarEscalaoAse.IsNullable = True
				colvarEscalaoAse.IsPrimaryKey = False
				colvarEscalaoAse.IsForeignKey = False
				colvarEscalaoAse.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoAse)

				Dim colvarEscalaoEIniciativas As New TableSchema.TableColumn(schema)
				colvarEscalaoEIniciativas.ColumnName = "EscalaoEIniciativas"
				colvarEscalaoEIniciativas.DataType = DbType.String
				colvarEscalaoEIniciativas.MaxLength = 0
				colvarEscalaoEIniciativas.AutoIncrement = False
				colvarEscalaoEIniciativas.IsNullable = True
				colvarEscalaoEIniciativas.IsPrimaryKey = False
				colvarEscalaoEIniciativas.IsForeignKey = False
				colvarEscalaoEIniciativas.IsReadOnly = False
				schema.Columns.Add(colvarEscalaoEIniciativas)

				Dim colvarExportarAlunoMISI As New TableSchema.TableColumn(schema)
				colvarExportarAlunoMISI.ColumnName = "ExportarAlunoMISI"
				colvarExportarAlunoMISI.DataType = DbType.Boolean
				colvarExportarAlunoMISI.MaxLength = 0
				colvarExportarAlunoMISI.AutoIncrement = False
				colvarExportarAlunoMISI.IsNullable = True
				colvarExportarAlunoMISI.IsPrimaryKey = False
				colvarExportarAlunoMISI.IsForeignKey = False
				colvarExportarAlunoMISI.IsReadOnly = False
				schema.Columns.Add(colvarExportarAlunoMISI)

				' FK_Aluno points at M_Aluno and FK_ContratoME at M_ContratoME. M_Matricula is
				' itself the target of FK_Matricula in the LinhaMatricula class.
				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = True
				colvarFk_Aluno.IsReadOnly = False
				colvarFk_Aluno.ForeignKeyTableName = "M_Aluno"
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarFk_ContratoME As New TableSchema.TableColumn(schema)
				colvarFk_ContratoME.ColumnName = "FK_ContratoME"
				colvarFk_ContratoME.DataType = DbType.Int32
				colvarFk_ContratoME.MaxLength = 0
				colvarFk_ContratoME.AutoIncrement = False
				colvarFk_ContratoME.IsNullable = True
				colvarFk_ContratoME.IsPrimaryKey = False
				colvarFk_ContratoME.IsForeignKey = True
				colvarFk_ContratoME.IsReadOnly = False
				colvarFk_ContratoME.ForeignKeyTableName = "M_ContratoME"
				schema.Columns.Add(colvarFk_ContratoME)

				' Nullable DateTime whose getter uses the same 1900-01-01 sentinel as
				' DataMatricula.
				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				Dim colvarNumeroOrdemTurma As New TableSchema.TableColumn(schema)
				colvarNumeroOrdemTurma.ColumnName = "NumeroOrdemTurma"
				colvarNumeroOrdemTurma.DataType = DbType.Int32
				colvarNumeroOrdemTurma.MaxLength = 0
				colvarNumeroOrdemTurma.AutoIncrement = False
				colvarNumeroOrdemTurma.IsNullable = True
				colvarNumeroOrdemTurma.IsPrimaryKey = False
				colvarNumeroOrdemTurma.IsForeignKey = False
				colvarNumeroOrdemTurma.IsReadOnly = False
				schema.Columns.Add(colvarNumeroOrdemTurma)

				Dim colvarReduzTurma As New TableSchema.TableColumn(schema)
				colvarReduzTurma.ColumnName = "ReduzTurma"
				colvarReduzTurma.DataType = DbType.String
				colvarReduzTurma.MaxLength = 0
				colvarReduzTurma.AutoIncrement = False
				colvarReduzTurma.IsNullable = True
				colvarReduzTurma.IsPrimaryKey = False
				colvarReduzTurma.IsForeignKey = False
				colvarReduzTurma.IsReadOnly = False
				schema.Columns.Add(colvarReduzTurma)

				Dim colvarTemComputador As New TableSchema.TableColumn(schema)
				colvarTemComputador.ColumnName = "TemComputador"
				colvarTemComputador.DataType = DbType.Boolean
				colvarTemComputador.MaxLength = 0
				colvarTemComputador.AutoIncrement = False
				colvarTemComputador.IsNullable = True
				colvarTemComputador.IsPrimaryKey = False
				colvarTemComputador.IsForeignKey = False
				colvarTemComputador.IsReadOnly = False
				schema.Columns.Add(colvarTemComputador)

				Dim colvarTemInternet As New TableSchema.TableColumn(schema)
				colvarTemInternet.ColumnName = "TemInternet"
				colvarTemInternet.DataType = DbType.Boolean
				colvarTemInternet.MaxLength = 0
				colvarTemInternet.AutoIncrement = False
				colvarTemInternet.IsNullable = True
				colvarTemInternet.IsPrimaryKey = False
				colvarTemInternet.IsForeignKey = False
				colvarTemInternet.IsReadOnly = False
				schema.Columns.Add(colvarTemInternet)

				Dim colvarTrabalhadorEstudante As New TableSchema.TableColumn(schema)
				colvarTrabalhadorEstudante.ColumnName = "TrabalhadorEstudante"
				colvarTrabalhadorEstudante.DataType = DbType.Boolean
				colvarTrabalhadorEstudante.MaxLength = 0
				colvarTrabalhadorEstudante.AutoIncrement = False
				colvarTrabalhadorEstudante.IsNullable = True
				colvarTrabalhadorEstudante.IsPrimaryKey = False
				colvarTrabalhadorEstudante.IsForeignKey = False
				colvarTrabalhadorEstudante.IsReadOnly = False
				schema.Columns.Add(colvarTrabalhadorEstudante)

				Dim colvarUsaTransporte As New TableSchema.TableColumn(schema)
				colvarUsaTransporte.ColumnName = "UsaTransporte"
				colvarUsaTransporte.DataType = DbType.Boolean
				colvarUsaTransporte.MaxLength = 0
				colvarUsaTransporte.AutoIncrement = False
				colvarUsaTransporte.IsNullable = True
				colvarUsaTransporte.IsPrimaryKey = False
				colvarUsaTransporte.IsForeignKey = False
				colvarUsaTransporte.IsReadOnly = False
				schema.Columns.Add(colvarUsaTransporte)

				' Setting BaseSchema makes the Is Nothing check in Schema pass from here on.
				' AddSchema registers the same table object with the provider under "M_Matricula".
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("M_Matricula", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a fresh Query bound to Schema, which builds the schema if no instance
		''' has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the schema declares the key not nullable. Until a saved
		''' or loaded row fills it, there is no database value behind it.
		''' </summary>
		<XmlAttribute("Pk_Matricula")> _
		Public Property Pk_Matricula() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Matricula)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. For example, a row with Aec NULL reports False here and False from
		''' AecHasValue, while a stored False reports False and True. The setter passes a plain
		''' Boolean, so it cannot produce NULL.
		''' </summary>
		<XmlAttribute("Aec")> _
		Public Property Aec() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Aec)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Aec, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AecHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Aec) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' HasValue setter pattern used for every Boolean column. False stores NULL; True
				' stores False only if the column is NULL. A column already holding True or False
				' is left alone, so AecHasValue = True never flips a stored True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Aec)
				If Not value Then
					SetColumnValue(Columns.Aec, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Aec, False)
				End If
			End Set
		End Property

		''' <summary>
		''' XmlSerializer reads through this getter, and the HasValue properties are XmlIgnore. A
		''' NULL AlunoComNEE therefore appears as false in XML, and reading that XML back through
		''' the setter stores False, not NULL.
		''' </summary>
		<XmlAttribute("AlunoComNEE")> _
		Public Property AlunoComNEE() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComNEE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoComNEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AlunoComNEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComNEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoComNEE)
				If Not value Then
					SetColumnValue(Columns.AlunoComNEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoComNEE, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 1900-01-01. To tell a missing date from a real 1900-01-01, check
		''' DataMatriculaHasValue rather than comparing with that date.
		''' </summary>
		<XmlAttribute("DataMatricula")> _
		Public Property DataMatricula() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with DataMatricula NULL, setting True stores 1900-01-01. With a stored
				' date, setting True keeps it, while setting False clears it and the getter falls
				' back to 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataMatricula)
				If Not value Then
					SetColumnValue(Columns.DataMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataMatricula, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Plain Int32 column read through the 0 sentinel. A stored 0 and NULL both read as 0 here.
		''' </summary>
		<XmlAttribute("Despacho50_2005")> _
		Public Property Despacho50_2005() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Despacho50_2005)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Despacho50_2005, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Despacho50_2005HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Despacho50_2005) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores NULL. Setting True stores 0 only when the column is NULL,
				' so an existing value such as 3 survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Despacho50_2005)
				If Not value Then
					SetColumnValue(Columns.Despacho50_2005, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Despacho50_2005, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 rule as the other Int32 columns. Setting this property to 0 stores a
		''' non-NULL 0, which EncarregadoEducacaoHasValue then reports as True.
		''' </summary>
		<XmlAttribute("EncarregadoEducacao")> _
		Public Property EncarregadoEducacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EncarregadoEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EncarregadoEducacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EncarregadoEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EncarregadoEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EncarregadoEducacao)
				If Not value Then
					SetColumnValue(Columns.EncarregadoEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EncarregadoEducacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Clearing the column back to NULL is done only through
		''' EscalaoAbonoFamiliaHasValue = False, because the setter passes a plain Integer.
		''' </summary>
		<XmlAttribute("EscalaoAbonoFamilia")> _
		Public Property EscalaoAbonoFamilia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EscalaoAbonoFamilia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property EscalaoAbonoFamiliaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EscalaoAbonoFamilia)
				If Not value Then
					SetColumnValue(Columns.EscalaoAbonoFamilia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EscalaoAbonoFamilia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returned exactly as GetColumnValue gives it, with no sentinel and no HasValue pair. How
		''' a NULL appears here therefore depends on GetColumnValue for String, not on code in this
		''' class.
		''' </summary>
		<XmlAttribute("EscalaoAse")> _
		Public Property EscalaoAse() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoAse)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoAse, value)
			End Set
		End Property

		''' <summary>
		''' Same pass-through as EscalaoAse: no sentinel substitution, and the setter forwards
		''' whatever String it receives.
		''' </summary>
		<XmlAttribute("EscalaoEIniciativas")> _
		Public Property EscalaoEIniciativas() As String
			Get
				Return GetColumnValue(Of String)(Columns.EscalaoEIniciativas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EscalaoEIniciativas, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. Because XML carries only this value property, a NULL
		''' ExportarAlunoMISI serializes as false.
		''' </summary>
		<XmlAttribute("ExportarAlunoMISI")> _
		Public Property ExportarAlunoMISI() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarAlunoMISI)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExportarAlunoMISI, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ExportarAlunoMISIHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarAlunoMISI) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExportarAlunoMISI)
				If Not value Then
					SetColumnValue(Columns.ExportarAlunoMISI, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExportarAlunoMISI, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key to M_Aluno, with NULL read as 0. A caller checking for "no student" must use
		''' Fk_AlunoHasValue, since 0 could also be a stored value.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key to M_ContratoME, following the same NULL-to-0 mapping. Assigning a key
		''' through this setter makes Fk_ContratoMEHasValue True.
		''' </summary>
		<XmlAttribute("Fk_ContratoME")> _
		Public Property Fk_ContratoME() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContratoME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ContratoME, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ContratoMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContratoME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ContratoME)
				If Not value Then
					SetColumnValue(Columns.Fk_ContratoME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ContratoME, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 1900-01-01. ModifiedOnHasValue = True on a NULL column stores exactly that
		''' date.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Int32 read through the 0 sentinel. For example, NULL and a stored 0 both read as 0, and
		''' only NumeroOrdemTurmaHasValue differs: False versus True.
		''' </summary>
		<XmlAttribute("NumeroOrdemTurma")> _
		Public Property NumeroOrdemTurma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdemTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroOrdemTurma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroOrdemTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdemTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroOrdemTurma)
				If Not value Then
					SetColumnValue(Columns.NumeroOrdemTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroOrdemTurma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Pass-through String like EscalaoAse: no default is substituted, and no HasValue property
		''' exists for it.
		''' </summary>
		<XmlAttribute("ReduzTurma")> _
		Public Property ReduzTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.ReduzTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ReduzTurma, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. Setting TemComputadorHasValue = False afterwards clears a stored
		''' True, and the getter then reports False.
		''' </summary>
		<XmlAttribute("TemComputador")> _
		Public Property TemComputador() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemComputador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemComputadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador)
				If Not value Then
					SetColumnValue(Columns.TemComputador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemComputador, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same tri-state storage read as two states; TemInternetHasValue distinguishes NULL from a
		''' stored False.
		''' </summary>
		<XmlAttribute("TemInternet")> _
		Public Property TemInternet() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemInternet, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemInternetHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet)
				If Not value Then
					SetColumnValue(Columns.TemInternet, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemInternet, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, and the setter passes a plain Boolean, so it cannot store NULL.
		''' </summary>
		<XmlAttribute("TrabalhadorEstudante")> _
		Public Property TrabalhadorEstudante() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TrabalhadorEstudante)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TrabalhadorEstudante, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TrabalhadorEstudanteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TrabalhadorEstudante) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TrabalhadorEstudante)
				If Not value Then
					SetColumnValue(Columns.TrabalhadorEstudante, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TrabalhadorEstudante, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Last of the Boolean columns, and the last one added in GetTableSchema, at index 18. NULL
		''' reads as False.
		''' </summary>
		<XmlAttribute("UsaTransporte")> _
		Public Property UsaTransporte() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaTransporte)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaTransporte, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaTransporteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaTransporte) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Example: with UsaTransporte NULL, setting True stores False. With a stored True,
				' setting True leaves True in place, and setting False stores NULL, which then
				' reads as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaTransporte)
				If Not value Then
					SetColumnValue(Columns.UsaTransporte, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaTransporte, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor returns the column at a fixed position in Schema.Columns, so it depends on
		''' the Add order in GetTableSchema. Moving one Add there makes these return the wrong
		''' column rather than fail.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AecColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AlunoComNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is Despacho50_2005 because it is the fifth column added, after PK, Aec,
		''' AlunoComNEE and DataMatricula.
		''' </summary>
		Public Shared ReadOnly Property Despacho50_2005Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property EncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoAbonoFamiliaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7: the first String column, added after the three Int32 columns at 4 to 6.
		''' </summary>
		Public Shared ReadOnly Property EscalaoAseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoEIniciativasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property ExportarAlunoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10, right after ExportarAlunoMISI at 9. FK_ContratoME follows at 11.
		''' </summary>
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ContratoMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12, the thirteenth column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroOrdemTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property ReduzTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property TemComputadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property TemInternetColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property TrabalhadorEstudanteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18 is the highest, since 19 columns are added. Any new column appended to
		''' GetTableSchema would take index 19.
		''' </summary>
		Public Shared ReadOnly Property UsaTransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are the keys passed to GetColumnValue and SetColumnValue by every property
		''' above. Each must match a ColumnName from GetTableSchema, or the property reads and
		''' writes a column name the schema does not contain.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present only because a structure must declare an instance member, which Shared
			''' fields do not satisfy.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Matricula As String = "PK_Matricula"
			Public Shared Aec As String = "Aec"
			Public Shared AlunoComNEE As String = "AlunoComNEE"
			Public Shared DataMatricula As String = "DataMatricula"
			Public Shared Despacho50_2005 As String = "Despacho50_2005"
			Public Shared EncarregadoEducacao As String = "EncarregadoEducacao"
			Public Shared EscalaoAbonoFamilia As String = "EscalaoAbonoFamilia"
			Public Shared EscalaoAse As String = "EscalaoAse"
			Public Shared EscalaoEIniciativas As String = "EscalaoEIniciativas"
			Public Shared ExportarAlunoMISI As String = "ExportarAlunoMISI"
			''' <summary>
			''' Upper-case "FK_" here, matching the schema, while the field and property names use
			''' Fk_.
			''' </summary>
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_ContratoME As String = "FK_ContratoME"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NumeroOrdemTurma As String = "NumeroOrdemTurma"
			Public Shared ReduzTurma As String = "ReduzTurma"
			Public Shared TemComputador As String = "TemComputador"
			Public Shared TemInternet As String = "TemInternet"
			Public Shared TrabalhadorEstudante As String = "TrabalhadorEstudante"
			Public Shared UsaTransporte As String = "UsaTransporte"
		End Structure
#End Region
	End Class
End Namespace
