Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_HabilitacoesSecundarioNotas table.
	''' </summary>
	<Serializable()> _
	Public Partial Class HabilitacoesSecundarioNota
		Inherits ActiveRecord(Of HabilitacoesSecundarioNota)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Constructor for a brand-new row. The schema is built first because SetDefaults and every
		''' later column access work against the column list that GetTableSchema registers. MarkNew
		''' comes last, so the object starts out flagged as new rather than as a row loaded from the
		''' table.
		''' </summary>
		Public Sub New()
			' Building the schema is guarded inside GetTableSchema, so calling this from every
			' constructor only does the column setup work on the first call.
			SetSQLProps()
			InitSetDefaults()
			' Marking the row new only after defaults are applied keeps the default values as part
			' of the pending new row.
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls InitSetDefaults. With True,
		''' ForceDefaults is applied instead; with False, no defaults of any kind are set before
		''' MarkNew. For example, New HabilitacoesSecundarioNota(False) leaves every nullable column
		''' unset, so CifHasValue reads False and Cif reads 0.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				' Runs only when the caller asked for database defaults; this replaces SetDefaults
				' rather than adding to it.
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Private indirection so each constructor applies defaults through one named step before
		''' loading or marking the row.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row whose PK_HabilitacoesSecundarioNotas equals keyID. Defaults are
		''' applied first and then overwritten by whatever LoadByKey reads. MarkNew is not called,
		''' unlike the two constructors above.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' The schema has to exist before this call, because the key column is the one
			' registered at index 0 in GetTableSchema.
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName should be one of the strings in the Columns
		''' structure; for example, Columns.Fk_Curso holds "FK_Curso", the exact name registered in
		''' the schema. Defaults are set before loading, and the object is not marked new.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared hook used by every constructor and by the Schema property; it only delegates to
		''' GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily exposes the table definition so shared members such as CreateQuery and the typed
		''' column accessors work before any instance has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema stays Nothing until GetTableSchema assigns it at the end of its
				' setup, so the first read here triggers the full build.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the table definition once, guarded by IsSchemaInitialized. Columns are added in a
		''' fixed order, and that order is exactly what the typed column accessors index into (0 to
		''' 26). Inserting a column anywhere but at the end shifts every later index and silently
		''' breaks those accessors.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name "SubSonicProviderIdentificacao" is used here to bind the table
				' and again when registering the finished schema, so both strings must change
				' together. The table is D_HabilitacoesSecundarioNotas under the dbo schema.
				Dim schema As New TableSchema.Table("D_HabilitacoesSecundarioNotas", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				' The column collection starts empty; each block below appends exactly one column.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Index 0 is the primary key: an Int32 generated by the database (AutoIncrement)
				' and the only column in this table with IsNullable False.
				Dim colvarPk_HabilitacoesSecundarioNotas As New TableSchema.TableColumn(schema)
				colvarPk_HabilitacoesSecundarioNotas.ColumnName = "PK_HabilitacoesSecundarioNotas"
				colvarPk_HabilitacoesSecundarioNotas.DataType = DbType.Int32
				' MaxLength is 0 on every column of this table, the string columns included, so no
				' length is recorded in the schema.
				colvarPk_HabilitacoesSecundarioNotas.MaxLength = 0
				colvarPk_HabilitacoesSecundarioNotas.AutoIncrement = True
				colvarPk_HabilitacoesSecundarioNotas.IsNullable = False
				colvarPk_HabilitacoesSecundarioNotas.IsPrimaryKey = True
				colvarPk_HabilitacoesSecundarioNotas.IsForeignKey = False
				colvarPk_HabilitacoesSecundarioNotas.IsReadOnly = False
				schema.Columns.Add(colvarPk_HabilitacoesSecundarioNotas)

				' Index 1 is Cif, a nullable Int32 read through the Cif and CifHasValue
				' properties.
				Dim colvarCif As New TableSchema.TableColumn(schema)
				colvarCif.ColumnName = "Cif"
				colvarCif.DataType = DbType.Int32
				colvarCif.MaxLength = 0
				colvarCif.AutoIncrement = False
				colvarCif.IsNullable = True
				colvarCif.IsPrimaryKey = False
				colvarCif.IsForeignKey = False
				colvarCif.IsReadOnly = False
				schema.Columns.Add(colvarCif)

				' Indexes 2 to 5 (CompCurricular, Conclusao, ConfigOferta, CreatedBy) are nullable
				' strings that the properties pass through without substitution.
				Dim colvarCompCurricular As New TableSchema.TableColumn(schema)
				colvarCompCurricular.ColumnName = "CompCurricular"
				colvarCompCurricular.DataType = DbType.String
				colvarCompCurricular.MaxLength = 0
				colvarCompCurricular.AutoIncrement = False
				colvarCompCurricular.IsNullable = True
				colvarCompCurricular.IsPrimaryKey = False
				colvarCompCurricular.IsForeignKey = False
				colvarCompCurricular.IsReadOnly = False
				schema.Columns.Add(colvarCompCurricular)

				Dim colvarConclusao As New TableSchema.TableColumn(schema)
				colvarConclusao.ColumnName = "Conclusao"
				colvarConclusao.DataType = DbType.String
				colvarConclusao.MaxLength = 0
				colvarConclusao.AutoIncrement = False
				colvarConclusao.IsNullable = True
				colvarConclusao.IsPrimaryKey = False
				colvarConclusao.IsForeignKey = False
				colvarConclusao.IsReadOnly = False
				schema.Columns.Add(colvarConclusao)

				Dim colvarConfigOferta As New TableSchema.TableColumn(schema)
				colvarConfigOferta.ColumnName = "ConfigOferta"
				colvarConfigOferta.DataType = DbType.String
				colvarConfigOferta.MaxLength = 0
				colvarConfigOferta.AutoIncrement = False
				colvarConfigOferta.IsNullable = True
				colvarConfigOferta.IsPrimaryKey = False
				colvarConfigOferta.IsForeignKey = False
				colvarConfigOferta.IsReadOnly = False
				schema.Columns.Add(colvarConfigOferta)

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

				' Indexes 6 and 7 (CreatedOn, DataConclusao) are nullable DateTime columns; their
				' getters report a null as 1 January 1900.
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

				Dim colvarDataConclusao As New TableSchema.TableColumn(schema)
				colvarDataConclusao.ColumnName = "DataConclusao"
				colvarDataConclusao.DataType = DbType.DateTime
				colvarDataConclusao.MaxLength = 0
				colvarDataConclusao.AutoIncrement = False
				colvarDataConclusao.IsNullable = True
				colvarDataConclusao.IsPrimaryKey = False
				colvarDataConclusao.IsForeignKey = False
				colvarDataConclusao.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusao)

				' Indexes 8 to 11 (Exame10Ano, Exame11Ano, Exame12Ano, ExameExterno) are nullable
				' Boolean columns; their getters report a null as False.
				Dim colvarExame10Ano As New TableSchema.TableColumn(schema)
				colvarExame10Ano.ColumnName = "Exame10Ano"
				colvarExame10Ano.DataType = DbType.Boolean
				colvarExame10Ano.MaxLength = 0
				colvarExame10Ano.AutoIncrement = False
				colvarExame10Ano.IsNullable = True
				colvarExame10Ano.IsPrimaryKey = False
				colvarExame10Ano.IsForeignKey = False
				colvarExame10Ano.IsReadOnly = False
				schema.Columns.Add(colvarExame10Ano)

				Dim colvarExame11Ano As New TableSchema.TableColumn(schema)
				colvarExame11Ano.ColumnName = "Exame11Ano"
				colvarExame11Ano.DataType = DbType.Boolean
				colvarExame11Ano.MaxLength = 0
				colvarExame11Ano.AutoIncrement = False
				colvarExame11Ano.IsNullable = True
				colvarExame11Ano.IsPrimaryKey = False
				colvarExame11Ano.IsForeignKey = False
				colvarExame11Ano.IsReadOnly = False
				schema.Columns.Add(colvarExame11Ano)

				Dim colvarExame12Ano As New TableSchema.TableColumn(schema)
				colvarExame12Ano.ColumnName = "Exame12Ano"
				colvarExame12Ano.DataType = DbType.Boolean
				colvarExame12Ano.MaxLength = 0
				colvarExame12Ano.AutoIncrement = False
				colvarExame12Ano.IsNullable = True
				colvarExame12Ano.IsPrimaryKey = False
				colvarExame12Ano.IsForeignKey = False
				colvarExame12Ano.IsReadOnly = False
				schema.Columns.Add(colvarExame12Ano)

				Dim colvarExameExterno As New TableSchema.TableColumn(schema)
				colvarExameExterno.ColumnName = "ExameExterno"
				colvarExameExterno.DataType = DbType.Boolean
				colvarExameExterno.MaxLength = 0
				colvarExameExterno.AutoIncrement = False
				colvarExameExterno.IsNullable = True
				colvarExameExterno.IsPrimaryKey = False
				colvarExameExterno.IsForeignKey = False
				colvarExameExterno.IsReadOnly = False
				schema.Columns.Add(colvarExameExterno)

				' Indexes 12 to 18 are the seven foreign keys. Each one is a nullable Int32 whose
				' ForeignKeyTableName names the referenced table.
				Dim colvarFk_CodigoAlternativo As New TableSchema.TableColumn(schema)
				colvarFk_CodigoAlternativo.ColumnName = "FK_CodigoAlternativo"
				colvarFk_CodigoAlternativo.DataType = DbType.Int32
				colvarFk_CodigoAlternativo.MaxLength = 0
				colvarFk_CodigoAlternativo.AutoIncrement = False
				colvarFk_CodigoAlternativo.IsNullable = True
				colvarFk_CodigoAlternativo.IsPrimaryKey = False
				colvarFk_CodigoAlternativo.IsForeignKey = True
				colvarFk_CodigoAlternativo.IsReadOnly = False
				' The referenced table name is set only on foreign key columns; the non-key
				' columns leave ForeignKeyTableName unset.
				colvarFk_CodigoAlternativo.ForeignKeyTableName = "D_CodigoAlternativo"
				schema.Columns.Add(colvarFk_CodigoAlternativo)

				Dim colvarFk_Curso As New TableSchema.TableColumn(schema)
				colvarFk_Curso.ColumnName = "FK_Curso"
				colvarFk_Curso.DataType = DbType.Int32
				colvarFk_Curso.MaxLength = 0
				colvarFk_Curso.AutoIncrement = False
				colvarFk_Curso.IsNullable = True
				colvarFk_Curso.IsPrimaryKey = False
				colvarFk_Curso.IsForeignKey = True
				colvarFk_Curso.IsReadOnly = False
				colvarFk_Curso.ForeignKeyTableName = "D_Curso"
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
				colvarFk_Disciplina.ForeignKeyTableName = "D_Disciplina"
				schema.Columns.Add(colvarFk_Disciplina)

				Dim colvarFk_DisciplinaEquivalencia As New TableSchema.TableColumn(schema)
				colvarFk_DisciplinaEquivalencia.ColumnName = "FK_DisciplinaEquivalencia"
				colvarFk_DisciplinaEquivalencia.DataType = DbType.Int32
				colvarFk_DisciplinaEquivalencia.MaxLength = 0
				colvarFk_DisciplinaEquivalencia.AutoIncrement = False
				colvarFk_DisciplinaEquivalencia.IsNullable = True
				colvarFk_DisciplinaEquivalencia.IsPrimaryKey = False
				colvarFk_DisciplinaEquivalencia.IsForeignKey = True
				colvarFk_DisciplinaEquivalencia.IsReadOnly = False
				colvarFk_DisciplinaEquivalencia.ForeignKeyTableName = "D_DisciplinaEquivalencia"
				schema.Columns.Add(colvarFk_DisciplinaEquivalencia)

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

				' Index 17 refers to D_HabilitacoesSecundario and is the usual column to pass to
				' the (columnName, columnValue) constructor when looking a row up by that table.
				Dim colvarFk_HabilitacoesSecundario As New TableSchema.TableColumn(schema)
				colvarFk_HabilitacoesSecundario.ColumnName = "FK_HabilitacoesSecundario"
				colvarFk_HabilitacoesSecundario.DataType = DbType.Int32
				colvarFk_HabilitacoesSecundario.MaxLength = 0
				colvarFk_HabilitacoesSecundario.AutoIncrement = False
				colvarFk_HabilitacoesSecundario.IsNullable = True
				colvarFk_HabilitacoesSecundario.IsPrimaryKey = False
				colvarFk_HabilitacoesSecundario.IsForeignKey = True
				colvarFk_HabilitacoesSecundario.IsReadOnly = False
				colvarFk_HabilitacoesSecundario.ForeignKeyTableName = "D_HabilitacoesSecundario"
				schema.Columns.Add(colvarFk_HabilitacoesSecundario)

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

				' Index 19 is ModifiedBy, a nullable string. This table has no matching ModifiedOn
				' column, only CreatedOn.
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

				' Index 20 is NomeDisciplina, a nullable string stored alongside FK_Disciplina
				' rather than derived from it in this class.
				Dim colvarNomeDisciplina As New TableSchema.TableColumn(schema)
				colvarNomeDisciplina.ColumnName = "NomeDisciplina"
				colvarNomeDisciplina.DataType = DbType.String
				colvarNomeDisciplina.MaxLength = 0
				colvarNomeDisciplina.AutoIncrement = False
				colvarNomeDisciplina.IsNullable = True
				colvarNomeDisciplina.IsPrimaryKey = False
				colvarNomeDisciplina.IsForeignKey = False
				colvarNomeDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarNomeDisciplina)

				' Indexes 21 to 25 (Nota10Ano, Nota11Ano, Nota12Ano, NotaExame, NotaFinal) are
				' declared as DbType.String, not numeric types. Any comparison or arithmetic on
				' them needs parsing by the caller, and "9" sorts after "10" as text.
				Dim colvarNota10Ano As New TableSchema.TableColumn(schema)
				colvarNota10Ano.ColumnName = "Nota10Ano"
				colvarNota10Ano.DataType = DbType.String
				colvarNota10Ano.MaxLength = 0
				colvarNota10Ano.AutoIncrement = False
				colvarNota10Ano.IsNullable = True
				colvarNota10Ano.IsPrimaryKey = False
				colvarNota10Ano.IsForeignKey = False
				colvarNota10Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota10Ano)

				Dim colvarNota11Ano As New TableSchema.TableColumn(schema)
				colvarNota11Ano.ColumnName = "Nota11Ano"
				colvarNota11Ano.DataType = DbType.String
				colvarNota11Ano.MaxLength = 0
				colvarNota11Ano.AutoIncrement = False
				colvarNota11Ano.IsNullable = True
				colvarNota11Ano.IsPrimaryKey = False
				colvarNota11Ano.IsForeignKey = False
				colvarNota11Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota11Ano)

				Dim colvarNota12Ano As New TableSchema.TableColumn(schema)
				colvarNota12Ano.ColumnName = "Nota12Ano"
				colvarNota12Ano.DataType = DbType.String
				colvarNota12Ano.MaxLength = 0
				colvarNota12Ano.AutoIncrement = False
				colvarNota12Ano.IsNullable = True
				colvarNota12Ano.IsPrimaryKey = False
				colvarNota12Ano.IsForeignKey = False
				colvarNota12Ano.IsReadOnly = False
				schema.Columns.Add(colvarNota12Ano)

				Dim colvarNotaExame As New TableSchema.TableColumn(schema)
				colvarNotaExame.ColumnName = "NotaExame"
				colvarNotaExame.DataType = DbType.String
				colvarNotaExame.MaxLength = 0
				colvarNotaExame.AutoIncrement = False
				colvarNotaExame.IsNullable = True
				colvarNotaExame.IsPrimaryKey = False
				colvarNotaExame.IsForeignKey = False
				colvarNotaExame.IsReadOnly = False
				schema.Columns.Add(colvarNotaExame)

				Dim colvarNotaFinal As New TableSchema.TableColumn(schema)
				colvarNotaFinal.ColumnName = "NotaFinal"
				colvarNotaFinal.DataType = DbType.String
				colvarNotaFinal.MaxLength = 0
				colvarNotaFinal.AutoIncrement = False
				colvarNotaFinal.IsNullable = True
				colvarNotaFinal.IsPrimaryKey = False
				colvarNotaFinal.IsForeignKey = False
				colvarNotaFinal.IsReadOnly = False
				schema.Columns.Add(colvarNotaFinal)

				' Index 26, RegistoManual, is the last column; RegistoManualColumn reads position
				' 26.
				Dim colvarRegistoManual As New TableSchema.TableColumn(schema)
				colvarRegistoManual.ColumnName = "RegistoManual"
				colvarRegistoManual.DataType = DbType.Boolean
				colvarRegistoManual.MaxLength = 0
				colvarRegistoManual.AutoIncrement = False
				colvarRegistoManual.IsNullable = True
				colvarRegistoManual.IsPrimaryKey = False
				colvarRegistoManual.IsForeignKey = False
				colvarRegistoManual.IsReadOnly = False
				schema.Columns.Add(colvarRegistoManual)

				' Assigned only after all 27 columns have been added, so readers of BaseSchema
				' reached through this path see the complete column list.
				BaseSchema = schema
				' Registers the finished schema with the named provider under the table name, the
				' same provider instance the table was bound to above.
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_HabilitacoesSecundarioNotas", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property rather than BaseSchema, so calling this before any
		''' instance exists still builds the schema first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a plain Integer, not Nullable, because the key column is not nullable. The
		''' column is AutoIncrement, so its value comes from the database on insert. The XML
		''' attribute name "Pk_HabilitacoesSecundarioNotas" differs in case from the column name
		''' "PK_HabilitacoesSecundarioNotas".
		''' </summary>
		<XmlAttribute("Pk_HabilitacoesSecundarioNotas")> _
		Public Property Pk_HabilitacoesSecundarioNotas() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_HabilitacoesSecundarioNotas)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_HabilitacoesSecundarioNotas, value)
			End Set
		End Property

		''' <summary>
		''' A null Cif is reported as 0, so 0 cannot be told apart from a stored zero; check
		''' CifHasValue for that. For example, a freshly loaded row with Cif NULL gives Cif = 0 and
		''' CifHasValue = False.
		''' </summary>
		<XmlAttribute("Cif")> _
		Public Property Cif() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cif)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any Integer, 0 included, stores a real value; afterwards CifHasValue
				' reads True.
				SetColumnValue(Columns.Cif, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML so that only the value itself is serialized. Setting False writes
		''' Nothing to the column. Setting True on a null column stores 0. Setting True when a value
		''' already exists changes nothing. Example: Cif NULL, then CifHasValue = True, gives a
		''' stored 0, CifHasValue True and Cif 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property CifHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Cif) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Cif)
				If Not value Then
					SetColumnValue(Columns.Cif, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Cif, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns return the stored value directly, so a null column comes back as Nothing
		''' rather than an empty string.
		''' </summary>
		<XmlAttribute("CompCurricular")> _
		Public Property CompCurricular() As String
			Get
				Return GetColumnValue(Of String)(Columns.CompCurricular)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CompCurricular, value)
			End Set
		End Property

		<XmlAttribute("Conclusao")> _
		Public Property Conclusao() As String
			Get
				Return GetColumnValue(Of String)(Columns.Conclusao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Conclusao, value)
			End Set
		End Property

		<XmlAttribute("ConfigOferta")> _
		Public Property ConfigOferta() As String
			Get
				Return GetColumnValue(Of String)(Columns.ConfigOferta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ConfigOferta, value)
			End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property

		''' <summary>
		''' A null CreatedOn is reported as 1 January 1900, so that date cannot be told apart from
		''' NULL without CreatedOnHasValue.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Any DateTime assigned, 1 January 1900 included, is stored as a real value.
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' Setting True on a null column stores 1 January 1900, the same date the getter already
		''' substitutes. Flipping this to True therefore leaves CreatedOn's reported value unchanged
		''' and only makes the date a stored value instead of NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same null handling as CreatedOn: a missing DataConclusao is reported as 1 January 1900.
		''' </summary>
		<XmlAttribute("DataConclusao")> _
		Public Property DataConclusao() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataConclusao, value)
			End Set
		End Property

		''' <summary>
		''' False clears DataConclusao to NULL. True fills a NULL with 1 January 1900 and leaves an
		''' existing date alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConclusaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataConclusao)
				If Not value Then
					SetColumnValue(Columns.DataConclusao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataConclusao, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null Exame10Ano reads as False, the same as a stored False; Exame10AnoHasValue
		''' distinguishes the two cases.
		''' </summary>
		<XmlAttribute("Exame10Ano")> _
		Public Property Exame10Ano() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame10Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Exame10Ano, value)
			End Set
		End Property

		''' <summary>
		''' False writes Nothing. True on a null column stores False, so the getter result stays
		''' False while the column stops being NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Exame10AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame10Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame10Ano)
				If Not value Then
					SetColumnValue(Columns.Exame10Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Exame10Ano, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Exame11Ano reads as False, exactly like Exame10Ano.
		''' </summary>
		<XmlAttribute("Exame11Ano")> _
		Public Property Exame11Ano() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame11Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Exame11Ano, value)
			End Set
		End Property

		''' <summary>
		''' True stores False only when the column is NULL; an existing True or False is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Exame11AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame11Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame11Ano)
				If Not value Then
					SetColumnValue(Columns.Exame11Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Exame11Ano, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null Exame12Ano reads as False, indistinguishable from a stored False without the
		''' HasValue property.
		''' </summary>
		<XmlAttribute("Exame12Ano")> _
		Public Property Exame12Ano() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame12Ano)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Exame12Ano, value)
			End Set
		End Property

		''' <summary>
		''' False clears the column; True fills a NULL with False and leaves an existing value
		''' alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property Exame12AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame12Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Exame12Ano)
				If Not value Then
					SetColumnValue(Columns.Exame12Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Exame12Ano, False)
				End If
			End Set
		End Property

		''' <summary>
		''' A null ExameExterno reads as False.
		''' </summary>
		<XmlAttribute("ExameExterno")> _
		Public Property ExameExterno() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExameExterno)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.ExameExterno, value)
			End Set
		End Property

		''' <summary>
		''' Same three-way setter rule as the other flags: False clears, True on NULL stores False,
		''' and True on a value is a no-op.
		''' </summary>
		<XmlIgnore()> _
		Public Property ExameExternoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.ExameExterno) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.ExameExterno)
				If Not value Then
					SetColumnValue(Columns.ExameExterno, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ExameExterno, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Foreign key getters report NULL as 0. Test Fk_CodigoAlternativoHasValue before using the
		''' value as a key, since 0 and "no link" look the same here.
		''' </summary>
		<XmlAttribute("Fk_CodigoAlternativo")> _
		Public Property Fk_CodigoAlternativo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoAlternativo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writing 0 stores the integer 0, not NULL. To remove the link, set
				' Fk_CodigoAlternativoHasValue to False instead.
				SetColumnValue(Columns.Fk_CodigoAlternativo, value)
			End Set
		End Property

		''' <summary>
		''' Setting False is the only way through this class to write NULL into
		''' FK_CodigoAlternativo.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_CodigoAlternativoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoAlternativo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_CodigoAlternativo)
				If Not value Then
					SetColumnValue(Columns.Fk_CodigoAlternativo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_CodigoAlternativo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL in FK_Curso is reported as 0.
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

		''' <summary>
		''' True on a NULL FK_Curso stores 0, which turns "no link" into a stored value of 0.
		''' </summary>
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
		''' NULL in FK_Disciplina is reported as 0; use Fk_DisciplinaHasValue to tell the two apart.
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

		''' <summary>
		''' False writes NULL to FK_Disciplina. True on NULL stores 0. True on an existing key keeps
		''' it.
		''' </summary>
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
		''' NULL in FK_DisciplinaEquivalencia is reported as 0.
		''' </summary>
		<XmlAttribute("Fk_DisciplinaEquivalencia")> _
		Public Property Fk_DisciplinaEquivalencia() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaEquivalencia)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_DisciplinaEquivalencia, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same rule as the other foreign key flags: clear on False, fill with 0 only
		''' when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_DisciplinaEquivalenciaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaEquivalencia) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_DisciplinaEquivalencia)
				If Not value Then
					SetColumnValue(Columns.Fk_DisciplinaEquivalencia, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_DisciplinaEquivalencia, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL in FK_GrupoOpcaoDisciplinar is reported as 0.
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

		''' <summary>
		''' False clears the group reference to NULL. True fills a NULL with 0.
		''' </summary>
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
		''' NULL in FK_HabilitacoesSecundario is reported as 0, so rows with no link and rows that
		''' hold the integer 0 read the same.
		''' </summary>
		<XmlAttribute("Fk_HabilitacoesSecundario")> _
		Public Property Fk_HabilitacoesSecundario() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_HabilitacoesSecundario, value)
			End Set
		End Property

		''' <summary>
		''' Check this before filtering by Fk_HabilitacoesSecundario. Setting it False stores NULL,
		''' and setting it True on NULL stores 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_HabilitacoesSecundarioHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_HabilitacoesSecundario)
				If Not value Then
					SetColumnValue(Columns.Fk_HabilitacoesSecundario, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_HabilitacoesSecundario, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL in FK_TipoDisciplina is reported as 0.
		''' </summary>
		<XmlAttribute("Fk_TipoDisciplina")> _
		Public Property Fk_TipoDisciplina() As Integer
			Get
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

		''' <summary>
		''' Last of the foreign key flags. False clears the column, and True on NULL stores 0.
		''' </summary>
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

		''' <summary>
		''' Passed through unchanged; Nothing both reads back from and writes a NULL column.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property

		''' <summary>
		''' Stored independently of FK_Disciplina. Setting one does not update the other in this
		''' class.
		''' </summary>
		<XmlAttribute("NomeDisciplina")> _
		Public Property NomeDisciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDisciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDisciplina, value)
			End Set
		End Property

		''' <summary>
		''' The yearly and exam grade properties return the raw text held in the column, or Nothing
		''' when it is NULL; no numeric conversion happens here.
		''' </summary>
		<XmlAttribute("Nota10Ano")> _
		Public Property Nota10Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota10Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota10Ano, value)
			End Set
		End Property

		<XmlAttribute("Nota11Ano")> _
		Public Property Nota11Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota11Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota11Ano, value)
			End Set
		End Property

		<XmlAttribute("Nota12Ano")> _
		Public Property Nota12Ano() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nota12Ano)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Nota12Ano, value)
			End Set
		End Property

		''' <summary>
		''' Text like the other grade columns; a missing exam grade reads back as Nothing.
		''' </summary>
		<XmlAttribute("NotaExame")> _
		Public Property NotaExame() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaExame)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaExame, value)
			End Set
		End Property

		''' <summary>
		''' Also text. Nothing here derives it from the yearly or exam grades.
		''' </summary>
		<XmlAttribute("NotaFinal")> _
		Public Property NotaFinal() As String
			Get
				Return GetColumnValue(Of String)(Columns.NotaFinal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NotaFinal, value)
			End Set
		End Property

		''' <summary>
		''' A null RegistoManual reads as False, the same as a stored False.
		''' </summary>
		<XmlAttribute("RegistoManual")> _
		Public Property RegistoManual() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.RegistoManual, value)
			End Set
		End Property

		''' <summary>
		''' Last of the HasValue pairs. False clears the column, and True on NULL stores False.
		''' </summary>
		<XmlIgnore()> _
		Public Property RegistoManualHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.RegistoManual)
				If Not value Then
					SetColumnValue(Columns.RegistoManual, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.RegistoManual, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Each typed accessor returns the column by its position in the collection built by
		''' GetTableSchema, not by name. Index 0 is correct only while the key remains the first
		''' column added.
		''' </summary>
		Public Shared ReadOnly Property Pk_HabilitacoesSecundarioNotasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Position 1 matches the Cif block, the second column added.
		''' </summary>
		Public Shared ReadOnly Property CifColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CompCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ConfigOfertaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Position 6 matches the CreatedOn block, the seventh column added.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DataConclusaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Exame10AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Exame11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property Exame12AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property ExameExternoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Positions 12 to 18 are the foreign key columns, in the same order as their Add calls.
		''' </summary>
		Public Shared ReadOnly Property Fk_CodigoAlternativoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_DisciplinaEquivalenciaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_GrupoOpcaoDisciplinarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_HabilitacoesSecundarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property NomeDisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' Positions 21 to 25 are the grade text columns.
		''' </summary>
		Public Shared ReadOnly Property Nota10AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property Nota11AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property Nota12AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property NotaExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property NotaFinalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' Position 26 is the last column. A new column appended after RegistoManual would take
		''' position 27 and leave these indexes intact.
		''' </summary>
		Public Shared ReadOnly Property RegistoManualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings that the properties pass to GetColumnValue and
		''' SetColumnValue. Each value must equal the ColumnName set in GetTableSchema, because the
		''' strings are the lookup keys.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member; this
			''' field fills that role, since every other member is Shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' The field is spelled Pk_ but its value is "PK_HabilitacoesSecundarioNotas", matching
			''' the schema's ColumnName rather than the property name.
			''' </summary>
			Public Shared Pk_HabilitacoesSecundarioNotas As String = "PK_HabilitacoesSecundarioNotas"
			Public Shared Cif As String = "Cif"
			Public Shared CompCurricular As String = "CompCurricular"
			Public Shared Conclusao As String = "Conclusao"
			Public Shared ConfigOferta As String = "ConfigOferta"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared DataConclusao As String = "DataConclusao"
			Public Shared Exame10Ano As String = "Exame10Ano"
			Public Shared Exame11Ano As String = "Exame11Ano"
			Public Shared Exame12Ano As String = "Exame12Ano"
			Public Shared ExameExterno As String = "ExameExterno"
			''' <summary>
			''' The seven Fk_ fields likewise hold "FK_" strings, matching the registered column
			''' names.
			''' </summary>
			Public Shared Fk_CodigoAlternativo As String = "FK_CodigoAlternativo"
			Public Shared Fk_Curso As String = "FK_Curso"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_DisciplinaEquivalencia As String = "FK_DisciplinaEquivalencia"
			Public Shared Fk_GrupoOpcaoDisciplinar As String = "FK_GrupoOpcaoDisciplinar"
			Public Shared Fk_HabilitacoesSecundario As String = "FK_HabilitacoesSecundario"
			Public Shared Fk_TipoDisciplina As String = "FK_TipoDisciplina"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared NomeDisciplina As String = "NomeDisciplina"
			Public Shared Nota10Ano As String = "Nota10Ano"
			Public Shared Nota11Ano As String = "Nota11Ano"
			Public Shared Nota12Ano As String = "Nota12Ano"
			Public Shared NotaExame As String = "NotaExame"
			Public Shared NotaFinal As String = "NotaFinal"
			''' <summary>
			''' The last entry pairs with RegistoManualColumn at position 26.
			''' </summary>
			Public Shared RegistoManual As String = "RegistoManual"
		End Structure
#End Region
	End Class
End Namespace
