Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the A_SumarioApoioIndividual table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumarioApoioIndividual
		Inherits ActiveRecord(Of SumarioApoioIndividual)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The schema is set up first so that SetDefaults has
		''' column definitions to fill. MarkNew comes last so a later save treats the row as new
		''' rather than as an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Database defaults are applied only when useDatabaseDefaults is True. With False, neither
		''' ForceDefaults nor SetDefaults runs, so the columns start unset, but the record is still
		''' marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Gives the constructors one shared call site for the base SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value. Defaults are applied first and then
		''' overwritten by whatever LoadByKey reads. MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column to a value. columnName should be one of the strings
		''' in the Columns structure, such as Columns.Grupo, so that it matches a name registered in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first. It delegates to GetTableSchema, which only builds
		''' the schema when IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the table schema lazily on first access, so shared members such as CreateQuery
		''' and the typed column properties work before any instance has been constructed.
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
		''' Builds the column metadata for A_SumarioApoioIndividual and registers it with the
		''' SubSonicProviderEnsinoBasico provider; the IsSchemaInitialized guard keeps repeat calls
		''' from rebuilding or re-registering it. The order of the Columns.Add calls fixes the
		''' indexes used by the typed column properties, so inserting or reordering a column here
		''' shifts every index after it.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The table is resolved through the named provider instance, so this record's
				' database access goes through that provider's configuration.
				Dim schema As New TableSchema.Table("A_SumarioApoioIndividual", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key column is auto-increment and not nullable, so the database supplies its
				' value on insert.
				Dim colvarPk_SumarioApoioIndividual As New TableSchema.TableColumn(schema)
				colvarPk_SumarioApoioIndividual.ColumnName = "PK_SumarioApoioIndividual"
				colvarPk_SumarioApoioIndividual.DataType = DbType.Int32
				colvarPk_SumarioApoioIndividual.MaxLength = 0
				colvarPk_SumarioApoioIndividual.AutoIncrement = True
				colvarPk_SumarioApoioIndividual.IsNullable = False
				colvarPk_SumarioApoioIndividual.IsPrimaryKey = True
				colvarPk_SumarioApoioIndividual.IsForeignKey = False
				colvarPk_SumarioApoioIndividual.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumarioApoioIndividual)

				' Every column from here on is nullable, which is why the matching non-string
				' properties return a fallback for null and have a HasValue companion.
				Dim colvarDataGravacao As New TableSchema.TableColumn(schema)
				colvarDataGravacao.ColumnName = "DataGravacao"
				colvarDataGravacao.DataType = DbType.DateTime
				colvarDataGravacao.MaxLength = 0
				colvarDataGravacao.AutoIncrement = False
				colvarDataGravacao.IsNullable = True
				colvarDataGravacao.IsPrimaryKey = False
				colvarDataGravacao.IsForeignKey = False
				colvarDataGravacao.IsReadOnly = False
				schema.Columns.Add(colvarDataGravacao)

				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				Dim colvarDescricaoSumario As New TableSchema.TableColumn(schema)
				colvarDescricaoSumario.ColumnName = "DescricaoSumario"
				colvarDescricaoSumario.DataType = DbType.String
				colvarDescricaoSumario.MaxLength = 0
				colvarDescricaoSumario.AutoIncrement = False
				colvarDescricaoSumario.IsNullable = True
				colvarDescricaoSumario.IsPrimaryKey = False
				colvarDescricaoSumario.IsForeignKey = False
				colvarDescricaoSumario.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSumario)

				' The three FK_ columns are declared as plain Int32 with IsForeignKey False, and a
				' null in any of them reads back as 0 through its property.
				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_ProfessorAulasApoioIndividual As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorAulasApoioIndividual.ColumnName = "FK_ProfessorAulasApoioIndividual"
				colvarFk_ProfessorAulasApoioIndividual.DataType = DbType.Int32
				colvarFk_ProfessorAulasApoioIndividual.MaxLength = 0
				colvarFk_ProfessorAulasApoioIndividual.AutoIncrement = False
				colvarFk_ProfessorAulasApoioIndividual.IsNullable = True
				colvarFk_ProfessorAulasApoioIndividual.IsPrimaryKey = False
				colvarFk_ProfessorAulasApoioIndividual.IsForeignKey = False
				colvarFk_ProfessorAulasApoioIndividual.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorAulasApoioIndividual)

				Dim colvarGrupo As New TableSchema.TableColumn(schema)
				colvarGrupo.ColumnName = "Grupo"
				colvarGrupo.DataType = DbType.String
				colvarGrupo.MaxLength = 0
				colvarGrupo.AutoIncrement = False
				colvarGrupo.IsNullable = True
				colvarGrupo.IsPrimaryKey = False
				colvarGrupo.IsForeignKey = False
				colvarGrupo.IsReadOnly = False
				schema.Columns.Add(colvarGrupo)

				' Start and end times are stored as strings rather than DateTime, so no time
				' parsing or checking happens at this layer.
				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				' Both Boolean flags are nullable, so their properties map null to False and need
				' HasValue to tell a stored False from no value.
				Dim colvarNumeracaoCanceladaPelaGestao As New TableSchema.TableColumn(schema)
				colvarNumeracaoCanceladaPelaGestao.ColumnName = "NumeracaoCanceladaPelaGestao"
				colvarNumeracaoCanceladaPelaGestao.DataType = DbType.Boolean
				colvarNumeracaoCanceladaPelaGestao.MaxLength = 0
				colvarNumeracaoCanceladaPelaGestao.AutoIncrement = False
				colvarNumeracaoCanceladaPelaGestao.IsNullable = True
				colvarNumeracaoCanceladaPelaGestao.IsPrimaryKey = False
				colvarNumeracaoCanceladaPelaGestao.IsForeignKey = False
				colvarNumeracaoCanceladaPelaGestao.IsReadOnly = False
				schema.Columns.Add(colvarNumeracaoCanceladaPelaGestao)

				Dim colvarNumeroSumario As New TableSchema.TableColumn(schema)
				colvarNumeroSumario.ColumnName = "NumeroSumario"
				colvarNumeroSumario.DataType = DbType.Int32
				colvarNumeroSumario.MaxLength = 0
				colvarNumeroSumario.AutoIncrement = False
				colvarNumeroSumario.IsNullable = True
				colvarNumeroSumario.IsPrimaryKey = False
				colvarNumeroSumario.IsForeignKey = False
				colvarNumeroSumario.IsReadOnly = False
				schema.Columns.Add(colvarNumeroSumario)

				Dim colvarSemNumeracao As New TableSchema.TableColumn(schema)
				colvarSemNumeracao.ColumnName = "SemNumeracao"
				colvarSemNumeracao.DataType = DbType.Boolean
				colvarSemNumeracao.MaxLength = 0
				colvarSemNumeracao.AutoIncrement = False
				colvarSemNumeracao.IsNullable = True
				colvarSemNumeracao.IsPrimaryKey = False
				colvarSemNumeracao.IsForeignKey = False
				colvarSemNumeracao.IsReadOnly = False
				schema.Columns.Add(colvarSemNumeracao)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				' BaseSchema is assigned only after all fourteen columns are added. It is what
				' Schema returns and what the per-column reads and writes rely on.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("A_SumarioApoioIndividual", schema)
			End If
		End Sub

		''' <summary>
		''' Reading Schema triggers the lazy build if needed, so a query can be created without an
		''' instance.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a non-nullable Integer, unlike the other numeric columns, because the key column
		''' is declared not nullable.
		''' </summary>
		<XmlAttribute("Pk_SumarioApoioIndividual")> _
		Public Property Pk_SumarioApoioIndividual() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioApoioIndividual)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioApoioIndividual, value)
			End Set
		End Property

		''' <summary>
		''' A null DataGravacao reads back as the fixed placeholder DateTime built below rather than
		''' failing. Callers that must tell null from that value should check DataGravacaoHasValue.
		''' Writing through this setter always stores a non-null value.
		''' </summary>
		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataGravacao, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so only the value attribute is serialized. The getter reports whether
		''' the column is non-null. Setting False clears the column to null. Setting True stores the
		''' placeholder only when the column is currently null and leaves an existing value
		''' untouched, so True never overwrites real data.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataGravacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not value Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same null handling as DataGravacao: null reads as the placeholder DateTime, so
		''' check DataSumarioHasValue before trusting the value.
		''' </summary>
		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		''' <summary>
		''' Setting False nulls DataSumario. Setting True fills in the placeholder only when the
		''' column is null; a stored value is kept as it is.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Returned as stored, so a null column comes back as Nothing rather than an empty string.
		''' String columns have no HasValue companion.
		''' </summary>
		<XmlAttribute("DescricaoSumario")> _
		Public Property DescricaoSumario() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSumario, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so without Fk_DisciplinaHasValue a caller cannot tell a missing value
		''' from a stored 0.
		''' </summary>
		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Disciplina, value)
			End Set
		End Property

		''' <summary>
		''' False clears FK_Disciplina to null. True writes 0 only when the column is currently
		''' null, so a stored 7 stays 7 and a null becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same mapping as Fk_Disciplina: a null FK_Professor reads as 0.
		''' </summary>
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Professor, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores null. Setting True on a null FK_Professor stores 0, while an
		''' existing value is left alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; use the HasValue companion to distinguish a missing value from a stored
		''' 0.
		''' </summary>
		<XmlAttribute("Fk_ProfessorAulasApoioIndividual")> _
		Public Property Fk_ProfessorAulasApoioIndividual() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAulasApoioIndividual)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorAulasApoioIndividual, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same three cases as the other HasValue setters: False nulls the column, True
		''' on null stores 0, and True on an existing value does nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ProfessorAulasApoioIndividualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAulasApoioIndividual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorAulasApoioIndividual)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorAulasApoioIndividual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorAulasApoioIndividual, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Passed through unchanged, including Nothing.
		''' </summary>
		<XmlAttribute("Grupo")> _
		Public Property Grupo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Grupo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Grupo, value)
			End Set
		End Property

		''' <summary>
		''' No format is enforced here, so any text, or Nothing, can be assigned.
		''' </summary>
		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		''' <summary>
		''' As with HoraInicio, the value is not checked against the start time at this layer.
		''' </summary>
		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		''' <summary>
		''' A null flag reads as False, the same as an explicit False;
		''' NumeracaoCanceladaPelaGestaoHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("NumeracaoCanceladaPelaGestao")> _
		Public Property NumeracaoCanceladaPelaGestao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column writes False, so the getter's result is unchanged but the
		''' column becomes non-null. Setting False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeracaoCanceladaPelaGestaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao)
				If Not value Then
					SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so a stored 0 and a missing number look the same through this property.
		''' </summary>
		<XmlAttribute("NumeroSumario")> _
		Public Property NumeroSumario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroSumario, value)
			End Set
		End Property

		''' <summary>
		''' False nulls NumeroSumario. True on null stores 0, and True on an existing number leaves
		''' it unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumeroSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroSumario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as False; use SemNumeracaoHasValue to tell it from a stored False.
		''' </summary>
		<XmlAttribute("SemNumeracao")> _
		Public Property SemNumeracao() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.SemNumeracao, value)
			End Set
		End Property

		''' <summary>
		''' True on a null SemNumeracao stores False, and False clears it to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property SemNumeracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao)
				If Not value Then
					SetColumnValue(Columns.SemNumeracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SemNumeracao, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Nothing in this class fills the value in, so whatever the caller assigns is what is
		''' stored.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each index is a position in the order GetTableSchema adds columns: 0 is the key, 1 is
		''' DataGravacao, and so on up to 13 for ModifiedBy. Going through Schema builds the schema
		''' first if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioApoioIndividualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 because FK_Disciplina is the fifth column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorAulasApoioIndividualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property GrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property NumeracaoCanceladaPelaGestaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property SemNumeracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				' Index 13 is the last of the fourteen columns. Adding a column before ModifiedBy
				' in GetTableSchema would make this return a different column.
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names that the properties pass to GetColumnValue and
		''' SetColumnValue. These names differ in case from the property names for the key and FK_
		''' columns; for example, Fk_Disciplina maps to "FK_Disciplina".
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB Structure must declare at least one instance member, which is why this field
			''' exists alongside the shared names.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are Shared fields, not constants, so assigning one at run time would redirect
			''' every property and query that reads it.
			''' </summary>
			Public Shared Pk_SumarioApoioIndividual As String = "PK_SumarioApoioIndividual"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared DescricaoSumario As String = "DescricaoSumario"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_ProfessorAulasApoioIndividual As String = "FK_ProfessorAulasApoioIndividual"
			Public Shared Grupo As String = "Grupo"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared NumeracaoCanceladaPelaGestao As String = "NumeracaoCanceladaPelaGestao"
			Public Shared NumeroSumario As String = "NumeroSumario"
			Public Shared SemNumeracao As String = "SemNumeracao"
			Public Shared ModifiedBy As String = "ModifiedBy"
		End Structure
#End Region
	End Class
End Namespace
