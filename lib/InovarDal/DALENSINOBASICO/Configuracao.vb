Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_Configuracao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Configuracao
		Inherits ActiveRecord(Of Configuracao)

#Region ".ctors and Default Settings"
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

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

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_Configuracao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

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

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = False
				colvarFk_Escola.IsReadOnly = False
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarSige3WebServiceURL As New TableSchema.TableColumn(schema)
				colvarSige3WebServiceURL.ColumnName = "Sige3WebServiceURL"
				colvarSige3WebServiceURL.DataType = DbType.String
				colvarSige3WebServiceURL.MaxLength = 0
				colvarSige3WebServiceURL.AutoIncrement = False
				colvarSige3WebServiceURL.IsNullable = True
				colvarSige3WebServiceURL.IsPrimaryKey = False
				colvarSige3WebServiceURL.IsForeignKey = False
				colvarSige3WebServiceURL.IsReadOnly = False
				schema.Columns.Add(colvarSige3WebServiceURL)

				Dim colvarUsaSumarios As New TableSchema.TableColumn(schema)
				colvarUsaSumarios.ColumnName = "UsaSumarios"
				colvarUsaSumarios.DataType = DbType.Boolean
				colvarUsaSumarios.MaxLength = 0
				colvarUsaSumarios.AutoIncrement = False
				colvarUsaSumarios.IsNullable = True
				colvarUsaSumarios.IsPrimaryKey = False
				colvarUsaSumarios.IsForeignKey = False
				colvarUsaSumarios.IsReadOnly = False
				schema.Columns.Add(colvarUsaSumarios)

				Dim colvarURLSige As New TableSchema.TableColumn(schema)
				colvarURLSige.ColumnName = "URLSige"
				colvarURLSige.DataType = DbType.String
				colvarURLSige.MaxLength = 0
				colvarURLSige.AutoIncrement = False
				colvarURLSige.IsNullable = True
				colvarURLSige.IsPrimaryKey = False
				colvarURLSige.IsForeignKey = False
				colvarURLSige.IsReadOnly = False
				schema.Columns.Add(colvarURLSige)

				Dim colvarTotalAulasFaltasPorPeriodo As New TableSchema.TableColumn(schema)
				colvarTotalAulasFaltasPorPeriodo.ColumnName = "TotalAulasFaltasPorPeriodo"
				colvarTotalAulasFaltasPorPeriodo.DataType = DbType.Int32
				colvarTotalAulasFaltasPorPeriodo.MaxLength = 0
				colvarTotalAulasFaltasPorPeriodo.AutoIncrement = False
				colvarTotalAulasFaltasPorPeriodo.IsNullable = True
				colvarTotalAulasFaltasPorPeriodo.IsPrimaryKey = False
				colvarTotalAulasFaltasPorPeriodo.IsForeignKey = False
				colvarTotalAulasFaltasPorPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarTotalAulasFaltasPorPeriodo)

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

				Dim colvarOrdenarPautasAlfabeticamente As New TableSchema.TableColumn(schema)
				colvarOrdenarPautasAlfabeticamente.ColumnName = "OrdenarPautasAlfabeticamente"
				colvarOrdenarPautasAlfabeticamente.DataType = DbType.Boolean
				colvarOrdenarPautasAlfabeticamente.MaxLength = 0
				colvarOrdenarPautasAlfabeticamente.AutoIncrement = False
				colvarOrdenarPautasAlfabeticamente.IsNullable = True
				colvarOrdenarPautasAlfabeticamente.IsPrimaryKey = False
				colvarOrdenarPautasAlfabeticamente.IsForeignKey = False
				colvarOrdenarPautasAlfabeticamente.IsReadOnly = False
				schema.Columns.Add(colvarOrdenarPautasAlfabeticamente)

				Dim colvarEmailRemetente As New TableSchema.TableColumn(schema)
				colvarEmailRemetente.ColumnName = "EmailRemetente"
				colvarEmailRemetente.DataType = DbType.String
				colvarEmailRemetente.MaxLength = 0
				colvarEmailRemetente.AutoIncrement = False
				colvarEmailRemetente.IsNullable = True
				colvarEmailRemetente.IsPrimaryKey = False
				colvarEmailRemetente.IsForeignKey = False
				colvarEmailRemetente.IsReadOnly = False
				schema.Columns.Add(colvarEmailRemetente)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_Configuracao", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Configuracao")> _
		Public Property Pk_Configuracao() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Configuracao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Configuracao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Escola, value)
			End Set
		End Property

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

		<XmlAttribute("Sige3WebServiceURL")> _
		Public Property Sige3WebServiceURL() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sige3WebServiceURL)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sige3WebServiceURL, value)
			End Set
		End Property

		<XmlAttribute("UsaSumarios")> _
		Public Property UsaSumarios() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSumarios)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.UsaSumarios, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property UsaSumariosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSumarios) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.UsaSumarios)
				If Not value Then
					SetColumnValue(Columns.UsaSumarios, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.UsaSumarios, False)
				End If
			End Set
		End Property

		<XmlAttribute("URLSige")> _
		Public Property URLSige() As String
			Get
				Return GetColumnValue(Of String)(Columns.URLSige)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.URLSige, value)
			End Set
		End Property

		<XmlAttribute("TotalAulasFaltasPorPeriodo")> _
		Public Property TotalAulasFaltasPorPeriodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TotalAulasFaltasPorPeriodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TotalAulasFaltasPorPeriodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TotalAulasFaltasPorPeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TotalAulasFaltasPorPeriodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TotalAulasFaltasPorPeriodo)
				If Not value Then
					SetColumnValue(Columns.TotalAulasFaltasPorPeriodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TotalAulasFaltasPorPeriodo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroNaPautaProcesso")> _
		Public Property NumeroNaPautaProcesso() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeroNaPautaProcesso)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NumeroNaPautaProcesso, value)
			End Set
		End Property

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

		<XmlAttribute("OrdenarPautasAlfabeticamente")> _
		Public Property OrdenarPautasAlfabeticamente() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenarPautasAlfabeticamente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.OrdenarPautasAlfabeticamente, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdenarPautasAlfabeticamenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenarPautasAlfabeticamente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.OrdenarPautasAlfabeticamente)
				If Not value Then
					SetColumnValue(Columns.OrdenarPautasAlfabeticamente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.OrdenarPautasAlfabeticamente, False)
				End If
			End Set
		End Property

		<XmlAttribute("EmailRemetente")> _
		Public Property EmailRemetente() As String
			Get
				Return GetColumnValue(Of String)(Columns.EmailRemetente)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EmailRemetente, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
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

		Public Shared ReadOnly Property Sige3WebServiceURLColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property UsaSumariosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property URLSigeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property TotalAulasFaltasPorPeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroNaPautaProcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property OrdenarPautasAlfabeticamenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property EmailRemetenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Configuracao As String = "PK_Configuracao"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Sige3WebServiceURL As String = "Sige3WebServiceURL"
			Public Shared UsaSumarios As String = "UsaSumarios"
			Public Shared URLSige As String = "URLSige"
			Public Shared TotalAulasFaltasPorPeriodo As String = "TotalAulasFaltasPorPeriodo"
			Public Shared NumeroNaPautaProcesso As String = "NumeroNaPautaProcesso"
			Public Shared OrdenarPautasAlfabeticamente As String = "OrdenarPautasAlfabeticamente"
			Public Shared EmailRemetente As String = "EmailRemetente"
		End Structure
#End Region
	End Class
End Namespace
