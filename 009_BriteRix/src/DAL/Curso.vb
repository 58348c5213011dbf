Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_Curso table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Curso
		Inherits ActiveRecord(Of Curso)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved course: the schema is ensured first, defaults are applied from it,
		''' and MarkNew makes a later save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one skips InitSetDefaults. Defaults come only
		''' from ForceDefaults and only when the flag is True; with False none are applied.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Used by three of the four constructors, so defaults precede any load.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' The key is matched against PK_Curso. CursoService relies on this through IsNew: a key
		''' with no row, such as 0, leaves the record new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any column named in Columns, such as Columns.Cod_Me, whose column name is
		''' "Cod_ME".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor so that column metadata exists before defaults or
		''' loading use it.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds on first access when BaseSchema is Nothing. CursoService's query joins read
		''' Pk_CursoColumn and NomeColumn through here without constructing a Curso.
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
		''' Describes C_Curso once, guarded by IsSchemaInitialized. The seven Add calls run in the
		''' order the typed column accessors index, PK_Curso at 0 through Cod_ME at 6.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_Curso", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-increment, not-nullable primary key, the column that LoadByKey matches.
				Dim colvarPk_Curso As New TableSchema.TableColumn(schema)
				colvarPk_Curso.ColumnName = "PK_Curso"
				colvarPk_Curso.DataType = DbType.Int32
				colvarPk_Curso.MaxLength = 0
				colvarPk_Curso.AutoIncrement = True
				colvarPk_Curso.IsNullable = False
				colvarPk_Curso.IsPrimaryKey = True
				colvarPk_Curso.IsForeignKey = False
				colvarPk_Curso.IsReadOnly = False
				schema.Columns.Add(colvarPk_Curso)

				Dim colvarCodigoInternoCurso As New TableSchema.TableColumn(schema)
				colvarCodigoInternoCurso.ColumnName = "CodigoInternoCurso"
				colvarCodigoInternoCurso.DataType = DbType.Int32
				colvarCodigoInternoCurso.MaxLength = 0
				colvarCodigoInternoCurso.AutoIncrement = False
				colvarCodigoInternoCurso.IsNullable = True
				colvarCodigoInternoCurso.IsPrimaryKey = False
				colvarCodigoInternoCurso.IsForeignKey = False
				colvarCodigoInternoCurso.IsReadOnly = False
				schema.Columns.Add(colvarCodigoInternoCurso)

				' Foreign key to C_SistemaEnsino; nullable, so a course may lack a teaching
				' system.
				Dim colvarFk_SistemaEnsino As New TableSchema.TableColumn(schema)
				colvarFk_SistemaEnsino.ColumnName = "FK_SistemaEnsino"
				colvarFk_SistemaEnsino.DataType = DbType.Int32
				colvarFk_SistemaEnsino.MaxLength = 0
				colvarFk_SistemaEnsino.AutoIncrement = False
				colvarFk_SistemaEnsino.IsNullable = True
				colvarFk_SistemaEnsino.IsPrimaryKey = False
				colvarFk_SistemaEnsino.IsForeignKey = True
				colvarFk_SistemaEnsino.IsReadOnly = False
				colvarFk_SistemaEnsino.ForeignKeyTableName = "C_SistemaEnsino"
				schema.Columns.Add(colvarFk_SistemaEnsino)

				' Foreign key to C_NivelEnsino, nullable like FK_SistemaEnsino.
				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = True
				colvarFk_NivelEnsino.IsReadOnly = False
				colvarFk_NivelEnsino.ForeignKeyTableName = "C_NivelEnsino"
				schema.Columns.Add(colvarFk_NivelEnsino)

				' String column with MaxLength 0, as Portaria also has; both are nullable.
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

				Dim colvarPortaria As New TableSchema.TableColumn(schema)
				colvarPortaria.ColumnName = "Portaria"
				colvarPortaria.DataType = DbType.String
				colvarPortaria.MaxLength = 0
				colvarPortaria.AutoIncrement = False
				colvarPortaria.IsNullable = True
				colvarPortaria.IsPrimaryKey = False
				colvarPortaria.IsForeignKey = False
				colvarPortaria.IsReadOnly = False
				schema.Columns.Add(colvarPortaria)

				' The column is spelled "Cod_ME" while the property and field are Cod_Me; the
				' Columns struct carries the exact spelling.
				Dim colvarCod_Me As New TableSchema.TableColumn(schema)
				colvarCod_Me.ColumnName = "Cod_ME"
				colvarCod_Me.DataType = DbType.Int32
				colvarCod_Me.MaxLength = 0
				colvarCod_Me.AutoIncrement = False
				colvarCod_Me.IsNullable = True
				colvarCod_Me.IsPrimaryKey = False
				colvarCod_Me.IsForeignKey = False
				colvarCod_Me.IsReadOnly = False
				schema.Columns.Add(colvarCod_Me)

				' Kept in BaseSchema for the Schema property and registered with the provider
				' under "C_Curso".
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("C_Curso", schema)
			End If
		End Sub

		''' <summary>
		''' A query over C_Curso that needs no instance, because it reads the shared Schema.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Plain Integer read with no null handling; the key column is not nullable.
		''' </summary>
		<XmlAttribute("Pk_Curso")> _
		Public Property Pk_Curso() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_Curso)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Curso, value)
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, which cannot be told apart from a stored 0 without
		''' CodigoInternoCursoHasValue.
		''' </summary>
		<XmlAttribute("CodigoInternoCurso")> _
		Public Property CodigoInternoCurso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInternoCurso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodigoInternoCurso, value)
			End Set
		End Property

		''' <summary>
		''' False stores a database null. True stores 0 only when the column is null, leaving an
		''' existing code such as 14 unchanged.
		''' </summary>
		<XmlIgnore()> _
		Public Property CodigoInternoCursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInternoCurso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodigoInternoCurso)
				If Not value Then
					SetColumnValue(Columns.CodigoInternoCurso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodigoInternoCurso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A null teaching system reads as 0; Fk_SistemaEnsinoHasValue says whether a key is
		''' stored.
		''' </summary>
		<XmlAttribute("Fk_SistemaEnsino")> _
		Public Property Fk_SistemaEnsino() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SistemaEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SistemaEnsino, value)
			End Set
		End Property

		''' <summary>
		''' Same rule as CodigoInternoCursoHasValue: clear to null on False, fill 0 only if null on
		''' True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SistemaEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SistemaEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SistemaEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_SistemaEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SistemaEnsino, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Null reads as 0, like Fk_SistemaEnsino.
		''' </summary>
		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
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

		''' <summary>
		''' False clears FK_NivelEnsino; True sets 0 only when nothing is stored.
		''' </summary>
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

		''' <summary>
		''' Strings pass through without substitution, so a null Nome comes back as whatever
		''' GetColumnValue gives for null.
		''' </summary>
		<XmlAttribute("Nome")> _
		Public Property Nome() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nome, value)
			End Set
		End Property

		<XmlAttribute("Portaria")> _
		Public Property Portaria() As String
			Get
				Return GetColumnValue(Of String)(Columns.Portaria)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Portaria, value)
			End Set
		End Property

		''' <summary>
		''' Reads the "Cod_ME" column; a null reads as 0.
		''' </summary>
		<XmlAttribute("Cod_Me")> _
		Public Property Cod_Me() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Me)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Cod_Me, value)
			End Set
		End Property

		''' <summary>
		''' False writes null to Cod_ME. True writes 0 only when the column is null, so Cod_Me then
		''' reads 0 and Cod_MeHasValue reads True.
		''' </summary>
		<XmlIgnore()> _
		Public Property Cod_MeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Me) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cod_Me)
				If Not value Then
					SetColumnValue(Columns.Cod_Me, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cod_Me, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Returns by position, so this stays PK_Curso only while that column is added first in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodigoInternoCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SistemaEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4, the fifth column added. CursoService selects its qualified name to read a
		''' course's name.
		''' </summary>
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property PortariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6, the last of the seven columns.
		''' </summary>
		Public Shared ReadOnly Property Cod_MeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Exact column names for the untyped accessors; a misspelling here would name a column the
		''' schema does not contain.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic needs at least one instance member in a Structure; x supplies it, and
			''' only the shared strings are used.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_Curso As String = "PK_Curso"
			Public Shared CodigoInternoCurso As String = "CodigoInternoCurso"
			Public Shared Fk_SistemaEnsino As String = "FK_SistemaEnsino"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Nome As String = "Nome"
			Public Shared Portaria As String = "Portaria"
			Public Shared Cod_Me As String = "Cod_ME"
		End Structure
#End Region
	End Class
End Namespace
