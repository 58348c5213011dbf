Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the RegBioAccaoFormacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RegBioAccaoFormacao
		Inherits ActiveRecord(Of RegBioAccaoFormacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema, applies inherited defaults, then calls MarkNew so the next
		''' save inserts a new RegBioAccaoFormacao row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Never calls SetDefaults. False applies no defaults at all, and True applies the
		''' inherited ForceDefaults. The record is marked new either way.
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
		''' Loads the row whose PK_RegBioAccaoFormacao equals keyID. The schema must exist first,
		''' which SetSQLProps guarantees.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName must be a database column name, such as Columns.Fk_Pessoal ("FK_Pessoal"),
		''' not a property name; the two differ in case for the key columns.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' This is the single entry point to the guarded schema build, shared by every constructor
		''' and by the Schema property.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds on demand while BaseSchema is Nothing, so shared members like CreateQuery and the
		''' typed column accessors can be used before any instance exists.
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
		''' Runs its body only while IsSchemaInitialized is false. Fifteen columns are added in a
		''' fixed order, and that order is the index scheme used by the typed accessors: Ano is 0,
		''' FK_Pessoal 1, Formacao 2, the primary key 3 and OrigemRegistoIGEFE 14. Because the key
		''' sits in the middle, inserting a column before it would shift the key accessor as well as
		''' every column after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name must resolve to a configured SubSonic provider, and it must
				' match the one used for AddSchema at the end of this method.
				Dim schema As New TableSchema.Table("RegBioAccaoFormacao", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarAno As New TableSchema.TableColumn(schema)
				colvarAno.ColumnName = "Ano"
				colvarAno.DataType = DbType.Int32
				colvarAno.MaxLength = 0
				colvarAno.AutoIncrement = False
				colvarAno.IsNullable = True
				colvarAno.IsPrimaryKey = False
				colvarAno.IsForeignKey = False
				colvarAno.IsReadOnly = False
				schema.Columns.Add(colvarAno)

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

				Dim colvarFormacao As New TableSchema.TableColumn(schema)
				colvarFormacao.ColumnName = "Formacao"
				colvarFormacao.DataType = DbType.String
				colvarFormacao.MaxLength = 0
				colvarFormacao.AutoIncrement = False
				colvarFormacao.IsNullable = True
				colvarFormacao.IsPrimaryKey = False
				colvarFormacao.IsForeignKey = False
				colvarFormacao.IsReadOnly = False
				schema.Columns.Add(colvarFormacao)

				' The primary key is the fourth column added. It is auto-increment and
				' non-nullable, so the database assigns its value on insert, and LoadByKey matches
				' against it.
				Dim colvarPk_RegBioAccaoFormacao As New TableSchema.TableColumn(schema)
				colvarPk_RegBioAccaoFormacao.ColumnName = "PK_RegBioAccaoFormacao"
				colvarPk_RegBioAccaoFormacao.DataType = DbType.Int32
				colvarPk_RegBioAccaoFormacao.MaxLength = 0
				colvarPk_RegBioAccaoFormacao.AutoIncrement = True
				colvarPk_RegBioAccaoFormacao.IsNullable = False
				colvarPk_RegBioAccaoFormacao.IsPrimaryKey = True
				colvarPk_RegBioAccaoFormacao.IsForeignKey = False
				colvarPk_RegBioAccaoFormacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_RegBioAccaoFormacao)

				' InicioFormacao and TermoFormacao are nullable DateTime columns. Their properties
				' substitute a fixed sentinel date for null rather than returning Nothing.
				Dim colvarInicioFormacao As New TableSchema.TableColumn(schema)
				colvarInicioFormacao.ColumnName = "InicioFormacao"
				colvarInicioFormacao.DataType = DbType.DateTime
				colvarInicioFormacao.MaxLength = 0
				colvarInicioFormacao.AutoIncrement = False
				colvarInicioFormacao.IsNullable = True
				colvarInicioFormacao.IsPrimaryKey = False
				colvarInicioFormacao.IsForeignKey = False
				colvarInicioFormacao.IsReadOnly = False
				schema.Columns.Add(colvarInicioFormacao)

				Dim colvarInstituicaoFormacao As New TableSchema.TableColumn(schema)
				colvarInstituicaoFormacao.ColumnName = "InstituicaoFormacao"
				colvarInstituicaoFormacao.DataType = DbType.String
				colvarInstituicaoFormacao.MaxLength = 0
				colvarInstituicaoFormacao.AutoIncrement = False
				colvarInstituicaoFormacao.IsNullable = True
				colvarInstituicaoFormacao.IsPrimaryKey = False
				colvarInstituicaoFormacao.IsForeignKey = False
				colvarInstituicaoFormacao.IsReadOnly = False
				schema.Columns.Add(colvarInstituicaoFormacao)

				Dim colvarTermoFormacao As New TableSchema.TableColumn(schema)
				colvarTermoFormacao.ColumnName = "TermoFormacao"
				colvarTermoFormacao.DataType = DbType.DateTime
				colvarTermoFormacao.MaxLength = 0
				colvarTermoFormacao.AutoIncrement = False
				colvarTermoFormacao.IsNullable = True
				colvarTermoFormacao.IsPrimaryKey = False
				colvarTermoFormacao.IsForeignKey = False
				colvarTermoFormacao.IsReadOnly = False
				schema.Columns.Add(colvarTermoFormacao)

				' Horas, HorasPorUtilizar and Creditos are nullable Double columns whose
				' properties read null as 0.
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

				Dim colvarHorasPorUtilizar As New TableSchema.TableColumn(schema)
				colvarHorasPorUtilizar.ColumnName = "HorasPorUtilizar"
				colvarHorasPorUtilizar.DataType = DbType.Double
				colvarHorasPorUtilizar.MaxLength = 0
				colvarHorasPorUtilizar.AutoIncrement = False
				colvarHorasPorUtilizar.IsNullable = True
				colvarHorasPorUtilizar.IsPrimaryKey = False
				colvarHorasPorUtilizar.IsForeignKey = False
				colvarHorasPorUtilizar.IsReadOnly = False
				schema.Columns.Add(colvarHorasPorUtilizar)

				Dim colvarCreditos As New TableSchema.TableColumn(schema)
				colvarCreditos.ColumnName = "Creditos"
				colvarCreditos.DataType = DbType.Double
				colvarCreditos.MaxLength = 0
				colvarCreditos.AutoIncrement = False
				colvarCreditos.IsNullable = True
				colvarCreditos.IsPrimaryKey = False
				colvarCreditos.IsForeignKey = False
				colvarCreditos.IsReadOnly = False
				schema.Columns.Add(colvarCreditos)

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

				Dim colvarClassificacao As New TableSchema.TableColumn(schema)
				colvarClassificacao.ColumnName = "Classificacao"
				colvarClassificacao.DataType = DbType.String
				colvarClassificacao.MaxLength = 0
				colvarClassificacao.AutoIncrement = False
				colvarClassificacao.IsNullable = True
				colvarClassificacao.IsPrimaryKey = False
				colvarClassificacao.IsForeignKey = False
				colvarClassificacao.IsReadOnly = False
				schema.Columns.Add(colvarClassificacao)

				' This and the two Boolean columns that follow are nullable, so each has a
				' HasValue companion and reads null as False.
				Dim colvarCumpreArtigo_8 As New TableSchema.TableColumn(schema)
				colvarCumpreArtigo_8.ColumnName = "CumpreArtigo_8"
				colvarCumpreArtigo_8.DataType = DbType.Boolean
				colvarCumpreArtigo_8.MaxLength = 0
				colvarCumpreArtigo_8.AutoIncrement = False
				colvarCumpreArtigo_8.IsNullable = True
				colvarCumpreArtigo_8.IsPrimaryKey = False
				colvarCumpreArtigo_8.IsForeignKey = False
				colvarCumpreArtigo_8.IsReadOnly = False
				schema.Columns.Add(colvarCumpreArtigo_8)

				Dim colvarCumpreArtigo_9 As New TableSchema.TableColumn(schema)
				colvarCumpreArtigo_9.ColumnName = "CumpreArtigo_9"
				colvarCumpreArtigo_9.DataType = DbType.Boolean
				colvarCumpreArtigo_9.MaxLength = 0
				colvarCumpreArtigo_9.AutoIncrement = False
				colvarCumpreArtigo_9.IsNullable = True
				colvarCumpreArtigo_9.IsPrimaryKey = False
				colvarCumpreArtigo_9.IsForeignKey = False
				colvarCumpreArtigo_9.IsReadOnly = False
				schema.Columns.Add(colvarCumpreArtigo_9)

				Dim colvarOrigemRegistoIGEFE As New TableSchema.TableColumn(schema)
				colvarOrigemRegistoIGEFE.ColumnName = "OrigemRegistoIGEFE"
				colvarOrigemRegistoIGEFE.DataType = DbType.Boolean
				colvarOrigemRegistoIGEFE.MaxLength = 0
				colvarOrigemRegistoIGEFE.AutoIncrement = False
				colvarOrigemRegistoIGEFE.IsNullable = True
				colvarOrigemRegistoIGEFE.IsPrimaryKey = False
				colvarOrigemRegistoIGEFE.IsForeignKey = False
				colvarOrigemRegistoIGEFE.IsReadOnly = False
				schema.Columns.Add(colvarOrigemRegistoIGEFE)

				' From here the Schema property returns this definition, and AddSchema registers
				' it with the provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("RegBioAccaoFormacao", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, not BaseSchema, so the table is built before the Query object is
		''' created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Ano")> _
		Public Property Ano() As Integer
			Get
				' A null year reads as 0, and AnoHasValue distinguishes a missing year from a
				' stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always stores a non-null value; only setting AnoHasValue to False can return the
				' column to null.
				SetColumnValue(Columns.Ano, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML serialization, as every HasValue property here is, so the XML carries
		''' only the value attributes.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Reads the current value first, so setting True leaves an existing year untouched
				' and writes 0 only when the column is null. Setting False always writes Nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ano)
				If Not value Then
					SetColumnValue(Columns.Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Pessoal")> _
		Public Property Fk_Pessoal() As Integer
			Get
				' Null reads as 0, so a row with no FK_Pessoal value and one storing 0 look
				' identical here. Check Fk_PessoalHasValue to tell them apart.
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

		<XmlAttribute("Formacao")> _
		Public Property Formacao() As String
			Get
				' Passed through as GetColumnValue returns it. No substitute is applied for null,
				' unlike the numeric, date and Boolean properties.
				Return GetColumnValue(Of String)(Columns.Formacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Formacao, value)
			End Set
		End Property

		<XmlAttribute("Pk_RegBioAccaoFormacao")> _
		Public Property Pk_RegBioAccaoFormacao() As Integer
			Get
				' Plain Integer read with no null check, consistent with the non-nullable key
				' declaration.
				Return GetColumnValue(Of Integer)(Columns.Pk_RegBioAccaoFormacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RegBioAccaoFormacao, value)
			End Set
		End Property

		<XmlAttribute("InicioFormacao")> _
		Public Property InicioFormacao() As DateTime
			Get
				' A null start date is returned as the fixed sentinel built in the next branch,
				' not as Nothing. Callers comparing dates must check InicioFormacaoHasValue or
				' test for that sentinel explicitly.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioFormacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime, including the sentinel itself, is stored as a real value, after
				' which InicioFormacaoHasValue reports True.
				SetColumnValue(Columns.InicioFormacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property InicioFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores the same sentinel date the getter returns.
				' The getter therefore reads the same value as before, but InicioFormacaoHasValue
				' now reports True and the sentinel becomes a stored column value.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.InicioFormacao)
				If Not value Then
					SetColumnValue(Columns.InicioFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.InicioFormacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("InstituicaoFormacao")> _
		Public Property InstituicaoFormacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.InstituicaoFormacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.InstituicaoFormacao, value)
			End Set
		End Property

		<XmlAttribute("TermoFormacao")> _
		Public Property TermoFormacao() As DateTime
			Get
				' Uses the same sentinel substitution as InicioFormacao. A row with both dates
				' null therefore reads as a zero-length span, with the start equal to the end.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoFormacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.TermoFormacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TermoFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Works like InicioFormacaoHasValue: False writes Nothing, True on a null column
				' writes the sentinel date, and True on a stored date changes nothing.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.TermoFormacao)
				If Not value Then
					SetColumnValue(Columns.TermoFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TermoFormacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Horas")> _
		Public Property Horas() As Double
			Get
				' Null reads as 0.0, so any arithmetic over Horas, for example Horas minus
				' HorasPorUtilizar, treats a missing value as zero. Check HorasHasValue where that
				' matters.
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

		<XmlIgnore()> _
		Public Property HorasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Horas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column writes 0. Horas still reads 0.0 afterwards, but
				' HorasHasValue reports True.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Horas)
				If Not value Then
					SetColumnValue(Columns.Horas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Horas, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HorasPorUtilizar")> _
		Public Property HorasPorUtilizar() As Double
			Get
				' Null reads as 0.0, the same as a stored zero; HorasPorUtilizarHasValue tells
				' them apart.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasPorUtilizar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.HorasPorUtilizar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasPorUtilizarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.HorasPorUtilizar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.HorasPorUtilizar)
				If Not value Then
					SetColumnValue(Columns.HorasPorUtilizar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasPorUtilizar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Creditos")> _
		Public Property Creditos() As Double
			Get
				' Same null-to-0.0 mapping as Horas and HorasPorUtilizar.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Creditos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Creditos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreditosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Creditos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing. True writes 0 only when the column is currently null, so a
				' stored 2.5 stays 2.5.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Creditos)
				If Not value Then
					SetColumnValue(Columns.Creditos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Creditos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				' Observacoes, like Classificacao, is passed through unchanged with no null
				' substitute and has no HasValue companion.
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		<XmlAttribute("Classificacao")> _
		Public Property Classificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Classificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Classificacao, value)
			End Set
		End Property

		<XmlAttribute("CumpreArtigo_8")> _
		Public Property CumpreArtigo_8() As Boolean
			Get
				' A null reads as False, so an unknown value and an explicit False look the same
				' here; only CumpreArtigo_8HasValue separates them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CumpreArtigo_8)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Stores the Boolean directly. Through this setter the column can never become
				' null; only setting CumpreArtigo_8HasValue to False does that.
				SetColumnValue(Columns.CumpreArtigo_8, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CumpreArtigo_8HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CumpreArtigo_8) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column writes False. CumpreArtigo_8 still reads False,
				' while CumpreArtigo_8HasValue becomes True; this setter never sets the flag
				' itself to True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CumpreArtigo_8)
				If Not value Then
					SetColumnValue(Columns.CumpreArtigo_8, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CumpreArtigo_8, False)
				End If
			End Set
		End Property

		<XmlAttribute("CumpreArtigo_9")> _
		Public Property CumpreArtigo_9() As Boolean
			Get
				' Same null-to-False mapping as CumpreArtigo_8.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CumpreArtigo_9)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.CumpreArtigo_9, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CumpreArtigo_9HasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.CumpreArtigo_9) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.CumpreArtigo_9)
				If Not value Then
					SetColumnValue(Columns.CumpreArtigo_9, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CumpreArtigo_9, False)
				End If
			End Set
		End Property

		<XmlAttribute("OrigemRegistoIGEFE")> _
		Public Property OrigemRegistoIGEFE() As Boolean
			Get
				' Null reads as False, which cannot be told apart from a stored False without
				' OrigemRegistoIGEFEHasValue.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrigemRegistoIGEFE)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.OrigemRegistoIGEFE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrigemRegistoIGEFEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.OrigemRegistoIGEFE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing. True writes False only when the column is null, and
				' otherwise keeps the stored flag.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrigemRegistoIGEFE)
				If Not value Then
					SetColumnValue(Columns.OrigemRegistoIGEFE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrigemRegistoIGEFE, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 matches the first Add in GetTableSchema, and each accessor below hard-codes its
		''' position the same way.
		''' </summary>
		Public Shared ReadOnly Property AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_PessoalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3, because the primary key is the fourth column added, not the first.
		''' </summary>
		Public Shared ReadOnly Property Pk_RegBioAccaoFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property InicioFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property InstituicaoFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TermoFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property HorasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property HorasPorUtilizarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property CreditosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ClassificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property CumpreArtigo_8Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property CumpreArtigo_9Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14, the last of the fifteen columns added.
		''' </summary>
		Public Shared ReadOnly Property OrigemRegistoIGEFEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the database column names used by every getter and setter above. They must
		''' equal the ColumnName strings in GetTableSchema, which spell the key columns "FK_" and
		''' "PK_" while the properties and XML attributes use "Fk_" and "Pk_". Removing x would not
		''' compile, because a VB Structure needs at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Ano As String = "Ano"
			Public Shared Fk_Pessoal As String = "FK_Pessoal"
			Public Shared Formacao As String = "Formacao"
			Public Shared Pk_RegBioAccaoFormacao As String = "PK_RegBioAccaoFormacao"
			Public Shared InicioFormacao As String = "InicioFormacao"
			Public Shared InstituicaoFormacao As String = "InstituicaoFormacao"
			Public Shared TermoFormacao As String = "TermoFormacao"
			Public Shared Horas As String = "Horas"
			Public Shared HorasPorUtilizar As String = "HorasPorUtilizar"
			Public Shared Creditos As String = "Creditos"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared Classificacao As String = "Classificacao"
			Public Shared CumpreArtigo_8 As String = "CumpreArtigo_8"
			Public Shared CumpreArtigo_9 As String = "CumpreArtigo_9"
			Public Shared OrigemRegistoIGEFE As String = "OrigemRegistoIGEFE"
		End Structure
#End Region
	End Class
End Namespace
