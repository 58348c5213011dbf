Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_DisciplinasMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DisciplinasMISI
		Inherits ActiveRecord(Of DisciplinasMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Sets up a blank record for insertion. The schema is built first so that SetDefaults and
		''' MarkNew have a column list to work on. MarkNew flags the record as new, unlike the key
		''' and parameter constructors below.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, SetDefaults is never applied here. With True the
		''' defaults come from ForceDefaults. With False no defaults are applied at all, but the
		''' record is still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Thin wrapper so that the three constructors which apply code defaults all go through one
		''' call.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by primary key, meaning the PK_DisciplinasMISI value. Defaults are
		''' set before the load, so any column the load fills overwrites them. MarkNew is not
		''' called, so the record's state after construction is whatever LoadByKey leaves.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column. The name should be one of the Columns strings, for example
		''' Columns.CodDisc ("CodDisc"), so that it matches a ColumnName declared in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before touching column values, which ensures the schema
		''' exists. It is Shared, so the schema belongs to the type and is not built per instance.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor: when BaseSchema is still Nothing it builds the schema first. Because of
		''' this, the typed column properties and CreateQuery work even before any instance has been
		''' constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Nothing means GetTableSchema has not yet assigned BaseSchema. That assignment
				' happens only after all columns are added, so a non-Nothing value here always
				' carries the full column list.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Builds the in-memory description of D_DisciplinasMISI once, guarded by
		''' IsSchemaInitialized. It holds 32 columns: one Int32 identity key followed by 31 nullable
		''' strings. The order of the Add calls is a contract, because each typed column property
		''' below fetches its column by position.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' The provider name must match DB.Provider's "SubSonicProviderMISI". Otherwise
				' records of this table and queries made through DB would run against different
				' providers.
				Dim schema As New TableSchema.Table("D_DisciplinasMISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				' The collection starts empty here, so the Add calls below are the only columns
				' the schema will have.
				schema.Columns = New TableSchema.TableColumnCollection()
				' The table is addressed in the dbo schema.
				schema.SchemaName = "dbo"

				' Position 0. It is the only Int32, auto-incremented, non-nullable and primary-key
				' column, so the database assigns its value and a new record can be saved without
				' setting Pk_DisciplinasMISI.
				Dim colvarPk_DisciplinasMISI As New TableSchema.TableColumn(schema)
				colvarPk_DisciplinasMISI.ColumnName = "PK_DisciplinasMISI"
				colvarPk_DisciplinasMISI.DataType = DbType.Int32
				colvarPk_DisciplinasMISI.MaxLength = 0
				colvarPk_DisciplinasMISI.AutoIncrement = True
				colvarPk_DisciplinasMISI.IsNullable = False
				colvarPk_DisciplinasMISI.IsPrimaryKey = True
				colvarPk_DisciplinasMISI.IsForeignKey = False
				colvarPk_DisciplinasMISI.IsReadOnly = False
				' Being added first is what makes Pk_DisciplinasMISIColumn's Schema.Columns(0)
				' return this key column.
				schema.Columns.Add(colvarPk_DisciplinasMISI)

				' Position 1. This and every later column use the same flags: String, MaxLength 0,
				' nullable, not a key and not read-only. Only the name and the position differ.
				Dim colvarArtistico_Danca As New TableSchema.TableColumn(schema)
				colvarArtistico_Danca.ColumnName = "Artistico_Danca"
				colvarArtistico_Danca.DataType = DbType.String
				colvarArtistico_Danca.MaxLength = 0
				colvarArtistico_Danca.AutoIncrement = False
				colvarArtistico_Danca.IsNullable = True
				colvarArtistico_Danca.IsPrimaryKey = False
				colvarArtistico_Danca.IsForeignKey = False
				colvarArtistico_Danca.IsReadOnly = False
				' Each Add appends to the end of the list. Inserting a new column here would shift
				' every later index, for example BasRec1C from 3 to 4, and break the fixed indexes
				' in Typed Columns.
				schema.Columns.Add(colvarArtistico_Danca)

				Dim colvarArtistico_Musica As New TableSchema.TableColumn(schema)
				colvarArtistico_Musica.ColumnName = "Artistico_Musica"
				colvarArtistico_Musica.DataType = DbType.String
				colvarArtistico_Musica.MaxLength = 0
				colvarArtistico_Musica.AutoIncrement = False
				colvarArtistico_Musica.IsNullable = True
				colvarArtistico_Musica.IsPrimaryKey = False
				colvarArtistico_Musica.IsForeignKey = False
				colvarArtistico_Musica.IsReadOnly = False
				schema.Columns.Add(colvarArtistico_Musica)

				' Positions 3 to 9 are the seven Bas columns, in the order BasRec1C, BasRec2C,
				' BasRec3C, BasReg1C, BasReg2C, BasReg3C, BasVocacional. Their typed column
				' properties index 3 through 9 to match.
				Dim colvarBasRec1C As New TableSchema.TableColumn(schema)
				colvarBasRec1C.ColumnName = "BasRec1C"
				colvarBasRec1C.DataType = DbType.String
				colvarBasRec1C.MaxLength = 0
				colvarBasRec1C.AutoIncrement = False
				colvarBasRec1C.IsNullable = True
				colvarBasRec1C.IsPrimaryKey = False
				colvarBasRec1C.IsForeignKey = False
				colvarBasRec1C.IsReadOnly = False
				schema.Columns.Add(colvarBasRec1C)

				Dim colvarBasRec2C As New TableSchema.TableColumn(schema)
				colvarBasRec2C.ColumnName = "BasRec2C"
				colvarBasRec2C.DataType = DbType.String
				colvarBasRec2C.MaxLength = 0
				colvarBasRec2C.AutoIncrement = False
				colvarBasRec2C.IsNullable = True
				colvarBasRec2C.IsPrimaryKey = False
				colvarBasRec2C.IsForeignKey = False
				colvarBasRec2C.IsReadOnly = False
				schema.Columns.Add(colvarBasRec2C)

				Dim colvarBasRec3C As New TableSchema.TableColumn(schema)
				colvarBasRec3C.ColumnName = "BasRec3C"
				colvarBasRec3C.DataType = DbType.String
				colvarBasRec3C.MaxLength = 0
				colvarBasRec3C.AutoIncrement = False
				colvarBasRec3C.IsNullable = True
				colvarBasRec3C.IsPrimaryKey = False
				colvarBasRec3C.IsForeignKey = False
				colvarBasRec3C.IsReadOnly = False
				schema.Columns.Add(colvarBasRec3C)

				Dim colvarBasReg1C As New TableSchema.TableColumn(schema)
				colvarBasReg1C.ColumnName = "BasReg1C"
				colvarBasReg1C.DataType = DbType.String
				colvarBasReg1C.MaxLength = 0
				colvarBasReg1C.AutoIncrement = False
				colvarBasReg1C.IsNullable = True
				colvarBasReg1C.IsPrimaryKey = False
				colvarBasReg1C.IsForeignKey = False
				colvarBasReg1C.IsReadOnly = False
				schema.Columns.Add(colvarBasReg1C)

				Dim colvarBasReg2C As New TableSchema.TableColumn(schema)
				colvarBasReg2C.ColumnName = "BasReg2C"
				colvarBasReg2C.DataType = DbType.String
				colvarBasReg2C.MaxLength = 0
				colvarBasReg2C.AutoIncrement = False
				colvarBasReg2C.IsNullable = True
				colvarBasReg2C.IsPrimaryKey = False
				colvarBasReg2C.IsForeignKey = False
				colvarBasReg2C.IsReadOnly = False
				schema.Columns.Add(colvarBasReg2C)

				Dim colvarBasReg3C As New TableSchema.TableColumn(schema)
				colvarBasReg3C.ColumnName = "BasReg3C"
				colvarBasReg3C.DataType = DbType.String
				colvarBasReg3C.MaxLength = 0
				colvarBasReg3C.AutoIncrement = False
				colvarBasReg3C.IsNullable = True
				colvarBasReg3C.IsPrimaryKey = False
				colvarBasReg3C.IsForeignKey = False
				colvarBasReg3C.IsReadOnly = False
				schema.Columns.Add(colvarBasReg3C)

				Dim colvarBasVocacional As New TableSchema.TableColumn(schema)
				colvarBasVocacional.ColumnName = "BasVocacional"
				colvarBasVocacional.DataType = DbType.String
				colvarBasVocacional.MaxLength = 0
				colvarBasVocacional.AutoIncrement = False
				colvarBasVocacional.IsNullable = True
				colvarBasVocacional.IsPrimaryKey = False
				colvarBasVocacional.IsForeignKey = False
				colvarBasVocacional.IsReadOnly = False
				schema.Columns.Add(colvarBasVocacional)

				' Positions 10 and 11 are Cef and Cet.
				Dim colvarCef As New TableSchema.TableColumn(schema)
				colvarCef.ColumnName = "Cef"
				colvarCef.DataType = DbType.String
				colvarCef.MaxLength = 0
				colvarCef.AutoIncrement = False
				colvarCef.IsNullable = True
				colvarCef.IsPrimaryKey = False
				colvarCef.IsForeignKey = False
				colvarCef.IsReadOnly = False
				schema.Columns.Add(colvarCef)

				Dim colvarCet As New TableSchema.TableColumn(schema)
				colvarCet.ColumnName = "Cet"
				colvarCet.DataType = DbType.String
				colvarCet.MaxLength = 0
				colvarCet.AutoIncrement = False
				colvarCet.IsNullable = True
				colvarCet.IsPrimaryKey = False
				colvarCet.IsForeignKey = False
				colvarCet.IsReadOnly = False
				schema.Columns.Add(colvarCet)

				' Position 12. Tracing the Adds: the key is 0, Artistico_Danca and
				' Artistico_Musica are 1 and 2, the seven Bas columns are 3 to 9, Cef and Cet are
				' 10 and 11, so CodDisc is 12, the index CodDiscColumn uses.
				Dim colvarCodDisc As New TableSchema.TableColumn(schema)
				colvarCodDisc.ColumnName = "CodDisc"
				colvarCodDisc.DataType = DbType.String
				colvarCodDisc.MaxLength = 0
				colvarCodDisc.AutoIncrement = False
				colvarCodDisc.IsNullable = True
				colvarCodDisc.IsPrimaryKey = False
				colvarCodDisc.IsForeignKey = False
				colvarCodDisc.IsReadOnly = False
				schema.Columns.Add(colvarCodDisc)

				' Position 13. Nullable like the other strings, so the Disciplina property can
				' return Nothing for a row without a value.
				Dim colvarDisciplina As New TableSchema.TableColumn(schema)
				colvarDisciplina.ColumnName = "Disciplina"
				colvarDisciplina.DataType = DbType.String
				colvarDisciplina.MaxLength = 0
				colvarDisciplina.AutoIncrement = False
				colvarDisciplina.IsNullable = True
				colvarDisciplina.IsPrimaryKey = False
				colvarDisciplina.IsForeignKey = False
				colvarDisciplina.IsReadOnly = False
				schema.Columns.Add(colvarDisciplina)

				' Position 14.
				Dim colvarEfa As New TableSchema.TableColumn(schema)
				colvarEfa.ColumnName = "Efa"
				colvarEfa.DataType = DbType.String
				colvarEfa.MaxLength = 0
				colvarEfa.AutoIncrement = False
				colvarEfa.IsNullable = True
				colvarEfa.IsPrimaryKey = False
				colvarEfa.IsForeignKey = False
				colvarEfa.IsReadOnly = False
				schema.Columns.Add(colvarEfa)

				' Positions 15 and 16 are NomeDisc and NomeExtenso, followed by PreEscolar at 17.
				Dim colvarNomeDisc As New TableSchema.TableColumn(schema)
				colvarNomeDisc.ColumnName = "NomeDisc"
				colvarNomeDisc.DataType = DbType.String
				colvarNomeDisc.MaxLength = 0
				colvarNomeDisc.AutoIncrement = False
				colvarNomeDisc.IsNullable = True
				colvarNomeDisc.IsPrimaryKey = False
				colvarNomeDisc.IsForeignKey = False
				colvarNomeDisc.IsReadOnly = False
				schema.Columns.Add(colvarNomeDisc)

				Dim colvarNomeExtenso As New TableSchema.TableColumn(schema)
				colvarNomeExtenso.ColumnName = "NomeExtenso"
				colvarNomeExtenso.DataType = DbType.String
				colvarNomeExtenso.MaxLength = 0
				colvarNomeExtenso.AutoIncrement = False
				colvarNomeExtenso.IsNullable = True
				colvarNomeExtenso.IsPrimaryKey = False
				colvarNomeExtenso.IsForeignKey = False
				colvarNomeExtenso.IsReadOnly = False
				schema.Columns.Add(colvarNomeExtenso)

				Dim colvarPreEscolar As New TableSchema.TableColumn(schema)
				colvarPreEscolar.ColumnName = "PreEscolar"
				colvarPreEscolar.DataType = DbType.String
				colvarPreEscolar.MaxLength = 0
				colvarPreEscolar.AutoIncrement = False
				colvarPreEscolar.IsNullable = True
				colvarPreEscolar.IsPrimaryKey = False
				colvarPreEscolar.IsForeignKey = False
				colvarPreEscolar.IsReadOnly = False
				schema.Columns.Add(colvarPreEscolar)

				' Positions 18 to 31 are the fourteen Sec_ columns.
				' Sec_Artistico_ArtesVisuaisEAudioVisuais opens the run at 18.
				Dim colvarSec_Artistico_ArtesVisuaisEAudioVisuais As New TableSchema.TableColumn(schema)
				colvarSec_Artistico_ArtesVisuaisEAudioVisuais.ColumnName = "Sec_Artistico_ArtesVisuaisEAudioVisuais"
				colvarSec_Artistico_ArtesVisuaisEAudioVisuais.DataType = DbType.String
				colvarSec_Artistico_ArtesVisuaisEAudioVisuais.MaxLength = 0
				colvarSec_Artistico_ArtesVisuaisEAudioVisuais.AutoIncrement = False
				colvarSec_Artistico_ArtesVisuaisEAudioVisuais.IsNullable = True
				colvarSec_Artistico_ArtesVisuaisEAudioVisuais.IsPrimaryKey = False
				colvarSec_Artistico_ArtesVisuaisEAudioVisuais.IsForeignKey = False
				colvarSec_Artistico_ArtesVisuaisEAudioVisuais.IsReadOnly = False
				schema.Columns.Add(colvarSec_Artistico_ArtesVisuaisEAudioVisuais)

				Dim colvarSec_Artistico_Danca As New TableSchema.TableColumn(schema)
				colvarSec_Artistico_Danca.ColumnName = "Sec_Artistico_Danca"
				colvarSec_Artistico_Danca.DataType = DbType.String
				colvarSec_Artistico_Danca.MaxLength = 0
				colvarSec_Artistico_Danca.AutoIncrement = False
				colvarSec_Artistico_Danca.IsNullable = True
				colvarSec_Artistico_Danca.IsPrimaryKey = False
				colvarSec_Artistico_Danca.IsForeignKey = False
				colvarSec_Artistico_Danca.IsReadOnly = False
				schema.Columns.Add(colvarSec_Artistico_Danca)

				Dim colvarSec_Artistico_Musica As New TableSchema.TableColumn(schema)
				colvarSec_Artistico_Musica.ColumnName = "Sec_Artistico_Musica"
				colvarSec_Artistico_Musica.DataType = DbType.String
				colvarSec_Artistico_Musica.MaxLength = 0
				colvarSec_Artistico_Musica.AutoIncrement = False
				colvarSec_Artistico_Musica.IsNullable = True
				colvarSec_Artistico_Musica.IsPrimaryKey = False
				colvarSec_Artistico_Musica.IsForeignKey = False
				colvarSec_Artistico_Musica.IsReadOnly = False
				schema.Columns.Add(colvarSec_Artistico_Musica)

				Dim colvarSec_PlanosProprios As New TableSchema.TableColumn(schema)
				colvarSec_PlanosProprios.ColumnName = "Sec_PlanosProprios"
				colvarSec_PlanosProprios.DataType = DbType.String
				colvarSec_PlanosProprios.MaxLength = 0
				colvarSec_PlanosProprios.AutoIncrement = False
				colvarSec_PlanosProprios.IsNullable = True
				colvarSec_PlanosProprios.IsPrimaryKey = False
				colvarSec_PlanosProprios.IsForeignKey = False
				colvarSec_PlanosProprios.IsReadOnly = False
				schema.Columns.Add(colvarSec_PlanosProprios)

				Dim colvarSec_Profissional As New TableSchema.TableColumn(schema)
				colvarSec_Profissional.ColumnName = "Sec_Profissional"
				colvarSec_Profissional.DataType = DbType.String
				colvarSec_Profissional.MaxLength = 0
				colvarSec_Profissional.AutoIncrement = False
				colvarSec_Profissional.IsNullable = True
				colvarSec_Profissional.IsPrimaryKey = False
				colvarSec_Profissional.IsForeignKey = False
				colvarSec_Profissional.IsReadOnly = False
				schema.Columns.Add(colvarSec_Profissional)

				' Position 23.
				Dim colvarSec_Recorrente_ArtesVisuaisEAudioVisuais As New TableSchema.TableColumn(schema)
				colvarSec_Recorrente_ArtesVisuaisEAudioVisuais.ColumnName = "Sec_Recorrente_ArtesVisuaisEAudioVisuais"
				colvarSec_Recorrente_ArtesVisuaisEAudioVisuais.DataType = DbType.String
				colvarSec_Recorrente_ArtesVisuaisEAudioVisuais.MaxLength = 0
				colvarSec_Recorrente_ArtesVisuaisEAudioVisuais.AutoIncrement = False
				colvarSec_Recorrente_ArtesVisuaisEAudioVisuais.IsNullable = True
				colvarSec_Recorrente_ArtesVisuaisEAudioVisuais.IsPrimaryKey = False
				colvarSec_Recorrente_ArtesVisuaisEAudioVisuais.IsForeignKey = False
				colvarSec_Recorrente_ArtesVisuaisEAudioVisuais.IsReadOnly = False
				schema.Columns.Add(colvarSec_Recorrente_ArtesVisuaisEAudioVisuais)

				Dim colvarSec_Recorrente_Artistico As New TableSchema.TableColumn(schema)
				colvarSec_Recorrente_Artistico.ColumnName = "Sec_Recorrente_Artistico"
				colvarSec_Recorrente_Artistico.DataType = DbType.String
				colvarSec_Recorrente_Artistico.MaxLength = 0
				colvarSec_Recorrente_Artistico.AutoIncrement = False
				colvarSec_Recorrente_Artistico.IsNullable = True
				colvarSec_Recorrente_Artistico.IsPrimaryKey = False
				colvarSec_Recorrente_Artistico.IsForeignKey = False
				colvarSec_Recorrente_Artistico.IsReadOnly = False
				schema.Columns.Add(colvarSec_Recorrente_Artistico)

				Dim colvarSec_Recorrente_CursosCH As New TableSchema.TableColumn(schema)
				colvarSec_Recorrente_CursosCH.ColumnName = "Sec_Recorrente_CursosCH"
				colvarSec_Recorrente_CursosCH.DataType = DbType.String
				colvarSec_Recorrente_CursosCH.MaxLength = 0
				colvarSec_Recorrente_CursosCH.AutoIncrement = False
				colvarSec_Recorrente_CursosCH.IsNullable = True
				colvarSec_Recorrente_CursosCH.IsPrimaryKey = False
				colvarSec_Recorrente_CursosCH.IsForeignKey = False
				colvarSec_Recorrente_CursosCH.IsReadOnly = False
				schema.Columns.Add(colvarSec_Recorrente_CursosCH)

				Dim colvarSec_Recorrente_CursosTecnologicos As New TableSchema.TableColumn(schema)
				colvarSec_Recorrente_CursosTecnologicos.ColumnName = "Sec_Recorrente_CursosTecnologicos"
				colvarSec_Recorrente_CursosTecnologicos.DataType = DbType.String
				colvarSec_Recorrente_CursosTecnologicos.MaxLength = 0
				colvarSec_Recorrente_CursosTecnologicos.AutoIncrement = False
				colvarSec_Recorrente_CursosTecnologicos.IsNullable = True
				colvarSec_Recorrente_CursosTecnologicos.IsPrimaryKey = False
				colvarSec_Recorrente_CursosTecnologicos.IsForeignKey = False
				colvarSec_Recorrente_CursosTecnologicos.IsReadOnly = False
				schema.Columns.Add(colvarSec_Recorrente_CursosTecnologicos)

				' Positions 27 to 30 are the four Sec_Regular_ columns.
				Dim colvarSec_Regular_Artistico As New TableSchema.TableColumn(schema)
				colvarSec_Regular_Artistico.ColumnName = "Sec_Regular_Artistico"
				colvarSec_Regular_Artistico.DataType = DbType.String
				colvarSec_Regular_Artistico.MaxLength = 0
				colvarSec_Regular_Artistico.AutoIncrement = False
				colvarSec_Regular_Artistico.IsNullable = True
				colvarSec_Regular_Artistico.IsPrimaryKey = False
				colvarSec_Regular_Artistico.IsForeignKey = False
				colvarSec_Regular_Artistico.IsReadOnly = False
				schema.Columns.Add(colvarSec_Regular_Artistico)

				Dim colvarSec_Regular_CursosCH As New TableSchema.TableColumn(schema)
				colvarSec_Regular_CursosCH.ColumnName = "Sec_Regular_CursosCH"
				colvarSec_Regular_CursosCH.DataType = DbType.String
				colvarSec_Regular_CursosCH.MaxLength = 0
				colvarSec_Regular_CursosCH.AutoIncrement = False
				colvarSec_Regular_CursosCH.IsNullable = True
				colvarSec_Regular_CursosCH.IsPrimaryKey = False
				colvarSec_Regular_CursosCH.IsForeignKey = False
				colvarSec_Regular_CursosCH.IsReadOnly = False
				schema.Columns.Add(colvarSec_Regular_CursosCH)

				Dim colvarSec_Regular_CursosGeral As New TableSchema.TableColumn(schema)
				colvarSec_Regular_CursosGeral.ColumnName = "Sec_Regular_CursosGeral"
				colvarSec_Regular_CursosGeral.DataType = DbType.String
				colvarSec_Regular_CursosGeral.MaxLength = 0
				colvarSec_Regular_CursosGeral.AutoIncrement = False
				colvarSec_Regular_CursosGeral.IsNullable = True
				colvarSec_Regular_CursosGeral.IsPrimaryKey = False
				colvarSec_Regular_CursosGeral.IsForeignKey = False
				colvarSec_Regular_CursosGeral.IsReadOnly = False
				schema.Columns.Add(colvarSec_Regular_CursosGeral)

				Dim colvarSec_Regular_CursosTecnologicos As New TableSchema.TableColumn(schema)
				colvarSec_Regular_CursosTecnologicos.ColumnName = "Sec_Regular_CursosTecnologicos"
				colvarSec_Regular_CursosTecnologicos.DataType = DbType.String
				colvarSec_Regular_CursosTecnologicos.MaxLength = 0
				colvarSec_Regular_CursosTecnologicos.AutoIncrement = False
				colvarSec_Regular_CursosTecnologicos.IsNullable = True
				colvarSec_Regular_CursosTecnologicos.IsPrimaryKey = False
				colvarSec_Regular_CursosTecnologicos.IsForeignKey = False
				colvarSec_Regular_CursosTecnologicos.IsReadOnly = False
				schema.Columns.Add(colvarSec_Regular_CursosTecnologicos)

				' Position 31, the last column. With it the collection holds 32 entries, and 31 is
				' the highest index any typed column property uses.
				Dim colvarSec_Vocacional As New TableSchema.TableColumn(schema)
				colvarSec_Vocacional.ColumnName = "Sec_Vocacional"
				colvarSec_Vocacional.DataType = DbType.String
				colvarSec_Vocacional.MaxLength = 0
				colvarSec_Vocacional.AutoIncrement = False
				colvarSec_Vocacional.IsNullable = True
				colvarSec_Vocacional.IsPrimaryKey = False
				colvarSec_Vocacional.IsForeignKey = False
				colvarSec_Vocacional.IsReadOnly = False
				schema.Columns.Add(colvarSec_Vocacional)

				' BaseSchema is assigned only after every column is in place. Until then the
				' Schema property keeps seeing Nothing rather than a partial column list.
				BaseSchema = schema
				' Registers the finished schema with the provider under the table name, using the
				' same provider name as the table's constructor call above.
				DataService.Providers("SubSonicProviderMISI").AddSchema("D_DisciplinasMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through the Schema property rather than BaseSchema, so the schema is built on
		''' demand if no instance has been created yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The XML attribute is spelled "Pk_" while the database column is "PK_" (see Columns).
		''' Serialized output uses the attribute spelling, and column reads and writes use the
		''' Columns string.
		''' </summary>
		<XmlAttribute("Pk_DisciplinasMISI")> _
		Public Property Pk_DisciplinasMISI() As Integer
			Get
				' Reads through GetColumnValue(Of Integer) with the name "PK_DisciplinasMISI".
				' This is the only property not typed String, matching the only Int32 column.
				Return GetColumnValue(Of Integer)(Columns.Pk_DisciplinasMISI)
			End Get
			Set(ByVal value As Integer)
				' The column is AutoIncrement, so the key is normally assigned by the database.
				' Setting it here writes the value into the record's PK_DisciplinasMISI column
				' like any other column.
				SetColumnValue(Columns.Pk_DisciplinasMISI, value)
			End Set
		End Property

		''' <summary>
		''' Each property below follows one pattern. The XmlAttribute carries the column name, and
		''' Get and Set pass the matching Columns string to GetColumnValue and SetColumnValue. A
		''' column added to the schema therefore also needs a Columns entry and a property.
		''' </summary>
		<XmlAttribute("Artistico_Danca")> _
		Public Property Artistico_Danca() As String
			Get
				' The column is nullable, so this String can be Nothing.
				Return GetColumnValue(Of String)(Columns.Artistico_Danca)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Artistico_Danca, value)
			End Set
		End Property

		<XmlAttribute("Artistico_Musica")> _
		Public Property Artistico_Musica() As String
			Get
				Return GetColumnValue(Of String)(Columns.Artistico_Musica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Artistico_Musica, value)
			End Set
		End Property

		''' <summary>
		''' Property names match the Columns field names, which here equal the database names. The
		''' key is the only column whose property and database spellings differ.
		''' </summary>
		<XmlAttribute("BasRec1C")> _
		Public Property BasRec1C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasRec1C)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BasRec1C, value)
			End Set
		End Property

		<XmlAttribute("BasRec2C")> _
		Public Property BasRec2C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasRec2C)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BasRec2C, value)
			End Set
		End Property

		<XmlAttribute("BasRec3C")> _
		Public Property BasRec3C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasRec3C)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BasRec3C, value)
			End Set
		End Property

		<XmlAttribute("BasReg1C")> _
		Public Property BasReg1C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasReg1C)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BasReg1C, value)
			End Set
		End Property

		<XmlAttribute("BasReg2C")> _
		Public Property BasReg2C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasReg2C)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BasReg2C, value)
			End Set
		End Property

		<XmlAttribute("BasReg3C")> _
		Public Property BasReg3C() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasReg3C)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BasReg3C, value)
			End Set
		End Property

		<XmlAttribute("BasVocacional")> _
		Public Property BasVocacional() As String
			Get
				Return GetColumnValue(Of String)(Columns.BasVocacional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.BasVocacional, value)
			End Set
		End Property

		<XmlAttribute("Cef")> _
		Public Property Cef() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cef)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cef, value)
			End Set
		End Property

		<XmlAttribute("Cet")> _
		Public Property Cet() As String
			Get
				Return GetColumnValue(Of String)(Columns.Cet)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Cet, value)
			End Set
		End Property

		''' <summary>
		''' CodDisc is read and written by the name "CodDisc", the same string the column-name
		''' constructor takes, for example New DisciplinasMISI(Columns.CodDisc, value).
		''' </summary>
		<XmlAttribute("CodDisc")> _
		Public Property CodDisc() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodDisc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodDisc, value)
			End Set
		End Property

		''' <summary>
		''' Stored as a nullable String like every non-key column, so callers must handle Nothing.
		''' </summary>
		<XmlAttribute("Disciplina")> _
		Public Property Disciplina() As String
			Get
				Return GetColumnValue(Of String)(Columns.Disciplina)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Disciplina, value)
			End Set
		End Property

		<XmlAttribute("Efa")> _
		Public Property Efa() As String
			Get
				Return GetColumnValue(Of String)(Columns.Efa)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Efa, value)
			End Set
		End Property

		''' <summary>
		''' NomeDisc and NomeExtenso are separate columns, at positions 15 and 16, each with its own
		''' property.
		''' </summary>
		<XmlAttribute("NomeDisc")> _
		Public Property NomeDisc() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeDisc)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeDisc, value)
			End Set
		End Property

		<XmlAttribute("NomeExtenso")> _
		Public Property NomeExtenso() As String
			Get
				Return GetColumnValue(Of String)(Columns.NomeExtenso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeExtenso, value)
			End Set
		End Property

		<XmlAttribute("PreEscolar")> _
		Public Property PreEscolar() As String
			Get
				Return GetColumnValue(Of String)(Columns.PreEscolar)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.PreEscolar, value)
			End Set
		End Property

		''' <summary>
		''' The longest column names are spelled identically in the attribute, the Columns string
		''' and the schema. A mismatch in any one of them would break lookups by name for that
		''' property.
		''' </summary>
		<XmlAttribute("Sec_Artistico_ArtesVisuaisEAudioVisuais")> _
		Public Property Sec_Artistico_ArtesVisuaisEAudioVisuais() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Artistico_ArtesVisuaisEAudioVisuais)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Artistico_ArtesVisuaisEAudioVisuais, value)
			End Set
		End Property

		<XmlAttribute("Sec_Artistico_Danca")> _
		Public Property Sec_Artistico_Danca() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Artistico_Danca)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Artistico_Danca, value)
			End Set
		End Property

		<XmlAttribute("Sec_Artistico_Musica")> _
		Public Property Sec_Artistico_Musica() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Artistico_Musica)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Artistico_Musica, value)
			End Set
		End Property

		<XmlAttribute("Sec_PlanosProprios")> _
		Public Property Sec_PlanosProprios() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_PlanosProprios)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_PlanosProprios, value)
			End Set
		End Property

		<XmlAttribute("Sec_Profissional")> _
		Public Property Sec_Profissional() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Profissional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Profissional, value)
			End Set
		End Property

		<XmlAttribute("Sec_Recorrente_ArtesVisuaisEAudioVisuais")> _
		Public Property Sec_Recorrente_ArtesVisuaisEAudioVisuais() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Recorrente_ArtesVisuaisEAudioVisuais)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Recorrente_ArtesVisuaisEAudioVisuais, value)
			End Set
		End Property

		<XmlAttribute("Sec_Recorrente_Artistico")> _
		Public Property Sec_Recorrente_Artistico() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Recorrente_Artistico)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Recorrente_Artistico, value)
			End Set
		End Property

		<XmlAttribute("Sec_Recorrente_CursosCH")> _
		Public Property Sec_Recorrente_CursosCH() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Recorrente_CursosCH)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Recorrente_CursosCH, value)
			End Set
		End Property

		<XmlAttribute("Sec_Recorrente_CursosTecnologicos")> _
		Public Property Sec_Recorrente_CursosTecnologicos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Recorrente_CursosTecnologicos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Recorrente_CursosTecnologicos, value)
			End Set
		End Property

		''' <summary>
		''' Sec_Regular_Artistico, like the other Sec_Regular_ properties, has its column at
		''' positions 27 to 30.
		''' </summary>
		<XmlAttribute("Sec_Regular_Artistico")> _
		Public Property Sec_Regular_Artistico() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Regular_Artistico)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Regular_Artistico, value)
			End Set
		End Property

		<XmlAttribute("Sec_Regular_CursosCH")> _
		Public Property Sec_Regular_CursosCH() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Regular_CursosCH)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Regular_CursosCH, value)
			End Set
		End Property

		<XmlAttribute("Sec_Regular_CursosGeral")> _
		Public Property Sec_Regular_CursosGeral() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Regular_CursosGeral)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Regular_CursosGeral, value)
			End Set
		End Property

		<XmlAttribute("Sec_Regular_CursosTecnologicos")> _
		Public Property Sec_Regular_CursosTecnologicos() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Regular_CursosTecnologicos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Regular_CursosTecnologicos, value)
			End Set
		End Property

		''' <summary>
		''' Last property, mapped to the last schema column, Sec_Vocacional at position 31.
		''' </summary>
		<XmlAttribute("Sec_Vocacional")> _
		Public Property Sec_Vocacional() As String
			Get
				Return GetColumnValue(Of String)(Columns.Sec_Vocacional)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Sec_Vocacional, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors return by position, not by name. Index 0 is the key only because
		''' GetTableSchema adds it first. Each accessor reads Schema, so the schema is built on
		''' demand.
		''' </summary>
		Public Shared ReadOnly Property Pk_DisciplinasMISIColumn() As TableSchema.TableColumn
			Get
				' Position 0 is the first Add in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Artistico_DancaColumn() As TableSchema.TableColumn
			Get
				' Index 1 is the second Add, Artistico_Danca. Each index in this region equals the
				' order of the Add calls, counting from zero.
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Artistico_MusicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Indexes 3 to 9 follow the order of the Bas columns in GetTableSchema. Swapping two of
		''' those Adds would make these accessors return each other's columns without any error.
		''' </summary>
		Public Shared ReadOnly Property BasRec1CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property BasRec2CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property BasRec3CColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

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

		Public Shared ReadOnly Property BasVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10, Cef, directly after BasVocacional at 9.
		''' </summary>
		Public Shared ReadOnly Property CefColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		Public Shared ReadOnly Property CetColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		Public Shared ReadOnly Property CodDiscColumn() As TableSchema.TableColumn
			Get
				' Index 12, CodDisc, is the thirteenth Add in GetTableSchema.
				Return Schema.Columns(12)
			End Get
		End Property

		Public Shared ReadOnly Property DisciplinaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		Public Shared ReadOnly Property EfaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		Public Shared ReadOnly Property NomeDiscColumn() As TableSchema.TableColumn
			Get
				' Index 15, NomeDisc.
				Return Schema.Columns(15)
			End Get
		End Property

		Public Shared ReadOnly Property NomeExtensoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		Public Shared ReadOnly Property PreEscolarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Artistico_ArtesVisuaisEAudioVisuaisColumn() As TableSchema.TableColumn
			Get
				' Index 18 starts the fourteen Sec_ columns, which run through index 31.
				Return Schema.Columns(18)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Artistico_DancaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Artistico_MusicaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_PlanosPropriosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_ProfissionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Recorrente_ArtesVisuaisEAudioVisuaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Recorrente_ArtisticoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Recorrente_CursosCHColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Recorrente_CursosTecnologicosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Regular_ArtisticoColumn() As TableSchema.TableColumn
			Get
				' Index 27, the first of the four Sec_Regular_ columns.
				Return Schema.Columns(27)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Regular_CursosCHColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Regular_CursosGeralColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_Regular_CursosTecnologicosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		Public Shared ReadOnly Property Sec_VocacionalColumn() As TableSchema.TableColumn
			Get
				' Index 31 is the last valid position in a 32-column list. An index beyond it here
				' would fail at run time when the column collection is read.
				Return Schema.Columns(31)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names as strings, used by the properties and usable with the
		''' column-name constructor and by query builders. These strings, not the property names,
		''' must match the ColumnName values in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' VB requires a Structure to declare at least one instance member variable, so this
			''' field lets a type made only of Shared fields compile as a Structure.
			''' </summary>
			Dim x As Integer
			''' <summary>
			''' Spelled "PK_" to match the ColumnName given in GetTableSchema, even though the
			''' field, the property and the XML attribute use "Pk_".
			''' </summary>
			Public Shared Pk_DisciplinasMISI As String = "PK_DisciplinasMISI"
			Public Shared Artistico_Danca As String = "Artistico_Danca"
			Public Shared Artistico_Musica As String = "Artistico_Musica"
			Public Shared BasRec1C As String = "BasRec1C"
			Public Shared BasRec2C As String = "BasRec2C"
			Public Shared BasRec3C As String = "BasRec3C"
			Public Shared BasReg1C As String = "BasReg1C"
			Public Shared BasReg2C As String = "BasReg2C"
			Public Shared BasReg3C As String = "BasReg3C"
			Public Shared BasVocacional As String = "BasVocacional"
			Public Shared Cef As String = "Cef"
			Public Shared Cet As String = "Cet"
			Public Shared CodDisc As String = "CodDisc"
			Public Shared Disciplina As String = "Disciplina"
			Public Shared Efa As String = "Efa"
			Public Shared NomeDisc As String = "NomeDisc"
			Public Shared NomeExtenso As String = "NomeExtenso"
			Public Shared PreEscolar As String = "PreEscolar"
			Public Shared Sec_Artistico_ArtesVisuaisEAudioVisuais As String = "Sec_Artistico_ArtesVisuaisEAudioVisuais"
			Public Shared Sec_Artistico_Danca As String = "Sec_Artistico_Danca"
			Public Shared Sec_Artistico_Musica As String = "Sec_Artistico_Musica"
			Public Shared Sec_PlanosProprios As String = "Sec_PlanosProprios"
			Public Shared Sec_Profissional As String = "Sec_Profissional"
			Public Shared Sec_Recorrente_ArtesVisuaisEAudioVisuais As String = "Sec_Recorrente_ArtesVisuaisEAudioVisuais"
			Public Shared Sec_Recorrente_Artistico As String = "Sec_Recorrente_Artistico"
			Public Shared Sec_Recorrente_CursosCH As String = "Sec_Recorrente_CursosCH"
			Public Shared Sec_Recorrente_CursosTecnologicos As String = "Sec_Recorrente_CursosTecnologicos"
			Public Shared Sec_Regular_Artistico As String = "Sec_Regular_Artistico"
			Public Shared Sec_Regular_CursosCH As String = "Sec_Regular_CursosCH"
			Public Shared Sec_Regular_CursosGeral As String = "Sec_Regular_CursosGeral"
			Public Shared Sec_Regular_CursosTecnologicos As String = "Sec_Regular_CursosTecnologicos"
			''' <summary>
			''' Last entry. The 32 fields match the 32 columns of the schema one to one.
			''' </summary>
			Public Shared Sec_Vocacional As String = "Sec_Vocacional"
		End Structure
#End Region
	End Class
End Namespace
