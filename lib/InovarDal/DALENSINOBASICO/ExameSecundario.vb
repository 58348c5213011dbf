Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_ExameSecundario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ExameSecundario
		Inherits ActiveRecord(Of ExameSecundario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved exam record. Building the schema first is needed because SetDefaults
		''' and the column accessors resolve columns through it. MarkNew runs last, so saving
		''' inserts a new row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults entirely. ForceDefaults runs only when
		''' useDatabaseDefaults is True, so passing False yields a record with no defaults applied,
		''' still marked new.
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
		''' Fetches an existing exam by primary key through LoadByKey. Unlike the two constructors
		''' above, it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches the row whose named column equals columnValue. Pass a Columns constant such as
		''' Columns.Fk_Aluno, which is "FK_Aluno", so the name matches the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor. The guard inside GetTableSchema makes calls after the
		''' first one cheap.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Triggers the one-time schema build if nothing has built it yet. This is why the static
		''' typed-column properties and CreateQuery are usable without an instance.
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
		''' Describes the fourteen columns of the exam table, then stores the result in BaseSchema
		''' and registers it with the provider. The IsSchemaInitialized check means it runs once.
		''' The Add order defines the indexes 0 to 13 that the Typed Columns region depends on.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Both this lookup and the AddSchema registration at the end name the same
				' provider, so the schema belongs to the provider it is registered with.
				Dim schema As New TableSchema.Table("M_ExameSecundario", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Primary key: non-nullable and auto-increment, so its value comes from the
				' database on insert. It is the only column not declared nullable.
				Dim colvarPk_ExameSecundario As New TableSchema.TableColumn(schema)
				colvarPk_ExameSecundario.ColumnName = "PK_ExameSecundario"
				colvarPk_ExameSecundario.DataType = DbType.Int32
				colvarPk_ExameSecundario.MaxLength = 0
				colvarPk_ExameSecundario.AutoIncrement = True
				colvarPk_ExameSecundario.IsNullable = False
				colvarPk_ExameSecundario.IsPrimaryKey = True
				colvarPk_ExameSecundario.IsForeignKey = False
				colvarPk_ExameSecundario.IsReadOnly = False
				schema.Columns.Add(colvarPk_ExameSecundario)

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

				Dim colvarCodDisciplina As New TableSchema.TableColumn(schema)
				colvarCodDisciplina.ColumnName = "CodDisciplina"
				colvarCodDisciplina.DataType = DbType.String
				colvarCodDisciplina.MaxLength = 0
				colvarCodDisciplina.AutoIncrement = False
				colvarCodDisciplina.IsNullable = True
				colvarCodDisciplina.IsPrimaryKey = False
				colvarCodDisciplina.IsForeignKey = False
				colvarCodDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarCodDisciplina)

				Dim colvarCodExame As New TableSchema.TableColumn(schema)
				colvarCodExame.ColumnName = "CodExame"
				colvarCodExame.DataType = DbType.String
				colvarCodExame.MaxLength = 0
				colvarCodExame.AutoIncrement = False
				colvarCodExame.IsNullable = True
				colvarCodExame.IsPrimaryKey = False
				colvarCodExame.IsForeignKey = False
				colvarCodExame.IsReadOnly = False
				schema.Columns.Add(colvarCodExame)

				' ExamePontos, ExameValores and Final are declared as strings, not numbers, so any
				' numeric handling of them happens outside this class.
				Dim colvarExamePontos As New TableSchema.TableColumn(schema)
				colvarExamePontos.ColumnName = "ExamePontos"
				colvarExamePontos.DataType = DbType.String
				colvarExamePontos.MaxLength = 0
				colvarExamePontos.AutoIncrement = False
				colvarExamePontos.IsNullable = True
				colvarExamePontos.IsPrimaryKey = False
				colvarExamePontos.IsForeignKey = False
				colvarExamePontos.IsReadOnly = False
				schema.Columns.Add(colvarExamePontos)

				Dim colvarExameValores As New TableSchema.TableColumn(schema)
				colvarExameValores.ColumnName = "ExameValores"
				colvarExameValores.DataType = DbType.String
				colvarExameValores.MaxLength = 0
				colvarExameValores.AutoIncrement = False
				colvarExameValores.IsNullable = True
				colvarExameValores.IsPrimaryKey = False
				colvarExameValores.IsForeignKey = False
				colvarExameValores.IsReadOnly = False
				schema.Columns.Add(colvarExameValores)

				Dim colvarFase As New TableSchema.TableColumn(schema)
				colvarFase.ColumnName = "Fase"
				colvarFase.DataType = DbType.Int32
				colvarFase.MaxLength = 0
				colvarFase.AutoIncrement = False
				colvarFase.IsNullable = True
				colvarFase.IsPrimaryKey = False
				colvarFase.IsForeignKey = False
				colvarFase.IsReadOnly = False
				schema.Columns.Add(colvarFase)

				Dim colvarFinal As New TableSchema.TableColumn(schema)
				colvarFinal.ColumnName = "Final"
				colvarFinal.DataType = DbType.String
				colvarFinal.MaxLength = 0
				colvarFinal.AutoIncrement = False
				colvarFinal.IsNullable = True
				colvarFinal.IsPrimaryKey = False
				colvarFinal.IsForeignKey = False
				colvarFinal.IsReadOnly = False
				schema.Columns.Add(colvarFinal)

				Dim colvarFk_Aluno As New TableSchema.TableColumn(schema)
				colvarFk_Aluno.ColumnName = "FK_Aluno"
				colvarFk_Aluno.DataType = DbType.Int32
				colvarFk_Aluno.MaxLength = 0
				colvarFk_Aluno.AutoIncrement = False
				colvarFk_Aluno.IsNullable = True
				colvarFk_Aluno.IsPrimaryKey = False
				colvarFk_Aluno.IsForeignKey = False
				colvarFk_Aluno.IsReadOnly = False
				schema.Columns.Add(colvarFk_Aluno)

				Dim colvarIngresso As New TableSchema.TableColumn(schema)
				colvarIngresso.ColumnName = "Ingresso"
				colvarIngresso.DataType = DbType.String
				colvarIngresso.MaxLength = 0
				colvarIngresso.AutoIncrement = False
				colvarIngresso.IsNullable = True
				colvarIngresso.IsPrimaryKey = False
				colvarIngresso.IsForeignKey = False
				colvarIngresso.IsReadOnly = False
				schema.Columns.Add(colvarIngresso)

				' Interno is the only Boolean column. Its property maps null to False, so its
				' HasValue companion is needed to tell a stored False from no value.
				Dim colvarInterno As New TableSchema.TableColumn(schema)
				colvarInterno.ColumnName = "Interno"
				colvarInterno.DataType = DbType.Boolean
				colvarInterno.MaxLength = 0
				colvarInterno.AutoIncrement = False
				colvarInterno.IsNullable = True
				colvarInterno.IsPrimaryKey = False
				colvarInterno.IsForeignKey = False
				colvarInterno.IsReadOnly = False
				schema.Columns.Add(colvarInterno)

				Dim colvarOutras As New TableSchema.TableColumn(schema)
				colvarOutras.ColumnName = "Outras"
				colvarOutras.DataType = DbType.String
				colvarOutras.MaxLength = 0
				colvarOutras.AutoIncrement = False
				colvarOutras.IsNullable = True
				colvarOutras.IsPrimaryKey = False
				colvarOutras.IsForeignKey = False
				colvarOutras.IsReadOnly = False
				schema.Columns.Add(colvarOutras)

				' The column name contains accented characters. The Columns constant, the
				' XmlAttribute name and the property name all repeat this spelling exactly, so it
				' must not be changed in only one place.
				Dim colvarReapreciação As New TableSchema.TableColumn(schema)
				colvarReapreciação.ColumnName = "Reapreciação"
				colvarReapreciação.DataType = DbType.String
				colvarReapreciação.MaxLength = 0
				colvarReapreciação.AutoIncrement = False
				colvarReapreciação.IsNullable = True
				colvarReapreciação.IsPrimaryKey = False
				colvarReapreciação.IsForeignKey = False
				colvarReapreciação.IsReadOnly = False
				schema.Columns.Add(colvarReapreciação)

				' FK_Nivel is added last and sits at index 13, which Fk_NivelColumn reads.
				Dim colvarFk_Nivel As New TableSchema.TableColumn(schema)
				colvarFk_Nivel.ColumnName = "FK_Nivel"
				colvarFk_Nivel.DataType = DbType.Int32
				colvarFk_Nivel.MaxLength = 0
				colvarFk_Nivel.AutoIncrement = False
				colvarFk_Nivel.IsNullable = True
				colvarFk_Nivel.IsPrimaryKey = False
				colvarFk_Nivel.IsForeignKey = False
				colvarFk_Nivel.IsReadOnly = False
				schema.Columns.Add(colvarFk_Nivel)

				' Setting BaseSchema is what ends the rebuilding in the Schema property.
				' Registering under "M_ExameSecundario" makes the description available through
				' the named provider.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_ExameSecundario", schema)
			End If
		End Sub

		''' <summary>
		''' Builds a query on this table. It uses the Schema property, so the schema is created
		''' first if needed.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer with no null mapping, matching the key's non-nullable
		''' declaration.
		''' </summary>
		<XmlAttribute("Pk_ExameSecundario")> _
		Public Property Pk_ExameSecundario() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ExameSecundario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ExameSecundario, value)
			End Set
		End Property

		''' <summary>
		''' A null school year reads as 0. For example, a stored 2 comes back as 2, and a null comes
		''' back as 0 with AnoLectivoHasValue False.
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
		''' XmlIgnore keeps this flag out of serialized output. Setting True only fills a null with
		''' 0 and never overwrites a stored year. Setting False writes null back to the column.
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
		''' Strings have no placeholder: the getter passes through whatever GetColumnValue yields
		''' for a null column.
		''' </summary>
		<XmlAttribute("CodDisciplina")> _
		Public Property CodDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodDisciplina, value)
			End Set
		End Property

		<XmlAttribute("CodExame")> _
		Public Property CodExame() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodExame)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodExame, value)
			End Set
		End Property

		<XmlAttribute("ExamePontos")> _
		Public Property ExamePontos() As String
			Get
				Return GetColumnValue(Of String)(Columns.ExamePontos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ExamePontos, value)
			End Set
		End Property

		<XmlAttribute("ExameValores")> _
		Public Property ExameValores() As String
			Get
				Return GetColumnValue(Of String)(Columns.ExameValores)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ExameValores, value)
			End Set
		End Property

		''' <summary>
		''' A null phase reads as 0, which is indistinguishable from a stored 0 unless FaseHasValue
		''' is checked.
		''' </summary>
		<XmlAttribute("Fase")> _
		Public Property Fase() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fase)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fase, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a column that already holds 2 leaves it at 2. On a null column it writes
		''' 0, after which FaseHasValue reads True and Fase reads 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property FaseHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fase) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fase)
				If Not value Then
					SetColumnValue(Columns.Fase, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fase, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Final")> _
		Public Property Final() As String
			Get
				Return GetColumnValue(Of String)(Columns.Final)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Final, value)
			End Set
		End Property

		''' <summary>
		''' The property uses the spelling Fk_Aluno while the column is FK_Aluno. Columns.Fk_Aluno
		''' carries the database spelling into GetColumnValue and SetColumnValue.
		''' </summary>
		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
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

		''' <summary>
		''' False clears the column to null. True inserts the placeholder 0 only when the column is
		''' null, so an existing student reference is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Ingresso")> _
		Public Property Ingresso() As String
			Get
				Return GetColumnValue(Of String)(Columns.Ingresso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Ingresso, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as False. Because XML serialization reads this getter, a null is written out
		''' as False and comes back as a stored False.
		''' </summary>
		<XmlAttribute("Interno")> _
		Public Property Interno() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Interno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Interno, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores False, so after that InternoHasValue is True while
		''' Interno still reads False. Setting it to False clears the column to null.
		''' </summary>
		<XmlIgnore()> _
		Public Property InternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Interno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Interno)
				If Not value Then
					SetColumnValue(Columns.Interno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Interno, False)
				End If
			End Set
		End Property

		<XmlAttribute("Outras")> _
		Public Property Outras() As String
			Get
				Return GetColumnValue(Of String)(Columns.Outras)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Outras, value)
			End Set
		End Property

		''' <summary>
		''' The accented name is used as is in the XML attribute, the property and the column
		''' lookup.
		''' </summary>
		<XmlAttribute("Reapreciação")> _
		Public Property Reapreciação() As String
			Get
				Return GetColumnValue(Of String)(Columns.Reapreciação)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Reapreciação, value)
			End Set
		End Property

		''' <summary>
		''' A null level reads as 0, the same value a real key of 0 would give.
		''' </summary>
		<XmlAttribute("Fk_Nivel")> _
		Public Property Fk_Nivel() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Nivel, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rules as the other HasValue setters: clear on False, and fill a null
		''' with 0 on True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_NivelHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Nivel)
				If Not value Then
					SetColumnValue(Columns.Fk_Nivel, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Nivel, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional access: the index must match the order of the Columns.Add calls in
		''' GetTableSchema. For example, index 0 is the key and index 13 is FK_Nivel.
		''' </summary>
		Public Shared ReadOnly Property Pk_ExameSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CodExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ExamePontosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ExameValoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property FaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property FinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property IngressoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property InternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property OutrasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12 is the accented column, which is added just before FK_Nivel in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property ReapreciaçãoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Supplies the column names used by every property accessor. Each string must equal the
		''' ColumnName given in GetTableSchema. For example, Fk_Nivel maps to "FK_Nivel", not to the
		''' property spelling.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Present because a Visual Basic Structure needs at least one instance member. The
			''' column names are all Shared, and nothing in this class reads x.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ExameSecundario As String = "PK_ExameSecundario"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared CodDisciplina As String = "CodDisciplina"
			Public Shared CodExame As String = "CodExame"
			Public Shared ExamePontos As String = "ExamePontos"
			Public Shared ExameValores As String = "ExameValores"
			Public Shared Fase As String = "Fase"
			Public Shared Final As String = "Final"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Ingresso As String = "Ingresso"
			Public Shared Interno As String = "Interno"
			Public Shared Outras As String = "Outras"
			Public Shared Reapreciação As String = "Reapreciação"
			Public Shared Fk_Nivel As String = "FK_Nivel"
		End Structure
#End Region
	End Class
End Namespace
