Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIMAGENS
	''' <summary>
	''' This is an ActiveRecord class which wraps the ArmazenamentoDadosAvaliacoesGrafico table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ArmazenamentoDadosAvaliacoesGrafico
		Inherits ActiveRecord(Of ArmazenamentoDadosAvaliacoesGrafico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank row. The schema is built first, then defaults are applied. MarkNew is
		''' called last, so a later Save performs an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' When useDatabaseDefaults is True, ForceDefaults fills columns from the schema's declared
		''' defaults. When it is False, no defaults are applied, unlike the parameterless
		''' constructor. Either way the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared default step for the constructors that apply defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. The schema must exist before LoadByKey can map
		''' columns. Defaults set first are overwritten by the loaded values.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName must be a database column name such as
		''' Columns.Fk_Matricula ("FK_Matricula"), not the property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Entry point used by every constructor and by Schema. The build runs only while
		''' IsSchemaInitialized is False.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily, so CreateQuery and the positional column accessors work
		''' without an instance.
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
		''' Describes the eighteen dbo columns once per type on the "SubSonicProviderImagens"
		''' provider. Their add order, from 0 for the key to 17 for TemInternet, is the index the
		''' Typed Columns properties rely on. Changing the order here without changing those indexes
		''' makes them return the wrong columns.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("ArmazenamentoDadosAvaliacoesGrafico", TableType.Table, DataService.GetInstance("SubSonicProviderImagens"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The key column name is spelled "PK_ArmazenamentoDadosAvaliacoesGraficoes", which
				' differs from the table name. The property, the typed accessor and the Columns
				' entry use that same spelling and must stay in step with it. The key is
				' auto-increment and the only non-nullable column.
				Dim colvarPk_ArmazenamentoDadosAvaliacoesGraficoes As New TableSchema.TableColumn(schema)
				colvarPk_ArmazenamentoDadosAvaliacoesGraficoes.ColumnName = "PK_ArmazenamentoDadosAvaliacoesGraficoes"
				colvarPk_ArmazenamentoDadosAvaliacoesGraficoes.DataType = DbType.Int32
				colvarPk_ArmazenamentoDadosAvaliacoesGraficoes.MaxLength = 0
				colvarPk_ArmazenamentoDadosAvaliacoesGraficoes.AutoIncrement = True
				colvarPk_ArmazenamentoDadosAvaliacoesGraficoes.IsNullable = False
				colvarPk_ArmazenamentoDadosAvaliacoesGraficoes.IsPrimaryKey = True
				colvarPk_ArmazenamentoDadosAvaliacoesGraficoes.IsForeignKey = False
				colvarPk_ArmazenamentoDadosAvaliacoesGraficoes.IsReadOnly = False
				schema.Columns.Add(colvarPk_ArmazenamentoDadosAvaliacoesGraficoes)

				' Every column after the key is declared nullable, which is why each value-type
				' property below has a HasValue companion.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' Designacao is the only string column. It carries MaxLength 0 like the numeric
				' columns.
				Dim colvarDesignacao As New TableSchema.TableColumn(schema)
				colvarDesignacao.ColumnName = "Designacao"
				colvarDesignacao.DataType = DbType.String
				colvarDesignacao.MaxLength = 0
				colvarDesignacao.AutoIncrement = False
				colvarDesignacao.IsNullable = True
				colvarDesignacao.IsPrimaryKey = False
				colvarDesignacao.IsForeignKey = False
				colvarDesignacao.IsReadOnly = False
				schema.Columns.Add(colvarDesignacao)

				' Six foreign-key columns follow: FK_Ano, FK_Disciplina, FK_Escola, FK_Matricula,
				' FK_Professor and FK_TipoAvaliacao. Each names its referenced I_ table and is
				' nullable, so any of these links may be absent.
				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = True
				colvarFk_Ano.IsReadOnly = False
				colvarFk_Ano.ForeignKeyTableName = "I_Ano"
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "I_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "I_Escola"
				schema.Columns.Add(colvarFk_Escola)

				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = True
				colvarFk_Matricula.IsReadOnly = False
				colvarFk_Matricula.ForeignKeyTableName = "I_Matricula"
				schema.Columns.Add(colvarFk_Matricula)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "I_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_TipoAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacao.ColumnName = "FK_TipoAvaliacao"
				colvarFk_TipoAvaliacao.DataType = DbType.Int32
				colvarFk_TipoAvaliacao.MaxLength = 0
				colvarFk_TipoAvaliacao.AutoIncrement = False
				colvarFk_TipoAvaliacao.IsNullable = True
				colvarFk_TipoAvaliacao.IsPrimaryKey = False
				colvarFk_TipoAvaliacao.IsForeignKey = True
				colvarFk_TipoAvaliacao.IsReadOnly = False
				colvarFk_TipoAvaliacao.ForeignKeyTableName = "I_TipoAvaliacao"
				schema.Columns.Add(colvarFk_TipoAvaliacao)

				' Each of the three periods has a decimal grade column followed by a boolean
				' column, which puts grades at positions 9, 11 and 13 and flags at 10, 12 and 14.
				' The schema does not tie a flag to its grade, so nothing here keeps the two in
				' agreement.
				Dim colvarNota1P As New TableSchema.TableColumn(schema)
				colvarNota1P.ColumnName = "Nota1P"
				colvarNota1P.DataType = DbType.Decimal
				colvarNota1P.MaxLength = 0
				colvarNota1P.AutoIncrement = False
				colvarNota1P.IsNullable = True
				colvarNota1P.IsPrimaryKey = False
				colvarNota1P.IsForeignKey = False
				colvarNota1P.IsReadOnly = False
				schema.Columns.Add(colvarNota1P)

				Dim colvarNota1PPositiva As New TableSchema.TableColumn(schema)
				colvarNota1PPositiva.ColumnName = "Nota1PPositiva"
				colvarNota1PPositiva.DataType = DbType.Boolean
				colvarNota1PPositiva.MaxLength = 0
				colvarNota1PPositiva.AutoIncrement = False
				colvarNota1PPositiva.IsNullable = True
				colvarNota1PPositiva.IsPrimaryKey = False
				colvarNota1PPositiva.IsForeignKey = False
				colvarNota1PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota1PPositiva)

				Dim colvarNota2P As New TableSchema.TableColumn(schema)
				colvarNota2P.ColumnName = "Nota2P"
				colvarNota2P.DataType = DbType.Decimal
				colvarNota2P.MaxLength = 0
				colvarNota2P.AutoIncrement = False
				colvarNota2P.IsNullable = True
				colvarNota2P.IsPrimaryKey = False
				colvarNota2P.IsForeignKey = False
				colvarNota2P.IsReadOnly = False
				schema.Columns.Add(colvarNota2P)

				Dim colvarNota2PPositiva As New TableSchema.TableColumn(schema)
				colvarNota2PPositiva.ColumnName = "Nota2PPositiva"
				colvarNota2PPositiva.DataType = DbType.Boolean
				colvarNota2PPositiva.MaxLength = 0
				colvarNota2PPositiva.AutoIncrement = False
				colvarNota2PPositiva.IsNullable = True
				colvarNota2PPositiva.IsPrimaryKey = False
				colvarNota2PPositiva.IsForeignKey = False
				colvarNota2PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota2PPositiva)

				Dim colvarNota3P As New TableSchema.TableColumn(schema)
				colvarNota3P.ColumnName = "Nota3P"
				colvarNota3P.DataType = DbType.Decimal
				colvarNota3P.MaxLength = 0
				colvarNota3P.AutoIncrement = False
				colvarNota3P.IsNullable = True
				colvarNota3P.IsPrimaryKey = False
				colvarNota3P.IsForeignKey = False
				colvarNota3P.IsReadOnly = False
				schema.Columns.Add(colvarNota3P)

				Dim colvarNota3PPositiva As New TableSchema.TableColumn(schema)
				colvarNota3PPositiva.ColumnName = "Nota3PPositiva"
				colvarNota3PPositiva.DataType = DbType.Boolean
				colvarNota3PPositiva.MaxLength = 0
				colvarNota3PPositiva.AutoIncrement = False
				colvarNota3PPositiva.IsNullable = True
				colvarNota3PPositiva.IsPrimaryKey = False
				colvarNota3PPositiva.IsForeignKey = False
				colvarNota3PPositiva.IsReadOnly = False
				schema.Columns.Add(colvarNota3PPositiva)

				' PK_Turma is a plain nullable Int32. Despite the prefix, this schema marks it as
				' neither primary nor foreign key, so no I_ table is attached to it.
				Dim colvarPk_Turma As New TableSchema.TableColumn(schema)
				colvarPk_Turma.ColumnName = "PK_Turma"
				colvarPk_Turma.DataType = DbType.Int32
				colvarPk_Turma.MaxLength = 0
				colvarPk_Turma.AutoIncrement = False
				colvarPk_Turma.IsNullable = True
				colvarPk_Turma.IsPrimaryKey = False
				colvarPk_Turma.IsForeignKey = False
				colvarPk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarPk_Turma)

				' TemComputador and TemInternet are the last two columns, at positions 16 and 17,
				' both nullable booleans.
				Dim colvarTemComputador As New TableSchema.TableColumn(schema)
				colvarTemComputador.ColumnName = "TemComputador"
				colvarTemComputador.DataType = DbType.Boolean
				colvarTemComputador.MaxLength = 0
				colvarTemComputador.AutoIncrement = False
				colvarTemComputador.IsNullable = True
				colvarTemComputador.IsPrimaryKey = False
				colvarTemComputador.IsForeignKey = False
				colvarTemComputador.IsReadOnly = False
				schema.Columns.Add(colvarTemComputador)

				Dim colvarTemInternet As New TableSchema.TableColumn(schema)
				colvarTemInternet.ColumnName = "TemInternet"
				colvarTemInternet.DataType = DbType.Boolean
				colvarTemInternet.MaxLength = 0
				colvarTemInternet.AutoIncrement = False
				colvarTemInternet.IsNullable = True
				colvarTemInternet.IsPrimaryKey = False
				colvarTemInternet.IsForeignKey = False
				colvarTemInternet.IsReadOnly = False
				schema.Columns.Add(colvarTemInternet)

				' The schema becomes visible through BaseSchema, and is registered with the
				' provider under the table name, only after all columns have been added.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderImagens").AddSchema("ArmazenamentoDadosAvaliacoesGrafico", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a Query over this table. It uses Schema so the metadata is built on demand.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read as a plain Integer with no NULL handling, which matches its non-nullable
		''' declaration.
		''' </summary>
		<XmlAttribute("Pk_ArmazenamentoDadosAvaliacoesGraficoes")> _
		Public Property Pk_ArmazenamentoDadosAvaliacoesGraficoes() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ArmazenamentoDadosAvaliacoesGraficoes)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ArmazenamentoDadosAvaliacoesGraficoes, value)
			End Set
		End Property

		''' <summary>
		''' Returns 0 when AnoLectivo is NULL. Use AnoLectivoHasValue to tell NULL from a stored 0.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes Nothing. Setting True only replaces NULL with 0, so an existing
		''' value such as 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Unlike the value-type columns, the string column has no HasValue companion and no
		''' mapping of NULL to a default. The getter returns whatever GetColumnValue(Of String)
		''' yields.
		''' </summary>
		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so 0 here may mean there is no linked I_Ano row.
		''' </summary>
		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		''' <summary>
		''' Same toggle rule as AnoLectivoHasValue, applied to FK_Ano.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. Check Fk_DisciplinaHasValue before using 0 as a key.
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
		''' Setting False clears FK_Disciplina to NULL. Setting True stores 0 only if it was NULL.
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
		''' NULL reads as 0, so a missing school link and a stored 0 are indistinguishable here.
		''' </summary>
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

		''' <summary>
		''' Same NULL/0 toggle rule, applied to FK_Escola.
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

		''' <summary>
		''' Same NULL-to-0 mapping, applied to FK_Matricula.
		''' </summary>
		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL FK_Matricula stores 0, which counts as a value even though it may
		''' match no I_Matricula row.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-0 mapping, applied to FK_Professor.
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
		''' Same toggle rule, applied to FK_Professor.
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
		''' Same NULL-to-0 mapping, applied to FK_TipoAvaliacao.
		''' </summary>
		<XmlAttribute("Fk_TipoAvaliacao")> _
		Public Property Fk_TipoAvaliacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoAvaliacao, value)
			End Set
		End Property

		''' <summary>
		''' Same toggle rule, applied to FK_TipoAvaliacao.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TipoAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoAvaliacao)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoAvaliacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Decimal grade for the first period. NULL reads as 0, so an ungraded row reads the same
		''' as a grade of 0; Nota1PHasValue separates them.
		''' </summary>
		<XmlAttribute("Nota1P")> _
		Public Property Nota1P() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota1P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Nota1P, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL Nota1P stores 0. Setting False clears the grade whatever it was.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota1PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota1P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota1P)
				If Not value Then
					SetColumnValue(Columns.Nota1P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota1P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Boolean getters map NULL to False. An unset flag therefore reads the same as an explicit
		''' False, and only Nota1PPositivaHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("Nota1PPositiva")> _
		Public Property Nota1PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota1PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores NULL. Setting True stores False only when the column was NULL and
		''' keeps an existing True or False. For example, NULL set True becomes False, while True
		''' set True stays True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota1PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota1PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota1PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Second-period grade, with the same NULL-to-0 reading as Nota1P.
		''' </summary>
		<XmlAttribute("Nota2P")> _
		Public Property Nota2P() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota2P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Nota2P, value)
			End Set
		End Property

		''' <summary>
		''' Same toggle rule as Nota1PHasValue, applied to Nota2P.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota2PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota2P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota2P)
				If Not value Then
					SetColumnValue(Columns.Nota2P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota2P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False. Writing Nota2P does not change this flag; it is stored
		''' independently.
		''' </summary>
		<XmlAttribute("Nota2PPositiva")> _
		Public Property Nota2PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota2PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False, not True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota2PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota2PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota2PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Third-period grade, with the same NULL-to-0 reading as Nota1P.
		''' </summary>
		<XmlAttribute("Nota3P")> _
		Public Property Nota3P() As Decimal
			Get
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota3P)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Decimal)
				SetColumnValue(Columns.Nota3P, value)
			End Set
		End Property

		''' <summary>
		''' Same toggle rule, applied to Nota3P.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota3PHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota3P) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Decimal) = GetColumnValue(Of Nullable(Of Decimal))(Columns.Nota3P)
				If Not value Then
					SetColumnValue(Columns.Nota3P, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota3P, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, independent of Nota3P.
		''' </summary>
		<XmlAttribute("Nota3PPositiva")> _
		Public Property Nota3PPositiva() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Nota3PPositiva, value)
			End Set
		End Property

		''' <summary>
		''' Same toggle rule as Nota1PPositivaHasValue, applied to Nota3PPositiva.
		''' </summary>
		<XmlIgnore()> _
		Public Property Nota3PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva)
				If Not value Then
					SetColumnValue(Columns.Nota3PPositiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Nota3PPositiva, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, the same mapping the foreign-key properties use, although this column
		''' is not declared as a key.
		''' </summary>
		<XmlAttribute("Pk_Turma")> _
		Public Property Pk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' Setting False clears PK_Turma. Setting True stores 0 only when it was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Pk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_Turma)
				If Not value Then
					SetColumnValue(Columns.Pk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_Turma, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, so an unset column reads the same as an explicit "no".
		''' </summary>
		<XmlAttribute("TemComputador")> _
		Public Property TemComputador() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemComputador, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a NULL column stores False, which then counts as a value.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemComputadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemComputador)
				If Not value Then
					SetColumnValue(Columns.TemComputador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemComputador, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Same NULL-to-False reading as TemComputador.
		''' </summary>
		<XmlAttribute("TemInternet")> _
		Public Property TemInternet() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemInternet, value)
			End Set
		End Property

		''' <summary>
		''' Same toggle rule, applied to TemInternet.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemInternetHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemInternet)
				If Not value Then
					SetColumnValue(Columns.TemInternet, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemInternet, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each accessor returns the schema column at a fixed position, so these indexes must
		''' follow the add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ArmazenamentoDadosAvaliacoesGraficoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2 is Designacao because it is the third column added, after the key and
		''' AnoLectivo.
		''' </summary>
		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Positions 9 to 14 alternate grade and flag for periods 1 to 3, following the add order.
		''' </summary>
		Public Shared ReadOnly Property Nota1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property TemComputadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17 is the last column added. A new column appended to the schema would take index
		''' 18.
		''' </summary>
		Public Shared ReadOnly Property TemInternetColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the exact database column names passed to GetColumnValue, SetColumnValue and
		''' LoadByParam. The member names differ in case from the column names (Pk_Turma versus
		''' "PK_Turma"), so always pass these strings.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A VB structure must declare at least one instance member. This field meets that
			''' rule; only the shared strings are used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ArmazenamentoDadosAvaliacoesGraficoes As String = "PK_ArmazenamentoDadosAvaliacoesGraficoes"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_TipoAvaliacao As String = "FK_TipoAvaliacao"
			Public Shared Nota1P As String = "Nota1P"
			Public Shared Nota1PPositiva As String = "Nota1PPositiva"
			Public Shared Nota2P As String = "Nota2P"
			Public Shared Nota2PPositiva As String = "Nota2PPositiva"
			Public Shared Nota3P As String = "Nota3P"
			Public Shared Nota3PPositiva As String = "Nota3PPositiva"
			Public Shared Pk_Turma As String = "PK_Turma"
			Public Shared TemComputador As String = "TemComputador"
			Public Shared TemInternet As String = "TemInternet"
		End Structure
#End Region
	End Class
End Namespace
