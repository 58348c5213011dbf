' Maps one row of the dbo.M_ProvaRecuperacao table onto a SubSonic ActiveRecord, with one typed
' property per column. GetTableSchema builds the table schema once, stores it on the base class
' and registers it with the "SubSonicProvider" data provider. Schema, the constructors,
' CreateQuery and the typed column accessors all reach the table through that shared schema. Each
' property reads and writes through GetColumnValue and SetColumnValue, keyed by the strings in the
' Columns structure, so those strings must match the ColumnName values set in the schema. Insert
' and Update build a fresh instance from a full set of values and save it under the current user's
' name.
Imports System
Imports System.Data
Imports System.Xml.Serialization
Imports SubSonic

Namespace DAL
	''' <summary>
	''' Serializable record class. Each nullable column is exposed twice: as a plain value property
	''' that turns a database null into a fixed default, and as a companion HasValue flag that tells
	''' a null apart from that default.
	''' </summary>
	<Serializable()> _
	Public Class ProvaRecuperacao
		Inherits ActiveRecord(Of ProvaRecuperacao)
		#Region " .ctors and Default Settings "
		
		''' <summary>
		''' Constructor for a brand-new record. The schema is set up before SetDefaults so the
		''' column list exists to be filled. MarkNew comes last so a later Save treats the row as
		''' one to insert rather than update.
		''' </summary>
		Public Sub New()
			SetSQLProps
			InitSetDefaults
			MarkNew
		End Sub
		
		''' <summary>
		''' When useDatabaseDefaults is True, column defaults come from ForceDefaults instead of
		''' SetDefaults. When it is False, no defaults step runs at all, so columns start unset. In
		''' both cases the record is marked new.
		''' </summary>
		Public Sub New(useDatabaseDefaults As Boolean)
			SetSQLProps
			If useDatabaseDefaults
				ForceDefaults()
			End If
			MarkNew()
		End Sub
		
		''' <summary>
		''' Wraps the base SetDefaults call shared by the parameterless, key and column-value
		''' constructors.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults
		End Sub
		
		''' <summary>
		''' Loads an existing row by its PK_ProvaRecuperacao value. Defaults are applied first and
		''' then replaced by whatever the load reads, so a key that matches no row leaves the
		''' defaults in place.
		''' </summary>
		Public Sub New(keyID As Object)
			SetSQLProps
			InitSetDefaults
			LoadByKey(keyID)
		End Sub
		
		''' <summary>
		''' Loads by matching one named column to a value. columnName should be one of the strings
		''' in the Columns structure, for example Columns.Fk_Aluno, whose value is "FK_Aluno".
		''' </summary>
		Public Sub New(columnName As String, columnValue As Object)
			SetSQLProps
			InitSetDefaults
			LoadByParam(columnName,columnValue)
		End Sub
		
		''' <summary>
		''' Runs at the start of every constructor and from Schema, so the table schema exists
		''' before any column is read or written.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
		
		#End Region
		
		#Region " Schema and Query Accessor "
		
        ''' <summary>
        ''' Lazy accessor: if no schema has been stored yet it builds one first. This means
        ''' CreateQuery and the typed column properties do not get Nothing on their first call.
        ''' </summary>
        Public Shared ReadOnly Property Schema() As TableSchema.Table
            Get
                If BaseSchema Is Nothing Then
                    SetSQLProps
                End If
                Return BaseSchema
            End Get
        End Property
		''' <summary>
		''' Builds the column list only once, guarded by IsSchemaInitialized. The order in which
		''' columns are added fixes their positions. The typed column properties below read those
		''' positions as indexes 0 through 14, so inserting or reordering a column here shifts every
		''' accessor that follows it.
		''' </summary>
		Private Shared Sub GetTableSchema()           
			If Not IsSchemaInitialized Then
				'Schema declaration
				Dim schemaTable As TableSchema.Table = New TableSchema.Table("M_ProvaRecuperacao", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schemaTable.Columns = New TableSchema.TableColumnCollection()
				schemaTable.SchemaName = "dbo"
				'columns
				

				Dim colvarPkProvaRecuperacao As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				' Index 0 is a non-null, auto-increment Int32 primary key. The database assigns it
				' on insert, and Update relies on it to choose the row.
				colvarPkProvaRecuperacao.ColumnName = "PK_ProvaRecuperacao"
				colvarPkProvaRecuperacao.DataType = DbType.Int32
				colvarPkProvaRecuperacao.MaxLength = 0
				colvarPkProvaRecuperacao.AutoIncrement = true
				colvarPkProvaRecuperacao.IsNullable = false
				colvarPkProvaRecuperacao.IsPrimaryKey = true
				colvarPkProvaRecuperacao.IsForeignKey = false
				colvarPkProvaRecuperacao.IsReadOnly = false
				schemaTable.Columns.Add(colvarPkProvaRecuperacao)
				
				' Index 1. This column and every other non-key column is declared nullable, which
				' is why their properties read through Nullable types.
				Dim colvarAnoLectivo As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = false
				colvarAnoLectivo.IsNullable = true
				colvarAnoLectivo.IsPrimaryKey = false
				colvarAnoLectivo.IsForeignKey = false
				colvarAnoLectivo.IsReadOnly = false
				schemaTable.Columns.Add(colvarAnoLectivo)
				
				Dim colvarFkLinhaMatriculaModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFkLinhaMatriculaModulo.ColumnName = "FK_LinhaMatriculaModulo"
				colvarFkLinhaMatriculaModulo.DataType = DbType.Int32
				colvarFkLinhaMatriculaModulo.MaxLength = 0
				colvarFkLinhaMatriculaModulo.AutoIncrement = false
				colvarFkLinhaMatriculaModulo.IsNullable = true
				colvarFkLinhaMatriculaModulo.IsPrimaryKey = false
				colvarFkLinhaMatriculaModulo.IsForeignKey = false
				colvarFkLinhaMatriculaModulo.IsReadOnly = false
				schemaTable.Columns.Add(colvarFkLinhaMatriculaModulo)
				
				Dim colvarFkAluno As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFkAluno.ColumnName = "FK_Aluno"
				colvarFkAluno.DataType = DbType.Int32
				colvarFkAluno.MaxLength = 0
				colvarFkAluno.AutoIncrement = false
				colvarFkAluno.IsNullable = true
				colvarFkAluno.IsPrimaryKey = false
				colvarFkAluno.IsForeignKey = false
				colvarFkAluno.IsReadOnly = false
				schemaTable.Columns.Add(colvarFkAluno)
				
				Dim colvarFkTurma As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFkTurma.ColumnName = "FK_Turma"
				colvarFkTurma.DataType = DbType.Int32
				colvarFkTurma.MaxLength = 0
				colvarFkTurma.AutoIncrement = false
				colvarFkTurma.IsNullable = true
				colvarFkTurma.IsPrimaryKey = false
				colvarFkTurma.IsForeignKey = false
				colvarFkTurma.IsReadOnly = false
				schemaTable.Columns.Add(colvarFkTurma)
				
				Dim colvarFkDisciplina As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFkDisciplina.ColumnName = "FK_Disciplina"
				colvarFkDisciplina.DataType = DbType.Int32
				colvarFkDisciplina.MaxLength = 0
				colvarFkDisciplina.AutoIncrement = false
				colvarFkDisciplina.IsNullable = true
				colvarFkDisciplina.IsPrimaryKey = false
				colvarFkDisciplina.IsForeignKey = false
				colvarFkDisciplina.IsReadOnly = false
				schemaTable.Columns.Add(colvarFkDisciplina)
				
				Dim colvarFkModulo As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFkModulo.ColumnName = "FK_Modulo"
				colvarFkModulo.DataType = DbType.Int32
				colvarFkModulo.MaxLength = 0
				colvarFkModulo.AutoIncrement = false
				colvarFkModulo.IsNullable = true
				colvarFkModulo.IsPrimaryKey = false
				colvarFkModulo.IsForeignKey = false
				colvarFkModulo.IsReadOnly = false
				schemaTable.Columns.Add(colvarFkModulo)
				
				' Index 7 is the only Double column in the table.
				Dim colvarNota As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarNota.ColumnName = "Nota"
				colvarNota.DataType = DbType.Double
				colvarNota.MaxLength = 0
				colvarNota.AutoIncrement = false
				colvarNota.IsNullable = true
				colvarNota.IsPrimaryKey = false
				colvarNota.IsForeignKey = false
				colvarNota.IsReadOnly = false
				schemaTable.Columns.Add(colvarNota)
				
				' Index 8. DataNota, CreatedOn and ModifiedOn are the three DateTime columns, and
				' their getters report a null as 1900-01-01.
				Dim colvarDataNota As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarDataNota.ColumnName = "DataNota"
				colvarDataNota.DataType = DbType.DateTime
				colvarDataNota.MaxLength = 0
				colvarDataNota.AutoIncrement = false
				colvarDataNota.IsNullable = true
				colvarDataNota.IsPrimaryKey = false
				colvarDataNota.IsForeignKey = false
				colvarDataNota.IsReadOnly = false
				schemaTable.Columns.Add(colvarDataNota)
				
				Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = false
				colvarCreatedOn.IsNullable = true
				colvarCreatedOn.IsPrimaryKey = false
				colvarCreatedOn.IsForeignKey = false
				colvarCreatedOn.IsReadOnly = false
				schemaTable.Columns.Add(colvarCreatedOn)
				
				' CreatedBy and ModifiedBy are the only AnsiString columns, each limited to 50
				' characters.
				Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.AnsiString
				colvarCreatedBy.MaxLength = 50
				colvarCreatedBy.AutoIncrement = false
				colvarCreatedBy.IsNullable = true
				colvarCreatedBy.IsPrimaryKey = false
				colvarCreatedBy.IsForeignKey = false
				colvarCreatedBy.IsReadOnly = false
				schemaTable.Columns.Add(colvarCreatedBy)
				
				Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = false
				colvarModifiedOn.IsNullable = true
				colvarModifiedOn.IsPrimaryKey = false
				colvarModifiedOn.IsForeignKey = false
				colvarModifiedOn.IsReadOnly = false
				schemaTable.Columns.Add(colvarModifiedOn)
				
				Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.AnsiString
				colvarModifiedBy.MaxLength = 50
				colvarModifiedBy.AutoIncrement = false
				colvarModifiedBy.IsNullable = true
				colvarModifiedBy.IsPrimaryKey = false
				colvarModifiedBy.IsForeignKey = false
				colvarModifiedBy.IsReadOnly = false
				schemaTable.Columns.Add(colvarModifiedBy)
				
				Dim colvarFkEpocaRecuperacao As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFkEpocaRecuperacao.ColumnName = "FK_EpocaRecuperacao"
				colvarFkEpocaRecuperacao.DataType = DbType.Int32
				colvarFkEpocaRecuperacao.MaxLength = 0
				colvarFkEpocaRecuperacao.AutoIncrement = false
				colvarFkEpocaRecuperacao.IsNullable = true
				colvarFkEpocaRecuperacao.IsPrimaryKey = false
				colvarFkEpocaRecuperacao.IsForeignKey = false
				colvarFkEpocaRecuperacao.IsReadOnly = false
				schemaTable.Columns.Add(colvarFkEpocaRecuperacao)
				
				' Index 14 is the last column added and the only Boolean one.
				Dim colvarFaltouProva As TableSchema.TableColumn = New TableSchema.TableColumn(schemaTable)
				colvarFaltouProva.ColumnName = "FaltouProva"
				colvarFaltouProva.DataType = DbType.Boolean
				colvarFaltouProva.MaxLength = 0
				colvarFaltouProva.AutoIncrement = false
				colvarFaltouProva.IsNullable = true
				colvarFaltouProva.IsPrimaryKey = false
				colvarFaltouProva.IsForeignKey = false
				colvarFaltouProva.IsReadOnly = false
				schemaTable.Columns.Add(colvarFaltouProva)
				
				' The finished schema is stored on the base class before it is registered with the
				' provider. Schema can then return it, and queries that name "M_ProvaRecuperacao"
				' through the provider can find it.
				BaseSchema = schemaTable
				' add this schema to the provider
				' so we can query it later
				DataService.Providers("SubSonicProvider").AddSchema("M_ProvaRecuperacao",schemaTable)
			End If
		End Sub
		
		''' <summary>
		''' Returns a query bound to this table. Going through Schema guarantees the schema has been
		''' built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
		
		#End Region
		
		#Region " Props "
		
		''' <summary>
		''' The primary key is read straight as Integer with no null handling, since its column is
		''' non-null.
		''' </summary>
		<XmlAttribute("Pk_ProvaRecuperacao")> _
		Public Property Pk_ProvaRecuperacao As Integer 
		Get 
			Return GetColumnValue(Of Integer)(Columns.Pk_ProvaRecuperacao)
		End Get 
		Set(value As Integer)
			SetColumnValue(Columns.Pk_ProvaRecuperacao, value)
		End Set
		End Property

		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo As Integer 
		Get 
		' Returning Nothing from an Integer property yields 0. A null AnoLectivo and a stored 0
		' therefore both read as 0; check AnoLectivoHasValue to tell them apart.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Integer))(Columns.AnoLectivo)
			If tempValue.HasValue=false Then
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Integer)
			' The setter always writes a concrete value, so assigning 0 stores 0, not null. Only
			' AnoLectivoHasValue = False clears the column.
			SetColumnValue(Columns.AnoLectivo, value)
		End Set
		End Property
		''' <summary>
		''' XmlIgnore keeps this flag out of the XML form. It only reports or changes whether
		''' AnoLectivo is null.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		' The current value is read first so that setting the flag to True can leave an existing
		' value untouched.
		Dim defaultValue as System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.AnoLectivo)
			' False always clears the column to null. True writes 0 only when the column is
			' currently null: with AnoLectivo at 7, setting True keeps 7, and with it null, it
			' becomes 0.
			If hasValue = False
				SetColumnValue(Columns.AnoLectivo, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				SetColumnValue(Columns.AnoLectivo, 0)
			End If
		End Set
		End Property

		<XmlAttribute("Fk_LinhaMatriculaModulo")> _
		Public Property Fk_LinhaMatriculaModulo As Integer 
		Get 
		' A null FK_LinhaMatriculaModulo reads as 0, the same as a stored 0.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo)
			If tempValue.HasValue=false Then
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Integer)
			SetColumnValue(Columns.Fk_LinhaMatriculaModulo, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_LinhaMatriculaModuloHasValue As Boolean 
		Get 
			' Reports whether FK_LinhaMatriculaModulo is non-null; this is the only way to tell
			' null apart from 0.
			If GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		' Setting True fills in 0 only when the column is null. Setting False clears it.
		Dim defaultValue as System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_LinhaMatriculaModulo)
			If hasValue = False
				SetColumnValue(Columns.Fk_LinhaMatriculaModulo, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				SetColumnValue(Columns.Fk_LinhaMatriculaModulo, 0)
			End If
		End Set
		End Property

		<XmlAttribute("Fk_Aluno")> _
		Public Property Fk_Aluno As Integer 
		Get 
		' A null FK_Aluno reads as 0, so 0 cannot be told apart from a missing value without
		' Fk_AlunoHasValue.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Aluno)
			If tempValue.HasValue=false Then
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Integer)
			SetColumnValue(Columns.Fk_Aluno, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_AlunoHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Aluno) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		' Same rule as the other Integer flags: False clears to null, and True writes 0 only over
		' a null.
		Dim defaultValue as System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Aluno)
			If hasValue = False
				SetColumnValue(Columns.Fk_Aluno, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				SetColumnValue(Columns.Fk_Aluno, 0)
			End If
		End Set
		End Property

		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma As Integer 
		Get 
		' A null FK_Turma reads as 0.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Turma)
			If tempValue.HasValue=false Then
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Integer)
			SetColumnValue(Columns.Fk_Turma, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		' True leaves an existing FK_Turma as it is and fills in 0 only over a null.
		Dim defaultValue as System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Turma)
			If hasValue = False
				SetColumnValue(Columns.Fk_Turma, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				SetColumnValue(Columns.Fk_Turma, 0)
			End If
		End Set
		End Property

		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina As Integer 
		Get 
		' A null FK_Disciplina reads as 0.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Disciplina)
			If tempValue.HasValue=false Then
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Integer)
			SetColumnValue(Columns.Fk_Disciplina, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Disciplina) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		Dim defaultValue as System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Disciplina)
			If hasValue = False
				SetColumnValue(Columns.Fk_Disciplina, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				SetColumnValue(Columns.Fk_Disciplina, 0)
			End If
		End Set
		End Property

		<XmlAttribute("Fk_Modulo")> _
		Public Property Fk_Modulo As Integer 
		Get 
		' A null FK_Modulo reads as 0.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Modulo)
			If tempValue.HasValue=false Then
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Integer)
			SetColumnValue(Columns.Fk_Modulo, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_ModuloHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Modulo) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		' False clears FK_Modulo to null. True writes 0 only when it is null.
		Dim defaultValue as System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_Modulo)
			If hasValue = False
				SetColumnValue(Columns.Fk_Modulo, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				SetColumnValue(Columns.Fk_Modulo, 0)
			End If
		End Set
		End Property

		<XmlAttribute("Nota")> _
		Public Property Nota As Double 
		Get 
		' Returning Nothing from a Double gives 0.0. A null grade and a real grade of 0 read the
		' same here, so NotaHasValue is the only way to tell them apart.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Double))(Columns.Nota)
			If tempValue.HasValue=false Then
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Double)
			' Any Double, including 0.0, is stored as a real value rather than null.
			SetColumnValue(Columns.Nota, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property NotaHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of Double))(Columns.Nota) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		' The current grade is read first so that setting True never overwrites an existing one:
		' 12.5 stays 12.5, and only a null becomes 0.
		Dim defaultValue as System.Nullable(Of Double) = GetColumnValue(Of System.Nullable(Of Double))(Columns.Nota)
			If hasValue = False
				SetColumnValue(Columns.Nota, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				SetColumnValue(Columns.Nota, 0)
			End If
		End Set
		End Property

		<XmlAttribute("DataNota")> _
		Public Property DataNota As DateTime 
		Get 
		Dim tempValue = GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataNota)
			If tempValue.HasValue=false Then
				' When DataNota is null the getter returns 1900-01-01 rather than
				' DateTime.MinValue. A stored 1900-01-01 reads the same as null, so use
				' DataNotaHasValue to tell them apart.
				Dim nullTime As DateTime = New DateTime(1900, 1, 1)
				Return nullTime
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As DateTime)
			SetColumnValue(Columns.DataNota, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property DataNotaHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataNota) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		Dim defaultValue as System.Nullable(Of DateTime) = GetColumnValue(Of System.Nullable(Of DateTime))(Columns.DataNota)
			If hasValue = False
				SetColumnValue(Columns.DataNota, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				' Setting True on a null date fills in the same 1900-01-01 the getter already
				' reported. The getter's result does not change, but DataNotaHasValue now reads
				' True and the date becomes a real stored value.
				SetColumnValue(Columns.DataNota, New DateTime(1900, 1, 1))
			End If
		End Set
		End Property

		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn As DateTime 
		Get 
		' A null CreatedOn reads as 1900-01-01, like the other DateTime columns.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of DateTime))(Columns.CreatedOn)
			If tempValue.HasValue=false Then
				Dim nullTime As DateTime = New DateTime(1900, 1, 1)
				Return nullTime
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As DateTime)
			SetColumnValue(Columns.CreatedOn, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property CreatedOnHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of DateTime))(Columns.CreatedOn) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		Dim defaultValue as System.Nullable(Of DateTime) = GetColumnValue(Of System.Nullable(Of DateTime))(Columns.CreatedOn)
			If hasValue = False
				SetColumnValue(Columns.CreatedOn, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				' Fills a null CreatedOn with 1900-01-01. An existing value is kept.
				SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
			End If
		End Set
		End Property

		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy As String 
		Get 
			' String columns have no HasValue companion; a null column comes back directly as
			' Nothing.
			Return GetColumnValue(Of String)(Columns.CreatedBy)
		End Get 
		Set(value As String)
			SetColumnValue(Columns.CreatedBy, value)
		End Set
		End Property

		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn As DateTime 
		Get 
		' A null ModifiedOn reads as 1900-01-01.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of DateTime))(Columns.ModifiedOn)
			If tempValue.HasValue=false Then
				Dim nullTime As DateTime = New DateTime(1900, 1, 1)
				Return nullTime
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As DateTime)
			SetColumnValue(Columns.ModifiedOn, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		Dim defaultValue as System.Nullable(Of DateTime) = GetColumnValue(Of System.Nullable(Of DateTime))(Columns.ModifiedOn)
			If hasValue = False
				SetColumnValue(Columns.ModifiedOn, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				' Fills a null ModifiedOn with 1900-01-01. Setting False clears it to null.
				SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
			End If
		End Set
		End Property

		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy As String 
		Get 
			' Read and written as a plain string, with no null mapping.
			Return GetColumnValue(Of String)(Columns.ModifiedBy)
		End Get 
		Set(value As String)
			SetColumnValue(Columns.ModifiedBy, value)
		End Set
		End Property

		<XmlAttribute("Fk_EpocaRecuperacao")> _
		Public Property Fk_EpocaRecuperacao As Integer 
		Get 
		' A null FK_EpocaRecuperacao reads as 0.
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_EpocaRecuperacao)
			If tempValue.HasValue=false Then
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Integer)
			SetColumnValue(Columns.Fk_EpocaRecuperacao, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_EpocaRecuperacaoHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_EpocaRecuperacao) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		' Same rule again: True writes 0 only when FK_EpocaRecuperacao is null, and False clears
		' it.
		Dim defaultValue as System.Nullable(Of Integer) = GetColumnValue(Of System.Nullable(Of Integer))(Columns.Fk_EpocaRecuperacao)
			If hasValue = False
				SetColumnValue(Columns.Fk_EpocaRecuperacao, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				SetColumnValue(Columns.Fk_EpocaRecuperacao, 0)
			End If
		End Set
		End Property

		<XmlAttribute("FaltouProva")> _
		Public Property FaltouProva As Boolean 
		Get 
		Dim tempValue = GetColumnValue(Of System.Nullable(Of Boolean))(Columns.FaltouProva)
			If tempValue.HasValue=false Then
				' Returning Nothing from a Boolean gives False, so a null FaltouProva and a stored
				' False read the same. FaltouProvaHasValue reports which one it is.
				Return Nothing
			Else
				Return tempValue.Value
			End If
		End Get 
		Set(value As Boolean)
			SetColumnValue(Columns.FaltouProva, value)
		End Set
		End Property
		<XmlIgnore()> _
		Public Property FaltouProvaHasValue As Boolean 
		Get 
			If GetColumnValue(Of System.Nullable(Of Boolean))(Columns.FaltouProva) IsNot Nothing
				Return True
			End If
			Return False
		End Get 
		Set(hasValue As Boolean)
		Dim defaultValue as System.Nullable(Of Boolean) = GetColumnValue(Of System.Nullable(Of Boolean))(Columns.FaltouProva)
			If hasValue = False
				SetColumnValue(Columns.FaltouProva, Nothing)
			ElseIf hasValue = True And defaultValue Is Nothing
				' Setting True on a null column stores False, matching what the getter already
				' returned, so only the HasValue state changes.
				SetColumnValue(Columns.FaltouProva, False)
			End If
		End Set
		End Property

		#End Region
		
		
		''' <summary>
		''' Inserts a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Insert(varAnoLectivo As Integer,varFk_LinhaMatriculaModulo As Integer,varFk_Aluno As Integer,varFk_Turma As Integer,varFk_Disciplina As Integer,varFk_Modulo As Integer,varNota As Double,varDataNota As DateTime,varCreatedOn As DateTime,varCreatedBy As String,varModifiedOn As DateTime,varModifiedBy As String,varFk_EpocaRecuperacao As Integer,varFaltouProva As Boolean)
			' The instance comes from the parameterless constructor, so it is already marked new
			' and Save inserts it. Every argument is a non-nullable value type or a string, so
			' each nullable numeric, date and Boolean column is saved with a concrete value and
			' never as null through this method. The key is never set here; the auto-increment
			' column supplies it.
			Dim item As ProvaRecuperacao = New ProvaRecuperacao()
			
			item.AnoLectivo = varAnoLectivo
			
			item.Fk_LinhaMatriculaModulo = varFk_LinhaMatriculaModulo
			
			item.Fk_Aluno = varFk_Aluno
			
			item.Fk_Turma = varFk_Turma
			
			item.Fk_Disciplina = varFk_Disciplina
			
			item.Fk_Modulo = varFk_Modulo
			
			item.Nota = varNota
			
			item.DataNota = varDataNota
			
			item.CreatedOn = varCreatedOn
			
			item.CreatedBy = varCreatedBy
			
			item.ModifiedOn = varModifiedOn
			
			item.ModifiedBy = varModifiedBy
			
			item.Fk_EpocaRecuperacao = varFk_EpocaRecuperacao
			
			item.FaltouProva = varFaltouProva
			
		' The name passed to Save is the web request's user when an HttpContext exists, otherwise
		' the current thread principal's name. This lets the same method run inside or outside a
		' web request.
		If (System.Web.HttpContext.Current IsNot Nothing) Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
		End Sub

		''' <summary>
		''' Updates a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Update(varPk_ProvaRecuperacao As Integer,varAnoLectivo As Integer,varFk_LinhaMatriculaModulo As Integer,varFk_Aluno As Integer,varFk_Turma As Integer,varFk_Disciplina As Integer,varFk_Modulo As Integer,varNota As Double,varDataNota As DateTime,varCreatedOn As DateTime,varCreatedBy As String,varModifiedOn As DateTime,varModifiedBy As String,varFk_EpocaRecuperacao As Integer,varFaltouProva As Boolean)
			' Update does not load the existing row. It builds a new instance and copies every
			' argument onto it, so each column, including CreatedOn and CreatedBy, is overwritten
			' with whatever the caller passes.
			Dim item As ProvaRecuperacao = New ProvaRecuperacao()
			
				' The key chooses which row the save affects; it should match an existing
				' PK_ProvaRecuperacao.
				item.Pk_ProvaRecuperacao = varPk_ProvaRecuperacao
			
				item.AnoLectivo = varAnoLectivo
				
				item.Fk_LinhaMatriculaModulo = varFk_LinhaMatriculaModulo
				
				item.Fk_Aluno = varFk_Aluno
				
				item.Fk_Turma = varFk_Turma
				
				item.Fk_Disciplina = varFk_Disciplina
				
				item.Fk_Modulo = varFk_Modulo
				
				item.Nota = varNota
				
				item.DataNota = varDataNota
				
				item.CreatedOn = varCreatedOn
				
				item.CreatedBy = varCreatedBy
				
				item.ModifiedOn = varModifiedOn
				
				item.ModifiedBy = varModifiedBy
				
				item.Fk_EpocaRecuperacao = varFk_EpocaRecuperacao
				
				item.FaltouProva = varFaltouProva
				
			' The constructor marked the instance new, so IsNew is reset here. Save then treats
			' the instance as an existing row and updates it by key instead of inserting a copy.
			item.IsNew = false
			
		' Same choice of user name as in Insert: the web user when there is a request, otherwise
		' the thread principal.
		If (System.Web.HttpContext.Current IsNot Nothing) Then
			item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		Else
			item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		End If
		End Sub
		
		#Region " Typed Columns "
		
		''' <summary>
		''' Returns schema column 0. Each index in this region must stay in step with the Add order
		''' in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ProvaRecuperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property
		
		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_LinhaMatriculaModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_AlunoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_ModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property
		
		Public Shared ReadOnly Property NotaColumn() As TableSchema.TableColumn
			Get
				' Index 7 is the Nota column. A column added before it in GetTableSchema would
				' make this accessor return the wrong column.
				Return Schema.Columns(7)
			End Get
		End Property
		
		Public Shared ReadOnly Property DataNotaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property
		
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property
		
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property
		
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property
		
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property
		
		Public Shared ReadOnly Property Fk_EpocaRecuperacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property
		
		Public Shared ReadOnly Property FaltouProvaColumn() As TableSchema.TableColumn
			Get
				' Index 14, the last column added in GetTableSchema.
				Return Schema.Columns(14)
			End Get
		End Property
		
		#End Region
		
		#Region " Columns Struct "
		''' <summary>
		''' Column-name strings used as keys by every property getter and setter. The field names
		''' use a "Pk_" or "Fk_" prefix, while the strings carry the database spelling with "PK_" or
		''' "FK_". For example, Fk_Aluno holds "FK_Aluno", which matches the ColumnName set in
		''' GetTableSchema.
		''' </summary>
		Public Structure Columns
			 Dim x as Integer
			''' <summary>
			''' Passed to GetColumnValue and SetColumnValue for the key, and also a valid columnName
			''' for the column-value constructor.
			''' </summary>
			Public Shared Pk_ProvaRecuperacao As String = "PK_ProvaRecuperacao"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared Fk_LinhaMatriculaModulo As String = "FK_LinhaMatriculaModulo"
			Public Shared Fk_Aluno As String = "FK_Aluno"
			Public Shared Fk_Turma As String = "FK_Turma"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared Fk_Modulo As String = "FK_Modulo"
			Public Shared Nota As String = "Nota"
			Public Shared DataNota As String = "DataNota"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared Fk_EpocaRecuperacao As String = "FK_EpocaRecuperacao"
			Public Shared FaltouProva As String = "FaltouProva"
			
		End Structure
		#End Region
	End Class
End Namespace
