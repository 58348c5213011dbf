Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_MatriculaAlunoFCT table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatriculaAlunoFCT
		Inherits ActiveRecord(Of MatriculaAlunoFCT)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a new row. The schema is loaded first so SetDefaults has the column list, and
		''' MarkNew comes last.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' InitSetDefaults is skipped here. With False the row gets no defaults; with True
		''' ForceDefaults is applied instead. The row is marked new either way.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Runs before LoadByKey and LoadByParam in the loading constructors, so defaults are in
		''' place before stored values are read in.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by key and does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' The column name should come from Columns, e.g. Columns.Fk_Turma, whose value is
		''' "FK_Turma".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Safe to call repeatedly: after the first build, GetTableSchema only checks
		''' IsSchemaInitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access when BaseSchema is still Nothing. Static members can
		''' therefore be used without constructing a record.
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
		''' Runs only while IsSchemaInitialized is false. The order of the six Columns.Add calls
		''' gives indexes 0 to 5, which the typed column properties rely on, so any column inserted
		''' here shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("M_MatriculaAlunoFCT", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented, not-nullable identity key.
				Dim colvarPk_MatriculaAlunoFCT As New TableSchema.TableColumn(schema)
				colvarPk_MatriculaAlunoFCT.ColumnName = "PK_MatriculaAlunoFCT"
				colvarPk_MatriculaAlunoFCT.DataType = DbType.Int32
				colvarPk_MatriculaAlunoFCT.MaxLength = 0
				colvarPk_MatriculaAlunoFCT.AutoIncrement = True
				colvarPk_MatriculaAlunoFCT.IsNullable = False
				colvarPk_MatriculaAlunoFCT.IsPrimaryKey = True
				colvarPk_MatriculaAlunoFCT.IsForeignKey = False
				colvarPk_MatriculaAlunoFCT.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatriculaAlunoFCT)

				' In this schema FK_Aluno is a plain nullable Int32 column. IsForeignKey is False
				' and no foreign-key table is named.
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

				' Declared as a foreign key into D_Empresas.
				Dim colvarFk_Empresa As New TableSchema.TableColumn(schema)
				colvarFk_Empresa.ColumnName = "FK_Empresa"
				colvarFk_Empresa.DataType = DbType.Int32
				colvarFk_Empresa.MaxLength = 0
				colvarFk_Empresa.AutoIncrement = False
				colvarFk_Empresa.IsNullable = True
				colvarFk_Empresa.IsPrimaryKey = False
				colvarFk_Empresa.IsForeignKey = True
				colvarFk_Empresa.IsReadOnly = False
				colvarFk_Empresa.ForeignKeyTableName = "D_Empresas"
				schema.Columns.Add(colvarFk_Empresa)

				' FK_Monitor, like FK_ProfessorOrientador below, is declared with IsForeignKey
				' False and no foreign-key table.
				Dim colvarFk_Monitor As New TableSchema.TableColumn(schema)
				colvarFk_Monitor.ColumnName = "FK_Monitor"
				colvarFk_Monitor.DataType = DbType.Int32
				colvarFk_Monitor.MaxLength = 0
				colvarFk_Monitor.AutoIncrement = False
				colvarFk_Monitor.IsNullable = True
				colvarFk_Monitor.IsPrimaryKey = False
				colvarFk_Monitor.IsForeignKey = False
				colvarFk_Monitor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Monitor)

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

				' Declared as a foreign key into M_Turma. Only this column and FK_Empresa name a
				' foreign-key table.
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

				' Stores the schema for this type and registers it with the provider under the
				' table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("M_MatriculaAlunoFCT", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema so the table description exists before the query uses it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatriculaAlunoFCT")> _
		Public Property Pk_MatriculaAlunoFCT() As Integer
			Get
				' The key is read directly as Integer, with no null handling, since the column is
				' not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_MatriculaAlunoFCT)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatriculaAlunoFCT, value)
			End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno() As Integer
			Get
				' A null FK_Aluno is returned as 0, so 0 means either "not set" or a stored 0.
				' Fk_AlunoHasValue is the only way to tell which.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Always writes a concrete integer, even 0. Clearing the column to null is done
				' through Fk_AlunoHasValue.
				SetColumnValue(Columns.Fk_Aluno, value)
			End Set
		End Property

		''' <summary>
		''' This flag is excluded from XML. A null link therefore serializes as 0, and reading it
		''' back stores 0 rather than null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False always sets the column to null. True writes 0 only if the column is null,
				' so a stored 12 stays 12.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Aluno)
				If Not value Then
					SetColumnValue(Columns.Fk_Aluno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Aluno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Empresa")> _
		Public Property Fk_Empresa() As Integer
			Get
				' Null reads as 0. Check Fk_EmpresaHasValue before using this to look up
				' D_Empresas.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Empresa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_EmpresaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rule as Fk_AlunoHasValue: False clears, True fills 0 only over a null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Empresa)
				If Not value Then
					SetColumnValue(Columns.Fk_Empresa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Empresa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Monitor")> _
		Public Property Fk_Monitor() As Integer
			Get
				' Null maps to 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Monitor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MonitorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column; True writes 0 only when it is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Monitor)
				If Not value Then
					SetColumnValue(Columns.Fk_Monitor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Monitor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorOrientador")> _
		Public Property Fk_ProfessorOrientador() As Integer
			Get
				' Null maps to 0; Fk_ProfessorOrientadorHasValue distinguishes a null from a
				' stored 0.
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
				' An existing value is never replaced by True; only a null becomes 0.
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
				' Null maps to 0; check Fk_TurmaHasValue before using this as a link into M_Turma.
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
				' False clears the column; True writes 0 only when the column is null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors read by position, so they stay correct only while the Columns.Add order
		''' in GetTableSchema is unchanged.
		''' </summary>
		Public Shared ReadOnly Property Pk_MatriculaAlunoFCTColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EmpresaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MonitorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorOrientadorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				' Index 5 is FK_Turma, the last column added.
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the name keys for GetColumnValue and SetColumnValue. Each must match the
		''' ColumnName in GetTableSchema exactly, e.g. Fk_Aluno holds "FK_Aluno".
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_MatriculaAlunoFCT As String = "PK_MatriculaAlunoFCT"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Empresa As String = "FK_Empresa"
			Public Shared Fk_Monitor As String = "FK_Monitor"
			Public Shared Fk_ProfessorOrientador As String = "FK_ProfessorOrientador"
			Public Shared Fk_Turma As String = "FK_Turma"
		End Structure
#End Region
	End Class
End Namespace
