Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_InscricaoProvasEquivFreq table.
	''' </summary>
	<Serializable()> _
	Public Partial Class InscricaoProvasEquivFreq
		Inherits ActiveRecord(Of InscricaoProvasEquivFreq)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record. The schema comes first, then SetDefaults, then MarkNew, so
		''' saving this object inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True uses ForceDefaults instead of SetDefaults, and False makes neither default call.
		''' The record is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The default and loading constructors call this; the useDatabaseDefaults constructor
		''' bypasses it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_InscricaoProvasEquivFreq equals keyID. It does not call MarkNew,
		''' unlike the two new-record constructors.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column and value. Taking the name from the Columns structure keeps it
		''' in step with the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Each constructor runs this before touching column values, so the shared schema is in
		''' place first.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' This builds the schema on first use when BaseSchema is Nothing, which lets the shared
		''' typed column accessors and CreateQuery run without an instance.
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
		''' Ten columns are added in a fixed order. The Typed Columns accessors depend on that order
		''' by index, from 0 for the key to 9 for AlunoExterno, so any insertion or reordering here
		''' must be mirrored there.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name must be the same here and in the AddSchema call below.
				Dim schema As New TableSchema.Table("M_InscricaoProvasEquivFreq", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_InscricaoProvasEquivFreq As New TableSchema.TableColumn(schema)
				colvarPk_InscricaoProvasEquivFreq.ColumnName = "PK_InscricaoProvasEquivFreq"
				colvarPk_InscricaoProvasEquivFreq.DataType = DbType.Int32
				colvarPk_InscricaoProvasEquivFreq.MaxLength = 0
				' The key is auto-increment and not nullable, so its property reads a plain
				' Integer and has no HasValue pair.
				colvarPk_InscricaoProvasEquivFreq.AutoIncrement = True
				colvarPk_InscricaoProvasEquivFreq.IsNullable = False
				colvarPk_InscricaoProvasEquivFreq.IsPrimaryKey = True
				colvarPk_InscricaoProvasEquivFreq.IsForeignKey = False
				colvarPk_InscricaoProvasEquivFreq.IsReadOnly = False
				schema.Columns.Add(colvarPk_InscricaoProvasEquivFreq)

				' AnoLectivo and the four FK_ columns after it are nullable Int32 values that the
				' properties map from null to 0.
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

				Dim colvarApagada As New TableSchema.TableColumn(schema)
				colvarApagada.ColumnName = "Apagada"
				' Apagada is a nullable Boolean, and its getter turns null into False.
				colvarApagada.DataType = DbType.Boolean
				colvarApagada.MaxLength = 0
				colvarApagada.AutoIncrement = False
				colvarApagada.IsNullable = True
				colvarApagada.IsPrimaryKey = False
				colvarApagada.IsForeignKey = False
				colvarApagada.IsReadOnly = False
				schema.Columns.Add(colvarApagada)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				' All four FK_ columns are declared with IsForeignKey False, so the schema
				' describes no relation for any of them.
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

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

				Dim colvarNumeroIdentificacao As New TableSchema.TableColumn(schema)
				colvarNumeroIdentificacao.ColumnName = "NumeroIdentificacao"
				' Both string columns have MaxLength 0 and are nullable. Their properties pass the
				' stored value through without mapping null, and they have no HasValue companion.
				colvarNumeroIdentificacao.DataType = DbType.String
				colvarNumeroIdentificacao.MaxLength = 0
				colvarNumeroIdentificacao.AutoIncrement = False
				colvarNumeroIdentificacao.IsNullable = True
				colvarNumeroIdentificacao.IsPrimaryKey = False
				colvarNumeroIdentificacao.IsForeignKey = False
				colvarNumeroIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarNumeroIdentificacao)

				Dim colvarSituacao As New TableSchema.TableColumn(schema)
				colvarSituacao.ColumnName = "Situacao"
				colvarSituacao.DataType = DbType.String
				colvarSituacao.MaxLength = 0
				colvarSituacao.AutoIncrement = False
				colvarSituacao.IsNullable = True
				colvarSituacao.IsPrimaryKey = False
				colvarSituacao.IsForeignKey = False
				colvarSituacao.IsReadOnly = False
				schema.Columns.Add(colvarSituacao)

				Dim colvarAlunoExterno As New TableSchema.TableColumn(schema)
				colvarAlunoExterno.ColumnName = "AlunoExterno"
				' AlunoExterno is a nullable Boolean handled like Apagada.
				colvarAlunoExterno.DataType = DbType.Boolean
				colvarAlunoExterno.MaxLength = 0
				colvarAlunoExterno.AutoIncrement = False
				colvarAlunoExterno.IsNullable = True
				colvarAlunoExterno.IsPrimaryKey = False
				colvarAlunoExterno.IsForeignKey = False
				colvarAlunoExterno.IsReadOnly = False
				schema.Columns.Add(colvarAlunoExterno)

				' Setting BaseSchema stops later Schema reads from rebuilding. The same object is
				' then registered with the provider under M_InscricaoProvasEquivFreq.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_InscricaoProvasEquivFreq", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query bound to this table's schema, building the schema first through the
		''' Schema property when necessary.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_InscricaoProvasEquivFreq")> _
		Public Property Pk_InscricaoProvasEquivFreq() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_InscricaoProvasEquivFreq)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_InscricaoProvasEquivFreq, value)
			End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				' A null year is read as 0, so 0 cannot be told apart from an unset value without
				' AnoLectivoHasValue.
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

		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes Nothing. True writes 0 only when the column is null: null becomes
				' 0, while a stored year such as 2015 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Apagada")> _
		Public Property Apagada() As Boolean
			Get
				' Null is read as False, so an unset flag and an explicit False look the same
				' here; ApagadaHasValue distinguishes them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Apagada)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Apagada, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ApagadaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Apagada) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores False, so Apagada still reads False but
				' ApagadaHasValue becomes True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Apagada)
				If Not value Then
					SetColumnValue(Columns.Apagada, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Apagada, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno is read as 0; check Fk_AlunoHasValue when 0 must mean something
				' different from missing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Clearing writes Nothing. Setting True fills only a null with 0 and keeps an
				' existing id unchanged.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' The same null-to-0 mapping applies to FK_Escola.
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

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' The same null-to-0 mapping applies to FK_NivelEnsino.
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

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' The same null-to-0 mapping applies to FK_Turma.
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
				' False clears the column, and True changes only a null into 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("NumeroIdentificacao")> _
		Public Property NumeroIdentificacao() As String
			Get
				' There is no null handling here: whatever GetColumnValue returns for the column
				' is handed back as is, and nothing reports whether it is set.
				Return GetColumnValue(Of String)(Columns.NumeroIdentificacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NumeroIdentificacao, value)
			End Set
		End Property

		<XmlAttribute("Situacao")> _
		Public Property Situacao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Situacao)
			End Get
			Set(ByVal value As String)
				' Whatever string is supplied, including Nothing, is written as is.
				SetColumnValue(Columns.Situacao, value)
			End Set
		End Property

		<XmlAttribute("AlunoExterno")> _
		Public Property AlunoExterno() As Boolean
			Get
				' Null is read as False, so a null and a stored False read the same here.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoExterno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AlunoExterno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AlunoExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null stores False, which leaves the getter result unchanged
				' and makes AlunoExternoHasValue True.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AlunoExterno)
				If Not value Then
					SetColumnValue(Columns.AlunoExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlunoExterno, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors use positions, not names. Index 0 is the key because GetTableSchema adds
		''' it first.
		''' </summary>
		Public Shared ReadOnly Property Pk_InscricaoProvasEquivFreqColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ApagadaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property NumeroIdentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property SituacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property AlunoExternoColumn() As TableSchema.TableColumn
			Get
				' Index 9 is AlunoExterno, the last of the ten columns added.
				Return Schema.Columns(9)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These names feed GetColumnValue, SetColumnValue and LoadByParam, and they must match the
		''' ColumnName values in GetTableSchema exactly, including the PK_ and FK_ upper-case
		''' prefixes. x exists only because a Structure needs an instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_InscricaoProvasEquivFreq As String = "PK_InscricaoProvasEquivFreq"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Apagada As String = "Apagada"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared NumeroIdentificacao As String = "NumeroIdentificacao"
			Public Shared Situacao As String = "Situacao"
			Public Shared AlunoExterno As String = "AlunoExterno"
		End Structure
#End Region
	End Class
End Namespace
