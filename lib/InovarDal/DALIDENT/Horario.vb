Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the H_Horario table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Horario
		Inherits ActiveRecord(Of Horario)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved H_Horario record. The schema is registered before SetDefaults so that
		''' column lookups resolve, and MarkNew makes the next save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults entirely. When useDatabaseDefaults is True, ForceDefaults supplies the
		''' column defaults instead. Either way, the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' The parameterless constructor and both loading constructors apply defaults here, so
		''' LoadByKey and LoadByParam always start from a defaulted record.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Fetches an existing schedule row by PK_Horario. There is no MarkNew here, so the
		''' record's new or loaded state comes from LoadByKey.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a value from Columns; for example, Columns.Fk_Turma gives
		''' "FK_Turma". Any other spelling would not match the ColumnName registered in the schema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared and repeatable. The first call builds the schema, and later calls stop at the
		''' IsSchemaInitialized check in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Shared members can be used before any Horario is constructed, so this getter builds the
		''' schema on first use instead of returning Nothing.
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
			' The whole build runs only when the schema is not yet initialized. Once it is
			' registered, the provider holds one shared description of H_Horario for all
			' instances.
			If Not IsSchemaInitialized Then
				' The table is bound to the "SubSonicProviderIdentificacao" provider, the same
				' provider it is registered with at the end of this method.
				Dim schema As New TableSchema.Table("H_Horario", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The 23 columns are added in a fixed order, positions 0 to 22, and the typed
				' column accessors below read Schema.Columns by those positions. Adding or moving
				' a column here means renumbering every accessor after it.
				Dim colvarPk_Horario As New TableSchema.TableColumn(schema)
				colvarPk_Horario.ColumnName = "PK_Horario"
				colvarPk_Horario.DataType = DbType.Int32
				colvarPk_Horario.MaxLength = 0
				' AutoIncrement marks PK_Horario as generated by the database. It is the only
				' column in this table that is not nullable.
				colvarPk_Horario.AutoIncrement = True
				colvarPk_Horario.IsNullable = False
				colvarPk_Horario.IsPrimaryKey = True
				colvarPk_Horario.IsForeignKey = False
				colvarPk_Horario.IsReadOnly = False
				schema.Columns.Add(colvarPk_Horario)

				' From here on every column is nullable. That is why each non-string property
				' below has a HasValue companion that reports and controls NULL.
				Dim colvarAplicacaoOrigem As New TableSchema.TableColumn(schema)
				colvarAplicacaoOrigem.ColumnName = "AplicacaoOrigem"
				colvarAplicacaoOrigem.DataType = DbType.Int32
				colvarAplicacaoOrigem.MaxLength = 0
				colvarAplicacaoOrigem.AutoIncrement = False
				colvarAplicacaoOrigem.IsNullable = True
				colvarAplicacaoOrigem.IsPrimaryKey = False
				colvarAplicacaoOrigem.IsForeignKey = False
				colvarAplicacaoOrigem.IsReadOnly = False
				schema.Columns.Add(colvarAplicacaoOrigem)

				' This is the only Boolean column. Its property reads NULL as False.
				Dim colvarAtividadeAberta As New TableSchema.TableColumn(schema)
				colvarAtividadeAberta.ColumnName = "AtividadeAberta"
				colvarAtividadeAberta.DataType = DbType.Boolean
				colvarAtividadeAberta.MaxLength = 0
				colvarAtividadeAberta.AutoIncrement = False
				colvarAtividadeAberta.IsNullable = True
				colvarAtividadeAberta.IsPrimaryKey = False
				colvarAtividadeAberta.IsForeignKey = False
				colvarAtividadeAberta.IsReadOnly = False
				schema.Columns.Add(colvarAtividadeAberta)

				Dim colvarCreatedBy As New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.String
				colvarCreatedBy.MaxLength = 0
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				schema.Columns.Add(colvarCreatedBy)

				' CreatedOn, Dia and ModifiedOn are the three DateTime columns, and all of them
				' read as 1900-01-01 when NULL.
				Dim colvarCreatedOn As New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				schema.Columns.Add(colvarCreatedOn)

				Dim colvarDia As New TableSchema.TableColumn(schema)
				colvarDia.ColumnName = "Dia"
				colvarDia.DataType = DbType.DateTime
				colvarDia.MaxLength = 0
				colvarDia.AutoIncrement = False
				colvarDia.IsNullable = True
				colvarDia.IsPrimaryKey = False
				colvarDia.IsForeignKey = False
				colvarDia.IsReadOnly = False
				schema.Columns.Add(colvarDia)

				' Foreign key columns record only the referenced table name through
				' ForeignKeyTableName. There are nine foreign keys in all, and every one points at
				' a D_ table except FK_Sala.
				Dim colvarFk_ActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarFk_ActividadeNaoLectiva.ColumnName = "FK_ActividadeNaoLectiva"
				colvarFk_ActividadeNaoLectiva.DataType = DbType.Int32
				colvarFk_ActividadeNaoLectiva.MaxLength = 0
				colvarFk_ActividadeNaoLectiva.AutoIncrement = False
				colvarFk_ActividadeNaoLectiva.IsNullable = True
				colvarFk_ActividadeNaoLectiva.IsPrimaryKey = False
				colvarFk_ActividadeNaoLectiva.IsForeignKey = True
				colvarFk_ActividadeNaoLectiva.IsReadOnly = False
				colvarFk_ActividadeNaoLectiva.ForeignKeyTableName = "D_ActividadeNaoLectiva"
				schema.Columns.Add(colvarFk_ActividadeNaoLectiva)

				Dim colvarFk_Disciplina As New TableSchema.TableColumn(schema)
				colvarFk_Disciplina.ColumnName = "FK_Disciplina"
				colvarFk_Disciplina.DataType = DbType.Int32
				colvarFk_Disciplina.MaxLength = 0
				colvarFk_Disciplina.AutoIncrement = False
				colvarFk_Disciplina.IsNullable = True
				colvarFk_Disciplina.IsPrimaryKey = False
				colvarFk_Disciplina.IsForeignKey = True
				colvarFk_Disciplina.IsReadOnly = False
				colvarFk_Disciplina.ForeignKeyTableName = "D_Disciplina"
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
				colvarFk_GrupoOpcaoDisciplinar.ForeignKeyTableName = "D_GrupoOpcaoDisciplinar"
				schema.Columns.Add(colvarFk_GrupoOpcaoDisciplinar)

				Dim colvarFk_HorarioAlunosDisciplinaProfessor As New TableSchema.TableColumn(schema)
				colvarFk_HorarioAlunosDisciplinaProfessor.ColumnName = "FK_HorarioAlunosDisciplinaProfessor"
				colvarFk_HorarioAlunosDisciplinaProfessor.DataType = DbType.Int32
				colvarFk_HorarioAlunosDisciplinaProfessor.MaxLength = 0
				colvarFk_HorarioAlunosDisciplinaProfessor.AutoIncrement = False
				colvarFk_HorarioAlunosDisciplinaProfessor.IsNullable = True
				colvarFk_HorarioAlunosDisciplinaProfessor.IsPrimaryKey = False
				colvarFk_HorarioAlunosDisciplinaProfessor.IsForeignKey = True
				colvarFk_HorarioAlunosDisciplinaProfessor.IsReadOnly = False
				colvarFk_HorarioAlunosDisciplinaProfessor.ForeignKeyTableName = "D_HorarioAlunosDisciplinaProfessor"
				schema.Columns.Add(colvarFk_HorarioAlunosDisciplinaProfessor)

				Dim colvarFk_Professor As New TableSchema.TableColumn(schema)
				colvarFk_Professor.ColumnName = "FK_Professor"
				colvarFk_Professor.DataType = DbType.Int32
				colvarFk_Professor.MaxLength = 0
				colvarFk_Professor.AutoIncrement = False
				colvarFk_Professor.IsNullable = True
				colvarFk_Professor.IsPrimaryKey = False
				colvarFk_Professor.IsForeignKey = True
				colvarFk_Professor.IsReadOnly = False
				colvarFk_Professor.ForeignKeyTableName = "D_Professor"
				schema.Columns.Add(colvarFk_Professor)

				Dim colvarFk_ProfessorActividadeNaoLectiva As New TableSchema.TableColumn(schema)
				colvarFk_ProfessorActividadeNaoLectiva.ColumnName = "FK_ProfessorActividadeNaoLectiva"
				colvarFk_ProfessorActividadeNaoLectiva.DataType = DbType.Int32
				colvarFk_ProfessorActividadeNaoLectiva.MaxLength = 0
				colvarFk_ProfessorActividadeNaoLectiva.AutoIncrement = False
				colvarFk_ProfessorActividadeNaoLectiva.IsNullable = True
				colvarFk_ProfessorActividadeNaoLectiva.IsPrimaryKey = False
				colvarFk_ProfessorActividadeNaoLectiva.IsForeignKey = True
				colvarFk_ProfessorActividadeNaoLectiva.IsReadOnly = False
				colvarFk_ProfessorActividadeNaoLectiva.ForeignKeyTableName = "D_ProfessorActividadeNaoLectiva"
				schema.Columns.Add(colvarFk_ProfessorActividadeNaoLectiva)

				Dim colvarFk_Sala As New TableSchema.TableColumn(schema)
				colvarFk_Sala.ColumnName = "FK_Sala"
				colvarFk_Sala.DataType = DbType.Int32
				colvarFk_Sala.MaxLength = 0
				colvarFk_Sala.AutoIncrement = False
				colvarFk_Sala.IsNullable = True
				colvarFk_Sala.IsPrimaryKey = False
				colvarFk_Sala.IsForeignKey = True
				colvarFk_Sala.IsReadOnly = False
				' Unlike the other eight foreign keys, this one references an H_ table.
				colvarFk_Sala.ForeignKeyTableName = "H_Sala"
				schema.Columns.Add(colvarFk_Sala)

				Dim colvarFk_TipoDisciplina As New TableSchema.TableColumn(schema)
				colvarFk_TipoDisciplina.ColumnName = "FK_TipoDisciplina"
				colvarFk_TipoDisciplina.DataType = DbType.Int32
				colvarFk_TipoDisciplina.MaxLength = 0
				colvarFk_TipoDisciplina.AutoIncrement = False
				colvarFk_TipoDisciplina.IsNullable = True
				colvarFk_TipoDisciplina.IsPrimaryKey = False
				colvarFk_TipoDisciplina.IsForeignKey = True
				colvarFk_TipoDisciplina.IsReadOnly = False
				colvarFk_TipoDisciplina.ForeignKeyTableName = "D_TipoDisciplina"
				schema.Columns.Add(colvarFk_TipoDisciplina)

				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "D_Turma"
				schema.Columns.Add(colvarFk_Turma)

				Dim colvarGrupoApoio As New TableSchema.TableColumn(schema)
				colvarGrupoApoio.ColumnName = "GrupoApoio"
				colvarGrupoApoio.DataType = DbType.String
				colvarGrupoApoio.MaxLength = 0
				colvarGrupoApoio.AutoIncrement = False
				colvarGrupoApoio.IsNullable = True
				colvarGrupoApoio.IsPrimaryKey = False
				colvarGrupoApoio.IsForeignKey = False
				colvarGrupoApoio.IsReadOnly = False
				schema.Columns.Add(colvarGrupoApoio)

				' HoraInicio and HoraTermo are string columns, not times, so any comparison on
				' them is textual. As strings, "9:00" sorts after "10:00".
				Dim colvarHoraInicio As New TableSchema.TableColumn(schema)
				colvarHoraInicio.ColumnName = "HoraInicio"
				colvarHoraInicio.DataType = DbType.String
				colvarHoraInicio.MaxLength = 0
				colvarHoraInicio.AutoIncrement = False
				colvarHoraInicio.IsNullable = True
				colvarHoraInicio.IsPrimaryKey = False
				colvarHoraInicio.IsForeignKey = False
				colvarHoraInicio.IsReadOnly = False
				schema.Columns.Add(colvarHoraInicio)

				Dim colvarHoraTermo As New TableSchema.TableColumn(schema)
				colvarHoraTermo.ColumnName = "HoraTermo"
				colvarHoraTermo.DataType = DbType.String
				colvarHoraTermo.MaxLength = 0
				colvarHoraTermo.AutoIncrement = False
				colvarHoraTermo.IsNullable = True
				colvarHoraTermo.IsPrimaryKey = False
				colvarHoraTermo.IsForeignKey = False
				colvarHoraTermo.IsReadOnly = False
				schema.Columns.Add(colvarHoraTermo)

				' ListaAlunos and ListaTurmas are plain strings here. Nothing in this class parses
				' or validates their contents.
				Dim colvarListaAlunos As New TableSchema.TableColumn(schema)
				colvarListaAlunos.ColumnName = "ListaAlunos"
				colvarListaAlunos.DataType = DbType.String
				colvarListaAlunos.MaxLength = 0
				colvarListaAlunos.AutoIncrement = False
				colvarListaAlunos.IsNullable = True
				colvarListaAlunos.IsPrimaryKey = False
				colvarListaAlunos.IsForeignKey = False
				colvarListaAlunos.IsReadOnly = False
				schema.Columns.Add(colvarListaAlunos)

				Dim colvarListaTurmas As New TableSchema.TableColumn(schema)
				colvarListaTurmas.ColumnName = "ListaTurmas"
				colvarListaTurmas.DataType = DbType.String
				colvarListaTurmas.MaxLength = 0
				colvarListaTurmas.AutoIncrement = False
				colvarListaTurmas.IsNullable = True
				colvarListaTurmas.IsPrimaryKey = False
				colvarListaTurmas.IsForeignKey = False
				colvarListaTurmas.IsReadOnly = False
				schema.Columns.Add(colvarListaTurmas)

				Dim colvarModifiedBy As New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.String
				colvarModifiedBy.MaxLength = 0
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				schema.Columns.Add(colvarModifiedBy)

				Dim colvarModifiedOn As New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				schema.Columns.Add(colvarModifiedOn)

				' NumeroTurno is the last column added, so it sits at index 22, matching
				' NumeroTurnoColumn.
				Dim colvarNumeroTurno As New TableSchema.TableColumn(schema)
				colvarNumeroTurno.ColumnName = "NumeroTurno"
				colvarNumeroTurno.DataType = DbType.Int32
				colvarNumeroTurno.MaxLength = 0
				colvarNumeroTurno.AutoIncrement = False
				colvarNumeroTurno.IsNullable = True
				colvarNumeroTurno.IsPrimaryKey = False
				colvarNumeroTurno.IsForeignKey = False
				colvarNumeroTurno.IsReadOnly = False
				schema.Columns.Add(colvarNumeroTurno)

				' BaseSchema is assigned only after all 23 columns are added, so the Schema getter
				' and the typed accessors see the finished column collection.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("H_Horario", schema)
			End If
		End Sub

		''' <summary>
		''' Wraps Schema, so a query can be built without constructing a Horario. The first call
		''' triggers the schema build.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_Horario")> _
		Public Property Pk_Horario() As Integer
			Get
				' Read as a plain Integer rather than a Nullable, because PK_Horario is declared
				' not nullable in the schema.
				Return GetColumnValue(Of Integer)(Columns.Pk_Horario)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Horario, value)
			End Set
		End Property

		<XmlAttribute("AplicacaoOrigem")> _
		Public Property AplicacaoOrigem() As Integer
			Get
				' A NULL AplicacaoOrigem reads as 0, which cannot be told apart from a stored 0
				' except through AplicacaoOrigemHasValue.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AplicacaoOrigem, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this out of XML, so serialized output carries only the AplicacaoOrigem
		''' value, with NULL shown as 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AplicacaoOrigemHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes 0 only if the column is NULL. Example: with
				' AplicacaoOrigem = 3, setting AplicacaoOrigemHasValue = True keeps 3, while on a
				' NULL column it stores 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AplicacaoOrigem)
				If Not value Then
					SetColumnValue(Columns.AplicacaoOrigem, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AplicacaoOrigem, 0)
				End If
			End Set
		End Property

		<XmlAttribute("AtividadeAberta")> _
		Public Property AtividadeAberta() As Boolean
			Get
				' NULL reads as False, so an unset AtividadeAberta and an explicit False look the
				' same here. AtividadeAbertaHasValue separates the two cases.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AtividadeAberta)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.AtividadeAberta, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AtividadeAbertaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.AtividadeAberta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Turning the flag on for a NULL column stores False, not True. AtividadeAberta
				' therefore reads the same before and after, but the column is no longer NULL.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.AtividadeAberta)
				If Not value Then
					SetColumnValue(Columns.AtividadeAberta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AtividadeAberta, False)
				End If
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				' Plain string column. NULL comes back as Nothing with no substitute value, unlike
				' the value-type properties.
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' NULL maps to the sentinel 1900-01-01, so code comparing CreatedOn against a real
				' date should check CreatedOnHasValue first. For example, a NULL CreatedOn
				' compares as earlier than any date after 1900.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a NULL CreatedOn stores 1900-01-01, the same sentinel the getter
				' already returns. The value read does not change, but the column becomes
				' non-null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Dia")> _
		Public Property Dia() As DateTime
			Get
				' Follows the same sentinel rule as CreatedOn: a NULL Dia reads as 1900-01-01, so
				' use DiaHasValue to detect a missing day.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.Dia, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DiaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting DiaHasValue = False clears the day to NULL. Setting True on an existing
				' day, such as 2012-03-05, leaves it unchanged.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Dia)
				If Not value Then
					SetColumnValue(Columns.Dia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Dia, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ActividadeNaoLectiva")> _
		Public Property Fk_ActividadeNaoLectiva() As Integer
			Get
				' Every foreign key property maps NULL to 0, so 0 here means either no linked
				' activity or a stored 0. Only Fk_ActividadeNaoLectivaHasValue tells which.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ActividadeNaoLectiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ActividadeNaoLectivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Uses the same three-way rule as the other HasValue setters. False stores NULL,
				' True on NULL stores 0, and True on a set value changes nothing.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ActividadeNaoLectiva)
				If Not value Then
					SetColumnValue(Columns.Fk_ActividadeNaoLectiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ActividadeNaoLectiva, 0)
				End If
			End Set
		End Property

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
				' Assigning 0 stores a real 0 rather than NULL. To remove the link, set
				' Fk_DisciplinaHasValue to False.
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
				' As with the other keys, a NULL FK_GrupoOpcaoDisciplinar becomes 0 on read.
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
				' Clearing with False is the only way this class writes NULL to
				' FK_GrupoOpcaoDisciplinar, because the Integer setter can only store a number.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_GrupoOpcaoDisciplinar)
				If Not value Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_GrupoOpcaoDisciplinar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_HorarioAlunosDisciplinaProfessor")> _
		Public Property Fk_HorarioAlunosDisciplinaProfessor() As Integer
			Get
				' Reads FK_HorarioAlunosDisciplinaProfessor with NULL as 0. The column name comes
				' from Columns, and it must match the schema's ColumnName exactly.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioAlunosDisciplinaProfessor)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HorarioAlunosDisciplinaProfessor, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_HorarioAlunosDisciplinaProfessorHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioAlunosDisciplinaProfessor) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HorarioAlunosDisciplinaProfessor)
				If Not value Then
					SetColumnValue(Columns.Fk_HorarioAlunosDisciplinaProfessor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HorarioAlunosDisciplinaProfessor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor() As Integer
			Get
				' A NULL FK_Professor reads as 0, so test Fk_ProfessorHasValue before treating 0
				' as a missing professor.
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
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not value Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Professor, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_ProfessorActividadeNaoLectiva")> _
		Public Property Fk_ProfessorActividadeNaoLectiva() As Integer
			Get
				' NULL reads as 0. This key is separate from FK_Professor and
				' FK_ActividadeNaoLectiva, and this class does not keep them consistent with one
				' another.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorActividadeNaoLectiva)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_ProfessorActividadeNaoLectiva, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_ProfessorActividadeNaoLectivaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorActividadeNaoLectiva) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_ProfessorActividadeNaoLectiva)
				If Not value Then
					SetColumnValue(Columns.Fk_ProfessorActividadeNaoLectiva, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_ProfessorActividadeNaoLectiva, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Sala")> _
		Public Property Fk_Sala() As Integer
			Get
				' A NULL FK_Sala reads as 0. According to the schema, this key refers to H_Sala.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Sala, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SalaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL in FK_Sala. True stores 0 only when the column is NULL, so an
				' existing room key such as 12 survives.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Sala)
				If Not value Then
					SetColumnValue(Columns.Fk_Sala, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Sala, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoDisciplina")> _
		Public Property Fk_TipoDisciplina() As Integer
			Get
				' A NULL FK_TipoDisciplina reads as 0, in line with the other foreign keys.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_TipoDisciplina, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoDisciplinaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoDisciplina)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoDisciplina, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoDisciplina, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				' A NULL FK_Turma reads as 0. ListaTurmas is a separate free string, and this
				' class does not keep it in step with this key.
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
				' Follows the same rule as the other HasValue setters: False stores NULL, and True
				' stores 0 only when FK_Turma is currently NULL.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property

		<XmlAttribute("GrupoApoio")> _
		Public Property GrupoApoio() As String
			Get
				' Passes the string straight through in both directions. NULL reads as Nothing,
				' and there is no HasValue companion for string columns.
				Return GetColumnValue(Of String)(Columns.GrupoApoio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.GrupoApoio, value)
			End Set
		End Property

		<XmlAttribute("HoraInicio")> _
		Public Property HoraInicio() As String
			Get
				' Stored as text. The getter returns whatever string the row holds, or Nothing for
				' NULL, without any time parsing.
				Return GetColumnValue(Of String)(Columns.HoraInicio)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraInicio, value)
			End Set
		End Property

		<XmlAttribute("HoraTermo")> _
		Public Property HoraTermo() As String
			Get
				' HoraTermo is independent of HoraInicio in this class. Nothing here checks that
				' the end comes after the start.
				Return GetColumnValue(Of String)(Columns.HoraTermo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.HoraTermo, value)
			End Set
		End Property

		<XmlAttribute("ListaAlunos")> _
		Public Property ListaAlunos() As String
			Get
				' Returns the raw ListaAlunos string. Callers that need individual entries must
				' split it themselves.
				Return GetColumnValue(Of String)(Columns.ListaAlunos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ListaAlunos, value)
			End Set
		End Property

		<XmlAttribute("ListaTurmas")> _
		Public Property ListaTurmas() As String
			Get
				' Returns the raw ListaTurmas string, with the same pass-through behaviour as
				' ListaAlunos.
				Return GetColumnValue(Of String)(Columns.ListaTurmas)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ListaTurmas, value)
			End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				' A plain string setter. This class does not fill ModifiedBy automatically.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				' A NULL ModifiedOn reads as 1900-01-01, the same sentinel used by CreatedOn and
				' Dia.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' True on a NULL ModifiedOn stores 1900-01-01, and False clears the column. An
				' existing timestamp is left untouched when the flag is set to True.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("NumeroTurno")> _
		Public Property NumeroTurno() As Integer
			Get
				' A NULL NumeroTurno reads as 0, so turn number 0 and no turn look alike unless
				' NumeroTurnoHasValue is checked.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroTurno)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumeroTurno, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property NumeroTurnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroTurno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False stores NULL. True on a NULL NumeroTurno stores 0, and True on an existing
				' value such as 2 keeps 2.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroTurno)
				If Not value Then
					SetColumnValue(Columns.NumeroTurno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumeroTurno, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 is PK_Horario, matching the first Add in GetTableSchema. Each accessor below
		''' uses a fixed index rather than a name lookup.
		''' </summary>
		Public Shared ReadOnly Property Pk_HorarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AplicacaoOrigemColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AtividadeAbertaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property DiaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is FK_ActividadeNaoLectiva, the seventh column added, after PK_Horario,
		''' AplicacaoOrigem, AtividadeAberta, CreatedBy, CreatedOn and Dia.
		''' </summary>
		Public Shared ReadOnly Property Fk_ActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HorarioAlunosDisciplinaProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_ProfessorActividadeNaoLectivaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SalaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15 is GrupoApoio, the first column after the nine foreign keys at positions 6 to
		''' 14.
		''' </summary>
		Public Shared ReadOnly Property GrupoApoioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property HoraInicioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property HoraTermoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property ListaAlunosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property ListaTurmasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' Index 22 is the last of the 23 columns. A column appended in GetTableSchema would take
		''' index 23.
		''' </summary>
		Public Shared ReadOnly Property NumeroTurnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to declare an instance member, so this field
			''' exists only to make Columns valid. The shared strings carry the meaning.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are the database column names used by every property getter and setter. Their
			''' upper-case PK_ and FK_ prefixes match GetTableSchema, while the property names use
			''' Pk_ and Fk_.
			''' </summary>
			Public Shared Pk_Horario As String = "PK_Horario"
			Public Shared AplicacaoOrigem As String = "AplicacaoOrigem"
			Public Shared AtividadeAberta As String = "AtividadeAberta"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared Dia As String = "Dia"
			Public Shared Fk_ActividadeNaoLectiva As String = "FK_ActividadeNaoLectiva"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Fk_HorarioAlunosDisciplinaProfessor As String = "FK_HorarioAlunosDisciplinaProfessor"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_ProfessorActividadeNaoLectiva As String = "FK_ProfessorActividadeNaoLectiva"
			Public Shared Fk_Sala As String = "FK_Sala"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared GrupoApoio As String = "GrupoApoio"
			Public Shared HoraInicio As String = "HoraInicio"
			Public Shared HoraTermo As String = "HoraTermo"
			Public Shared ListaAlunos As String = "ListaAlunos"
			Public Shared ListaTurmas As String = "ListaTurmas"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared NumeroTurno As String = "NumeroTurno"
		End Structure
#End Region
	End Class
End Namespace
