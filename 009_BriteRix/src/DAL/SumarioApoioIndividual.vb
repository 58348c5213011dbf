' Maps rows of the dbo table A_SumarioApoioIndividual to objects through SubSonic's ActiveRecord
' base class. GetTableSchema builds the column schema once, stores it in BaseSchema and registers
' it with the "SubSonicProvider" provider; every constructor and the Schema accessor trigger this
' before any column is read. Each instance property reads and writes its column through
' GetColumnValue and SetColumnValue, using the names held in the Columns structure. Nullable
' columns are shown as plain values with a fallback (1900-01-01, 0 or False), each paired with a
' HasValue flag. The shared Insert and Update build a fresh object, copy their arguments into it
' and save it under the current user's name.
#Region "Namespaces"
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Xml.Serialization

Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel
#End Region

Namespace DAL
	''' <summary>
	''' ActiveRecord class which wraps the A_SumarioApoioIndividual table.
	''' </summary>
	<Serializable()> _
	Partial Public Class SumarioApoioIndividual
		Inherits ActiveRecord(Of SumarioApoioIndividual)
	
	#Region ".ctors and Default Settings"
		
		''' <summary>
		''' Builds a new, unsaved record. SetSQLProps must run first so the schema exists before
		''' SetDefaults or MarkNew work on the columns.
		''' </summary>
		Public Sub New()
			Me.SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub
	
		''' <summary>
		''' Lets the caller pick the defaults: True applies ForceDefaults, and False applies neither
		''' ForceDefaults nor the SetDefaults that the parameterless constructor runs. The record is
		''' marked new either way.
		''' </summary>
		Public Sub New(useDatabaseDefaults As Boolean)
			Me.SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub
        
		''' <summary>
		''' Wraps SetDefaults so the constructors that take a key or a column value share one call
		''' site with the parameterless constructor.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_SumarioApoioIndividual. Defaults are
		''' applied before the load, so loaded values overwrite them.
		''' </summary>
		Public Sub New(keyID As Object)
			Me.SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub
		
		''' <summary>
		''' Loads by matching one column to a value. columnName should be one of the strings in
		''' Columns so it matches a ColumnName in the schema.
		''' </summary>
		Public Sub New(columnName As String, columnValue As Object)
			Me.SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub
		
		''' <summary>
		''' Shared entry point that makes sure the schema is built. Because it is shared, calling it
		''' from each constructor costs only the IsSchemaInitialized check after the first time.
		''' </summary>
		Protected Shared Sub SetSQLProps()
            GetTableSchema()
		End Sub
		
	#End Region
	
	#Region "Schema and Query Accessor"
		''' <summary>
		''' Returns the table schema and builds it lazily if BaseSchema is still unset. The typed
		''' column accessors and CreateQuery therefore work even before any instance has been
		''' constructed.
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
		''' The IsSchemaInitialized guard keeps the columns from being added twice. Columns are
		''' added in a fixed order, and the typed column accessors below read them back by position
		''' (PK at 0 through SemNumeracao at 13), so any reordering or insertion here shifts what
		''' those accessors return.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				'Schema declaration
				Dim tblSchema As TableSchema.Table = New TableSchema.Table("A_SumarioApoioIndividual", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				' Columns starts empty, so the Add calls below alone decide the column set and its
				' order.
				tblSchema.Columns = New TableSchema.TableColumnCollection()
				tblSchema.SchemaName = "dbo"
                '//table is called A_SumarioApoioIndividual
				
                Dim colvarPkSumarioApoioIndividual As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' This is the only primary key and it is auto-increment, so the database assigns
                ' it on insert. Insert never sets it, while Update must receive it to target the
                ' row.
                colvarPkSumarioApoioIndividual.ColumnName = "PK_SumarioApoioIndividual"
                colvarPkSumarioApoioIndividual.DataType = DbType.Int32
                ' For numeric and date columns, MaxLength 0 means no length applies.
                colvarPkSumarioApoioIndividual.MaxLength = 0
                colvarPkSumarioApoioIndividual.AutoIncrement = True
                colvarPkSumarioApoioIndividual.IsNullable = False
                colvarPkSumarioApoioIndividual.IsPrimaryKey = True
                colvarPkSumarioApoioIndividual.IsForeignKey = False
                colvarPkSumarioApoioIndividual.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarPkSumarioApoioIndividual)
                
                ' Every column after the key is nullable, which is why the matching properties
                ' expose fallback values and HasValue flags.
                Dim colvarDataSumario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarDataSumario.ColumnName = "DataSumario"
                colvarDataSumario.DataType = DbType.DateTime
                colvarDataSumario.MaxLength = 0
                colvarDataSumario.AutoIncrement = False
                colvarDataSumario.IsNullable = True
                colvarDataSumario.IsPrimaryKey = False
                colvarDataSumario.IsForeignKey = False
                colvarDataSumario.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarDataSumario)
                
                Dim colvarFkTempoLectivo As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                ' The column name is spelled FK_ while the property is Fk_. The Columns structure
                ' keeps the database spelling, and lookups go through that string.
                colvarFkTempoLectivo.ColumnName = "FK_TempoLectivo"
                colvarFkTempoLectivo.DataType = DbType.Int32
                colvarFkTempoLectivo.MaxLength = 0
                colvarFkTempoLectivo.AutoIncrement = False
                colvarFkTempoLectivo.IsNullable = True
                colvarFkTempoLectivo.IsPrimaryKey = False
                ' IsForeignKey is False on every FK_ column, so the schema declares no
                ' relationships even where a name suggests one.
                colvarFkTempoLectivo.IsForeignKey = False
                colvarFkTempoLectivo.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarFkTempoLectivo)
                
                Dim colvarNumeroSumario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarNumeroSumario.ColumnName = "NumeroSumario"
                colvarNumeroSumario.DataType = DbType.Int32
                colvarNumeroSumario.MaxLength = 0
                colvarNumeroSumario.AutoIncrement = False
                colvarNumeroSumario.IsNullable = True
                colvarNumeroSumario.IsPrimaryKey = False
                colvarNumeroSumario.IsForeignKey = False
                colvarNumeroSumario.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarNumeroSumario)
                
                Dim colvarDescricaoSumario As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarDescricaoSumario.ColumnName = "DescricaoSumario"
                ' AnsiString with MaxLength Integer.MaxValue marks an unbounded non-Unicode text
                ' column.
                colvarDescricaoSumario.DataType = DbType.AnsiString
                colvarDescricaoSumario.MaxLength = Integer.MaxValue
                colvarDescricaoSumario.AutoIncrement = False
                colvarDescricaoSumario.IsNullable = True
                colvarDescricaoSumario.IsPrimaryKey = False
                colvarDescricaoSumario.IsForeignKey = False
                colvarDescricaoSumario.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarDescricaoSumario)
                
                Dim colvarDataGravacao As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarDataGravacao.ColumnName = "DataGravacao"
                colvarDataGravacao.DataType = DbType.DateTime
                colvarDataGravacao.MaxLength = 0
                colvarDataGravacao.AutoIncrement = False
                colvarDataGravacao.IsNullable = True
                colvarDataGravacao.IsPrimaryKey = False
                colvarDataGravacao.IsForeignKey = False
                colvarDataGravacao.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarDataGravacao)
                
                Dim colvarGrupo As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarGrupo.ColumnName = "Grupo"
                colvarGrupo.DataType = DbType.AnsiString
                ' The group code is limited to 20 ANSI characters. CreatedBy and ModifiedBy below
                ' allow 50.
                colvarGrupo.MaxLength = 20
                colvarGrupo.AutoIncrement = False
                colvarGrupo.IsNullable = True
                colvarGrupo.IsPrimaryKey = False
                colvarGrupo.IsForeignKey = False
                colvarGrupo.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarGrupo)
                
                Dim colvarFkProfessor As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarFkProfessor.ColumnName = "FK_Professor"
                colvarFkProfessor.DataType = DbType.Int32
                colvarFkProfessor.MaxLength = 0
                colvarFkProfessor.AutoIncrement = False
                colvarFkProfessor.IsNullable = True
                colvarFkProfessor.IsPrimaryKey = False
                colvarFkProfessor.IsForeignKey = False
                colvarFkProfessor.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarFkProfessor)
                
                Dim colvarFkDisciplina As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarFkDisciplina.ColumnName = "FK_Disciplina"
                colvarFkDisciplina.DataType = DbType.Int32
                colvarFkDisciplina.MaxLength = 0
                colvarFkDisciplina.AutoIncrement = False
                colvarFkDisciplina.IsNullable = True
                colvarFkDisciplina.IsPrimaryKey = False
                colvarFkDisciplina.IsForeignKey = False
                colvarFkDisciplina.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarFkDisciplina)
                
                ' CreatedOn, CreatedBy, ModifiedOn and ModifiedBy are ordinary writable columns in
                ' this schema, and Insert and Update pass them in explicitly.
                Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarCreatedOn.ColumnName = "CreatedOn"
                colvarCreatedOn.DataType = DbType.DateTime
                colvarCreatedOn.MaxLength = 0
                colvarCreatedOn.AutoIncrement = False
                colvarCreatedOn.IsNullable = True
                colvarCreatedOn.IsPrimaryKey = False
                colvarCreatedOn.IsForeignKey = False
                colvarCreatedOn.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarCreatedOn)
                
                Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarCreatedBy.ColumnName = "CreatedBy"
                colvarCreatedBy.DataType = DbType.AnsiString
                colvarCreatedBy.MaxLength = 50
                colvarCreatedBy.AutoIncrement = False
                colvarCreatedBy.IsNullable = True
                colvarCreatedBy.IsPrimaryKey = False
                colvarCreatedBy.IsForeignKey = False
                colvarCreatedBy.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarCreatedBy)
                
                Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarModifiedOn.ColumnName = "ModifiedOn"
                colvarModifiedOn.DataType = DbType.DateTime
                colvarModifiedOn.MaxLength = 0
                colvarModifiedOn.AutoIncrement = False
                colvarModifiedOn.IsNullable = True
                colvarModifiedOn.IsPrimaryKey = False
                colvarModifiedOn.IsForeignKey = False
                colvarModifiedOn.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarModifiedOn)
                
                Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
                colvarModifiedBy.ColumnName = "ModifiedBy"
                colvarModifiedBy.DataType = DbType.AnsiString
                colvarModifiedBy.MaxLength = 50
                colvarModifiedBy.AutoIncrement = False
                colvarModifiedBy.IsNullable = True
                colvarModifiedBy.IsPrimaryKey = False
                colvarModifiedBy.IsForeignKey = False
                colvarModifiedBy.IsReadOnly = False
                
                tblSchema.Columns.Add(colvarModifiedBy)

				' The two Boolean columns come after ModifiedBy. SemNumeracao sits at index 13 and
				' NumeracaoCanceladaPelaGestao at 14.
				Dim colvarSemNumeracao As New TableSchema.TableColumn(tblSchema)
				colvarSemNumeracao.ColumnName = "SemNumeracao"
				colvarSemNumeracao.DataType = DbType.Boolean
				colvarSemNumeracao.MaxLength = 0
				colvarSemNumeracao.AutoIncrement = False
				colvarSemNumeracao.IsNullable = True
				colvarSemNumeracao.IsPrimaryKey = False
				colvarSemNumeracao.IsForeignKey = False
				colvarSemNumeracao.IsReadOnly = False
				tblSchema.Columns.Add(colvarSemNumeracao)

				Dim colvarNumeracaoCanceladaPelaGestao As New TableSchema.TableColumn(tblSchema)
				colvarNumeracaoCanceladaPelaGestao.ColumnName = "NumeracaoCanceladaPelaGestao"
				colvarNumeracaoCanceladaPelaGestao.DataType = DbType.Boolean
				colvarNumeracaoCanceladaPelaGestao.MaxLength = 0
				colvarNumeracaoCanceladaPelaGestao.AutoIncrement = False
				colvarNumeracaoCanceladaPelaGestao.IsNullable = True
				colvarNumeracaoCanceladaPelaGestao.IsPrimaryKey = False
				colvarNumeracaoCanceladaPelaGestao.IsForeignKey = False
				colvarNumeracaoCanceladaPelaGestao.IsReadOnly = False
				tblSchema.Columns.Add(colvarNumeracaoCanceladaPelaGestao)
				
				' BaseSchema is set before the provider registration, so the Schema accessor sees
				' a finished table from here on.
				BaseSchema = tblSchema
				'add this schema to the provider
				'so we can query it later
				DataService.Providers("SubSonicProvider").AddSchema("A_SumarioApoioIndividual",tblSchema)
			End If
		End Sub
		
		''' <summary>
		''' Starts a SubSonic Query over this table. Going through Schema makes sure the schema is
		''' built first.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
		
	#End Region	
		
	#Region "Props"
		  
		''' <summary>
		''' The key is non-nullable, so it has no HasValue companion. A new, unsaved record reads
		''' whatever the defaults left in it.
		''' </summary>
		<XmlAttribute("Pk_SumarioApoioIndividual")> _
		Public Property Pk_SumarioApoioIndividual As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SumarioApoioIndividual)
			End Get
			Set
				SetColumnValue(Columns.Pk_SumarioApoioIndividual, Value)
			End Set
		End Property
		  
		<XmlAttribute("DataSumario")> _
		Public Property DataSumario As DateTime
			Get
				' Reads the column as Nullable so a database NULL can be seen, then maps NULL to
				' 1900-01-01. Callers who must tell a real 1900-01-01 from NULL have to check
				' DataSumarioHasValue.
				Dim current As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Not current.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return current.Value
			End Get
			Set
				' The setter always stores a non-null date. The only way to write NULL is to set
				' DataSumarioHasValue to False.
				SetColumnValue(Columns.DataSumario, Value)
			End Set
		End Property
		''' <summary>
		''' XmlIgnore keeps this flag out of XML serialization. Only the value attribute is written,
		''' so NULL and the 1900-01-01 fallback cannot be told apart in the XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataSumarioHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario).HasValue Then
					Return True
				End If
				Return False
			End Get
			Set
				' Setting False writes NULL. Setting True writes 1900-01-01 only when the column
				' is NULL, so an existing date survives. For example, with DataSumario =
				' 2020-05-03, setting True changes nothing.
				Dim current As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataSumario)
				If Value = False Then
					SetColumnValue(Columns.DataSumario, Nothing)
				Else
					' And does not short-circuit, but both operands are plain reads, so evaluating
					' both has no side effects.
					If Value = True And Not current.HasValue Then
						SetColumnValue(Columns.DataSumario, New DateTime(1900, 1, 1))
					End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("Fk_TempoLectivo")> _
		Public Property Fk_TempoLectivo As Integer
			Get
				' NULL reads as 0. Since 0 could also be a stored value, Fk_TempoLectivoHasValue
				' is the only way to tell the two apart.
				Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
				If Not current.HasValue Then
					Return 0
				End If
				Return current.Value
			End Get
			Set
				SetColumnValue(Columns.Fk_TempoLectivo, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_TempoLectivoHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo).HasValue Then
					Return True
				End If
				Return False
			End Get
			Set
				' Same pattern as DataSumarioHasValue: False clears the column to NULL, and True
				' fills in 0 only if it is currently NULL.
				Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TempoLectivo)
				If Value = False Then
					SetColumnValue(Columns.Fk_TempoLectivo, Nothing)
				Else
					If Value = True And Not current.HasValue Then
						SetColumnValue(Columns.Fk_TempoLectivo, 0)
					End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("NumeroSumario")> _
		Public Property NumeroSumario As Integer
			Get
				' NULL reads as 0. For example, a row whose NumeroSumario is NULL gives
				' NumeroSumario = 0 and NumeroSumarioHasValue = False.
				Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If Not current.HasValue Then
					Return 0
				End If
				Return current.Value
			End Get
			Set
				SetColumnValue(Columns.NumeroSumario, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property NumeroSumarioHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario).HasValue Then
					Return True
				End If
				Return False
			End Get
			Set
				' Setting True on a NULL number stores 0. Setting True again leaves any existing
				' number, such as 7, unchanged.
				Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumeroSumario)
				If Value = False Then
					SetColumnValue(Columns.NumeroSumario, Nothing)
				Else
					If Value = True And Not current.HasValue Then
						SetColumnValue(Columns.NumeroSumario, 0)
					End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("DescricaoSumario")> _
		Public Property DescricaoSumario As String
			Get
				' Reference-type column: NULL comes back as-is with no fallback, so callers must
				' handle Nothing.
				Return GetColumnValue(Of String)(Columns.DescricaoSumario)
			End Get
			Set
				SetColumnValue(Columns.DescricaoSumario, Value)
			End Set
		End Property
		  
		<XmlAttribute("DataGravacao")> _
		Public Property DataGravacao As DateTime
			Get
				' Same NULL-to-1900-01-01 mapping as DataSumario.
				Dim current As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Not current.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return current.Value
			End Get
			Set
				SetColumnValue(Columns.DataGravacao, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property DataGravacaoHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao).HasValue Then
					Return True
				End If
				Return False
			End Get
			Set
				' False writes NULL. True writes the 1900-01-01 fallback only when the column is
				' NULL.
				Dim current As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataGravacao)
				If Value = False Then
					SetColumnValue(Columns.DataGravacao, Nothing)
				Else
					If Value = True And Not current.HasValue Then
						SetColumnValue(Columns.DataGravacao, New DateTime(1900, 1, 1))
					End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("Grupo")> _
		Public Property Grupo As String
			Get
				' Reference-type column read directly, so NULL comes back as Nothing rather than a
				' fallback.
				Return GetColumnValue(Of String)(Columns.Grupo)
			End Get
			Set
				SetColumnValue(Columns.Grupo, Value)
			End Set
		End Property
		  
		<XmlAttribute("Fk_Professor")> _
		Public Property Fk_Professor As Integer
			Get
				' NULL reads as 0. Check Fk_ProfessorHasValue before treating 0 as a stored key.
				Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Not current.HasValue Then
					Return 0
				End If
				Return current.Value
			End Get
			Set
				SetColumnValue(Columns.Fk_Professor, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_ProfessorHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor).HasValue Then
					Return True
				End If
				Return False
			End Get
			Set
				' False clears to NULL. True stores 0 only when NULL, leaving any existing key
				' alone.
				Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Professor)
				If Value = False Then
					SetColumnValue(Columns.Fk_Professor, Nothing)
				Else
					If Value = True And Not current.HasValue Then
						SetColumnValue(Columns.Fk_Professor, 0)
					End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("Fk_Disciplina")> _
		Public Property Fk_Disciplina As Integer
			Get
				' NULL reads as 0. Fk_DisciplinaHasValue tells a stored 0 from a NULL.
				Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Not current.HasValue Then
					Return 0
				End If
				Return current.Value
			End Get
			Set
				SetColumnValue(Columns.Fk_Disciplina, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Fk_DisciplinaHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina).HasValue Then
					Return True
				End If
				Return False
			End Get
			Set
				' Same clear-or-fill rule as the other integer flags. True on a NULL column writes
				' 0.
				Dim current As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Disciplina)
				If Value = False Then
					SetColumnValue(Columns.Fk_Disciplina, Nothing)
				Else
					If Value = True And Not current.HasValue Then
						SetColumnValue(Columns.Fk_Disciplina, 0)
					End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn As DateTime
			Get
				' NULL maps to 1900-01-01, as with the other date columns.
				Dim current As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not current.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return current.Value
			End Get
			Set
				SetColumnValue(Columns.CreatedOn, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property CreatedOnHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn).HasValue Then
					Return True
				End If
				Return False
			End Get
			Set
				' False writes NULL. True fills 1900-01-01 only when the column is NULL.
				Dim current As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Value = False Then
					SetColumnValue(Columns.CreatedOn, Nothing)
				Else
					If Value = True And Not current.HasValue Then
						SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
					End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy As String
			Get
				' Returned as stored, so it may be Nothing.
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set
				SetColumnValue(Columns.CreatedBy, Value)
			End Set
		End Property
		  
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn As DateTime
			Get
				' NULL maps to 1900-01-01.
				Dim current As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not current.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return current.Value
			End Get
			Set
				SetColumnValue(Columns.ModifiedOn, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue As Boolean
			Get
				If GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn).HasValue Then
					Return True
				End If
				Return False
			End Get
			Set
				' False writes NULL. True fills 1900-01-01 only when the column is NULL.
				Dim current As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Value = False Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				Else
					If Value = True And Not current.HasValue Then
						SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
					End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy As String
			Get
				' Returned as stored, so it may be Nothing.
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set
				SetColumnValue(Columns.ModifiedBy, Value)
			End Set
		End Property

		<XmlAttribute("SemNumeracao")> _
		Public Property SemNumeracao() As Boolean
			Get
				' For a Nullable, Is Nothing is true when it holds no value, so a NULL column
				' reads as False, the same as a stored False. SemNumeracaoHasValue separates the
				' two.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Always stores True or False. NULL can only be set through SemNumeracaoHasValue =
				' False.
				SetColumnValue(Columns.SemNumeracao, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property SemNumeracaoHasValue() As Boolean
			Get
				' Compares with Nothing instead of using HasValue, which gives the same result for
				' a Nullable.
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes NULL. Setting True stores False only when the column is
				' NULL, so an existing True is kept.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.SemNumeracao)
				If Not value Then
					SetColumnValue(Columns.SemNumeracao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.SemNumeracao, False)
				End If
			End Set
		End Property
		
	#End Region
	
	#Region "ObjectDataSource support"
		
		''' <summary>
		''' Inserts a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Insert(varDataSumario As DateTime, varFk_TempoLectivo As Integer, varNumeroSumario As Integer, varDescricaoSumario As String, varDataGravacao As DateTime, varGrupo As String, varFk_Professor As Integer, varFk_Disciplina As Integer, varCreatedOn As DateTime, varCreatedBy As String, varModifiedOn As DateTime, varModifiedBy As String)
			' Starts from the parameterless constructor, so the record is marked new and defaults
			' apply to any column not assigned below. That includes both Boolean columns, which
			' this method never sets.
			Dim item As SumarioApoioIndividual = New SumarioApoioIndividual()
			' The value-type parameters go through the plain setters, so the new row gets
			' 1900-01-01 or 0, never NULL, in those columns.
			item.DataSumario = varDataSumario
			item.Fk_TempoLectivo = varFk_TempoLectivo
			item.NumeroSumario = varNumeroSumario
			item.DescricaoSumario = varDescricaoSumario
			item.DataGravacao = varDataGravacao
			item.Grupo = varGrupo
			item.Fk_Professor = varFk_Professor
			item.Fk_Disciplina = varFk_Disciplina
			item.CreatedOn = varCreatedOn
			item.CreatedBy = varCreatedBy
			item.ModifiedOn = varModifiedOn
			item.ModifiedBy = varModifiedBy
			' Saves under the web request's user name when running inside ASP.NET, otherwise under
			' the current thread principal's name. Both paths read Identity.Name, so they expect
			' an identity to be present.
			If System.Web.HttpContext.Current IsNot Nothing Then
				item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			Else
				item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			End If
		End Sub
		
		''' <summary>
		''' Updates a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Update(varPk_SumarioApoioIndividual As Integer, varDataSumario As DateTime, varFk_TempoLectivo As Integer, varNumeroSumario As Integer, varDescricaoSumario As String, varDataGravacao As DateTime, varGrupo As String, varFk_Professor As Integer, varFk_Disciplina As Integer, varCreatedOn As DateTime, varCreatedBy As String, varModifiedOn As DateTime, varModifiedBy As String)
			' Builds a fresh object rather than loading the row, so no original values are read.
			' What Save writes comes only from the values assigned here.
			Dim item As SumarioApoioIndividual = New SumarioApoioIndividual()
			' The key passed in identifies which row the save targets.
			item.Pk_SumarioApoioIndividual = varPk_SumarioApoioIndividual
			item.DataSumario = varDataSumario
			item.Fk_TempoLectivo = varFk_TempoLectivo
			item.NumeroSumario = varNumeroSumario
			item.DescricaoSumario = varDescricaoSumario
			item.DataGravacao = varDataGravacao
			item.Grupo = varGrupo
			item.Fk_Professor = varFk_Professor
			item.Fk_Disciplina = varFk_Disciplina
			item.CreatedOn = varCreatedOn
			item.CreatedBy = varCreatedBy
			item.ModifiedOn = varModifiedOn
			item.ModifiedBy = varModifiedBy
			' Clearing IsNew after the assignments makes Save treat the object as an existing row,
			' so it updates instead of inserting a duplicate.
			item.IsNew = False
			' The user name is chosen the same way as in Insert: the HTTP context user first, then
			' the thread principal.
			If System.Web.HttpContext.Current IsNot Nothing Then
				item.Save(System.Web.HttpContext.Current.User.Identity.Name)
			Else
				item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
			End If
		End Sub
		
	#End Region
	
	#Region "Typed Columns"
		
		''' <summary>
		''' Looks up the schema column by position. Index 0 is valid only while the PK is the first
		''' column added in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SumarioApoioIndividualColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property
		
		''' <summary>
		''' Index 1 matches DataSumario, the second Add in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property DataSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property
		
		''' <summary>
		''' Index 2 matches FK_TempoLectivo.
		''' </summary>
		Public Shared ReadOnly Property Fk_TempoLectivoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property
		
		''' <summary>
		''' Index 3 matches NumeroSumario.
		''' </summary>
		Public Shared ReadOnly Property NumeroSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property
		
		''' <summary>
		''' Index 4 matches DescricaoSumario.
		''' </summary>
		Public Shared ReadOnly Property DescricaoSumarioColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property
		
		''' <summary>
		''' Index 5 matches DataGravacao.
		''' </summary>
		Public Shared ReadOnly Property DataGravacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property
		
		''' <summary>
		''' Index 6 matches Grupo.
		''' </summary>
		Public Shared ReadOnly Property GrupoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property
		
		''' <summary>
		''' Index 7 matches FK_Professor.
		''' </summary>
		Public Shared ReadOnly Property Fk_ProfessorColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property
		
		''' <summary>
		''' Index 8 matches FK_Disciplina.
		''' </summary>
		Public Shared ReadOnly Property Fk_DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property
		
		''' <summary>
		''' Index 9 matches CreatedOn.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property
		
		''' <summary>
		''' Index 10 matches CreatedBy.
		''' </summary>
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property
		
		''' <summary>
		''' Index 11 matches ModifiedOn.
		''' </summary>
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property
		
		''' <summary>
		''' Index 12 matches ModifiedBy.
		''' </summary>
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property
		
		''' <summary>
		''' Index 13 matches SemNumeracao. NumeracaoCanceladaPelaGestao, added last at index 14, has
		''' no accessor of this kind here.
		''' </summary>
		Public Shared ReadOnly Property SemNumeracaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

	#End Region
	
	#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names that every property uses as its lookup key. Each string
		''' must equal the ColumnName given in GetTableSchema, including the FK_ and PK_ casing.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member, and this field
			''' meets that requirement. All the names below are shared.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' These are shared fields rather than constants, so assigning to one at runtime would
			''' change the key every property uses for that column.
			''' </summary>
			Public Shared Pk_SumarioApoioIndividual As String = "PK_SumarioApoioIndividual"
			Public Shared DataSumario As String = "DataSumario"
			Public Shared Fk_TempoLectivo As String = "FK_TempoLectivo"
			Public Shared NumeroSumario As String = "NumeroSumario"
			Public Shared DescricaoSumario As String = "DescricaoSumario"
			Public Shared DataGravacao As String = "DataGravacao"
			Public Shared Grupo As String = "Grupo"
			Public Shared Fk_Professor As String = "FK_Professor"
			Public Shared Fk_Disciplina As String = "FK_Disciplina"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared CreatedBy As String = "CreatedBy"
			Public Shared ModifiedOn As String = "ModifiedOn"
			Public Shared ModifiedBy As String = "ModifiedBy"
			Public Shared SemNumeracao As String = "SemNumeracao"
			Public Shared NumeracaoCanceladaPelaGestao As String = "NumeracaoCanceladaPelaGestao"
		End Structure
	#End Region	
	End Class
End Namespace
