Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_ProfessorSumarioDiario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ProfessorSumarioDiario
		Inherits ActiveRecord(Of ProfessorSumarioDiario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema must exist before the defaults touch any column,
		''' and MarkNew makes the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' If useDatabaseDefaults is False, no defaults are applied, because SetDefaults is skipped
		''' and ForceDefaults does not run. True applies the database column defaults.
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
		''' Fetches the row with this primary key. The record is not marked new, so saving it
		''' updates that row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Fetches by an arbitrary column. columnName should be one of the Columns strings so that
		''' it matches a column registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Protected so that partial-class code can force the schema to be built. The work happens
		''' in GetTableSchema, which is idempotent.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand. CreateQuery and every typed column property go through
		''' here, so those shared members are safe to call before any instance has been constructed.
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
		''' Builds the table description once per class. Columns are appended in a fixed order, and
		''' that order is what the typed column properties index into: 0 is the key and 8 is
		''' SumarioAulasConjuntas.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name here must match the one used to register the schema at the end
				' of this method.
				Dim schema As New TableSchema.Table("P_ProfessorSumarioDiario", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ProfessorSumarioDiario As New TableSchema.TableColumn(schema)
				colvarPk_ProfessorSumarioDiario.ColumnName = "PK_ProfessorSumarioDiario"
				colvarPk_ProfessorSumarioDiario.DataType = DbType.Int32
				colvarPk_ProfessorSumarioDiario.MaxLength = 0
				' The key is auto-increment and not nullable, so a new record gets its value from
				' the database on insert.
				colvarPk_ProfessorSumarioDiario.AutoIncrement = True
				colvarPk_ProfessorSumarioDiario.IsNullable = False
				colvarPk_ProfessorSumarioDiario.IsPrimaryKey = True
				colvarPk_ProfessorSumarioDiario.IsForeignKey = False
				colvarPk_ProfessorSumarioDiario.IsReadOnly = False
				schema.Columns.Add(colvarPk_ProfessorSumarioDiario)

				' DataGravacao and DataSumario are nullable DateTime columns. Their properties map
				' NULL to a 1900-01-01 placeholder rather than exposing a nullable type.
				Dim colvarDataGravacao As New TableSchema.TableColumn(schema)
				colvarDataGravacao.ColumnName = "DataGravacao"
				colvarDataGravacao.DataType = DbType.DateTime
				colvarDataGravacao.MaxLength = 0
				colvarDataGravacao.AutoIncrement = False
				colvarDataGravacao.IsNullable = True
				colvarDataGravacao.IsPrimaryKey = False
				colvarDataGravacao.IsForeignKey = False
				colvarDataGravacao.IsReadOnly = False
				schema.Columns.Add(colvarDataGravacao)

				Dim colvarDataSumario As New TableSchema.TableColumn(schema)
				colvarDataSumario.ColumnName = "DataSumario"
				colvarDataSumario.DataType = DbType.DateTime
				colvarDataSumario.MaxLength = 0
				colvarDataSumario.AutoIncrement = False
				colvarDataSumario.IsNullable = True
				colvarDataSumario.IsPrimaryKey = False
				colvarDataSumario.IsForeignKey = False
				colvarDataSumario.IsReadOnly = False
				schema.Columns.Add(colvarDataSumario)

				Dim colvarDescricaoSumario As New TableSchema.TableColumn(schema)
				colvarDescricaoSumario.ColumnName = "DescricaoSumario"
				colvarDescricaoSumario.DataType = DbType.String
				' A MaxLength of 0 is also used for the string columns, so this schema sets no
				' length limit for DescricaoSumario.
				colvarDescricaoSumario.MaxLength = 0
				colvarDescricaoSumario.AutoIncrement = False
				colvarDescricaoSumario.IsNullable = True
				colvarDescricaoSumario.IsPrimaryKey = False
				colvarDescricaoSumario.IsForeignKey = False
				colvarDescricaoSumario.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoSumario)

				' Each FK_ column is a nullable Int32 with IsForeignKey False, so this schema
				' defines no relationships. Their properties read NULL as 0.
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

				Dim colvarFk_OfertaTurno As New TableSchema.TableColumn(schema)
				colvarFk_OfertaTurno.ColumnName = "FK_OfertaTurno"
				colvarFk_OfertaTurno.DataType = DbType.Int32
				colvarFk_OfertaTurno.MaxLength = 0
				colvarFk_OfertaTurno.AutoIncrement = False
				colvarFk_OfertaTurno.IsNullable = True
				colvarFk_OfertaTurno.IsPrimaryKey = False
				colvarFk_OfertaTurno.IsForeignKey = False
				colvarFk_OfertaTurno.IsReadOnly = False
				schema.Columns.Add(colvarFk_OfertaTurno)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = False
				colvarFk_Professor.IsReadOnly = False
				schema.Columns.Add(colvarFk_Professor)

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

				' SumarioAulasConjuntas is added last, and its typed column therefore sits at
				' index 8.
				Dim colvarSumarioAulasConjuntas As New TableSchema.TableColumn(schema)
				colvarSumarioAulasConjuntas.ColumnName = "SumarioAulasConjuntas"
				colvarSumarioAulasConjuntas.DataType = DbType.String
				colvarSumarioAulasConjuntas.MaxLength = 0
				colvarSumarioAulasConjuntas.AutoIncrement = False
				colvarSumarioAulasConjuntas.IsNullable = True
				colvarSumarioAulasConjuntas.IsPrimaryKey = False
				colvarSumarioAulasConjuntas.IsForeignKey = False
				colvarSumarioAulasConjuntas.IsReadOnly = False
				schema.Columns.Add(colvarSumarioAulasConjuntas)

				' BaseSchema is set before the provider registration, so a later Schema call finds
				' it without rebuilding.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_ProfessorSumarioDiario", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ProfessorSumarioDiario")> _
		Public Property Pk_ProfessorSumarioDiario() As Integer
			Get
				' The key is read as a plain Integer with no NULL handling, which relies on the
				' column being non-nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ProfessorSumarioDiario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ProfessorSumarioDiario, value)
			End Set
		End Property

		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao() As DateTime
			Get
				' A NULL date reads as 1900-01-01. A stored 1900-01-01 and a NULL therefore look
				' the same here, and DataGravacaoHasValue is what tells them apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataGravacao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataGravacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True writes the 1900-01-01 placeholder only if
				' the column is NULL, so an existing date is kept.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not value Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DataSumario")> _
		Public Property DataSumario() As DateTime
			Get
				' This works the same as DataGravacao: NULL becomes 1900-01-01. Assigning that
				' date through the setter stores a real value, not NULL.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataSumario, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DataSumarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL DataSumario stores 1900-01-01. After that HasValue reads
				' True even though the getter output is unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not value Then
					SetColumnValue(Columns.DataSumario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoSumario")> _
		Public Property DescricaoSumario() As String
			Get
				' Strings pass straight through, so a NULL column comes back as Nothing rather
				' than as a placeholder.
				Return GetColumnValue(Of String)(Columns.DescricaoSumario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoSumario, value)
			End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina() As Integer
			Get
				' A NULL value reads as 0, so callers that treat 0 as a valid id must check
				' Fk_DisciplinaHasValue first.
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
				' Only a NULL column is changed to 0 when True is assigned. Assigning False always
				' stores NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Disciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_OfertaTurno")> _
		Public Property Fk_OfertaTurno() As Integer
			Get
				' A missing FK_OfertaTurno reads as 0. Setting any integer, 0 included, stores it
				' as a non-NULL value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_OfertaTurno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_OfertaTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Sequence example: from NULL, True stores 0, a later True keeps 0, and False
				' returns the column to NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_OfertaTurno)
				If Not value Then
					SetColumnValue(Columns.Fk_OfertaTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_OfertaTurno, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' A NULL FK_Professor comes back as 0 through this getter.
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

		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' This follows the same rule as the other HasValue setters, so 17 stays 17 when
				' True is assigned.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A NULL FK_Turma reads as 0. Use Fk_TurmaHasValue to tell NULL apart.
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
				' False stores NULL. True stores 0 only when no value is present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("SumarioAulasConjuntas")> _
		Public Property SumarioAulasConjuntas() As String
			Get
				' This column is read and written as raw text, with no NULL placeholder.
				Return GetColumnValue(Of String)(Columns.SumarioAulasConjuntas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.SumarioAulasConjuntas, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_ProfessorSumarioDiarioColumn() As TableSchema.TableColumn
			Get
				' These typed column accessors index Schema.Columns by position, so reordering the
				' Add calls in GetTableSchema shifts every index after the change.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
				' Index 1 is DataGravacao because it is the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				' Index 4 is FK_Disciplina, the first of the four FK_ columns added after
				' DescricaoSumario.
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_OfertaTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property SumarioAulasConjuntasColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the last column. Adding a column to the schema requires a new
				' accessor at index 9.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This instance field exists only to satisfy the VB rule that a structure has an
			''' instance member. Callers use only the shared name strings.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The values are the database column names in their exact casing. GetColumnValue and
			''' SetColumnValue look columns up by these strings.
			''' </summary>
			Public Shared Pk_ProfessorSumarioDiario As String = "PK_ProfessorSumarioDiario"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared DescricaoSumario As String = "DescricaoSumario"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_OfertaTurno As String = "FK_OfertaTurno"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared SumarioAulasConjuntas As String = "SumarioAulasConjuntas"
		End Structure
#End Region
	End Class
End Namespace
