Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Configuracao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Configuracao
		Inherits ActiveRecord(Of Configuracao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Blank record: the schema is ensured first, then defaults are applied, and MarkNew flags
		''' the instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Blank record without InitSetDefaults. ForceDefaults applies only when
		''' useDatabaseDefaults is True, while MarkNew always runs.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column constructors so defaults are applied in one
		''' place.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row with primary key keyID. No MarkNew here, so the instance is treated as an
		''' existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column match. Pass one of the Columns strings as columnName so the
		''' name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called ahead of any column work. After the first build it is a no-op, because
		''' GetTableSchema checks IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use when BaseSchema is Nothing. Shared callers such as
		''' CreateQuery therefore never see an empty schema.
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
		''' Builds the eight-column description once per type. Column order here fixes the indexes 0
		''' to 7 used by the typed column properties, so any added or moved column must be matched
		''' there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Configuracao", TableType.Table, DataService.GetInstance("SubSonicProviderInovarRecorrente"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key: not nullable and filled by the database, which is why
				' Pk_Configuracao has no HasValue companion.
				Dim colvarPk_Configuracao As New TableSchema.TableColumn(schema)
				colvarPk_Configuracao.ColumnName = "PK_Configuracao"
				colvarPk_Configuracao.DataType = DbType.Int32
				colvarPk_Configuracao.MaxLength = 0
				colvarPk_Configuracao.AutoIncrement = True
				colvarPk_Configuracao.IsNullable = False
				colvarPk_Configuracao.IsPrimaryKey = True
				colvarPk_Configuracao.IsForeignKey = False
				colvarPk_Configuracao.IsReadOnly = False
				schema.Columns.Add(colvarPk_Configuracao)

				' Nullable link to D_Escola. A null here surfaces as 0 through Fk_Escola.
				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "D_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Nullable integer. Its property maps null to 0, and
				' NumeroMaximoDiasParaFazerSumarioHasValue separates the two.
				Dim colvarNumeroMaximoDiasParaFazerSumario As New TableSchema.TableColumn(schema)
				colvarNumeroMaximoDiasParaFazerSumario.ColumnName = "NumeroMaximoDiasParaFazerSumario"
				colvarNumeroMaximoDiasParaFazerSumario.DataType = DbType.Int32
				colvarNumeroMaximoDiasParaFazerSumario.MaxLength = 0
				colvarNumeroMaximoDiasParaFazerSumario.AutoIncrement = False
				colvarNumeroMaximoDiasParaFazerSumario.IsNullable = True
				colvarNumeroMaximoDiasParaFazerSumario.IsPrimaryKey = False
				colvarNumeroMaximoDiasParaFazerSumario.IsForeignKey = False
				colvarNumeroMaximoDiasParaFazerSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroMaximoDiasParaFazerSumario)

				' The four Boolean columns starting here are all nullable, so each property maps
				' null to False and has a HasValue companion.
				Dim colvarNumeroNaPautaProcesso As New TableSchema.TableColumn(schema)
				colvarNumeroNaPautaProcesso.ColumnName = "NumeroNaPautaProcesso"
				colvarNumeroNaPautaProcesso.DataType = DbType.Boolean
				colvarNumeroNaPautaProcesso.MaxLength = 0
				colvarNumeroNaPautaProcesso.AutoIncrement = False
				colvarNumeroNaPautaProcesso.IsNullable = True
				colvarNumeroNaPautaProcesso.IsPrimaryKey = False
				colvarNumeroNaPautaProcesso.IsForeignKey = False
				colvarNumeroNaPautaProcesso.IsReadOnly = False
				schema.Columns.Add(colvarNumeroNaPautaProcesso)

				Dim colvarTotalFaltasPorAnoLectivo As New TableSchema.TableColumn(schema)
				colvarTotalFaltasPorAnoLectivo.ColumnName = "TotalFaltasPorAnoLectivo"
				colvarTotalFaltasPorAnoLectivo.DataType = DbType.Boolean
				colvarTotalFaltasPorAnoLectivo.MaxLength = 0
				colvarTotalFaltasPorAnoLectivo.AutoIncrement = False
				colvarTotalFaltasPorAnoLectivo.IsNullable = True
				colvarTotalFaltasPorAnoLectivo.IsPrimaryKey = False
				colvarTotalFaltasPorAnoLectivo.IsForeignKey = False
				colvarTotalFaltasPorAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarTotalFaltasPorAnoLectivo)

				Dim colvarUsarGamaIPs As New TableSchema.TableColumn(schema)
				colvarUsarGamaIPs.ColumnName = "UsarGamaIPs"
				colvarUsarGamaIPs.DataType = DbType.Boolean
				colvarUsarGamaIPs.MaxLength = 0
				colvarUsarGamaIPs.AutoIncrement = False
				colvarUsarGamaIPs.IsNullable = True
				colvarUsarGamaIPs.IsPrimaryKey = False
				colvarUsarGamaIPs.IsForeignKey = False
				colvarUsarGamaIPs.IsReadOnly = False
				schema.Columns.Add(colvarUsarGamaIPs)

				Dim colvarOrdemPautasAlfabetica As New TableSchema.TableColumn(schema)
				colvarOrdemPautasAlfabetica.ColumnName = "OrdemPautasAlfabetica"
				colvarOrdemPautasAlfabetica.DataType = DbType.Boolean
				colvarOrdemPautasAlfabetica.MaxLength = 0
				colvarOrdemPautasAlfabetica.AutoIncrement = False
				colvarOrdemPautasAlfabetica.IsNullable = True
				colvarOrdemPautasAlfabetica.IsPrimaryKey = False
				colvarOrdemPautasAlfabetica.IsForeignKey = False
				colvarOrdemPautasAlfabetica.IsReadOnly = False
				schema.Columns.Add(colvarOrdemPautasAlfabetica)

				' Last column added, so NumMinutosUmTempoColumn reads it at index 7.
				Dim colvarNumMinutosUmTempo As New TableSchema.TableColumn(schema)
				colvarNumMinutosUmTempo.ColumnName = "NumMinutosUmTempo"
				colvarNumMinutosUmTempo.DataType = DbType.Int32
				colvarNumMinutosUmTempo.MaxLength = 0
				colvarNumMinutosUmTempo.AutoIncrement = False
				colvarNumMinutosUmTempo.IsNullable = True
				colvarNumMinutosUmTempo.IsPrimaryKey = False
				colvarNumMinutosUmTempo.IsForeignKey = False
				colvarNumMinutosUmTempo.IsReadOnly = False
				schema.Columns.Add(colvarNumMinutosUmTempo)

				' Sets BaseSchema and registers the same object with the provider under the table
				' name. Both the provider and table strings must match those used when the schema
				' object was created.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderInovarRecorrente").AddSchema("D_Configuracao", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema here builds the table description if needed, so this works before any
		''' instance exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Configuracao")> _
		Public Property Pk_Configuracao() As Integer
			Get
				' No null handling, because the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_Configuracao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Configuracao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Null reads as 0. A record with no school and one holding 0 look the same here;
				' check Fk_EscolaHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always writes a non-null value; clearing the link needs Fk_EscolaHasValue =
				' False.
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

		''' <summary>
		''' Setter rules: False stores null. True on a null column stores 0. True on a column
		''' holding, say, 12 leaves 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroMaximoDiasParaFazerSumario")> _
		Public Property NumeroMaximoDiasParaFazerSumario() As Integer
			Get
				' A null limit reads as 0, so callers cannot tell "not set" from an explicit 0
				' without the HasValue property.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, value)
			End Set
		End Property

		''' <summary>
		''' Example: with the column null, setting True stores 0. With it at 5, setting True keeps
		''' 5. Setting False clears either to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroMaximoDiasParaFazerSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroMaximoDiasParaFazerSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroMaximoDiasParaFazerSumario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroNaPautaProcesso")> _
		Public Property NumeroNaPautaProcesso() As Boolean
			Get
				' Null reads as False, which matches a stored False. The XmlAttribute therefore
				' serialises a null column as False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeroNaPautaProcesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Stores True or False, never null.
				SetColumnValue(Columns.NumeroNaPautaProcesso, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, not True; a stored True or False is left
		''' alone. Setting False clears the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroNaPautaProcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeroNaPautaProcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeroNaPautaProcesso)
				If Not value Then
					SetColumnValue(Columns.NumeroNaPautaProcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroNaPautaProcesso, False)
				End If
			End Set
		End Property

		<XmlAttribute("TotalFaltasPorAnoLectivo")> _
		Public Property TotalFaltasPorAnoLectivo() As Boolean
			Get
				' Null maps to False, the same rule as NumeroNaPautaProcesso.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TotalFaltasPorAnoLectivo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TotalFaltasPorAnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Same rules: False clears to null, and True fills a null column with False but keeps an
		''' existing True.
		''' </summary>
		<XmlIgnore()> _
		Public Property TotalFaltasPorAnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TotalFaltasPorAnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TotalFaltasPorAnoLectivo)
				If Not value Then
					SetColumnValue(Columns.TotalFaltasPorAnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalFaltasPorAnoLectivo, False)
				End If
			End Set
		End Property

		<XmlAttribute("UsarGamaIPs")> _
		Public Property UsarGamaIPs() As Boolean
			Get
				' A null column reads as False here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsarGamaIPs)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsarGamaIPs, value)
			End Set
		End Property

		''' <summary>
		''' Turning this to True on a null column yields False in UsarGamaIPs, since the placeholder
		''' written is False.
		''' </summary>
		<XmlIgnore()> _
		Public Property UsarGamaIPsHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsarGamaIPs) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsarGamaIPs)
				If Not value Then
					SetColumnValue(Columns.UsarGamaIPs, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsarGamaIPs, False)
				End If
			End Set
		End Property

		<XmlAttribute("OrdemPautasAlfabetica")> _
		Public Property OrdemPautasAlfabetica() As Boolean
			Get
				' Null and False are indistinguishable through this getter;
				' OrdemPautasAlfabeticaHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdemPautasAlfabetica)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.OrdemPautasAlfabetica, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column. True only fills a null column with False and never overwrites a
		''' stored value.
		''' </summary>
		<XmlIgnore()> _
		Public Property OrdemPautasAlfabeticaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdemPautasAlfabetica) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdemPautasAlfabetica)
				If Not value Then
					SetColumnValue(Columns.OrdemPautasAlfabetica, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdemPautasAlfabetica, False)
				End If
			End Set
		End Property

		<XmlAttribute("NumMinutosUmTempo")> _
		Public Property NumMinutosUmTempo() As Integer
			Get
				' Null maps to 0. Code that divides by this value sees 0 both when the column is
				' empty and when it stores 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMinutosUmTempo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumMinutosUmTempo, value)
			End Set
		End Property

		''' <summary>
		''' Example: with the column null, setting True stores 0. With it at 45, setting True keeps
		''' 45. Setting False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumMinutosUmTempoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumMinutosUmTempo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumMinutosUmTempo)
				If Not value Then
					SetColumnValue(Columns.NumMinutosUmTempo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumMinutosUmTempo, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 holds because the key is added first in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroMaximoDiasParaFazerSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3 is the first Boolean column. The index shifts if any column is inserted before
		''' it.
		''' </summary>
		Public Shared ReadOnly Property NumeroNaPautaProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TotalFaltasPorAnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property UsarGamaIPsColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemPautasAlfabeticaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumMinutosUmTempoColumn() As TableSchema.TableColumn
			Get
				' Index 7 relies on NumMinutosUmTempo being the eighth and last column added.
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Exact column names used by every property accessor. Each must equal the ColumnName given
		''' in GetTableSchema, including case, as in "PK_Configuracao" and "FK_Escola".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Needed because a Visual Basic structure must have at least one instance member; the
			''' Shared names alone would not compile.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Configuracao As String = "PK_Configuracao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared NumeroMaximoDiasParaFazerSumario As String = "NumeroMaximoDiasParaFazerSumario"
			Public Shared NumeroNaPautaProcesso As String = "NumeroNaPautaProcesso"
			Public Shared TotalFaltasPorAnoLectivo As String = "TotalFaltasPorAnoLectivo"
			Public Shared UsarGamaIPs As String = "UsarGamaIPs"
			Public Shared OrdemPautasAlfabetica As String = "OrdemPautasAlfabetica"
			Public Shared NumMinutosUmTempo As String = "NumMinutosUmTempo"
		End Structure
#End Region
	End Class
End Namespace
