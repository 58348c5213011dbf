Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace DALMiretec
	''' <summary>
	''' ActiveRecord class which wraps the IDENT table.
	''' </summary>
    <Serializable()> _
	Public Class Ident
        Inherits ActiveRecord(Of Ident)
#Region "Default Settings"
		''' <summary>
		''' The record gets SetDefaults values and is marked new, so a later Save inserts it rather
		''' than updating it.
		''' </summary>
		Sub New()
			' The schema has to exist before InitSetDefaults runs, because defaults are applied to
			' the columns that GetTableSchema declares. Once the schema is built, this call
			' returns at once on every later construction.
			SetSQLProps()
			' Defaults are set before MarkNew, so the record is flagged new only after its
			' starting values are in place.
			InitSetDefaults()
			' XmlSerializer creates records through this parameterless constructor. An Ident read
			' back from XML therefore starts out marked new, and a Save on it inserts unless IsNew
			' is first set to False, as Update does.
			MarkNew()
		End Sub
		
		''' <summary>
		''' With useDatabaseDefaults False, neither SetDefaults nor ForceDefaults runs, unlike the
		''' parameterless constructor. The record is still marked new.
		''' </summary>
		Sub New(ByVal useDatabaseDefaults as Boolean)
			' The schema is prepared here even when no defaults follow, since MarkNew and every
			' later column read or write depend on it.
			SetSQLProps()
			If useDatabaseDefaults Then
				' Only this constructor calls ForceDefaults, and only when the argument is True.
				' The other three constructors apply defaults through InitSetDefaults, which calls
				' SetDefaults.
				ForceDefaults()
			End If
			MarkNew()
		End Sub
		
		''' <summary>
		''' A thin wrapper kept so that both loading constructors apply defaults the same way.
		''' </summary>
		Private Sub InitSetDefaults()
			' The parameterless constructor and both loading constructors call this, so a change
			' here reaches all three of them but not the Boolean constructor.
			SetDefaults()
		End Sub
		
		''' <summary>
		''' Loads the row whose primary key Numero equals keyID. Defaults are applied first, so any
		''' column not filled by the load keeps its default.
		''' </summary>
		Public Sub New(ByVal keyID as Object)
			' keyID is typed Object, so the compiler accepts any value. It is matched against
			' NUMERO, an Int32 column, so pass an Integer such as 1234.
			SetSQLProps()
			' Defaults come before the load, so columns the load fills overwrite them and any
			' other column keeps its default.
			InitSetDefaults()
			' No MarkNew call follows. LoadByKey alone decides whether the record counts as new
			' afterwards and what it holds when no row has this key.
			LoadByKey(keyID)
		End Sub
		
		''' <summary>
		''' columnName must be a database column name as held in Columns, for example
		''' Columns.Nascimento, which is "NASCIMENTO", and not the property name.
		''' </summary>
		Public Sub New(ByVal columnName as String, ByVal columnValue as Object)
			' Same order as the other constructors: the schema first, then the defaults, then the
			' load.
			SetSQLProps()
			InitSetDefaults()
			' The match is on a single column value. When several rows share that value, this
			' class does not decide which row fills the record.
			LoadByParam(columnName,columnValue)
		End Sub
		
		''' <summary>
		''' This runs first in every constructor because the column values set or loaded afterwards
		''' are looked up through this schema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			' Every constructor and the Schema getter reach GetTableSchema only through this
			' method, so it is the single entry point that builds the table description.
			GetTableSchema()
		End Sub

#End Region
		
#Region "Schema and Query Accessor	"
		''' <summary>
		''' Being Shared, this property can be read without any Ident instance. CreateQuery and
		''' every typed column accessor go through it.
		''' </summary>
		Public Shared ReadOnly Property Schema as TableSchema.Table
			Get
				' Reading Schema before any Ident has been constructed builds the schema on first
				' use, so static helpers such as CreateQuery work on their own.
				If BaseSchema Is Nothing Then
					' The first read builds and registers the schema, which is the same work the
					' first constructor call would otherwise do.
					SetSQLProps()
				End If
				' Once built, the same table description object is returned to every caller and
				' shared by every Ident instance.
				Return BaseSchema
			End Get
		End Property
		
		''' <summary>
		''' Builds 65 columns, indices 0 to 64, in one fixed order, then publishes the table and
		''' registers it with the provider. Because of the IsSchemaInitialized check, the body runs
		''' once per process.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' The schema is built once per process. Later constructors and Schema reads find
			' IsSchemaInitialized set and reuse BaseSchema.
			If Not IsSchemaInitialized Then
				'Schema declaration
				Dim tblSchema As TableSchema.Table = new TableSchema.Table("IDENT", TableType.Table, DataService.GetInstance("SubSonicProviderMiretec"))
                ' The collection has to exist before any column is added. The typed column
                ' accessors depend on the insertion order that follows.
                tblSchema.Columns = new TableSchema.TableColumnCollection()
                ' Queries qualify the IDENT table with the dbo schema name set here.
                tblSchema.SchemaName = "dbo"
				'columns
				
				Dim colvarNumero As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				' Position 0. This is the primary key, set by the caller rather than the database,
				' and it is the value LoadByKey and Update match on.
				colvarNumero.ColumnName = Columns.Numero
				' Int32 matches the Integer type of the Numero property and of the varNumero
				' parameter of Insert and Update.
				colvarNumero.DataType = DbType.Int32
				' Every non-text column here, whether integer, date or Boolean, gets a length of
				' 0. Only the AnsiString columns carry a character limit.
				colvarNumero.MaxLength = 0
				' No column in this table is auto-incremented, so an inserted row gets its NUMERO
				' only from the caller.
				colvarNumero.AutoIncrement = False
				' Five columns are declared non-nullable: this key and the four Boolean flags
				' Deslocado, Fotografia, Falecido_Pai and Falecido_Mae.
				colvarNumero.IsNullable = False
				' This is the only column marked as primary key, so a row is identified by NUMERO
				' alone.
				colvarNumero.IsPrimaryKey = True
				' Every column in this table has IsForeignKey set to False, so the schema records
				' no link to any other table.
				colvarNumero.IsForeignKey = False
				' No column is marked read-only, so this flag holds none of them back from writes.
				colvarNumero.IsReadOnly = False
				' Added first, so it sits at index 0, which is the index NumeroColumn reads.
				tblSchema.Columns.Add(colvarNumero)
				
				' Position 1. Non-Unicode text of at most 100 characters.
				Dim colvarNome As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				' The database name comes from the Columns structure, "Nome" here, so the schema
				' and the property accessors always look the column up by the same string.
				colvarNome.ColumnName = Columns.Nome
				' DbType.AnsiString describes non-Unicode text, so characters outside the database
				' code page may not be stored as entered. All 24 text columns in this table use
				' this type.
				colvarNome.DataType = DbType.AnsiString
				' The 100-character limit exists only in the schema. The Nome setter passes a
				' longer string on unchanged.
				colvarNome.MaxLength = 100
				colvarNome.AutoIncrement = False
				' Nullable. The Nome getter puts nothing in place of a null, unlike the integer
				' and date getters.
				colvarNome.IsNullable = True
				colvarNome.IsPrimaryKey = False
				colvarNome.IsForeignKey = False
				colvarNome.IsReadOnly = False
				' Index 1, the index NomeColumn reads.
				tblSchema.Columns.Add(colvarNome)
				
				' Position 2. At most 50 characters, the same width as Mae.
				Dim colvarPai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarPai.ColumnName = Columns.Pai
				' Text like Nome, but half its width.
				colvarPai.DataType = DbType.AnsiString
				' 50 characters, so a value copied from Nome can be too long here. For example, a
				' 60-character Nome value would not fit.
				colvarPai.MaxLength = 50
				colvarPai.AutoIncrement = False
				colvarPai.IsNullable = True
				colvarPai.IsPrimaryKey = False
				colvarPai.IsForeignKey = False
				colvarPai.IsReadOnly = False
				' Index 2, the index PaiColumn reads.
				tblSchema.Columns.Add(colvarPai)
				
				' Position 3.
				Dim colvarMae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarMae.ColumnName = Columns.Mae
				colvarMae.DataType = DbType.AnsiString
				' The same 50-character width as Pai, so a value copied between the two always
				' fits.
				colvarMae.MaxLength = 50
				colvarMae.AutoIncrement = False
				colvarMae.IsNullable = True
				colvarMae.IsPrimaryKey = False
				colvarMae.IsForeignKey = False
				colvarMae.IsReadOnly = False
				' Index 3, the index MaeColumn reads.
				tblSchema.Columns.Add(colvarMae)
				
				' Position 4. Holds a single character.
				Dim colvarSexo As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarSexo.ColumnName = Columns.Sexo
				' AnsiString rather than a character type, so the Sexo property reads and writes a
				' String.
				colvarSexo.DataType = DbType.AnsiString
				' One character. The Sexo setter passes a longer string on unchanged.
				colvarSexo.MaxLength = 1
				colvarSexo.AutoIncrement = False
				colvarSexo.IsNullable = True
				colvarSexo.IsPrimaryKey = False
				colvarSexo.IsForeignKey = False
				colvarSexo.IsReadOnly = False
				' Index 4, the index SexoColumn reads.
				tblSchema.Columns.Add(colvarSexo)
				
				' Position 5. This date is nullable, and the property maps null to 1 January 1900.
				Dim colvarNascimento As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarNascimento.ColumnName = Columns.Nascimento
				' The properties read DateTime columns through Nullable(Of DateTime), which is how
				' they detect null before substituting the 1900 date.
				colvarNascimento.DataType = DbType.DateTime
				colvarNascimento.MaxLength = 0
				colvarNascimento.AutoIncrement = False
				' Being nullable is what gives the Nascimento property its NascimentoHasValue
				' companion.
				colvarNascimento.IsNullable = True
				colvarNascimento.IsPrimaryKey = False
				colvarNascimento.IsForeignKey = False
				colvarNascimento.IsReadOnly = False
				' Index 5, the index NascimentoColumn reads.
				tblSchema.Columns.Add(colvarNascimento)
				
				' Position 6. Stored as an integer, so leading zeros cannot be kept.
				Dim colvarBi As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarBi.ColumnName = Columns.Bi
				' Int32, so the largest value it can store is 2147483647, and a longer number
				' cannot be held.
				colvarBi.DataType = DbType.Int32
				colvarBi.MaxLength = 0
				colvarBi.AutoIncrement = False
				' Nullable, so the Bi property is paired with BiHasValue.
				colvarBi.IsNullable = True
				colvarBi.IsPrimaryKey = False
				colvarBi.IsForeignKey = False
				colvarBi.IsReadOnly = False
				' Index 6, the index BiColumn reads.
				tblSchema.Columns.Add(colvarBi)
				
				' Position 7. A nullable date read back through the same 1900 placeholder as
				' Nascimento.
				Dim colvarData_Bi As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarData_Bi.ColumnName = Columns.Data_Bi
				' This is one of four DateTime columns, with Nascimento, Data_Alt and Hora_Alt.
				' All four getters return 1 January 1900 for null.
				colvarData_Bi.DataType = DbType.DateTime
				colvarData_Bi.MaxLength = 0
				colvarData_Bi.AutoIncrement = False
				colvarData_Bi.IsNullable = True
				colvarData_Bi.IsPrimaryKey = False
				colvarData_Bi.IsForeignKey = False
				colvarData_Bi.IsReadOnly = False
				' Index 7, the index Data_BiColumn reads.
				tblSchema.Columns.Add(colvarData_Bi)
				
				' Position 8. At most 255 characters.
				Dim colvarResidencia As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarResidencia.ColumnName = Columns.Residencia
				colvarResidencia.DataType = DbType.AnsiString
				' 255 characters, the widest limit in this table, shared only with Observ.
				colvarResidencia.MaxLength = 255
				colvarResidencia.AutoIncrement = False
				colvarResidencia.IsNullable = True
				colvarResidencia.IsPrimaryKey = False
				colvarResidencia.IsForeignKey = False
				colvarResidencia.IsReadOnly = False
				' Index 8, the index ResidenciaColumn reads.
				tblSchema.Columns.Add(colvarResidencia)
				
				' Position 9. At most 20 characters, while TELEFONE2 and TELEFONE3 allow only 15,
				' so a value that fits here may be too long for those two.
				Dim colvarTELEFONE1 As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarTELEFONE1.ColumnName = Columns.TELEFONE1
				colvarTELEFONE1.DataType = DbType.AnsiString
				' 20 characters. TELEFONE1 is the only one of the numbered phone columns with this
				' width.
				colvarTELEFONE1.MaxLength = 20
				colvarTELEFONE1.AutoIncrement = False
				colvarTELEFONE1.IsNullable = True
				colvarTELEFONE1.IsPrimaryKey = False
				colvarTELEFONE1.IsForeignKey = False
				colvarTELEFONE1.IsReadOnly = False
				' Index 9, the index TELEFONE1Column reads.
				tblSchema.Columns.Add(colvarTELEFONE1)
				
				' Position 10.
				Dim colvarTELEFONE2 As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarTELEFONE2.ColumnName = Columns.TELEFONE2
				colvarTELEFONE2.DataType = DbType.AnsiString
				' 15 characters, the same width as TELEFONE3, Fax, Telemovel, Telemovel_Pai and
				' Telemovel_Mae.
				colvarTELEFONE2.MaxLength = 15
				colvarTELEFONE2.AutoIncrement = False
				colvarTELEFONE2.IsNullable = True
				colvarTELEFONE2.IsPrimaryKey = False
				colvarTELEFONE2.IsForeignKey = False
				colvarTELEFONE2.IsReadOnly = False
				' Index 10, the index TELEFONE2Column reads.
				tblSchema.Columns.Add(colvarTELEFONE2)
				
				' Position 11.
				Dim colvarTELEFONE3 As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarTELEFONE3.ColumnName = Columns.TELEFONE3
				colvarTELEFONE3.DataType = DbType.AnsiString
				' 15 characters, as for TELEFONE2.
				colvarTELEFONE3.MaxLength = 15
				colvarTELEFONE3.AutoIncrement = False
				colvarTELEFONE3.IsNullable = True
				colvarTELEFONE3.IsPrimaryKey = False
				colvarTELEFONE3.IsForeignKey = False
				colvarTELEFONE3.IsReadOnly = False
				' Index 11, the index TELEFONE3Column reads.
				tblSchema.Columns.Add(colvarTELEFONE3)
				
				' Position 12.
				Dim colvarFax As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarFax.ColumnName = Columns.Fax
				colvarFax.DataType = DbType.AnsiString
				' 15 characters, matching TELEFONE2 and TELEFONE3.
				colvarFax.MaxLength = 15
				colvarFax.AutoIncrement = False
				colvarFax.IsNullable = True
				colvarFax.IsPrimaryKey = False
				colvarFax.IsForeignKey = False
				colvarFax.IsReadOnly = False
				' Index 12, the index FaxColumn reads.
				tblSchema.Columns.Add(colvarFax)
				
				' Position 13. At most 50 characters, the same width as Email_Pai and Email_Mae.
				Dim colvarEmail As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarEmail.ColumnName = Columns.Email
				colvarEmail.DataType = DbType.AnsiString
				' 50 characters.
				colvarEmail.MaxLength = 50
				colvarEmail.AutoIncrement = False
				colvarEmail.IsNullable = True
				colvarEmail.IsPrimaryKey = False
				colvarEmail.IsForeignKey = False
				colvarEmail.IsReadOnly = False
				' Index 13, the index EmailColumn reads.
				tblSchema.Columns.Add(colvarEmail)
				
				' Position 14. Not nullable, and the database default is 0, so the property reads
				' a plain Boolean without a HasValue companion.
				Dim colvarDeslocado As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarDeslocado.ColumnName = Columns.Deslocado
				' The first of four Boolean columns. All four are non-nullable with a database
				' default of 0, and none has a HasValue companion.
				colvarDeslocado.DataType = DbType.Boolean
				colvarDeslocado.MaxLength = 0
				colvarDeslocado.AutoIncrement = False
				colvarDeslocado.IsNullable = False
				colvarDeslocado.IsPrimaryKey = False
				colvarDeslocado.IsForeignKey = False
				colvarDeslocado.IsReadOnly = False
				' DefaultSetting holds the database default expression in SQL Server's
				' doubled-parenthesis form. Fourteen columns in this table carry this same "((0))"
				' setting.
				colvarDeslocado.DefaultSetting = "((0))"
				' Index 14, the index DeslocadoColumn reads.
				tblSchema.Columns.Add(colvarDeslocado)
				
				' Position 15. Nullable, with a database default of 0, so a null value and a
				' stored 0 both read as 0 through the property.
				Dim colvarTempo_Percurso As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarTempo_Percurso.ColumnName = Columns.Tempo_Percurso
				' Int32. The property reads it through Nullable(Of Integer) because the column
				' allows null.
				colvarTempo_Percurso.DataType = DbType.Int32
				colvarTempo_Percurso.MaxLength = 0
				colvarTempo_Percurso.AutoIncrement = False
				' Nullable despite its default, so setting Tempo_PercursoHasValue to False can
				' still store an explicit null.
				colvarTempo_Percurso.IsNullable = True
				colvarTempo_Percurso.IsPrimaryKey = False
				colvarTempo_Percurso.IsForeignKey = False
				colvarTempo_Percurso.IsReadOnly = False
				' Insert always assigns this column from its Integer argument, so passing 0 there
				' stores the same value this default would.
				colvarTempo_Percurso.DefaultSetting = "((0))"
				' Index 15, the index Tempo_PercursoColumn reads.
				tblSchema.Columns.Add(colvarTempo_Percurso)
				
				' Position 16. Text rather than a number, with at most 20 characters.
				Dim colvarN_Benef As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarN_Benef.ColumnName = Columns.N_Benef
				' Text, so it can keep leading zeros and separators that an Int32 column would
				' lose.
				colvarN_Benef.DataType = DbType.AnsiString
				' 20 characters, the same as Passaporte and Cedula.
				colvarN_Benef.MaxLength = 20
				colvarN_Benef.AutoIncrement = False
				colvarN_Benef.IsNullable = True
				colvarN_Benef.IsPrimaryKey = False
				colvarN_Benef.IsForeignKey = False
				colvarN_Benef.IsReadOnly = False
				' Index 16, the index N_BenefColumn reads.
				tblSchema.Columns.Add(colvarN_Benef)
				
				' Position 17. A non-nullable flag whose database default is 0.
				Dim colvarFotografia As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarFotografia.ColumnName = Columns.Fotografia
				' Boolean and non-nullable, like Deslocado.
				colvarFotografia.DataType = DbType.Boolean
				colvarFotografia.MaxLength = 0
				colvarFotografia.AutoIncrement = False
				colvarFotografia.IsNullable = False
				colvarFotografia.IsPrimaryKey = False
				colvarFotografia.IsForeignKey = False
				colvarFotografia.IsReadOnly = False
				' The same "((0))" default as the other three flags. For a Boolean column, 0 reads
				' as False.
				colvarFotografia.DefaultSetting = "((0))"
				' Index 17, the index FotografiaColumn reads.
				tblSchema.Columns.Add(colvarFotografia)
				
				' Position 18. Nullable, with a database default of 0.
				Dim colvarId_Servico_Social As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Servico_Social.ColumnName = Columns.Id_Servico_Social
				colvarId_Servico_Social.DataType = DbType.Int32
				colvarId_Servico_Social.MaxLength = 0
				colvarId_Servico_Social.AutoIncrement = False
				' Nullable with a default of 0, so the column can be in three states: null, a
				' stored 0, or a real id.
				colvarId_Servico_Social.IsNullable = True
				colvarId_Servico_Social.IsPrimaryKey = False
				colvarId_Servico_Social.IsForeignKey = False
				colvarId_Servico_Social.IsReadOnly = False
				colvarId_Servico_Social.DefaultSetting = "((0))"
				' Index 18, the index Id_Servico_SocialColumn reads.
				tblSchema.Columns.Add(colvarId_Servico_Social)
				
				' Position 19. Declared without a foreign key, so nothing in this class checks
				' that the id refers to an existing row.
				Dim colvarId_Naturalidade As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Naturalidade.ColumnName = Columns.Id_Naturalidade
				' Int32, like every other Id_ column, and the property returns 0 for null.
				colvarId_Naturalidade.DataType = DbType.Int32
				colvarId_Naturalidade.MaxLength = 0
				colvarId_Naturalidade.AutoIncrement = False
				colvarId_Naturalidade.IsNullable = True
				colvarId_Naturalidade.IsPrimaryKey = False
				colvarId_Naturalidade.IsForeignKey = False
				colvarId_Naturalidade.IsReadOnly = False
				' Index 19, the index Id_NaturalidadeColumn reads.
				tblSchema.Columns.Add(colvarId_Naturalidade)
				
				' Position 20.
				Dim colvarId_Nacionalidade As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Nacionalidade.ColumnName = Columns.Id_Nacionalidade
				' Int32 with no DefaultSetting, unlike Id_Servico_Social above.
				colvarId_Nacionalidade.DataType = DbType.Int32
				colvarId_Nacionalidade.MaxLength = 0
				colvarId_Nacionalidade.AutoIncrement = False
				colvarId_Nacionalidade.IsNullable = True
				colvarId_Nacionalidade.IsPrimaryKey = False
				colvarId_Nacionalidade.IsForeignKey = False
				colvarId_Nacionalidade.IsReadOnly = False
				' Index 20, the index Id_NacionalidadeColumn reads.
				tblSchema.Columns.Add(colvarId_Nacionalidade)
				
				' Position 21.
				Dim colvarId_Codigo_Postal As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Codigo_Postal.ColumnName = Columns.Id_Codigo_Postal
				' Int32, nullable, with no default.
				colvarId_Codigo_Postal.DataType = DbType.Int32
				colvarId_Codigo_Postal.MaxLength = 0
				colvarId_Codigo_Postal.AutoIncrement = False
				colvarId_Codigo_Postal.IsNullable = True
				colvarId_Codigo_Postal.IsPrimaryKey = False
				colvarId_Codigo_Postal.IsForeignKey = False
				colvarId_Codigo_Postal.IsReadOnly = False
				' Index 21, the index Id_Codigo_PostalColumn reads.
				tblSchema.Columns.Add(colvarId_Codigo_Postal)
				
				' Position 22. Nullable, with a database default of 0. Its database name is
				' spelled "Codigo_deficiencia" in lower case.
				Dim colvarCodigo_Deficiencia As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCodigo_Deficiencia.ColumnName = Columns.Codigo_Deficiencia
				' One of several Codigo_ integer columns. All of them carry the "((0))" default
				' except Codigo_Prof_Pai and Codigo_Prof_Mae.
				colvarCodigo_Deficiencia.DataType = DbType.Int32
				colvarCodigo_Deficiencia.MaxLength = 0
				colvarCodigo_Deficiencia.AutoIncrement = False
				colvarCodigo_Deficiencia.IsNullable = True
				colvarCodigo_Deficiencia.IsPrimaryKey = False
				colvarCodigo_Deficiencia.IsForeignKey = False
				colvarCodigo_Deficiencia.IsReadOnly = False
				colvarCodigo_Deficiencia.DefaultSetting = "((0))"
				' Index 22, the index Codigo_DeficienciaColumn reads.
				tblSchema.Columns.Add(colvarCodigo_Deficiencia)
				
				' Position 23. Nullable, with a database default of 0. Its database name is
				' "Codigo_transporte".
				Dim colvarCodigo_Transporte As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCodigo_Transporte.ColumnName = Columns.Codigo_Transporte
				colvarCodigo_Transporte.DataType = DbType.Int32
				colvarCodigo_Transporte.MaxLength = 0
				colvarCodigo_Transporte.AutoIncrement = False
				colvarCodigo_Transporte.IsNullable = True
				colvarCodigo_Transporte.IsPrimaryKey = False
				colvarCodigo_Transporte.IsForeignKey = False
				colvarCodigo_Transporte.IsReadOnly = False
				' Default of 0, as for Codigo_Deficiencia.
				colvarCodigo_Transporte.DefaultSetting = "((0))"
				' Index 23, the index Codigo_TransporteColumn reads.
				tblSchema.Columns.Add(colvarCodigo_Transporte)
				
				' Position 24. Nullable, with a database default of 0, the same as its Mae
				' counterpart.
				Dim colvarCodigo_Nivel_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCodigo_Nivel_Pai.ColumnName = Columns.Codigo_Nivel_Pai
				colvarCodigo_Nivel_Pai.DataType = DbType.Int32
				colvarCodigo_Nivel_Pai.MaxLength = 0
				colvarCodigo_Nivel_Pai.AutoIncrement = False
				colvarCodigo_Nivel_Pai.IsNullable = True
				colvarCodigo_Nivel_Pai.IsPrimaryKey = False
				colvarCodigo_Nivel_Pai.IsForeignKey = False
				colvarCodigo_Nivel_Pai.IsReadOnly = False
				' Default of 0. Insert and Update still always write an explicit value here.
				colvarCodigo_Nivel_Pai.DefaultSetting = "((0))"
				' Index 24, the index Codigo_Nivel_PaiColumn reads.
				tblSchema.Columns.Add(colvarCodigo_Nivel_Pai)
				
				' Position 25.
				Dim colvarCodigo_Nivel_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCodigo_Nivel_Mae.ColumnName = Columns.Codigo_Nivel_Mae
				colvarCodigo_Nivel_Mae.DataType = DbType.Int32
				colvarCodigo_Nivel_Mae.MaxLength = 0
				colvarCodigo_Nivel_Mae.AutoIncrement = False
				colvarCodigo_Nivel_Mae.IsNullable = True
				colvarCodigo_Nivel_Mae.IsPrimaryKey = False
				colvarCodigo_Nivel_Mae.IsForeignKey = False
				colvarCodigo_Nivel_Mae.IsReadOnly = False
				colvarCodigo_Nivel_Mae.DefaultSetting = "((0))"
				' Index 25. Here Pai is added before Mae, the order that Id_Naturalidade_Mae and
				' Id_Naturalidade_Pai reverse.
				tblSchema.Columns.Add(colvarCodigo_Nivel_Mae)
				
				' Position 26. Nullable, with a database default of 0.
				Dim colvarCodigo_Socio_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCodigo_Socio_Pai.ColumnName = Columns.Codigo_Socio_Pai
				colvarCodigo_Socio_Pai.DataType = DbType.Int32
				colvarCodigo_Socio_Pai.MaxLength = 0
				colvarCodigo_Socio_Pai.AutoIncrement = False
				colvarCodigo_Socio_Pai.IsNullable = True
				colvarCodigo_Socio_Pai.IsPrimaryKey = False
				colvarCodigo_Socio_Pai.IsForeignKey = False
				colvarCodigo_Socio_Pai.IsReadOnly = False
				colvarCodigo_Socio_Pai.DefaultSetting = "((0))"
				' Index 26, the index Codigo_Socio_PaiColumn reads.
				tblSchema.Columns.Add(colvarCodigo_Socio_Pai)
				
				' Position 27.
				Dim colvarCodigo_Socio_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCodigo_Socio_Mae.ColumnName = Columns.Codigo_Socio_Mae
				colvarCodigo_Socio_Mae.DataType = DbType.Int32
				colvarCodigo_Socio_Mae.MaxLength = 0
				colvarCodigo_Socio_Mae.AutoIncrement = False
				colvarCodigo_Socio_Mae.IsNullable = True
				colvarCodigo_Socio_Mae.IsPrimaryKey = False
				colvarCodigo_Socio_Mae.IsForeignKey = False
				colvarCodigo_Socio_Mae.IsReadOnly = False
				colvarCodigo_Socio_Mae.DefaultSetting = "((0))"
				' Index 27, the index Codigo_Socio_MaeColumn reads.
				tblSchema.Columns.Add(colvarCodigo_Socio_Mae)
				
				' Position 28. Nullable, with a database default of 0. Nothing in this class fills
				' it from the user name passed to Save.
				Dim colvarId_Utilizador As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Utilizador.ColumnName = Columns.Id_Utilizador
				' Int32, so it holds a number and not the user name string that Save receives.
				colvarId_Utilizador.DataType = DbType.Int32
				colvarId_Utilizador.MaxLength = 0
				colvarId_Utilizador.AutoIncrement = False
				colvarId_Utilizador.IsNullable = True
				colvarId_Utilizador.IsPrimaryKey = False
				colvarId_Utilizador.IsForeignKey = False
				colvarId_Utilizador.IsReadOnly = False
				colvarId_Utilizador.DefaultSetting = "((0))"
				' Index 28, the index Id_UtilizadorColumn reads.
				tblSchema.Columns.Add(colvarId_Utilizador)
				
				' Position 29. Nullable, with a database default of 0.
				Dim colvarId_Posto As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Posto.ColumnName = Columns.Id_Posto
				colvarId_Posto.DataType = DbType.Int32
				colvarId_Posto.MaxLength = 0
				colvarId_Posto.AutoIncrement = False
				colvarId_Posto.IsNullable = True
				colvarId_Posto.IsPrimaryKey = False
				colvarId_Posto.IsForeignKey = False
				colvarId_Posto.IsReadOnly = False
				' Default of 0, the last of the Int32 columns that carry one.
				colvarId_Posto.DefaultSetting = "((0))"
				' Index 29, the index Id_PostoColumn reads.
				tblSchema.Columns.Add(colvarId_Posto)
				
				' Position 30. Insert and Update write whatever the caller passes here, and
				' nothing in this class stamps the current time.
				Dim colvarData_Alt As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarData_Alt.ColumnName = Columns.Data_Alt
				' DateTime, read through Nullable(Of DateTime) in the property.
				colvarData_Alt.DataType = DbType.DateTime
				colvarData_Alt.MaxLength = 0
				colvarData_Alt.AutoIncrement = False
				colvarData_Alt.IsNullable = True
				colvarData_Alt.IsPrimaryKey = False
				colvarData_Alt.IsForeignKey = False
				colvarData_Alt.IsReadOnly = False
				' Index 30, the index Data_AltColumn reads.
				tblSchema.Columns.Add(colvarData_Alt)
				
				' Position 31. This is a full DateTime like Data_Alt, so a null value reads as
				' midnight on 1 January 1900.
				Dim colvarHora_Alt As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarHora_Alt.ColumnName = Columns.Hora_Alt
				' A full DateTime, even though Data_Alt sits beside it, so this column stores a
				' date part as well as a time.
				colvarHora_Alt.DataType = DbType.DateTime
				colvarHora_Alt.MaxLength = 0
				colvarHora_Alt.AutoIncrement = False
				colvarHora_Alt.IsNullable = True
				colvarHora_Alt.IsPrimaryKey = False
				colvarHora_Alt.IsForeignKey = False
				colvarHora_Alt.IsReadOnly = False
				' Index 31, the index Hora_AltColumn reads.
				tblSchema.Columns.Add(colvarHora_Alt)
				
				' Position 32.
				Dim colvarId_GrupoCultural As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_GrupoCultural.ColumnName = Columns.Id_GrupoCultural
				colvarId_GrupoCultural.DataType = DbType.Int32
				colvarId_GrupoCultural.MaxLength = 0
				colvarId_GrupoCultural.AutoIncrement = False
				colvarId_GrupoCultural.IsNullable = True
				colvarId_GrupoCultural.IsPrimaryKey = False
				colvarId_GrupoCultural.IsForeignKey = False
				colvarId_GrupoCultural.IsReadOnly = False
				' Index 32, the index Id_GrupoCulturalColumn reads.
				tblSchema.Columns.Add(colvarId_GrupoCultural)
				
				' Position 33.
				Dim colvarId_NaturalidadePais As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_NaturalidadePais.ColumnName = Columns.Id_NaturalidadePais
				colvarId_NaturalidadePais.DataType = DbType.Int32
				colvarId_NaturalidadePais.MaxLength = 0
				colvarId_NaturalidadePais.AutoIncrement = False
				colvarId_NaturalidadePais.IsNullable = True
				colvarId_NaturalidadePais.IsPrimaryKey = False
				colvarId_NaturalidadePais.IsForeignKey = False
				colvarId_NaturalidadePais.IsReadOnly = False
				' Index 33, the index Id_NaturalidadePaisColumn reads.
				tblSchema.Columns.Add(colvarId_NaturalidadePais)
				
				' Position 34. At most 255 characters.
				Dim colvarObserv As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarObserv.ColumnName = Columns.Observ
				colvarObserv.DataType = DbType.AnsiString
				' 255 characters, the same as Residencia.
				colvarObserv.MaxLength = 255
				colvarObserv.AutoIncrement = False
				colvarObserv.IsNullable = True
				colvarObserv.IsPrimaryKey = False
				colvarObserv.IsForeignKey = False
				colvarObserv.IsReadOnly = False
				' Index 34, the index ObservColumn reads.
				tblSchema.Columns.Add(colvarObserv)
				
				' Position 35.
				Dim colvarId_Arquivo As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Arquivo.ColumnName = Columns.Id_Arquivo
				colvarId_Arquivo.DataType = DbType.Int32
				colvarId_Arquivo.MaxLength = 0
				colvarId_Arquivo.AutoIncrement = False
				colvarId_Arquivo.IsNullable = True
				colvarId_Arquivo.IsPrimaryKey = False
				colvarId_Arquivo.IsForeignKey = False
				colvarId_Arquivo.IsReadOnly = False
				' Index 35, the index Id_ArquivoColumn reads.
				tblSchema.Columns.Add(colvarId_Arquivo)
				
				' Position 36. At most 15 characters.
				Dim colvarTelemovel As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarTelemovel.ColumnName = Columns.Telemovel
				colvarTelemovel.DataType = DbType.AnsiString
				' 15 characters, five fewer than TELEFONE1.
				colvarTelemovel.MaxLength = 15
				colvarTelemovel.AutoIncrement = False
				colvarTelemovel.IsNullable = True
				colvarTelemovel.IsPrimaryKey = False
				colvarTelemovel.IsForeignKey = False
				colvarTelemovel.IsReadOnly = False
				' Index 36, the index TelemovelColumn reads.
				tblSchema.Columns.Add(colvarTelemovel)
				
				' Position 37.
				Dim colvarCodigo_Prof_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCodigo_Prof_Pai.ColumnName = Columns.Codigo_Prof_Pai
				colvarCodigo_Prof_Pai.DataType = DbType.Int32
				colvarCodigo_Prof_Pai.MaxLength = 0
				colvarCodigo_Prof_Pai.AutoIncrement = False
				colvarCodigo_Prof_Pai.IsNullable = True
				colvarCodigo_Prof_Pai.IsPrimaryKey = False
				colvarCodigo_Prof_Pai.IsForeignKey = False
				' Codigo_Prof_Pai and Codigo_Prof_Mae are the only Codigo_ columns declared with
				' no DefaultSetting.
				colvarCodigo_Prof_Pai.IsReadOnly = False
				' Index 37, the index Codigo_Prof_PaiColumn reads.
				tblSchema.Columns.Add(colvarCodigo_Prof_Pai)
				
				' Position 38.
				Dim colvarCodigo_Prof_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCodigo_Prof_Mae.ColumnName = Columns.Codigo_Prof_Mae
				colvarCodigo_Prof_Mae.DataType = DbType.Int32
				colvarCodigo_Prof_Mae.MaxLength = 0
				colvarCodigo_Prof_Mae.AutoIncrement = False
				colvarCodigo_Prof_Mae.IsNullable = True
				colvarCodigo_Prof_Mae.IsPrimaryKey = False
				colvarCodigo_Prof_Mae.IsForeignKey = False
				colvarCodigo_Prof_Mae.IsReadOnly = False
				' Index 38, the index Codigo_Prof_MaeColumn reads.
				tblSchema.Columns.Add(colvarCodigo_Prof_Mae)
				
				' Position 39. At most 20 characters.
				Dim colvarPassaporte As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarPassaporte.ColumnName = Columns.Passaporte
				colvarPassaporte.DataType = DbType.AnsiString
				' 20 characters, as for Cedula.
				colvarPassaporte.MaxLength = 20
				colvarPassaporte.AutoIncrement = False
				colvarPassaporte.IsNullable = True
				colvarPassaporte.IsPrimaryKey = False
				colvarPassaporte.IsForeignKey = False
				colvarPassaporte.IsReadOnly = False
				' Index 39, the index PassaporteColumn reads.
				tblSchema.Columns.Add(colvarPassaporte)
				
				' Position 40. At most 20 characters.
				Dim colvarCedula As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarCedula.ColumnName = Columns.Cedula
				colvarCedula.DataType = DbType.AnsiString
				colvarCedula.MaxLength = 20
				colvarCedula.AutoIncrement = False
				colvarCedula.IsNullable = True
				colvarCedula.IsPrimaryKey = False
				colvarCedula.IsForeignKey = False
				colvarCedula.IsReadOnly = False
				' Index 40, the index CedulaColumn reads.
				tblSchema.Columns.Add(colvarCedula)
				
				' Position 41. This is a nullable count, so a null value reads as 0 people through
				' the property.
				Dim colvarNElementosAgregado As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarNElementosAgregado.ColumnName = Columns.NElementosAgregado
				' An Int32 count with no default.
				colvarNElementosAgregado.DataType = DbType.Int32
				colvarNElementosAgregado.MaxLength = 0
				colvarNElementosAgregado.AutoIncrement = False
				colvarNElementosAgregado.IsNullable = True
				colvarNElementosAgregado.IsPrimaryKey = False
				colvarNElementosAgregado.IsForeignKey = False
				colvarNElementosAgregado.IsReadOnly = False
				' Index 41, the index NElementosAgregadoColumn reads.
				tblSchema.Columns.Add(colvarNElementosAgregado)
				
				' Position 42. Stored as a 32-bit integer, so values above 2147483647 cannot be
				' held, and neither can leading zeros.
				Dim colvarNFiscal As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarNFiscal.ColumnName = Columns.NFiscal
				colvarNFiscal.DataType = DbType.Int32
				colvarNFiscal.MaxLength = 0
				colvarNFiscal.AutoIncrement = False
				colvarNFiscal.IsNullable = True
				colvarNFiscal.IsPrimaryKey = False
				colvarNFiscal.IsForeignKey = False
				colvarNFiscal.IsReadOnly = False
				' Index 42, the index NFiscalColumn reads.
				tblSchema.Columns.Add(colvarNFiscal)
				
				' Position 43. The same integer limits apply as for NFiscal.
				Dim colvarNFiscalPAI As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarNFiscalPAI.ColumnName = Columns.NFiscalPAI
				colvarNFiscalPAI.DataType = DbType.Int32
				colvarNFiscalPAI.MaxLength = 0
				colvarNFiscalPAI.AutoIncrement = False
				colvarNFiscalPAI.IsNullable = True
				colvarNFiscalPAI.IsPrimaryKey = False
				colvarNFiscalPAI.IsForeignKey = False
				colvarNFiscalPAI.IsReadOnly = False
				' Index 43, the index NFiscalPAIColumn reads.
				tblSchema.Columns.Add(colvarNFiscalPAI)
				
				' Position 44. The same integer limits apply as for NFiscal.
				Dim colvarNFiscalMAE As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarNFiscalMAE.ColumnName = Columns.NFiscalMAE
				colvarNFiscalMAE.DataType = DbType.Int32
				colvarNFiscalMAE.MaxLength = 0
				colvarNFiscalMAE.AutoIncrement = False
				colvarNFiscalMAE.IsNullable = True
				colvarNFiscalMAE.IsPrimaryKey = False
				colvarNFiscalMAE.IsForeignKey = False
				colvarNFiscalMAE.IsReadOnly = False
				' Index 44, the index NFiscalMAEColumn reads.
				tblSchema.Columns.Add(colvarNFiscalMAE)
				
				' Position 45.
				Dim colvarId_Nacionalidade_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Nacionalidade_Pai.ColumnName = Columns.Id_Nacionalidade_Pai
				colvarId_Nacionalidade_Pai.DataType = DbType.Int32
				colvarId_Nacionalidade_Pai.MaxLength = 0
				colvarId_Nacionalidade_Pai.AutoIncrement = False
				colvarId_Nacionalidade_Pai.IsNullable = True
				colvarId_Nacionalidade_Pai.IsPrimaryKey = False
				colvarId_Nacionalidade_Pai.IsForeignKey = False
				colvarId_Nacionalidade_Pai.IsReadOnly = False
				' Index 45, the index Id_Nacionalidade_PaiColumn reads.
				tblSchema.Columns.Add(colvarId_Nacionalidade_Pai)
				
				' Position 46.
				Dim colvarId_Nacionalidade_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Nacionalidade_Mae.ColumnName = Columns.Id_Nacionalidade_Mae
				colvarId_Nacionalidade_Mae.DataType = DbType.Int32
				colvarId_Nacionalidade_Mae.MaxLength = 0
				colvarId_Nacionalidade_Mae.AutoIncrement = False
				colvarId_Nacionalidade_Mae.IsNullable = True
				colvarId_Nacionalidade_Mae.IsPrimaryKey = False
				colvarId_Nacionalidade_Mae.IsForeignKey = False
				colvarId_Nacionalidade_Mae.IsReadOnly = False
				' Index 46, the index Id_Nacionalidade_MaeColumn reads.
				tblSchema.Columns.Add(colvarId_Nacionalidade_Mae)
				
				' Position 47.
				Dim colvarId_Freguesia_Residencia As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Freguesia_Residencia.ColumnName = Columns.Id_Freguesia_Residencia
				colvarId_Freguesia_Residencia.DataType = DbType.Int32
				colvarId_Freguesia_Residencia.MaxLength = 0
				colvarId_Freguesia_Residencia.AutoIncrement = False
				colvarId_Freguesia_Residencia.IsNullable = True
				colvarId_Freguesia_Residencia.IsPrimaryKey = False
				colvarId_Freguesia_Residencia.IsForeignKey = False
				colvarId_Freguesia_Residencia.IsReadOnly = False
				' Index 47, the index Id_Freguesia_ResidenciaColumn reads.
				tblSchema.Columns.Add(colvarId_Freguesia_Residencia)
				
				' Position 48.
				Dim colvarId_SituacaoEmp_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_SituacaoEmp_Pai.ColumnName = Columns.Id_SituacaoEmp_Pai
				colvarId_SituacaoEmp_Pai.DataType = DbType.Int32
				colvarId_SituacaoEmp_Pai.MaxLength = 0
				colvarId_SituacaoEmp_Pai.AutoIncrement = False
				colvarId_SituacaoEmp_Pai.IsNullable = True
				colvarId_SituacaoEmp_Pai.IsPrimaryKey = False
				colvarId_SituacaoEmp_Pai.IsForeignKey = False
				colvarId_SituacaoEmp_Pai.IsReadOnly = False
				' Index 48, the index Id_SituacaoEmp_PaiColumn reads.
				tblSchema.Columns.Add(colvarId_SituacaoEmp_Pai)
				
				' Position 49.
				Dim colvarId_SituacaoEmp_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_SituacaoEmp_Mae.ColumnName = Columns.Id_SituacaoEmp_Mae
				colvarId_SituacaoEmp_Mae.DataType = DbType.Int32
				colvarId_SituacaoEmp_Mae.MaxLength = 0
				colvarId_SituacaoEmp_Mae.AutoIncrement = False
				colvarId_SituacaoEmp_Mae.IsNullable = True
				colvarId_SituacaoEmp_Mae.IsPrimaryKey = False
				colvarId_SituacaoEmp_Mae.IsForeignKey = False
				colvarId_SituacaoEmp_Mae.IsReadOnly = False
				' Index 49, the index Id_SituacaoEmp_MaeColumn reads.
				tblSchema.Columns.Add(colvarId_SituacaoEmp_Mae)
				
				' Position 50. The Mae column is added before the Pai column here, the reverse of
				' the other parent pairs, and the typed accessors follow this order.
				Dim colvarId_Naturalidade_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Naturalidade_Mae.ColumnName = Columns.Id_Naturalidade_Mae
				colvarId_Naturalidade_Mae.DataType = DbType.Int32
				colvarId_Naturalidade_Mae.MaxLength = 0
				colvarId_Naturalidade_Mae.AutoIncrement = False
				colvarId_Naturalidade_Mae.IsNullable = True
				colvarId_Naturalidade_Mae.IsPrimaryKey = False
				colvarId_Naturalidade_Mae.IsForeignKey = False
				colvarId_Naturalidade_Mae.IsReadOnly = False
				' Index 50, the index Id_Naturalidade_MaeColumn reads.
				tblSchema.Columns.Add(colvarId_Naturalidade_Mae)
				
				' Position 51.
				Dim colvarId_Naturalidade_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_Naturalidade_Pai.ColumnName = Columns.Id_Naturalidade_Pai
				colvarId_Naturalidade_Pai.DataType = DbType.Int32
				colvarId_Naturalidade_Pai.MaxLength = 0
				colvarId_Naturalidade_Pai.AutoIncrement = False
				colvarId_Naturalidade_Pai.IsNullable = True
				colvarId_Naturalidade_Pai.IsPrimaryKey = False
				colvarId_Naturalidade_Pai.IsForeignKey = False
				colvarId_Naturalidade_Pai.IsReadOnly = False
				' Index 51, the index Id_Naturalidade_PaiColumn reads.
				tblSchema.Columns.Add(colvarId_Naturalidade_Pai)
				
				' Position 52. A non-nullable flag whose database default is 0.
				Dim colvarFalecido_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarFalecido_Pai.ColumnName = Columns.Falecido_Pai
				' Boolean, read directly by its property with no Nullable step.
				colvarFalecido_Pai.DataType = DbType.Boolean
				colvarFalecido_Pai.MaxLength = 0
				colvarFalecido_Pai.AutoIncrement = False
				colvarFalecido_Pai.IsNullable = False
				colvarFalecido_Pai.IsPrimaryKey = False
				colvarFalecido_Pai.IsForeignKey = False
				colvarFalecido_Pai.IsReadOnly = False
				colvarFalecido_Pai.DefaultSetting = "((0))"
				' Index 52, the index Falecido_PaiColumn reads.
				tblSchema.Columns.Add(colvarFalecido_Pai)
				
				' Position 53. A non-nullable flag whose database default is 0.
				Dim colvarFalecido_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarFalecido_Mae.ColumnName = Columns.Falecido_Mae
				colvarFalecido_Mae.DataType = DbType.Boolean
				colvarFalecido_Mae.MaxLength = 0
				colvarFalecido_Mae.AutoIncrement = False
				colvarFalecido_Mae.IsNullable = False
				colvarFalecido_Mae.IsPrimaryKey = False
				colvarFalecido_Mae.IsForeignKey = False
				colvarFalecido_Mae.IsReadOnly = False
				colvarFalecido_Mae.DefaultSetting = "((0))"
				' Index 53, the index Falecido_MaeColumn reads.
				tblSchema.Columns.Add(colvarFalecido_Mae)
				
				' Position 54.
				Dim colvarSubsidioEntidade As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarSubsidioEntidade.ColumnName = Columns.SubsidioEntidade
				' Int32, unlike SubsidioNumero right after it, which is text.
				colvarSubsidioEntidade.DataType = DbType.Int32
				colvarSubsidioEntidade.MaxLength = 0
				colvarSubsidioEntidade.AutoIncrement = False
				colvarSubsidioEntidade.IsNullable = True
				colvarSubsidioEntidade.IsPrimaryKey = False
				colvarSubsidioEntidade.IsForeignKey = False
				colvarSubsidioEntidade.IsReadOnly = False
				' Index 54, the index SubsidioEntidadeColumn reads.
				tblSchema.Columns.Add(colvarSubsidioEntidade)
				
				' Position 55. Text with at most 20 characters, unlike the integer
				' SubsidioEntidade before it.
				Dim colvarSubsidioNumero As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarSubsidioNumero.ColumnName = Columns.SubsidioNumero
				colvarSubsidioNumero.DataType = DbType.AnsiString
				' 20 characters of text.
				colvarSubsidioNumero.MaxLength = 20
				colvarSubsidioNumero.AutoIncrement = False
				colvarSubsidioNumero.IsNullable = True
				colvarSubsidioNumero.IsPrimaryKey = False
				colvarSubsidioNumero.IsForeignKey = False
				colvarSubsidioNumero.IsReadOnly = False
				' Index 55, the index SubsidioNumeroColumn reads.
				tblSchema.Columns.Add(colvarSubsidioNumero)
				
				' Position 56. Text of at most 21 characters.
				Dim colvarNib As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarNib.ColumnName = Columns.Nib
				colvarNib.DataType = DbType.AnsiString
				' 21 characters, one more than the 20 of N_Benef, Passaporte and Cedula.
				colvarNib.MaxLength = 21
				colvarNib.AutoIncrement = False
				colvarNib.IsNullable = True
				colvarNib.IsPrimaryKey = False
				colvarNib.IsForeignKey = False
				colvarNib.IsReadOnly = False
				' Index 56, the index NibColumn reads.
				tblSchema.Columns.Add(colvarNib)
				
				' Position 57.
				Dim colvarEmail_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarEmail_Pai.ColumnName = Columns.Email_Pai
				colvarEmail_Pai.DataType = DbType.AnsiString
				' 50 characters, like Email.
				colvarEmail_Pai.MaxLength = 50
				colvarEmail_Pai.AutoIncrement = False
				colvarEmail_Pai.IsNullable = True
				colvarEmail_Pai.IsPrimaryKey = False
				colvarEmail_Pai.IsForeignKey = False
				colvarEmail_Pai.IsReadOnly = False
				' Index 57, the index Email_PaiColumn reads.
				tblSchema.Columns.Add(colvarEmail_Pai)
				
				' Position 58.
				Dim colvarEmail_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarEmail_Mae.ColumnName = Columns.Email_Mae
				colvarEmail_Mae.DataType = DbType.AnsiString
				colvarEmail_Mae.MaxLength = 50
				colvarEmail_Mae.AutoIncrement = False
				colvarEmail_Mae.IsNullable = True
				colvarEmail_Mae.IsPrimaryKey = False
				colvarEmail_Mae.IsForeignKey = False
				colvarEmail_Mae.IsReadOnly = False
				' Index 58, the index Email_MaeColumn reads.
				tblSchema.Columns.Add(colvarEmail_Mae)
				
				' Position 59. At most 15 characters.
				Dim colvarTelemovel_Pai As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarTelemovel_Pai.ColumnName = Columns.Telemovel_Pai
				colvarTelemovel_Pai.DataType = DbType.AnsiString
				colvarTelemovel_Pai.MaxLength = 15
				colvarTelemovel_Pai.AutoIncrement = False
				colvarTelemovel_Pai.IsNullable = True
				colvarTelemovel_Pai.IsPrimaryKey = False
				colvarTelemovel_Pai.IsForeignKey = False
				colvarTelemovel_Pai.IsReadOnly = False
				' Index 59, the index Telemovel_PaiColumn reads.
				tblSchema.Columns.Add(colvarTelemovel_Pai)
				
				' Position 60.
				Dim colvarTelemovel_Mae As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarTelemovel_Mae.ColumnName = Columns.Telemovel_Mae
				colvarTelemovel_Mae.DataType = DbType.AnsiString
				colvarTelemovel_Mae.MaxLength = 15
				colvarTelemovel_Mae.AutoIncrement = False
				colvarTelemovel_Mae.IsNullable = True
				colvarTelemovel_Mae.IsPrimaryKey = False
				colvarTelemovel_Mae.IsForeignKey = False
				colvarTelemovel_Mae.IsReadOnly = False
				' Index 60, the index Telemovel_MaeColumn reads.
				tblSchema.Columns.Add(colvarTelemovel_Mae)
				
				' Position 61.
				Dim colvarId_TipoDocIdent As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarId_TipoDocIdent.ColumnName = Columns.Id_TipoDocIdent
				' Int32, nullable, with no default.
				colvarId_TipoDocIdent.DataType = DbType.Int32
				colvarId_TipoDocIdent.MaxLength = 0
				colvarId_TipoDocIdent.AutoIncrement = False
				colvarId_TipoDocIdent.IsNullable = True
				colvarId_TipoDocIdent.IsPrimaryKey = False
				colvarId_TipoDocIdent.IsForeignKey = False
				colvarId_TipoDocIdent.IsReadOnly = False
				' Index 61, the index Id_TipoDocIdentColumn reads.
				tblSchema.Columns.Add(colvarId_TipoDocIdent)
				
				' Position 62. Text with at most 20 characters.
				Dim colvarNArquivoMorto As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarNArquivoMorto.ColumnName = Columns.NArquivoMorto
				colvarNArquivoMorto.DataType = DbType.AnsiString
				' 20 characters.
				colvarNArquivoMorto.MaxLength = 20
				colvarNArquivoMorto.AutoIncrement = False
				colvarNArquivoMorto.IsNullable = True
				colvarNArquivoMorto.IsPrimaryKey = False
				colvarNArquivoMorto.IsForeignKey = False
				colvarNArquivoMorto.IsReadOnly = False
				' Index 62, the index NArquivoMortoColumn reads.
				tblSchema.Columns.Add(colvarNArquivoMorto)
				
				' Position 63. At most 32 characters.
				Dim colvarOutroDocIdent As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarOutroDocIdent.ColumnName = Columns.OutroDocIdent
				colvarOutroDocIdent.DataType = DbType.AnsiString
				' 32 characters, a width no other column here uses.
				colvarOutroDocIdent.MaxLength = 32
				colvarOutroDocIdent.AutoIncrement = False
				colvarOutroDocIdent.IsNullable = True
				colvarOutroDocIdent.IsPrimaryKey = False
				colvarOutroDocIdent.IsForeignKey = False
				colvarOutroDocIdent.IsReadOnly = False
				' Index 63, the index OutroDocIdentColumn reads.
				tblSchema.Columns.Add(colvarOutroDocIdent)
				
				' Position 64, the last column. NumCC_AdicionalColumn reads this index, so a new
				' column added after it takes index 65.
				Dim colvarNumCC_Adicional As TableSchema.TableColumn = New TableSchema.TableColumn(tblSchema)
				colvarNumCC_Adicional.ColumnName = Columns.NumCC_Adicional
				colvarNumCC_Adicional.DataType = DbType.AnsiString
				' 10 characters, the narrowest text column after Sexo.
				colvarNumCC_Adicional.MaxLength = 10
				colvarNumCC_Adicional.AutoIncrement = False
				colvarNumCC_Adicional.IsNullable = True
				colvarNumCC_Adicional.IsPrimaryKey = False
				colvarNumCC_Adicional.IsForeignKey = False
				colvarNumCC_Adicional.IsReadOnly = False
				tblSchema.Columns.Add(colvarNumCC_Adicional)
				
				' BaseSchema is assigned before registration, so the Schema property never hands
				' out a table that is still being filled.
				BaseSchema = tblSchema
				'add this schema to the provider
				'so we can query it later
				DataService.Providers("SubSonicProviderMiretec").AddSchema("IDENT",tblSchema)
			End If
		End Sub
		
#End Region
	
#Region "Query Accessor"
	    ''' <summary>
	    ''' Each call returns a new Query object over the shared schema, so conditions added to one
	    ''' returned Query stay on that object.
	    ''' </summary>
	    Public Shared Function CreateQuery() As Query
			' The query is built on Schema, which initializes the table description and registers
			' it with the provider if nothing has done so yet.
			Return New Query(Schema)
		End Function
#End Region
		
#Region "Props"
		
		''' <summary>
		''' Each mapped property is serialized as an XML attribute. The HasValue companions are
		''' excluded, so a null integer is written as 0 and a null date as 1900-01-01. Reading that
		''' XML back stores those values instead of null.
		''' </summary>
		<XmlAttribute("Numero")> 
		Public Property Numero() As Integer
			Get
				' NUMERO is not nullable, so the value is read directly with no placeholder.
				Return GetColumnValue(Of Integer)(Columns.Numero)
			End Get
			Set(ByVal Value As Integer)
				' On a loaded record, changing this changes the key value a later update matches
				' on, since NUMERO is the only key column.
				SetColumnValue(Columns.Numero, Value)
			End Set
		End Property
		  
		''' <summary>
		''' XML attribute names follow the property names, not the database names in Columns. For
		''' example, Numero above is written as "Numero" even though its column is "NUMERO".
		''' </summary>
		<XmlAttribute("Nome")> 
		Public Property Nome() As String
			Get
				' Text getters return the stored value as it is, with nothing put in place of
				' null.
				Return GetColumnValue(Of String)(Columns.Nome)
			End Get
			Set(ByVal Value As String)
				' No check against the 100-character schema limit happens here.
				SetColumnValue(Columns.Nome, Value)
			End Set
		End Property
		  
		''' <summary>
		''' XmlSerializer writes no attribute for a string that is Nothing, so a null Pai is simply
		''' absent from the XML.
		''' </summary>
		<XmlAttribute("Pai")> 
		Public Property Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.Pai)
			End Get
			Set(ByVal Value As String)
				' Passed through as given. The schema limit is 50 characters.
				SetColumnValue(Columns.Pai, Value)
			End Set
		End Property
		  
		<XmlAttribute("Mae")> 
		Public Property Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.Mae)
			End Get
			Set(ByVal Value As String)
				' The same 50-character limit as Pai, not checked here.
				SetColumnValue(Columns.Mae, Value)
			End Set
		End Property
		  
		<XmlAttribute("Sexo")> 
		Public Property Sexo() As String
			Get
				' Read as a String even though the column holds one character.
				Return GetColumnValue(Of String)(Columns.Sexo)
			End Get
			Set(ByVal Value As String)
				' A two-character string such as "MM" passes this setter unchanged, even though
				' the column holds one character.
				SetColumnValue(Columns.Sexo, Value)
			End Set
		End Property
		  
		<XmlAttribute("Nascimento")> 
		Public Property Nascimento() As DateTime
			Get
				' A null birth date reads as 1 January 1900, not as an error. Reading a null
				' Nascimento and assigning it back therefore stores a real date of 1900-01-01
				' where there was null. Check NascimentoHasValue before copying the value.
				Dim returnValue As Nullable(Of System.DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Nascimento)
            	Return If(returnValue.HasValue, returnValue.Value, New DateTime(1900, 1, 1))
			End Get
			Set(ByVal Value As DateTime)
				' Any DateTime assigned here, even 1 January 1900, makes NascimentoHasValue True
				' afterwards.
				SetColumnValue(Columns.Nascimento, Value)
			End Set
		End Property
		''' <summary>
		''' This is the only way to tell a stored 1 January 1900 from a null Nascimento, because the
		''' getter returns that date in both cases.
		''' </summary>
		<XmlIgnore()> _
		Public Property NascimentoHasValue() As Boolean
			Get 
				' Reads the column as Nullable(Of DateTime) directly, so the 1900 date that the
				' Nascimento getter substitutes plays no part here.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Nascimento).HasValue
			End Get
			Set(value As Boolean)
				' Assigning False always clears the column to null. Assigning True only fills in a
				' placeholder (1 January 1900) when the column is currently null. A date already
				' present is kept, so setting True on a value of 2010-05-03 leaves 2010-05-03.
				Dim oldValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Nascimento)
				If Not value Then
					' Nothing becomes the stored value, and the Nullable read in the getter
					' reports it as no value.
					SetColumnValue(Columns.Nascimento, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Nascimento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
		  
		<XmlAttribute("Bi")> 
		Public Property Bi() As Integer
			Get
				' Reading as Nullable(Of Integer) first is what lets the getter tell null from a
				' number before it falls back to 0.
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Bi)
            	' A null BI reads as 0, which cannot be told apart from a stored 0. For example, a
            	' row with BI null and a row with BI 0 both return 0 here; only BiHasValue
            	' separates them. Writing the read value back turns the null into 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' The setter takes a plain Integer, so it cannot store null. Set BiHasValue to
				' False for that.
				SetColumnValue(Columns.Bi, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property BiHasValue() As Boolean
			Get 
				' For example, with BI null this returns False while Bi returns 0. With BI set to
				' 0 this returns True and Bi still returns 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Bi).HasValue
			End Get
			Set(value As Boolean)
				' Assigning False stores null. Assigning True stores 0 only when the column is
				' null, and an existing number such as 12345 is left as it is. The same rule holds
				' for every HasValue setter on an integer column below.
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Bi)
				If Not value Then
					' Storing Nothing clears BI, after which Bi reads 0 again.
					SetColumnValue(Columns.Bi, Nothing)
				Else If value And Not oldValue.HasValue Then
					' The getter also reports 0 for null, so Bi reads 0 both before and after this
					' call while BiHasValue changes from False to True.
					SetColumnValue(Columns.Bi, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Data_Bi")> 
		Public Property Data_Bi() As DateTime
			Get
				' Read as Nullable(Of DateTime) so that null can be told apart before the 1900
				' date is substituted.
				Dim returnValue As Nullable(Of System.DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Bi)
            	' Null reads as 1 January 1900, with the same round-trip effect as Nascimento.
            	Return If(returnValue.HasValue, returnValue.Value, New DateTime(1900, 1, 1))
			End Get
			Set(ByVal Value As DateTime)
				' Any date set here counts as a value afterwards, even 1 January 1900.
				SetColumnValue(Columns.Data_Bi, Value)
			End Set
		End Property
		''' <summary>
		''' Use this before trusting Data_Bi, since the getter hides null.
		''' </summary>
		<XmlIgnore()> _
		Public Property Data_BiHasValue() As Boolean
			Get 
				' True only when DATA_BI actually holds a date, whatever Data_Bi returns.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Bi).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Bi)
				If Not value Then
					' Clears DATA_BI to null, after which Data_Bi reads 1 January 1900.
					SetColumnValue(Columns.Data_Bi, Nothing)
				Else If value And Not oldValue.HasValue Then
					' Stores the very date the getter already shows for null, so Data_Bi reads the
					' same before and after, yet Data_BiHasValue turns True.
					SetColumnValue(Columns.Data_Bi, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
		  
		<XmlAttribute("Residencia")> 
		Public Property Residencia() As String
			Get
				' Returned as stored, with nothing substituted for null.
				Return GetColumnValue(Of String)(Columns.Residencia)
			End Get
			Set(ByVal Value As String)
				' The 255-character schema limit is not checked here.
				SetColumnValue(Columns.Residencia, Value)
			End Set
		End Property
		  
		''' <summary>
		''' The XML attribute keeps the upper-case property name TELEFONE1, which here equals the
		''' database name.
		''' </summary>
		<XmlAttribute("TELEFONE1")> 
		Public Property TELEFONE1() As String
			Get
				Return GetColumnValue(Of String)(Columns.TELEFONE1)
			End Get
			Set(ByVal Value As String)
				' No check against the 20-character schema limit happens here.
				SetColumnValue(Columns.TELEFONE1, Value)
			End Set
		End Property
		  
		<XmlAttribute("TELEFONE2")> 
		Public Property TELEFONE2() As String
			Get
				Return GetColumnValue(Of String)(Columns.TELEFONE2)
			End Get
			Set(ByVal Value As String)
				' The 15-character schema limit is not checked here.
				SetColumnValue(Columns.TELEFONE2, Value)
			End Set
		End Property
		  
		<XmlAttribute("TELEFONE3")> 
		Public Property TELEFONE3() As String
			Get
				Return GetColumnValue(Of String)(Columns.TELEFONE3)
			End Get
			Set(ByVal Value As String)
				' The same 15-character limit as TELEFONE2, not checked here.
				SetColumnValue(Columns.TELEFONE3, Value)
			End Set
		End Property
		  
		<XmlAttribute("Fax")> 
		Public Property Fax() As String
			Get
				Return GetColumnValue(Of String)(Columns.Fax)
			End Get
			Set(ByVal Value As String)
				' The 15-character schema limit is not checked here.
				SetColumnValue(Columns.Fax, Value)
			End Set
		End Property
		  
		<XmlAttribute("Email")> 
		Public Property Email() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email)
			End Get
			Set(ByVal Value As String)
				' The 50-character schema limit is not checked here.
				SetColumnValue(Columns.Email, Value)
			End Set
		End Property
		  
		''' <summary>
		''' XmlSerializer writes Booleans as "true" or "false". Because this column is never null,
		''' nothing is lost in that form.
		''' </summary>
		<XmlAttribute("Deslocado")> 
		Public Property Deslocado() As Boolean
			Get
				' The column is non-nullable with a database default of 0, so the value is read
				' directly as a Boolean.
				Return GetColumnValue(Of Boolean)(Columns.Deslocado)
			End Get
			Set(ByVal Value As Boolean)
				' Since the column cannot be null, every Save carries a real True or False for
				' this flag.
				SetColumnValue(Columns.Deslocado, Value)
			End Set
		End Property
		  
		<XmlAttribute("Tempo_Percurso")> 
		Public Property Tempo_Percurso() As Integer
			Get
				' Read as Nullable(Of Integer) so a null can be seen before the fallback to 0.
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo_Percurso)
            	' Null reads as 0 minutes or units. Check Tempo_PercursoHasValue to tell that
            	' apart from a stored 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' Setting 15 stores 15. Setting 0 stores a real 0, after which
				' Tempo_PercursoHasValue reports True.
				SetColumnValue(Columns.Tempo_Percurso, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Tempo_PercursoHasValue() As Boolean
			Get 
				' Compare with Tempo_Percurso: a null reads as False here and as 0 there.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo_Percurso).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Tempo_Percurso)
				If Not value Then
					' Clears the column to null rather than to its database default of 0.
					SetColumnValue(Columns.Tempo_Percurso, Nothing)
				Else If value And Not oldValue.HasValue Then
					' Fills a null with 0, the same value as the column's database default.
					SetColumnValue(Columns.Tempo_Percurso, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("N_Benef")> 
		Public Property N_Benef() As String
			Get
				' Returned as stored.
				Return GetColumnValue(Of String)(Columns.N_Benef)
			End Get
			Set(ByVal Value As String)
				' The 20-character schema limit is not checked here.
				SetColumnValue(Columns.N_Benef, Value)
			End Set
		End Property
		  
		''' <summary>
		''' Serialized as "true" or "false", like Deslocado.
		''' </summary>
		<XmlAttribute("Fotografia")> 
		Public Property Fotografia() As Boolean
			Get
				' A non-nullable column, read directly as a Boolean.
				Return GetColumnValue(Of Boolean)(Columns.Fotografia)
			End Get
			Set(ByVal Value As Boolean)
				' The column is non-nullable, so False read from it always means a stored False.
				SetColumnValue(Columns.Fotografia, Value)
			End Set
		End Property
		  
		<XmlAttribute("Id_Servico_Social")> 
		Public Property Id_Servico_Social() As Integer
			Get
				' Read as Nullable(Of Integer) so a null is seen before the fallback.
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Servico_Social)
            	' Null reads as 0. Since 0 is also the database default for this column, only
            	' Id_Servico_SocialHasValue tells the two apart.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' Takes a plain Integer, so it cannot clear the column. Setting
				' Id_Servico_SocialHasValue to False does that.
				SetColumnValue(Columns.Id_Servico_Social, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_Servico_SocialHasValue() As Boolean
			Get 
				' False for null, and True for any stored number, including 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Servico_Social).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Servico_Social)
				If Not value Then
					' Clears to null, which reads back as 0 through Id_Servico_Social.
					SetColumnValue(Columns.Id_Servico_Social, Nothing)
				Else If value And Not oldValue.HasValue Then
					' Fills a null with 0, which is also this column's database default.
					SetColumnValue(Columns.Id_Servico_Social, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Naturalidade")> 
		Public Property Id_Naturalidade() As Integer
			Get
				' Read as Nullable first, so a null is not taken for id 0 until the fallback
				' below.
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade)
            	' Null reads as 0, so 0 cannot serve as a real id for this column without checking
            	' Id_NaturalidadeHasValue.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' Setting 0 stores a real 0, after which Id_NaturalidadeHasValue reports True.
				SetColumnValue(Columns.Id_Naturalidade, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_NaturalidadeHasValue() As Boolean
			Get 
				' The only member that separates a null ID_Naturalidade from a stored 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade)
				If Not value Then
					' Clears the id to null.
					SetColumnValue(Columns.Id_Naturalidade, Nothing)
				Else If value And Not oldValue.HasValue Then
					' Fills a null with 0 and leaves an existing id such as 7 untouched.
					SetColumnValue(Columns.Id_Naturalidade, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Nacionalidade")> 
		Public Property Id_Nacionalidade() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade)
            	' The If yields a Nullable(Of Integer) in both branches, and the 0 branch is taken
            	' when returnValue is null, so the conversion to Integer on return always finds a
            	' value. For example, null gives 0 and 42 gives 42.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' Accepts any Integer. This column has no database default.
				SetColumnValue(Columns.Id_Nacionalidade, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_NacionalidadeHasValue() As Boolean
			Get 
				' True when ID_Nacionalidade holds a number, 0 included.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade)
				If Not value Then
					SetColumnValue(Columns.Id_Nacionalidade, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Nacionalidade, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Codigo_Postal")> 
		Public Property Id_Codigo_Postal() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal)
            	' Null reads as 0, by the same If pattern as Id_Nacionalidade.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' Any Integer is stored as given.
				SetColumnValue(Columns.Id_Codigo_Postal, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_Codigo_PostalHasValue() As Boolean
			Get 
				' Tells a null postal id apart from a stored 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Codigo_Postal)
				If Not value Then
					SetColumnValue(Columns.Id_Codigo_Postal, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Codigo_Postal, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Codigo_Deficiencia")> 
		Public Property Codigo_Deficiencia() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Deficiencia)
            	' Null reads as 0, the same as the database default for this column.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Codigo_Deficiencia, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Codigo_DeficienciaHasValue() As Boolean
			Get 
				' Separates null from the 0 that is this column's default.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Deficiencia).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Deficiencia)
				If Not value Then
					SetColumnValue(Columns.Codigo_Deficiencia, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Codigo_Deficiencia, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Codigo_Transporte")> 
		Public Property Codigo_Transporte() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Transporte)
            	' Null reads as 0, which is also the database default for this column.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Codigo_Transporte, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Codigo_TransporteHasValue() As Boolean
			Get 
				' False only when Codigo_transporte is null.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Transporte).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Transporte)
				If Not value Then
					SetColumnValue(Columns.Codigo_Transporte, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Codigo_Transporte, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Codigo_Nivel_Pai")> 
		Public Property Codigo_Nivel_Pai() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Pai)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Codigo_Nivel_Pai, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Codigo_Nivel_PaiHasValue() As Boolean
			Get 
				' True for any stored number, including the default 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Pai).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Pai)
				If Not value Then
					SetColumnValue(Columns.Codigo_Nivel_Pai, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Codigo_Nivel_Pai, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Codigo_Nivel_Mae")> 
		Public Property Codigo_Nivel_Mae() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Mae)
            	' Null reads as 0, the same as for Codigo_Nivel_Pai.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Codigo_Nivel_Mae, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Codigo_Nivel_MaeHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Mae).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Nivel_Mae)
				If Not value Then
					SetColumnValue(Columns.Codigo_Nivel_Mae, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Codigo_Nivel_Mae, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Codigo_Socio_Pai")> 
		Public Property Codigo_Socio_Pai() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Pai)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Codigo_Socio_Pai, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Codigo_Socio_PaiHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Pai).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Pai)
				If Not value Then
					SetColumnValue(Columns.Codigo_Socio_Pai, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Codigo_Socio_Pai, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Codigo_Socio_Mae")> 
		Public Property Codigo_Socio_Mae() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Mae)
            	' Null reads as 0, the same as for Codigo_Socio_Pai.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Codigo_Socio_Mae, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Codigo_Socio_MaeHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Mae).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Socio_Mae)
				If Not value Then
					SetColumnValue(Columns.Codigo_Socio_Mae, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Codigo_Socio_Mae, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Utilizador")> 
		Public Property Id_Utilizador() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador)
            	' Null reads as 0. A row saved through Insert or Update always stores the caller's
            	' value, with 0 standing in for none.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' Insert and Update always call this setter with an Integer, so through them the
				' column is never left null.
				SetColumnValue(Columns.Id_Utilizador, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_UtilizadorHasValue() As Boolean
			Get 
				' Only this member shows whether ID_Utilizador holds a number or null.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Utilizador)
				If Not value Then
					SetColumnValue(Columns.Id_Utilizador, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Utilizador, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Posto")> 
		Public Property Id_Posto() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto)
            	' Null reads as 0, which is also this column's database default.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_Posto, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_PostoHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Posto)
				If Not value Then
					SetColumnValue(Columns.Id_Posto, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Posto, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Data_Alt")> 
		Public Property Data_Alt() As DateTime
			Get
				' Read as Nullable(Of DateTime) before the 1900 date is substituted.
				Dim returnValue As Nullable(Of System.DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Alt)
            	' Null reads as 1 January 1900.
            	Return If(returnValue.HasValue, returnValue.Value, New DateTime(1900, 1, 1))
			End Get
			Set(ByVal Value As DateTime)
				' Stores the caller's DateTime as given, with no rounding and no time taken from
				' the clock.
				SetColumnValue(Columns.Data_Alt, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Data_AltHasValue() As Boolean
			Get 
				' True only when Data_Alt holds a date.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Alt).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Data_Alt)
				If Not value Then
					' Clears Data_Alt to null. The getter then shows 1 January 1900.
					SetColumnValue(Columns.Data_Alt, Nothing)
				Else If value And Not oldValue.HasValue Then
					' Fills a null with 1 January 1900 at midnight and leaves an existing date
					' untouched.
					SetColumnValue(Columns.Data_Alt, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
		  
		<XmlAttribute("Hora_Alt")> 
		Public Property Hora_Alt() As DateTime
			Get
				' Read as Nullable(Of DateTime) so a null can be recognised.
				Dim returnValue As Nullable(Of System.DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Hora_Alt)
            	' Null reads as 1 January 1900 at midnight.
            	Return If(returnValue.HasValue, returnValue.Value, New DateTime(1900, 1, 1))
			End Get
			Set(ByVal Value As DateTime)
				' A value with a time of day is kept as given. For example, 1900-01-01 14:30 stays
				' distinct from the midnight date the getter returns for null.
				SetColumnValue(Columns.Hora_Alt, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Hora_AltHasValue() As Boolean
			Get 
				' The only member that separates a null Hora_Alt from a stored midnight on 1
				' January 1900.
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.Hora_Alt).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.Hora_Alt)
				If Not value Then
					' Clears Hora_Alt to null.
					SetColumnValue(Columns.Hora_Alt, Nothing)
				Else If value And Not oldValue.HasValue Then
					' Assigning True to a null Hora_Alt stores 1 January 1900 at midnight as a
					' real value.
					SetColumnValue(Columns.Hora_Alt, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_GrupoCultural")> 
		Public Property Id_GrupoCultural() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_GrupoCultural)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' Any Integer is stored as given. The column has no default.
				SetColumnValue(Columns.Id_GrupoCultural, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_GrupoCulturalHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_GrupoCultural).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_GrupoCultural)
				If Not value Then
					SetColumnValue(Columns.Id_GrupoCultural, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_GrupoCultural, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_NaturalidadePais")> 
		Public Property Id_NaturalidadePais() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_NaturalidadePais)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_NaturalidadePais, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_NaturalidadePaisHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_NaturalidadePais).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_NaturalidadePais)
				If Not value Then
					SetColumnValue(Columns.Id_NaturalidadePais, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_NaturalidadePais, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Observ")> 
		Public Property Observ() As String
			Get
				' Returned as stored, with nothing substituted for null.
				Return GetColumnValue(Of String)(Columns.Observ)
			End Get
			Set(ByVal Value As String)
				' The 255-character schema limit is not checked here.
				SetColumnValue(Columns.Observ, Value)
			End Set
		End Property
		  
		<XmlAttribute("Id_Arquivo")> 
		Public Property Id_Arquivo() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_Arquivo, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_ArquivoHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Arquivo)
				If Not value Then
					SetColumnValue(Columns.Id_Arquivo, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Arquivo, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Telemovel")> 
		Public Property Telemovel() As String
			Get
				' Returned as stored.
				Return GetColumnValue(Of String)(Columns.Telemovel)
			End Get
			Set(ByVal Value As String)
				' The 15-character schema limit is not checked here.
				SetColumnValue(Columns.Telemovel, Value)
			End Set
		End Property
		  
		<XmlAttribute("Codigo_Prof_Pai")> 
		Public Property Codigo_Prof_Pai() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Pai)
            	' Null reads as 0. Unlike the other Codigo_ columns, this one has no database
            	' default.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Codigo_Prof_Pai, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Codigo_Prof_PaiHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Pai).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Pai)
				If Not value Then
					SetColumnValue(Columns.Codigo_Prof_Pai, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Codigo_Prof_Pai, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Codigo_Prof_Mae")> 
		Public Property Codigo_Prof_Mae() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Mae)
            	' Null reads as 0, as for Codigo_Prof_Pai.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Codigo_Prof_Mae, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Codigo_Prof_MaeHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Mae).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Codigo_Prof_Mae)
				If Not value Then
					SetColumnValue(Columns.Codigo_Prof_Mae, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Codigo_Prof_Mae, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Passaporte")> 
		Public Property Passaporte() As String
			Get
				Return GetColumnValue(Of String)(Columns.Passaporte)
			End Get
			Set(ByVal Value As String)
				' The 20-character schema limit is not checked here.
				SetColumnValue(Columns.Passaporte, Value)
			End Set
		End Property
		  
		<XmlAttribute("Cedula")> 
		Public Property Cedula() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cedula)
			End Get
			Set(ByVal Value As String)
				' The 20-character schema limit is not checked here.
				SetColumnValue(Columns.Cedula, Value)
			End Set
		End Property
		  
		<XmlAttribute("NElementosAgregado")> 
		Public Property NElementosAgregado() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NElementosAgregado)
            	' A null household count reads as 0, the same as an explicit count of 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' A negative number passes this setter unchanged. Nothing in this class limits the
				' range.
				SetColumnValue(Columns.NElementosAgregado, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property NElementosAgregadoHasValue() As Boolean
			Get 
				' Tells an unknown household size, which is null, from a recorded size of 0.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NElementosAgregado).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NElementosAgregado)
				If Not value Then
					SetColumnValue(Columns.NElementosAgregado, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.NElementosAgregado, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("NFiscal")> 
		Public Property NFiscal() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscal)
            	' Null reads as 0. Check NFiscalHasValue before treating 0 as a tax number.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' An Integer argument, so a value above 2147483647 cannot even be passed in.
				SetColumnValue(Columns.NFiscal, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property NFiscalHasValue() As Boolean
			Get 
				' True whenever NFiscal holds a number, 0 included.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscal).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscal)
				If Not value Then
					SetColumnValue(Columns.NFiscal, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.NFiscal, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("NFiscalPAI")> 
		Public Property NFiscalPAI() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalPAI)
            	' Null reads as 0, as for NFiscal.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.NFiscalPAI, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property NFiscalPAIHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalPAI).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalPAI)
				If Not value Then
					SetColumnValue(Columns.NFiscalPAI, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.NFiscalPAI, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("NFiscalMAE")> 
		Public Property NFiscalMAE() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalMAE)
            	' Null reads as 0, as for NFiscal.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.NFiscalMAE, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property NFiscalMAEHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalMAE).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NFiscalMAE)
				If Not value Then
					SetColumnValue(Columns.NFiscalMAE, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.NFiscalMAE, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Nacionalidade_Pai")> 
		Public Property Id_Nacionalidade_Pai() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Pai)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_Nacionalidade_Pai, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_Nacionalidade_PaiHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Pai).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Pai)
				If Not value Then
					SetColumnValue(Columns.Id_Nacionalidade_Pai, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Nacionalidade_Pai, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Nacionalidade_Mae")> 
		Public Property Id_Nacionalidade_Mae() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Mae)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_Nacionalidade_Mae, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_Nacionalidade_MaeHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Mae).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Nacionalidade_Mae)
				If Not value Then
					SetColumnValue(Columns.Id_Nacionalidade_Mae, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Nacionalidade_Mae, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Freguesia_Residencia")> 
		Public Property Id_Freguesia_Residencia() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Freguesia_Residencia)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_Freguesia_Residencia, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_Freguesia_ResidenciaHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Freguesia_Residencia).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Freguesia_Residencia)
				If Not value Then
					SetColumnValue(Columns.Id_Freguesia_Residencia, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Freguesia_Residencia, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_SituacaoEmp_Pai")> 
		Public Property Id_SituacaoEmp_Pai() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Pai)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_SituacaoEmp_Pai, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_SituacaoEmp_PaiHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Pai).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Pai)
				If Not value Then
					SetColumnValue(Columns.Id_SituacaoEmp_Pai, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_SituacaoEmp_Pai, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_SituacaoEmp_Mae")> 
		Public Property Id_SituacaoEmp_Mae() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Mae)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_SituacaoEmp_Mae, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_SituacaoEmp_MaeHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Mae).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_SituacaoEmp_Mae)
				If Not value Then
					SetColumnValue(Columns.Id_SituacaoEmp_Mae, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_SituacaoEmp_Mae, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Naturalidade_Mae")> 
		Public Property Id_Naturalidade_Mae() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Mae)
            	' Null reads as 0. In the schema this column comes before Id_Naturalidade_Pai.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_Naturalidade_Mae, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_Naturalidade_MaeHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Mae).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Mae)
				If Not value Then
					SetColumnValue(Columns.Id_Naturalidade_Mae, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Naturalidade_Mae, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("Id_Naturalidade_Pai")> 
		Public Property Id_Naturalidade_Pai() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Pai)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_Naturalidade_Pai, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_Naturalidade_PaiHasValue() As Boolean
			Get 
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Pai).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Naturalidade_Pai)
				If Not value Then
					SetColumnValue(Columns.Id_Naturalidade_Pai, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_Naturalidade_Pai, 0)
				End If
			End Set
		End Property
		  
		''' <summary>
		''' Written to XML as "true" or "false".
		''' </summary>
		<XmlAttribute("Falecido_Pai")> 
		Public Property Falecido_Pai() As Boolean
			Get
				' A non-nullable column, read directly as a Boolean.
				Return GetColumnValue(Of Boolean)(Columns.Falecido_Pai)
			End Get
			Set(ByVal Value As Boolean)
				' Non-nullable, so the column always holds True or False after a Save.
				SetColumnValue(Columns.Falecido_Pai, Value)
			End Set
		End Property
		  
		<XmlAttribute("Falecido_Mae")> 
		Public Property Falecido_Mae() As Boolean
			Get
				' A non-nullable column, read directly as a Boolean.
				Return GetColumnValue(Of Boolean)(Columns.Falecido_Mae)
			End Get
			Set(ByVal Value As Boolean)
				' The same non-nullable flag rules as Falecido_Pai.
				SetColumnValue(Columns.Falecido_Mae, Value)
			End Set
		End Property
		  
		<XmlAttribute("SubsidioEntidade")> 
		Public Property SubsidioEntidade() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SubsidioEntidade)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				' Stores an Integer. The SubsidioNumero that follows is a String.
				SetColumnValue(Columns.SubsidioEntidade, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property SubsidioEntidadeHasValue() As Boolean
			Get 
				' True when SubsidioEntidade holds a number, 0 included.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.SubsidioEntidade).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.SubsidioEntidade)
				If Not value Then
					SetColumnValue(Columns.SubsidioEntidade, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.SubsidioEntidade, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("SubsidioNumero")> 
		Public Property SubsidioNumero() As String
			Get
				Return GetColumnValue(Of String)(Columns.SubsidioNumero)
			End Get
			Set(ByVal Value As String)
				' The 20-character schema limit is not checked here.
				SetColumnValue(Columns.SubsidioNumero, Value)
			End Set
		End Property
		  
		<XmlAttribute("Nib")> 
		Public Property Nib() As String
			Get
				Return GetColumnValue(Of String)(Columns.Nib)
			End Get
			Set(ByVal Value As String)
				' The 21-character schema limit is not checked here.
				SetColumnValue(Columns.Nib, Value)
			End Set
		End Property
		  
		<XmlAttribute("Email_Pai")> 
		Public Property Email_Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email_Pai)
			End Get
			Set(ByVal Value As String)
				' The 50-character schema limit is not checked here.
				SetColumnValue(Columns.Email_Pai, Value)
			End Set
		End Property
		  
		<XmlAttribute("Email_Mae")> 
		Public Property Email_Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.Email_Mae)
			End Get
			Set(ByVal Value As String)
				' The 50-character schema limit is not checked here.
				SetColumnValue(Columns.Email_Mae, Value)
			End Set
		End Property
		  
		<XmlAttribute("Telemovel_Pai")> 
		Public Property Telemovel_Pai() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel_Pai)
			End Get
			Set(ByVal Value As String)
				' The 15-character schema limit is not checked here.
				SetColumnValue(Columns.Telemovel_Pai, Value)
			End Set
		End Property
		  
		<XmlAttribute("Telemovel_Mae")> 
		Public Property Telemovel_Mae() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel_Mae)
			End Get
			Set(ByVal Value As String)
				' The 15-character schema limit is not checked here.
				SetColumnValue(Columns.Telemovel_Mae, Value)
			End Set
		End Property
		  
		<XmlAttribute("Id_TipoDocIdent")> 
		Public Property Id_TipoDocIdent() As Integer
			Get
				Dim returnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocIdent)
            	' Null reads as 0.
            	Return If(returnValue.HasValue, returnValue, 0)
			End Get
			Set(ByVal Value As Integer)
				SetColumnValue(Columns.Id_TipoDocIdent, Value)
			End Set
		End Property
		<XmlIgnore()> _
		Public Property Id_TipoDocIdentHasValue() As Boolean
			Get 
				' True when ID_TipoDocIdent holds a number, 0 included.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocIdent).HasValue
			End Get
			Set(value As Boolean)
				Dim oldValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_TipoDocIdent)
				If Not value Then
					SetColumnValue(Columns.Id_TipoDocIdent, Nothing)
				Else If value And Not oldValue.HasValue Then
					SetColumnValue(Columns.Id_TipoDocIdent, 0)
				End If
			End Set
		End Property
		  
		<XmlAttribute("NArquivoMorto")> 
		Public Property NArquivoMorto() As String
			Get
				Return GetColumnValue(Of String)(Columns.NArquivoMorto)
			End Get
			Set(ByVal Value As String)
				' The 20-character schema limit is not checked here.
				SetColumnValue(Columns.NArquivoMorto, Value)
			End Set
		End Property
		  
		<XmlAttribute("OutroDocIdent")> 
		Public Property OutroDocIdent() As String
			Get
				Return GetColumnValue(Of String)(Columns.OutroDocIdent)
			End Get
			Set(ByVal Value As String)
				' The 32-character schema limit is not checked here.
				SetColumnValue(Columns.OutroDocIdent, Value)
			End Set
		End Property
		  
		<XmlAttribute("NumCC_Adicional")> 
		Public Property NumCC_Adicional() As String
			Get
				' Returned as stored, with nothing substituted for null.
				Return GetColumnValue(Of String)(Columns.NumCC_Adicional)
			End Get
			Set(ByVal Value As String)
				' The 10-character schema limit, the narrowest text limit after Sexo, is not
				' checked here.
				SetColumnValue(Columns.NumCC_Adicional, Value)
			End Set
		End Property
		
#End Region
	
	
#Region "ActiveRecord Helpers"
		
		''' <summary>
		''' Builds a new record from 65 positional arguments, one per column in schema order, and
		''' saves it as a fresh row. Several neighbouring parameters share a type, such as the three
		''' TELEFONE strings or runs of Integers, so swapped arguments compile and land in the wrong
		''' columns.
		''' </summary>
		Public Shared Sub Insert(varNumero As Integer, varNome As String, varPai As String, varMae As String, varSexo As String, varNascimento As DateTime, varBi As Integer, varData_Bi As DateTime, varResidencia As String, varTELEFONE1 As String, varTELEFONE2 As String, varTELEFONE3 As String, varFax As String, varEmail As String, varDeslocado As Boolean, varTempo_Percurso As Integer, varN_Benef As String, varFotografia As Boolean, varId_Servico_Social As Integer, varId_Naturalidade As Integer, varId_Nacionalidade As Integer, varId_Codigo_Postal As Integer, varCodigo_Deficiencia As Integer, varCodigo_Transporte As Integer, varCodigo_Nivel_Pai As Integer, varCodigo_Nivel_Mae As Integer, varCodigo_Socio_Pai As Integer, varCodigo_Socio_Mae As Integer, varId_Utilizador As Integer, varId_Posto As Integer, varData_Alt As DateTime, varHora_Alt As DateTime, varId_GrupoCultural As Integer, varId_NaturalidadePais As Integer, varObserv As String, varId_Arquivo As Integer, varTelemovel As String, varCodigo_Prof_Pai As Integer, varCodigo_Prof_Mae As Integer, varPassaporte As String, varCedula As String, varNElementosAgregado As Integer, varNFiscal As Integer, varNFiscalPAI As Integer, varNFiscalMAE As Integer, varId_Nacionalidade_Pai As Integer, varId_Nacionalidade_Mae As Integer, varId_Freguesia_Residencia As Integer, varId_SituacaoEmp_Pai As Integer, varId_SituacaoEmp_Mae As Integer, varId_Naturalidade_Mae As Integer, varId_Naturalidade_Pai As Integer, varFalecido_Pai As Boolean, varFalecido_Mae As Boolean, varSubsidioEntidade As Integer, varSubsidioNumero As String, varNib As String, varEmail_Pai As String, varEmail_Mae As String, varTelemovel_Pai As String, varTelemovel_Mae As String, varId_TipoDocIdent As Integer, varNArquivoMorto As String, varOutroDocIdent As String, varNumCC_Adicional As String)
			' The parameterless constructor runs SetDefaults and marks the record new, so the Save
			' call at the end inserts a row.
			Dim item As Ident = New Ident()
			
			' Numero is the primary key and is not auto-incremented, so the caller must supply a
			' number not already used by another row.
			item.Numero = varNumero
				
			' Strings pass through unchanged. Nothing stores null, and no length is checked
			' against the schema limits here.
			item.Nome = varNome
				
			item.Pai = varPai
				
			item.Mae = varMae
				
			' Sexo is taken as a String, so callers pass a one-character string rather than a
			' Char.
			item.Sexo = varSexo
				
			' Nascimento is always written as a DateTime, so Insert cannot leave the birth date
			' null. Passing 1 January 1900 stores that date rather than null.
			item.Nascimento = varNascimento
				
			' Every nullable integer column is written from a non-nullable Integer, so Insert and
			' Update store 0 where a caller might expect null. Clearing a column requires the
			' matching HasValue property on a loaded record instead.
			item.Bi = varBi
				
			' Data_Bi, Data_Alt and Hora_Alt are written the same way as Nascimento, so Insert
			' cannot leave any of the four dates null.
			item.Data_Bi = varData_Bi
				
			item.Residencia = varResidencia
				
			item.TELEFONE1 = varTELEFONE1
				
			item.TELEFONE2 = varTELEFONE2
				
			item.TELEFONE3 = varTELEFONE3
				
			item.Fax = varFax
				
			item.Email = varEmail
				
			' The four Boolean flags are non-nullable, so the caller's True or False is always
			' stored and the database default of 0 is never relied on.
			item.Deslocado = varDeslocado
				
			' Passing 0 here stores the same value as this column's database default.
			item.Tempo_Percurso = varTempo_Percurso
				
			item.N_Benef = varN_Benef
				
			item.Fotografia = varFotografia
				
			item.Id_Servico_Social = varId_Servico_Social
				
			item.Id_Naturalidade = varId_Naturalidade
				
			item.Id_Nacionalidade = varId_Nacionalidade
				
			item.Id_Codigo_Postal = varId_Codigo_Postal
				
			item.Codigo_Deficiencia = varCodigo_Deficiencia
				
			item.Codigo_Transporte = varCodigo_Transporte
				
			item.Codigo_Nivel_Pai = varCodigo_Nivel_Pai
				
			item.Codigo_Nivel_Mae = varCodigo_Nivel_Mae
				
			item.Codigo_Socio_Pai = varCodigo_Socio_Pai
				
			item.Codigo_Socio_Mae = varCodigo_Socio_Mae
				
			' The caller's Integer goes in as given. Passing 0 stores a real 0, not null.
			item.Id_Utilizador = varId_Utilizador
				
			item.Id_Posto = varId_Posto
				
			' Data_Alt and Hora_Alt come only from the caller's arguments.
			item.Data_Alt = varData_Alt
				
			item.Hora_Alt = varHora_Alt
				
			item.Id_GrupoCultural = varId_GrupoCultural
				
			item.Id_NaturalidadePais = varId_NaturalidadePais
				
			item.Observ = varObserv
				
			item.Id_Arquivo = varId_Arquivo
				
			item.Telemovel = varTelemovel
				
			item.Codigo_Prof_Pai = varCodigo_Prof_Pai
				
			item.Codigo_Prof_Mae = varCodigo_Prof_Mae
				
			item.Passaporte = varPassaporte
				
			item.Cedula = varCedula
				
			' A household count of 0 is stored as 0, not null, so NElementosAgregadoHasValue reads
			' True afterwards.
			item.NElementosAgregado = varNElementosAgregado
				
			' The three NFiscal parameters are adjacent Integers, so a swap between them compiles
			' unnoticed.
			item.NFiscal = varNFiscal
				
			item.NFiscalPAI = varNFiscalPAI
				
			item.NFiscalMAE = varNFiscalMAE
				
			item.Id_Nacionalidade_Pai = varId_Nacionalidade_Pai
				
			item.Id_Nacionalidade_Mae = varId_Nacionalidade_Mae
				
			item.Id_Freguesia_Residencia = varId_Freguesia_Residencia
				
			item.Id_SituacaoEmp_Pai = varId_SituacaoEmp_Pai
				
			item.Id_SituacaoEmp_Mae = varId_SituacaoEmp_Mae
				
			' The Mae value is assigned before the Pai value here, following the schema order for
			' this pair.
			item.Id_Naturalidade_Mae = varId_Naturalidade_Mae
				
			item.Id_Naturalidade_Pai = varId_Naturalidade_Pai
				
			item.Falecido_Pai = varFalecido_Pai
				
			item.Falecido_Mae = varFalecido_Mae
				
			item.SubsidioEntidade = varSubsidioEntidade
				
			item.SubsidioNumero = varSubsidioNumero
				
			item.Nib = varNib
				
			item.Email_Pai = varEmail_Pai
				
			item.Email_Mae = varEmail_Mae
				
			item.Telemovel_Pai = varTelemovel_Pai
				
			item.Telemovel_Mae = varTelemovel_Mae
				
			item.Id_TipoDocIdent = varId_TipoDocIdent
				
			item.NArquivoMorto = varNArquivoMorto
				
			item.OutroDocIdent = varOutroDocIdent
				
			' The last of the 65 assignments. A new column needs a parameter and an assignment
			' here, and the same in Update.
			item.NumCC_Adicional = varNumCC_Adicional
				
		
		    ' The name passed to Save comes from the web request's user when code runs inside an
		    ' HTTP request, and from the current thread's principal otherwise. The same
		    ' value-from-context rule applies in Update below.
		    If System.Web.HttpContext.Current IsNot Nothing Then
		        ' This branch reads User.Identity.Name from the current request, so
		        ' HttpContext.Current.User has to be set when Insert runs inside a request.
		        item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		    Else
		        ' Outside a web request, the name is whatever principal the calling thread
		        ' carries.
		        item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		    End If

			
		End Sub
	
		''' <summary>
		''' Takes the same 65 arguments in the same order as Insert, and writes every one of them
		''' over the row keyed by varNumero.
		''' </summary>
		Public Shared Sub Update(varNumero As Integer, varNome As String, varPai As String, varMae As String, varSexo As String, varNascimento As DateTime, varBi As Integer, varData_Bi As DateTime, varResidencia As String, varTELEFONE1 As String, varTELEFONE2 As String, varTELEFONE3 As String, varFax As String, varEmail As String, varDeslocado As Boolean, varTempo_Percurso As Integer, varN_Benef As String, varFotografia As Boolean, varId_Servico_Social As Integer, varId_Naturalidade As Integer, varId_Nacionalidade As Integer, varId_Codigo_Postal As Integer, varCodigo_Deficiencia As Integer, varCodigo_Transporte As Integer, varCodigo_Nivel_Pai As Integer, varCodigo_Nivel_Mae As Integer, varCodigo_Socio_Pai As Integer, varCodigo_Socio_Mae As Integer, varId_Utilizador As Integer, varId_Posto As Integer, varData_Alt As DateTime, varHora_Alt As DateTime, varId_GrupoCultural As Integer, varId_NaturalidadePais As Integer, varObserv As String, varId_Arquivo As Integer, varTelemovel As String, varCodigo_Prof_Pai As Integer, varCodigo_Prof_Mae As Integer, varPassaporte As String, varCedula As String, varNElementosAgregado As Integer, varNFiscal As Integer, varNFiscalPAI As Integer, varNFiscalMAE As Integer, varId_Nacionalidade_Pai As Integer, varId_Nacionalidade_Mae As Integer, varId_Freguesia_Residencia As Integer, varId_SituacaoEmp_Pai As Integer, varId_SituacaoEmp_Mae As Integer, varId_Naturalidade_Mae As Integer, varId_Naturalidade_Pai As Integer, varFalecido_Pai As Boolean, varFalecido_Mae As Boolean, varSubsidioEntidade As Integer, varSubsidioNumero As String, varNib As String, varEmail_Pai As String, varEmail_Mae As String, varTelemovel_Pai As String, varTelemovel_Mae As String, varId_TipoDocIdent As Integer, varNArquivoMorto As String, varOutroDocIdent As String, varNumCC_Adicional As String)
			' The record is built fresh instead of being loaded from the database. Any column
			' value currently stored for this Numero is replaced by the corresponding argument,
			' never merged with it.
			Dim item As Ident = New Ident()
			
				' varNumero selects the row that is updated. Passing a different number updates a
				' different row rather than renumbering this one.
				item.Numero = varNumero
				
				item.Nome = varNome
				
				item.Pai = varPai
				
				item.Mae = varMae
				
				item.Sexo = varSexo
				
				' A birth date cannot be cleared to null through Update, because the DateTime
				' parameter always writes a value.
				item.Nascimento = varNascimento
				
				' A stored BI is replaced by the argument, so passing 0 writes 0 even when the row
				' held a real number.
				item.Bi = varBi
				
				item.Data_Bi = varData_Bi
				
				item.Residencia = varResidencia
				
				item.TELEFONE1 = varTELEFONE1
				
				item.TELEFONE2 = varTELEFONE2
				
				item.TELEFONE3 = varTELEFONE3
				
				item.Fax = varFax
				
				item.Email = varEmail
				
				' Both Boolean flags are rewritten from the arguments, so a caller that wants to
				' keep the stored value has to pass it back.
				item.Deslocado = varDeslocado
				
				item.Tempo_Percurso = varTempo_Percurso
				
				item.N_Benef = varN_Benef
				
				item.Fotografia = varFotografia
				
				item.Id_Servico_Social = varId_Servico_Social
				
				item.Id_Naturalidade = varId_Naturalidade
				
				item.Id_Nacionalidade = varId_Nacionalidade
				
				item.Id_Codigo_Postal = varId_Codigo_Postal
				
				item.Codigo_Deficiencia = varCodigo_Deficiencia
				
				item.Codigo_Transporte = varCodigo_Transporte
				
				item.Codigo_Nivel_Pai = varCodigo_Nivel_Pai
				
				item.Codigo_Nivel_Mae = varCodigo_Nivel_Mae
				
				item.Codigo_Socio_Pai = varCodigo_Socio_Pai
				
				item.Codigo_Socio_Mae = varCodigo_Socio_Mae
				
				' Id_Utilizador is overwritten too, so passing 0 replaces any stored id with 0.
				item.Id_Utilizador = varId_Utilizador
				
				item.Id_Posto = varId_Posto
				
				' Data_Alt and Hora_Alt are overwritten with the arguments, so a caller that
				' passes back the values it read keeps them unchanged.
				item.Data_Alt = varData_Alt
				
				item.Hora_Alt = varHora_Alt
				
				item.Id_GrupoCultural = varId_GrupoCultural
				
				item.Id_NaturalidadePais = varId_NaturalidadePais
				
				item.Observ = varObserv
				
				item.Id_Arquivo = varId_Arquivo
				
				item.Telemovel = varTelemovel
				
				item.Codigo_Prof_Pai = varCodigo_Prof_Pai
				
				item.Codigo_Prof_Mae = varCodigo_Prof_Mae
				
				item.Passaporte = varPassaporte
				
				item.Cedula = varCedula
				
				' An unknown household size stored as null becomes 0 after Update, unless the
				' caller clears it afterwards through NElementosAgregadoHasValue on a loaded
				' record.
				item.NElementosAgregado = varNElementosAgregado
				
				item.NFiscal = varNFiscal
				
				item.NFiscalPAI = varNFiscalPAI
				
				item.NFiscalMAE = varNFiscalMAE
				
				item.Id_Nacionalidade_Pai = varId_Nacionalidade_Pai
				
				item.Id_Nacionalidade_Mae = varId_Nacionalidade_Mae
				
				item.Id_Freguesia_Residencia = varId_Freguesia_Residencia
				
				item.Id_SituacaoEmp_Pai = varId_SituacaoEmp_Pai
				
				item.Id_SituacaoEmp_Mae = varId_SituacaoEmp_Mae
				
				item.Id_Naturalidade_Mae = varId_Naturalidade_Mae
				
				item.Id_Naturalidade_Pai = varId_Naturalidade_Pai
				
				item.Falecido_Pai = varFalecido_Pai
				
				item.Falecido_Mae = varFalecido_Mae
				
				item.SubsidioEntidade = varSubsidioEntidade
				
				item.SubsidioNumero = varSubsidioNumero
				
				item.Nib = varNib
				
				item.Email_Pai = varEmail_Pai
				
				item.Email_Mae = varEmail_Mae
				
				item.Telemovel_Pai = varTelemovel_Pai
				
				item.Telemovel_Mae = varTelemovel_Mae
				
				item.Id_TipoDocIdent = varId_TipoDocIdent
				
				item.NArquivoMorto = varNArquivoMorto
				
				item.OutroDocIdent = varOutroDocIdent
				
				' The last column assignment, matching the final Insert assignment and the final
				' schema block.
				item.NumCC_Adicional = varNumCC_Adicional
				
			' Setting IsNew to False makes Save issue an update instead of an insert. Nothing is
			' loaded first, so the update is keyed on varNumero, and all 65 columns are
			' overwritten with the arguments, including ones the caller did not mean to change. A
			' row with that Numero has to exist already.
			item.IsNew = false
			
		    If System.Web.HttpContext.Current IsNot Nothing Then
		        ' The same user-name source as in Insert. IsNew is already False at this point, so
		        ' either branch saves as an update.
		        item.Save(System.Web.HttpContext.Current.User.Identity.Name)
		    Else
		        item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
		    End If

		End Sub
	
#End Region

#Region "Typed Columns"
		
		''' <summary>
		''' The index here must match the Columns.Add order in GetTableSchema, as described for the
		''' accessors below.
		''' </summary>
		Public Shared ReadOnly Property NumeroColumn() As TableSchema.TableColumn
			Get
				' Each typed column accessor fetches by position in Schema.Columns, and that
				' position comes only from the order of the Columns.Add calls in GetTableSchema.
				' Index 0 is Numero because its block is added first. Index 64 is NumCC_Adicional,
				' the 65th and last block. Inserting, removing or moving a block shifts every
				' accessor after it onto the wrong column without any error, so the indices here
				' must be renumbered in the same change.
				Return Schema.Columns(0)
			End Get
		End Property
		
		''' <summary>
		''' Index 1 is the second block added in GetTableSchema, Nome.
		''' </summary>
		Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
			Get
				' Returns the Nome column description, with its 100-character limit.
				Return Schema.Columns(1)
			End Get
		End Property
		
		Public Shared ReadOnly Property PaiColumn() As TableSchema.TableColumn
			Get
				' Index 2, Pai, with a width of 50.
				Return Schema.Columns(2)
			End Get
		End Property
		
		Public Shared ReadOnly Property MaeColumn() As TableSchema.TableColumn
			Get
				' Index 3, Mae, with a width of 50.
				Return Schema.Columns(3)
			End Get
		End Property
		
		Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
			Get
				' Index 4, Sexo, the one-character column.
				Return Schema.Columns(4)
			End Get
		End Property
		
		Public Shared ReadOnly Property NascimentoColumn() As TableSchema.TableColumn
			Get
				' Index 5, Nascimento, the first DateTime column.
				Return Schema.Columns(5)
			End Get
		End Property
		
		Public Shared ReadOnly Property BiColumn() As TableSchema.TableColumn
			Get
				' Index 6, Bi, the first nullable Int32 column.
				Return Schema.Columns(6)
			End Get
		End Property
		
		Public Shared ReadOnly Property Data_BiColumn() As TableSchema.TableColumn
			Get
				' Index 7, Data_Bi.
				Return Schema.Columns(7)
			End Get
		End Property
		
		Public Shared ReadOnly Property ResidenciaColumn() As TableSchema.TableColumn
			Get
				' Index 8, Residencia, with a width of 255.
				Return Schema.Columns(8)
			End Get
		End Property
		
		Public Shared ReadOnly Property TELEFONE1Column() As TableSchema.TableColumn
			Get
				' Index 9, TELEFONE1, with a width of 20.
				Return Schema.Columns(9)
			End Get
		End Property
		
		Public Shared ReadOnly Property TELEFONE2Column() As TableSchema.TableColumn
			Get
				' Index 10, TELEFONE2, with a width of 15.
				Return Schema.Columns(10)
			End Get
		End Property
		
		Public Shared ReadOnly Property TELEFONE3Column() As TableSchema.TableColumn
			Get
				' Index 11, TELEFONE3.
				Return Schema.Columns(11)
			End Get
		End Property
		
		Public Shared ReadOnly Property FaxColumn() As TableSchema.TableColumn
			Get
				' Index 12, Fax.
				Return Schema.Columns(12)
			End Get
		End Property
		
		Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
			Get
				' Index 13, Email.
				Return Schema.Columns(13)
			End Get
		End Property
		
		Public Shared ReadOnly Property DeslocadoColumn() As TableSchema.TableColumn
			Get
				' Index 14, Deslocado, the first Boolean column.
				Return Schema.Columns(14)
			End Get
		End Property
		
		Public Shared ReadOnly Property Tempo_PercursoColumn() As TableSchema.TableColumn
			Get
				' Index 15, Tempo_Percurso, the first Int32 column with a default.
				Return Schema.Columns(15)
			End Get
		End Property
		
		Public Shared ReadOnly Property N_BenefColumn() As TableSchema.TableColumn
			Get
				' Index 16, N_Benef.
				Return Schema.Columns(16)
			End Get
		End Property
		
		Public Shared ReadOnly Property FotografiaColumn() As TableSchema.TableColumn
			Get
				' Index 17, Fotografia.
				Return Schema.Columns(17)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_Servico_SocialColumn() As TableSchema.TableColumn
			Get
				' Index 18, Id_Servico_Social.
				Return Schema.Columns(18)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_NaturalidadeColumn() As TableSchema.TableColumn
			Get
				' Index 19, Id_Naturalidade.
				Return Schema.Columns(19)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_NacionalidadeColumn() As TableSchema.TableColumn
			Get
				' Index 20, Id_Nacionalidade.
				Return Schema.Columns(20)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_Codigo_PostalColumn() As TableSchema.TableColumn
			Get
				' Index 21, Id_Codigo_Postal.
				Return Schema.Columns(21)
			End Get
		End Property
		
		Public Shared ReadOnly Property Codigo_DeficienciaColumn() As TableSchema.TableColumn
			Get
				' Index 22, Codigo_Deficiencia.
				Return Schema.Columns(22)
			End Get
		End Property
		
		Public Shared ReadOnly Property Codigo_TransporteColumn() As TableSchema.TableColumn
			Get
				' Index 23, Codigo_Transporte.
				Return Schema.Columns(23)
			End Get
		End Property
		
		Public Shared ReadOnly Property Codigo_Nivel_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 24, Codigo_Nivel_Pai.
				Return Schema.Columns(24)
			End Get
		End Property
		
		Public Shared ReadOnly Property Codigo_Nivel_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 25, Codigo_Nivel_Mae.
				Return Schema.Columns(25)
			End Get
		End Property
		
		Public Shared ReadOnly Property Codigo_Socio_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 26, Codigo_Socio_Pai.
				Return Schema.Columns(26)
			End Get
		End Property
		
		Public Shared ReadOnly Property Codigo_Socio_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 27, Codigo_Socio_Mae.
				Return Schema.Columns(27)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_UtilizadorColumn() As TableSchema.TableColumn
			Get
				' Index 28, Id_Utilizador.
				Return Schema.Columns(28)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_PostoColumn() As TableSchema.TableColumn
			Get
				' Index 29, Id_Posto.
				Return Schema.Columns(29)
			End Get
		End Property
		
		Public Shared ReadOnly Property Data_AltColumn() As TableSchema.TableColumn
			Get
				' Index 30, Data_Alt.
				Return Schema.Columns(30)
			End Get
		End Property
		
		Public Shared ReadOnly Property Hora_AltColumn() As TableSchema.TableColumn
			Get
				' Index 31, Hora_Alt.
				Return Schema.Columns(31)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_GrupoCulturalColumn() As TableSchema.TableColumn
			Get
				' Index 32, Id_GrupoCultural.
				Return Schema.Columns(32)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_NaturalidadePaisColumn() As TableSchema.TableColumn
			Get
				' Index 33, Id_NaturalidadePais.
				Return Schema.Columns(33)
			End Get
		End Property
		
		Public Shared ReadOnly Property ObservColumn() As TableSchema.TableColumn
			Get
				' Index 34, Observ, with a width of 255.
				Return Schema.Columns(34)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_ArquivoColumn() As TableSchema.TableColumn
			Get
				' Index 35, Id_Arquivo.
				Return Schema.Columns(35)
			End Get
		End Property
		
		Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
			Get
				' Index 36, Telemovel.
				Return Schema.Columns(36)
			End Get
		End Property
		
		Public Shared ReadOnly Property Codigo_Prof_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 37, Codigo_Prof_Pai.
				Return Schema.Columns(37)
			End Get
		End Property
		
		Public Shared ReadOnly Property Codigo_Prof_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 38, Codigo_Prof_Mae.
				Return Schema.Columns(38)
			End Get
		End Property
		
		Public Shared ReadOnly Property PassaporteColumn() As TableSchema.TableColumn
			Get
				' Index 39, Passaporte.
				Return Schema.Columns(39)
			End Get
		End Property
		
		Public Shared ReadOnly Property CedulaColumn() As TableSchema.TableColumn
			Get
				' Index 40, Cedula.
				Return Schema.Columns(40)
			End Get
		End Property
		
		Public Shared ReadOnly Property NElementosAgregadoColumn() As TableSchema.TableColumn
			Get
				' Index 41, NElementosAgregado.
				Return Schema.Columns(41)
			End Get
		End Property
		
		Public Shared ReadOnly Property NFiscalColumn() As TableSchema.TableColumn
			Get
				' Index 42, NFiscal.
				Return Schema.Columns(42)
			End Get
		End Property
		
		Public Shared ReadOnly Property NFiscalPAIColumn() As TableSchema.TableColumn
			Get
				' Index 43, NFiscalPAI.
				Return Schema.Columns(43)
			End Get
		End Property
		
		Public Shared ReadOnly Property NFiscalMAEColumn() As TableSchema.TableColumn
			Get
				' Index 44, NFiscalMAE.
				Return Schema.Columns(44)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_Nacionalidade_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 45, Id_Nacionalidade_Pai.
				Return Schema.Columns(45)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_Nacionalidade_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 46, Id_Nacionalidade_Mae.
				Return Schema.Columns(46)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_Freguesia_ResidenciaColumn() As TableSchema.TableColumn
			Get
				' Index 47, Id_Freguesia_Residencia.
				Return Schema.Columns(47)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_SituacaoEmp_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 48, Id_SituacaoEmp_Pai.
				Return Schema.Columns(48)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_SituacaoEmp_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 49, Id_SituacaoEmp_Mae.
				Return Schema.Columns(49)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_Naturalidade_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 50 holds the Mae column because Mae is added before Pai in this pair.
				' Swapping the two blocks would swap what this accessor and the next one return.
				Return Schema.Columns(50)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_Naturalidade_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 51 holds the Pai column, the second of this reversed pair.
				Return Schema.Columns(51)
			End Get
		End Property
		
		Public Shared ReadOnly Property Falecido_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 52, Falecido_Pai.
				Return Schema.Columns(52)
			End Get
		End Property
		
		Public Shared ReadOnly Property Falecido_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 53, Falecido_Mae, the last Boolean column.
				Return Schema.Columns(53)
			End Get
		End Property
		
		Public Shared ReadOnly Property SubsidioEntidadeColumn() As TableSchema.TableColumn
			Get
				' Index 54, SubsidioEntidade.
				Return Schema.Columns(54)
			End Get
		End Property
		
		Public Shared ReadOnly Property SubsidioNumeroColumn() As TableSchema.TableColumn
			Get
				' Index 55, SubsidioNumero.
				Return Schema.Columns(55)
			End Get
		End Property
		
		Public Shared ReadOnly Property NibColumn() As TableSchema.TableColumn
			Get
				' Index 56, Nib, with a width of 21.
				Return Schema.Columns(56)
			End Get
		End Property
		
		Public Shared ReadOnly Property Email_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 57, Email_Pai.
				Return Schema.Columns(57)
			End Get
		End Property
		
		Public Shared ReadOnly Property Email_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 58, Email_Mae.
				Return Schema.Columns(58)
			End Get
		End Property
		
		Public Shared ReadOnly Property Telemovel_PaiColumn() As TableSchema.TableColumn
			Get
				' Index 59, Telemovel_Pai.
				Return Schema.Columns(59)
			End Get
		End Property
		
		Public Shared ReadOnly Property Telemovel_MaeColumn() As TableSchema.TableColumn
			Get
				' Index 60, Telemovel_Mae.
				Return Schema.Columns(60)
			End Get
		End Property
		
		Public Shared ReadOnly Property Id_TipoDocIdentColumn() As TableSchema.TableColumn
			Get
				' Index 61, Id_TipoDocIdent, the last Int32 column.
				Return Schema.Columns(61)
			End Get
		End Property
		
		Public Shared ReadOnly Property NArquivoMortoColumn() As TableSchema.TableColumn
			Get
				' Index 62, NArquivoMorto.
				Return Schema.Columns(62)
			End Get
		End Property
		
		Public Shared ReadOnly Property OutroDocIdentColumn() As TableSchema.TableColumn
			Get
				' Index 63, OutroDocIdent, with a width of 32.
				Return Schema.Columns(63)
			End Get
		End Property
		
		Public Shared ReadOnly Property NumCC_AdicionalColumn() As TableSchema.TableColumn
			Get
				' Index 64, the final column.
				Return Schema.Columns(64)
			End Get
		End Property
		
#End Region
	
#Region "Columns Struct"
	''' <summary>
	''' These strings are the actual database column names with the database's own casing, and they
	''' differ in case from the property names. For example, Numero maps to "NUMERO" and
	''' Codigo_Deficiencia maps to "Codigo_deficiencia". The schema, the property accessors and
	''' LoadByParam all look columns up by these strings, so changing one renames the column for
	''' every one of them.
	''' </summary>
	Public Structure Columns
		
		 ''' <summary>
		 ''' A Visual Basic Structure must declare at least one instance member, and all the column
		 ''' names below are Shared. This field satisfies that rule and is not otherwise read.
		 ''' </summary>
		 Dim x As Integer 
		''' <summary>
		''' The primary key's database name is upper case, while Nome just below keeps mixed case.
		''' Each string matches the database as it stands.
		''' </summary>
		Public Shared Numero As String = "NUMERO"
        ''' <summary>
        ''' "Nome" keeps mixed case, while the neighbouring names are all upper case. These are
        ''' Shared fields, so GetTableSchema copies each string into ColumnName once, when the
        ''' schema is built.
        ''' </summary>
        Public Shared Nome As String = "Nome"
        ''' <summary>
        ''' Upper case, unlike the Pai suffix in names such as Codigo_Nivel_Pai further down.
        ''' </summary>
        Public Shared Pai As String = "PAI"
        Public Shared Mae As String = "MAE"
        Public Shared Sexo As String = "SEXO"
        ''' <summary>
        ''' Upper case. Columns.Nascimento is the string to pass as columnName to the loading
        ''' constructor for this column.
        ''' </summary>
        Public Shared Nascimento As String = "NASCIMENTO"
        Public Shared Bi As String = "BI"
        ''' <summary>
        ''' Upper case with an underscore, matching the Data_Bi property except for case.
        ''' </summary>
        Public Shared Data_Bi As String = "DATA_BI"
        Public Shared Residencia As String = "RESIDENCIA"
        ''' <summary>
        ''' Identical to its property name, as are TELEFONE2 and TELEFONE3.
        ''' </summary>
        Public Shared TELEFONE1 As String = "TELEFONE1"
        Public Shared TELEFONE2 As String = "TELEFONE2"
        Public Shared TELEFONE3 As String = "TELEFONE3"
        Public Shared Fax As String = "FAX"
        Public Shared Email As String = "EMAIL"
        ''' <summary>
        ''' From here most names switch to mixed case, though N_BENEF and FOTOGRAFIA below are upper
        ''' case again.
        ''' </summary>
        Public Shared Deslocado As String = "Deslocado"
        Public Shared Tempo_Percurso As String = "Tempo_Percurso"
        ''' <summary>
        ''' Upper case, while the property is N_Benef.
        ''' </summary>
        Public Shared N_Benef As String = "N_BENEF"
        Public Shared Fotografia As String = "FOTOGRAFIA"
        ''' <summary>
        ''' The prefix is "ID_" in upper case, while the property names use "Id_". Every Id_ entry
        ''' below follows this pattern.
        ''' </summary>
        Public Shared Id_Servico_Social As String = "ID_Servico_Social"
        Public Shared Id_Naturalidade As String = "ID_Naturalidade"
        Public Shared Id_Nacionalidade As String = "ID_Nacionalidade"
        Public Shared Id_Codigo_Postal As String = "ID_Codigo_Postal"
        ''' <summary>
        ''' The lower-case "d" makes this differ from the property name Codigo_Deficiencia by more
        ''' than the Id_ pattern.
        ''' </summary>
        Public Shared Codigo_Deficiencia As String = "Codigo_deficiencia"
        ''' <summary>
        ''' A lower-case "t", unlike the property Codigo_Transporte.
        ''' </summary>
        Public Shared Codigo_Transporte As String = "Codigo_transporte"
        Public Shared Codigo_Nivel_Pai As String = "Codigo_Nivel_Pai"
        Public Shared Codigo_Nivel_Mae As String = "Codigo_Nivel_Mae"
        Public Shared Codigo_Socio_Pai As String = "Codigo_Socio_Pai"
        Public Shared Codigo_Socio_Mae As String = "Codigo_Socio_Mae"
        Public Shared Id_Utilizador As String = "ID_Utilizador"
        Public Shared Id_Posto As String = "ID_Posto"
        ''' <summary>
        ''' Identical to the property name, as are Hora_Alt and most of the names that follow
        ''' without an ID_ prefix.
        ''' </summary>
        Public Shared Data_Alt As String = "Data_Alt"
        Public Shared Hora_Alt As String = "Hora_Alt"
        Public Shared Id_GrupoCultural As String = "ID_GrupoCultural"
        Public Shared Id_NaturalidadePais As String = "ID_NaturalidadePais"
        ''' <summary>
        ''' Identical to its property name.
        ''' </summary>
        Public Shared Observ As String = "Observ"
        Public Shared Id_Arquivo As String = "ID_Arquivo"
        Public Shared Telemovel As String = "Telemovel"
        Public Shared Codigo_Prof_Pai As String = "Codigo_Prof_Pai"
        Public Shared Codigo_Prof_Mae As String = "Codigo_Prof_Mae"
        Public Shared Passaporte As String = "Passaporte"
        Public Shared Cedula As String = "Cedula"
        Public Shared NElementosAgregado As String = "NElementosAgregado"
        ''' <summary>
        ''' Identical to its property name, including the upper-case PAI and MAE endings on the next
        ''' two.
        ''' </summary>
        Public Shared NFiscal As String = "NFiscal"
        Public Shared NFiscalPAI As String = "NFiscalPAI"
        Public Shared NFiscalMAE As String = "NFiscalMAE"
        Public Shared Id_Nacionalidade_Pai As String = "ID_Nacionalidade_Pai"
        Public Shared Id_Nacionalidade_Mae As String = "ID_Nacionalidade_Mae"
        Public Shared Id_Freguesia_Residencia As String = "ID_Freguesia_Residencia"
        Public Shared Id_SituacaoEmp_Pai As String = "ID_SituacaoEmp_Pai"
        Public Shared Id_SituacaoEmp_Mae As String = "ID_SituacaoEmp_Mae"
        ''' <summary>
        ''' The Mae entry comes before the Pai entry here, matching the schema order for this pair.
        ''' </summary>
        Public Shared Id_Naturalidade_Mae As String = "ID_Naturalidade_Mae"
        Public Shared Id_Naturalidade_Pai As String = "ID_Naturalidade_Pai"
        Public Shared Falecido_Pai As String = "Falecido_Pai"
        Public Shared Falecido_Mae As String = "Falecido_Mae"
        Public Shared SubsidioEntidade As String = "SubsidioEntidade"
        Public Shared SubsidioNumero As String = "SubsidioNumero"
        ''' <summary>
        ''' Upper case "NIB", while the property is Nib.
        ''' </summary>
        Public Shared Nib As String = "NIB"
        ''' <summary>
        ''' "EMAIL" is upper case and the suffix is mixed case, the same as in EMAIL_Mae.
        ''' </summary>
        Public Shared Email_Pai As String = "EMAIL_Pai"
        Public Shared Email_Mae As String = "EMAIL_Mae"
        Public Shared Telemovel_Pai As String = "Telemovel_Pai"
        Public Shared Telemovel_Mae As String = "Telemovel_Mae"
        Public Shared Id_TipoDocIdent As String = "ID_TipoDocIdent"
        Public Shared NArquivoMorto As String = "NArquivoMorto"
        Public Shared OutroDocIdent As String = "OutroDocIdent"
        ''' <summary>
        ''' The last name. A new column needs an entry here, a schema block, a property, an accessor
        ''' index and Insert and Update parameters.
        ''' </summary>
        Public Shared NumCC_Adicional As String = "NumCC_Adicional"
		
	End Structure
#End Region
	
End Class

End Namespace
