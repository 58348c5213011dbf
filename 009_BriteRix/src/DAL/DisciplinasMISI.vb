' Maps rows of the D_DisciplinasMISI table to typed objects on SubSonic's ActiveRecord base, so
' callers can create, load, read, change and save rows without writing SQL. GetTableSchema builds
' the column layout once into a shared TableSchema.Table. Every constructor, the Schema property,
' CreateQuery and the indexed column accessors go through that layout, so it must exist before any
' load or query. Typed properties read and write column values by the names held in the Columns
' structure. The integer and date properties turn database nulls into fixed values and have
' HasValue companions that tell null apart. The shared Insert and Update methods fill a fresh
' object from a flat argument list and save it under the current web or thread user name.
Option Strict On
Option Explicit On

Imports System
Imports SubSonic
Imports SubSonic.Utilities
Imports System.Data
Imports System.Web
Imports System.Xml.Serialization

Namespace DAL

	''' <summary>
	''' ActiveRecord class which wraps the D_DisciplinasMISI table.
	''' </summary>
	<Serializable()> _
	Public Class DisciplinasMISI
		Inherits ActiveRecord(Of DisciplinasMISI)
		#Region ".ctors and Default Settings"
		
		''' <summary>
		''' Creates an unsaved row. The shared schema is built first, then the base class defaults
		''' are applied through InitSetDefaults. MarkNew comes last, so the object is flagged as a
		''' new row and a later Save inserts it; Insert below depends on this.
		''' </summary>
		Public Sub New()
		
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		
		End Sub
		
		
		''' <summary>
		''' Same steps as the parameterless constructor, except that InitSetDefaults is never
		''' called. When useDatabaseDefaults is True, the base class ForceDefaults is applied
		''' instead. When it is False, no defaults are applied here at all, and the object is only
		''' marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
		
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		
		End Sub
    
		''' <summary>
		''' Gives the constructors one shared call point for the base class SetDefaults, so the
		''' default step can be changed in one place.
		''' </summary>
		Private Sub InitSetDefaults()
		
		    SetDefaults()
		
		End Sub
	
	
		''' <summary>
		''' Loads an existing row by its primary key value. MarkNew is not called, so after loading,
		''' the object's new or loaded state is whatever LoadByKey leaves behind.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
		
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
			
		End Sub
		
		''' <summary>
		''' Loads a row where columnName equals columnValue. columnName must be a database column
		''' name, which can differ from the property name: the Cef property's column is named "CEF",
		''' so pass Columns.Cef rather than a literal spelled like the property.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
		
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName,columnValue)
			
		End Sub
		
		''' <summary>
		''' Shared and protected so that both the constructors and the Schema property can make sure
		''' the table layout exists before they use it; it only forwards to GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
		
		#End Region
		
		#Region "Schema and Query Accessor"
		
		''' <summary>
		''' Builds the schema lazily on first access. Because of this, shared members such as
		''' CreateQuery and the ...Column accessors work even when no instance has been constructed
		''' yet.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' BaseSchema is the shared field that GetTableSchema fills, so it is Nothing only
				' before the first build.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property
		
		''' <summary>
		''' Builds the column list for D_DisciplinasMISI and publishes it both as BaseSchema and to
		''' the SubSonicProvider. Column order here is a contract: the ...Column accessors below
		''' fetch columns by index, so inserting, removing or reordering an Add shifts every later
		''' index and makes those accessors return the wrong column.
		''' </summary>
		Private Shared Sub GetTableSchema()
			
				' Once the schema exists, nothing is rebuilt, so repeated constructor calls cost
				' only this check.
				If (Not IsSchemaInitialized) Then
				'Schema declaration
				Dim schema As TableSchema.Table = New TableSchema.Table("D_DisciplinasMISI", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				' The collection starts empty. Each block below creates one column bound to this
				' schema and appends it in table order, from index 0 to index 29.
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"
				' Primary key column: Int32, auto-increment and not nullable, so the database
				' assigns its value. It is the only column in this table that is not nullable.
				Dim colvarPkDisciplinasMISI As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarPkDisciplinasMISI.ColumnName = "PK_DisciplinasMISI"
				colvarPkDisciplinasMISI.DataType = DbType.Int32
				' MaxLength 0 is used for fixed-size types such as Int32 and DateTime, where no
				' character limit applies.
				colvarPkDisciplinasMISI.MaxLength = 0
				colvarPkDisciplinasMISI.AutoIncrement = True
				colvarPkDisciplinasMISI.IsNullable = False
				colvarPkDisciplinasMISI.IsPrimaryKey = True
				colvarPkDisciplinasMISI.IsForeignKey = False
				colvarPkDisciplinasMISI.IsReadOnly = False
				
				schema.Columns.Add(colvarPkDisciplinasMISI)
				
				' CodDisc is a nullable Int32. The CodDisc property reads null as 0, so use
				' CodDiscHasValue to learn whether a value is actually stored.
				Dim colvarCodDisc As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarCodDisc.ColumnName = "CodDisc"
				colvarCodDisc.DataType = DbType.Int32
				colvarCodDisc.MaxLength = 0
				colvarCodDisc.AutoIncrement = False
				colvarCodDisc.IsNullable = True
				colvarCodDisc.IsPrimaryKey = False
				colvarCodDisc.IsForeignKey = False
				colvarCodDisc.IsReadOnly = False
				
				schema.Columns.Add(colvarCodDisc)
				
				' String columns are AnsiString, that is non-Unicode text. Each has a MaxLength of
				' 255, 50 or 10 characters; Disciplina allows 255.
				Dim colvarDisciplina As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarDisciplina.ColumnName = "Disciplina"
				colvarDisciplina.DataType = DbType.AnsiString
				colvarDisciplina.MaxLength = 255
				colvarDisciplina.AutoIncrement = False
				colvarDisciplina.IsNullable = True
				colvarDisciplina.IsPrimaryKey = False
				colvarDisciplina.IsForeignKey = False
				colvarDisciplina.IsReadOnly = False
				
				schema.Columns.Add(colvarDisciplina)
				
				' TemParametro is text of up to 50 characters, not a Boolean, so its property
				' exposes the raw string.
				Dim colvarTemParametro As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarTemParametro.ColumnName = "TemParametro"
				colvarTemParametro.DataType = DbType.AnsiString
				colvarTemParametro.MaxLength = 50
				colvarTemParametro.AutoIncrement = False
				colvarTemParametro.IsNullable = True
				colvarTemParametro.IsPrimaryKey = False
				colvarTemParametro.IsForeignKey = False
				colvarTemParametro.IsReadOnly = False
				
				schema.Columns.Add(colvarTemParametro)
				
				' Observacoes is the other 255-character text column, alongside Disciplina.
				Dim colvarObservacoes As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.AnsiString
				colvarObservacoes.MaxLength = 255
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				
				schema.Columns.Add(colvarObservacoes)
				
				' From PreEscolar through CET, every string column is AnsiString with MaxLength
				' 10, so longer values do not fit these columns.
				Dim colvarPreEscolar As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarPreEscolar.ColumnName = "PreEscolar"
				colvarPreEscolar.DataType = DbType.AnsiString
				colvarPreEscolar.MaxLength = 10
				colvarPreEscolar.AutoIncrement = False
				colvarPreEscolar.IsNullable = True
				colvarPreEscolar.IsPrimaryKey = False
				colvarPreEscolar.IsForeignKey = False
				colvarPreEscolar.IsReadOnly = False
				
				schema.Columns.Add(colvarPreEscolar)
				
				' The six BasReg and BasRec columns are added in the order Reg1C, Reg2C, Reg3C,
				' Rec1C, Rec2C, Rec3C, which fixes their indexes at 6 through 11.
				Dim colvarBasReg1C As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarBasReg1C.ColumnName = "BasReg1C"
				colvarBasReg1C.DataType = DbType.AnsiString
				colvarBasReg1C.MaxLength = 10
				colvarBasReg1C.AutoIncrement = False
				colvarBasReg1C.IsNullable = True
				colvarBasReg1C.IsPrimaryKey = False
				colvarBasReg1C.IsForeignKey = False
				colvarBasReg1C.IsReadOnly = False
				
				schema.Columns.Add(colvarBasReg1C)
				
				Dim colvarBasReg2C As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarBasReg2C.ColumnName = "BasReg2C"
				colvarBasReg2C.DataType = DbType.AnsiString
				colvarBasReg2C.MaxLength = 10
				colvarBasReg2C.AutoIncrement = False
				colvarBasReg2C.IsNullable = True
				colvarBasReg2C.IsPrimaryKey = False
				colvarBasReg2C.IsForeignKey = False
				colvarBasReg2C.IsReadOnly = False
				
				schema.Columns.Add(colvarBasReg2C)
				
				Dim colvarBasReg3C As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarBasReg3C.ColumnName = "BasReg3C"
				colvarBasReg3C.DataType = DbType.AnsiString
				colvarBasReg3C.MaxLength = 10
				colvarBasReg3C.AutoIncrement = False
				colvarBasReg3C.IsNullable = True
				colvarBasReg3C.IsPrimaryKey = False
				colvarBasReg3C.IsForeignKey = False
				colvarBasReg3C.IsReadOnly = False
				
				schema.Columns.Add(colvarBasReg3C)
				
				Dim colvarBasRec1C As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarBasRec1C.ColumnName = "BasRec1C"
				colvarBasRec1C.DataType = DbType.AnsiString
				colvarBasRec1C.MaxLength = 10
				colvarBasRec1C.AutoIncrement = False
				colvarBasRec1C.IsNullable = True
				colvarBasRec1C.IsPrimaryKey = False
				colvarBasRec1C.IsForeignKey = False
				colvarBasRec1C.IsReadOnly = False
				
				schema.Columns.Add(colvarBasRec1C)
				
				Dim colvarBasRec2C As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarBasRec2C.ColumnName = "BasRec2C"
				colvarBasRec2C.DataType = DbType.AnsiString
				colvarBasRec2C.MaxLength = 10
				colvarBasRec2C.AutoIncrement = False
				colvarBasRec2C.IsNullable = True
				colvarBasRec2C.IsPrimaryKey = False
				colvarBasRec2C.IsForeignKey = False
				colvarBasRec2C.IsReadOnly = False
				
				schema.Columns.Add(colvarBasRec2C)
				
				Dim colvarBasRec3C As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarBasRec3C.ColumnName = "BasRec3C"
				colvarBasRec3C.DataType = DbType.AnsiString
				colvarBasRec3C.MaxLength = 10
				colvarBasRec3C.AutoIncrement = False
				colvarBasRec3C.IsNullable = True
				colvarBasRec3C.IsPrimaryKey = False
				colvarBasRec3C.IsForeignKey = False
				colvarBasRec3C.IsReadOnly = False
				
				schema.Columns.Add(colvarBasRec3C)
				
				' The Sec_ columns take indexes 12 through 20, in the order added here.
				Dim colvarSec_Regular_CursosGeral As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_Regular_CursosGeral.ColumnName = "Sec_Regular_CursosGeral"
				colvarSec_Regular_CursosGeral.DataType = DbType.AnsiString
				colvarSec_Regular_CursosGeral.MaxLength = 10
				colvarSec_Regular_CursosGeral.AutoIncrement = False
				colvarSec_Regular_CursosGeral.IsNullable = True
				colvarSec_Regular_CursosGeral.IsPrimaryKey = False
				colvarSec_Regular_CursosGeral.IsForeignKey = False
				colvarSec_Regular_CursosGeral.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_Regular_CursosGeral)
				
				Dim colvarSec_Regular_CursosCH As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_Regular_CursosCH.ColumnName = "Sec_Regular_CursosCH"
				colvarSec_Regular_CursosCH.DataType = DbType.AnsiString
				colvarSec_Regular_CursosCH.MaxLength = 10
				colvarSec_Regular_CursosCH.AutoIncrement = False
				colvarSec_Regular_CursosCH.IsNullable = True
				colvarSec_Regular_CursosCH.IsPrimaryKey = False
				colvarSec_Regular_CursosCH.IsForeignKey = False
				colvarSec_Regular_CursosCH.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_Regular_CursosCH)
				
				Dim colvarSec_Regular_CursosTecnologicos As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_Regular_CursosTecnologicos.ColumnName = "Sec_Regular_CursosTecnologicos"
				colvarSec_Regular_CursosTecnologicos.DataType = DbType.AnsiString
				colvarSec_Regular_CursosTecnologicos.MaxLength = 10
				colvarSec_Regular_CursosTecnologicos.AutoIncrement = False
				colvarSec_Regular_CursosTecnologicos.IsNullable = True
				colvarSec_Regular_CursosTecnologicos.IsPrimaryKey = False
				colvarSec_Regular_CursosTecnologicos.IsForeignKey = False
				colvarSec_Regular_CursosTecnologicos.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_Regular_CursosTecnologicos)
				
				Dim colvarSec_Regular_Artistico As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_Regular_Artistico.ColumnName = "Sec_Regular_Artistico"
				colvarSec_Regular_Artistico.DataType = DbType.AnsiString
				colvarSec_Regular_Artistico.MaxLength = 10
				colvarSec_Regular_Artistico.AutoIncrement = False
				colvarSec_Regular_Artistico.IsNullable = True
				colvarSec_Regular_Artistico.IsPrimaryKey = False
				colvarSec_Regular_Artistico.IsForeignKey = False
				colvarSec_Regular_Artistico.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_Regular_Artistico)
				
				Dim colvarSec_PlanosProprios As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_PlanosProprios.ColumnName = "Sec_PlanosProprios"
				colvarSec_PlanosProprios.DataType = DbType.AnsiString
				colvarSec_PlanosProprios.MaxLength = 10
				colvarSec_PlanosProprios.AutoIncrement = False
				colvarSec_PlanosProprios.IsNullable = True
				colvarSec_PlanosProprios.IsPrimaryKey = False
				colvarSec_PlanosProprios.IsForeignKey = False
				colvarSec_PlanosProprios.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_PlanosProprios)
				
				Dim colvarSec_Profissional As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_Profissional.ColumnName = "Sec_Profissional"
				colvarSec_Profissional.DataType = DbType.AnsiString
				colvarSec_Profissional.MaxLength = 10
				colvarSec_Profissional.AutoIncrement = False
				colvarSec_Profissional.IsNullable = True
				colvarSec_Profissional.IsPrimaryKey = False
				colvarSec_Profissional.IsForeignKey = False
				colvarSec_Profissional.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_Profissional)
				
				Dim colvarSec_Recorrente_CursosCH As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_Recorrente_CursosCH.ColumnName = "Sec_Recorrente_CursosCH"
				colvarSec_Recorrente_CursosCH.DataType = DbType.AnsiString
				colvarSec_Recorrente_CursosCH.MaxLength = 10
				colvarSec_Recorrente_CursosCH.AutoIncrement = False
				colvarSec_Recorrente_CursosCH.IsNullable = True
				colvarSec_Recorrente_CursosCH.IsPrimaryKey = False
				colvarSec_Recorrente_CursosCH.IsForeignKey = False
				colvarSec_Recorrente_CursosCH.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_Recorrente_CursosCH)
				
				Dim colvarSec_Recorrente_CursosTecnologicos As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_Recorrente_CursosTecnologicos.ColumnName = "Sec_Recorrente_CursosTecnologicos"
				colvarSec_Recorrente_CursosTecnologicos.DataType = DbType.AnsiString
				colvarSec_Recorrente_CursosTecnologicos.MaxLength = 10
				colvarSec_Recorrente_CursosTecnologicos.AutoIncrement = False
				colvarSec_Recorrente_CursosTecnologicos.IsNullable = True
				colvarSec_Recorrente_CursosTecnologicos.IsPrimaryKey = False
				colvarSec_Recorrente_CursosTecnologicos.IsForeignKey = False
				colvarSec_Recorrente_CursosTecnologicos.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_Recorrente_CursosTecnologicos)
				
				Dim colvarSec_Recorrente_Artistico As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarSec_Recorrente_Artistico.ColumnName = "Sec_Recorrente_Artistico"
				colvarSec_Recorrente_Artistico.DataType = DbType.AnsiString
				colvarSec_Recorrente_Artistico.MaxLength = 10
				colvarSec_Recorrente_Artistico.AutoIncrement = False
				colvarSec_Recorrente_Artistico.IsNullable = True
				colvarSec_Recorrente_Artistico.IsPrimaryKey = False
				colvarSec_Recorrente_Artistico.IsForeignKey = False
				colvarSec_Recorrente_Artistico.IsReadOnly = False
				
				schema.Columns.Add(colvarSec_Recorrente_Artistico)
				
				' The database name is upper case CEF while the property and Columns field are
				' named Cef. Lookups use the string "CEF" held in Columns.Cef.
				Dim colvarCef As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarCef.ColumnName = "CEF"
				colvarCef.DataType = DbType.AnsiString
				colvarCef.MaxLength = 10
				colvarCef.AutoIncrement = False
				colvarCef.IsNullable = True
				colvarCef.IsPrimaryKey = False
				colvarCef.IsForeignKey = False
				colvarCef.IsReadOnly = False
				
				schema.Columns.Add(colvarCef)
				
				' EFA follows the same upper-case database spelling as CEF.
				Dim colvarEfa As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarEfa.ColumnName = "EFA"
				colvarEfa.DataType = DbType.AnsiString
				colvarEfa.MaxLength = 10
				colvarEfa.AutoIncrement = False
				colvarEfa.IsNullable = True
				colvarEfa.IsPrimaryKey = False
				colvarEfa.IsForeignKey = False
				colvarEfa.IsReadOnly = False
				
				schema.Columns.Add(colvarEfa)
				
				Dim colvarArtistico_Musica As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarArtistico_Musica.ColumnName = "Artistico_Musica"
				colvarArtistico_Musica.DataType = DbType.AnsiString
				colvarArtistico_Musica.MaxLength = 10
				colvarArtistico_Musica.AutoIncrement = False
				colvarArtistico_Musica.IsNullable = True
				colvarArtistico_Musica.IsPrimaryKey = False
				colvarArtistico_Musica.IsForeignKey = False
				colvarArtistico_Musica.IsReadOnly = False
				
				schema.Columns.Add(colvarArtistico_Musica)
				
				Dim colvarArtistico_Danca As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarArtistico_Danca.ColumnName = "Artistico_Danca"
				colvarArtistico_Danca.DataType = DbType.AnsiString
				colvarArtistico_Danca.MaxLength = 10
				colvarArtistico_Danca.AutoIncrement = False
				colvarArtistico_Danca.IsNullable = True
				colvarArtistico_Danca.IsPrimaryKey = False
				colvarArtistico_Danca.IsForeignKey = False
				colvarArtistico_Danca.IsReadOnly = False
				
				schema.Columns.Add(colvarArtistico_Danca)
				
				' CET is the last of the 10-character columns and sits at index 25.
				Dim colvarCet As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarCet.ColumnName = "CET"
				colvarCet.DataType = DbType.AnsiString
				colvarCet.MaxLength = 10
				colvarCet.AutoIncrement = False
				colvarCet.IsNullable = True
				colvarCet.IsPrimaryKey = False
				colvarCet.IsForeignKey = False
				colvarCet.IsReadOnly = False
				
				schema.Columns.Add(colvarCet)
				
				' Audit columns come next: two nullable DateTime columns and two AnsiString
				' columns of 50 characters for the user names. Their date properties read null as
				' a fixed DateTime.
				Dim colvarCreatedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarCreatedOn.ColumnName = "CreatedOn"
				colvarCreatedOn.DataType = DbType.DateTime
				colvarCreatedOn.MaxLength = 0
				colvarCreatedOn.AutoIncrement = False
				colvarCreatedOn.IsNullable = True
				colvarCreatedOn.IsPrimaryKey = False
				colvarCreatedOn.IsForeignKey = False
				colvarCreatedOn.IsReadOnly = False
				
				schema.Columns.Add(colvarCreatedOn)
				
				Dim colvarCreatedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarCreatedBy.ColumnName = "CreatedBy"
				colvarCreatedBy.DataType = DbType.AnsiString
				colvarCreatedBy.MaxLength = 50
				colvarCreatedBy.AutoIncrement = False
				colvarCreatedBy.IsNullable = True
				colvarCreatedBy.IsPrimaryKey = False
				colvarCreatedBy.IsForeignKey = False
				colvarCreatedBy.IsReadOnly = False
				
				schema.Columns.Add(colvarCreatedBy)
				
				Dim colvarModifiedOn As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarModifiedOn.ColumnName = "ModifiedOn"
				colvarModifiedOn.DataType = DbType.DateTime
				colvarModifiedOn.MaxLength = 0
				colvarModifiedOn.AutoIncrement = False
				colvarModifiedOn.IsNullable = True
				colvarModifiedOn.IsPrimaryKey = False
				colvarModifiedOn.IsForeignKey = False
				colvarModifiedOn.IsReadOnly = False
				
				schema.Columns.Add(colvarModifiedOn)
				
				Dim colvarModifiedBy As TableSchema.TableColumn = New TableSchema.TableColumn(schema)
				colvarModifiedBy.ColumnName = "ModifiedBy"
				colvarModifiedBy.DataType = DbType.AnsiString
				colvarModifiedBy.MaxLength = 50
				colvarModifiedBy.AutoIncrement = False
				colvarModifiedBy.IsNullable = True
				colvarModifiedBy.IsPrimaryKey = False
				colvarModifiedBy.IsForeignKey = False
				colvarModifiedBy.IsReadOnly = False
				
				schema.Columns.Add(colvarModifiedBy)
				
				' The schema is stored in the shared BaseSchema that Schema returns. It is then
				' registered with the SubSonicProvider under the table name, so queries built
				' later can find the table by name.
				BaseSchema = schema
				'Add this schema to the provider.
				'So we can query it later
				DataService.Providers("SubSonicProvider").AddSchema("D_DisciplinasMISI",schema)
			End If
			
		End Sub
        ''' <summary>
        ''' Returns a new SubSonic Query over this table. Going through Schema rather than
        ''' BaseSchema makes sure the layout is built first.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            Return New Query(Schema)
        End Function
		
		#End Region	
		
		#Region "Props"
		
		''' <summary>
		''' Primary key property, serialized as an XML attribute. Update assigns it to choose which
		''' row is changed; on an inserted row the database supplies the value.
		''' </summary>
		<XmlAttribute("Pk_DisciplinasMISI")> _
		Public Property Pk_DisciplinasMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DisciplinasMISI)
			End Get
			Set
				SetColumnValue(Columns.Pk_DisciplinasMISI, value)
			End Set
		End Property
		  
		<XmlAttribute("CodDisc")> _
		Public Property CodDisc() As Integer
			Get
				' Reads the value as Nullable so a database null does not fail the conversion.
				' Null comes back as 0, so a stored 0 and a null look the same through this
				' property.
				Dim result As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodDisc)
				If Not result.HasValue Then
					Return 0
				End If
				Return result.Value
			End Get
			Set
				SetColumnValue(Columns.CodDisc, value)
			End Set
		End Property
		
	  	''' <summary>
	  	''' XmlIgnore keeps this helper out of XML output. It reports and controls whether CodDisc
	  	''' is null, which the Integer property cannot express.
	  	''' </summary>
	  	<XmlIgnore()> _
		Public Property CodDiscHasValue() As Boolean
			Get
				' True whenever CodDisc holds any value, including 0. False only for null.
				Return Not GetColumnValue(Of Nullable(Of Integer))(Columns.CodDisc) Is Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False stores null. Setting True stores 0 only when the column is null,
				' so an existing value is kept. Example: with CodDisc at 7, CodDiscHasValue = True
				' leaves 7; with CodDisc null, it becomes 0.
				If not value Then
					SetColumnValue(Columns.CodDisc, Nothing)	
				Else
				If value And GetColumnValue(Of Nullable(Of Integer))(Columns.CodDisc) Is Nothing Then
					SetColumnValue(Columns.CodDisc, 0)
				End If
				End If
			End Set
		End Property
		  
		''' <summary>
		''' String properties need no HasValue companion because a String can itself be Nothing.
		''' Each one reads and writes the column named by the matching Columns field.
		''' </summary>
		<XmlAttribute("Disciplina")> _
		Public Property Disciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disciplina)
			End Get
			Set
				SetColumnValue(Columns.Disciplina, value)
			End Set
		End Property
		  
		''' <summary>
		''' Returns the stored text unchanged, so callers must interpret its content themselves.
		''' </summary>
		<XmlAttribute("TemParametro")> _
		Public Property TemParametro() As String
			Get
				Return GetColumnValue(Of String)(Columns.TemParametro)
			End Get
			Set
				SetColumnValue(Columns.TemParametro, value)
			End Set
		End Property
		  
		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property
		  
		<XmlAttribute("PreEscolar")> _
		Public Property PreEscolar() As String
			Get
				Return GetColumnValue(Of String)(Columns.PreEscolar)
			End Get
			Set
				SetColumnValue(Columns.PreEscolar, value)
			End Set
		End Property
		  
		''' <summary>
		''' The BasReg and BasRec properties each map to one separate 10-character column. The
		''' property, the XML attribute and the Columns field share one spelling.
		''' </summary>
		<XmlAttribute("BasReg1C")> _
		Public Property BasReg1C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasReg1C)
			End Get
			Set
				SetColumnValue(Columns.BasReg1C, value)
			End Set
		End Property
		  
		<XmlAttribute("BasReg2C")> _
		Public Property BasReg2C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasReg2C)
			End Get
			Set
				SetColumnValue(Columns.BasReg2C, value)
			End Set
		End Property
		  
		<XmlAttribute("BasReg3C")> _
		Public Property BasReg3C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasReg3C)
			End Get
			Set
				SetColumnValue(Columns.BasReg3C, value)
			End Set
		End Property
		  
		<XmlAttribute("BasRec1C")> _
		Public Property BasRec1C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasRec1C)
			End Get
			Set
				SetColumnValue(Columns.BasRec1C, value)
			End Set
		End Property
		  
		<XmlAttribute("BasRec2C")> _
		Public Property BasRec2C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasRec2C)
			End Get
			Set
				SetColumnValue(Columns.BasRec2C, value)
			End Set
		End Property
		  
		<XmlAttribute("BasRec3C")> _
		Public Property BasRec3C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasRec3C)
			End Get
			Set
				SetColumnValue(Columns.BasRec3C, value)
			End Set
		End Property
		  
		''' <summary>
		''' The Sec_ properties follow the same pattern. Their Columns fields hold names identical
		''' to the property names.
		''' </summary>
		<XmlAttribute("Sec_Regular_CursosGeral")> _
		Public Property Sec_Regular_CursosGeral() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Regular_CursosGeral)
			End Get
			Set
				SetColumnValue(Columns.Sec_Regular_CursosGeral, value)
			End Set
		End Property
		  
		<XmlAttribute("Sec_Regular_CursosCH")> _
		Public Property Sec_Regular_CursosCH() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Regular_CursosCH)
			End Get
			Set
				SetColumnValue(Columns.Sec_Regular_CursosCH, value)
			End Set
		End Property
		  
		<XmlAttribute("Sec_Regular_CursosTecnologicos")> _
		Public Property Sec_Regular_CursosTecnologicos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Regular_CursosTecnologicos)
			End Get
			Set
				SetColumnValue(Columns.Sec_Regular_CursosTecnologicos, value)
			End Set
		End Property
		  
		<XmlAttribute("Sec_Regular_Artistico")> _
		Public Property Sec_Regular_Artistico() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Regular_Artistico)
			End Get
			Set
				SetColumnValue(Columns.Sec_Regular_Artistico, value)
			End Set
		End Property
		  
		<XmlAttribute("Sec_PlanosProprios")> _
		Public Property Sec_PlanosProprios() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_PlanosProprios)
			End Get
			Set
				SetColumnValue(Columns.Sec_PlanosProprios, value)
			End Set
		End Property
		  
		<XmlAttribute("Sec_Profissional")> _
		Public Property Sec_Profissional() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Profissional)
			End Get
			Set
				SetColumnValue(Columns.Sec_Profissional, value)
			End Set
		End Property
		  
		<XmlAttribute("Sec_Recorrente_CursosCH")> _
		Public Property Sec_Recorrente_CursosCH() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Recorrente_CursosCH)
			End Get
			Set
				SetColumnValue(Columns.Sec_Recorrente_CursosCH, value)
			End Set
		End Property
		  
		<XmlAttribute("Sec_Recorrente_CursosTecnologicos")> _
		Public Property Sec_Recorrente_CursosTecnologicos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Recorrente_CursosTecnologicos)
			End Get
			Set
				SetColumnValue(Columns.Sec_Recorrente_CursosTecnologicos, value)
			End Set
		End Property
		  
		<XmlAttribute("Sec_Recorrente_Artistico")> _
		Public Property Sec_Recorrente_Artistico() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Recorrente_Artistico)
			End Get
			Set
				SetColumnValue(Columns.Sec_Recorrente_Artistico, value)
			End Set
		End Property
		  
		''' <summary>
		''' Property Cef reads and writes column CEF. Its XML attribute uses the property spelling
		''' Cef, not the database spelling.
		''' </summary>
		<XmlAttribute("Cef")> _
		Public Property Cef() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cef)
			End Get
			Set
				SetColumnValue(Columns.Cef, value)
			End Set
		End Property
		  
		''' <summary>
		''' Same case split as Cef: property Efa, database column EFA.
		''' </summary>
		<XmlAttribute("Efa")> _
		Public Property Efa() As String
			Get
				Return GetColumnValue(Of String)(Columns.Efa)
			End Get
			Set
				SetColumnValue(Columns.Efa, value)
			End Set
		End Property
		  
		<XmlAttribute("Artistico_Musica")> _
		Public Property Artistico_Musica() As String
			Get
				Return GetColumnValue(Of String)(Columns.Artistico_Musica)
			End Get
			Set
				SetColumnValue(Columns.Artistico_Musica, value)
			End Set
		End Property
		  
		<XmlAttribute("Artistico_Danca")> _
		Public Property Artistico_Danca() As String
			Get
				Return GetColumnValue(Of String)(Columns.Artistico_Danca)
			End Get
			Set
				SetColumnValue(Columns.Artistico_Danca, value)
			End Set
		End Property
		  
		''' <summary>
		''' Same case split again: property Cet, database column CET, at schema index 25.
		''' </summary>
		<XmlAttribute("Cet")> _
		Public Property Cet() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cet)
			End Get
			Set
				SetColumnValue(Columns.Cet, value)
			End Set
		End Property
		  
		''' <summary>
		''' A null CreatedOn reads as the fixed DateTime constructed below instead of failing.
		''' Without CreatedOnHasValue, a reader cannot tell a null from a stored date equal to that
		''' value.
		''' </summary>
		<XmlAttribute("CreatedOn")> _
		Public Property CreatedOn() As DateTime
			Get
				' GetColumnValue is asked for a Nullable DateTime so a database null comes back as
				' an empty Nullable rather than a conversion error.
				Dim result As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn)
				If Not result.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return result.Value
			End Get
			Set
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property
		
	  	''' <summary>
	  	''' Setting False stores null. Setting True fills a null with the same fixed DateTime the
	  	''' getter returns and leaves any existing date untouched.
	  	''' </summary>
	  	<XmlIgnore()> _
		Public Property CreatedOnHasValue() As Boolean
			Get
				Return Not GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) Is Nothing
			End Get
			Set(ByVal value As Boolean)
				If not value Then
					SetColumnValue(Columns.CreatedOn, Nothing)	
				Else
				If value And GetColumnValue(Of Nullable(Of DateTime))(Columns.CreatedOn) Is Nothing Then
					SetColumnValue(Columns.CreatedOn, new DateTime(1900, 1, 1))
				End If
				End If
			End Set
		End Property
		  
		<XmlAttribute("CreatedBy")> _
		Public Property CreatedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.CreatedBy)
			End Get
			Set
				SetColumnValue(Columns.CreatedBy, value)
			End Set
		End Property
		  
		''' <summary>
		''' ModifiedOn uses the same null mapping as CreatedOn, so the two behave the same for
		''' readers and serializers.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
				Dim result As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not result.HasValue Then
					Return New DateTime(1900, 1, 1)
				End If
				Return result.Value
			End Get
			Set
				SetColumnValue(Columns.ModifiedOn, value)
			End Set
		End Property
		
	  	''' <summary>
	  	''' Mirrors CreatedOnHasValue for ModifiedOn: False clears the date, and True fills only a
	  	''' null.
	  	''' </summary>
	  	<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return Not GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) Is Nothing
			End Get
			Set(ByVal value As Boolean)
				If not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)	
				Else
				If value And GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, new DateTime(1900, 1, 1))
				End If
				End If
			End Set
		End Property
		  
		''' <summary>
		''' Plain string column of up to 50 characters. Insert and Update set it only from their
		''' argument.
		''' </summary>
		<XmlAttribute("ModifiedBy")> _
		Public Property ModifiedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.ModifiedBy)
			End Get
			Set
				SetColumnValue(Columns.ModifiedBy, value)
			End Set
		End Property
		
		#End Region
    
	    
	    
		#Region "Inserts and Updates"
		''' <summary>
		''' Inserts a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Insert(varCodDisc As Integer, varDisciplina As String, varTemParametro As String, varObservacoes As String, varPreEscolar As String, varBasReg1C As String, varBasReg2C As String, varBasReg3C As String, varBasRec1C As String, varBasRec2C As String, varBasRec3C As String, varSec_Regular_CursosGeral As String, varSec_Regular_CursosCH As String, varSec_Regular_CursosTecnologicos As String, varSec_Regular_Artistico As String, varSec_PlanosProprios As String, varSec_Profissional As String, varSec_Recorrente_CursosCH As String, varSec_Recorrente_CursosTecnologicos As String, varSec_Recorrente_Artistico As String, varCef As String, varEfa As String, varArtistico_Musica As String, varArtistico_Danca As String, varCet As String, varCreatedOn As DateTime, varCreatedBy As String, varModifiedOn As DateTime, varModifiedBy As String)
		    ' Starts from the parameterless constructor, so the object is marked new and defaults
		    ' are applied before each argument overwrites its column. CodDisc, CreatedOn and
		    ' ModifiedOn are passed as non-nullable types, so this method cannot store null in
		    ' them: an unset Integer arrives as 0 and is saved as 0.
		    Dim item As New DisciplinasMISI()
			
			' Each assignment goes through the property setter and so into SetColumnValue under
			' the Columns name. The primary key is not set here because the database assigns it.
			item.CodDisc = varCodDisc
			
			item.Disciplina = varDisciplina
			
			item.TemParametro = varTemParametro
			
			item.Observacoes = varObservacoes
			
			item.PreEscolar = varPreEscolar
			
			item.BasReg1C = varBasReg1C
			
			item.BasReg2C = varBasReg2C
			
			item.BasReg3C = varBasReg3C
			
			item.BasRec1C = varBasRec1C
			
			item.BasRec2C = varBasRec2C
			
			item.BasRec3C = varBasRec3C
			
			item.Sec_Regular_CursosGeral = varSec_Regular_CursosGeral
			
			item.Sec_Regular_CursosCH = varSec_Regular_CursosCH
			
			item.Sec_Regular_CursosTecnologicos = varSec_Regular_CursosTecnologicos
			
			item.Sec_Regular_Artistico = varSec_Regular_Artistico
			
			item.Sec_PlanosProprios = varSec_PlanosProprios
			
			item.Sec_Profissional = varSec_Profissional
			
			item.Sec_Recorrente_CursosCH = varSec_Recorrente_CursosCH
			
			item.Sec_Recorrente_CursosTecnologicos = varSec_Recorrente_CursosTecnologicos
			
			item.Sec_Recorrente_Artistico = varSec_Recorrente_Artistico
			
			item.Cef = varCef
			
			item.Efa = varEfa
			
			item.Artistico_Musica = varArtistico_Musica
			
			item.Artistico_Danca = varArtistico_Danca
			
			item.Cet = varCet
			
			item.CreatedOn = varCreatedOn
			
			item.CreatedBy = varCreatedBy
			
			item.ModifiedOn = varModifiedOn
			
			item.ModifiedBy = varModifiedBy
			
		' The user name comes from the web request when one exists and otherwise from the thread
		' principal, so the method can be called from both web pages and non-web code. Save
		' receives that name.
		If HttpContext.Current IsNot Nothing Then
            item.Save(HttpContext.Current.User.Identity.Name)
        Else
            item.Save(Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
		End Sub
		
		''' <summary>
		''' Updates a record, can be used with the Object Data Source
		''' </summary>
		Public Shared Sub Update(varPk_DisciplinasMISI As Integer, varCodDisc As Integer, varDisciplina As String, varTemParametro As String, varObservacoes As String, varPreEscolar As String, varBasReg1C As String, varBasReg2C As String, varBasReg3C As String, varBasRec1C As String, varBasRec2C As String, varBasRec3C As String, varSec_Regular_CursosGeral As String, varSec_Regular_CursosCH As String, varSec_Regular_CursosTecnologicos As String, varSec_Regular_Artistico As String, varSec_PlanosProprios As String, varSec_Profissional As String, varSec_Recorrente_CursosCH As String, varSec_Recorrente_CursosTecnologicos As String, varSec_Recorrente_Artistico As String, varCef As String, varEfa As String, varArtistico_Musica As String, varArtistico_Danca As String, varCet As String, varCreatedOn As DateTime, varCreatedBy As String, varModifiedOn As DateTime, varModifiedBy As String)
		    ' Builds a fresh object instead of loading the stored row, so every column is written
		    ' from the arguments. To keep the original CreatedOn and CreatedBy, callers must pass
		    ' those values back unchanged.
		    Dim item As New DisciplinasMISI()
			
				' The key chooses which row the save changes. All other arguments replace that
				' row's values.
				item.Pk_DisciplinasMISI = varPk_DisciplinasMISI
				
				item.CodDisc = varCodDisc
				
				item.Disciplina = varDisciplina
				
				item.TemParametro = varTemParametro
				
				item.Observacoes = varObservacoes
				
				item.PreEscolar = varPreEscolar
				
				item.BasReg1C = varBasReg1C
				
				item.BasReg2C = varBasReg2C
				
				item.BasReg3C = varBasReg3C
				
				item.BasRec1C = varBasRec1C
				
				item.BasRec2C = varBasRec2C
				
				item.BasRec3C = varBasRec3C
				
				item.Sec_Regular_CursosGeral = varSec_Regular_CursosGeral
				
				item.Sec_Regular_CursosCH = varSec_Regular_CursosCH
				
				item.Sec_Regular_CursosTecnologicos = varSec_Regular_CursosTecnologicos
				
				item.Sec_Regular_Artistico = varSec_Regular_Artistico
				
				item.Sec_PlanosProprios = varSec_PlanosProprios
				
				item.Sec_Profissional = varSec_Profissional
				
				item.Sec_Recorrente_CursosCH = varSec_Recorrente_CursosCH
				
				item.Sec_Recorrente_CursosTecnologicos = varSec_Recorrente_CursosTecnologicos
				
				item.Sec_Recorrente_Artistico = varSec_Recorrente_Artistico
				
				item.Cef = varCef
				
				item.Efa = varEfa
				
				item.Artistico_Musica = varArtistico_Musica
				
				item.Artistico_Danca = varArtistico_Danca
				
				item.Cet = varCet
				
				item.CreatedOn = varCreatedOn
				
				item.CreatedBy = varCreatedBy
				
				item.ModifiedOn = varModifiedOn
				
				item.ModifiedBy = varModifiedBy
				
			' The constructor marked the object new. Clearing IsNew makes Save update the row
			' identified by Pk_DisciplinasMISI instead of inserting a new row.
			item.IsNew = False
			
		' Chooses the user name the same way as Insert: the web request user when present,
		' otherwise the thread principal.
		If HttpContext.Current IsNot Nothing Then
            item.Save(HttpContext.Current.User.Identity.Name)
        Else
            item.Save(Threading.Thread.CurrentPrincipal.Identity.Name)
        End If
		End Sub
		
		#End Region
		
		#Region "Shared Accessors"
		
		#Region "Columns Struct"
		''' <summary>
		''' These accessors return TableColumn objects from Schema by position, so each index must
		''' match the Add order in GetTableSchema. Index 0 is PK_DisciplinasMISI and index 29 is
		''' ModifiedBy, 30 columns in all.
		''' </summary>
		Public Shared ReadOnly Property Pk_DisciplinasMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property
		
		''' <summary>
		''' Index 1 is CodDisc, the second column added.
		''' </summary>
		Public Shared ReadOnly Property CodDiscColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property
		
		Public Shared ReadOnly Property DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property
		
		Public Shared ReadOnly Property TemParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property
		
		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property
		
		Public Shared ReadOnly Property PreEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property
		
		''' <summary>
		''' Indexes 6 through 11 are the BasReg and BasRec columns, in the order they were added.
		''' </summary>
		Public Shared ReadOnly Property BasReg1CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property
		
		Public Shared ReadOnly Property BasReg2CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property
		
		Public Shared ReadOnly Property BasReg3CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property
		
		Public Shared ReadOnly Property BasRec1CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property
		
		Public Shared ReadOnly Property BasRec2CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property
		
		Public Shared ReadOnly Property BasRec3CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property
		
		''' <summary>
		''' Indexes 12 through 20 are the Sec_ columns; a change in their Add order would have to be
		''' repeated here.
		''' </summary>
		Public Shared ReadOnly Property Sec_Regular_CursosGeralColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property
		
		Public Shared ReadOnly Property Sec_Regular_CursosCHColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property
		
		Public Shared ReadOnly Property Sec_Regular_CursosTecnologicosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property
		
		Public Shared ReadOnly Property Sec_Regular_ArtisticoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property
		
		Public Shared ReadOnly Property Sec_PlanosPropriosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property
		
		Public Shared ReadOnly Property Sec_ProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property
		
		Public Shared ReadOnly Property Sec_Recorrente_CursosCHColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property
		
		Public Shared ReadOnly Property Sec_Recorrente_CursosTecnologicosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property
		
		Public Shared ReadOnly Property Sec_Recorrente_ArtisticoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property
		
		''' <summary>
		''' Index 21 is CEF, added right after Sec_Recorrente_Artistico at index 20.
		''' </summary>
		Public Shared ReadOnly Property CefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property
		
		Public Shared ReadOnly Property EfaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property
		
		Public Shared ReadOnly Property Artistico_MusicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property
		
		Public Shared ReadOnly Property Artistico_DancaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property
		
		Public Shared ReadOnly Property CetColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property
		
		''' <summary>
		''' Indexes 26 to 29 are the audit columns, the last four added.
		''' </summary>
		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property
		
		Public Shared ReadOnly Property CreatedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property
		
		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property
		
		Public Shared ReadOnly Property ModifiedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property
		
		#End Region	
		#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings. The properties pass these to
		''' GetColumnValue and SetColumnValue, and callers can use them with the name-and-value
		''' constructor or in queries. They are shared fields rather than constants, so assigning to
		''' one changes the name used by every property that reads it.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member. This field fills
			''' that need and is not read by the code here.
			''' </summary>
			Dim x As Integer
			
			 ''' <summary>
			 ''' Values are the exact database spellings. The key column is PK_DisciplinasMISI with
			 ''' upper-case PK, while the field and property are Pk_DisciplinasMISI.
			 ''' </summary>
			 Public Shared Pk_DisciplinasMISI As String = "PK_DisciplinasMISI"
			 Public Shared CodDisc As String = "CodDisc"
			 Public Shared Disciplina As String = "Disciplina"
			 Public Shared TemParametro As String = "TemParametro"
			 Public Shared Observacoes As String = "Observacoes"
			 Public Shared PreEscolar As String = "PreEscolar"
			 Public Shared BasReg1C As String = "BasReg1C"
			 Public Shared BasReg2C As String = "BasReg2C"
			 Public Shared BasReg3C As String = "BasReg3C"
			 Public Shared BasRec1C As String = "BasRec1C"
			 Public Shared BasRec2C As String = "BasRec2C"
			 Public Shared BasRec3C As String = "BasRec3C"
			 Public Shared Sec_Regular_CursosGeral As String = "Sec_Regular_CursosGeral"
			 Public Shared Sec_Regular_CursosCH As String = "Sec_Regular_CursosCH"
			 Public Shared Sec_Regular_CursosTecnologicos As String = "Sec_Regular_CursosTecnologicos"
			 Public Shared Sec_Regular_Artistico As String = "Sec_Regular_Artistico"
			 Public Shared Sec_PlanosProprios As String = "Sec_PlanosProprios"
			 Public Shared Sec_Profissional As String = "Sec_Profissional"
			 Public Shared Sec_Recorrente_CursosCH As String = "Sec_Recorrente_CursosCH"
			 Public Shared Sec_Recorrente_CursosTecnologicos As String = "Sec_Recorrente_CursosTecnologicos"
			 Public Shared Sec_Recorrente_Artistico As String = "Sec_Recorrente_Artistico"
			 ''' <summary>
			 ''' CEF, EFA and CET are upper case in the database, unlike their field and property
			 ''' names, so these three are the entries where name and value differ in case.
			 ''' </summary>
			 Public Shared Cef As String = "CEF"
			 Public Shared Efa As String = "EFA"
			 Public Shared Artistico_Musica As String = "Artistico_Musica"
			 Public Shared Artistico_Danca As String = "Artistico_Danca"
			 Public Shared Cet As String = "CET"
			 ''' <summary>
			 ''' The four audit column names, matching the last four schema indexes.
			 ''' </summary>
			 Public Shared CreatedOn As String = "CreatedOn"
			 Public Shared CreatedBy As String = "CreatedBy"
			 Public Shared ModifiedOn As String = "ModifiedOn"
			 Public Shared ModifiedBy As String = "ModifiedBy"
						
		End Structure
		
		#End Region
		
		#End Region
		
	End Class
End Namespace
