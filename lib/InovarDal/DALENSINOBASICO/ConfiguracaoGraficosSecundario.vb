Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ConfiguracaoGraficosSecundarios table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracaoGraficosSecundario
		Inherits ActiveRecord(Of ConfiguracaoGraficosSecundario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record that is not yet in the database. SetSQLProps runs first so that
		''' SetDefaults has the column list to work from. MarkNew then flags the instance so that
		''' saving it is treated as an insert of a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. When
		''' useDatabaseDefaults is True, ForceDefaults fills the columns instead. When it is False,
		''' no default step runs before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors that apply defaults a single call for doing so.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key. MarkNew is not called here, so the record's
		''' state comes from LoadByKey rather than being flagged as new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row whose named column equals columnValue. Passing a Columns constant keeps the
		''' name matching a ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared so that the static Schema property can call it without an instance. It only
		''' delegates, and GetTableSchema does nothing once the schema is built.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access. This lets CreateQuery and the typed column properties
		''' work before any record has been constructed.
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
		''' Builds the table description once, guarded by IsSchemaInitialized, and registers it with
		''' the SubSonicProviderEnsinoBasico provider. The order in which columns are added fixes
		''' their indexes: 0 PK, 1 AplicacaoOrigem, 2 Fim, 3 Inicio, 4 TipoSucesso. Reordering these
		''' blocks without updating the typed column properties makes those properties return the
		''' wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_ConfiguracaoGraficosSecundarios", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is auto-increment and not nullable, so the database supplies its value
				' on insert.
				Dim colvarPk_ConfiguracaoGraficosSecundario As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracaoGraficosSecundario.ColumnName = "PK_ConfiguracaoGraficosSecundario"
				colvarPk_ConfiguracaoGraficosSecundario.DataType = DbType.Int32
				colvarPk_ConfiguracaoGraficosSecundario.MaxLength = 0
				colvarPk_ConfiguracaoGraficosSecundario.AutoIncrement = True
				colvarPk_ConfiguracaoGraficosSecundario.IsNullable = False
				colvarPk_ConfiguracaoGraficosSecundario.IsPrimaryKey = True
				colvarPk_ConfiguracaoGraficosSecundario.IsForeignKey = False
				colvarPk_ConfiguracaoGraficosSecundario.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracaoGraficosSecundario)

				' AplicacaoOrigem, Fim and Inicio are all nullable integers. The properties below
				' read null as 0, and their HasValue companions expose whether the value is really
				' null.
				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

				Dim colvarFim As New TableSchema.TableColumn(schema)
				colvarFim.ColumnName = "Fim"
				colvarFim.DataType = DbType.Int32
				colvarFim.MaxLength = 0
				colvarFim.AutoIncrement = False
				colvarFim.IsNullable = True
				colvarFim.IsPrimaryKey = False
				colvarFim.IsForeignKey = False
				colvarFim.IsReadOnly = False
				schema.Columns.Add(colvarFim)

				Dim colvarInicio As New TableSchema.TableColumn(schema)
				colvarInicio.ColumnName = "Inicio"
				colvarInicio.DataType = DbType.Int32
				colvarInicio.MaxLength = 0
				colvarInicio.AutoIncrement = False
				colvarInicio.IsNullable = True
				colvarInicio.IsPrimaryKey = False
				colvarInicio.IsForeignKey = False
				colvarInicio.IsReadOnly = False
				schema.Columns.Add(colvarInicio)

				' TipoSucesso is the only string column. Its property passes null through as
				' Nothing instead of mapping it.
				Dim colvarTipoSucesso As New TableSchema.TableColumn(schema)
				colvarTipoSucesso.ColumnName = "TipoSucesso"
				colvarTipoSucesso.DataType = DbType.String
				colvarTipoSucesso.MaxLength = 0
				colvarTipoSucesso.AutoIncrement = False
				colvarTipoSucesso.IsNullable = True
				colvarTipoSucesso.IsPrimaryKey = False
				colvarTipoSucesso.IsForeignKey = False
				colvarTipoSucesso.IsReadOnly = False
				schema.Columns.Add(colvarTipoSucesso)

				' Once BaseSchema is assigned, the Schema getter stops calling SetSQLProps. The
				' provider receives the same schema under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_ConfiguracaoGraficosSecundarios", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query bound to this table's schema, so no query state is shared
		''' between callers.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer because the key column is declared non-nullable.
		''' </summary>
		<XmlAttribute("Pk_ConfiguracaoGraficosSecundario")> _
		Public Property Pk_ConfiguracaoGraficosSecundario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracaoGraficosSecundario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ConfiguracaoGraficosSecundario, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as 0, so a stored 0 and a missing value look the same here; use
		''' AplicacaoOrigemHasValue to tell them apart. The setter always stores a non-null value.
		''' </summary>
		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores Nothing. Setting True writes 0 only when the column is currently
		''' null, so an existing value survives. For example, with value 7, setting True leaves 7.
		''' Setting False then makes AplicacaoOrigem read 0 and this property read False.
		''' </summary>
		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null-to-0 reading as AplicacaoOrigem. Check FimHasValue before trusting
		''' a 0.
		''' </summary>
		<XmlAttribute("Fim")> _
		Public Property Fim() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fim)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fim, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears Fim to null. Setting True fills 0 only if Fim is null; otherwise
		''' the current value is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property FimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fim)
				If Not value Then
					SetColumnValue(Columns.Fim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fim, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Inicio reads as 0. Any assignment, including 0, marks the column as having a
		''' value.
		''' </summary>
		<XmlAttribute("Inicio")> _
		Public Property Inicio() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Inicio)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Inicio, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null Inicio stores 0. Setting True on a non-null Inicio changes
		''' nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property InicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Inicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Inicio)
				If Not value Then
					SetColumnValue(Columns.Inicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Inicio, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns Nothing when the column is null, because there is no default mapping for
		''' strings.
		''' </summary>
		<XmlAttribute("TipoSucesso")> _
		Public Property TipoSucesso() As String
			Get
				Return GetColumnValue(Of String)(Columns.TipoSucesso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoSucesso, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 must stay in step with the order in GetTableSchema. Going through Schema builds
		''' the schema if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoGraficosSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is AplicacaoOrigem, as added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property InicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is TipoSucesso, the last column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property TipoSucessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These column-name strings are the keys passed to GetColumnValue and SetColumnValue. They
		''' must equal the ColumnName values registered in GetTableSchema, which use the PK_ prefix
		''' even though the property is spelled Pk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_ConfiguracaoGraficosSecundario As String = "PK_ConfiguracaoGraficosSecundario"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared Fim As String = "Fim"
			Public Shared Inicio As String = "Inicio"
			Public Shared TipoSucesso As String = "TipoSucesso"
		End Structure
#End Region
	End Class
End Namespace
