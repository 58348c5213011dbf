Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALEducacaoFormacaoAdultos
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_Turma table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Turma
		Inherits ActiveRecord(Of Turma)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insert. The schema is set up first because the later
		''' steps read column information from it, then SetDefaults applies column defaults, and
		''' MarkNew flags the record as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. ForceDefaults
		''' runs only when useDatabaseDefaults is True, so passing False applies no defaults at all
		''' before the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Routes each constructor that wants column defaults through the base class SetDefaults in
		''' one place.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads the row whose primary key equals keyID. Defaults are applied before the load, and
		''' MarkNew is not called, so the record's new or loaded state is left to LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by matching one column against columnValue. columnName must be the database
		''' spelling, which the Columns structure supplies, for example Columns.Nome.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first; it only forwards to GetTableSchema, whose guard
		''' turns every call after the first into a flag check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so shared members such as CreateQuery and the typed
		''' column properties work even before any Turma has been constructed.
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
			' The IsSchemaInitialized guard makes the column list get built and registered once
			' per type. Without it, each constructor would rebuild the table description and
			' register it with the provider again.
			If Not IsSchemaInitialized Then
				' The table is bound to the provider named "SubSonicProviderEFA", and the same
				' name is used at the end to register the schema, so the two strings must stay
				' identical.
				Dim schema As New TableSchema.Table("M_Turma", TableType.Table, DataService.GetInstance("SubSonicProviderEFA"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in a fixed order, and the typed column properties below depend
				' on it because they fetch by position: PK_Turma is 0 and Nome is 8. Reordering or
				' inserting an Add shifts every later index.
				Dim colvarPk_Turma As New TableSchema.TableColumn(schema)
				colvarPk_Turma.ColumnName = "PK_Turma"
				colvarPk_Turma.DataType = DbType.Int32
				colvarPk_Turma.MaxLength = 0
				' The key is auto-increment and not nullable, so it is expected to come from the
				' database on insert, and Pk_Turma is read as a plain Integer with no HasValue
				' companion.
				colvarPk_Turma.AutoIncrement = True
				colvarPk_Turma.IsNullable = False
				colvarPk_Turma.IsPrimaryKey = True
				colvarPk_Turma.IsForeignKey = False
				colvarPk_Turma.IsReadOnly = False
				schema.Columns.Add(colvarPk_Turma)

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

				' Every column after the key is nullable. Each nullable Int32, Boolean and
				' DateTime column gets two properties: a value property that maps null to a
				' fallback, and a HasValue property that exposes the null. ForeignKeyTableName
				' records the referenced table, here "C_Curso", the same string as Tables.Curso.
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

				Dim colvarFk_Escola As New TableSchema.TableColumn(schema)
				colvarFk_Escola.ColumnName = "FK_Escola"
				colvarFk_Escola.DataType = DbType.Int32
				colvarFk_Escola.MaxLength = 0
				colvarFk_Escola.AutoIncrement = False
				colvarFk_Escola.IsNullable = True
				colvarFk_Escola.IsPrimaryKey = False
				colvarFk_Escola.IsForeignKey = True
				colvarFk_Escola.IsReadOnly = False
				colvarFk_Escola.ForeignKeyTableName = "E_Escola"
				schema.Columns.Add(colvarFk_Escola)

				' Termo is a nullable Boolean, so its property reads False both for a stored False
				' and for null.
				Dim colvarTermo As New TableSchema.TableColumn(schema)
				colvarTermo.ColumnName = "Termo"
				colvarTermo.DataType = DbType.Boolean
				colvarTermo.MaxLength = 0
				colvarTermo.AutoIncrement = False
				colvarTermo.IsNullable = True
				colvarTermo.IsPrimaryKey = False
				colvarTermo.IsForeignKey = False
				colvarTermo.IsReadOnly = False
				schema.Columns.Add(colvarTermo)

				Dim colvarFim As New TableSchema.TableColumn(schema)
				colvarFim.ColumnName = "Fim"
				colvarFim.DataType = DbType.DateTime
				colvarFim.MaxLength = 0
				colvarFim.AutoIncrement = False
				colvarFim.IsNullable = True
				colvarFim.IsPrimaryKey = False
				colvarFim.IsForeignKey = False
				colvarFim.IsReadOnly = False
				schema.Columns.Add(colvarFim)

				' This foreign key references "P_Professor", a table name that the Tables
				' structure does not list.
				Dim colvarFk_ProfessorDirectorTurma As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorDirectorTurma.ColumnName = "FK_ProfessorDirectorTurma"
				colvarFk_ProfessorDirectorTurma.DataType = DbType.Int32
				colvarFk_ProfessorDirectorTurma.MaxLength = 0
				colvarFk_ProfessorDirectorTurma.AutoIncrement = False
				colvarFk_ProfessorDirectorTurma.IsNullable = True
				colvarFk_ProfessorDirectorTurma.IsPrimaryKey = False
				colvarFk_ProfessorDirectorTurma.IsForeignKey = True
				colvarFk_ProfessorDirectorTurma.IsReadOnly = False
				colvarFk_ProfessorDirectorTurma.ForeignKeyTableName = "P_Professor"
				schema.Columns.Add(colvarFk_ProfessorDirectorTurma)

				Dim colvarInicio As New TableSchema.TableColumn(schema)
				colvarInicio.ColumnName = "Inicio"
				colvarInicio.DataType = DbType.DateTime
				colvarInicio.MaxLength = 0
				colvarInicio.AutoIncrement = False
				colvarInicio.IsNullable = True
				colvarInicio.IsPrimaryKey = False
				colvarInicio.IsForeignKey = False
				colvarInicio.IsReadOnly = False
				schema.Columns.Add(colvarInicio)

				Dim colvarNome As New TableSchema.TableColumn(schema)
				colvarNome.ColumnName = "Nome"
				colvarNome.DataType = DbType.String
				colvarNome.MaxLength = 0
				colvarNome.AutoIncrement = False
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				schema.Columns.Add(colvarNome)

				' BaseSchema is assigned, and the schema handed to the provider, only after all
				' nine columns are added, so readers of BaseSchema get the complete column list.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEFA").AddSchema("M_Turma", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a SubSonic Query over M_Turma. Going through Schema rather than BaseSchema makes
		''' sure the schema is built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' XmlAttribute serializes each property as an attribute named after the property, not
		''' after the database column (Pk_Turma, not PK_Turma).
		''' </summary>
		<XmlAttribute("Pk_Turma")> _
		Public Property Pk_Turma() As Integer
			Get
				' Properties read and write through the column-name strings in Columns rather than
				' through column indexes, so the Add order in GetTableSchema does not affect them.
				Return GetColumnValue(Of Integer)(Columns.Pk_Turma)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Turma, value)
			End Set
		End Property

		<XmlAttribute("Designacao")> _
		Public Property Designacao() As String
			Get
				' String columns get no fallback and no HasValue property; whatever GetColumnValue
				' returns is passed straight through.
				Return GetColumnValue(Of String)(Columns.Designacao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Designacao, value)
			End Set
		End Property

		<XmlAttribute("Fk_Curso")> _
		Public Property Fk_Curso() As Integer
			Get
				' Reading as Nullable(Of Integer) lets a null be detected, but the getter then
				' turns null into 0. So Fk_Curso = 0 means either a stored 0 or no course, and
				' Fk_CursoHasValue is the only way to tell which.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any Integer, 0 included, stores a non-null value; the column can go
				' back to null only through Fk_CursoHasValue = False.
				SetColumnValue(Columns.Fk_Curso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Assigning False always clears the column to null. Assigning True writes 0 only
				' when the column is currently null and keeps any existing value. Example: with
				' FK_Curso null, True stores 0, after which Fk_Curso reads 0 and HasValue reads
				' True; with FK_Curso 5, True leaves 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Curso)
				If Not value Then
					SetColumnValue(Columns.Fk_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Curso, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Escola")> _
		Public Property Fk_Escola() As Integer
			Get
				' Same null-to-0 mapping as Fk_Curso, for FK_Escola.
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
				' False writes null; True writes 0 only if the column is null, leaving any set
				' school key untouched.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Escola)
				If Not value Then
					SetColumnValue(Columns.Fk_Escola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Escola, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Termo")> _
		Public Property Termo() As Boolean
			Get
				' A null Termo reads as False, the same value as a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Termo)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Termo, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TermoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Termo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Assigning True on a null Termo stores False, so Termo still reads False but the
				' column is no longer null.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Termo)
				If Not value Then
					SetColumnValue(Columns.Termo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Termo, False)
				End If
			End Set
		End Property

		<XmlAttribute("Fim")> _
		Public Property Fim() As DateTime
			Get
				' A null Fim reads as a fixed fallback date, the same one FimHasValue writes
				' below. A Fim equal to that date therefore cannot be told apart from null without
				' FimHasValue.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Fim, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property FimHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Fim)
				If Not value Then
					SetColumnValue(Columns.Fim, Nothing)
				ElseIf columnValue Is Nothing Then
					' On a null column, True stores the fallback date explicitly; on a column
					' already holding a date, True changes nothing.
					SetColumnValue(Columns.Fim, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorDirectorTurma")> _
		Public Property Fk_ProfessorDirectorTurma() As Integer
			Get
				' Null-to-0 mapping for the FK_ProfessorDirectorTurma foreign key.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorDirectorTurma, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorDirectorTurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the link to null; True writes 0 only when no value is stored.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorDirectorTurma)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorDirectorTurma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorDirectorTurma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Inicio")> _
		Public Property Inicio() As DateTime
			Get
				' Inicio uses the same fallback date as Fim. Comparing Inicio with Fim when either
				' is null therefore compares against that fixed date, not against a missing value.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Inicio, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property InicioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Inicio)
				If Not value Then
					SetColumnValue(Columns.Inicio, Nothing)
				ElseIf columnValue Is Nothing Then
					' True stores the fallback date only when Inicio is null; False always clears
					' it.
					SetColumnValue(Columns.Inicio, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				' Nome, like Designacao, passes the stored string through with no fallback.
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed columns fetch by position, so each index must match the Add order in
		''' GetTableSchema. Reading any of them builds the schema through Schema if needed.
		''' </summary>
		Public Shared ReadOnly Property Pk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DesignacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TermoColumn() As TableSchema.TableColumn
			Get
				' Index 4 is Termo, the fifth column added.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property FimColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorDirectorTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property InicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				' Index 8 is Nome, the last of the nine columns, so 8 is the highest valid index
				' for this table.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' x only satisfies the rule that a Structure declare an instance member. The shared
		''' strings are the database column names used by every getter and setter above; their
		''' casing follows the database (PK_, FK_) while the property names use Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_Turma As String = "PK_Turma"
			Public Shared Designacao As String = "Designacao"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Fk_Escola As String = "FK_Escola"
			Public Shared Termo As String = "Termo"
			Public Shared Fim As String = "Fim"
			Public Shared Fk_ProfessorDirectorTurma As String = "FK_ProfessorDirectorTurma"
			Public Shared Inicio As String = "Inicio"
			Public Shared Nome As String = "Nome"
		End Structure
#End Region
	End Class
End Namespace
