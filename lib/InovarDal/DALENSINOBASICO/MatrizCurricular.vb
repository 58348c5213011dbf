Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_MatrizCurricular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatrizCurricular
		Inherits ActiveRecord(Of MatrizCurricular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies the column defaults and flags the record as new, in that
		''' order. The defaults come from the schema's columns, which SetSQLProps must have created
		''' first.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. With False every column starts unset, and with True the base class's
		''' ForceDefaults fills values before MarkNew runs.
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
		''' Loads an existing row by its PK_MatrizCurricular value. There is no MarkNew call here,
		''' unlike the two constructors above.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column, for example columnName Columns.Fk_Disciplina with
		''' columnValue 12.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Only delegates to GetTableSchema. It is shared so that the Schema property and
		''' CreateQuery can reach it without an instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Checks BaseSchema and builds it on demand, so static callers such as CreateQuery and the
		''' typed column properties always get a populated table.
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
			' Once the schema is initialized, every later call is a no-op, so the fourteen columns
			' are added and registered only once.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_MatrizCurricular", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The fourteen Add calls below fix positions 0 to 13. The typed column properties
				' read Schema.Columns by those numbers, so a new column belongs at the end, or
				' else every later index must shift with it.
				Dim colvarPk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarPk_MatrizCurricular.ColumnName = "PK_MatrizCurricular"
				colvarPk_MatrizCurricular.DataType = DbType.Int32
				colvarPk_MatrizCurricular.MaxLength = 0
				' The key is auto-increment and non-nullable. The database supplies it on insert,
				' and its property reads it without a null fallback.
				colvarPk_MatrizCurricular.AutoIncrement = True
				colvarPk_MatrizCurricular.IsNullable = False
				colvarPk_MatrizCurricular.IsPrimaryKey = True
				colvarPk_MatrizCurricular.IsForeignKey = False
				colvarPk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatrizCurricular)

				' Every column after the key is declared nullable. That is why each getter either
				' maps null to a fallback value or, for strings, returns the raw value.
				Dim colvarCargaHorariaTotal As New TableSchema.TableColumn(schema)
				colvarCargaHorariaTotal.ColumnName = "CargaHorariaTotal"
				' This is the only Double column, and its property maps null to 0.
				colvarCargaHorariaTotal.DataType = DbType.Double
				colvarCargaHorariaTotal.MaxLength = 0
				colvarCargaHorariaTotal.AutoIncrement = False
				colvarCargaHorariaTotal.IsNullable = True
				colvarCargaHorariaTotal.IsPrimaryKey = False
				colvarCargaHorariaTotal.IsForeignKey = False
				colvarCargaHorariaTotal.IsReadOnly = False
				schema.Columns.Add(colvarCargaHorariaTotal)

				Dim colvarCategoria As New TableSchema.TableColumn(schema)
				colvarCategoria.ColumnName = "Categoria"
				colvarCategoria.DataType = DbType.String
				colvarCategoria.MaxLength = 0
				colvarCategoria.AutoIncrement = False
				colvarCategoria.IsNullable = True
				colvarCategoria.IsPrimaryKey = False
				colvarCategoria.IsForeignKey = False
				colvarCategoria.IsReadOnly = False
				schema.Columns.Add(colvarCategoria)

				Dim colvarDisciplinaActiva As New TableSchema.TableColumn(schema)
				colvarDisciplinaActiva.ColumnName = "DisciplinaActiva"
				' This is the first of four Boolean columns. Their getters all map null to False.
				colvarDisciplinaActiva.DataType = DbType.Boolean
				colvarDisciplinaActiva.MaxLength = 0
				colvarDisciplinaActiva.AutoIncrement = False
				colvarDisciplinaActiva.IsNullable = True
				colvarDisciplinaActiva.IsPrimaryKey = False
				colvarDisciplinaActiva.IsForeignKey = False
				colvarDisciplinaActiva.IsReadOnly = False
				schema.Columns.Add(colvarDisciplinaActiva)

				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = False
				colvarFk_Curso.IsReadOnly = False
				schema.Columns.Add(colvarFk_Curso)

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

				Dim colvarFk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplinar.ColumnName = "FK_GrupoOpcaoDisciplinar"
				colvarFk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplinar.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplinar.IsNullable = True
				colvarFk_GrupoOpcaoDisciplinar.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsForeignKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

				Dim colvarMostraDisciplinaNaPauta As New TableSchema.TableColumn(schema)
				colvarMostraDisciplinaNaPauta.ColumnName = "MostraDisciplinaNaPauta"
				colvarMostraDisciplinaNaPauta.DataType = DbType.Boolean
				colvarMostraDisciplinaNaPauta.MaxLength = 0
				colvarMostraDisciplinaNaPauta.AutoIncrement = False
				colvarMostraDisciplinaNaPauta.IsNullable = True
				colvarMostraDisciplinaNaPauta.IsPrimaryKey = False
				colvarMostraDisciplinaNaPauta.IsForeignKey = False
				colvarMostraDisciplinaNaPauta.IsReadOnly = False
				schema.Columns.Add(colvarMostraDisciplinaNaPauta)

				Dim colvarMostraEmRegistosAvaliacao As New TableSchema.TableColumn(schema)
				colvarMostraEmRegistosAvaliacao.ColumnName = "MostraEmRegistosAvaliacao"
				colvarMostraEmRegistosAvaliacao.DataType = DbType.Boolean
				colvarMostraEmRegistosAvaliacao.MaxLength = 0
				colvarMostraEmRegistosAvaliacao.AutoIncrement = False
				colvarMostraEmRegistosAvaliacao.IsNullable = True
				colvarMostraEmRegistosAvaliacao.IsPrimaryKey = False
				colvarMostraEmRegistosAvaliacao.IsForeignKey = False
				colvarMostraEmRegistosAvaliacao.IsReadOnly = False
				schema.Columns.Add(colvarMostraEmRegistosAvaliacao)

				' Ordem is stored as Int32 and, like the other integers, its getter maps null to
				' 0.
				Dim colvarOrdem As New TableSchema.TableColumn(schema)
				colvarOrdem.ColumnName = "Ordem"
				colvarOrdem.DataType = DbType.Int32
				colvarOrdem.MaxLength = 0
				colvarOrdem.AutoIncrement = False
				colvarOrdem.IsNullable = True
				colvarOrdem.IsPrimaryKey = False
				colvarOrdem.IsForeignKey = False
				colvarOrdem.IsReadOnly = False
				schema.Columns.Add(colvarOrdem)

				Dim colvarDisciplinaAEC As New TableSchema.TableColumn(schema)
				colvarDisciplinaAEC.ColumnName = "DisciplinaAEC"
				colvarDisciplinaAEC.DataType = DbType.String
				colvarDisciplinaAEC.MaxLength = 0
				colvarDisciplinaAEC.AutoIncrement = False
				colvarDisciplinaAEC.IsNullable = True
				colvarDisciplinaAEC.IsPrimaryKey = False
				colvarDisciplinaAEC.IsForeignKey = False
				colvarDisciplinaAEC.IsReadOnly = False
				schema.Columns.Add(colvarDisciplinaAEC)

				Dim colvarSubCategoria As New TableSchema.TableColumn(schema)
				colvarSubCategoria.ColumnName = "SubCategoria"
				colvarSubCategoria.DataType = DbType.String
				colvarSubCategoria.MaxLength = 0
				colvarSubCategoria.AutoIncrement = False
				colvarSubCategoria.IsNullable = True
				colvarSubCategoria.IsPrimaryKey = False
				colvarSubCategoria.IsForeignKey = False
				colvarSubCategoria.IsReadOnly = False
				schema.Columns.Add(colvarSubCategoria)

				' This is the last Add, so the column sits at index 13, the number
				' ComplementoCurricularColumn uses.
				Dim colvarComplementoCurricular As New TableSchema.TableColumn(schema)
				colvarComplementoCurricular.ColumnName = "ComplementoCurricular"
				colvarComplementoCurricular.DataType = DbType.Boolean
				colvarComplementoCurricular.MaxLength = 0
				colvarComplementoCurricular.AutoIncrement = False
				colvarComplementoCurricular.IsNullable = True
				colvarComplementoCurricular.IsPrimaryKey = False
				colvarComplementoCurricular.IsForeignKey = False
				colvarComplementoCurricular.IsReadOnly = False
				schema.Columns.Add(colvarComplementoCurricular)

				' BaseSchema is set before the provider registration, and from here on the Schema
				' property returns it without rebuilding.
				BaseSchema = schema
				' Registers the definition with the same provider and table name that were passed
				' to the Table constructor above.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_MatrizCurricular", schema)
			End If
		End Sub

		''' <summary>
		''' Uses the Schema property, so the query is always built against a populated column list.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatrizCurricular")> _
		Public Property Pk_MatrizCurricular() As Integer
			Get
				' The non-nullable key is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatrizCurricular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatrizCurricular, value)
			End Set
		End Property

		<XmlAttribute("CargaHorariaTotal")> _
		Public Property CargaHorariaTotal() As Double
			Get
				' A stored null returns 0. For example, a row holding null and a row holding 0.0
				' both read as 0, and CargaHorariaTotalHasValue separates them.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				' The setter always writes a value, so assigning 0 leaves the column non-null.
				' Only setting CargaHorariaTotalHasValue to False writes null.
				SetColumnValue(Columns.CargaHorariaTotal, value)
			End Set
		End Property

		''' <summary>
		''' Not written to XML, because it is derived from the CargaHorariaTotal column rather than
		''' stored on its own.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 0 only when the column is null, so an existing
				' 37.5 stays 37.5.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTotal)
				If Not value Then
					SetColumnValue(Columns.CargaHorariaTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHorariaTotal, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Categoria")> _
		Public Property Categoria() As String
			Get
				' String columns return whatever GetColumnValue gives, without the fallback used
				' for the numeric and Boolean columns.
				Return GetColumnValue(Of String)(Columns.Categoria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Categoria, value)
			End Set
		End Property

		<XmlAttribute("DisciplinaActiva")> _
		Public Property DisciplinaActiva() As Boolean
			Get
				' Null maps to False, so a False result may mean the column is empty.
				' DisciplinaActivaHasValue tells which case applies.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DisciplinaActiva)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.DisciplinaActiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DisciplinaActivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.DisciplinaActiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True fills a null column with False, not True. It only makes the column
				' non-null and leaves the flag itself off.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.DisciplinaActiva)
				If Not value Then
					SetColumnValue(Columns.DisciplinaActiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DisciplinaActiva, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				' Null maps to 0, so check Fk_AnoHasValue wherever a stored 0 must be told apart
				' from no value.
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

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' As in the other HasValue setters, clearing writes null, and setting True on a
				' null column stores 0 while keeping any existing value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				' Fk_Curso follows the same null-to-0 rule: a stored 5 returns 5, and a null
				' returns 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Curso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' Fk_Disciplina reads null as 0, and Fk_DisciplinaHasValue is the only accessor
				' that shows the null.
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

		<XmlAttribute("Fk_GrupoOpcaoDisciplinar")> _
		Public Property Fk_GrupoOpcaoDisciplinar() As Integer
			Get
				' This is another nullable Integer whose getter reads null as 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_GrupoOpcaoDisciplinarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores 0. After that, HasValue reports True even
				' though the getter still returns 0, exactly as before.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("MostraDisciplinaNaPauta")> _
		Public Property MostraDisciplinaNaPauta() As Boolean
			Get
				' Null reads as False, identical to a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraDisciplinaNaPauta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MostraDisciplinaNaPauta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MostraDisciplinaNaPautaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraDisciplinaNaPauta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores False. The getter result therefore does not
				' change; only MostraDisciplinaNaPautaHasValue does.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraDisciplinaNaPauta)
				If Not value Then
					SetColumnValue(Columns.MostraDisciplinaNaPauta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MostraDisciplinaNaPauta, False)
				End If
			End Set
		End Property

		<XmlAttribute("MostraEmRegistosAvaliacao")> _
		Public Property MostraEmRegistosAvaliacao() As Boolean
			Get
				' Uses the same Boolean mapping: null and False both return False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraEmRegistosAvaliacao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.MostraEmRegistosAvaliacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property MostraEmRegistosAvaliacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraEmRegistosAvaliacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MostraEmRegistosAvaliacao)
				If Not value Then
					SetColumnValue(Columns.MostraEmRegistosAvaliacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MostraEmRegistosAvaliacao, False)
				End If
			End Set
		End Property

		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
				' Null reads as 0, so a row with no Ordem and a row explicitly at 0 look the same
				' through this getter.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Ordem, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property OrdemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Ordem)
				If Not value Then
					SetColumnValue(Columns.Ordem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Ordem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DisciplinaAEC")> _
		Public Property DisciplinaAEC() As String
			Get
				' Another string column with no default substitution; a null column is returned as
				' GetColumnValue gives it.
				Return GetColumnValue(Of String)(Columns.DisciplinaAEC)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DisciplinaAEC, value)
			End Set
		End Property

		<XmlAttribute("SubCategoria")> _
		Public Property SubCategoria() As String
			Get
				Return GetColumnValue(Of String)(Columns.SubCategoria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SubCategoria, value)
			End Set
		End Property

		<XmlAttribute("ComplementoCurricular")> _
		Public Property ComplementoCurricular() As Boolean
			Get
				' Null reads as False, and ComplementoCurricularHasValue distinguishes that case
				' from a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ComplementoCurricular)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ComplementoCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ComplementoCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ComplementoCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ComplementoCurricular)
				If Not value Then
					SetColumnValue(Columns.ComplementoCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ComplementoCurricular, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the key, which GetTableSchema adds first.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaTotalColumn() As TableSchema.TableColumn
			Get
				' Index 1 is CargaHorariaTotal, the second Add in GetTableSchema.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DisciplinaActivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property MostraDisciplinaNaPautaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property MostraEmRegistosAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				' Index 10 is Ordem, the eleventh column added, since these positions count from
				' zero.
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property DisciplinaAECColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property SubCategoriaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property ComplementoCurricularColumn() As TableSchema.TableColumn
			Get
				' Index 13 is the last of the fourteen columns.
				Return Schema.Columns(13)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings are passed to GetColumnValue and SetColumnValue. Each equals a ColumnName
		''' from GetTableSchema, so renaming a database column means changing both places.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Structure needs at least one instance member to compile, and this field exists
			''' only for that.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatrizCurricular As String = "PK_MatrizCurricular"
			Public Shared CargaHorariaTotal As String = "CargaHorariaTotal"
			Public Shared Categoria As String = "Categoria"
			Public Shared DisciplinaActiva As String = "DisciplinaActiva"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared MostraDisciplinaNaPauta As String = "MostraDisciplinaNaPauta"
			Public Shared MostraEmRegistosAvaliacao As String = "MostraEmRegistosAvaliacao"
			Public Shared Ordem As String = "Ordem"
			Public Shared DisciplinaAEC As String = "DisciplinaAEC"
			Public Shared SubCategoria As String = "SubCategoria"
			Public Shared ComplementoCurricular As String = "ComplementoCurricular"
		End Structure
#End Region
	End Class
End Namespace
