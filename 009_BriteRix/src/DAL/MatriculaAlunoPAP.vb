Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoPAP table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoPAP
		Inherits ActiveRecord(Of MatriculaAlunoPAP)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new row: schema first, then SetDefaults, then MarkNew once the defaults are
		''' set.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is bypassed. False leaves the row without defaults, and True uses
		''' ForceDefaults. MarkNew runs in both cases.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Used by the loading constructors so defaults are applied before LoadByKey or
		''' LoadByParam.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads by key; MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The name should be taken from Columns, e.g. Columns.Projecto for "Projecto".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter pass through this; the work happens only the
		''' first time.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily when BaseSchema is still Nothing, so shared members work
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
		''' Builds the table description once, guarded by IsSchemaInitialized. The Columns.Add order
		''' gives indexes 0 to 5 to the typed column properties, so reordering here breaks their
		''' mapping.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaAlunoPAP", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Identity key, auto-incremented and not nullable.
				Dim colvarPk_MatriculaAlunoPAP As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoPAP.ColumnName = "PK_MatriculaAlunoPAP"
				colvarPk_MatriculaAlunoPAP.DataType = DbType.Int32
				colvarPk_MatriculaAlunoPAP.MaxLength = 0
				colvarPk_MatriculaAlunoPAP.AutoIncrement = True
				colvarPk_MatriculaAlunoPAP.IsNullable = False
				colvarPk_MatriculaAlunoPAP.IsPrimaryKey = True
				colvarPk_MatriculaAlunoPAP.IsForeignKey = False
				colvarPk_MatriculaAlunoPAP.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoPAP)

				Dim colvarDataNota As New TableSchema.TableColumn(schema)
				colvarDataNota.ColumnName = "DataNota"
				colvarDataNota.DataType = DbType.DateTime
				colvarDataNota.MaxLength = 0
				colvarDataNota.AutoIncrement = False
				colvarDataNota.IsNullable = True
				colvarDataNota.IsPrimaryKey = False
				colvarDataNota.IsForeignKey = False
				colvarDataNota.IsReadOnly = False
				schema.Columns.Add(colvarDataNota)

				' FK_Aluno is declared here with IsForeignKey False and no foreign-key table, as
				' is FK_ProfessorOrientador.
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

				Dim colvarFk_ProfessorOrientador As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorOrientador.ColumnName = "FK_ProfessorOrientador"
				colvarFk_ProfessorOrientador.DataType = DbType.Int32
				colvarFk_ProfessorOrientador.MaxLength = 0
				colvarFk_ProfessorOrientador.AutoIncrement = False
				colvarFk_ProfessorOrientador.IsNullable = True
				colvarFk_ProfessorOrientador.IsPrimaryKey = False
				colvarFk_ProfessorOrientador.IsForeignKey = False
				colvarFk_ProfessorOrientador.IsReadOnly = False
				schema.Columns.Add(colvarFk_ProfessorOrientador)

				' The only column in this table that names a foreign-key table, M_Turma.
				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "M_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' The only column here with a set length, 255. It is nullable and has no HasValue
				' companion.
				Dim colvarProjecto As New TableSchema.TableColumn(schema)
				colvarProjecto.ColumnName = "Projecto"
				colvarProjecto.DataType = DbType.String
				colvarProjecto.MaxLength = 255
				colvarProjecto.AutoIncrement = False
				colvarProjecto.IsNullable = True
				colvarProjecto.IsPrimaryKey = False
				colvarProjecto.IsForeignKey = False
				colvarProjecto.IsReadOnly = False
				schema.Columns.Add(colvarProjecto)

				' Stores the schema for this type and registers it with the provider under the
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_MatriculaAlunoPAP", schema)
			End If
		End Sub

		''' <summary>
		''' Uses Schema so the table description is built if it does not yet exist.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoPAP")> _
		Public Property Pk_MatriculaAlunoPAP() As Integer
			Get
				' Read as a plain Integer; the column is declared not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoPAP)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoPAP, value)
			End Set
		End Property

		<XmlAttribute("DataNota")> _
		Public Property DataNota() As DateTime
			Get
				' A null DataNota is returned as 1 January 1900. DataNotaHasValue is needed to
				' tell it from a stored 1900-01-01.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Always writes a real date. To store null, set DataNotaHasValue to False.
				SetColumnValue(Columns.DataNota, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML, so a null DataNota serializes as 1900-01-01 and is stored as that
		''' date when read back.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataNotaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always clears to null. True writes 1900-01-01 only over a null, so a
				' stored 2011-06-20 stays unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNota)
				If Not value Then
					SetColumnValue(Columns.DataNota, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNota, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno reads as 0.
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
				' False clears the column; True writes 0 only if it is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorOrientador")> _
		Public Property Fk_ProfessorOrientador() As Integer
			Get
				' Null maps to 0; Fk_ProfessorOrientadorHasValue separates a null from a stored 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorOrientador, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorOrientadorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' An existing value survives True; only a null is turned into 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorOrientador)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorOrientador, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorOrientador, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' Null maps to 0; check Fk_TurmaHasValue before using this to look up M_Turma.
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
				' False clears the column; True fills 0 only over a null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Projecto")> _
		Public Property Projecto() As String
			Get
				' No default is substituted here, unlike the value-type properties. The value
				' comes back from GetColumnValue as it is.
				Return GetColumnValue(Of String)(Columns.Projecto)
			End Get
			Set(ByVal value As String)
				' The 255 length set in GetTableSchema is declared schema metadata; this setter
				' itself does not check it.
				SetColumnValue(Columns.Projecto, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors index by position: index 0 is the key because it was added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaAlunoPAPColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataNotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorOrientadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ProjectoColumn() As TableSchema.TableColumn
			Get
				' Index 5 is Projecto, the last column added in GetTableSchema.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Each constant must equal the ColumnName set in GetTableSchema, e.g. Pk_MatriculaAlunoPAP
		''' holds "PK_MatriculaAlunoPAP". Every property reads and writes through these keys.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoPAP As String = "PK_MatriculaAlunoPAP"
			Public Shared DataNota As String = "DataNota"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_ProfessorOrientador As String = "FK_ProfessorOrientador"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Projecto As String = "Projecto"
		End Structure
#End Region
	End Class
End Namespace
