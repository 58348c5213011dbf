Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the M_RenovacaoMatricula9ano table.
	''' </summary>
	<Serializable()> _
	Public Partial Class RenovacaoMatricula9ano
		Inherits ActiveRecord(Of RenovacaoMatricula9ano)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The shared schema is ensured first, then schema-level
		''' defaults are applied, and last the instance is flagged as new. In SubSonic's
		''' ActiveRecord, a new record is inserted on save rather than updated.
		''' </summary>
		Public Sub New()
			' Must come first because SetDefaults and every column getter and setter work against
			' the table definition that GetTableSchema builds. Calling it again after the first
			' build only costs the IsSchemaInitialized check.
			SetSQLProps()
			InitSetDefaults()
			' Only this constructor and the useDatabaseDefaults one call MarkNew. The two loading
			' constructors never do, so only these two produce records that start out flagged as
			' new.
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults entirely. When useDatabaseDefaults is True, the base class is
		''' asked to force default values instead. When it is False, the columns keep whatever the
		''' base class gives a fresh instance.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' Runs whether or not database defaults were forced, so both branches end with an
			' object flagged as new.
			MarkNew()
		End Sub

		''' <summary>
		''' Private wrapper, so the parameterless constructor and both loading constructors apply
		''' schema defaults through one shared call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key. Order matters: the schema is ensured, defaults are
		''' applied, and only then does LoadByKey fill the columns, so a loaded value replaces a
		''' default.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' The outcome when no row matches keyID is decided by LoadByKey in the base class.
			' This constructor adds no check of its own.
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. columnName is expected in database spelling, as held in the
		''' Columns structure; for example Columns.Fk_Matricula holds "FK_Matricula", not the
		''' property name.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			' As with the key constructor, defaults are applied first and the object is not marked
			' new afterwards.
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared, and in effect runs once: GetTableSchema builds only while the schema is
		''' uninitialised. Constructors, Schema and the typed column accessors can therefore all
		''' call it freely.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily built table description shared by every instance. BaseSchema stays Nothing until
		''' GetTableSchema assigns it, so the first access from anywhere triggers the build.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Covers callers that reach the schema through static members such as CreateQuery
				' before any constructor has run.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the in-memory description of M_RenovacaoMatricula9ano with 42 columns, publishes
		''' it as BaseSchema, and registers it with the SubSonicProviderEnsinoBasico provider. The
		''' order of the Add calls fixes the column indices the typed column accessors rely on: 0
		''' for the key through 41 for CursoPretendido. Inserting or moving a column here shifts
		''' every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			' The guard limits the full build to the uninitialised case, so the many constructor
			' calls that reach this method do no repeated work.
			If Not IsSchemaInitialized Then
				' The table name and provider name given here must match the two strings passed to
				' AddSchema at the end of this method.
				Dim schema As New TableSchema.Table("M_RenovacaoMatricula9ano", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				' Starts from an empty collection, so column positions are exactly the order of
				' the Add calls that follow.
				schema.Columns = New TableSchema.TableColumnCollection()
				' Records the owning database schema for the table. Neither the Table constructor
				' nor AddSchema is given this name.
				schema.SchemaName = "dbo"

				' Index 0. This is the only column that is non-nullable, auto-incrementing and a
				' primary key. Every other column in this method is nullable and not a key.
				Dim colvarPk_RenovacaoMatricula9 As New TableSchema.TableColumn(schema)
				colvarPk_RenovacaoMatricula9.ColumnName = "PK_RenovacaoMatricula9"
				colvarPk_RenovacaoMatricula9.DataType = DbType.Int32
				colvarPk_RenovacaoMatricula9.MaxLength = 0
				' The database generates this value on insert, which is why the property for it
				' has no HasValue companion and no NULL substitution.
				colvarPk_RenovacaoMatricula9.AutoIncrement = True
				colvarPk_RenovacaoMatricula9.IsNullable = False
				colvarPk_RenovacaoMatricula9.IsPrimaryKey = True
				colvarPk_RenovacaoMatricula9.IsForeignKey = False
				colvarPk_RenovacaoMatricula9.IsReadOnly = False
				' Adding the key first is what makes Pk_RenovacaoMatricula9Column return
				' Schema.Columns(0).
				schema.Columns.Add(colvarPk_RenovacaoMatricula9)

				' Index 1, a nullable Int32. The nullability is why the AnoLectivo property is
				' paired with AnoLectivoHasValue, so a stored 0 can be told apart from NULL.
				Dim colvarAnoLectivo As New TableSchema.TableColumn(schema)
				colvarAnoLectivo.ColumnName = "AnoLectivo"
				colvarAnoLectivo.DataType = DbType.Int32
				colvarAnoLectivo.MaxLength = 0
				colvarAnoLectivo.AutoIncrement = False
				colvarAnoLectivo.IsNullable = True
				colvarAnoLectivo.IsPrimaryKey = False
				colvarAnoLectivo.IsForeignKey = False
				colvarAnoLectivo.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivo)

				' Index 2. MaxLength is 0 here and on every other string column in this table, so
				' the schema records no length for any string.
				Dim colvarAnoTurma As New TableSchema.TableColumn(schema)
				colvarAnoTurma.ColumnName = "AnoTurma"
				colvarAnoTurma.DataType = DbType.String
				colvarAnoTurma.MaxLength = 0
				colvarAnoTurma.AutoIncrement = False
				colvarAnoTurma.IsNullable = True
				colvarAnoTurma.IsPrimaryKey = False
				colvarAnoTurma.IsForeignKey = False
				colvarAnoTurma.IsReadOnly = False
				schema.Columns.Add(colvarAnoTurma)

				' Indices 3, 4 and 5 are Disc1, Disc2 and Disc3, three nullable string columns
				' built identically and added in numeric order.
				Dim colvarDisc1 As New TableSchema.TableColumn(schema)
				colvarDisc1.ColumnName = "Disc1"
				colvarDisc1.DataType = DbType.String
				colvarDisc1.MaxLength = 0
				colvarDisc1.AutoIncrement = False
				colvarDisc1.IsNullable = True
				colvarDisc1.IsPrimaryKey = False
				colvarDisc1.IsForeignKey = False
				colvarDisc1.IsReadOnly = False
				schema.Columns.Add(colvarDisc1)

				Dim colvarDisc2 As New TableSchema.TableColumn(schema)
				colvarDisc2.ColumnName = "Disc2"
				colvarDisc2.DataType = DbType.String
				colvarDisc2.MaxLength = 0
				colvarDisc2.AutoIncrement = False
				colvarDisc2.IsNullable = True
				colvarDisc2.IsPrimaryKey = False
				colvarDisc2.IsForeignKey = False
				colvarDisc2.IsReadOnly = False
				schema.Columns.Add(colvarDisc2)

				Dim colvarDisc3 As New TableSchema.TableColumn(schema)
				colvarDisc3.ColumnName = "Disc3"
				colvarDisc3.DataType = DbType.String
				colvarDisc3.MaxLength = 0
				colvarDisc3.AutoIncrement = False
				colvarDisc3.IsNullable = True
				colvarDisc3.IsPrimaryKey = False
				colvarDisc3.IsForeignKey = False
				colvarDisc3.IsReadOnly = False
				schema.Columns.Add(colvarDisc3)

				' Index 6, a nullable string. EMRStatus and EMRDesc at indices 22 and 23 are
				' separate columns, and nothing in this class ties their values to Emr.
				Dim colvarEmr As New TableSchema.TableColumn(schema)
				colvarEmr.ColumnName = "Emr"
				colvarEmr.DataType = DbType.String
				colvarEmr.MaxLength = 0
				colvarEmr.AutoIncrement = False
				colvarEmr.IsNullable = True
				colvarEmr.IsPrimaryKey = False
				colvarEmr.IsForeignKey = False
				colvarEmr.IsReadOnly = False
				schema.Columns.Add(colvarEmr)

				' Index 7. IsForeignKey is False here, as it is for every column in this table, so
				' the schema itself declares no relationship to another table.
				Dim colvarFk_Matricula As New TableSchema.TableColumn(schema)
				colvarFk_Matricula.ColumnName = "FK_Matricula"
				colvarFk_Matricula.DataType = DbType.Int32
				colvarFk_Matricula.MaxLength = 0
				colvarFk_Matricula.AutoIncrement = False
				colvarFk_Matricula.IsNullable = True
				colvarFk_Matricula.IsPrimaryKey = False
				colvarFk_Matricula.IsForeignKey = False
				colvarFk_Matricula.IsReadOnly = False
				schema.Columns.Add(colvarFk_Matricula)

				' Index 8. IDCodigoPostal and Id_Curso, at indices 8 and 9, are nullable Int32
				' columns whose properties read NULL as 0.
				Dim colvarIDCodigoPostal As New TableSchema.TableColumn(schema)
				colvarIDCodigoPostal.ColumnName = "IDCodigoPostal"
				colvarIDCodigoPostal.DataType = DbType.Int32
				colvarIDCodigoPostal.MaxLength = 0
				colvarIDCodigoPostal.AutoIncrement = False
				colvarIDCodigoPostal.IsNullable = True
				colvarIDCodigoPostal.IsPrimaryKey = False
				colvarIDCodigoPostal.IsForeignKey = False
				colvarIDCodigoPostal.IsReadOnly = False
				schema.Columns.Add(colvarIDCodigoPostal)

				Dim colvarId_Curso As New TableSchema.TableColumn(schema)
				colvarId_Curso.ColumnName = "Id_Curso"
				colvarId_Curso.DataType = DbType.Int32
				colvarId_Curso.MaxLength = 0
				colvarId_Curso.AutoIncrement = False
				colvarId_Curso.IsNullable = True
				colvarId_Curso.IsPrimaryKey = False
				colvarId_Curso.IsForeignKey = False
				colvarId_Curso.IsReadOnly = False
				schema.Columns.Add(colvarId_Curso)

				' Indices 10 and 11, Le and Morada, are nullable strings passed through their
				' properties without substitution.
				Dim colvarLe As New TableSchema.TableColumn(schema)
				colvarLe.ColumnName = "Le"
				colvarLe.DataType = DbType.String
				colvarLe.MaxLength = 0
				colvarLe.AutoIncrement = False
				colvarLe.IsNullable = True
				colvarLe.IsPrimaryKey = False
				colvarLe.IsForeignKey = False
				colvarLe.IsReadOnly = False
				schema.Columns.Add(colvarLe)

				Dim colvarMorada As New TableSchema.TableColumn(schema)
				colvarMorada.ColumnName = "Morada"
				colvarMorada.DataType = DbType.String
				colvarMorada.MaxLength = 0
				colvarMorada.AutoIncrement = False
				colvarMorada.IsNullable = True
				colvarMorada.IsPrimaryKey = False
				colvarMorada.IsForeignKey = False
				colvarMorada.IsReadOnly = False
				schema.Columns.Add(colvarMorada)

				' Index 12, one of three Boolean columns, the others being
				' TemIrmaosNasEscolasPretendidas and Transita at indices 19 and 20. All three
				' surface NULL as False through their properties.
				Dim colvarMudarEscola As New TableSchema.TableColumn(schema)
				colvarMudarEscola.ColumnName = "MudarEscola"
				colvarMudarEscola.DataType = DbType.Boolean
				colvarMudarEscola.MaxLength = 0
				colvarMudarEscola.AutoIncrement = False
				colvarMudarEscola.IsNullable = True
				colvarMudarEscola.IsPrimaryKey = False
				colvarMudarEscola.IsForeignKey = False
				colvarMudarEscola.IsReadOnly = False
				schema.Columns.Add(colvarMudarEscola)

				' Indices 13 to 17 are MudarEscola1 through MudarEscola5, string columns separate
				' from the Boolean MudarEscola at index 12. Only the Boolean has a HasValue
				' companion property.
				Dim colvarMudarEscola1 As New TableSchema.TableColumn(schema)
				colvarMudarEscola1.ColumnName = "MudarEscola1"
				colvarMudarEscola1.DataType = DbType.String
				colvarMudarEscola1.MaxLength = 0
				colvarMudarEscola1.AutoIncrement = False
				colvarMudarEscola1.IsNullable = True
				colvarMudarEscola1.IsPrimaryKey = False
				colvarMudarEscola1.IsForeignKey = False
				colvarMudarEscola1.IsReadOnly = False
				schema.Columns.Add(colvarMudarEscola1)

				Dim colvarMudarEscola2 As New TableSchema.TableColumn(schema)
				colvarMudarEscola2.ColumnName = "MudarEscola2"
				colvarMudarEscola2.DataType = DbType.String
				colvarMudarEscola2.MaxLength = 0
				colvarMudarEscola2.AutoIncrement = False
				colvarMudarEscola2.IsNullable = True
				colvarMudarEscola2.IsPrimaryKey = False
				colvarMudarEscola2.IsForeignKey = False
				colvarMudarEscola2.IsReadOnly = False
				schema.Columns.Add(colvarMudarEscola2)

				Dim colvarMudarEscola3 As New TableSchema.TableColumn(schema)
				colvarMudarEscola3.ColumnName = "MudarEscola3"
				colvarMudarEscola3.DataType = DbType.String
				colvarMudarEscola3.MaxLength = 0
				colvarMudarEscola3.AutoIncrement = False
				colvarMudarEscola3.IsNullable = True
				colvarMudarEscola3.IsPrimaryKey = False
				colvarMudarEscola3.IsForeignKey = False
				colvarMudarEscola3.IsReadOnly = False
				schema.Columns.Add(colvarMudarEscola3)

				Dim colvarMudarEscola4 As New TableSchema.TableColumn(schema)
				colvarMudarEscola4.ColumnName = "MudarEscola4"
				colvarMudarEscola4.DataType = DbType.String
				colvarMudarEscola4.MaxLength = 0
				colvarMudarEscola4.AutoIncrement = False
				colvarMudarEscola4.IsNullable = True
				colvarMudarEscola4.IsPrimaryKey = False
				colvarMudarEscola4.IsForeignKey = False
				colvarMudarEscola4.IsReadOnly = False
				schema.Columns.Add(colvarMudarEscola4)

				Dim colvarMudarEscola5 As New TableSchema.TableColumn(schema)
				colvarMudarEscola5.ColumnName = "MudarEscola5"
				colvarMudarEscola5.DataType = DbType.String
				colvarMudarEscola5.MaxLength = 0
				colvarMudarEscola5.AutoIncrement = False
				colvarMudarEscola5.IsNullable = True
				colvarMudarEscola5.IsPrimaryKey = False
				colvarMudarEscola5.IsForeignKey = False
				colvarMudarEscola5.IsReadOnly = False
				schema.Columns.Add(colvarMudarEscola5)

				' Index 18, a nullable string.
				Dim colvarNomeEE As New TableSchema.TableColumn(schema)
				colvarNomeEE.ColumnName = "NomeEE"
				colvarNomeEE.DataType = DbType.String
				colvarNomeEE.MaxLength = 0
				colvarNomeEE.AutoIncrement = False
				colvarNomeEE.IsNullable = True
				colvarNomeEE.IsPrimaryKey = False
				colvarNomeEE.IsForeignKey = False
				colvarNomeEE.IsReadOnly = False
				schema.Columns.Add(colvarNomeEE)

				' Index 19, a nullable Boolean read as False when NULL, like MudarEscola.
				Dim colvarTemIrmaosNasEscolasPretendidas As New TableSchema.TableColumn(schema)
				colvarTemIrmaosNasEscolasPretendidas.ColumnName = "TemIrmaosNasEscolasPretendidas"
				colvarTemIrmaosNasEscolasPretendidas.DataType = DbType.Boolean
				colvarTemIrmaosNasEscolasPretendidas.MaxLength = 0
				colvarTemIrmaosNasEscolasPretendidas.AutoIncrement = False
				colvarTemIrmaosNasEscolasPretendidas.IsNullable = True
				colvarTemIrmaosNasEscolasPretendidas.IsPrimaryKey = False
				colvarTemIrmaosNasEscolasPretendidas.IsForeignKey = False
				colvarTemIrmaosNasEscolasPretendidas.IsReadOnly = False
				schema.Columns.Add(colvarTemIrmaosNasEscolasPretendidas)

				' Index 20, the third nullable Boolean column.
				Dim colvarTransita As New TableSchema.TableColumn(schema)
				colvarTransita.ColumnName = "Transita"
				colvarTransita.DataType = DbType.Boolean
				colvarTransita.MaxLength = 0
				colvarTransita.AutoIncrement = False
				colvarTransita.IsNullable = True
				colvarTransita.IsPrimaryKey = False
				colvarTransita.IsForeignKey = False
				colvarTransita.IsReadOnly = False
				schema.Columns.Add(colvarTransita)

				' Index 21, a nullable Int32 read as 0 when NULL.
				Dim colvarIDEscola As New TableSchema.TableColumn(schema)
				colvarIDEscola.ColumnName = "IDEscola"
				colvarIDEscola.DataType = DbType.Int32
				colvarIDEscola.MaxLength = 0
				colvarIDEscola.AutoIncrement = False
				colvarIDEscola.IsNullable = True
				colvarIDEscola.IsPrimaryKey = False
				colvarIDEscola.IsForeignKey = False
				colvarIDEscola.IsReadOnly = False
				schema.Columns.Add(colvarIDEscola)

				' Index 22, a nullable Int32. Because its getter turns NULL into 0, a stored 0 and
				' a NULL look the same through EMRStatus; only EMRStatusHasValue separates them.
				Dim colvarEMRStatus As New TableSchema.TableColumn(schema)
				colvarEMRStatus.ColumnName = "EMRStatus"
				colvarEMRStatus.DataType = DbType.Int32
				colvarEMRStatus.MaxLength = 0
				colvarEMRStatus.AutoIncrement = False
				colvarEMRStatus.IsNullable = True
				colvarEMRStatus.IsPrimaryKey = False
				colvarEMRStatus.IsForeignKey = False
				colvarEMRStatus.IsReadOnly = False
				schema.Columns.Add(colvarEMRStatus)

				' Index 23, a nullable string.
				Dim colvarEMRDesc As New TableSchema.TableColumn(schema)
				colvarEMRDesc.ColumnName = "EMRDesc"
				colvarEMRDesc.DataType = DbType.String
				colvarEMRDesc.MaxLength = 0
				colvarEMRDesc.AutoIncrement = False
				colvarEMRDesc.IsNullable = True
				colvarEMRDesc.IsPrimaryKey = False
				colvarEMRDesc.IsForeignKey = False
				colvarEMRDesc.IsReadOnly = False
				schema.Columns.Add(colvarEMRDesc)

				' Index 24, a nullable string.
				Dim colvarObservacoes As New TableSchema.TableColumn(schema)
				colvarObservacoes.ColumnName = "Observacoes"
				colvarObservacoes.DataType = DbType.String
				colvarObservacoes.MaxLength = 0
				colvarObservacoes.AutoIncrement = False
				colvarObservacoes.IsNullable = True
				colvarObservacoes.IsPrimaryKey = False
				colvarObservacoes.IsForeignKey = False
				colvarObservacoes.IsReadOnly = False
				schema.Columns.Add(colvarObservacoes)

				' Index 25, a nullable DateTime. Its property reads NULL as 1 January 1900, the
				' same substitute date used for ModifiedOn and DataNascimento.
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

				' Index 26, a nullable DateTime with the same 1900 substitution as CreatedOn.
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

				' Index 27. Like FK_Matricula, it is an Int32 that the schema does not mark as a
				' foreign key.
				Dim colvarFk_EncarregadoEducacao As New TableSchema.TableColumn(schema)
				colvarFk_EncarregadoEducacao.ColumnName = "FK_EncarregadoEducacao"
				colvarFk_EncarregadoEducacao.DataType = DbType.Int32
				colvarFk_EncarregadoEducacao.MaxLength = 0
				colvarFk_EncarregadoEducacao.AutoIncrement = False
				colvarFk_EncarregadoEducacao.IsNullable = True
				colvarFk_EncarregadoEducacao.IsPrimaryKey = False
				colvarFk_EncarregadoEducacao.IsForeignKey = False
				colvarFk_EncarregadoEducacao.IsReadOnly = False
				schema.Columns.Add(colvarFk_EncarregadoEducacao)

				' Index 28, a nullable Int32.
				Dim colvarTipoEE As New TableSchema.TableColumn(schema)
				colvarTipoEE.ColumnName = "TipoEE"
				colvarTipoEE.DataType = DbType.Int32
				colvarTipoEE.MaxLength = 0
				colvarTipoEE.AutoIncrement = False
				colvarTipoEE.IsNullable = True
				colvarTipoEE.IsPrimaryKey = False
				colvarTipoEE.IsForeignKey = False
				colvarTipoEE.IsReadOnly = False
				schema.Columns.Add(colvarTipoEE)

				' Indices 29 and 30, Telefone and Telemovel, are strings, so spaces, prefixes and
				' leading zeros are stored as given.
				Dim colvarTelefone As New TableSchema.TableColumn(schema)
				colvarTelefone.ColumnName = "Telefone"
				colvarTelefone.DataType = DbType.String
				colvarTelefone.MaxLength = 0
				colvarTelefone.AutoIncrement = False
				colvarTelefone.IsNullable = True
				colvarTelefone.IsPrimaryKey = False
				colvarTelefone.IsForeignKey = False
				colvarTelefone.IsReadOnly = False
				schema.Columns.Add(colvarTelefone)

				Dim colvarTelemovel As New TableSchema.TableColumn(schema)
				colvarTelemovel.ColumnName = "Telemovel"
				colvarTelemovel.DataType = DbType.String
				colvarTelemovel.MaxLength = 0
				colvarTelemovel.AutoIncrement = False
				colvarTelemovel.IsNullable = True
				colvarTelemovel.IsPrimaryKey = False
				colvarTelemovel.IsForeignKey = False
				colvarTelemovel.IsReadOnly = False
				schema.Columns.Add(colvarTelemovel)

				' Index 31, a nullable Int32 read as 0 when NULL.
				Dim colvarIdTipoIdentificacao As New TableSchema.TableColumn(schema)
				colvarIdTipoIdentificacao.ColumnName = "IdTipoIdentificacao"
				colvarIdTipoIdentificacao.DataType = DbType.Int32
				colvarIdTipoIdentificacao.MaxLength = 0
				colvarIdTipoIdentificacao.AutoIncrement = False
				colvarIdTipoIdentificacao.IsNullable = True
				colvarIdTipoIdentificacao.IsPrimaryKey = False
				colvarIdTipoIdentificacao.IsForeignKey = False
				colvarIdTipoIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarIdTipoIdentificacao)

				' Index 32, typed Int32 rather than string. Values must fit between -2,147,483,648
				' and 2,147,483,647, and any leading zeros in an entered number do not survive
				' storage.
				Dim colvarNumIdentificacao As New TableSchema.TableColumn(schema)
				colvarNumIdentificacao.ColumnName = "NumIdentificacao"
				colvarNumIdentificacao.DataType = DbType.Int32
				colvarNumIdentificacao.MaxLength = 0
				colvarNumIdentificacao.AutoIncrement = False
				colvarNumIdentificacao.IsNullable = True
				colvarNumIdentificacao.IsPrimaryKey = False
				colvarNumIdentificacao.IsForeignKey = False
				colvarNumIdentificacao.IsReadOnly = False
				schema.Columns.Add(colvarNumIdentificacao)

				' Index 33, a nullable DateTime. A NULL reads as 1 January 1900 through
				' DataNascimento.
				Dim colvarDataNascimento As New TableSchema.TableColumn(schema)
				colvarDataNascimento.ColumnName = "DataNascimento"
				colvarDataNascimento.DataType = DbType.DateTime
				colvarDataNascimento.MaxLength = 0
				colvarDataNascimento.AutoIncrement = False
				colvarDataNascimento.IsNullable = True
				colvarDataNascimento.IsPrimaryKey = False
				colvarDataNascimento.IsForeignKey = False
				colvarDataNascimento.IsReadOnly = False
				schema.Columns.Add(colvarDataNascimento)

				' Index 34, a nullable string with no length recorded in the schema.
				Dim colvarSexo As New TableSchema.TableColumn(schema)
				colvarSexo.ColumnName = "Sexo"
				colvarSexo.DataType = DbType.String
				colvarSexo.MaxLength = 0
				colvarSexo.AutoIncrement = False
				colvarSexo.IsNullable = True
				colvarSexo.IsPrimaryKey = False
				colvarSexo.IsForeignKey = False
				colvarSexo.IsReadOnly = False
				schema.Columns.Add(colvarSexo)

				' Indices 35 and 36, NomeEscolaIrmaoFrequenta and NomeIrmao, are nullable strings.
				Dim colvarNomeEscolaIrmaoFrequenta As New TableSchema.TableColumn(schema)
				colvarNomeEscolaIrmaoFrequenta.ColumnName = "NomeEscolaIrmaoFrequenta"
				colvarNomeEscolaIrmaoFrequenta.DataType = DbType.String
				colvarNomeEscolaIrmaoFrequenta.MaxLength = 0
				colvarNomeEscolaIrmaoFrequenta.AutoIncrement = False
				colvarNomeEscolaIrmaoFrequenta.IsNullable = True
				colvarNomeEscolaIrmaoFrequenta.IsPrimaryKey = False
				colvarNomeEscolaIrmaoFrequenta.IsForeignKey = False
				colvarNomeEscolaIrmaoFrequenta.IsReadOnly = False
				schema.Columns.Add(colvarNomeEscolaIrmaoFrequenta)

				Dim colvarNomeIrmao As New TableSchema.TableColumn(schema)
				colvarNomeIrmao.ColumnName = "NomeIrmao"
				colvarNomeIrmao.DataType = DbType.String
				colvarNomeIrmao.MaxLength = 0
				colvarNomeIrmao.AutoIncrement = False
				colvarNomeIrmao.IsNullable = True
				colvarNomeIrmao.IsPrimaryKey = False
				colvarNomeIrmao.IsForeignKey = False
				colvarNomeIrmao.IsReadOnly = False
				schema.Columns.Add(colvarNomeIrmao)

				' Indices 37 and 38, AnoEscolaridadeIrmao and IdadeIrmao, are nullable Int32
				' columns read as 0 when NULL.
				Dim colvarAnoEscolaridadeIrmao As New TableSchema.TableColumn(schema)
				colvarAnoEscolaridadeIrmao.ColumnName = "AnoEscolaridadeIrmao"
				colvarAnoEscolaridadeIrmao.DataType = DbType.Int32
				colvarAnoEscolaridadeIrmao.MaxLength = 0
				colvarAnoEscolaridadeIrmao.AutoIncrement = False
				colvarAnoEscolaridadeIrmao.IsNullable = True
				colvarAnoEscolaridadeIrmao.IsPrimaryKey = False
				colvarAnoEscolaridadeIrmao.IsForeignKey = False
				colvarAnoEscolaridadeIrmao.IsReadOnly = False
				schema.Columns.Add(colvarAnoEscolaridadeIrmao)

				Dim colvarIdadeIrmao As New TableSchema.TableColumn(schema)
				colvarIdadeIrmao.ColumnName = "IdadeIrmao"
				colvarIdadeIrmao.DataType = DbType.Int32
				colvarIdadeIrmao.MaxLength = 0
				colvarIdadeIrmao.AutoIncrement = False
				colvarIdadeIrmao.IsNullable = True
				colvarIdadeIrmao.IsPrimaryKey = False
				colvarIdadeIrmao.IsForeignKey = False
				colvarIdadeIrmao.IsReadOnly = False
				schema.Columns.Add(colvarIdadeIrmao)

				' Indices 39 and 40, MoralNaEscolaPretendida and NomeMoralNaEscolaPretendida, are
				' nullable strings.
				Dim colvarMoralNaEscolaPretendida As New TableSchema.TableColumn(schema)
				colvarMoralNaEscolaPretendida.ColumnName = "MoralNaEscolaPretendida"
				colvarMoralNaEscolaPretendida.DataType = DbType.String
				colvarMoralNaEscolaPretendida.MaxLength = 0
				colvarMoralNaEscolaPretendida.AutoIncrement = False
				colvarMoralNaEscolaPretendida.IsNullable = True
				colvarMoralNaEscolaPretendida.IsPrimaryKey = False
				colvarMoralNaEscolaPretendida.IsForeignKey = False
				colvarMoralNaEscolaPretendida.IsReadOnly = False
				schema.Columns.Add(colvarMoralNaEscolaPretendida)

				Dim colvarNomeMoralNaEscolaPretendida As New TableSchema.TableColumn(schema)
				colvarNomeMoralNaEscolaPretendida.ColumnName = "NomeMoralNaEscolaPretendida"
				colvarNomeMoralNaEscolaPretendida.DataType = DbType.String
				colvarNomeMoralNaEscolaPretendida.MaxLength = 0
				colvarNomeMoralNaEscolaPretendida.AutoIncrement = False
				colvarNomeMoralNaEscolaPretendida.IsNullable = True
				colvarNomeMoralNaEscolaPretendida.IsPrimaryKey = False
				colvarNomeMoralNaEscolaPretendida.IsForeignKey = False
				colvarNomeMoralNaEscolaPretendida.IsReadOnly = False
				schema.Columns.Add(colvarNomeMoralNaEscolaPretendida)

				' Index 41, the last column. A column appended after it would take index 42 and
				' need a typed accessor returning Schema.Columns(42).
				Dim colvarCursoPretendido As New TableSchema.TableColumn(schema)
				colvarCursoPretendido.ColumnName = "CursoPretendido"
				colvarCursoPretendido.DataType = DbType.String
				colvarCursoPretendido.MaxLength = 0
				colvarCursoPretendido.AutoIncrement = False
				colvarCursoPretendido.IsNullable = True
				colvarCursoPretendido.IsPrimaryKey = False
				colvarCursoPretendido.IsForeignKey = False
				colvarCursoPretendido.IsReadOnly = False
				schema.Columns.Add(colvarCursoPretendido)

				' Assigned only after every column has been added, so the Nothing check in Schema
				' never hands out a partly built definition from this thread.
				BaseSchema = schema
				' Registers the same Table object with the provider under the table name, so
				' lookups of M_RenovacaoMatricula9ano through that provider find this definition.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("M_RenovacaoMatricula9ano", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a new Query over this table. Passing Schema rather than BaseSchema
		''' guarantees the definition is built even if no instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is read without a Nullable wrapper because the column is non-nullable. The XML
		''' attribute is spelled Pk_RenovacaoMatricula9, while the database column in
		''' Columns.Pk_RenovacaoMatricula9 is PK_RenovacaoMatricula9; the two names are set
		''' independently.
		''' </summary>
		<XmlAttribute("Pk_RenovacaoMatricula9")> _
		Public Property Pk_RenovacaoMatricula9() As Integer
			Get
				' Goes through the Columns structure, so the lookup uses the database spelling of
				' the column name.
				Return GetColumnValue(Of Integer)(Columns.Pk_RenovacaoMatricula9)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_RenovacaoMatricula9, value)
			End Set
		End Property

		''' <summary>
		''' Nullable-integer pattern used by every Int32 property except the key. NULL reads as 0,
		''' and any assigned value, including 0, is stored as a real value. For example, on a row
		''' whose AnoLectivo is NULL, AnoLectivo returns 0 and AnoLectivoHasValue returns False;
		''' after assigning 0, HasValue becomes True while the getter still returns 0.
		''' </summary>
		<XmlAttribute("AnoLectivo")> _
		Public Property AnoLectivo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				' Is Nothing on a Nullable(Of Integer) is True exactly when it holds no value,
				' which selects the 0 substitute.
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The value arrives as a plain Integer, so this setter can never write NULL.
				' Setting AnoLectivoHasValue to False is the only way to clear the column.
				SetColumnValue(Columns.AnoLectivo, value)
			End Set
		End Property

		''' <summary>
		''' Reports and controls whether AnoLectivo is NULL. Being XmlIgnore, it does not appear in
		''' XML output, so a NULL AnoLectivo is serialised as the attribute value 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoHasValue() As Boolean
			Get
				' Reads through the Nullable type so the 0 substitution in the AnoLectivo getter
				' does not hide NULL.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Read before branching, so that True fills in a value only when none is present.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivo)
				If Not value Then
					' False always writes NULL and discards any current value. For example, 2011
					' becomes NULL, and AnoLectivo then returns 0.
					SetColumnValue(Columns.AnoLectivo, Nothing)
				ElseIf columnValue Is Nothing Then
					' True on a NULL column stores 0. True on a column already holding 2011 leaves
					' 2011 untouched, because this branch runs only when the column is NULL.
					SetColumnValue(Columns.AnoLectivo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Plain string pass-through with no substitution: a NULL column comes back as Nothing, so
		''' callers must handle Nothing themselves.
		''' </summary>
		<XmlAttribute("AnoTurma")> _
		Public Property AnoTurma() As String
			Get
				Return GetColumnValue(Of String)(Columns.AnoTurma)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.AnoTurma, value)
			End Set
		End Property

		''' <summary>
		''' Disc1, Disc2 and Disc3 are independent pass-throughs. None of them reads, checks or
		''' orders the other two.
		''' </summary>
		<XmlAttribute("Disc1")> _
		Public Property Disc1() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disc1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disc1, value)
			End Set
		End Property

		<XmlAttribute("Disc2")> _
		Public Property Disc2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disc2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disc2, value)
			End Set
		End Property

		<XmlAttribute("Disc3")> _
		Public Property Disc3() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disc3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disc3, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for Emr. It has no link to the EMRStatus or EMRDesc properties.
		''' </summary>
		<XmlAttribute("Emr")> _
		Public Property Emr() As String
			Get
				Return GetColumnValue(Of String)(Columns.Emr)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Emr, value)
			End Set
		End Property

		''' <summary>
		''' Same NULL-as-0 pattern as AnoLectivo. The XML attribute Fk_Matricula and the database
		''' column FK_Matricula differ only in letter case.
		''' </summary>
		<XmlAttribute("Fk_Matricula")> _
		Public Property Fk_Matricula() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Matricula, value)
			End Set
		End Property

		''' <summary>
		''' Same contract as AnoLectivoHasValue: False clears the column to NULL, and True stores 0
		''' only when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Matricula)
				If Not value Then
					SetColumnValue(Columns.Fk_Matricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Matricula, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. A row with no postal code and a row whose IDCodigoPostal is 0 both
		''' return 0 here.
		''' </summary>
		<XmlAttribute("IDCodigoPostal")> _
		Public Property IDCodigoPostal() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDCodigoPostal, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML, so serialised output cannot show whether
		''' IDCodigoPostal was NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDCodigoPostalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDCodigoPostal)
				If Not value Then
					SetColumnValue(Columns.IDCodigoPostal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDCodigoPostal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL-as-0 integer, following the same pattern as AnoLectivo.
		''' </summary>
		<XmlAttribute("Id_Curso")> _
		Public Property Id_Curso() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Curso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Id_Curso, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL. True on a NULL Id_Curso stores 0 and leaves an existing value alone.
		''' </summary>
		<XmlIgnore()> _
		Public Property Id_CursoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Curso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Id_Curso)
				If Not value Then
					SetColumnValue(Columns.Id_Curso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Id_Curso, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through. NULL comes back as Nothing.
		''' </summary>
		<XmlAttribute("Le")> _
		Public Property Le() As String
			Get
				Return GetColumnValue(Of String)(Columns.Le)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Le, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for Morada. No trimming or validation is done here.
		''' </summary>
		<XmlAttribute("Morada")> _
		Public Property Morada() As String
			Get
				Return GetColumnValue(Of String)(Columns.Morada)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Morada, value)
			End Set
		End Property

		''' <summary>
		''' Boolean form of the nullable pattern. NULL reads as False, so MudarEscolaHasValue is the
		''' only way to tell an unset value from an explicit False.
		''' </summary>
		<XmlAttribute("MudarEscola")> _
		Public Property MudarEscola() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudarEscola)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				' Assigning either True or False stores a real value. Afterwards
				' MudarEscolaHasValue reports True.
				SetColumnValue(Columns.MudarEscola, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL column stores False. The getter's result does not change, but the column
		''' stops being NULL: NULL becomes False, and HasValue goes from False to True.
		''' </summary>
		<XmlIgnore()> _
		Public Property MudarEscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.MudarEscola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.MudarEscola)
				If Not value Then
					SetColumnValue(Columns.MudarEscola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.MudarEscola, False)
				End If
			End Set
		End Property

		''' <summary>
		''' MudarEscola1 through MudarEscola5 are plain string pass-throughs. Nothing here connects
		''' their contents to the Boolean MudarEscola.
		''' </summary>
		<XmlAttribute("MudarEscola1")> _
		Public Property MudarEscola1() As String
			Get
				Return GetColumnValue(Of String)(Columns.MudarEscola1)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MudarEscola1, value)
			End Set
		End Property

		<XmlAttribute("MudarEscola2")> _
		Public Property MudarEscola2() As String
			Get
				Return GetColumnValue(Of String)(Columns.MudarEscola2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MudarEscola2, value)
			End Set
		End Property

		<XmlAttribute("MudarEscola3")> _
		Public Property MudarEscola3() As String
			Get
				Return GetColumnValue(Of String)(Columns.MudarEscola3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MudarEscola3, value)
			End Set
		End Property

		<XmlAttribute("MudarEscola4")> _
		Public Property MudarEscola4() As String
			Get
				Return GetColumnValue(Of String)(Columns.MudarEscola4)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MudarEscola4, value)
			End Set
		End Property

		<XmlAttribute("MudarEscola5")> _
		Public Property MudarEscola5() As String
			Get
				Return GetColumnValue(Of String)(Columns.MudarEscola5)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MudarEscola5, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for NomeEE. NULL comes back as Nothing.
		''' </summary>
		<XmlAttribute("NomeEE")> _
		Public Property NomeEE() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEE)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEE, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as False, the same pattern as MudarEscola.
		''' </summary>
		<XmlAttribute("TemIrmaosNasEscolasPretendidas")> _
		Public Property TemIrmaosNasEscolasPretendidas() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaosNasEscolasPretendidas)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemIrmaosNasEscolasPretendidas, value)
			End Set
		End Property

		''' <summary>
		''' Same contract as MudarEscolaHasValue: False clears to NULL, and True stores False only
		''' when the column is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TemIrmaosNasEscolasPretendidasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaosNasEscolasPretendidas) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemIrmaosNasEscolasPretendidas)
				If Not value Then
					SetColumnValue(Columns.TemIrmaosNasEscolasPretendidas, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemIrmaosNasEscolasPretendidas, False)
				End If
			End Set
		End Property

		''' <summary>
		''' Nullable Boolean read as False when NULL.
		''' </summary>
		<XmlAttribute("Transita")> _
		Public Property Transita() As Boolean
			Get
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.Transita, value)
			End Set
		End Property

		''' <summary>
		''' Needed to tell whether Transita was ever recorded, since the getter alone shows False
		''' for both NULL and an explicit False.
		''' </summary>
		<XmlIgnore()> _
		Public Property TransitaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.Transita)
				If Not value Then
					SetColumnValue(Columns.Transita, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Transita, False)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL-as-0 integer property.
		''' </summary>
		<XmlAttribute("IDEscola")> _
		Public Property IDEscola() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscola)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IDEscola, value)
			End Set
		End Property

		''' <summary>
		''' True stores 0 only when IDEscola is NULL. False always clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property IDEscolaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscola) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IDEscola)
				If Not value Then
					SetColumnValue(Columns.IDEscola, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IDEscola, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL-as-0 integer. A stored status of 0 and a missing status are indistinguishable
		''' through this getter.
		''' </summary>
		<XmlAttribute("EMRStatus")> _
		Public Property EMRStatus() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EMRStatus)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.EMRStatus, value)
			End Set
		End Property

		''' <summary>
		''' Use this flag before EMRStatus when 0 and NULL must be treated differently.
		''' </summary>
		<XmlIgnore()> _
		Public Property EMRStatusHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.EMRStatus) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.EMRStatus)
				If Not value Then
					SetColumnValue(Columns.EMRStatus, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.EMRStatus, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through for EMRDesc.
		''' </summary>
		<XmlAttribute("EMRDesc")> _
		Public Property EMRDesc() As String
			Get
				Return GetColumnValue(Of String)(Columns.EMRDesc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.EMRDesc, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for Observacoes. No length is recorded in the schema.
		''' </summary>
		<XmlAttribute("Observacoes")> _
		Public Property Observacoes() As String
			Get
				Return GetColumnValue(Of String)(Columns.Observacoes)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Observacoes, value)
			End Set
		End Property

		''' <summary>
		''' DateTime form of the nullable pattern. NULL reads as New DateTime(1900, 1, 1) at
		''' midnight, not as DateTime.MinValue, so a comparison against MinValue never matches a
		''' NULL CreatedOn.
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
				' Any assigned DateTime, including 1 January 1900, is stored as a real value.
				SetColumnValue(Columns.CreatedOn, value)
			End Set
		End Property

		''' <summary>
		''' The only reliable NULL test for CreatedOn, because a stored 1 January 1900 reads the
		''' same as NULL through the getter.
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
					' True on a NULL column stores 1 January 1900, turning the substitute date
					' into a real stored value.
					SetColumnValue(Columns.CreatedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' Same 1900 substitution as CreatedOn. Nothing in this class updates ModifiedOn on its
		''' own.
		''' </summary>
		<XmlAttribute("ModifiedOn")> _
		Public Property ModifiedOn() As DateTime
			Get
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

		''' <summary>
		''' False clears ModifiedOn to NULL. True stores 1 January 1900 only when it is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ModifiedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.ModifiedOn)
				If Not value Then
					SetColumnValue(Columns.ModifiedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ModifiedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' NULL-as-0 integer. The XML attribute Fk_EncarregadoEducacao differs in case from the
		''' database column FK_EncarregadoEducacao.
		''' </summary>
		<XmlAttribute("Fk_EncarregadoEducacao")> _
		Public Property Fk_EncarregadoEducacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_EncarregadoEducacao, value)
			End Set
		End Property

		''' <summary>
		''' Same contract as Fk_MatriculaHasValue.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_EncarregadoEducacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_EncarregadoEducacao)
				If Not value Then
					SetColumnValue(Columns.Fk_EncarregadoEducacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_EncarregadoEducacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL-as-0 integer property.
		''' </summary>
		<XmlAttribute("TipoEE")> _
		Public Property TipoEE() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.TipoEE, value)
			End Set
		End Property

		''' <summary>
		''' True stores 0 only when TipoEE is NULL. False always writes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property TipoEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.TipoEE)
				If Not value Then
					SetColumnValue(Columns.TipoEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TipoEE, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through, so the number is kept exactly as entered.
		''' </summary>
		<XmlAttribute("Telefone")> _
		Public Property Telefone() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telefone)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telefone, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through, so the number is kept exactly as entered.
		''' </summary>
		<XmlAttribute("Telemovel")> _
		Public Property Telemovel() As String
			Get
				Return GetColumnValue(Of String)(Columns.Telemovel)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Telemovel, value)
			End Set
		End Property

		''' <summary>
		''' NULL-as-0 integer property.
		''' </summary>
		<XmlAttribute("IdTipoIdentificacao")> _
		Public Property IdTipoIdentificacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoIdentificacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdTipoIdentificacao, value)
			End Set
		End Property

		''' <summary>
		''' Same contract as the other integer HasValue properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdTipoIdentificacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoIdentificacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdTipoIdentificacao)
				If Not value Then
					SetColumnValue(Columns.IdTipoIdentificacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdTipoIdentificacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0. The stored value is limited to the Int32 range.
		''' </summary>
		<XmlAttribute("NumIdentificacao")> _
		Public Property NumIdentificacao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumIdentificacao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.NumIdentificacao, value)
			End Set
		End Property

		''' <summary>
		''' False clears NumIdentificacao to NULL. True stores 0 only when it is NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property NumIdentificacaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NumIdentificacao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NumIdentificacao)
				If Not value Then
					SetColumnValue(Columns.NumIdentificacao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.NumIdentificacao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 1 January 1900. For example, an age worked out from this getter for a row
		''' with no birth date would be measured from 1900 unless DataNascimentoHasValue is checked
		''' first.
		''' </summary>
		<XmlAttribute("DataNascimento")> _
		Public Property DataNascimento() As DateTime
			Get
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DataNascimento, value)
			End Set
		End Property

		''' <summary>
		''' True on a NULL birth date stores 1 January 1900 as a real value. False clears it.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataNascimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DataNascimento)
				If Not value Then
					SetColumnValue(Columns.DataNascimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DataNascimento, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through. The schema puts no length or allowed-value limit on Sexo.
		''' </summary>
		<XmlAttribute("Sexo")> _
		Public Property Sexo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sexo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sexo, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for the school name.
		''' </summary>
		<XmlAttribute("NomeEscolaIrmaoFrequenta")> _
		Public Property NomeEscolaIrmaoFrequenta() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeEscolaIrmaoFrequenta)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeEscolaIrmaoFrequenta, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for NomeIrmao.
		''' </summary>
		<XmlAttribute("NomeIrmao")> _
		Public Property NomeIrmao() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeIrmao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeIrmao, value)
			End Set
		End Property

		''' <summary>
		''' NULL-as-0 integer property.
		''' </summary>
		<XmlAttribute("AnoEscolaridadeIrmao")> _
		Public Property AnoEscolaridadeIrmao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEscolaridadeIrmao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoEscolaridadeIrmao, value)
			End Set
		End Property

		''' <summary>
		''' False clears to NULL. True stores 0 only when NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoEscolaridadeIrmaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEscolaridadeIrmao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoEscolaridadeIrmao)
				If Not value Then
					SetColumnValue(Columns.AnoEscolaridadeIrmao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoEscolaridadeIrmao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL-as-0 integer, so a missing age and an age of 0 read the same.
		''' </summary>
		<XmlAttribute("IdadeIrmao")> _
		Public Property IdadeIrmao() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeIrmao)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.IdadeIrmao, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a missing IdadeIrmao from a stored 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property IdadeIrmaoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeIrmao) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.IdadeIrmao)
				If Not value Then
					SetColumnValue(Columns.IdadeIrmao, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.IdadeIrmao, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String pass-through for MoralNaEscolaPretendida.
		''' </summary>
		<XmlAttribute("MoralNaEscolaPretendida")> _
		Public Property MoralNaEscolaPretendida() As String
			Get
				Return GetColumnValue(Of String)(Columns.MoralNaEscolaPretendida)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.MoralNaEscolaPretendida, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for NomeMoralNaEscolaPretendida.
		''' </summary>
		<XmlAttribute("NomeMoralNaEscolaPretendida")> _
		Public Property NomeMoralNaEscolaPretendida() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeMoralNaEscolaPretendida)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeMoralNaEscolaPretendida, value)
			End Set
		End Property

		''' <summary>
		''' String pass-through for CursoPretendido, the last mapped column.
		''' </summary>
		<XmlAttribute("CursoPretendido")> _
		Public Property CursoPretendido() As String
			Get
				Return GetColumnValue(Of String)(Columns.CursoPretendido)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CursoPretendido, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' The typed column accessors fetch by position, not by name, so each index must match the
		''' Add order in GetTableSchema. Index 0 is PK_RenovacaoMatricula9 because the key column is
		''' added first.
		''' </summary>
		Public Shared ReadOnly Property Pk_RenovacaoMatricula9Column() As TableSchema.TableColumn
			Get
				' Going through Schema builds the definition on first use, so these accessors work
				' before any instance exists.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoColumn() As TableSchema.TableColumn
			Get
				' Index 1 is AnoLectivo, the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AnoTurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Disc1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property Disc2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Disc3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property EmrColumn() As TableSchema.TableColumn
			Get
				' Index 6 is Emr, added right after Disc3.
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatriculaColumn() As TableSchema.TableColumn
			Get
				' Index 7 is FK_Matricula. The returned column reports IsForeignKey as False.
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property IDCodigoPostalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property Id_CursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property LeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property MudarEscolaColumn() As TableSchema.TableColumn
			Get
				' Index 12 is the Boolean MudarEscola. Indices 13 to 17 that follow are the string
				' columns MudarEscola1 to MudarEscola5.
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property MudarEscola1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property MudarEscola2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property MudarEscola3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property MudarEscola4Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property MudarEscola5Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEEColumn() As TableSchema.TableColumn
			Get
				' Index 18 is NomeEE, added right after MudarEscola5.
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property TemIrmaosNasEscolasPretendidasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property TransitaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property IDEscolaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property EMRStatusColumn() As TableSchema.TableColumn
			Get
				' Index 22 is EMRStatus, added after IDEscola and before EMRDesc.
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property EMRDescColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property ObservacoesColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property CreatedOnColumn() As TableSchema.TableColumn
			Get
				' Index 25 is CreatedOn, and index 26 is ModifiedOn.
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property ModifiedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_EncarregadoEducacaoColumn() As TableSchema.TableColumn
			Get
				' Index 27 is FK_EncarregadoEducacao.
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property TipoEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property TelefoneColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property IdTipoIdentificacaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		Public Shared ReadOnly Property NumIdentificacaoColumn() As TableSchema.TableColumn
			Get
				' Index 32 is NumIdentificacao, the Int32 column after IdTipoIdentificacao.
				Return Schema.Columns(32)
			End Get
		End Property

		Public Shared ReadOnly Property DataNascimentoColumn() As TableSchema.TableColumn
			Get
				' Index 33 is DataNascimento, the last DateTime column in the order.
				Return Schema.Columns(33)
			End Get
		End Property

		Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		Public Shared ReadOnly Property NomeEscolaIrmaoFrequentaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		Public Shared ReadOnly Property NomeIrmaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		Public Shared ReadOnly Property AnoEscolaridadeIrmaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		Public Shared ReadOnly Property IdadeIrmaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		Public Shared ReadOnly Property MoralNaEscolaPretendidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		Public Shared ReadOnly Property NomeMoralNaEscolaPretendidaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		Public Shared ReadOnly Property CursoPretendidoColumn() As TableSchema.TableColumn
			Get
				' Index 41 is CursoPretendido, the final column; the collection holds 42 entries,
				' indices 0 to 41.
				Return Schema.Columns(41)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as shared strings. Every property accessor passes these
		''' values to GetColumnValue and SetColumnValue instead of literals. The fields are Public
		''' Shared and not ReadOnly, so assigning one anywhere changes the column name every
		''' accessor of that column uses.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a Structure to declare at least one instance member. This
			''' field meets that requirement and is never read.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Holds the database spelling PK_RenovacaoMatricula9, not the Pk_ spelling used by the
			''' field and the XML attribute.
			''' </summary>
			Public Shared Pk_RenovacaoMatricula9 As String = "PK_RenovacaoMatricula9"
			Public Shared AnoLectivo As String = "AnoLectivo"
			Public Shared AnoTurma As String = "AnoTurma"
			Public Shared Disc1 As String = "Disc1"
			Public Shared Disc2 As String = "Disc2"
			Public Shared Disc3 As String = "Disc3"
			Public Shared Emr As String = "Emr"
			''' <summary>
			''' Holds FK_Matricula in database case, which is the form LoadByParam and the accessors
			''' need.
			''' </summary>
			Public Shared Fk_Matricula As String = "FK_Matricula"
			Public Shared IDCodigoPostal As String = "IDCodigoPostal"
			Public Shared Id_Curso As String = "Id_Curso"
			Public Shared Le As String = "Le"
			Public Shared Morada As String = "Morada"
			Public Shared MudarEscola As String = "MudarEscola"
			Public Shared MudarEscola1 As String = "MudarEscola1"
			Public Shared MudarEscola2 As String = "MudarEscola2"
			Public Shared MudarEscola3 As String = "MudarEscola3"
			Public Shared MudarEscola4 As String = "MudarEscola4"
			Public Shared MudarEscola5 As String = "MudarEscola5"
			Public Shared NomeEE As String = "NomeEE"
			Public Shared TemIrmaosNasEscolasPretendidas As String = "TemIrmaosNasEscolasPretendidas"
			Public Shared Transita As String = "Transita"
			Public Shared IDEscola As String = "IDEscola"
			Public Shared EMRStatus As String = "EMRStatus"
			Public Shared EMRDesc As String = "EMRDesc"
			Public Shared Observacoes As String = "Observacoes"
			Public Shared CreatedOn As String = "CreatedOn"
			Public Shared ModifiedOn As String = "ModifiedOn"
			''' <summary>
			''' Holds FK_EncarregadoEducacao in database case, matching the ColumnName set in
			''' GetTableSchema.
			''' </summary>
			Public Shared Fk_EncarregadoEducacao As String = "FK_EncarregadoEducacao"
			Public Shared TipoEE As String = "TipoEE"
			Public Shared Telefone As String = "Telefone"
			Public Shared Telemovel As String = "Telemovel"
			Public Shared IdTipoIdentificacao As String = "IdTipoIdentificacao"
			Public Shared NumIdentificacao As String = "NumIdentificacao"
			Public Shared DataNascimento As String = "DataNascimento"
			Public Shared Sexo As String = "Sexo"
			Public Shared NomeEscolaIrmaoFrequenta As String = "NomeEscolaIrmaoFrequenta"
			Public Shared NomeIrmao As String = "NomeIrmao"
			Public Shared AnoEscolaridadeIrmao As String = "AnoEscolaridadeIrmao"
			Public Shared IdadeIrmao As String = "IdadeIrmao"
			Public Shared MoralNaEscolaPretendida As String = "MoralNaEscolaPretendida"
			Public Shared NomeMoralNaEscolaPretendida As String = "NomeMoralNaEscolaPretendida"
			''' <summary>
			''' Must stay identical to the ColumnName given to index 41 in GetTableSchema, or the
			''' CursoPretendido property will look up a column that does not exist.
			''' </summary>
			Public Shared CursoPretendido As String = "CursoPretendido"
		End Structure
#End Region
	End Class
End Namespace
