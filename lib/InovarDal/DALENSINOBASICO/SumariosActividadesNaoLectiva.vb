Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_SumariosActividadesNaoLectivas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumariosActividadesNaoLectiva
		Inherits ActiveRecord(Of SumariosActividadesNaoLectiva)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new, unsaved record. SetSQLProps must come first so SetDefaults and MarkNew
		''' have the fifteen-column schema to work on.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults is applied only when useDatabaseDefaults is True, so
		''' with False every column starts without defaults before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless, key and column constructors, so each sets defaults the same
		''' way before marking or loading.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches the row whose PK_SumarioActividadeNaoLectiva equals keyID; the record is not
		''' marked new. Defaults are set before the load, so columns the load does not fill keep
		''' their default values.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by one column and value. Passing a name from the Columns structure, such as
		''' Columns.FK_Professor, keeps the string in step with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor and by Schema. GetTableSchema builds the description only
		''' while IsSchemaInitialized is False, so later calls do no work.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Creates the schema on demand, so CreateQuery and the typed column properties can be used
		''' statically without constructing a record first.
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
			If Not IsSchemaInitialized Then
				' Table P_SumariosActividadesNaoLectivas in schema dbo, on the
				' SubSonicProviderEnsinoBasico provider; the same table name is reused when
				' registering.
				Dim schema As New TableSchema.Table("P_SumariosActividadesNaoLectivas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The auto-incremented, non-nullable key is the only column that cannot hold NULL;
				' every column added after it is nullable.
				Dim colvarPk_SumarioActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarPk_SumarioActividadeNaoLectiva.ColumnName = "PK_SumarioActividadeNaoLectiva"
				colvarPk_SumarioActividadeNaoLectiva.DataType = DbType.Int32
				colvarPk_SumarioActividadeNaoLectiva.MaxLength = 0
				colvarPk_SumarioActividadeNaoLectiva.AutoIncrement = True
				colvarPk_SumarioActividadeNaoLectiva.IsNullable = False
				colvarPk_SumarioActividadeNaoLectiva.IsPrimaryKey = True
				colvarPk_SumarioActividadeNaoLectiva.IsForeignKey = False
				colvarPk_SumarioActividadeNaoLectiva.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumarioActividadeNaoLectiva)

				' Free-text column. The property exposes it as a plain String with no parsing or
				' validation here.
				Dim colvarAlunosInscritos As New TableSchema.TableColumn(schema)
				colvarAlunosInscritos.ColumnName = "AlunosInscritos"
				colvarAlunosInscritos.DataType = DbType.String
				colvarAlunosInscritos.MaxLength = 0
				colvarAlunosInscritos.AutoIncrement = False
				colvarAlunosInscritos.IsNullable = True
				colvarAlunosInscritos.IsPrimaryKey = False
				colvarAlunosInscritos.IsForeignKey = False
				colvarAlunosInscritos.IsReadOnly = False
				schema.Columns.Add(colvarAlunosInscritos)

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

				' Both date columns are nullable DateTime values. Their properties report NULL as
				' 1 January 1900.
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

				Dim colvarFK_ActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarFK_ActividadeNaoLectiva.ColumnName = "FK_ActividadeNaoLectiva"
				colvarFK_ActividadeNaoLectiva.DataType = DbType.Int32
				colvarFK_ActividadeNaoLectiva.MaxLength = 0
				colvarFK_ActividadeNaoLectiva.AutoIncrement = False
				colvarFK_ActividadeNaoLectiva.IsNullable = True
				colvarFK_ActividadeNaoLectiva.IsPrimaryKey = False
				colvarFK_ActividadeNaoLectiva.IsForeignKey = False
				colvarFK_ActividadeNaoLectiva.IsReadOnly = False
				schema.Columns.Add(colvarFK_ActividadeNaoLectiva)

				Dim colvarFK_Professor As New TableSchema.TableColumn(schema)
				colvarFK_Professor.ColumnName = "FK_Professor"
				colvarFK_Professor.DataType = DbType.Int32
				colvarFK_Professor.MaxLength = 0
				colvarFK_Professor.AutoIncrement = False
				colvarFK_Professor.IsNullable = True
				colvarFK_Professor.IsPrimaryKey = False
				colvarFK_Professor.IsForeignKey = False
				colvarFK_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFK_Professor)

				' The property names this column Fk_ProfessorActividadeNaoLectiva_New, but the
				' database name begins with an uppercase FK_. The Columns structure holds that
				' mapping.
				Dim colvarFk_ProfessorActividadeNaoLectiva_New As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorActividadeNaoLectiva_New.ColumnName = "FK_ProfessorActividadeNaoLectiva_New"
				colvarFk_ProfessorActividadeNaoLectiva_New.DataType = DbType.Int32
				colvarFk_ProfessorActividadeNaoLectiva_New.MaxLength = 0
				colvarFk_ProfessorActividadeNaoLectiva_New.AutoIncrement = False
				colvarFk_ProfessorActividadeNaoLectiva_New.IsNullable = True
				colvarFk_ProfessorActividadeNaoLectiva_New.IsPrimaryKey = False
				colvarFk_ProfessorActividadeNaoLectiva_New.IsForeignKey = False
				colvarFk_ProfessorActividadeNaoLectiva_New.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorActividadeNaoLectiva_New)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = False
				colvarFk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarFk_Turma)

				' Start and end times are kept as strings, so no time format or ordering between
				' HoraInicio and HoraTermo is checked here.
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

				' The two flag columns are nullable booleans. Their properties report NULL as
				' False.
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

				' Storing BaseSchema stops the lazy rebuild in Schema. Registering with the
				' provider under the table name makes the same column description available to
				' code that resolves tables by name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_SumariosActividadesNaoLectivas", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query bound to this table's schema. Going through Schema guarantees the
		''' description exists even if no record was created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SumarioActividadeNaoLectiva")> _
		Public Property Pk_SumarioActividadeNaoLectiva() As Integer
			Get
				' Read as a plain Integer because the key column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioActividadeNaoLectiva)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumarioActividadeNaoLectiva, value)
			End Set
		End Property

		''' <summary>
		''' String columns need no HasValue companion. The getter returns whatever GetColumnValue
		''' yields, with no placeholder substituted.
		''' </summary>
		<XmlAttribute("AlunosInscritos")> _
		Public Property AlunosInscritos() As String
			Get
				Return GetColumnValue(Of String)(Columns.AlunosInscritos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AlunosInscritos, value)
			End Set
		End Property

		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				' NULL is reported as 0, so a stored 0 and a missing value look alike;
				' AplicacaoOrigemHasValue tells them apart.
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
		''' Excluded from XML, so a serialized record carries only the integer. A NULL
		''' AplicacaoOrigem is written as 0 and becomes a real 0 when read back.
		''' </summary>
		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only if the column is currently NULL; an
				' existing value such as 3 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao() As DateTime
			Get
				' A NULL date is reported as 1900-01-01 rather than DateTime.MinValue. Code
				' comparing dates should check DataGravacaoHasValue instead of testing for that
				' placeholder.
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

		<XmlIgnore()> _
		Public Property DataGravacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True on a NULL column stores 1900-01-01 as a real value, so
				' after saving, DataGravacaoHasValue stays True even though the date is the
				' placeholder.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not value Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				' Same placeholder rule as DataGravacao: NULL comes back as 1 January 1900.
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

		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the date. True fills only a NULL column with 1900-01-01 and keeps
				' an existing date unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoSumario")> _
		Public Property DescricaoSumario() As String
			Get
				' Returned as stored, with no placeholder for NULL.
				Return GetColumnValue(Of String)(Columns.DescricaoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSumario, value)
			End Set
		End Property

		<XmlAttribute("FK_ActividadeNaoLectiva")> _
		Public Property FK_ActividadeNaoLectiva() As Integer
			Get
				' NULL maps to 0; FK_ActividadeNaoLectivaHasValue distinguishes a missing activity
				' link from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_ActividadeNaoLectiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_ActividadeNaoLectiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_ActividadeNaoLectivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_ActividadeNaoLectiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the link, and True on a NULL link writes 0. An existing value is
				' left as it is.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_ActividadeNaoLectiva)
				If Not value Then
					SetColumnValue(Columns.FK_ActividadeNaoLectiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_ActividadeNaoLectiva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("FK_Professor")> _
		Public Property FK_Professor() As Integer
			Get
				' NULL maps to 0, so check FK_ProfessorHasValue before using 0 as a key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Professor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.FK_Professor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FK_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL. True writes 0 only when nothing is stored, so a set professor
				' key survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.FK_Professor)
				If Not value Then
					SetColumnValue(Columns.FK_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.FK_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorActividadeNaoLectiva_New")> _
		Public Property Fk_ProfessorActividadeNaoLectiva_New() As Integer
			Get
				' Reads the uppercase FK_ProfessorActividadeNaoLectiva_New column through the name
				' held in Columns; NULL is reported as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorActividadeNaoLectiva_New)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorActividadeNaoLectiva_New, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorActividadeNaoLectiva_NewHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorActividadeNaoLectiva_New) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same three-way rule as the other nullable integers: False clears the
				' column, True fills NULL with 0, and True on a set value leaves it alone.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorActividadeNaoLectiva_New)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorActividadeNaoLectiva_New, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorActividadeNaoLectiva_New, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' NULL maps to 0; Fk_TurmaHasValue reports whether a class is actually linked.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to NULL. True writes 0 only over NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' Text is stored as given. Nothing here checks that it looks like a time or that
				' it comes before HoraTermo.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		<XmlAttribute("NumeracaoCanceladaPelaGestao")> _
		Public Property NumeracaoCanceladaPelaGestao() As Boolean
			Get
				' NULL reads as False, the same as a stored False.
				' NumeracaoCanceladaPelaGestaoHasValue separates the two cases.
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

		<XmlIgnore()> _
		Public Property NumeracaoCanceladaPelaGestaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the flag to NULL. True on a NULL flag stores False, which turns the
				' unknown state into an explicit False without setting the flag itself.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.NumeracaoCanceladaPelaGestao)
				If Not value Then
					SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeracaoCanceladaPelaGestao, False)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroSumario")> _
		Public Property NumeroSumario() As Integer
			Get
				' NULL reads as 0; NumeroSumarioHasValue says whether a number was ever stored.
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

		<XmlIgnore()> _
		Public Property NumeroSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes 0 only when the column is NULL. An existing
				' number such as 12 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If Not value Then
					SetColumnValue(Columns.NumeroSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroSumario, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SemNumeracao")> _
		Public Property SemNumeracao() As Boolean
			Get
				' NULL reads as False, so a missing value and an explicit False look alike through
				' this getter.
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

		<XmlIgnore()> _
		Public Property SemNumeracaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL column stores False rather than True; only SemNumeracao itself
				' can set the flag.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao)
				If Not value Then
					SetColumnValue(Columns.SemNumeracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SemNumeracao, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed accessors index into the column collection in the order of the Add calls. For
		''' example, HoraInicio is the eleventh column added and is read at index 10.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is AlunosInscritos only while it stays the second column added in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property AlunosInscritosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FK_ActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property FK_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the _New professor link, added after FK_Professor at 7 and before FK_Turma at
		''' 9.
		''' </summary>
		Public Shared ReadOnly Property Fk_ProfessorActividadeNaoLectiva_NewColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Indexes 12 to 14 are the last three columns added: NumeracaoCanceladaPelaGestao,
		''' NumeroSumario and SemNumeracao. Adding a column in the middle of GetTableSchema shifts
		''' every index after it.
		''' </summary>
		Public Shared ReadOnly Property NumeracaoCanceladaPelaGestaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property SemNumeracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property passes to GetColumnValue and
		''' SetColumnValue. Changing one string here changes which column its property reads and
		''' writes.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member; the
			''' column names live in the shared fields.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumarioActividadeNaoLectiva As String = "PK_SumarioActividadeNaoLectiva"
			Public Shared AlunosInscritos As String = "AlunosInscritos"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared DescricaoSumario As String = "DescricaoSumario"
			Public Shared FK_ActividadeNaoLectiva As String = "FK_ActividadeNaoLectiva"
			Public Shared FK_Professor As String = "FK_Professor"
			''' <summary>
			''' The property name starts with Fk_, but the database column starts with uppercase
			''' FK_. This string holds the database spelling.
			''' </summary>
			Public Shared Fk_ProfessorActividadeNaoLectiva_New As String = "FK_ProfessorActividadeNaoLectiva_New"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared NumeracaoCanceladaPelaGestao As String = "NumeracaoCanceladaPelaGestao"
			Public Shared NumeroSumario As String = "NumeroSumario"
			Public Shared SemNumeracao As String = "SemNumeracao"
		End Structure
#End Region
	End Class
End Namespace
