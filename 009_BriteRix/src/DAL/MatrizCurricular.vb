Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_MatrizCurricular table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatrizCurricular
		Inherits ActiveRecord(Of MatrizCurricular)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank row. The schema is built first because SetDefaults and MarkNew depend on
		''' the columns registered by GetTableSchema. MarkNew flags the instance as a new record
		''' rather than one read from C_MatrizCurricular.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' SetDefaults is skipped here. With useDatabaseDefaults True, ForceDefaults runs instead;
		''' with False, the record is marked new without any default step.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper used by three constructors so each applies SetDefaults the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose PK_MatrizCurricular equals keyID, after defaults are set. Unlike the
		''' two constructors above, it does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row where columnName equals columnValue. A name from the Columns structure
		''' fits, for example Columns.Fk_Curso, which is "FK_Curso".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor. GetTableSchema builds the column list only while
		''' IsSchemaInitialized is false.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first use if BaseSchema is Nothing, so shared members work without
		''' an instance.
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
		''' Describes C_MatrizCurricular in schema dbo as nine columns, added in a fixed order from
		''' 0 to 8 that the typed column properties rely on. Four of them are marked as foreign keys
		''' with the name of the table they point to. The column types are Int32, plus one Double
		''' and one Boolean column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_MatrizCurricular", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Primary key: auto-increment and not nullable.
				Dim colvarPk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarPk_MatrizCurricular.ColumnName = "PK_MatrizCurricular"
				colvarPk_MatrizCurricular.DataType = DbType.Int32
				colvarPk_MatrizCurricular.MaxLength = 0
				colvarPk_MatrizCurricular.AutoIncrement = True
				colvarPk_MatrizCurricular.IsNullable = False
				colvarPk_MatrizCurricular.IsPrimaryKey = True
				colvarPk_MatrizCurricular.IsForeignKey = False
				colvarPk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatrizCurricular)

				' Unlike the other columns, the foreign key columns set IsForeignKey True and name
				' their target table. Here the target is C_ComponenteFormacao.
				Dim colvarFk_ComponenteFormacao As New TableSchema.TableColumn(schema)
				colvarFk_ComponenteFormacao.ColumnName = "FK_ComponenteFormacao"
				colvarFk_ComponenteFormacao.DataType = DbType.Int32
				colvarFk_ComponenteFormacao.MaxLength = 0
				colvarFk_ComponenteFormacao.AutoIncrement = False
				colvarFk_ComponenteFormacao.IsNullable = True
				colvarFk_ComponenteFormacao.IsPrimaryKey = False
				colvarFk_ComponenteFormacao.IsForeignKey = True
				colvarFk_ComponenteFormacao.IsReadOnly = False
				colvarFk_ComponenteFormacao.ForeignKeyTableName = "C_ComponenteFormacao"
				schema.Columns.Add(colvarFk_ComponenteFormacao)

				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = True
				colvarFk_Curso.IsReadOnly = False
				colvarFk_Curso.ForeignKeyTableName = "C_Curso"
				schema.Columns.Add(colvarFk_Curso)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "C_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplinar.ColumnName = "FK_GrupoOpcaoDisciplinar"
				colvarFk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplinar.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplinar.IsNullable = True
				colvarFk_GrupoOpcaoDisciplinar.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsForeignKey = True
				colvarFk_GrupoOpcaoDisciplinar.IsReadOnly = False
				colvarFk_GrupoOpcaoDisciplinar.ForeignKeyTableName = "C_GrupoOpcaoDisciplinar"
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

				' Ordem is a plain nullable Int32 with no foreign key table.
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

				' The only Double column. Its property getter falls back to 0 when the value is
				' null.
				Dim colvarCargaHorariaTotal As New TableSchema.TableColumn(schema)
				colvarCargaHorariaTotal.ColumnName = "CargaHorariaTotal"
				colvarCargaHorariaTotal.DataType = DbType.Double
				colvarCargaHorariaTotal.MaxLength = 0
				colvarCargaHorariaTotal.AutoIncrement = False
				colvarCargaHorariaTotal.IsNullable = True
				colvarCargaHorariaTotal.IsPrimaryKey = False
				colvarCargaHorariaTotal.IsForeignKey = False
				colvarCargaHorariaTotal.IsReadOnly = False
				schema.Columns.Add(colvarCargaHorariaTotal)

				Dim colvarFk_TipoAvaliacao As New TableSchema.TableColumn(schema)
				colvarFk_TipoAvaliacao.ColumnName = "FK_TipoAvaliacao"
				colvarFk_TipoAvaliacao.DataType = DbType.Int32
				colvarFk_TipoAvaliacao.MaxLength = 0
				colvarFk_TipoAvaliacao.AutoIncrement = False
				colvarFk_TipoAvaliacao.IsNullable = True
				colvarFk_TipoAvaliacao.IsPrimaryKey = False
				colvarFk_TipoAvaliacao.IsForeignKey = True
				colvarFk_TipoAvaliacao.IsReadOnly = False
				colvarFk_TipoAvaliacao.ForeignKeyTableName = "C_TipoAvaliacao"
				schema.Columns.Add(colvarFk_TipoAvaliacao)

				' The only Boolean column. Its property getter falls back to False when the value
				' is null.
				Dim colvarTemAvaliacaoExterna As New TableSchema.TableColumn(schema)
				colvarTemAvaliacaoExterna.ColumnName = "TemAvaliacaoExterna"
				colvarTemAvaliacaoExterna.DataType = DbType.Boolean
				colvarTemAvaliacaoExterna.MaxLength = 0
				colvarTemAvaliacaoExterna.AutoIncrement = False
				colvarTemAvaliacaoExterna.IsNullable = True
				colvarTemAvaliacaoExterna.IsPrimaryKey = False
				colvarTemAvaliacaoExterna.IsForeignKey = False
				colvarTemAvaliacaoExterna.IsReadOnly = False
				schema.Columns.Add(colvarTemAvaliacaoExterna)

				' BaseSchema is assigned before the schema is registered with the
				' "SubSonicProvider" provider under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("C_MatrizCurricular", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so that the table description exists even when no instance has been created.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a non-nullable Integer, which matches IsNullable False on the key column.
		''' </summary>
		<XmlAttribute("Pk_MatrizCurricular")> _
		Public Property Pk_MatrizCurricular() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatrizCurricular)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatrizCurricular, value)
			End Set
		End Property

		''' <summary>
		''' Maps a null FK_ComponenteFormacao to 0, so 0 cannot be told apart from a missing
		''' reference here; Fk_ComponenteFormacaoHasValue can tell them apart.
		''' </summary>
		<XmlAttribute("Fk_ComponenteFormacao")> _
		Public Property Fk_ComponenteFormacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComponenteFormacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ComponenteFormacao, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores Nothing. Setting True stores 0 only when the column is null and
		''' otherwise leaves it unchanged. For example, 7 stays 7, while null becomes 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_ComponenteFormacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComponenteFormacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ComponenteFormacao)
				If Not value Then
					SetColumnValue(Columns.Fk_ComponenteFormacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ComponenteFormacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; use Fk_CursoHasValue to detect a missing course reference.
		''' </summary>
		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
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

		''' <summary>
		''' Null reads as 0, the same as the other foreign key properties.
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
		''' Null reads as 0; the setter always writes a concrete value.
		''' </summary>
		<XmlAttribute("Fk_GrupoOpcaoDisciplinar")> _
		Public Property Fk_GrupoOpcaoDisciplinar() As Integer
			Get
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, so an unset Ordem and an explicit 0 look the same through this getter.
		''' </summary>
		<XmlAttribute("Ordem")> _
		Public Property Ordem() As Integer
			Get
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

		''' <summary>
		''' A null reads as 0 here. For example, a null column and a stored 0.0 both return 0, and
		''' only CargaHorariaTotalHasValue separates them.
		''' </summary>
		<XmlAttribute("CargaHorariaTotal")> _
		Public Property CargaHorariaTotal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.CargaHorariaTotal, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column seeds it with 0. Setting False writes Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.CargaHorariaTotal)
				If Not value Then
					SetColumnValue(Columns.CargaHorariaTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHorariaTotal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0; Fk_TipoAvaliacaoHasValue reports whether a reference is stored.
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
		''' Null reads as False, so an unset flag looks like an explicit False.
		''' TemAvaliacaoExternaHasValue tells the two apart.
		''' </summary>
		<XmlAttribute("TemAvaliacaoExterna")> _
		Public Property TemAvaliacaoExterna() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemAvaliacaoExterna)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemAvaliacaoExterna, value)
			End Set
		End Property

		''' <summary>
		''' Seeds False instead of 0 when set to True on a null column, matching the Boolean type.
		''' Setting False clears the column to Nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemAvaliacaoExternaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemAvaliacaoExterna) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemAvaliacaoExterna)
				If Not value Then
					SetColumnValue(Columns.TemAvaliacaoExterna, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemAvaliacaoExterna, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column accessor reads Schema.Columns by position, so each index must follow
		''' the Add order in GetTableSchema. Position 0 is the primary key.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ComponenteFormacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property OrdemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is FK_TipoAvaliacao, the last foreign key column added.
		''' </summary>
		Public Shared ReadOnly Property Fk_TipoAvaliacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is TemAvaliacaoExterna, the last column added.
		''' </summary>
		Public Shared ReadOnly Property TemAvaliacaoExternaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings used by the property accessors. Each value must equal the
		''' ColumnName set in GetTableSchema. For example, Columns.Fk_Disciplina holds
		''' "FK_Disciplina", with PK_/FK_ in upper case.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure needs at least one instance member, which x provides.
			''' Everything else in the structure is Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatrizCurricular As String = "PK_MatrizCurricular"
			Public Shared Fk_ComponenteFormacao As String = "FK_ComponenteFormacao"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Ordem As String = "Ordem"
			Public Shared CargaHorariaTotal As String = "CargaHorariaTotal"
			Public Shared Fk_TipoAvaliacao As String = "FK_TipoAvaliacao"
			Public Shared TemAvaliacaoExterna As String = "TemAvaliacaoExterna"
		End Structure
#End Region
	End Class
End Namespace
