Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaNotasApagadas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaNotasApagada
		Inherits ActiveRecord(Of MatriculaNotasApagada)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Default constructor. It builds or reuses the shared schema first, then applies defaults
		''' through InitSetDefaults, then calls MarkNew so the instance counts as a new, unsaved
		''' record. The schema step comes first because the default and column-value calls work
		''' against the table description held in BaseSchema.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. When useDatabaseDefaults is True, ForceDefaults is
		''' called instead. When it is False, no default step runs at all. Either way the record is
		''' marked new, as in the parameterless constructor.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the inherited SetDefaults. The parameterless, key and column-value constructors
		''' share it, but the useDatabaseDefaults constructor does not call it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key value, which is the PK_MatriculaNotasApagadas
		''' column. Defaults are applied before LoadByKey, so the loaded values are written over
		''' them. Unlike the first two constructors, this one does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by one column and value pair. The column name is expected to be one of the
		''' strings in the Columns structure, for example Columns.Fk_Disciplina with an Integer
		''' value.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter reach the schema through this method. It
		''' delegates to GetTableSchema, whose IsSchemaInitialized guard means the column list is
		''' built only on the first call and reused afterwards.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the shared table description and builds it on demand when BaseSchema is still
		''' Nothing. Because of this, CreateQuery and the typed column properties work before any
		''' instance of the class has been constructed.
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
		''' Describes the 21 columns of M_MatriculaNotasApagadas, stores the result in BaseSchema
		''' and registers it with the "SubSonicProviderEnsinoBasico" provider. The order of the
		''' Columns.Add calls fixes the positions that the typed column properties read: the primary
		''' key is position 0 and DeletedBy is position 20. Inserting or reordering a column here
		''' shifts every later position.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider is looked up by name. The same name is used again when the schema
				' is registered at the end, so the two strings must stay identical.
				Dim schema As New TableSchema.Table("M_MatriculaNotasApagadas", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The primary key is the only column marked non-nullable and the only one marked
				' auto-increment. Every other column below is nullable, which is why the matching
				' properties need the null-to-default handling and the HasValue companions.
				Dim colvarPk_MatriculaNotasApagadas As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaNotasApagadas.ColumnName = "PK_MatriculaNotasApagadas"
				colvarPk_MatriculaNotasApagadas.DataType = DbType.Int32
				colvarPk_MatriculaNotasApagadas.MaxLength = 0
				colvarPk_MatriculaNotasApagadas.AutoIncrement = True
				colvarPk_MatriculaNotasApagadas.IsNullable = False
				colvarPk_MatriculaNotasApagadas.IsPrimaryKey = True
				colvarPk_MatriculaNotasApagadas.IsForeignKey = False
				colvarPk_MatriculaNotasApagadas.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaNotasApagadas)

				' The database name uses upper-case "FK_", spelled the same way in the Columns
				' structure. None of the Fk_ columns in this schema sets IsForeignKey, so the
				' schema describes them as plain integers with no relation recorded.
				Dim colvarFk_AlunoFaltasNotasApagadas As New TableSchema.TableColumn(schema)
				colvarFk_AlunoFaltasNotasApagadas.ColumnName = "FK_AlunoFaltasNotasApagadas"
				colvarFk_AlunoFaltasNotasApagadas.DataType = DbType.Int32
				colvarFk_AlunoFaltasNotasApagadas.MaxLength = 0
				colvarFk_AlunoFaltasNotasApagadas.AutoIncrement = False
				colvarFk_AlunoFaltasNotasApagadas.IsNullable = True
				colvarFk_AlunoFaltasNotasApagadas.IsPrimaryKey = False
				colvarFk_AlunoFaltasNotasApagadas.IsForeignKey = False
				colvarFk_AlunoFaltasNotasApagadas.IsReadOnly = False
				schema.Columns.Add(colvarFk_AlunoFaltasNotasApagadas)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "Fk_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "Fk_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = False
				colvarFk_Disciplina.IsReadOnly = False
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_GrupoOpcaoDisciplinar As New TableSchema.TableColumn(schema)
				colvarFk_GrupoOpcaoDisciplinar.ColumnName = "Fk_GrupoOpcaoDisciplinar"
				colvarFk_GrupoOpcaoDisciplinar.DataType = DbType.Int32
				colvarFk_GrupoOpcaoDisciplinar.MaxLength = 0
				colvarFk_GrupoOpcaoDisciplinar.AutoIncrement = False
				colvarFk_GrupoOpcaoDisciplinar.IsNullable = True
				colvarFk_GrupoOpcaoDisciplinar.IsPrimaryKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsForeignKey = False
				colvarFk_GrupoOpcaoDisciplinar.IsReadOnly = False
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

				' NomeTurma is the first text column and is limited to 100 characters. Text
				' columns carry a real MaxLength, while the integer, Boolean and date columns all
				' use 0.
				Dim colvarNomeTurma As New TableSchema.TableColumn(schema)
				colvarNomeTurma.ColumnName = "NomeTurma"
				colvarNomeTurma.DataType = DbType.String
				colvarNomeTurma.MaxLength = 100
				colvarNomeTurma.AutoIncrement = False
				colvarNomeTurma.IsNullable = True
				colvarNomeTurma.IsPrimaryKey = False
				colvarNomeTurma.IsForeignKey = False
				colvarNomeTurma.IsReadOnly = False
				schema.Columns.Add(colvarNomeTurma)

				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "Fk_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				' The grade columns repeat one layout three times, for 1P, 2P and 3P: a
				' 50-character text value, a 255-character description and a nullable Boolean
				' flag.
				Dim colvarNota1P As New TableSchema.TableColumn(schema)
				colvarNota1P.ColumnName = "Nota1P"
				colvarNota1P.DataType = DbType.String
				colvarNota1P.MaxLength = 50
				colvarNota1P.AutoIncrement = False
				colvarNota1P.IsNullable = True
				colvarNota1P.IsPrimaryKey = False
				colvarNota1P.IsForeignKey = False
				colvarNota1P.IsReadOnly = False
				schema.Columns.Add(colvarNota1P)

				Dim colvarNota1PDescricao As New TableSchema.TableColumn(schema)
				colvarNota1PDescricao.ColumnName = "Nota1PDescricao"
				colvarNota1PDescricao.DataType = DbType.String
				colvarNota1PDescricao.MaxLength = 255
				colvarNota1PDescricao.AutoIncrement = False
				colvarNota1PDescricao.IsNullable = True
				colvarNota1PDescricao.IsPrimaryKey = False
				colvarNota1PDescricao.IsForeignKey = False
				colvarNota1PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota1PDescricao)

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
				colvarNota2P.DataType = DbType.String
				colvarNota2P.MaxLength = 50
				colvarNota2P.AutoIncrement = False
				colvarNota2P.IsNullable = True
				colvarNota2P.IsPrimaryKey = False
				colvarNota2P.IsForeignKey = False
				colvarNota2P.IsReadOnly = False
				schema.Columns.Add(colvarNota2P)

				Dim colvarNota2PDescricao As New TableSchema.TableColumn(schema)
				colvarNota2PDescricao.ColumnName = "Nota2PDescricao"
				colvarNota2PDescricao.DataType = DbType.String
				colvarNota2PDescricao.MaxLength = 255
				colvarNota2PDescricao.AutoIncrement = False
				colvarNota2PDescricao.IsNullable = True
				colvarNota2PDescricao.IsPrimaryKey = False
				colvarNota2PDescricao.IsForeignKey = False
				colvarNota2PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota2PDescricao)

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
				colvarNota3P.DataType = DbType.String
				colvarNota3P.MaxLength = 50
				colvarNota3P.AutoIncrement = False
				colvarNota3P.IsNullable = True
				colvarNota3P.IsPrimaryKey = False
				colvarNota3P.IsForeignKey = False
				colvarNota3P.IsReadOnly = False
				schema.Columns.Add(colvarNota3P)

				Dim colvarNota3PDescricao As New TableSchema.TableColumn(schema)
				colvarNota3PDescricao.ColumnName = "Nota3PDescricao"
				colvarNota3PDescricao.DataType = DbType.String
				colvarNota3PDescricao.MaxLength = 255
				colvarNota3PDescricao.AutoIncrement = False
				colvarNota3PDescricao.IsNullable = True
				colvarNota3PDescricao.IsPrimaryKey = False
				colvarNota3PDescricao.IsForeignKey = False
				colvarNota3PDescricao.IsReadOnly = False
				schema.Columns.Add(colvarNota3PDescricao)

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

				' Three nullable integer columns follow, numbered 1 to 3 in the same way as the
				' three grade groups. They take schema positions 16 to 18.
				Dim colvarFk_Alinea1Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea1Periodo.ColumnName = "Fk_Alinea1Periodo"
				colvarFk_Alinea1Periodo.DataType = DbType.Int32
				colvarFk_Alinea1Periodo.MaxLength = 0
				colvarFk_Alinea1Periodo.AutoIncrement = False
				colvarFk_Alinea1Periodo.IsNullable = True
				colvarFk_Alinea1Periodo.IsPrimaryKey = False
				colvarFk_Alinea1Periodo.IsForeignKey = False
				colvarFk_Alinea1Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea1Periodo)

				Dim colvarFk_Alinea2Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea2Periodo.ColumnName = "Fk_Alinea2Periodo"
				colvarFk_Alinea2Periodo.DataType = DbType.Int32
				colvarFk_Alinea2Periodo.MaxLength = 0
				colvarFk_Alinea2Periodo.AutoIncrement = False
				colvarFk_Alinea2Periodo.IsNullable = True
				colvarFk_Alinea2Periodo.IsPrimaryKey = False
				colvarFk_Alinea2Periodo.IsForeignKey = False
				colvarFk_Alinea2Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea2Periodo)

				Dim colvarFk_Alinea3Periodo As New TableSchema.TableColumn(schema)
				colvarFk_Alinea3Periodo.ColumnName = "Fk_Alinea3Periodo"
				colvarFk_Alinea3Periodo.DataType = DbType.Int32
				colvarFk_Alinea3Periodo.MaxLength = 0
				colvarFk_Alinea3Periodo.AutoIncrement = False
				colvarFk_Alinea3Periodo.IsNullable = True
				colvarFk_Alinea3Periodo.IsPrimaryKey = False
				colvarFk_Alinea3Periodo.IsForeignKey = False
				colvarFk_Alinea3Periodo.IsReadOnly = False
				schema.Columns.Add(colvarFk_Alinea3Periodo)

				' DeletedOn and DeletedBy close the column list. They are a nullable date/time and
				' a 255-character string, at positions 19 and 20.
				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 255
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' BaseSchema is assigned only after all 21 columns have been added. Registering
				' the schema under the table name makes it available through the named provider as
				' well as through this class.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_MatriculaNotasApagadas", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a Query over the shared schema. Because it goes through the Schema property, it
		''' builds the schema itself if nothing else has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Reads the key as a plain Integer with no null mapping, which matches the column being
		''' non-nullable in the schema.
		''' </summary>
		<XmlAttribute("Pk_MatriculaNotasApagadas")> _
		Public Property Pk_MatriculaNotasApagadas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaNotasApagadas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaNotasApagadas, value)
			End Set
		End Property

		''' <summary>
		''' A database null reads back as 0. A 0 here can therefore mean either null or a stored
		''' zero; Fk_AlunoFaltasNotasApagadasHasValue tells the two apart. The setter always stores
		''' an integer and never writes null.
		''' </summary>
		<XmlAttribute("Fk_AlunoFaltasNotasApagadas")> _
		Public Property Fk_AlunoFaltasNotasApagadas() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, value)
			End Set
		End Property

		''' <summary>
		''' The getter reports whether the column holds a non-null value. Setting False writes null.
		''' Setting True writes 0 only when the column is currently null and otherwise leaves it
		''' alone: a null column becomes 0, while a column holding 7 stays 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoFaltasNotasApagadasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AlunoFaltasNotasApagadas)
				If Not value Then
					SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AlunoFaltasNotasApagadas, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Fk_MatrizCurricular reads as 0, using the same mapping as the other nullable
		''' integer properties.
		''' </summary>
		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		''' <summary>
		''' Unlike Fk_AlunoFaltasNotasApagadasHasValue, setting True here does nothing, and only
		''' False has an effect, by clearing the column to null. To give the column a value, assign
		''' Fk_MatrizCurricular itself. Every HasValue property after this one follows the same
		''' clear-only pattern.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null Fk_Disciplina reads as 0. Use Fk_DisciplinaHasValue to distinguish that from a
		''' stored 0.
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
				If Not value Then SetColumnValue(Columns.Fk_Disciplina, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null Fk_GrupoOpcaoDisciplinar reads as 0. Its HasValue companion can only clear the
		''' column.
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
				If Not value Then SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
			End Set
		End Property

		''' <summary>
		''' Text columns return whatever value is stored, with no null mapping, so a null column
		''' reads as Nothing. The 100-character limit from the schema is not checked in this setter.
		''' </summary>
		<XmlAttribute("NomeTurma")> _
		Public Property NomeTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeTurma, value)
			End Set
		End Property

		''' <summary>
		''' A null Fk_Ano reads as 0. Setting Fk_AnoHasValue to False is the only way through these
		''' properties to store null again.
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

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_Ano, Nothing)
			End Set
		End Property

		''' <summary>
		''' The first-period grade is kept as text up to 50 characters in the schema rather than as
		''' a number, so no numeric conversion happens here.
		''' </summary>
		<XmlAttribute("Nota1P")> _
		Public Property Nota1P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1P, value)
			End Set
		End Property

		<XmlAttribute("Nota1PDescricao")> _
		Public Property Nota1PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota1PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota1PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' A null flag reads as False, so False may mean either a stored False or no value.
		''' Nota1PPositivaHasValue separates the two cases, and the setter always stores an actual
		''' Boolean.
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

		<XmlIgnore()> _
		Public Property Nota1PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota1PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Nota1PPositiva, Nothing)
			End Set
		End Property

		''' <summary>
		''' The second-period grade text follows the same 50-character text layout as Nota1P.
		''' </summary>
		<XmlAttribute("Nota2P")> _
		Public Property Nota2P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2P, value)
			End Set
		End Property

		<XmlAttribute("Nota2PDescricao")> _
		Public Property Nota2PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota2PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota2PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' A null Nota2PPositiva reads as False, exactly like the first-period flag.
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

		<XmlIgnore()> _
		Public Property Nota2PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota2PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Nota2PPositiva, Nothing)
			End Set
		End Property

		''' <summary>
		''' The third-period grade text follows the same layout as Nota1P and Nota2P.
		''' </summary>
		<XmlAttribute("Nota3P")> _
		Public Property Nota3P() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3P)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3P, value)
			End Set
		End Property

		<XmlAttribute("Nota3PDescricao")> _
		Public Property Nota3PDescricao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota3PDescricao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota3PDescricao, value)
			End Set
		End Property

		''' <summary>
		''' A null Nota3PPositiva reads as False. Nota3PPositivaHasValue reports whether the value
		''' is actually stored.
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

		<XmlIgnore()> _
		Public Property Nota3PPositivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Nota3PPositiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Nota3PPositiva, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null Fk_Alinea1Periodo reads as 0, following the same integer mapping as the other Fk_
		''' properties.
		''' </summary>
		<XmlAttribute("Fk_Alinea1Periodo")> _
		Public Property Fk_Alinea1Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea1Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Alinea1PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea1Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_Alinea1Periodo, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null Fk_Alinea2Periodo reads as 0. Its HasValue companion can only clear the column,
		''' not set it.
		''' </summary>
		<XmlAttribute("Fk_Alinea2Periodo")> _
		Public Property Fk_Alinea2Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea2Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Alinea2PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea2Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_Alinea2Periodo, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null Fk_Alinea3Periodo reads as 0. To give it a value, assign this property directly.
		''' </summary>
		<XmlAttribute("Fk_Alinea3Periodo")> _
		Public Property Fk_Alinea3Periodo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3Periodo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Alinea3Periodo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_Alinea3PeriodoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Alinea3Periodo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.Fk_Alinea3Periodo, Nothing)
			End Set
		End Property

		''' <summary>
		''' A null DeletedOn reads as 1 January 1900, not as DateTime.MinValue. A stored 1900-01-01
		''' looks the same, so use DeletedOnHasValue to tell whether a date is really present. The
		''' setter always stores the given date.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				If Not value Then SetColumnValue(Columns.DeletedOn, Nothing)
			End Set
		End Property

		''' <summary>
		''' There is no HasValue companion here because a String can carry null directly. The schema
		''' limits this column to 255 characters.
		''' </summary>
		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed column property fetches its column from Schema.Columns by position, not by
		''' name. Each index must match the order of the Columns.Add calls in GetTableSchema, which
		''' begins with the primary key at 0.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaNotasApagadasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoFaltasNotasApagadasColumn() As TableSchema.TableColumn
			Get
				' Position 1 is the second column added, FK_AlunoFaltasNotasApagadas.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property NomeTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				' Position 6 counts the key, the four integer columns FK_AlunoFaltasNotasApagadas,
				' Fk_MatrizCurricular, Fk_Disciplina and Fk_GrupoOpcaoDisciplinar, and NomeTurma
				' (positions 0 to 5), which makes Fk_Ano the seventh column.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Nota1PPositivaColumn() As TableSchema.TableColumn
			Get
				' Position 9 is the last column of the first grade group, which starts at 7 with
				' Nota1P and continues with Nota1PDescricao at 8. Each later grade group begins 3
				' positions further on, at 10 and 13.
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Nota2PDescricaoColumn() As TableSchema.TableColumn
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

		Public Shared ReadOnly Property Nota3PDescricaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Nota3PPositivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea1PeriodoColumn() As TableSchema.TableColumn
			Get
				' Position 16 follows the third grade group, which ends with Nota3PPositiva at 15.
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea2PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_Alinea3PeriodoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				' Position 20 is the last of the 21 columns. A column added after DeletedBy in
				' GetTableSchema would take position 21 and would need its own accessor here.
				Return Schema.Columns(20)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings. Every property getter and setter uses
		''' these to address GetColumnValue and SetColumnValue, so each string must be spelled
		''' exactly as the ColumnName given in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The property is named Pk_ while the column string uses "PK_", matching the schema.
			''' The next entry does the same with "FK_".
			''' </summary>
			Public Shared Pk_MatriculaNotasApagadas As String = "PK_MatriculaNotasApagadas"
			Public Shared Fk_AlunoFaltasNotasApagadas As String = "FK_AlunoFaltasNotasApagadas"
			Public Shared Fk_MatrizCurricular As String = "Fk_MatrizCurricular"
			Public Shared Fk_Disciplina As String = "Fk_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "Fk_GrupoOpcaoDisciplinar"
			Public Shared NomeTurma As String = "NomeTurma"
			Public Shared Fk_Ano As String = "Fk_Ano"
			Public Shared Nota1P As String = "Nota1P"
			Public Shared Nota1PDescricao As String = "Nota1PDescricao"
			Public Shared Nota1PPositiva As String = "Nota1PPositiva"
			Public Shared Nota2P As String = "Nota2P"
			Public Shared Nota2PDescricao As String = "Nota2PDescricao"
			Public Shared Nota2PPositiva As String = "Nota2PPositiva"
			Public Shared Nota3P As String = "Nota3P"
			Public Shared Nota3PDescricao As String = "Nota3PDescricao"
			Public Shared Nota3PPositiva As String = "Nota3PPositiva"
			Public Shared Fk_Alinea1Periodo As String = "Fk_Alinea1Periodo"
			Public Shared Fk_Alinea2Periodo As String = "Fk_Alinea2Periodo"
			Public Shared Fk_Alinea3Periodo As String = "Fk_Alinea3Periodo"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared DeletedBy As String = "DeletedBy"
		End Structure
#End Region
	End Class
End Namespace
