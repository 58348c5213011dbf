Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSintesesAvaliacao table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSintesesAvaliacao
		Inherits ActiveRecord(Of ProfessorSintesesAvaliacao)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Schema first, then schema defaults, then MarkNew, so a later save is treated as an
		''' insert. SetDefaults and the column accessors both depend on the shared schema already
		''' existing.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped here. With False all ten columns start without defaults, and with
		''' True the base ForceDefaults supplies them. The record is flagged new either way.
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
		''' Loads by primary key value. MarkNew is not called, so the record's state comes from
		''' LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column match. columnName must be a database column name such as those
		''' in Columns, not a property name, because the two differ in the case of the "PK_"/"FK_"
		''' prefix.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by each constructor and by the Schema accessor, so the table schema is ready
		''' before any column access.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema on first use, so the static column properties and CreateQuery
		''' work even when no instance has been created.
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
		''' Built once, guarded by IsSchemaInitialized. The ten columns are added in a fixed order:
		''' key, AppItem, FK_LinhaMatriculaNota, FK_ParametroCurriculoDisciplina, ModifiedOn, Nota,
		''' NotaDescricao, NotaPositiva, Periodo, Sintese. The typed column properties read them by
		''' position 0 to 9, so adding or reordering columns here means renumbering those
		''' properties.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_ProfessorSintesesAvaliacao", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProfessorSinteseAvaliacao As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSinteseAvaliacao.ColumnName = "PK_ProfessorSinteseAvaliacao"
				colvarPk_ProfessorSinteseAvaliacao.DataType = DbType.Int32
				colvarPk_ProfessorSinteseAvaliacao.MaxLength = 0
				' The database generates the key, so a new record has no usable key value until it
				' is saved.
				colvarPk_ProfessorSinteseAvaliacao.AutoIncrement = True
				colvarPk_ProfessorSinteseAvaliacao.IsNullable = False
				colvarPk_ProfessorSinteseAvaliacao.IsPrimaryKey = True
				colvarPk_ProfessorSinteseAvaliacao.IsForeignKey = False
				colvarPk_ProfessorSinteseAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSinteseAvaliacao)

				Dim colvarAppItem As New TableSchema.TableColumn(schema)
				colvarAppItem.ColumnName = "AppItem"
				colvarAppItem.DataType = DbType.Int32
				colvarAppItem.MaxLength = 0
				colvarAppItem.AutoIncrement = False
				colvarAppItem.IsNullable = True
				colvarAppItem.IsPrimaryKey = False
				colvarAppItem.IsForeignKey = False
				colvarAppItem.IsReadOnly = False
				schema.Columns.Add(colvarAppItem)

				Dim colvarFk_LinhaMatriculaNota As New TableSchema.TableColumn(schema)
				colvarFk_LinhaMatriculaNota.ColumnName = "FK_LinhaMatriculaNota"
				colvarFk_LinhaMatriculaNota.DataType = DbType.Int32
				colvarFk_LinhaMatriculaNota.MaxLength = 0
				colvarFk_LinhaMatriculaNota.AutoIncrement = False
				colvarFk_LinhaMatriculaNota.IsNullable = True
				colvarFk_LinhaMatriculaNota.IsPrimaryKey = False
				colvarFk_LinhaMatriculaNota.IsForeignKey = False
				colvarFk_LinhaMatriculaNota.IsReadOnly = False
				schema.Columns.Add(colvarFk_LinhaMatriculaNota)

				Dim colvarFk_ParametroCurriculoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_ParametroCurriculoDisciplina.ColumnName = "FK_ParametroCurriculoDisciplina"
				colvarFk_ParametroCurriculoDisciplina.DataType = DbType.Int32
				colvarFk_ParametroCurriculoDisciplina.MaxLength = 0
				colvarFk_ParametroCurriculoDisciplina.AutoIncrement = False
				colvarFk_ParametroCurriculoDisciplina.IsNullable = True
				colvarFk_ParametroCurriculoDisciplina.IsPrimaryKey = False
				colvarFk_ParametroCurriculoDisciplina.IsForeignKey = False
				colvarFk_ParametroCurriculoDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_ParametroCurriculoDisciplina)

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

				Dim colvarNota As New TableSchema.TableColumn(schema)
				colvarNota.ColumnName = "Nota"
				' Nota is stored as a string, not a number, and so is NotaDescricao. Callers
				' therefore get text back and must do any numeric interpretation themselves.
				colvarNota.DataType = DbType.String
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = False
				colvarNota.IsNullable = True
				colvarNota.IsPrimaryKey = False
				colvarNota.IsForeignKey = False
				colvarNota.IsReadOnly = False
				schema.Columns.Add(colvarNota)

				Dim colvarNotaDescricao As New TableSchema.TableColumn(schema)
				colvarNotaDescricao.ColumnName = "NotaDescricao"
				colvarNotaDescricao.DataType = DbType.String
				colvarNotaDescricao.MaxLength = 0
				colvarNotaDescricao.AutoIncrement = False
				colvarNotaDescricao.IsNullable = True
				colvarNotaDescricao.IsPrimaryKey = False
				colvarNotaDescricao.IsForeignKey = False
				colvarNotaDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNotaDescricao)

				Dim colvarNotaPositiva As New TableSchema.TableColumn(schema)
				colvarNotaPositiva.ColumnName = "NotaPositiva"
				' NotaPositiva is a nullable Boolean column, so it has three database states:
				' true, false and null. The properties below fold null into False.
				colvarNotaPositiva.DataType = DbType.Boolean
				colvarNotaPositiva.MaxLength = 0
				colvarNotaPositiva.AutoIncrement = False
				colvarNotaPositiva.IsNullable = True
				colvarNotaPositiva.IsPrimaryKey = False
				colvarNotaPositiva.IsForeignKey = False
				colvarNotaPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNotaPositiva)

				Dim colvarPeriodo As New TableSchema.TableColumn(schema)
				colvarPeriodo.ColumnName = "Periodo"
				colvarPeriodo.DataType = DbType.Int32
				colvarPeriodo.MaxLength = 0
				colvarPeriodo.AutoIncrement = False
				colvarPeriodo.IsNullable = True
				colvarPeriodo.IsPrimaryKey = False
				colvarPeriodo.IsForeignKey = False
				colvarPeriodo.IsReadOnly = False
				schema.Columns.Add(colvarPeriodo)

				Dim colvarSintese As New TableSchema.TableColumn(schema)
				colvarSintese.ColumnName = "Sintese"
				colvarSintese.DataType = DbType.String
				colvarSintese.MaxLength = 0
				colvarSintese.AutoIncrement = False
				colvarSintese.IsNullable = True
				colvarSintese.IsPrimaryKey = False
				colvarSintese.IsForeignKey = False
				colvarSintese.IsReadOnly = False
				schema.Columns.Add(colvarSintese)

				' BaseSchema is what Schema and the column properties return. The provider
				' registration makes the schema available to the named provider under the table
				' name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorSintesesAvaliacao", schema)
			End If
		End Sub

		''' <summary>
		''' Uses the Schema accessor, which builds the schema if needed, so this is safe to call
		''' before any constructor has run.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorSinteseAvaliacao")> _
		Public Property Pk_ProfessorSinteseAvaliacao() As Integer
			Get
				' The key column is non-nullable, so it is read as a plain Integer with no
				' fallback.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSinteseAvaliacao)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSinteseAvaliacao, value)
			End Set
		End Property

		<XmlAttribute("AppItem")> _
		Public Property AppItem() As Integer
			Get
				' A null AppItem reads as 0, indistinguishable from a stored 0. Check
				' AppItemHasValue when the difference matters.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any assignment stores a non-null value, so AppItemHasValue is True afterwards,
				' even when 0 is assigned.
				SetColumnValue(Columns.AppItem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AppItemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True only replaces a null with 0 and keeps
				' any existing number. For example, null then True stores 0, and 7 then True stays
				' 7.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AppItem)
				If Not value Then
					SetColumnValue(Columns.AppItem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AppItem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_LinhaMatriculaNota")> _
		Public Property Fk_LinhaMatriculaNota() As Integer
			Get
				' Null reads as 0. Fk_LinhaMatriculaNotaHasValue separates "no link" from a stored
				' 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNota)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_LinhaMatriculaNota, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaNotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as the other HasValue setters: False clears to null, and True fills
				' only a null, with 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_LinhaMatriculaNota)
				If Not value Then
					SetColumnValue(Columns.Fk_LinhaMatriculaNota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_LinhaMatriculaNota, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ParametroCurriculoDisciplina")> _
		Public Property Fk_ParametroCurriculoDisciplina() As Integer
			Get
				' Null reads as 0, like the other nullable integer columns.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ParametroCurriculoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ParametroCurriculoDisciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ParametroCurriculoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ParametroCurriculoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the column is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ParametroCurriculoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_ParametroCurriculoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ParametroCurriculoDisciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A null ModifiedOn reads back as 1 January 1900, so that date and a null are
				' indistinguishable here. ModifiedOnHasValue gives the real state.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Stores whatever date is passed. Nothing in this class sets ModifiedOn
				' automatically on save.
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True replaces a null with 1900-01-01 and leaves an existing
				' date untouched.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota() As String
			Get
				' String columns get no null substitution in this class, unlike the value-type
				' properties, and have no HasValue companion.
				Return GetColumnValue(Of String)(Columns.Nota)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota, value)
			End Set
		End Property

		<XmlAttribute("NotaDescricao")> _
		Public Property NotaDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaDescricao, value)
			End Set
		End Property

		<XmlAttribute("NotaPositiva")> _
		Public Property NotaPositiva() As Boolean
			Get
				' Null reads as False, so a null and a stored false look the same through this
				' property. NotaPositivaHasValue tells them apart.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NotaPositiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NotaPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True replaces a null with False, so "has value" does not
				' imply positive. For example, null then True stores false and NotaPositiva still
				' reads False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NotaPositiva)
				If Not value Then
					SetColumnValue(Columns.NotaPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NotaPositiva, False)
				End If
			End Set
		End Property

		<XmlAttribute("Periodo")> _
		Public Property Periodo() As Integer
			Get
				' A null Periodo reads as 0, the same as a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True fills a null with 0 and keeps an existing period.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Periodo)
				If Not value Then
					SetColumnValue(Columns.Periodo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Periodo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Sintese")> _
		Public Property Sintese() As String
			Get
				' Returned as typed by GetColumnValue, with no fallback value added here.
				Return GetColumnValue(Of String)(Columns.Sintese)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sintese, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Indices 1 to 9 below follow the
		''' same add order.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProfessorSinteseAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AppItemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_LinhaMatriculaNotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ParametroCurriculoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is ModifiedOn in this table. ProfessorSintesesAvaliacaoIntercalar has no
		''' ModifiedOn, so the same property names there sit at different indices.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property NotaDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NotaPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property SinteseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The column name strings passed to GetColumnValue, SetColumnValue and LoadByParam. Each
		''' must equal the ColumnName given in GetTableSchema exactly, including the upper-case
		''' "PK_"/"FK_" prefixes, which differ from the "Pk_"/"Fk_" property and XmlAttribute names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic structure needs at least one instance member. All the
			''' names are shared, so the structure is never instantiated for them.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ProfessorSinteseAvaliacao As String = "PK_ProfessorSinteseAvaliacao"
			Public Shared AppItem As String = "AppItem"
			Public Shared Fk_LinhaMatriculaNota As String = "FK_LinhaMatriculaNota"
			Public Shared Fk_ParametroCurriculoDisciplina As String = "FK_ParametroCurriculoDisciplina"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared Nota As String = "Nota"
			Public Shared NotaDescricao As String = "NotaDescricao"
			Public Shared NotaPositiva As String = "NotaPositiva"
			Public Shared Periodo As String = "Periodo"
			Public Shared Sintese As String = "Sintese"
		End Structure
#End Region
	End Class
End Namespace
