Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TabelaAvaliacaoAlinea table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaAvaliacaoAlinea
		Inherits ActiveRecord(Of TabelaAvaliacaoAlinea)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record: the schema is ensured, defaults are set, and MarkNew makes
		''' the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' ForceDefaults runs only when useDatabaseDefaults is True. Otherwise no defaults are
		''' applied before MarkNew.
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
		''' Loads the D_TabelaAvaliacaoAlinea row whose PK_TabelaAvaliacaoAlinea equals keyID, after
		''' defaults are set.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. columnName should be one of the Columns strings so that
		''' it matches the schema.
		''' </summary>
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
		''' <summary>
		''' Lazy entry point that builds the description while BaseSchema is Nothing, so static
		''' callers never see an empty schema.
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
		''' Builds the schema once per type under IsSchemaInitialized. Seven columns are added in
		''' this order: key, AnoLectivoAlinea, Descricao, Valor, FK_Escola, Activa, FK_NivelEnsino.
		''' The typed column properties depend on these positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TabelaAvaliacaoAlinea", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TabelaAvaliacaoAlinea As New TableSchema.TableColumn(schema)
				colvarPk_TabelaAvaliacaoAlinea.ColumnName = "PK_TabelaAvaliacaoAlinea"
				colvarPk_TabelaAvaliacaoAlinea.DataType = DbType.Int32
				colvarPk_TabelaAvaliacaoAlinea.MaxLength = 0
				colvarPk_TabelaAvaliacaoAlinea.AutoIncrement = True
				colvarPk_TabelaAvaliacaoAlinea.IsNullable = False
				colvarPk_TabelaAvaliacaoAlinea.IsPrimaryKey = True
				colvarPk_TabelaAvaliacaoAlinea.IsForeignKey = False
				colvarPk_TabelaAvaliacaoAlinea.IsReadOnly = False
				schema.Columns.Add(colvarPk_TabelaAvaliacaoAlinea)

				Dim colvarAnoLectivoAlinea As New TableSchema.TableColumn(schema)
				colvarAnoLectivoAlinea.ColumnName = "AnoLectivoAlinea"
				colvarAnoLectivoAlinea.DataType = DbType.Int32
				colvarAnoLectivoAlinea.MaxLength = 0
				colvarAnoLectivoAlinea.AutoIncrement = False
				colvarAnoLectivoAlinea.IsNullable = True
				colvarAnoLectivoAlinea.IsPrimaryKey = False
				colvarAnoLectivoAlinea.IsForeignKey = False
				colvarAnoLectivoAlinea.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivoAlinea)

				' Descricao and Valor are both DbType.String, so Valor is kept and returned as
				' text, not as a number.
				Dim colvarDescricao As New TableSchema.TableColumn(schema)
				colvarDescricao.ColumnName = "Descricao"
				colvarDescricao.DataType = DbType.String
				colvarDescricao.MaxLength = 0
				colvarDescricao.AutoIncrement = False
				colvarDescricao.IsNullable = True
				colvarDescricao.IsPrimaryKey = False
				colvarDescricao.IsForeignKey = False
				colvarDescricao.IsReadOnly = False
				schema.Columns.Add(colvarDescricao)

				Dim colvarValor As New TableSchema.TableColumn(schema)
				colvarValor.ColumnName = "Valor"
				colvarValor.DataType = DbType.String
				colvarValor.MaxLength = 0
				colvarValor.AutoIncrement = False
				colvarValor.IsNullable = True
				colvarValor.IsPrimaryKey = False
				colvarValor.IsForeignKey = False
				colvarValor.IsReadOnly = False
				schema.Columns.Add(colvarValor)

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

				' Activa is a nullable Boolean, and its property reports NULL as False.
				Dim colvarActiva As New TableSchema.TableColumn(schema)
				colvarActiva.ColumnName = "Activa"
				colvarActiva.DataType = DbType.Boolean
				colvarActiva.MaxLength = 0
				colvarActiva.AutoIncrement = False
				colvarActiva.IsNullable = True
				colvarActiva.IsPrimaryKey = False
				colvarActiva.IsForeignKey = False
				colvarActiva.IsReadOnly = False
				schema.Columns.Add(colvarActiva)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = False
				colvarFk_NivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarFk_NivelEnsino)

				' BaseSchema feeds the Schema property. Registering under D_TabelaAvaliacaoAlinea
				' makes the table known to the SubSonicProviderEnsinoBasico provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_TabelaAvaliacaoAlinea", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query over this table. Schema builds the description first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TabelaAvaliacaoAlinea")> _
		Public Property Pk_TabelaAvaliacaoAlinea() As Integer
			Get
				' The non-nullable key is read as a plain Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_TabelaAvaliacaoAlinea)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TabelaAvaliacaoAlinea, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivoAlinea")> _
		Public Property AnoLectivoAlinea() As Integer
			Get
				' A NULL year reads as 0. AnoLectivoAlineaHasValue tells that apart from a stored
				' 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoAlinea)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivoAlinea, value)
			End Set
		End Property

		''' <summary>
		''' Not written to XML. True fills only a NULL with 0 and keeps any stored year. False
		''' clears the column to NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoAlineaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoAlinea) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoAlinea)
				If Not value Then
					SetColumnValue(Columns.AnoLectivoAlinea, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivoAlinea, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Descricao")> _
		Public Property Descricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Descricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Descricao, value)
			End Set
		End Property

		<XmlAttribute("Valor")> _
		Public Property Valor() As String
			Get
				Return GetColumnValue(Of String)(Columns.Valor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Valor, value)
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' A NULL school key reads as 0, so callers that need to tell the two apart must
				' consult Fk_EscolaHasValue.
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

		''' <summary>
		''' Write False to store NULL. True keeps an existing school key and only turns a NULL into
		''' 0.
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

		<XmlAttribute("Activa")> _
		Public Property Activa() As Boolean
			Get
				' NULL reads as False, so a False result may mean the column is unset.
				' ActivaHasValue distinguishes the two.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Activa, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores False, so Activa still reads False. On a column that is
		''' already set it changes nothing. False stores NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ActivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Activa)
				If Not value Then
					SetColumnValue(Columns.Activa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Activa, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' NULL reads as 0, the same as the other foreign keys.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		''' <summary>
		''' False stores NULL. True writes 0 only when the column is NULL, leaving a stored level
		''' untouched.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column properties index Schema.Columns 0 to 6 in the order GetTableSchema adds
		''' them. Reordering that method changes what each one returns.
		''' </summary>
		Public Shared ReadOnly Property Pk_TabelaAvaliacaoAlineaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoAlineaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ValorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ActivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x meets Visual Basic's requirement for an instance field in a Structure. The shared
			''' strings match the ColumnName values in GetTableSchema and are the keys used for
			''' column access.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_TabelaAvaliacaoAlinea As String = "PK_TabelaAvaliacaoAlinea"
			Public Shared AnoLectivoAlinea As String = "AnoLectivoAlinea"
			Public Shared Descricao As String = "Descricao"
			Public Shared Valor As String = "Valor"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Activa As String = "Activa"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
		End Structure
#End Region
	End Class
End Namespace
