Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALFORMACOES
	''' <summary>
	''' This is an ActiveRecord class which wraps the F_FModulares table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FModulare
		Inherits ActiveRecord(Of FModulare)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record: the schema is made ready, SetDefaults applies the column
		''' defaults, and MarkNew flags the record as not yet stored in F_FModulares.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Only a True argument applies database defaults through ForceDefaults. False skips
		''' defaults entirely, because InitSetDefaults is not called here. The record is marked new
		''' either way.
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
		''' Loads the F_FModulares row whose PK_FModulares equals keyID. The schema and defaults are
		''' set before the load.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching the named column against columnValue. Pass one of the Columns strings
		''' so the name agrees with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor calls this before touching any column, so GetColumnValue and
		''' SetColumnValue always find a registered schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily. Shared members such as CreateQuery and the typed column
		''' accessors can therefore be used without creating a record.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard means the table description is built and registered only while the schema
			' is not yet initialized. Later calls return without work.
			If Not IsSchemaInitialized Then
				' The table name given here must match the one passed to AddSchema at the end.
				' Both use F_FModulares in the dbo schema on the SubSonicProviderEFA provider.
				Dim schema As New TableSchema.Table("F_FModulares", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key is the only non-nullable column. It is auto-incrementing, and its
				' property reads it as a plain Integer with no NULL handling.
				Dim colvarPk_FModulares As New TableSchema.TableColumn(schema)
				colvarPk_FModulares.ColumnName = "PK_FModulares"
				colvarPk_FModulares.DataType = DbType.Int32
				colvarPk_FModulares.MaxLength = 0
				colvarPk_FModulares.AutoIncrement = True
				colvarPk_FModulares.IsNullable = False
				colvarPk_FModulares.IsPrimaryKey = True
				colvarPk_FModulares.IsForeignKey = False
				colvarPk_FModulares.IsReadOnly = False
				schema.Columns.Add(colvarPk_FModulares)

				' Nullable string columns have no HasValue companion, because their properties
				' return Nothing directly for NULL.
				Dim colvarCodigoUnidadeFormacaoCurtaDuracao As New TableSchema.TableColumn(schema)
				colvarCodigoUnidadeFormacaoCurtaDuracao.ColumnName = "CodigoUnidadeFormacaoCurtaDuracao"
				colvarCodigoUnidadeFormacaoCurtaDuracao.DataType = DbType.String
				colvarCodigoUnidadeFormacaoCurtaDuracao.MaxLength = 0
				colvarCodigoUnidadeFormacaoCurtaDuracao.AutoIncrement = False
				colvarCodigoUnidadeFormacaoCurtaDuracao.IsNullable = True
				colvarCodigoUnidadeFormacaoCurtaDuracao.IsPrimaryKey = False
				colvarCodigoUnidadeFormacaoCurtaDuracao.IsForeignKey = False
				colvarCodigoUnidadeFormacaoCurtaDuracao.IsReadOnly = False
				schema.Columns.Add(colvarCodigoUnidadeFormacaoCurtaDuracao)

				Dim colvarFim As New TableSchema.TableColumn(schema)
				colvarFim.ColumnName = "Fim"
				colvarFim.DataType = DbType.DateTime
				colvarFim.MaxLength = 0
				colvarFim.AutoIncrement = False
				colvarFim.IsNullable = True
				colvarFim.IsPrimaryKey = False
				colvarFim.IsForeignKey = False
				colvarFim.IsReadOnly = False
				schema.Columns.Add(colvarFim)

				' This is the only foreign key here, and it points at F_Docente_Diversos. Its
				' property reads NULL as 0.
				Dim colvarFk_Docente_Diversos As New TableSchema.TableColumn(schema)
				colvarFk_Docente_Diversos.ColumnName = "FK_Docente_Diversos"
				colvarFk_Docente_Diversos.DataType = DbType.Int32
				colvarFk_Docente_Diversos.MaxLength = 0
				colvarFk_Docente_Diversos.AutoIncrement = False
				colvarFk_Docente_Diversos.IsNullable = True
				colvarFk_Docente_Diversos.IsPrimaryKey = False
				colvarFk_Docente_Diversos.IsForeignKey = True
				colvarFk_Docente_Diversos.IsReadOnly = False
				colvarFk_Docente_Diversos.ForeignKeyTableName = "F_Docente_Diversos"
				schema.Columns.Add(colvarFk_Docente_Diversos)

				Dim colvarHorasFormacao As New TableSchema.TableColumn(schema)
				colvarHorasFormacao.ColumnName = "HorasFormacao"
				colvarHorasFormacao.DataType = DbType.Int32
				colvarHorasFormacao.MaxLength = 0
				colvarHorasFormacao.AutoIncrement = False
				colvarHorasFormacao.IsNullable = True
				colvarHorasFormacao.IsPrimaryKey = False
				colvarHorasFormacao.IsForeignKey = False
				colvarHorasFormacao.IsReadOnly = False
				schema.Columns.Add(colvarHorasFormacao)

				Dim colvarInicio As New TableSchema.TableColumn(schema)
				colvarInicio.ColumnName = "Inicio"
				colvarInicio.DataType = DbType.DateTime
				colvarInicio.MaxLength = 0
				colvarInicio.AutoIncrement = False
				colvarInicio.IsNullable = True
				colvarInicio.IsPrimaryKey = False
				colvarInicio.IsForeignKey = False
				colvarInicio.IsReadOnly = False
				schema.Columns.Add(colvarInicio)

				Dim colvarTurma As New TableSchema.TableColumn(schema)
				colvarTurma.ColumnName = "Turma"
				colvarTurma.DataType = DbType.String
				colvarTurma.MaxLength = 0
				colvarTurma.AutoIncrement = False
				colvarTurma.IsNullable = True
				colvarTurma.IsPrimaryKey = False
				colvarTurma.IsForeignKey = False
				colvarTurma.IsReadOnly = False
				schema.Columns.Add(colvarTurma)

				Dim colvarUnidadeFormacaoCurtaDuracao As New TableSchema.TableColumn(schema)
				colvarUnidadeFormacaoCurtaDuracao.ColumnName = "UnidadeFormacaoCurtaDuracao"
				colvarUnidadeFormacaoCurtaDuracao.DataType = DbType.String
				colvarUnidadeFormacaoCurtaDuracao.MaxLength = 0
				colvarUnidadeFormacaoCurtaDuracao.AutoIncrement = False
				colvarUnidadeFormacaoCurtaDuracao.IsNullable = True
				colvarUnidadeFormacaoCurtaDuracao.IsPrimaryKey = False
				colvarUnidadeFormacaoCurtaDuracao.IsForeignKey = False
				colvarUnidadeFormacaoCurtaDuracao.IsReadOnly = False
				schema.Columns.Add(colvarUnidadeFormacaoCurtaDuracao)

				' Termo: whether the modular training is closed (as DTOSaveTurma.Termo closes a class), read by
				' Formacoes.SumariosService.LoadLable.
				Dim colvarTermo As New TableSchema.TableColumn(schema)
				colvarTermo.ColumnName = "Termo"
				colvarTermo.DataType = DbType.Boolean
				colvarTermo.MaxLength = 0
				colvarTermo.AutoIncrement = False
				colvarTermo.IsNullable = True
				colvarTermo.IsPrimaryKey = False
				colvarTermo.IsForeignKey = False
				colvarTermo.IsReadOnly = False
				schema.Columns.Add(colvarTermo)

				' Stores the finished table where Schema and the typed column accessors read it,
				' then registers it with the provider under the same table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("F_FModulares", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_FModulares")> _
		Public Property Pk_FModulares() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FModulares)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FModulares, value)
			End Set
		End Property

		<XmlAttribute("CodigoUnidadeFormacaoCurtaDuracao")> _
		Public Property CodigoUnidadeFormacaoCurtaDuracao() As String
			Get
				' Returns Nothing when the column is NULL. No default is substituted for strings.
				Return GetColumnValue(Of String)(Columns.CodigoUnidadeFormacaoCurtaDuracao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodigoUnidadeFormacaoCurtaDuracao, value)
			End Set
		End Property

		<XmlAttribute("Fim")> _
		Public Property Fim() As DateTime
			Get
				' A NULL Fim reads as 1 January 1900, so a stored 1900-01-01 and NULL look the
				' same here. FimHasValue tells them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Fim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 1900-01-01 only if the column is NULL and keeps
				' an existing date. Example: Fim NULL, then FimHasValue = True, makes Fim read
				' 1900-01-01 and FimHasValue read True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim)
				If Not value Then
					SetColumnValue(Columns.Fim, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Docente_Diversos")> _
		Public Property Fk_Docente_Diversos() As Integer
			Get
				' NULL reads as 0. Fk_Docente_DiversosHasValue is needed to tell whether a docente
				' link exists at all.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Docente_Diversos)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Docente_Diversos, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Docente_DiversosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Docente_Diversos) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the link to NULL. True on a NULL column stores 0, and True on a set
				' column changes nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Docente_Diversos)
				If Not value Then
					SetColumnValue(Columns.Fk_Docente_Diversos, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Docente_Diversos, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HorasFormacao")> _
		Public Property HorasFormacao() As Integer
			Get
				' NULL hours read as 0, the same as a stored zero.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasFormacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.HorasFormacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property HorasFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.HorasFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same pattern as the other HasValue setters: False gives NULL, and True on NULL
				' gives 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.HorasFormacao)
				If Not value Then
					SetColumnValue(Columns.HorasFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.HorasFormacao, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Inicio")> _
		Public Property Inicio() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Inicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property InicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 1900-01-01 only when the column is NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If Not value Then
					SetColumnValue(Columns.Inicio, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Inicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Turma")> _
		Public Property Turma() As String
			Get
				Return GetColumnValue(Of String)(Columns.Turma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Turma, value)
			End Set
		End Property

		<XmlAttribute("UnidadeFormacaoCurtaDuracao")> _
		Public Property UnidadeFormacaoCurtaDuracao() As String
			Get
				Return GetColumnValue(Of String)(Columns.UnidadeFormacaoCurtaDuracao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.UnidadeFormacaoCurtaDuracao, value)
			End Set
		End Property

		<XmlAttribute("Termo")> _
		Public Property Termo() As Boolean
			Get
				' If(...) turns NULL into False. There is no HasValue companion, so callers cannot
				' tell NULL from a stored False.
				Return If(GetColumnValue(Of Nullable(Of Boolean))(Columns.Termo), False)
			End Get
			Set(ByVal value As Boolean)
				' This property only ever writes True or False, never NULL.
				SetColumnValue(Columns.Termo, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_FModularesColumn() As TableSchema.TableColumn
			Get
				' Each index is the position at which GetTableSchema added the column.
				' Pk_FModulares is 0 and UnidadeFormacaoCurtaDuracao is 7, so inserting a column
				' there shifts every accessor after it.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoUnidadeFormacaoCurtaDuracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property FimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Docente_DiversosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property HorasFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property InicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property UnidadeFormacaoCurtaDuracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' x satisfies VB's rule that a structure has at least one instance field. The shared
			''' strings are the column keys used by the properties.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_FModulares As String = "PK_FModulares"
			Public Shared CodigoUnidadeFormacaoCurtaDuracao As String = "CodigoUnidadeFormacaoCurtaDuracao"
			Public Shared Fim As String = "Fim"
			Public Shared Fk_Docente_Diversos As String = "FK_Docente_Diversos"
			Public Shared HorasFormacao As String = "HorasFormacao"
			Public Shared Inicio As String = "Inicio"
			Public Shared Turma As String = "Turma"
			Public Shared UnidadeFormacaoCurtaDuracao As String = "UnidadeFormacaoCurtaDuracao"
			''' <summary>
			''' This key is what the Termo property passes to GetColumnValue and SetColumnValue.
			''' </summary>
			Public Shared Termo As String = "Termo"
		End Structure
#End Region
	End Class
End Namespace
