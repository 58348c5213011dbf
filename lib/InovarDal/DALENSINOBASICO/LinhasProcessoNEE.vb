Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_LinhasProcessoNEE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class LinhasProcessoNEE
		Inherits ActiveRecord(Of LinhasProcessoNEE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the shared schema, applies defaults, then MarkNew flags this as a new
		''' A_LinhasProcessoNEE row for insertion. The schema has to exist before SetDefaults writes
		''' any column.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' New-record constructor that never calls SetDefaults. ForceDefaults runs only when
		''' useDatabaseDefaults is True. With False, the record starts with no defaults applied.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Called by the parameterless, key and column/value constructors after SetSQLProps. It
		''' does nothing about the schema itself.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row whose PK_LinhasProcessoNEE matches keyID, with defaults applied before
		''' LoadByKey runs. MarkNew is not called here.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches the record where the named column equals columnValue. Use a Columns constant,
		''' such as Columns.Fk_ProcessoNEE, so the name exists in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point for schema set-up, used by every constructor and by Schema. Repeated calls
		''' are cheap because GetTableSchema checks IsSchemaInitialized first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table description on first use when BaseSchema is Nothing. Shared members
		''' such as CreateQuery and the typed columns can therefore be used with no instance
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
		''' Describes A_LinhasProcessoNEE as eight columns added in a fixed order, then publishes
		''' the table through BaseSchema and registers it under the SubSonicProviderEnsinoBasico
		''' provider. The Typed Columns region depends on this exact order, so any change here must
		''' be mirrored in its indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' This provider name must match the one used with AddSchema at the end of this
				' method, so that the table is built and registered on the same provider.
				Dim schema As New TableSchema.Table("A_LinhasProcessoNEE", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_LinhasProcessoNEE As New TableSchema.TableColumn(schema)
				colvarPk_LinhasProcessoNEE.ColumnName = "PK_LinhasProcessoNEE"
				colvarPk_LinhasProcessoNEE.DataType = DbType.Int32
				colvarPk_LinhasProcessoNEE.MaxLength = 0
				' Identity-style key: AutoIncrement and not nullable, so its value comes from the
				' database on insert. No other column here is marked IsPrimaryKey.
				colvarPk_LinhasProcessoNEE.AutoIncrement = True
				colvarPk_LinhasProcessoNEE.IsNullable = False
				colvarPk_LinhasProcessoNEE.IsPrimaryKey = True
				colvarPk_LinhasProcessoNEE.IsForeignKey = False
				colvarPk_LinhasProcessoNEE.IsReadOnly = False
				schema.Columns.Add(colvarPk_LinhasProcessoNEE)

				Dim colvarAprovadoDirectorTurma As New TableSchema.TableColumn(schema)
				colvarAprovadoDirectorTurma.ColumnName = "AprovadoDirectorTurma"
				' Both approval flags are nullable Boolean columns, so each can be true, false or
				' unset. The Aprovado properties fold unset into False.
				colvarAprovadoDirectorTurma.DataType = DbType.Boolean
				colvarAprovadoDirectorTurma.MaxLength = 0
				colvarAprovadoDirectorTurma.AutoIncrement = False
				colvarAprovadoDirectorTurma.IsNullable = True
				colvarAprovadoDirectorTurma.IsPrimaryKey = False
				colvarAprovadoDirectorTurma.IsForeignKey = False
				colvarAprovadoDirectorTurma.IsReadOnly = False
				schema.Columns.Add(colvarAprovadoDirectorTurma)

				Dim colvarAprovadoDocente As New TableSchema.TableColumn(schema)
				colvarAprovadoDocente.ColumnName = "AprovadoDocente"
				colvarAprovadoDocente.DataType = DbType.Boolean
				colvarAprovadoDocente.MaxLength = 0
				colvarAprovadoDocente.AutoIncrement = False
				colvarAprovadoDocente.IsNullable = True
				colvarAprovadoDocente.IsPrimaryKey = False
				colvarAprovadoDocente.IsForeignKey = False
				colvarAprovadoDocente.IsReadOnly = False
				schema.Columns.Add(colvarAprovadoDocente)

				' FK_Factor and FK_ProcessoNEE are nullable Int32 columns. IsForeignKey is False
				' for them, as for every column in this schema.
				Dim colvarFk_Factor As New TableSchema.TableColumn(schema)
				colvarFk_Factor.ColumnName = "FK_Factor"
				colvarFk_Factor.DataType = DbType.Int32
				colvarFk_Factor.MaxLength = 0
				colvarFk_Factor.AutoIncrement = False
				colvarFk_Factor.IsNullable = True
				colvarFk_Factor.IsPrimaryKey = False
				colvarFk_Factor.IsForeignKey = False
				colvarFk_Factor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Factor)

				Dim colvarFk_ProcessoNEE As New TableSchema.TableColumn(schema)
				colvarFk_ProcessoNEE.ColumnName = "FK_ProcessoNEE"
				colvarFk_ProcessoNEE.DataType = DbType.Int32
				colvarFk_ProcessoNEE.MaxLength = 0
				colvarFk_ProcessoNEE.AutoIncrement = False
				colvarFk_ProcessoNEE.IsNullable = True
				colvarFk_ProcessoNEE.IsPrimaryKey = False
				colvarFk_ProcessoNEE.IsForeignKey = False
				colvarFk_ProcessoNEE.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProcessoNEE)

				' The three Qualificacao columns are nullable strings with MaxLength 0.
				Dim colvarQualificacao As New TableSchema.TableColumn(schema)
				colvarQualificacao.ColumnName = "Qualificacao"
				colvarQualificacao.DataType = DbType.String
				colvarQualificacao.MaxLength = 0
				colvarQualificacao.AutoIncrement = False
				colvarQualificacao.IsNullable = True
				colvarQualificacao.IsPrimaryKey = False
				colvarQualificacao.IsForeignKey = False
				colvarQualificacao.IsReadOnly = False
				schema.Columns.Add(colvarQualificacao)

				Dim colvarQualificacaoDirectorTurma As New TableSchema.TableColumn(schema)
				colvarQualificacaoDirectorTurma.ColumnName = "QualificacaoDirectorTurma"
				colvarQualificacaoDirectorTurma.DataType = DbType.String
				colvarQualificacaoDirectorTurma.MaxLength = 0
				colvarQualificacaoDirectorTurma.AutoIncrement = False
				colvarQualificacaoDirectorTurma.IsNullable = True
				colvarQualificacaoDirectorTurma.IsPrimaryKey = False
				colvarQualificacaoDirectorTurma.IsForeignKey = False
				colvarQualificacaoDirectorTurma.IsReadOnly = False
				schema.Columns.Add(colvarQualificacaoDirectorTurma)

				Dim colvarQualificacaoProfessor As New TableSchema.TableColumn(schema)
				colvarQualificacaoProfessor.ColumnName = "QualificacaoProfessor"
				colvarQualificacaoProfessor.DataType = DbType.String
				colvarQualificacaoProfessor.MaxLength = 0
				colvarQualificacaoProfessor.AutoIncrement = False
				colvarQualificacaoProfessor.IsNullable = True
				colvarQualificacaoProfessor.IsPrimaryKey = False
				colvarQualificacaoProfessor.IsForeignKey = False
				colvarQualificacaoProfessor.IsReadOnly = False
				schema.Columns.Add(colvarQualificacaoProfessor)

				' BaseSchema is set only after the last column is added, so readers of Schema do
				' not get a partial column list from this method.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_LinhasProcessoNEE", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to A_LinhasProcessoNEE. The Schema read inside builds the schema
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a non-nullable Integer, matching the key column's IsNullable False.
		''' </summary>
		<XmlAttribute("Pk_LinhasProcessoNEE")> _
		Public Property Pk_LinhasProcessoNEE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_LinhasProcessoNEE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_LinhasProcessoNEE, value)
			End Set
		End Property

		''' <summary>
		''' An unset AprovadoDirectorTurma reads as False, the same as an explicit False. The setter
		''' always writes a Boolean, so clearing the column needs AprovadoDirectorTurmaHasValue set
		''' to False.
		''' </summary>
		<XmlAttribute("AprovadoDirectorTurma")> _
		Public Property AprovadoDirectorTurma() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoDirectorTurma)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AprovadoDirectorTurma, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. False writes null. True writes False only when the column is null and
		''' keeps an existing True or False. For example, with null stored, setting True makes
		''' AprovadoDirectorTurma read False and this property read True.
		''' </summary>
		<XmlIgnore()> _
		Public Property AprovadoDirectorTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoDirectorTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoDirectorTurma)
				If Not value Then
					SetColumnValue(Columns.AprovadoDirectorTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AprovadoDirectorTurma, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same folding as AprovadoDirectorTurma: null and False both read as False here.
		''' </summary>
		<XmlAttribute("AprovadoDocente")> _
		Public Property AprovadoDocente() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoDocente)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AprovadoDocente, value)
			End Set
		End Property

		''' <summary>
		''' False nulls AprovadoDocente. True on a null column stores False and leaves a present
		''' value alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property AprovadoDocenteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoDocente) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AprovadoDocente)
				If Not value Then
					SetColumnValue(Columns.AprovadoDocente, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AprovadoDocente, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Factor reads as 0, so a stored 0 is indistinguishable here. Use
		''' Fk_FactorHasValue for that.
		''' </summary>
		<XmlAttribute("Fk_Factor")> _
		Public Property Fk_Factor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Factor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Factor, value)
			End Set
		End Property

		''' <summary>
		''' False sets FK_Factor to null. True fills a null column with 0. For example, with 12
		''' stored, setting True keeps 12.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FactorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Factor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Factor)
				If Not value Then
					SetColumnValue(Columns.Fk_Factor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Factor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_ProcessoNEE reads as 0 rather than raising an error.
		''' </summary>
		<XmlAttribute("Fk_ProcessoNEE")> _
		Public Property Fk_ProcessoNEE() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProcessoNEE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProcessoNEE, value)
			End Set
		End Property

		''' <summary>
		''' False writes null. True stores 0 only if no value is present yet.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProcessoNEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProcessoNEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProcessoNEE)
				If Not value Then
					SetColumnValue(Columns.Fk_ProcessoNEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProcessoNEE, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Strings pass through unchanged, with no placeholder for null as the numeric and Boolean
		''' properties use.
		''' </summary>
		<XmlAttribute("Qualificacao")> _
		Public Property Qualificacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Qualificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Qualificacao, value)
			End Set
		End Property

		<XmlAttribute("QualificacaoDirectorTurma")> _
		Public Property QualificacaoDirectorTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.QualificacaoDirectorTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.QualificacaoDirectorTurma, value)
			End Set
		End Property

		<XmlAttribute("QualificacaoProfessor")> _
		Public Property QualificacaoProfessor() As String
			Get
				Return GetColumnValue(Of String)(Columns.QualificacaoProfessor)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.QualificacaoProfessor, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position-based column lookups. Index 0 is PK_LinhasProcessoNEE and index 7 is
		''' QualificacaoProfessor, matching the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_LinhasProcessoNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AprovadoDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AprovadoDocenteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_FactorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProcessoNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property QualificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property QualificacaoDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property QualificacaoProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Every accessor in this class passes these strings to GetColumnValue or SetColumnValue,
		''' so each must equal a ColumnName defined in GetTableSchema. The field x satisfies the
		''' Visual Basic rule that a Structure has at least one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_LinhasProcessoNEE As String = "PK_LinhasProcessoNEE"
			Public Shared AprovadoDirectorTurma As String = "AprovadoDirectorTurma"
			Public Shared AprovadoDocente As String = "AprovadoDocente"
			Public Shared Fk_Factor As String = "FK_Factor"
			Public Shared Fk_ProcessoNEE As String = "FK_ProcessoNEE"
			Public Shared Qualificacao As String = "Qualificacao"
			Public Shared QualificacaoDirectorTurma As String = "QualificacaoDirectorTurma"
			Public Shared QualificacaoProfessor As String = "QualificacaoProfessor"
		End Structure
#End Region
	End Class
End Namespace
