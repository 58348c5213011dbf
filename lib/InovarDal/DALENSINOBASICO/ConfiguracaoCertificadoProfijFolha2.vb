Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_ConfiguracaoCertificadoProfijFolha2 table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ConfiguracaoCertificadoProfijFolha2
		Inherits ActiveRecord(Of ConfiguracaoCertificadoProfijFolha2)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a record that is not yet stored. The shared schema is built first so that column
		''' lookups have a table definition. SetDefaults then fills the column values, and MarkNew
		''' flags the instance as new for the base class.
		''' </summary>
		Public Sub New()
			' SetSQLProps must run before any default is applied or any column is touched, because
			' GetColumnValue and SetColumnValue work against the table definition that
			' GetTableSchema registers.
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Works like the parameterless constructor, except that the SetDefaults step is replaced.
		''' With True, ForceDefaults is called. With False, no defaults call is made at all, so the
		''' record starts with whatever the base class holds before defaults.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			' MarkNew runs on both branches of the If, so the instance counts as new whether or
			' not database defaults were forced.
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps the base SetDefaults call. The parameterless, key and column-value constructors go
		''' through it, while the Boolean constructor does not call it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row through LoadByKey. The only column marked IsPrimaryKey in the
		''' schema is PK_ConfiguracaoCertificadoProfijFolha2, so keyID is an Int32 key value. Unlike
		''' the two constructors that create records, this one never calls MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by an arbitrary column. columnName should be one of the Columns constants, for
		''' example Columns.MediaFinalX, with a value of the column's type (Int32 or String here).
		''' Like the key constructor, it applies defaults first and does not call MarkNew.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared entry point for schema setup, called by every constructor and by the Schema
		''' property. It only delegates to GetTableSchema, whose IsSchemaInitialized check turns
		''' calls after the first into a no-op.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazy accessor for the shared table definition. When BaseSchema is still Nothing, it
		''' builds the definition through SetSQLProps before returning it. This lets static callers
		''' such as CreateQuery and the typed column properties work before any instance has been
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
		''' Builds and registers the table definition. Add order is a contract: each
		''' schema.Columns.Add appends, and the typed column properties read columns by position.
		''' Inserting, removing or reordering an Add shifts every later index. For example, Posicao1
		''' is the twentieth Add, so Posicao1Column returns Schema.Columns(19).
		''' </summary>
		Private Shared Sub GetTableSchema()
			' IsSchemaInitialized comes from the base class. When it is already true, nothing is
			' rebuilt and BaseSchema keeps the definition set earlier.
			If Not IsSchemaInitialized Then
				' The provider name ties this table to the configured SubSonicProviderEnsinoBasico
				' data provider. The same literal is used again at registration below, so the two
				' strings must change together.
				Dim schema As New TableSchema.Table("D_ConfiguracaoCertificadoProfijFolha2", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				' Queries generated from this definition address the table in the dbo schema.
				schema.SchemaName = "dbo"

				' Primary key column, index 0. It is Int32, not nullable and AutoIncrement, so the
				' database generates its value on insert rather than taking it from the caller.
				Dim colvarPk_ConfiguracaoCertificadoProfijFolha2 As New TableSchema.TableColumn(schema)
				colvarPk_ConfiguracaoCertificadoProfijFolha2.ColumnName = "PK_ConfiguracaoCertificadoProfijFolha2"
				colvarPk_ConfiguracaoCertificadoProfijFolha2.DataType = DbType.Int32
				colvarPk_ConfiguracaoCertificadoProfijFolha2.MaxLength = 0
				colvarPk_ConfiguracaoCertificadoProfijFolha2.AutoIncrement = True
				colvarPk_ConfiguracaoCertificadoProfijFolha2.IsNullable = False
				colvarPk_ConfiguracaoCertificadoProfijFolha2.IsPrimaryKey = True
				colvarPk_ConfiguracaoCertificadoProfijFolha2.IsForeignKey = False
				colvarPk_ConfiguracaoCertificadoProfijFolha2.IsReadOnly = False
				schema.Columns.Add(colvarPk_ConfiguracaoCertificadoProfijFolha2)

				' First of eighteen nullable Int32 columns, added as X/Y pairs at indexes 1
				' through 18. DataPAFX takes index 1. Because every one of them has IsNullable
				' True, the matching properties read them as Nullable(Of Integer).
				Dim colvarDataPAFX As New TableSchema.TableColumn(schema)
				colvarDataPAFX.ColumnName = "DataPAFX"
				colvarDataPAFX.DataType = DbType.Int32
				colvarDataPAFX.MaxLength = 0
				colvarDataPAFX.AutoIncrement = False
				colvarDataPAFX.IsNullable = True
				colvarDataPAFX.IsPrimaryKey = False
				colvarDataPAFX.IsForeignKey = False
				colvarDataPAFX.IsReadOnly = False
				schema.Columns.Add(colvarDataPAFX)

				' DataPAFY, index 2, completing the first pair.
				Dim colvarDataPAFY As New TableSchema.TableColumn(schema)
				colvarDataPAFY.ColumnName = "DataPAFY"
				colvarDataPAFY.DataType = DbType.Int32
				colvarDataPAFY.MaxLength = 0
				colvarDataPAFY.AutoIncrement = False
				colvarDataPAFY.IsNullable = True
				colvarDataPAFY.IsPrimaryKey = False
				colvarDataPAFY.IsForeignKey = False
				colvarDataPAFY.IsReadOnly = False
				schema.Columns.Add(colvarDataPAFY)

				' NotaPAFX, index 3. Its Y partner follows at index 4.
				Dim colvarNotaPAFX As New TableSchema.TableColumn(schema)
				colvarNotaPAFX.ColumnName = "NotaPAFX"
				colvarNotaPAFX.DataType = DbType.Int32
				colvarNotaPAFX.MaxLength = 0
				colvarNotaPAFX.AutoIncrement = False
				colvarNotaPAFX.IsNullable = True
				colvarNotaPAFX.IsPrimaryKey = False
				colvarNotaPAFX.IsForeignKey = False
				colvarNotaPAFX.IsReadOnly = False
				schema.Columns.Add(colvarNotaPAFX)

				' NotaPAFY, index 4.
				Dim colvarNotaPAFY As New TableSchema.TableColumn(schema)
				colvarNotaPAFY.ColumnName = "NotaPAFY"
				colvarNotaPAFY.DataType = DbType.Int32
				colvarNotaPAFY.MaxLength = 0
				colvarNotaPAFY.AutoIncrement = False
				colvarNotaPAFY.IsNullable = True
				colvarNotaPAFY.IsPrimaryKey = False
				colvarNotaPAFY.IsForeignKey = False
				colvarNotaPAFY.IsReadOnly = False
				schema.Columns.Add(colvarNotaPAFY)

				' DataConclusaoX, index 5. Like the other columns in this block, it is held as
				' Int32 with MaxLength 0.
				Dim colvarDataConclusaoX As New TableSchema.TableColumn(schema)
				colvarDataConclusaoX.ColumnName = "DataConclusaoX"
				colvarDataConclusaoX.DataType = DbType.Int32
				colvarDataConclusaoX.MaxLength = 0
				colvarDataConclusaoX.AutoIncrement = False
				colvarDataConclusaoX.IsNullable = True
				colvarDataConclusaoX.IsPrimaryKey = False
				colvarDataConclusaoX.IsForeignKey = False
				colvarDataConclusaoX.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusaoX)

				' DataConclusaoY, index 6.
				Dim colvarDataConclusaoY As New TableSchema.TableColumn(schema)
				colvarDataConclusaoY.ColumnName = "DataConclusaoY"
				colvarDataConclusaoY.DataType = DbType.Int32
				colvarDataConclusaoY.MaxLength = 0
				colvarDataConclusaoY.AutoIncrement = False
				colvarDataConclusaoY.IsNullable = True
				colvarDataConclusaoY.IsPrimaryKey = False
				colvarDataConclusaoY.IsForeignKey = False
				colvarDataConclusaoY.IsReadOnly = False
				schema.Columns.Add(colvarDataConclusaoY)

				' MediaFinalX, index 7, stored as Int32 like its neighbours.
				Dim colvarMediaFinalX As New TableSchema.TableColumn(schema)
				colvarMediaFinalX.ColumnName = "MediaFinalX"
				colvarMediaFinalX.DataType = DbType.Int32
				colvarMediaFinalX.MaxLength = 0
				colvarMediaFinalX.AutoIncrement = False
				colvarMediaFinalX.IsNullable = True
				colvarMediaFinalX.IsPrimaryKey = False
				colvarMediaFinalX.IsForeignKey = False
				colvarMediaFinalX.IsReadOnly = False
				schema.Columns.Add(colvarMediaFinalX)

				' MediaFinalY, index 8.
				Dim colvarMediaFinalY As New TableSchema.TableColumn(schema)
				colvarMediaFinalY.ColumnName = "MediaFinalY"
				colvarMediaFinalY.DataType = DbType.Int32
				colvarMediaFinalY.MaxLength = 0
				colvarMediaFinalY.AutoIncrement = False
				colvarMediaFinalY.IsNullable = True
				colvarMediaFinalY.IsPrimaryKey = False
				colvarMediaFinalY.IsForeignKey = False
				colvarMediaFinalY.IsReadOnly = False
				schema.Columns.Add(colvarMediaFinalY)

				' PosicaoNivelProfissionalX, index 9.
				Dim colvarPosicaoNivelProfissionalX As New TableSchema.TableColumn(schema)
				colvarPosicaoNivelProfissionalX.ColumnName = "PosicaoNivelProfissionalX"
				colvarPosicaoNivelProfissionalX.DataType = DbType.Int32
				colvarPosicaoNivelProfissionalX.MaxLength = 0
				colvarPosicaoNivelProfissionalX.AutoIncrement = False
				colvarPosicaoNivelProfissionalX.IsNullable = True
				colvarPosicaoNivelProfissionalX.IsPrimaryKey = False
				colvarPosicaoNivelProfissionalX.IsForeignKey = False
				colvarPosicaoNivelProfissionalX.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoNivelProfissionalX)

				' PosicaoNivelProfissionalY, index 10.
				Dim colvarPosicaoNivelProfissionalY As New TableSchema.TableColumn(schema)
				colvarPosicaoNivelProfissionalY.ColumnName = "PosicaoNivelProfissionalY"
				colvarPosicaoNivelProfissionalY.DataType = DbType.Int32
				colvarPosicaoNivelProfissionalY.MaxLength = 0
				colvarPosicaoNivelProfissionalY.AutoIncrement = False
				colvarPosicaoNivelProfissionalY.IsNullable = True
				colvarPosicaoNivelProfissionalY.IsPrimaryKey = False
				colvarPosicaoNivelProfissionalY.IsForeignKey = False
				colvarPosicaoNivelProfissionalY.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoNivelProfissionalY)

				' LocalCertificadoX, index 11.
				Dim colvarLocalCertificadoX As New TableSchema.TableColumn(schema)
				colvarLocalCertificadoX.ColumnName = "LocalCertificadoX"
				colvarLocalCertificadoX.DataType = DbType.Int32
				colvarLocalCertificadoX.MaxLength = 0
				colvarLocalCertificadoX.AutoIncrement = False
				colvarLocalCertificadoX.IsNullable = True
				colvarLocalCertificadoX.IsPrimaryKey = False
				colvarLocalCertificadoX.IsForeignKey = False
				colvarLocalCertificadoX.IsReadOnly = False
				schema.Columns.Add(colvarLocalCertificadoX)

				' LocalCertificadoY, index 12.
				Dim colvarLocalCertificadoY As New TableSchema.TableColumn(schema)
				colvarLocalCertificadoY.ColumnName = "LocalCertificadoY"
				colvarLocalCertificadoY.DataType = DbType.Int32
				colvarLocalCertificadoY.MaxLength = 0
				colvarLocalCertificadoY.AutoIncrement = False
				colvarLocalCertificadoY.IsNullable = True
				colvarLocalCertificadoY.IsPrimaryKey = False
				colvarLocalCertificadoY.IsForeignKey = False
				colvarLocalCertificadoY.IsReadOnly = False
				schema.Columns.Add(colvarLocalCertificadoY)

				' DiaDataCertificadoX, index 13. The Dia, Mes and Ano columns are three separate
				' Int32 pairs occupying indexes 13 to 18.
				Dim colvarDiaDataCertificadoX As New TableSchema.TableColumn(schema)
				colvarDiaDataCertificadoX.ColumnName = "DiaDataCertificadoX"
				colvarDiaDataCertificadoX.DataType = DbType.Int32
				colvarDiaDataCertificadoX.MaxLength = 0
				colvarDiaDataCertificadoX.AutoIncrement = False
				colvarDiaDataCertificadoX.IsNullable = True
				colvarDiaDataCertificadoX.IsPrimaryKey = False
				colvarDiaDataCertificadoX.IsForeignKey = False
				colvarDiaDataCertificadoX.IsReadOnly = False
				schema.Columns.Add(colvarDiaDataCertificadoX)

				' DiaDataCertificadoY, index 14.
				Dim colvarDiaDataCertificadoY As New TableSchema.TableColumn(schema)
				colvarDiaDataCertificadoY.ColumnName = "DiaDataCertificadoY"
				colvarDiaDataCertificadoY.DataType = DbType.Int32
				colvarDiaDataCertificadoY.MaxLength = 0
				colvarDiaDataCertificadoY.AutoIncrement = False
				colvarDiaDataCertificadoY.IsNullable = True
				colvarDiaDataCertificadoY.IsPrimaryKey = False
				colvarDiaDataCertificadoY.IsForeignKey = False
				colvarDiaDataCertificadoY.IsReadOnly = False
				schema.Columns.Add(colvarDiaDataCertificadoY)

				' MesDataCertificadoX, index 15.
				Dim colvarMesDataCertificadoX As New TableSchema.TableColumn(schema)
				colvarMesDataCertificadoX.ColumnName = "MesDataCertificadoX"
				colvarMesDataCertificadoX.DataType = DbType.Int32
				colvarMesDataCertificadoX.MaxLength = 0
				colvarMesDataCertificadoX.AutoIncrement = False
				colvarMesDataCertificadoX.IsNullable = True
				colvarMesDataCertificadoX.IsPrimaryKey = False
				colvarMesDataCertificadoX.IsForeignKey = False
				colvarMesDataCertificadoX.IsReadOnly = False
				schema.Columns.Add(colvarMesDataCertificadoX)

				' MesDataCertificadoY, index 16.
				Dim colvarMesDataCertificadoY As New TableSchema.TableColumn(schema)
				colvarMesDataCertificadoY.ColumnName = "MesDataCertificadoY"
				colvarMesDataCertificadoY.DataType = DbType.Int32
				colvarMesDataCertificadoY.MaxLength = 0
				colvarMesDataCertificadoY.AutoIncrement = False
				colvarMesDataCertificadoY.IsNullable = True
				colvarMesDataCertificadoY.IsPrimaryKey = False
				colvarMesDataCertificadoY.IsForeignKey = False
				colvarMesDataCertificadoY.IsReadOnly = False
				schema.Columns.Add(colvarMesDataCertificadoY)

				' AnoDataCertificadoX, index 17.
				Dim colvarAnoDataCertificadoX As New TableSchema.TableColumn(schema)
				colvarAnoDataCertificadoX.ColumnName = "AnoDataCertificadoX"
				colvarAnoDataCertificadoX.DataType = DbType.Int32
				colvarAnoDataCertificadoX.MaxLength = 0
				colvarAnoDataCertificadoX.AutoIncrement = False
				colvarAnoDataCertificadoX.IsNullable = True
				colvarAnoDataCertificadoX.IsPrimaryKey = False
				colvarAnoDataCertificadoX.IsForeignKey = False
				colvarAnoDataCertificadoX.IsReadOnly = False
				schema.Columns.Add(colvarAnoDataCertificadoX)

				' AnoDataCertificadoY, index 18, the last of the integer block. The next Add
				' starts the string columns at index 19.
				Dim colvarAnoDataCertificadoY As New TableSchema.TableColumn(schema)
				colvarAnoDataCertificadoY.ColumnName = "AnoDataCertificadoY"
				colvarAnoDataCertificadoY.DataType = DbType.Int32
				colvarAnoDataCertificadoY.MaxLength = 0
				colvarAnoDataCertificadoY.AutoIncrement = False
				colvarAnoDataCertificadoY.IsNullable = True
				colvarAnoDataCertificadoY.IsPrimaryKey = False
				colvarAnoDataCertificadoY.IsForeignKey = False
				colvarAnoDataCertificadoY.IsReadOnly = False
				schema.Columns.Add(colvarAnoDataCertificadoY)

				' Posicao1 through Posicao38 are thirty-eight nullable String columns at indexes
				' 19 to 56. PosicaoN sits at index N + 18; for example, Posicao25 is at 43. Their
				' MaxLength is 0, as for every column in this schema.
				Dim colvarPosicao1 As New TableSchema.TableColumn(schema)
				colvarPosicao1.ColumnName = "Posicao1"
				colvarPosicao1.DataType = DbType.String
				colvarPosicao1.MaxLength = 0
				colvarPosicao1.AutoIncrement = False
				colvarPosicao1.IsNullable = True
				colvarPosicao1.IsPrimaryKey = False
				colvarPosicao1.IsForeignKey = False
				colvarPosicao1.IsReadOnly = False
				schema.Columns.Add(colvarPosicao1)

				' Posicao2, index 20.
				Dim colvarPosicao2 As New TableSchema.TableColumn(schema)
				colvarPosicao2.ColumnName = "Posicao2"
				colvarPosicao2.DataType = DbType.String
				colvarPosicao2.MaxLength = 0
				colvarPosicao2.AutoIncrement = False
				colvarPosicao2.IsNullable = True
				colvarPosicao2.IsPrimaryKey = False
				colvarPosicao2.IsForeignKey = False
				colvarPosicao2.IsReadOnly = False
				schema.Columns.Add(colvarPosicao2)

				' Posicao3, index 21.
				Dim colvarPosicao3 As New TableSchema.TableColumn(schema)
				colvarPosicao3.ColumnName = "Posicao3"
				colvarPosicao3.DataType = DbType.String
				colvarPosicao3.MaxLength = 0
				colvarPosicao3.AutoIncrement = False
				colvarPosicao3.IsNullable = True
				colvarPosicao3.IsPrimaryKey = False
				colvarPosicao3.IsForeignKey = False
				colvarPosicao3.IsReadOnly = False
				schema.Columns.Add(colvarPosicao3)

				' Posicao4, index 22.
				Dim colvarPosicao4 As New TableSchema.TableColumn(schema)
				colvarPosicao4.ColumnName = "Posicao4"
				colvarPosicao4.DataType = DbType.String
				colvarPosicao4.MaxLength = 0
				colvarPosicao4.AutoIncrement = False
				colvarPosicao4.IsNullable = True
				colvarPosicao4.IsPrimaryKey = False
				colvarPosicao4.IsForeignKey = False
				colvarPosicao4.IsReadOnly = False
				schema.Columns.Add(colvarPosicao4)

				' Posicao5, index 23.
				Dim colvarPosicao5 As New TableSchema.TableColumn(schema)
				colvarPosicao5.ColumnName = "Posicao5"
				colvarPosicao5.DataType = DbType.String
				colvarPosicao5.MaxLength = 0
				colvarPosicao5.AutoIncrement = False
				colvarPosicao5.IsNullable = True
				colvarPosicao5.IsPrimaryKey = False
				colvarPosicao5.IsForeignKey = False
				colvarPosicao5.IsReadOnly = False
				schema.Columns.Add(colvarPosicao5)

				' Posicao6, index 24.
				Dim colvarPosicao6 As New TableSchema.TableColumn(schema)
				colvarPosicao6.ColumnName = "Posicao6"
				colvarPosicao6.DataType = DbType.String
				colvarPosicao6.MaxLength = 0
				colvarPosicao6.AutoIncrement = False
				colvarPosicao6.IsNullable = True
				colvarPosicao6.IsPrimaryKey = False
				colvarPosicao6.IsForeignKey = False
				colvarPosicao6.IsReadOnly = False
				schema.Columns.Add(colvarPosicao6)

				' Posicao7, index 25.
				Dim colvarPosicao7 As New TableSchema.TableColumn(schema)
				colvarPosicao7.ColumnName = "Posicao7"
				colvarPosicao7.DataType = DbType.String
				colvarPosicao7.MaxLength = 0
				colvarPosicao7.AutoIncrement = False
				colvarPosicao7.IsNullable = True
				colvarPosicao7.IsPrimaryKey = False
				colvarPosicao7.IsForeignKey = False
				colvarPosicao7.IsReadOnly = False
				schema.Columns.Add(colvarPosicao7)

				' Posicao8, index 26.
				Dim colvarPosicao8 As New TableSchema.TableColumn(schema)
				colvarPosicao8.ColumnName = "Posicao8"
				colvarPosicao8.DataType = DbType.String
				colvarPosicao8.MaxLength = 0
				colvarPosicao8.AutoIncrement = False
				colvarPosicao8.IsNullable = True
				colvarPosicao8.IsPrimaryKey = False
				colvarPosicao8.IsForeignKey = False
				colvarPosicao8.IsReadOnly = False
				schema.Columns.Add(colvarPosicao8)

				' Posicao9, index 27.
				Dim colvarPosicao9 As New TableSchema.TableColumn(schema)
				colvarPosicao9.ColumnName = "Posicao9"
				colvarPosicao9.DataType = DbType.String
				colvarPosicao9.MaxLength = 0
				colvarPosicao9.AutoIncrement = False
				colvarPosicao9.IsNullable = True
				colvarPosicao9.IsPrimaryKey = False
				colvarPosicao9.IsForeignKey = False
				colvarPosicao9.IsReadOnly = False
				schema.Columns.Add(colvarPosicao9)

				' Posicao10, index 28 (10 + 18).
				Dim colvarPosicao10 As New TableSchema.TableColumn(schema)
				colvarPosicao10.ColumnName = "Posicao10"
				colvarPosicao10.DataType = DbType.String
				colvarPosicao10.MaxLength = 0
				colvarPosicao10.AutoIncrement = False
				colvarPosicao10.IsNullable = True
				colvarPosicao10.IsPrimaryKey = False
				colvarPosicao10.IsForeignKey = False
				colvarPosicao10.IsReadOnly = False
				schema.Columns.Add(colvarPosicao10)

				' Posicao11, index 29.
				Dim colvarPosicao11 As New TableSchema.TableColumn(schema)
				colvarPosicao11.ColumnName = "Posicao11"
				colvarPosicao11.DataType = DbType.String
				colvarPosicao11.MaxLength = 0
				colvarPosicao11.AutoIncrement = False
				colvarPosicao11.IsNullable = True
				colvarPosicao11.IsPrimaryKey = False
				colvarPosicao11.IsForeignKey = False
				colvarPosicao11.IsReadOnly = False
				schema.Columns.Add(colvarPosicao11)

				' Posicao12, index 30.
				Dim colvarPosicao12 As New TableSchema.TableColumn(schema)
				colvarPosicao12.ColumnName = "Posicao12"
				colvarPosicao12.DataType = DbType.String
				colvarPosicao12.MaxLength = 0
				colvarPosicao12.AutoIncrement = False
				colvarPosicao12.IsNullable = True
				colvarPosicao12.IsPrimaryKey = False
				colvarPosicao12.IsForeignKey = False
				colvarPosicao12.IsReadOnly = False
				schema.Columns.Add(colvarPosicao12)

				' Posicao13, index 31.
				Dim colvarPosicao13 As New TableSchema.TableColumn(schema)
				colvarPosicao13.ColumnName = "Posicao13"
				colvarPosicao13.DataType = DbType.String
				colvarPosicao13.MaxLength = 0
				colvarPosicao13.AutoIncrement = False
				colvarPosicao13.IsNullable = True
				colvarPosicao13.IsPrimaryKey = False
				colvarPosicao13.IsForeignKey = False
				colvarPosicao13.IsReadOnly = False
				schema.Columns.Add(colvarPosicao13)

				' Posicao14, index 32.
				Dim colvarPosicao14 As New TableSchema.TableColumn(schema)
				colvarPosicao14.ColumnName = "Posicao14"
				colvarPosicao14.DataType = DbType.String
				colvarPosicao14.MaxLength = 0
				colvarPosicao14.AutoIncrement = False
				colvarPosicao14.IsNullable = True
				colvarPosicao14.IsPrimaryKey = False
				colvarPosicao14.IsForeignKey = False
				colvarPosicao14.IsReadOnly = False
				schema.Columns.Add(colvarPosicao14)

				' Posicao15, index 33.
				Dim colvarPosicao15 As New TableSchema.TableColumn(schema)
				colvarPosicao15.ColumnName = "Posicao15"
				colvarPosicao15.DataType = DbType.String
				colvarPosicao15.MaxLength = 0
				colvarPosicao15.AutoIncrement = False
				colvarPosicao15.IsNullable = True
				colvarPosicao15.IsPrimaryKey = False
				colvarPosicao15.IsForeignKey = False
				colvarPosicao15.IsReadOnly = False
				schema.Columns.Add(colvarPosicao15)

				' Posicao16, index 34.
				Dim colvarPosicao16 As New TableSchema.TableColumn(schema)
				colvarPosicao16.ColumnName = "Posicao16"
				colvarPosicao16.DataType = DbType.String
				colvarPosicao16.MaxLength = 0
				colvarPosicao16.AutoIncrement = False
				colvarPosicao16.IsNullable = True
				colvarPosicao16.IsPrimaryKey = False
				colvarPosicao16.IsForeignKey = False
				colvarPosicao16.IsReadOnly = False
				schema.Columns.Add(colvarPosicao16)

				' Posicao17, index 35.
				Dim colvarPosicao17 As New TableSchema.TableColumn(schema)
				colvarPosicao17.ColumnName = "Posicao17"
				colvarPosicao17.DataType = DbType.String
				colvarPosicao17.MaxLength = 0
				colvarPosicao17.AutoIncrement = False
				colvarPosicao17.IsNullable = True
				colvarPosicao17.IsPrimaryKey = False
				colvarPosicao17.IsForeignKey = False
				colvarPosicao17.IsReadOnly = False
				schema.Columns.Add(colvarPosicao17)

				' Posicao18, index 36.
				Dim colvarPosicao18 As New TableSchema.TableColumn(schema)
				colvarPosicao18.ColumnName = "Posicao18"
				colvarPosicao18.DataType = DbType.String
				colvarPosicao18.MaxLength = 0
				colvarPosicao18.AutoIncrement = False
				colvarPosicao18.IsNullable = True
				colvarPosicao18.IsPrimaryKey = False
				colvarPosicao18.IsForeignKey = False
				colvarPosicao18.IsReadOnly = False
				schema.Columns.Add(colvarPosicao18)

				' Posicao19, index 37.
				Dim colvarPosicao19 As New TableSchema.TableColumn(schema)
				colvarPosicao19.ColumnName = "Posicao19"
				colvarPosicao19.DataType = DbType.String
				colvarPosicao19.MaxLength = 0
				colvarPosicao19.AutoIncrement = False
				colvarPosicao19.IsNullable = True
				colvarPosicao19.IsPrimaryKey = False
				colvarPosicao19.IsForeignKey = False
				colvarPosicao19.IsReadOnly = False
				schema.Columns.Add(colvarPosicao19)

				' Posicao20, index 38 (20 + 18).
				Dim colvarPosicao20 As New TableSchema.TableColumn(schema)
				colvarPosicao20.ColumnName = "Posicao20"
				colvarPosicao20.DataType = DbType.String
				colvarPosicao20.MaxLength = 0
				colvarPosicao20.AutoIncrement = False
				colvarPosicao20.IsNullable = True
				colvarPosicao20.IsPrimaryKey = False
				colvarPosicao20.IsForeignKey = False
				colvarPosicao20.IsReadOnly = False
				schema.Columns.Add(colvarPosicao20)

				' Posicao21, index 39.
				Dim colvarPosicao21 As New TableSchema.TableColumn(schema)
				colvarPosicao21.ColumnName = "Posicao21"
				colvarPosicao21.DataType = DbType.String
				colvarPosicao21.MaxLength = 0
				colvarPosicao21.AutoIncrement = False
				colvarPosicao21.IsNullable = True
				colvarPosicao21.IsPrimaryKey = False
				colvarPosicao21.IsForeignKey = False
				colvarPosicao21.IsReadOnly = False
				schema.Columns.Add(colvarPosicao21)

				' Posicao22, index 40.
				Dim colvarPosicao22 As New TableSchema.TableColumn(schema)
				colvarPosicao22.ColumnName = "Posicao22"
				colvarPosicao22.DataType = DbType.String
				colvarPosicao22.MaxLength = 0
				colvarPosicao22.AutoIncrement = False
				colvarPosicao22.IsNullable = True
				colvarPosicao22.IsPrimaryKey = False
				colvarPosicao22.IsForeignKey = False
				colvarPosicao22.IsReadOnly = False
				schema.Columns.Add(colvarPosicao22)

				' Posicao23, index 41.
				Dim colvarPosicao23 As New TableSchema.TableColumn(schema)
				colvarPosicao23.ColumnName = "Posicao23"
				colvarPosicao23.DataType = DbType.String
				colvarPosicao23.MaxLength = 0
				colvarPosicao23.AutoIncrement = False
				colvarPosicao23.IsNullable = True
				colvarPosicao23.IsPrimaryKey = False
				colvarPosicao23.IsForeignKey = False
				colvarPosicao23.IsReadOnly = False
				schema.Columns.Add(colvarPosicao23)

				' Posicao24, index 42.
				Dim colvarPosicao24 As New TableSchema.TableColumn(schema)
				colvarPosicao24.ColumnName = "Posicao24"
				colvarPosicao24.DataType = DbType.String
				colvarPosicao24.MaxLength = 0
				colvarPosicao24.AutoIncrement = False
				colvarPosicao24.IsNullable = True
				colvarPosicao24.IsPrimaryKey = False
				colvarPosicao24.IsForeignKey = False
				colvarPosicao24.IsReadOnly = False
				schema.Columns.Add(colvarPosicao24)

				' Posicao25, index 43.
				Dim colvarPosicao25 As New TableSchema.TableColumn(schema)
				colvarPosicao25.ColumnName = "Posicao25"
				colvarPosicao25.DataType = DbType.String
				colvarPosicao25.MaxLength = 0
				colvarPosicao25.AutoIncrement = False
				colvarPosicao25.IsNullable = True
				colvarPosicao25.IsPrimaryKey = False
				colvarPosicao25.IsForeignKey = False
				colvarPosicao25.IsReadOnly = False
				schema.Columns.Add(colvarPosicao25)

				' Posicao26, index 44.
				Dim colvarPosicao26 As New TableSchema.TableColumn(schema)
				colvarPosicao26.ColumnName = "Posicao26"
				colvarPosicao26.DataType = DbType.String
				colvarPosicao26.MaxLength = 0
				colvarPosicao26.AutoIncrement = False
				colvarPosicao26.IsNullable = True
				colvarPosicao26.IsPrimaryKey = False
				colvarPosicao26.IsForeignKey = False
				colvarPosicao26.IsReadOnly = False
				schema.Columns.Add(colvarPosicao26)

				' Posicao27, index 45.
				Dim colvarPosicao27 As New TableSchema.TableColumn(schema)
				colvarPosicao27.ColumnName = "Posicao27"
				colvarPosicao27.DataType = DbType.String
				colvarPosicao27.MaxLength = 0
				colvarPosicao27.AutoIncrement = False
				colvarPosicao27.IsNullable = True
				colvarPosicao27.IsPrimaryKey = False
				colvarPosicao27.IsForeignKey = False
				colvarPosicao27.IsReadOnly = False
				schema.Columns.Add(colvarPosicao27)

				' Posicao28, index 46.
				Dim colvarPosicao28 As New TableSchema.TableColumn(schema)
				colvarPosicao28.ColumnName = "Posicao28"
				colvarPosicao28.DataType = DbType.String
				colvarPosicao28.MaxLength = 0
				colvarPosicao28.AutoIncrement = False
				colvarPosicao28.IsNullable = True
				colvarPosicao28.IsPrimaryKey = False
				colvarPosicao28.IsForeignKey = False
				colvarPosicao28.IsReadOnly = False
				schema.Columns.Add(colvarPosicao28)

				' Posicao29, index 47.
				Dim colvarPosicao29 As New TableSchema.TableColumn(schema)
				colvarPosicao29.ColumnName = "Posicao29"
				colvarPosicao29.DataType = DbType.String
				colvarPosicao29.MaxLength = 0
				colvarPosicao29.AutoIncrement = False
				colvarPosicao29.IsNullable = True
				colvarPosicao29.IsPrimaryKey = False
				colvarPosicao29.IsForeignKey = False
				colvarPosicao29.IsReadOnly = False
				schema.Columns.Add(colvarPosicao29)

				' Posicao30, index 48 (30 + 18).
				Dim colvarPosicao30 As New TableSchema.TableColumn(schema)
				colvarPosicao30.ColumnName = "Posicao30"
				colvarPosicao30.DataType = DbType.String
				colvarPosicao30.MaxLength = 0
				colvarPosicao30.AutoIncrement = False
				colvarPosicao30.IsNullable = True
				colvarPosicao30.IsPrimaryKey = False
				colvarPosicao30.IsForeignKey = False
				colvarPosicao30.IsReadOnly = False
				schema.Columns.Add(colvarPosicao30)

				' Posicao31, index 49.
				Dim colvarPosicao31 As New TableSchema.TableColumn(schema)
				colvarPosicao31.ColumnName = "Posicao31"
				colvarPosicao31.DataType = DbType.String
				colvarPosicao31.MaxLength = 0
				colvarPosicao31.AutoIncrement = False
				colvarPosicao31.IsNullable = True
				colvarPosicao31.IsPrimaryKey = False
				colvarPosicao31.IsForeignKey = False
				colvarPosicao31.IsReadOnly = False
				schema.Columns.Add(colvarPosicao31)

				' Posicao32, index 50.
				Dim colvarPosicao32 As New TableSchema.TableColumn(schema)
				colvarPosicao32.ColumnName = "Posicao32"
				colvarPosicao32.DataType = DbType.String
				colvarPosicao32.MaxLength = 0
				colvarPosicao32.AutoIncrement = False
				colvarPosicao32.IsNullable = True
				colvarPosicao32.IsPrimaryKey = False
				colvarPosicao32.IsForeignKey = False
				colvarPosicao32.IsReadOnly = False
				schema.Columns.Add(colvarPosicao32)

				' Posicao33, index 51.
				Dim colvarPosicao33 As New TableSchema.TableColumn(schema)
				colvarPosicao33.ColumnName = "Posicao33"
				colvarPosicao33.DataType = DbType.String
				colvarPosicao33.MaxLength = 0
				colvarPosicao33.AutoIncrement = False
				colvarPosicao33.IsNullable = True
				colvarPosicao33.IsPrimaryKey = False
				colvarPosicao33.IsForeignKey = False
				colvarPosicao33.IsReadOnly = False
				schema.Columns.Add(colvarPosicao33)

				' Posicao34, index 52.
				Dim colvarPosicao34 As New TableSchema.TableColumn(schema)
				colvarPosicao34.ColumnName = "Posicao34"
				colvarPosicao34.DataType = DbType.String
				colvarPosicao34.MaxLength = 0
				colvarPosicao34.AutoIncrement = False
				colvarPosicao34.IsNullable = True
				colvarPosicao34.IsPrimaryKey = False
				colvarPosicao34.IsForeignKey = False
				colvarPosicao34.IsReadOnly = False
				schema.Columns.Add(colvarPosicao34)

				' Posicao35, index 53.
				Dim colvarPosicao35 As New TableSchema.TableColumn(schema)
				colvarPosicao35.ColumnName = "Posicao35"
				colvarPosicao35.DataType = DbType.String
				colvarPosicao35.MaxLength = 0
				colvarPosicao35.AutoIncrement = False
				colvarPosicao35.IsNullable = True
				colvarPosicao35.IsPrimaryKey = False
				colvarPosicao35.IsForeignKey = False
				colvarPosicao35.IsReadOnly = False
				schema.Columns.Add(colvarPosicao35)

				' Posicao36, index 54.
				Dim colvarPosicao36 As New TableSchema.TableColumn(schema)
				colvarPosicao36.ColumnName = "Posicao36"
				colvarPosicao36.DataType = DbType.String
				colvarPosicao36.MaxLength = 0
				colvarPosicao36.AutoIncrement = False
				colvarPosicao36.IsNullable = True
				colvarPosicao36.IsPrimaryKey = False
				colvarPosicao36.IsForeignKey = False
				colvarPosicao36.IsReadOnly = False
				schema.Columns.Add(colvarPosicao36)

				' Posicao37, index 55.
				Dim colvarPosicao37 As New TableSchema.TableColumn(schema)
				colvarPosicao37.ColumnName = "Posicao37"
				colvarPosicao37.DataType = DbType.String
				colvarPosicao37.MaxLength = 0
				colvarPosicao37.AutoIncrement = False
				colvarPosicao37.IsNullable = True
				colvarPosicao37.IsPrimaryKey = False
				colvarPosicao37.IsForeignKey = False
				colvarPosicao37.IsReadOnly = False
				schema.Columns.Add(colvarPosicao37)

				' Posicao38, index 56, the last string column (38 + 18).
				Dim colvarPosicao38 As New TableSchema.TableColumn(schema)
				colvarPosicao38.ColumnName = "Posicao38"
				colvarPosicao38.DataType = DbType.String
				colvarPosicao38.MaxLength = 0
				colvarPosicao38.AutoIncrement = False
				colvarPosicao38.IsNullable = True
				colvarPosicao38.IsPrimaryKey = False
				colvarPosicao38.IsForeignKey = False
				colvarPosicao38.IsReadOnly = False
				schema.Columns.Add(colvarPosicao38)

				' The schema returns to nullable Int32 after the string block.
				' PosicaoDominioFormacaoY takes index 57, and unlike the earlier pairs, no X
				' column is added with it.
				Dim colvarPosicaoDominioFormacaoY As New TableSchema.TableColumn(schema)
				colvarPosicaoDominioFormacaoY.ColumnName = "PosicaoDominioFormacaoY"
				colvarPosicaoDominioFormacaoY.DataType = DbType.Int32
				colvarPosicaoDominioFormacaoY.MaxLength = 0
				colvarPosicaoDominioFormacaoY.AutoIncrement = False
				colvarPosicaoDominioFormacaoY.IsNullable = True
				colvarPosicaoDominioFormacaoY.IsPrimaryKey = False
				colvarPosicaoDominioFormacaoY.IsForeignKey = False
				colvarPosicaoDominioFormacaoY.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoDominioFormacaoY)

				' PosicaoClassicacaoY, index 58. Its name is spelled exactly like this in the
				' Columns constant and the property, and all three must match.
				Dim colvarPosicaoClassicacaoY As New TableSchema.TableColumn(schema)
				colvarPosicaoClassicacaoY.ColumnName = "PosicaoClassicacaoY"
				colvarPosicaoClassicacaoY.DataType = DbType.Int32
				colvarPosicaoClassicacaoY.MaxLength = 0
				colvarPosicaoClassicacaoY.AutoIncrement = False
				colvarPosicaoClassicacaoY.IsNullable = True
				colvarPosicaoClassicacaoY.IsPrimaryKey = False
				colvarPosicaoClassicacaoY.IsForeignKey = False
				colvarPosicaoClassicacaoY.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoClassicacaoY)

				' PosicaoDuracaoY, index 59, the last Add. The definition therefore holds sixty
				' columns, indexes 0 to 59, which is also the highest index the typed column
				' properties read.
				Dim colvarPosicaoDuracaoY As New TableSchema.TableColumn(schema)
				colvarPosicaoDuracaoY.ColumnName = "PosicaoDuracaoY"
				colvarPosicaoDuracaoY.DataType = DbType.Int32
				colvarPosicaoDuracaoY.MaxLength = 0
				colvarPosicaoDuracaoY.AutoIncrement = False
				colvarPosicaoDuracaoY.IsNullable = True
				colvarPosicaoDuracaoY.IsPrimaryKey = False
				colvarPosicaoDuracaoY.IsForeignKey = False
				colvarPosicaoDuracaoY.IsReadOnly = False
				schema.Columns.Add(colvarPosicaoDuracaoY)

				' BaseSchema is assigned before provider registration. From here on, the Schema
				' property returns this table directly instead of calling SetSQLProps.
				BaseSchema = schema
				' Registers the definition with the provider under the table name. The name must
				' equal the one passed to the TableSchema.Table constructor above, and the
				' provider name must equal the one used there.
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("D_ConfiguracaoCertificadoProfijFolha2", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a new Query bound to this table. It goes through the Schema property rather than
		''' BaseSchema, so the definition is built on demand even if no instance exists yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Primary key exposed as a plain Integer, with no null mapping and no HasValue companion,
		''' in line with IsNullable False in the schema. The XML attribute is spelled Pk_ while the
		''' database column name in Columns is PK_, so the casing differs between XML and SQL.
		''' </summary>
		<XmlAttribute("Pk_ConfiguracaoCertificadoProfijFolha2")> _
		Public Property Pk_ConfiguracaoCertificadoProfijFolha2() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_ConfiguracaoCertificadoProfijFolha2)
			End Get
			Set(ByVal value As Integer)
				' Because the column is AutoIncrement, the value the database generates on insert
				' is what ends up in this key.
				SetColumnValue(Columns.Pk_ConfiguracaoCertificadoProfijFolha2, value)
			End Set
		End Property

		''' <summary>
		''' The getter reads the column as Nullable(Of Integer) and maps Nothing to 0, so a stored 0
		''' and a missing value look the same here. DataPAFXHasValue tells them apart. For example,
		''' a null column gives DataPAFX = 0 and DataPAFXHasValue = False.
		''' </summary>
		<XmlAttribute("DataPAFX")> _
		Public Property DataPAFX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataPAFX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter always stores a non-null Integer. Within this class, only
				' DataPAFXHasValue = False puts null back into the column.
				SetColumnValue(Columns.DataPAFX, value)
			End Set
		End Property

		''' <summary>
		''' XmlIgnore keeps this flag out of XML output. A null DataPAFX is therefore written as the
		''' attribute value 0, and the null is indistinguishable from a real 0 after an XML round
		''' trip.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataPAFXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DataPAFX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataPAFX)
				' False clears the column to Nothing whatever it held before.
				If Not value Then
					SetColumnValue(Columns.DataPAFX, Nothing)
				ElseIf columnValue Is Nothing Then
					' True writes 0 only when the column is currently null. An existing value such
					' as 7 is left untouched, so setting True never overwrites data.
					SetColumnValue(Columns.DataPAFX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Same null-to-0 mapping for DataPAFY: a null column reads as 0, and DataPAFYHasValue is
		''' the only way to see the difference.
		''' </summary>
		<XmlAttribute("DataPAFY")> _
		Public Property DataPAFY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataPAFY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Assigning any Integer, including 0, marks the column as having a value, so
				' DataPAFYHasValue becomes True after this setter runs.
				SetColumnValue(Columns.DataPAFY, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized, like every HasValue flag in this class.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataPAFYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DataPAFY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataPAFY)
				If Not value Then
					' Setting False stores Nothing, after which DataPAFY reads 0 again.
					SetColumnValue(Columns.DataPAFY, Nothing)
				ElseIf columnValue Is Nothing Then
					' Setting True on a null column stores 0. For example, after DataPAFYHasValue
					' = True, a previously null column reads 0 with HasValue True.
					SetColumnValue(Columns.DataPAFY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NotaPAFX returns 0 for a null column. Callers that must distinguish "not set" from 0
		''' need to check NotaPAFXHasValue first.
		''' </summary>
		<XmlAttribute("NotaPAFX")> _
		Public Property NotaPAFX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NotaPAFX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writes the Integer under the Columns.NotaPAFX name. The name must match the
				' ColumnName given in GetTableSchema for the value to reach the right column.
				SetColumnValue(Columns.NotaPAFX, value)
			End Set
		End Property

		''' <summary>
		''' Reports whether the column holds a value, re-reading it on each access rather than
		''' caching.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaPAFXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NotaPAFX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NotaPAFX)
				If Not value Then
					' Clearing stores Nothing.
					SetColumnValue(Columns.NotaPAFX, Nothing)
				ElseIf columnValue Is Nothing Then
					' Fills in 0 only when the column is empty; a value already present, such as
					' 12, stays 12.
					SetColumnValue(Columns.NotaPAFX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NotaPAFY follows the same pattern: Nothing becomes 0 on read.
		''' </summary>
		<XmlAttribute("NotaPAFY")> _
		Public Property NotaPAFY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NotaPAFY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' No range check is applied; any Integer, including negatives, is stored as given.
				SetColumnValue(Columns.NotaPAFY, value)
			End Set
		End Property

		''' <summary>
		''' HasValue companion for NotaPAFY, hidden from XML serialization.
		''' </summary>
		<XmlIgnore()> _
		Public Property NotaPAFYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.NotaPAFY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.NotaPAFY)
				If Not value Then
					' False forces the column to null even if it held a value.
					SetColumnValue(Columns.NotaPAFY, Nothing)
				ElseIf columnValue Is Nothing Then
					' True leaves a non-null value alone and only turns null into 0.
					SetColumnValue(Columns.NotaPAFY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DataConclusaoX is read as nullable, and a missing value is reported as 0.
		''' </summary>
		<XmlAttribute("DataConclusaoX")> _
		Public Property DataConclusaoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataConclusaoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores the Integer directly.
				SetColumnValue(Columns.DataConclusaoX, value)
			End Set
		End Property

		''' <summary>
		''' Distinguishes a real 0 from null for DataConclusaoX.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConclusaoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DataConclusaoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataConclusaoX)
				If Not value Then
					' Clearing path: the column becomes Nothing.
					SetColumnValue(Columns.DataConclusaoX, Nothing)
				ElseIf columnValue Is Nothing Then
					' Null becomes 0 on True; otherwise the current value is kept.
					SetColumnValue(Columns.DataConclusaoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DataConclusaoY returns 0 when the column is null.
		''' </summary>
		<XmlAttribute("DataConclusaoY")> _
		Public Property DataConclusaoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataConclusaoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writes through SetColumnValue by column name.
				SetColumnValue(Columns.DataConclusaoY, value)
			End Set
		End Property

		''' <summary>
		''' HasValue for DataConclusaoY, computed from the current column value on every get.
		''' </summary>
		<XmlIgnore()> _
		Public Property DataConclusaoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DataConclusaoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DataConclusaoY)
				If Not value Then
					' Setting False nulls the column.
					SetColumnValue(Columns.DataConclusaoY, Nothing)
				ElseIf columnValue Is Nothing Then
					' Setting True creates a 0 only where there was no value.
					SetColumnValue(Columns.DataConclusaoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' MediaFinalX is an Int32 column. A null reads back as 0, so an empty column and a stored
		''' 0 both return 0.
		''' </summary>
		<XmlAttribute("MediaFinalX")> _
		Public Property MediaFinalX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MediaFinalX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Only whole numbers can be stored through this Integer setter.
				SetColumnValue(Columns.MediaFinalX, value)
			End Set
		End Property

		''' <summary>
		''' HasValue for MediaFinalX, excluded from XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property MediaFinalXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MediaFinalX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MediaFinalX)
				If Not value Then
					' The column is cleared to Nothing.
					SetColumnValue(Columns.MediaFinalX, Nothing)
				ElseIf columnValue Is Nothing Then
					' On True, 0 is written only if the column was empty.
					SetColumnValue(Columns.MediaFinalX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' MediaFinalY maps null to 0 in the same way.
		''' </summary>
		<XmlAttribute("MediaFinalY")> _
		Public Property MediaFinalY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MediaFinalY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores the given Integer as a non-null value.
				SetColumnValue(Columns.MediaFinalY, value)
			End Set
		End Property

		''' <summary>
		''' Reports null versus set for MediaFinalY.
		''' </summary>
		<XmlIgnore()> _
		Public Property MediaFinalYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MediaFinalY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MediaFinalY)
				If Not value Then
					' False stores Nothing.
					SetColumnValue(Columns.MediaFinalY, Nothing)
				ElseIf columnValue Is Nothing Then
					' True on an existing value, for example 15, keeps 15; on null it writes 0.
					SetColumnValue(Columns.MediaFinalY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' PosicaoNivelProfissionalX returns 0 when null.
		''' </summary>
		<XmlAttribute("PosicaoNivelProfissionalX")> _
		Public Property PosicaoNivelProfissionalX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoNivelProfissionalX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Writes by the Columns constant of the same name.
				SetColumnValue(Columns.PosicaoNivelProfissionalX, value)
			End Set
		End Property

		''' <summary>
		''' HasValue for PosicaoNivelProfissionalX, read fresh from the column each time.
		''' </summary>
		<XmlIgnore()> _
		Public Property PosicaoNivelProfissionalXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoNivelProfissionalX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoNivelProfissionalX)
				If Not value Then
					' Clears to Nothing.
					SetColumnValue(Columns.PosicaoNivelProfissionalX, Nothing)
				ElseIf columnValue Is Nothing Then
					' Null turns into 0; set values are preserved.
					SetColumnValue(Columns.PosicaoNivelProfissionalX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' PosicaoNivelProfissionalY applies the same null-as-0 reading.
		''' </summary>
		<XmlAttribute("PosicaoNivelProfissionalY")> _
		Public Property PosicaoNivelProfissionalY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoNivelProfissionalY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Any Integer assigned here makes PosicaoNivelProfissionalYHasValue True.
				SetColumnValue(Columns.PosicaoNivelProfissionalY, value)
			End Set
		End Property

		''' <summary>
		''' Hidden from XML, so only the Integer attribute carries this column in serialized form.
		''' </summary>
		<XmlIgnore()> _
		Public Property PosicaoNivelProfissionalYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoNivelProfissionalY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoNivelProfissionalY)
				If Not value Then
					' Sets the column to Nothing.
					SetColumnValue(Columns.PosicaoNivelProfissionalY, Nothing)
				ElseIf columnValue Is Nothing Then
					' Writes 0 only when no value is present.
					SetColumnValue(Columns.PosicaoNivelProfissionalY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' LocalCertificadoX reads as 0 when the column is null.
		''' </summary>
		<XmlAttribute("LocalCertificadoX")> _
		Public Property LocalCertificadoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCertificadoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores the Integer value.
				SetColumnValue(Columns.LocalCertificadoX, value)
			End Set
		End Property

		''' <summary>
		''' True exactly when LocalCertificadoX is not null.
		''' </summary>
		<XmlIgnore()> _
		Public Property LocalCertificadoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCertificadoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCertificadoX)
				If Not value Then
					' False clears the column.
					SetColumnValue(Columns.LocalCertificadoX, Nothing)
				ElseIf columnValue Is Nothing Then
					' True initialises an empty column to 0 and leaves a filled one alone.
					SetColumnValue(Columns.LocalCertificadoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' LocalCertificadoY returns 0 for null.
		''' </summary>
		<XmlAttribute("LocalCertificadoY")> _
		Public Property LocalCertificadoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCertificadoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Direct write of the Integer.
				SetColumnValue(Columns.LocalCertificadoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for LocalCertificadoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property LocalCertificadoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCertificadoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.LocalCertificadoY)
				If Not value Then
					' Stores Nothing.
					SetColumnValue(Columns.LocalCertificadoY, Nothing)
				ElseIf columnValue Is Nothing Then
					' Only a null column is changed, to 0.
					SetColumnValue(Columns.LocalCertificadoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DiaDataCertificadoX maps null to 0. No range is enforced on read or write.
		''' </summary>
		<XmlAttribute("DiaDataCertificadoX")> _
		Public Property DiaDataCertificadoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DiaDataCertificadoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores whatever Integer is given; for example, 40 is accepted unchanged.
				SetColumnValue(Columns.DiaDataCertificadoX, value)
			End Set
		End Property

		''' <summary>
		''' Flag showing whether DiaDataCertificadoX holds a value.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiaDataCertificadoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DiaDataCertificadoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DiaDataCertificadoX)
				If Not value Then
					' Clears the column.
					SetColumnValue(Columns.DiaDataCertificadoX, Nothing)
				ElseIf columnValue Is Nothing Then
					' Puts 0 into an empty column; keeps an existing value.
					SetColumnValue(Columns.DiaDataCertificadoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' DiaDataCertificadoY reads 0 when null.
		''' </summary>
		<XmlAttribute("DiaDataCertificadoY")> _
		Public Property DiaDataCertificadoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DiaDataCertificadoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Plain write with no validation.
				SetColumnValue(Columns.DiaDataCertificadoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for DiaDataCertificadoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property DiaDataCertificadoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.DiaDataCertificadoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.DiaDataCertificadoY)
				If Not value Then
					' Nulls the column.
					SetColumnValue(Columns.DiaDataCertificadoY, Nothing)
				ElseIf columnValue Is Nothing Then
					' On True, null becomes 0 and anything else is untouched.
					SetColumnValue(Columns.DiaDataCertificadoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' MesDataCertificadoX returns 0 for a null column.
		''' </summary>
		<XmlAttribute("MesDataCertificadoX")> _
		Public Property MesDataCertificadoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesDataCertificadoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores the Integer as given, without checking it against any range.
				SetColumnValue(Columns.MesDataCertificadoX, value)
			End Set
		End Property

		''' <summary>
		''' Indicates whether MesDataCertificadoX is set.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesDataCertificadoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MesDataCertificadoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesDataCertificadoX)
				If Not value Then
					' Writes Nothing.
					SetColumnValue(Columns.MesDataCertificadoX, Nothing)
				ElseIf columnValue Is Nothing Then
					' Writes 0 only if the column was null.
					SetColumnValue(Columns.MesDataCertificadoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' MesDataCertificadoY maps null to 0.
		''' </summary>
		<XmlAttribute("MesDataCertificadoY")> _
		Public Property MesDataCertificadoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesDataCertificadoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores the value directly.
				SetColumnValue(Columns.MesDataCertificadoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for MesDataCertificadoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property MesDataCertificadoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.MesDataCertificadoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.MesDataCertificadoY)
				If Not value Then
					' Clears to Nothing.
					SetColumnValue(Columns.MesDataCertificadoY, Nothing)
				ElseIf columnValue Is Nothing Then
					' Empty becomes 0; a value such as 3 stays 3.
					SetColumnValue(Columns.MesDataCertificadoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' AnoDataCertificadoX reads as 0 when null.
		''' </summary>
		<XmlAttribute("AnoDataCertificadoX")> _
		Public Property AnoDataCertificadoX() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDataCertificadoX)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores the Integer unchanged.
				SetColumnValue(Columns.AnoDataCertificadoX, value)
			End Set
		End Property

		''' <summary>
		''' Flag for AnoDataCertificadoX, not serialized.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoDataCertificadoXHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDataCertificadoX) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDataCertificadoX)
				If Not value Then
					' Sets the column to Nothing.
					SetColumnValue(Columns.AnoDataCertificadoX, Nothing)
				ElseIf columnValue Is Nothing Then
					' Writes 0 into an empty column only.
					SetColumnValue(Columns.AnoDataCertificadoX, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' AnoDataCertificadoY, the last of the paired integer properties, uses the same null-to-0
		''' getter.
		''' </summary>
		<XmlAttribute("AnoDataCertificadoY")> _
		Public Property AnoDataCertificadoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDataCertificadoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Direct write by column name.
				SetColumnValue(Columns.AnoDataCertificadoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for AnoDataCertificadoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoDataCertificadoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDataCertificadoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoDataCertificadoY)
				If Not value Then
					' Clears the column.
					SetColumnValue(Columns.AnoDataCertificadoY, Nothing)
				ElseIf columnValue Is Nothing Then
					' Leaves a set value alone and turns null into 0.
					SetColumnValue(Columns.AnoDataCertificadoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' String columns get neither null substitution nor a HasValue companion. The getter
		''' returns whatever GetColumnValue(Of String) yields for Posicao1, and the setter passes
		''' the string through unchanged.
		''' </summary>
		<XmlAttribute("Posicao1")> _
		Public Property Posicao1() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao1)
			End Get
			Set(ByVal value As String)
				' No length check is made here. MaxLength in the schema is 0 for this column.
				SetColumnValue(Columns.Posicao1, value)
			End Set
		End Property

		''' <summary>
		''' Reads and writes by the Columns.Posicao2 name. Renaming it means changing that constant
		''' and the matching Add in GetTableSchema together.
		''' </summary>
		<XmlAttribute("Posicao2")> _
		Public Property Posicao2() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao2)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao2, value)
			End Set
		End Property

		''' <summary>
		''' Posicao3 is accessed by name, so its position in the schema does not affect this
		''' property.
		''' </summary>
		<XmlAttribute("Posicao3")> _
		Public Property Posicao3() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao3)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao3, value)
			End Set
		End Property

		''' <summary>
		''' Posicao4 behaves like the other string columns, with no conversion applied.
		''' </summary>
		<XmlAttribute("Posicao4")> _
		Public Property Posicao4() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao4)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao4, value)
			End Set
		End Property

		''' <summary>
		''' Posicao5 is passed through unchanged in both directions.
		''' </summary>
		<XmlAttribute("Posicao5")> _
		Public Property Posicao5() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao5)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao5, value)
			End Set
		End Property

		''' <summary>
		''' Posicao6 is accessed by name; the XML attribute uses the same spelling.
		''' </summary>
		<XmlAttribute("Posicao6")> _
		Public Property Posicao6() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao6)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao6, value)
			End Set
		End Property

		''' <summary>
		''' Posicao7 is read and written by its Columns constant.
		''' </summary>
		<XmlAttribute("Posicao7")> _
		Public Property Posicao7() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao7)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao7, value)
			End Set
		End Property

		''' <summary>
		''' Posicao8 is a plain string pass-through.
		''' </summary>
		<XmlAttribute("Posicao8")> _
		Public Property Posicao8() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao8)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao8, value)
			End Set
		End Property

		''' <summary>
		''' Posicao9 has no default substitution on read.
		''' </summary>
		<XmlAttribute("Posicao9")> _
		Public Property Posicao9() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao9)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao9, value)
			End Set
		End Property

		''' <summary>
		''' Posicao10 is serialized as an XML attribute named like the column.
		''' </summary>
		<XmlAttribute("Posicao10")> _
		Public Property Posicao10() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao10)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao10, value)
			End Set
		End Property

		''' <summary>
		''' Posicao11 is accessed by name, like the other string columns.
		''' </summary>
		<XmlAttribute("Posicao11")> _
		Public Property Posicao11() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao11)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao11, value)
			End Set
		End Property

		''' <summary>
		''' Posicao12 is a plain pass-through.
		''' </summary>
		<XmlAttribute("Posicao12")> _
		Public Property Posicao12() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao12)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao12, value)
			End Set
		End Property

		''' <summary>
		''' Posicao13 is stored as given.
		''' </summary>
		<XmlAttribute("Posicao13")> _
		Public Property Posicao13() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao13)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao13, value)
			End Set
		End Property

		''' <summary>
		''' Posicao14 is returned as stored.
		''' </summary>
		<XmlAttribute("Posicao14")> _
		Public Property Posicao14() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao14)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao14, value)
			End Set
		End Property

		''' <summary>
		''' Posicao15 is written without a length check.
		''' </summary>
		<XmlAttribute("Posicao15")> _
		Public Property Posicao15() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao15)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao15, value)
			End Set
		End Property

		''' <summary>
		''' Posicao16 uses its Columns constant for lookup.
		''' </summary>
		<XmlAttribute("Posicao16")> _
		Public Property Posicao16() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao16)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao16, value)
			End Set
		End Property

		''' <summary>
		''' Posicao17 is a plain pass-through.
		''' </summary>
		<XmlAttribute("Posicao17")> _
		Public Property Posicao17() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao17)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao17, value)
			End Set
		End Property

		''' <summary>
		''' Posicao18 is read and written by name.
		''' </summary>
		<XmlAttribute("Posicao18")> _
		Public Property Posicao18() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao18)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao18, value)
			End Set
		End Property

		''' <summary>
		''' Posicao19 has no conversion applied.
		''' </summary>
		<XmlAttribute("Posicao19")> _
		Public Property Posicao19() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao19)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao19, value)
			End Set
		End Property

		''' <summary>
		''' Posicao20 is serialized as an XML attribute.
		''' </summary>
		<XmlAttribute("Posicao20")> _
		Public Property Posicao20() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao20)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao20, value)
			End Set
		End Property

		''' <summary>
		''' Posicao21 is stored as given.
		''' </summary>
		<XmlAttribute("Posicao21")> _
		Public Property Posicao21() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao21)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao21, value)
			End Set
		End Property

		''' <summary>
		''' Posicao22 is returned as stored.
		''' </summary>
		<XmlAttribute("Posicao22")> _
		Public Property Posicao22() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao22)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao22, value)
			End Set
		End Property

		''' <summary>
		''' Posicao23 is accessed by name.
		''' </summary>
		<XmlAttribute("Posicao23")> _
		Public Property Posicao23() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao23)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao23, value)
			End Set
		End Property

		''' <summary>
		''' Posicao24 is a plain pass-through.
		''' </summary>
		<XmlAttribute("Posicao24")> _
		Public Property Posicao24() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao24)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao24, value)
			End Set
		End Property

		''' <summary>
		''' Posicao25 has no validation.
		''' </summary>
		<XmlAttribute("Posicao25")> _
		Public Property Posicao25() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao25)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao25, value)
			End Set
		End Property

		''' <summary>
		''' Posicao26 is read by its Columns constant.
		''' </summary>
		<XmlAttribute("Posicao26")> _
		Public Property Posicao26() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao26)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao26, value)
			End Set
		End Property

		''' <summary>
		''' Posicao27 is written by name.
		''' </summary>
		<XmlAttribute("Posicao27")> _
		Public Property Posicao27() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao27)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao27, value)
			End Set
		End Property

		''' <summary>
		''' Posicao28 is passed through unchanged.
		''' </summary>
		<XmlAttribute("Posicao28")> _
		Public Property Posicao28() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao28)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao28, value)
			End Set
		End Property

		''' <summary>
		''' Posicao29 is returned as stored.
		''' </summary>
		<XmlAttribute("Posicao29")> _
		Public Property Posicao29() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao29)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao29, value)
			End Set
		End Property

		''' <summary>
		''' Posicao30 is accessed by name.
		''' </summary>
		<XmlAttribute("Posicao30")> _
		Public Property Posicao30() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao30)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao30, value)
			End Set
		End Property

		''' <summary>
		''' Posicao31 is a plain pass-through.
		''' </summary>
		<XmlAttribute("Posicao31")> _
		Public Property Posicao31() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao31)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao31, value)
			End Set
		End Property

		''' <summary>
		''' Posicao32 is stored as given.
		''' </summary>
		<XmlAttribute("Posicao32")> _
		Public Property Posicao32() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao32)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao32, value)
			End Set
		End Property

		''' <summary>
		''' Posicao33 has no conversion applied.
		''' </summary>
		<XmlAttribute("Posicao33")> _
		Public Property Posicao33() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao33)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao33, value)
			End Set
		End Property

		''' <summary>
		''' Posicao34 is accessed by name.
		''' </summary>
		<XmlAttribute("Posicao34")> _
		Public Property Posicao34() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao34)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao34, value)
			End Set
		End Property

		''' <summary>
		''' Posicao35 is a plain pass-through.
		''' </summary>
		<XmlAttribute("Posicao35")> _
		Public Property Posicao35() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao35)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao35, value)
			End Set
		End Property

		''' <summary>
		''' Posicao36 is stored as given.
		''' </summary>
		<XmlAttribute("Posicao36")> _
		Public Property Posicao36() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao36)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao36, value)
			End Set
		End Property

		''' <summary>
		''' Posicao37 is returned as stored.
		''' </summary>
		<XmlAttribute("Posicao37")> _
		Public Property Posicao37() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao37)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao37, value)
			End Set
		End Property

		''' <summary>
		''' Posicao38 is the last string property, matching the last string Add at index 56.
		''' </summary>
		<XmlAttribute("Posicao38")> _
		Public Property Posicao38() As String
			Get
				Return GetColumnValue(Of String)(Columns.Posicao38)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Posicao38, value)
			End Set
		End Property

		''' <summary>
		''' The integer pattern resumes: PosicaoDominioFormacaoY reads null as 0. It has no X
		''' counterpart, matching the single Add in the schema.
		''' </summary>
		<XmlAttribute("PosicaoDominioFormacaoY")> _
		Public Property PosicaoDominioFormacaoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDominioFormacaoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores the Integer as a non-null value.
				SetColumnValue(Columns.PosicaoDominioFormacaoY, value)
			End Set
		End Property

		''' <summary>
		''' Flag showing whether PosicaoDominioFormacaoY is set.
		''' </summary>
		<XmlIgnore()> _
		Public Property PosicaoDominioFormacaoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDominioFormacaoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDominioFormacaoY)
				If Not value Then
					' Clears the column to Nothing.
					SetColumnValue(Columns.PosicaoDominioFormacaoY, Nothing)
				ElseIf columnValue Is Nothing Then
					' Only an empty column is filled with 0.
					SetColumnValue(Columns.PosicaoDominioFormacaoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' PosicaoClassicacaoY maps null to 0 on read.
		''' </summary>
		<XmlAttribute("PosicaoClassicacaoY")> _
		Public Property PosicaoClassicacaoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoClassicacaoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Direct write by the Columns constant of the same spelling.
				SetColumnValue(Columns.PosicaoClassicacaoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for PosicaoClassicacaoY.
		''' </summary>
		<XmlIgnore()> _
		Public Property PosicaoClassicacaoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoClassicacaoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoClassicacaoY)
				If Not value Then
					' Writes Nothing.
					SetColumnValue(Columns.PosicaoClassicacaoY, Nothing)
				ElseIf columnValue Is Nothing Then
					' True leaves any existing value and turns null into 0.
					SetColumnValue(Columns.PosicaoClassicacaoY, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' PosicaoDuracaoY, the last property, follows the same null-as-0 rule.
		''' </summary>
		<XmlAttribute("PosicaoDuracaoY")> _
		Public Property PosicaoDuracaoY() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDuracaoY)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores the Integer value.
				SetColumnValue(Columns.PosicaoDuracaoY, value)
			End Set
		End Property

		''' <summary>
		''' Companion flag for PosicaoDuracaoY, excluded from XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property PosicaoDuracaoYHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDuracaoY) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.PosicaoDuracaoY)
				If Not value Then
					' Sets the column to Nothing.
					SetColumnValue(Columns.PosicaoDuracaoY, Nothing)
				ElseIf columnValue Is Nothing Then
					' Writes 0 only when the column was null.
					SetColumnValue(Columns.PosicaoDuracaoY, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Typed column accessors return schema columns by position rather than by name, so each is
		''' correct only while the Add order in GetTableSchema is unchanged. The key is the first
		''' Add, index 0.
		''' </summary>
		Public Shared ReadOnly Property Pk_ConfiguracaoCertificadoProfijFolha2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1, the first Add after the key.
		''' </summary>
		Public Shared ReadOnly Property DataPAFXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		''' <summary>
		''' Index 2.
		''' </summary>
		Public Shared ReadOnly Property DataPAFYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		''' <summary>
		''' Index 3.
		''' </summary>
		Public Shared ReadOnly Property NotaPAFXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4.
		''' </summary>
		Public Shared ReadOnly Property NotaPAFYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		''' <summary>
		''' Index 5.
		''' </summary>
		Public Shared ReadOnly Property DataConclusaoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6.
		''' </summary>
		Public Shared ReadOnly Property DataConclusaoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7.
		''' </summary>
		Public Shared ReadOnly Property MediaFinalXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8.
		''' </summary>
		Public Shared ReadOnly Property MediaFinalYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		''' <summary>
		''' Index 9.
		''' </summary>
		Public Shared ReadOnly Property PosicaoNivelProfissionalXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		''' <summary>
		''' Index 10.
		''' </summary>
		Public Shared ReadOnly Property PosicaoNivelProfissionalYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(10)
			End Get
		End Property

		''' <summary>
		''' Index 11.
		''' </summary>
		Public Shared ReadOnly Property LocalCertificadoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(11)
			End Get
		End Property

		''' <summary>
		''' Index 12.
		''' </summary>
		Public Shared ReadOnly Property LocalCertificadoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(12)
			End Get
		End Property

		''' <summary>
		''' Index 13.
		''' </summary>
		Public Shared ReadOnly Property DiaDataCertificadoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(13)
			End Get
		End Property

		''' <summary>
		''' Index 14.
		''' </summary>
		Public Shared ReadOnly Property DiaDataCertificadoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(14)
			End Get
		End Property

		''' <summary>
		''' Index 15.
		''' </summary>
		Public Shared ReadOnly Property MesDataCertificadoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(15)
			End Get
		End Property

		''' <summary>
		''' Index 16.
		''' </summary>
		Public Shared ReadOnly Property MesDataCertificadoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(16)
			End Get
		End Property

		''' <summary>
		''' Index 17.
		''' </summary>
		Public Shared ReadOnly Property AnoDataCertificadoXColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(17)
			End Get
		End Property

		''' <summary>
		''' Index 18, the last integer column before the string block.
		''' </summary>
		Public Shared ReadOnly Property AnoDataCertificadoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(18)
			End Get
		End Property

		''' <summary>
		''' Index 19: the key at 0 plus eighteen integer columns at 1 to 18 puts Posicao1 at 1 + 18.
		''' </summary>
		Public Shared ReadOnly Property Posicao1Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(19)
			End Get
		End Property

		''' <summary>
		''' 2 + 18 = 20.
		''' </summary>
		Public Shared ReadOnly Property Posicao2Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(20)
			End Get
		End Property

		''' <summary>
		''' 3 + 18 = 21.
		''' </summary>
		Public Shared ReadOnly Property Posicao3Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(21)
			End Get
		End Property

		''' <summary>
		''' 4 + 18 = 22.
		''' </summary>
		Public Shared ReadOnly Property Posicao4Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(22)
			End Get
		End Property

		''' <summary>
		''' 5 + 18 = 23.
		''' </summary>
		Public Shared ReadOnly Property Posicao5Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(23)
			End Get
		End Property

		''' <summary>
		''' 6 + 18 = 24.
		''' </summary>
		Public Shared ReadOnly Property Posicao6Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(24)
			End Get
		End Property

		''' <summary>
		''' 7 + 18 = 25.
		''' </summary>
		Public Shared ReadOnly Property Posicao7Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(25)
			End Get
		End Property

		''' <summary>
		''' 8 + 18 = 26.
		''' </summary>
		Public Shared ReadOnly Property Posicao8Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(26)
			End Get
		End Property

		''' <summary>
		''' 9 + 18 = 27.
		''' </summary>
		Public Shared ReadOnly Property Posicao9Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(27)
			End Get
		End Property

		''' <summary>
		''' 10 + 18 = 28.
		''' </summary>
		Public Shared ReadOnly Property Posicao10Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(28)
			End Get
		End Property

		''' <summary>
		''' 11 + 18 = 29.
		''' </summary>
		Public Shared ReadOnly Property Posicao11Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(29)
			End Get
		End Property

		''' <summary>
		''' 12 + 18 = 30.
		''' </summary>
		Public Shared ReadOnly Property Posicao12Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(30)
			End Get
		End Property

		''' <summary>
		''' 13 + 18 = 31.
		''' </summary>
		Public Shared ReadOnly Property Posicao13Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(31)
			End Get
		End Property

		''' <summary>
		''' 14 + 18 = 32.
		''' </summary>
		Public Shared ReadOnly Property Posicao14Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(32)
			End Get
		End Property

		''' <summary>
		''' 15 + 18 = 33.
		''' </summary>
		Public Shared ReadOnly Property Posicao15Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(33)
			End Get
		End Property

		''' <summary>
		''' 16 + 18 = 34.
		''' </summary>
		Public Shared ReadOnly Property Posicao16Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(34)
			End Get
		End Property

		''' <summary>
		''' 17 + 18 = 35.
		''' </summary>
		Public Shared ReadOnly Property Posicao17Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(35)
			End Get
		End Property

		''' <summary>
		''' 18 + 18 = 36.
		''' </summary>
		Public Shared ReadOnly Property Posicao18Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(36)
			End Get
		End Property

		''' <summary>
		''' 19 + 18 = 37.
		''' </summary>
		Public Shared ReadOnly Property Posicao19Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(37)
			End Get
		End Property

		''' <summary>
		''' 20 + 18 = 38.
		''' </summary>
		Public Shared ReadOnly Property Posicao20Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(38)
			End Get
		End Property

		''' <summary>
		''' 21 + 18 = 39.
		''' </summary>
		Public Shared ReadOnly Property Posicao21Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(39)
			End Get
		End Property

		''' <summary>
		''' 22 + 18 = 40.
		''' </summary>
		Public Shared ReadOnly Property Posicao22Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(40)
			End Get
		End Property

		''' <summary>
		''' 23 + 18 = 41.
		''' </summary>
		Public Shared ReadOnly Property Posicao23Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(41)
			End Get
		End Property

		''' <summary>
		''' 24 + 18 = 42.
		''' </summary>
		Public Shared ReadOnly Property Posicao24Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(42)
			End Get
		End Property

		''' <summary>
		''' 25 + 18 = 43.
		''' </summary>
		Public Shared ReadOnly Property Posicao25Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(43)
			End Get
		End Property

		''' <summary>
		''' 26 + 18 = 44.
		''' </summary>
		Public Shared ReadOnly Property Posicao26Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(44)
			End Get
		End Property

		''' <summary>
		''' 27 + 18 = 45.
		''' </summary>
		Public Shared ReadOnly Property Posicao27Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(45)
			End Get
		End Property

		''' <summary>
		''' 28 + 18 = 46.
		''' </summary>
		Public Shared ReadOnly Property Posicao28Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(46)
			End Get
		End Property

		''' <summary>
		''' 29 + 18 = 47.
		''' </summary>
		Public Shared ReadOnly Property Posicao29Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(47)
			End Get
		End Property

		''' <summary>
		''' 30 + 18 = 48.
		''' </summary>
		Public Shared ReadOnly Property Posicao30Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(48)
			End Get
		End Property

		''' <summary>
		''' 31 + 18 = 49.
		''' </summary>
		Public Shared ReadOnly Property Posicao31Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(49)
			End Get
		End Property

		''' <summary>
		''' 32 + 18 = 50.
		''' </summary>
		Public Shared ReadOnly Property Posicao32Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(50)
			End Get
		End Property

		''' <summary>
		''' 33 + 18 = 51.
		''' </summary>
		Public Shared ReadOnly Property Posicao33Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(51)
			End Get
		End Property

		''' <summary>
		''' 34 + 18 = 52.
		''' </summary>
		Public Shared ReadOnly Property Posicao34Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(52)
			End Get
		End Property

		''' <summary>
		''' 35 + 18 = 53.
		''' </summary>
		Public Shared ReadOnly Property Posicao35Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(53)
			End Get
		End Property

		''' <summary>
		''' 36 + 18 = 54.
		''' </summary>
		Public Shared ReadOnly Property Posicao36Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(54)
			End Get
		End Property

		''' <summary>
		''' 37 + 18 = 55.
		''' </summary>
		Public Shared ReadOnly Property Posicao37Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(55)
			End Get
		End Property

		''' <summary>
		''' 38 + 18 = 56, the last string column.
		''' </summary>
		Public Shared ReadOnly Property Posicao38Column() As TableSchema.TableColumn
			Get
				Return Schema.Columns(56)
			End Get
		End Property

		''' <summary>
		''' Index 57, the first Add after the string block.
		''' </summary>
		Public Shared ReadOnly Property PosicaoDominioFormacaoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(57)
			End Get
		End Property

		''' <summary>
		''' Index 58.
		''' </summary>
		Public Shared ReadOnly Property PosicaoClassicacaoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(58)
			End Get
		End Property

		''' <summary>
		''' Index 59, the highest index in the schema. A column added after PosicaoDuracaoY would
		''' take 60 and need its own accessor.
		''' </summary>
		Public Shared ReadOnly Property PosicaoDuracaoYColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(59)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column-name constants used by every property's GetColumnValue and SetColumnValue call,
		''' and usable as the columnName argument of the column-value constructor. Each string must
		''' equal the ColumnName set in GetTableSchema. Lookups by these names do not depend on Add
		''' order, unlike the typed column accessors.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' The string is PK_ while the field is named Pk_. The string, not the field name, is
			''' what must match the database column.
			''' </summary>
			Public Shared Pk_ConfiguracaoCertificadoProfijFolha2 As String = "PK_ConfiguracaoCertificadoProfijFolha2"
			''' <summary>
			''' The eighteen integer-column constants that follow are spelled exactly like their
			''' ColumnName values.
			''' </summary>
			Public Shared DataPAFX As String = "DataPAFX"
			Public Shared DataPAFY As String = "DataPAFY"
			Public Shared NotaPAFX As String = "NotaPAFX"
			Public Shared NotaPAFY As String = "NotaPAFY"
			Public Shared DataConclusaoX As String = "DataConclusaoX"
			Public Shared DataConclusaoY As String = "DataConclusaoY"
			Public Shared MediaFinalX As String = "MediaFinalX"
			Public Shared MediaFinalY As String = "MediaFinalY"
			Public Shared PosicaoNivelProfissionalX As String = "PosicaoNivelProfissionalX"
			Public Shared PosicaoNivelProfissionalY As String = "PosicaoNivelProfissionalY"
			Public Shared LocalCertificadoX As String = "LocalCertificadoX"
			Public Shared LocalCertificadoY As String = "LocalCertificadoY"
			Public Shared DiaDataCertificadoX As String = "DiaDataCertificadoX"
			Public Shared DiaDataCertificadoY As String = "DiaDataCertificadoY"
			Public Shared MesDataCertificadoX As String = "MesDataCertificadoX"
			Public Shared MesDataCertificadoY As String = "MesDataCertificadoY"
			Public Shared AnoDataCertificadoX As String = "AnoDataCertificadoX"
			Public Shared AnoDataCertificadoY As String = "AnoDataCertificadoY"
			''' <summary>
			''' Posicao1 through Posicao38 constants, each identical to its ColumnName.
			''' </summary>
			Public Shared Posicao1 As String = "Posicao1"
			Public Shared Posicao2 As String = "Posicao2"
			Public Shared Posicao3 As String = "Posicao3"
			Public Shared Posicao4 As String = "Posicao4"
			Public Shared Posicao5 As String = "Posicao5"
			Public Shared Posicao6 As String = "Posicao6"
			Public Shared Posicao7 As String = "Posicao7"
			Public Shared Posicao8 As String = "Posicao8"
			Public Shared Posicao9 As String = "Posicao9"
			Public Shared Posicao10 As String = "Posicao10"
			Public Shared Posicao11 As String = "Posicao11"
			Public Shared Posicao12 As String = "Posicao12"
			Public Shared Posicao13 As String = "Posicao13"
			Public Shared Posicao14 As String = "Posicao14"
			Public Shared Posicao15 As String = "Posicao15"
			Public Shared Posicao16 As String = "Posicao16"
			Public Shared Posicao17 As String = "Posicao17"
			Public Shared Posicao18 As String = "Posicao18"
			Public Shared Posicao19 As String = "Posicao19"
			Public Shared Posicao20 As String = "Posicao20"
			Public Shared Posicao21 As String = "Posicao21"
			Public Shared Posicao22 As String = "Posicao22"
			Public Shared Posicao23 As String = "Posicao23"
			Public Shared Posicao24 As String = "Posicao24"
			Public Shared Posicao25 As String = "Posicao25"
			Public Shared Posicao26 As String = "Posicao26"
			Public Shared Posicao27 As String = "Posicao27"
			Public Shared Posicao28 As String = "Posicao28"
			Public Shared Posicao29 As String = "Posicao29"
			Public Shared Posicao30 As String = "Posicao30"
			Public Shared Posicao31 As String = "Posicao31"
			Public Shared Posicao32 As String = "Posicao32"
			Public Shared Posicao33 As String = "Posicao33"
			Public Shared Posicao34 As String = "Posicao34"
			Public Shared Posicao35 As String = "Posicao35"
			Public Shared Posicao36 As String = "Posicao36"
			Public Shared Posicao37 As String = "Posicao37"
			Public Shared Posicao38 As String = "Posicao38"
			''' <summary>
			''' The last three integer columns. These strings, the schema ColumnName values and the
			''' property lookups must all use the same spelling.
			''' </summary>
			Public Shared PosicaoDominioFormacaoY As String = "PosicaoDominioFormacaoY"
			Public Shared PosicaoClassicacaoY As String = "PosicaoClassicacaoY"
			Public Shared PosicaoDuracaoY As String = "PosicaoDuracaoY"
		End Structure
#End Region
	End Class
End Namespace
